' Draws the forecast overlays on the storm map and, when a GIS file is being written, exports
' their outlines through WriteGISToFile: average track error ellipses and swaths, forecast wind
' swaths, QPF rain polygons and wind probability boxes. The routines communicate through
' module-level state: forecast positions staged in TempFcstLat/TempFcstLon, error outlines in
' AvgErrPlot, AvgErrPlotEXT and BoundaryArray, and the
' AnalyzedStorm_WantedItems/AnalyzedStorm_DisplayedItems flags. A routine exports only when
' GISFileToWrite is non-empty and GISExportFieldType matches its code. The error ellipse is split
' by EllipseHr: PlotAvgError draws hours below 70 and PlotAvgErrorExtended draws hours from 70 up.
' Every routine except PlotWindProbabilities catches any exception and reports it with TimedAlert.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports GemBox.Spreadsheet
Imports System.Globalization.NumberStyles
Imports System.Math
Imports Briderix.CalriTo.Zip
Imports MapSuiteCore
Imports DesktopEdition

Partial Module mod_MapDrawingRoutines

    ''' <summary>
    ''' GISExportFieldType codes that GISFileForm sets: 8 for the HPC rain days, 10 for the error ellipse.
    ''' </summary>
    Public Enum GISExportField
        ''' <summary>
        ''' PlotQPF checks this code before it exports rain polygons.
        ''' </summary>
        PopupWind = 8
        ErrorCircle = 10
    End Enum

    ''' <summary>
    ''' Wind probability points from 246 up are the forecast positions: PointIndex - 245 gives 1 for 12 hours to 7 for 120 hours.
    ''' </summary>
    Public Enum ProbArrayIndex
        hr12 = 1
        hr24 = 2
        hr36 = 3
        hr48 = 4
        ''' <summary>
        ''' hr72 follows hr48 directly, so each value is a position in the forecast sequence, not a
        ''' count of 12-hour steps.
        ''' </summary>
        hr72 = 5
        hr96 = 6
        hr120 = 7
    End Enum

    ''' <summary>
    ''' Plot the average error from the average error thru 72 hours.
    ''' </summary>
    ''' <param name="theStorm">Storm object to plot error circles for.</param>
    ''' <remarks>
    ''' Plots Entire track using average error data.
    ''' </remarks>
    Private Sub PlotAvgError(ByVal theStorm As Storm)

        Dim intForecastHourNumber, PolyIndex As Short
        Dim NumBoundaryPoints As Integer = 0
        Dim pForecastLat, pForecastLon As Single
        Dim ErrorRegion, ErrorPlus34Region As System.Drawing.Region

        Try
            ' The first basin name found in the upper-cased path wins, and a path that names no
            ' basin falls back to the Atlantic data.
            If InStr(CurrentFilePath.ToUpper, "ATLANTIC") > 0 Then
                SetBasinDataPath(A_PublicSubs.StormBasin.Atlantic)
            ElseIf InStr(CurrentFilePath.ToUpper, "EASTPAC") > 0 Then
                SetBasinDataPath(A_PublicSubs.StormBasin.EastPac)
            ElseIf InStr(CurrentFilePath.ToUpper, "CENTPAC") > 0 Then
                SetBasinDataPath(A_PublicSubs.StormBasin.CentPac)
            ElseIf InStr(CurrentFilePath.ToUpper, "WESTPAC") > 0 Then
                SetBasinDataPath(A_PublicSubs.StormBasin.WestPac)
            ElseIf InStr(CurrentFilePath.ToUpper, "SOUTHPAC") > 0 Then
                SetBasinDataPath(A_PublicSubs.StormBasin.SouthPac)
            Else
                SetBasinDataPath(A_PublicSubs.StormBasin.Atlantic)
            End If


            'Get forecast positions
            For intForecastHourNumber = 0 To 72
                ' Stages hours 0 through 72 inclusive, which is 73 entries, so Forecasts must
                ' reach index 72; a shorter array throws and ends in the Catch below.
                TempFcstLat(intForecastHourNumber) = theStorm.SelectedAdvisory.Forecasts(intForecastHourNumber).LatLon.Lat
                TempFcstLon(intForecastHourNumber) = theStorm.SelectedAdvisory.Forecasts(intForecastHourNumber).LatLon.Lon
            Next

            If AnalyzedStorm_WantedItems.ErrorSwathPlus34 Then
                ' DoAvgErrorPlus34Kt is a shared switch read while the region is built. It is
                ' reset straight away so that the later CreateAvgErrRegion calls build the plain
                ' error region.
                DoAvgErrorPlus34Kt = True
                CreateAvgErrRegion()
                DoAvgErrorPlus34Kt = False
                If AnalyzedStorm_WantedItems.ErrorEllipsePlus34 Then
                    ' Clearing and then setting the flag leaves it True whatever its previous
                    ' value.
                    If AnalyzedStorm_DisplayedItems.ErrorEllipsePlus34 Then
                        AnalyzedStorm_DisplayedItems.ErrorEllipsePlus34 = False
                    End If
                    AnalyzedStorm_DisplayedItems.ErrorEllipsePlus34 = True

                    If GISFileToWrite <> "" And GISExportFieldType = GISExportField.ErrorCircle Then
                        ' The array bound of 36 gives 37 elements, 36 ellipse points plus one
                        ' closing point, while the count passed to WriteGISToFile stays 36.
                        Dim PointArray(36) As LatLon
                        For PolyIndex = 0 To 35 'x * 36 + y
                            ' AvgErrPlot holds one block of 36 points per hour. For example,
                            ' EllipseHr 12 reads indices 432 through 467.
                            PointArray(PolyIndex).Lat = AvgErrPlot(EllipseHr * 36 + PolyIndex).Lat
                            PointArray(PolyIndex).Lon = AvgErrPlot(EllipseHr * 36 + PolyIndex).Lon
                        Next PolyIndex
                        ' Copies the first point into the last slot so that the exported ellipse
                        ' is a closed ring.
                        PointArray(36).Lat = PointArray(0).Lat
                        PointArray(36).Lon = PointArray(0).Lon
                        Call WriteGISToFile(PointArray, 36, "0", False, False)
                    End If
                Else
                    pForecastLat = theStorm.SelectedAdvisory.Forecasts(0).LatLon.Lat
                    ' The longitude is negated because the map routines take the opposite sign;
                    ' PlotWindProbabilities passes -Pt1.Lon for the same reason.
                    pForecastLon = -theStorm.SelectedAdvisory.Forecasts(0).LatLon.Lon

                    ErrorPlus34Region = AverageErrorPlus34KtRegion
                    ' The export below reads BoundaryArray and NumBoundaryPoints as they are after
                    ' this call.
                    GetBoundaryPoints(pForecastLat, pForecastLon, ErrorPlus34Region, NumBoundaryPoints)

                    If AnalyzedStorm_DisplayedItems.ErrorSwathPlus34 Then
                        AnalyzedStorm_DisplayedItems.ErrorSwathPlus34 = False
                    End If
                    AnalyzedStorm_DisplayedItems.ErrorSwathPlus34 = True
                    DisplayMode.ErrorSwathON = True

                    My.Forms.Ellaza.StormMap.Refresh()

                    If GISFileToWrite <> "" And GISExportFieldType = GISExportField.ErrorCircle Then
                        ' The bound NumBoundaryPoints leaves one unfilled element at the end. With
                        ' zero boundary points the copy loop does not run.
                        Dim PointArray(NumBoundaryPoints) As LatLon

                        For PolyIndex = 0 To NumBoundaryPoints - 1
                            PointArray(PolyIndex).Lat = BoundaryArray(PolyIndex).Lat
                            PointArray(PolyIndex).Lon = BoundaryArray(PolyIndex).Lon

                        Next
                        'make Polyline not Polygon so last point not connected to first.

                        Call WriteGISToFile(PointArray, NumBoundaryPoints, "0", False, False)
                    End If
                End If
            End If
            ' Rebuilds the plain, non-34-kt region on every call, whichever plus-34 branch ran
            ' above.
            DoAvgErrorPlus34Kt = False
            CreateAvgErrRegion()
            ' Ellipse hours from 70 up are left to PlotAvgErrorExtended, which subtracts 70 to
            ' index AvgErrPlotEXT.
            If AnalyzedStorm_WantedItems.ErrorEllipse And EllipseHr < 70 Then
                If AnalyzedStorm_DisplayedItems.ErrorEllipse Then
                    AnalyzedStorm_DisplayedItems.ErrorEllipse = False
                End If

                AnalyzedStorm_DisplayedItems.ErrorEllipse = True

                If GISFileToWrite <> "" And GISExportFieldType = GISExportField.ErrorCircle Then
                    Dim PointArray(36) As LatLon
                    For PolyIndex = 0 To 35 'x * 36 + y
                        PointArray(PolyIndex).Lat = AvgErrPlot(EllipseHr * 36 + PolyIndex).Lat
                        PointArray(PolyIndex).Lon = AvgErrPlot(EllipseHr * 36 + PolyIndex).Lon
                    Next PolyIndex
                    ' This ellipse is written without a repeated closing point, titled "72", with
                    ' both trailing flags True, unlike the plus-34 ellipse above.
                    Call WriteGISToFile(PointArray, 36, "72", True, True)
                End If
            End If
            ' The plus-34 ellipse uses a limit of 73, not 70, so hours 70 through 72 also get a
            ' plus-34 region rebuilt here.
            If AnalyzedStorm_WantedItems.ErrorEllipsePlus34 And EllipseHr < 73 Then

                DoAvgErrorPlus34Kt = True
                CreateAvgErrRegion()
                DoAvgErrorPlus34Kt = False
                If AnalyzedStorm_DisplayedItems.ErrorEllipsePlus34 Then
                    AnalyzedStorm_DisplayedItems.ErrorEllipsePlus34 = False
                End If
                AnalyzedStorm_DisplayedItems.ErrorEllipsePlus34 = True
            End If


            pForecastLat = theStorm.SelectedAdvisory.Forecasts(0).LatLon.Lat
            pForecastLon = -theStorm.SelectedAdvisory.Forecasts(0).LatLon.Lon

            ' When the plain swath is not wanted the sub returns here, so the boundary arrays
            ' below are never saved to the advisory.
            If AnalyzedStorm_WantedItems.ErrorSwath = False Then
                Exit Sub
            End If

            ErrorRegion = AverageErrorRegion
            GetBoundaryPoints(pForecastLat, pForecastLon, ErrorRegion, NumBoundaryPoints)

            'Set the boundary point
            If AnalyzedStorm_DisplayedItems.ErrorSwath Then

                AnalyzedStorm_DisplayedItems.ErrorSwath = False
            End If
            AnalyzedStorm_DisplayedItems.ErrorSwath = True
            DisplayMode.ErrorSwathON = True

            If GISFileToWrite <> "" And GISExportFieldType = GISExportField.ErrorCircle Then
                Dim PointArray(NumBoundaryPoints) As LatLon
                For PolyIndex = 0 To NumBoundaryPoints - 1
                    PointArray(PolyIndex).Lat = BoundaryArray(PolyIndex).Lat
                    PointArray(PolyIndex).Lon = BoundaryArray(PolyIndex).Lon

                Next
                'make Polyline not Polygon so last point not connected to first.

                Call WriteGISToFile(PointArray, NumBoundaryPoints, "72", True, True)

            End If
            If theStorm Is Nothing = False Then
                Dim SaveFcsts As Boolean = True
                ' Comparing True with a condition just tests that condition. BoundaryArray.Length
                ' is checked before the boundary is recomputed, so an empty result from the call
                ' above skips saving.
                If SaveFcsts = (AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False AndAlso BoundaryArray.Length > 0) Then
                    GetBoundaryPoints(pForecastLat, pForecastLon, AverageErrorRegion, NumBoundaryPoints)
                    theStorm.SelectedAdvisory.SetBoundryArray(BoundaryArray)
                ElseIf SaveFcsts = (AnalyzedStorm_WantedItems.ErrorEllipsePlus34 AndAlso BoundaryArray.Length > 0) Then
                    GetBoundaryPoints(pForecastLat, pForecastLon, AverageErrorPlus34KtRegion, NumBoundaryPoints)
                    theStorm.SelectedAdvisory.SetBoundryPuls34kArray(BoundaryArray)
                End If
            End If
            DisplayMode.ErrorSwathON = True
        Catch ex As System.Exception
            ' Any exception is reduced to an alert and nothing is rethrown, so callers cannot tell
            ' whether the plot finished.
            TimedAlert("There was an error in PlotAvgError routine")
        End Try

    End Sub
    ''' <summary>
    ''' Plots the 72 to 120 hour error ellipse or swath from the extended region and stores the
    ''' extended boundary on the selected advisory.
    ''' </summary>
    Private Sub PlotAvgErrorExtended(ByVal theStorm As Storm)

        Dim intForecastHourNumber, DisplayIndex, PolyIndex As Short
        Dim NumBoundaryPoints As Integer = 0
        Dim pForecastLat, pForecastLon As Single
        Dim ErrorEXTRegion As System.Drawing.Region

        'Get forecast positions
        Try
            ' Index 72 is staged again here, so the extended data begins at the same 72-hour
            ' position that PlotAvgError ends on.
            For intForecastHourNumber = 72 To 120
                TempFcstLat(intForecastHourNumber) = theStorm.SelectedAdvisory.Forecasts(intForecastHourNumber).LatLon.Lat
                TempFcstLon(intForecastHourNumber) = theStorm.SelectedAdvisory.Forecasts(intForecastHourNumber).LatLon.Lon
            Next
            DoAvgErrorPlus34Kt = False

            CreateAvgErrEXTRegion()

            'Plot the error area for elliptical
            If AnalyzedStorm_WantedItems.ErrorEllipse Then
                ' Hours up to 69 belong to PlotAvgError, so only the extended swath is handled for
                ' them here.
                If EllipseHr <= 69 Then GoTo Plot_Swath
                ' For example, EllipseHr 72 gives DisplayIndex 2, which reads AvgErrPlotEXT
                ' indices 72 through 107.
                DisplayIndex = EllipseHr - 70
                If AnalyzedStorm_DisplayedItems.ErrorEllipse Then
                    AnalyzedStorm_DisplayedItems.ErrorEllipse = False
                End If
                AnalyzedStorm_DisplayedItems.ErrorEllipse = True
                If GISFileToWrite <> "" And GISExportFieldType = GISExportField.ErrorCircle Then
                    Dim PointArray(36) As LatLon
                    For PolyIndex = 0 To 35 'x * 36 + y
                        PointArray(PolyIndex).Lat = AvgErrPlotEXT(DisplayIndex * 36 + PolyIndex).Lat
                        PointArray(PolyIndex).Lon = AvgErrPlotEXT(DisplayIndex * 36 + PolyIndex).Lon
                    Next PolyIndex
                    Call WriteGISToFile(PointArray, 36, "120", False, True)
                    ' After an ellipse export the swath section is skipped. Without an export,
                    ' control falls through and the swath is processed as well.
                    GoTo End_of_Ellipse
                End If
            End If

Plot_Swath:
            ' The extended swath starts from FcstLat/FcstLon at 72 hours, not from the Temp arrays
            ' staged above.
            pForecastLat = FcstLat(72)
            pForecastLon = -FcstLon(72)
            ErrorEXTRegion = AverageErrorEXTRegion
            GetBoundaryPoints(pForecastLat, pForecastLon, ErrorEXTRegion, NumBoundaryPoints)

            'Set the extended boundary point or in other words 96 -120 hr boundary array
            If AnalyzedStorm_DisplayedItems.ErrorSwathEXT Then
                AnalyzedStorm_DisplayedItems.ErrorSwathEXT = False
            End If

            ' ErrorSwathEXT was cleared just above, so this early exit leaves it False and skips
            ' saving the extended boundary.
            If AnalyzedStorm_WantedItems.ErrorEllipse And AnalyzedStorm_WantedItems.ErrorSwathEXT = False Then Exit Sub
            AnalyzedStorm_DisplayedItems.ErrorSwathEXT = True

            DisplayMode.ErrorSwathON = True
            If GISFileToWrite <> "" And GISExportFieldType = GISExportField.ErrorCircle Then
                Dim PointArray(NumBoundaryPoints) As LatLon
                For PolyIndex = 0 To NumBoundaryPoints - 1
                    PointArray(PolyIndex).Lat = BoundaryArray(PolyIndex).Lat
                    PointArray(PolyIndex).Lon = BoundaryArray(PolyIndex).Lon

                Next
                'make Polyline not Polygon so last point not connected to first.

                Call WriteGISToFile(PointArray, NumBoundaryPoints, "120", True, False)

            End If

End_of_Ellipse:
            DisplayMode.ErrorSwathON = True
            If Not theStorm Is Nothing Then
                ' On the ellipse-export path, BoundaryArray still holds whatever the last
                ' GetBoundaryPoints call produced.
                If BoundaryArray.Length > 0 Then
                    theStorm.SelectedAdvisory.SetBoundryExtArray(BoundaryArray)
                End If
            End If

        Catch ex As System.Exception
            TimedAlert("There was an error in PlotAvgErrorExtended routine")
        End Try
    End Sub


    ''' <summary>
    ''' Plots the forecast surface wind swath.
    ''' </summary>
    Private Sub PlotForecastWindSwath()

        Dim PointIndex, PolyIndex, WindSpeed As Short

        Try
            If AnalyzedStorm_WantedItems.WindSwath Then
                If AnalyzedStorm_DisplayedItems.WindSwath Then

                    For PolyIndex = 1 To AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_34KtSwaths
                    Next
                    For PolyIndex = 1 To AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_50KtSwaths
                    Next
                    For PolyIndex = 1 To AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_64KtSwaths
                    Next

                    ' The swath counters are reset only when a swath was already displayed; the
                    ' counting loop below then starts from zero.
                    AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_34KtSwaths = 0
                    AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_50KtSwaths = 0
                    AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_64KtSwaths = 0
                    AnalyzedStorm_DisplayedItems.WindSwath = False
                End If
                ' Recomputes the 34, 50 and 64 kt polygons and their Num..PolygonsDone counts
                ' before they are read below.
                ComputeForecastWindSwath()

                Dim LineColor As Color
                Dim BrushColor As Color
                Dim LineAlpha As Short = 0
                For WindSpeed = 1 To 3
                    Dim NumPolys As Short
                    Select Case WindSpeed
                        Case 1 'CHANGE IN NEW WW FOR 34Kts
                            LineColor = Current34KtColor
                            NumPolys = Num34KtPolygonsDone
                            LineAlpha = 40
                        Case 2
                            LineColor = Current50KtColor
                            NumPolys = Num50KtPolygonsDone
                            LineAlpha = 60
                        Case 3
                            LineColor = Current64KtColor
                            NumPolys = Num64KtPolygonsDone
                            LineAlpha = 80
                    End Select
                    ' Color.FromArgb(alpha, color) keeps the RGB and replaces only the alpha. The
                    ' line alpha rises from 40 to 60 to 80 for the stronger winds, and the brush
                    ' uses 150 on the same RGB.
                    LineColor = Color.FromArgb(LineAlpha, LineColor)
                    BrushColor = Color.FromArgb(150, LineColor)
                    ' Each polygon adds one to its speed's displayed counter. WindSwath becomes
                    ' True only if at least one polygon exists at some speed.
                    For PolyIndex = 1 To NumPolys
                        Select Case WindSpeed
                            Case 1
                            Case 2
                            Case 3
                        End Select
                        Select Case WindSpeed
                            Case 1
                                AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_34KtSwaths = AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_34KtSwaths + 1
                            Case 2
                                AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_50KtSwaths = AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_50KtSwaths + 1
                            Case 3
                                AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_64KtSwaths = AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_64KtSwaths + 1
                        End Select
                        AnalyzedStorm_DisplayedItems.WindSwath = True
                    Next  'polyindex
                Next WindSpeed

                ' The export writes the AvgErrPlot ring for EllipseHr, closed and titled "0", the
                ' same data PlotAvgError writes for the plus-34 ellipse.
                If GISFileToWrite <> "" And GISExportFieldType = GISExportField.ErrorCircle Then
                    Dim PointArray34kt(36) As LatLon
                    For PointIndex = 0 To 35 'x * 36 + y
                        PointArray34kt(PointIndex).Lat = AvgErrPlot(EllipseHr * 36 + PointIndex).Lat
                        PointArray34kt(PointIndex).Lon = AvgErrPlot(EllipseHr * 36 + PointIndex).Lon
                    Next PointIndex
                    PointArray34kt(36).Lat = PointArray34kt(0).Lat
                    PointArray34kt(36).Lon = PointArray34kt(0).Lon
                    Call WriteGISToFile(PointArray34kt, 36, "0", False, False)
                End If
            End If
        Catch
            TimedAlert("There was an error generated in PlotForecastWindSwath ")
        End Try

    End Sub
    ''' <summary>
    ''' Labels the QPF rain polygons for the chosen day and can export them, with each polygon's
    ''' rain amount in hundredths as its title.
    ''' </summary>
    Public Sub PlotQPF()

        Dim i As Short
        Dim NP As Short
        Dim PointIndex As Single
        Dim NumItems As Integer
        Dim NewPoly As Boolean
        Dim LastPolygonItemIndex As Short
        Dim RainAmount As Single
        Dim TitleOnly As Boolean
        Dim TitleString As String = ""
        Dim polycolor As Short

        Try
            For i = 0 To QPFPolygons - 1
                If i > 0 Then
                    ' NP is where polygon i starts in the flat QPFPolygonPoints list, the sum of
                    ' all earlier counts. For example, counts 5, 8 and 4 start at 0, 5 and 13. It
                    ' advances before the day filter, so skipped polygons still move the offset.
                    NP = NP + QPFPolyNumItems(i - 1)
                Else
                    NP = 0
                End If

                ' Only polygons whose day matches QPFDayChosen are processed. The rest still count
                ' toward NP.
                If QPFDayNumber(i) <> QPFDayChosen Then GoTo Next_Polygon

                NumItems = QPFPolyNumItems(i)
                ' After this loop this holds the index of the last polygon for the chosen day,
                ' which the export pass uses to mark the final write.
                LastPolygonItemIndex = i
                'save number of the max item in each polygon
                Dim MaxNumberOfItems As Integer
                If NumItems > MaxNumberOfItems Then MaxNumberOfItems = NumItems

                If PlotQPFTitleOnly = False Then
                    RainAmount = Val(QPFPolyRainAmount(i))
                    ' The match is on the exact string with its trailing space, so "0.01" without
                    ' the space takes the other color value.
                    If QPFPolyRainAmount(i) = "0.01 " Then
                        polycolor = 60
                    Else
                        polycolor = 20
                    End If

                    For PointIndex = NP To (NP + NumItems) - 1
                    Next PointIndex
                End If
                TitleString = QPFPolyRainAmount(i) + " " + """"

Next_Polygon:
            Next i

            Call DoQPFLabel()

            ' Rain polygons are exported under the PopupWind code, not ErrorCircle.
            If GISFileToWrite <> "" And GISExportFieldType = GISExportField.PopupWind Then
                For i = 0 To QPFPolygons - 1

                    If i > 0 Then
                        NP = NP + QPFPolyNumItems(i - 1)
                        ' The first polygon in the list is written with NewPoly False and every
                        ' later one with True, whether or not earlier polygons were skipped by the
                        ' day filter.
                        NewPoly = True
                    Else
                        NP = 0
                        NewPoly = False
                    End If
                    If QPFDayNumber(i) <> QPFDayChosen Then GoTo Next_Polygan_Loop

                    NumItems = QPFPolyNumItems(i)
                    ' A bound of NumItems - 1 gives exactly NumItems points with no closing
                    ' duplicate.
                    Dim PointArray(NumItems - 1) As LatLon
                    For PointIndex = 0 To QPFPolyNumItems(i) - 1
                        PointArray(PointIndex).Lat = QPFPolygonPoints(NP + PointIndex).Lat
                        PointArray(PointIndex).Lon = QPFPolygonPoints(NP + PointIndex).Lon

                    Next PointIndex
                    ' TitleOnly is never reset, but it turns True only at the last matching
                    ' polygon, so only the final write carries it.
                    If i = LastPolygonItemIndex Then TitleOnly = True
                    Dim mytitle As String = ""
                    ' With Option Strict Off the amount string is multiplied as a number. For
                    ' example, "0.25" becomes 25 and is written as "25", with the leading space
                    ' from Str trimmed off.
                    mytitle = LTrim(Str(Val(QPFPolyRainAmount(i) * 100)))
                    Call WriteGISToFile(PointArray, NumItems, mytitle, NewPoly, TitleOnly)
Next_Polygan_Loop:
                Next i
            End If
        Catch ex As System.Exception
            TimedAlert("There was an error generated in PlotQPF routine")
        End Try
    End Sub

    ''' <summary>
    ''' Draws a 34/50/64 kt probability box and a name label for each location with a non-zero
    ''' probability, then adds the probabilities legend.
    ''' </summary>
    Private Sub PlotWindProbabilities()

        Dim Pt1 As LatLon
        Dim PointIndex As Integer
        Dim GridNumber As Short
        Dim BoxName, BoxName34, BoxName50, BoxName64 As String
        BoxName = " " : BoxName34 = " " : BoxName50 = " " : BoxName64 = " "
        Dim BoxNamePen As New Pen(System.Drawing.Color.Black, 2)
        Dim BoxNameFont As New Font("Arial", CSng(8), FontStyle.Regular)


        ' Boxes are drawn only when ScreenWidth is 80 or less. On a wider view the routine returns
        ' before ProbsBoxCount is reset.
        If ScreenWidth > 80 Then Exit Sub


        ' After the loop, ProbsBoxCount holds the number of boxes actually drawn.
        ProbsBoxCount = 0

        For PointIndex = 1 To TotalWindProbabilityLocations

            ' Locations where all three probabilities are zero get neither a box nor a label.
            If Advisory1(CurrentStormThisRecord).WindProb34kt(PointIndex) = 0 AndAlso Advisory1(CurrentStormThisRecord).WindProb50kt(PointIndex) = 0 AndAlso Advisory1(CurrentStormThisRecord).WindProb64kt(PointIndex) = 0 Then GoTo Next_Windprob_Point

            Pt1.Lat = WindProbLoc(PointIndex).Lat
            Pt1.Lon = WindProbLoc(PointIndex).Lon

            ' Locations from 246 up are drawn at the advisory's forecast positions instead of
            ' WindProbLoc. For example, 250 gives GridNumber 5, which is hr72 and uses
            ' F72HrLat/F72HrLon. A GridNumber above 7 keeps the WindProbLoc position.
            If PointIndex >= 246 Then
                'Change in new WW for turning off center posits
                If FcstPositProbsOff = True Then GoTo Next_Windprob_Point
                GridNumber = PointIndex - 245
                Select Case GridNumber
                    Case ProbArrayIndex.hr12
                        Pt1.Lat = Advisory1(CurrentStormThisRecord).F12HrLat
                        Pt1.Lon = Advisory1(CurrentStormThisRecord).F12HrLon
                    Case ProbArrayIndex.hr24
                        Pt1.Lat = Advisory1(CurrentStormThisRecord).F24HrLat
                        Pt1.Lon = Advisory1(CurrentStormThisRecord).F24HrLon
                    Case ProbArrayIndex.hr36
                        Pt1.Lat = Advisory1(CurrentStormThisRecord).F36HrLat
                        Pt1.Lon = Advisory1(CurrentStormThisRecord).F36HrLon
                    Case ProbArrayIndex.hr48
                        Pt1.Lat = Advisory1(CurrentStormThisRecord).F48HrLat
                        Pt1.Lon = Advisory1(CurrentStormThisRecord).F48HrLon
                    Case ProbArrayIndex.hr72
                        Pt1.Lat = Advisory1(CurrentStormThisRecord).F72HrLat
                        Pt1.Lon = Advisory1(CurrentStormThisRecord).F72HrLon
                    Case ProbArrayIndex.hr96
                        Pt1.Lat = Advisory1(CurrentStormThisRecord).F96HrLat
                        Pt1.Lon = Advisory1(CurrentStormThisRecord).F96HrLon
                    Case ProbArrayIndex.hr120
                        Pt1.Lat = Advisory1(CurrentStormThisRecord).F120HrLat
                        Pt1.Lon = Advisory1(CurrentStormThisRecord).F120HrLon
                End Select
            End If

            ProbsBoxCount = ProbsBoxCount + 1

            ' Str puts a leading space before non-negative numbers, so LTrim is needed for the box
            ' text.
            BoxName34 = LTrim(Str(Advisory1(CurrentStormThisRecord).WindProb34kt(PointIndex)))
            BoxName50 = LTrim(Str(Advisory1(CurrentStormThisRecord).WindProb50kt(PointIndex)))
            BoxName64 = LTrim(Str(Advisory1(CurrentStormThisRecord).WindProb64kt(PointIndex)))
            ' The longitude is negated to match the map's sign, as the error-swath routines do.
            Call DrawProbabilitiesBoxes(My.Forms.Ellaza.StormMap, -Pt1.Lon, Pt1.Lat, 2, Color.Black, BoxName34, BoxName50, BoxName64)

            BoxName = WindProbLoc(PointIndex).Name
            Call TextLabelHere(-Pt1.Lon, Pt1.Lat, BoxName, 15, 0, 10, 0, Color.Black, True, BoxNamePen, BoxNameFont, "", 0)
Next_Windprob_Point:
        Next PointIndex
        ' The legend is drawn once, after all boxes, even when every location was skipped.
        Call DoProbabilitiesLabel()
    End Sub


End Module
