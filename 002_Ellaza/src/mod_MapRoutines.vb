' Draws the map's legends and labels, decodes advisory files and builds the geometry that relates
' counties to a storm's forecast. Most legend routines check a LabelsWanted flag, place text
' through mod_MapLinesBoxes.TextLabelHere against the current view extent, and record what they
' drew in LabelsDisplayed; DrawMapRelativeItems calls them in a fixed order. GetAdvisoryData fills
' the shared Advisory1 records. RestorePreviousStormDisplay calls it and then, like
' DoAnalysisPlot, runs ComputeFcstHours, ComputeHrlyPosits and ComputeHrlyRanges in that order,
' stopping as soon as ErrorFoundInStormComputation is set. The error-cone, QPF and boundary
' routines build GDI+ regions and tables in degrees, and pass results through module-level arrays
' and flags rather than return values.
Imports ThinkGeo.MapSuite.Core

Module mod_MapRoutines
    ''' <summary>
    ''' Translates WindDisplayType into the two AnalyzedStorm_WantedItems ellipse flags, which are
    ''' set independently for rings and donuts, then refreshes the map so the drawing picks them up.
    ''' A value outside the four named cases falls back to donuts only, the same result as
    ''' WindDonutsOnly.
    ''' </summary>
    Public Sub DoWindRingDisplay()
        Select Case WindDisplayType
            Case WindDisplay.NoWindRings
                AnalyzedStorm_WantedItems.WindRingEllipse = False
                AnalyzedStorm_WantedItems.WindDonutEllipse = False
            Case WindDisplay.WindDonutsOnly
                AnalyzedStorm_WantedItems.WindRingEllipse = False
                AnalyzedStorm_WantedItems.WindDonutEllipse = True
            Case WindDisplay.WindRingsOnly
                AnalyzedStorm_WantedItems.WindRingEllipse = True
                AnalyzedStorm_WantedItems.WindDonutEllipse = False
            Case WindDisplay.WindRingsAndDonuts
                AnalyzedStorm_WantedItems.WindRingEllipse = True
                AnalyzedStorm_WantedItems.WindDonutEllipse = True
            Case Else
                AnalyzedStorm_WantedItems.WindRingEllipse = False
                AnalyzedStorm_WantedItems.WindDonutEllipse = True
        End Select
        ' Refresh asks the map to redraw, so the flag pair just set is used on the next paint.
        Ellaza.StormMap.Refresh()
    End Sub
    ''' <summary>
    ''' Produces the QPF legend text for the chosen day, then one rain-amount label per polygon of
    ''' that day, placed at the polygon vertex nearest the centre of the current map view.
    ''' LabelsDisplayed.QPFLegend, LabelsDisplayed.QPFLabels and NumberOfQPFLabels record what was
    ''' placed so the next call can clear it.
    ''' </summary>
    Public Sub DoQPFLabel()
        Dim NumItemsPreviousPolygons As Short
        Dim YCoord, YMid, XMid As Single
        Dim QPFDayChoice As Short
        Dim QPFMonthChoice As Short
        Dim QPFDayOfMonthChoice As Short
        Dim QPFHourChoice As Short
        Dim QPFYearChoice As Short
        Dim XCoord As Single
        Dim PolyIndex As Short
        Dim QPFYearString As String = ""
        Dim QPFTimeSuffix As String
        Dim QPFLabel As String
        Dim QPFLabelLen As Short
        Dim QPFLabelIndex As Short
        Dim Diff As Single
        Dim MinDiff As Single
        Dim FontUsed As Font
        Dim TextPen As Pen
        Dim Err1, Err2, Err3, Err4, Err7 As Exception
        Dim DT As DataTable, DT1 As DataTable
        Dim DC As DataColumn, DC1 As DataColumn
        Dim DR As DataRow, DR1 As DataRow
        Dim UprRightLat, UprRightLon As Double
        Dim LowerLeftLonDeg, LowerLeftLatDeg, LowerLeftLonDegY, LowerLeftLatDegY As Double

        QPFTimeSuffix = ""
        QPFLabel = ""
        ' The polygon labels are tied to the legend switch. Whatever LabelsWanted.QPFLegend holds
        ' is copied into QPFLabels, so turning the legend off also removes the per-polygon labels
        ' handled in the second half.
        LabelsWanted.QPFLabels = LabelsWanted.QPFLegend
        If LabelsWanted.QPFLegend Then
            'first, remove any previous lines
            Try
                ' The displayed flag is cleared before rebuilding. If the block below throws, the
                ' empty Catch swallows the error and the flag stays False, because it is only set
                ' True at the end of that block.
                If LabelsDisplayed.QPFLegend Then LabelsDisplayed.QPFLegend = False
            Catch Err1
            End Try
            Try
                'get the date info
                QPFDayChoice = QPFDayChosen
                ' All date parts come from the one QPFDTG entry for the chosen day, so month, day,
                ' hour and year always describe the same moment.
                QPFMonthChoice = Month(QPFDTG(QPFDayChoice))
                QPFDayOfMonthChoice = DateAndTime.Day(QPFDTG(QPFDayChoice))
                QPFHourChoice = Hour(QPFDTG(QPFDayChoice))
                QPFYearChoice = Year(QPFDTG(QPFDayChoice))
                ' Str puts a leading space before a non-negative number, so Right(…, 2) still
                ' yields the last two digits of a four-digit year.
                QPFYearString = Right(Str(QPFYearChoice), 2)
                ' Month and day are padded to two digits by prefixing "00" and keeping the right
                ' two characters, e.g. month 3 and day 9 give "03/09". The two leading spaces
                ' separate the time from the title.
                QPFTimeSuffix = "  " & Right("00" & LTrim(Str(QPFMonthChoice)), 2) & "/" & Right("00" & LTrim(Str(QPFDayOfMonthChoice)), 2) & "/" & QPFYearString
                ' The hour gets the same two-digit padding and then the first character of
                ' FcstHourSuffix(1), e.g. hour 6 gives "06" followed by that character.
                QPFTimeSuffix = RTrim(QPFTimeSuffix) & "  " & Right("00" & LTrim(Str(QPFHourChoice)), 2) & Left(FcstHourSuffix(1), 1)
                ' The label is the QPFTitle text for the chosen day, then the time suffix, then a
                ' caution about the track.
                QPFLabel = QPFTitle(QPFDayChoice) & QPFTimeSuffix & " - Forecast may not reflect the latest storm forecast track"
                'if display without storm is on, then change the label
                If DisplayWithoutStorm Then
                    QPFLabel = QPFTitle(QPFDayChoice) & QPFTimeSuffix
                End If
                'Legend label
                LowerLeftLonDeg = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X
                ' Both legend anchors derive from the lower-left corner of the view as read at
                ' call time, so after a zoom or pan the routine must be called again to move them.
                LowerLeftLatDeg = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
                '
                DT = New DataTable
                DC = New DataColumn("NaEllaza")
                DC.DataType = System.Type.GetType("System.String")
                DT.Columns.Add(DC)
                '
                DR = DT.NewRow()
                DR("NaEllaza") = "." & Space(374) & "."
                DT.Rows.Add(DR)
                ' This anchor sits one twentieth of the view width in from the left edge, on the
                ' bottom edge, e.g. a 40-degree-wide view puts it 2 degrees right of the corner.
                LowerLeftLonDegY = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 1 / 20
                LowerLeftLatDegY = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
                'add the text
                DT1 = New DataTable
                DC1 = New DataColumn("NaEllaza")
                DC1.DataType = System.Type.GetType("System.String")
                DT1.Columns.Add(DC1)
                'create new row
                DR1 = DT1.NewRow()
                DR1("NaEllaza") = QPFLabel
                DT1.Rows.Add(DR1)
                '
                LabelsDisplayed.QPFLegend = True
            Catch Err2
            End Try
            '
        Else
            Try
                'take them away
                If LabelsDisplayed.QPFLegend Then
                    LabelsDisplayed.QPFLegend = False
                End If
            Catch Err3
            End Try
        End If
        '
        ' Handle the QPFLabels
        If LabelsWanted.QPFLabels Then
            Try
                If LabelsDisplayed.QPFLabels Then
                    For PolyIndex = 1 To NumberOfQPFLabels
                    Next PolyIndex
                    ' Clearing the flag and resetting NumberOfQPFLabels to zero makes the
                    ' numbering of the new labels start again at 1.
                    LabelsDisplayed.QPFLabels = False
                    NumberOfQPFLabels = 0
                End If
            Catch Err4
            End Try
            If LabelsWanted.QPFLabels Then
                ' Despite their names, UprRightLon and UprRightLat hold the centre of the current
                ' view: the lower-left corner plus half the width and half the height.
                UprRightLon = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 1 / 2
                UprRightLat = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y + Ellaza.StormMap.CurrentExtent.Height * 1 / 2
                ' QPFPolygonPoints stores every polygon's vertices back to back, and
                ' QPFPolyNumItems gives each polygon's count. The running sum of the earlier
                ' counts is therefore this polygon's first index, e.g. counts 5, 8 and 6 give
                ' starts 0, 5 and 13. The sum covers polygons of every day because they share the
                ' one array.
                For PolyIndex = 0 To QPFPolygons - 1
                    If PolyIndex > 0 Then
                        NumItemsPreviousPolygons = NumItemsPreviousPolygons + QPFPolyNumItems(PolyIndex - 1)
                    Else
                        NumItemsPreviousPolygons = 0
                    End If
                    ' Polygons for other days are skipped here, after their vertex count has
                    ' already been added to the running offset, which keeps later start indices
                    ' right.
                    If QPFDayNumber(PolyIndex) <> QPFDayChosen Then
                    Else
                        QPFLabelLen = QPFPolyNumItems(PolyIndex)
                        ' The label text is the stored rain amount, a space and a double-quote
                        ' character, e.g. an amount of 1.5 gives 1.5, a space and a double quote.
                        QPFLabel = QPFPolyRainAmount(PolyIndex) & " """
                        FontUsed = New Font("Arial", 8, FontStyle.Regular)
                        TextPen = New Pen(Color.Black, 2)
                        ' MinDiff starts far above any plausible distance, so the polygon's first
                        ' vertex becomes the first candidate.
                        MinDiff = 100000
                        'figure out moving down the items, which is the closest to the map center
                        For QPFLabelIndex = NumItemsPreviousPolygons To NumItemsPreviousPolygons + QPFLabelLen - 1
                            ' Stored longitudes have the opposite sign to map X, hence the
                            ' negation. Closeness is measured as |dx| + |dy| rather than
                            ' straight-line distance, and strict < keeps the earliest vertex when
                            ' two tie.
                            XCoord = -QPFPolygonPoints(QPFLabelIndex).Lon - UprRightLon
                            YCoord = QPFPolygonPoints(QPFLabelIndex).Lat - UprRightLat
                            Diff = System.Math.Abs(XCoord) + System.Math.Abs(YCoord)
                            If Diff < MinDiff Then
                                MinDiff = Diff
                                XMid = -QPFPolygonPoints(QPFLabelIndex).Lon
                                YMid = QPFPolygonPoints(QPFLabelIndex).Lat
                            End If
                        Next QPFLabelIndex
                        ' The counter is raised before the call, so labels are numbered from 1 and
                        ' the index passed to TextLabelHere equals the running NumberOfQPFLabels.
                        NumberOfQPFLabels = NumberOfQPFLabels + 1
                        mod_MapLinesBoxes.TextLabelHere(XMid, YMid, QPFLabel, 0, 0, 45, 0, Color.Black, True, TextPen, FontUsed, "QPFLabel", NumberOfQPFLabels)
                        ' This is set only when at least one polygon belongs to the chosen day;
                        ' otherwise the labels stay marked as not displayed.
                        LabelsDisplayed.QPFLabels = True
                    End If
                Next PolyIndex
            End If
            '
        Else
            Try
                If LabelsDisplayed.QPFLabels Then
                    For PolyIndex = 1 To NumberOfQPFLabels
                    Next PolyIndex
                    LabelsDisplayed.QPFLabels = False
                    NumberOfQPFLabels = 0
                End If
            Catch Err7
            End Try
            '
        End If
    End Sub
    ''' <summary>
    ''' Fills NHCHrlyErrorDeg with an error radius in degrees for hours 0 to 72, scaled by Ratio.
    ''' When County is 0 or more, it then returns through InConeHrs the first hour at which the
    ''' nearest of that county's five sampling points lies closer than the radius to the forecast
    ''' centre FcstLat/FcstLon, or -1 when no hour qualifies. The table stays filled after the call.
    ''' </summary>
    Public Sub ComputeCountyInErrorCone(ByVal Ratio As Single, ByRef InConeHrs As Short, ByVal County As Short)
        Dim InConeMiles As Short
        Dim AngleOfLandCrossing As Single
        Dim AngleO2 As Short
        Dim MinRad As Single
        Dim TravelTime As Single
        Dim DeltaY As Single
        Dim LonADistAbs As Single
        Dim BspLon As Single
        Dim BspLat As Single
        Dim Err1 As Exception
        Dim Index As Short
        Dim DeltaX As Single
        Dim DeltaLatDeg As Single
        Dim DeltaLonDeg As Single
        Dim DistToArea As Single
        Dim HrsBeforeLdf As Short
        Dim HrIndex As Short
        'first, we need to get the parameters of the forecast at a certain time
        Try
            ' -1 is the "never inside" answer that ComputeDecisionAlert tests with < 0. Setting it
            ' first means an early return or a caught exception still leaves that answer.
            InConeHrs = -1
            ' A zero or negative ratio would collapse or invert the radius, so it is treated as 1.
            ' Ratio is passed ByVal, so the caller's variable is not changed.
            If Ratio <= 0 Then
                Ratio = 1
            End If
            For HrsBeforeLdf = 0 To 72
                'if the storm stopped this hour then use the last errors
                If HrsBeforeLdf > StormStoppedThisHour Then
                    For HrIndex = HrsBeforeLdf To 72
                        NHCHrlyErrorDeg(HrIndex) = NHCHrlyErrorDeg(HrsBeforeLdf - 1)
                    Next
                    Exit For
                End If
                ' Piecewise linear interpolation of the basin error in miles between its values at
                ' 0, 12, 24, 36, 48 and 72 hours and the value after 72. Each segment reaches its
                ' end value at the last hour of its case (9, 21, 33, 45, 69, 72). E.g.
                ' BasinErrorMiles12 = 30 and BasinErrorMiles24 = 54 give hour 15 = 30 + (24 / 12)
                ' × 6 = 42 miles.
                Select Case HrsBeforeLdf
                    Case 0 '0 hours
                        NHCHrlyErrorDeg(HrsBeforeLdf) = BasinErrorMiles0
                    Case 1 To 9 '1 through 9 hours
                        NHCHrlyErrorDeg(HrsBeforeLdf) = BasinErrorMiles0 + (BasinErrorMiles12 - BasinErrorMiles0) / (9) * HrsBeforeLdf
                    Case 10 To 21 '10 through 21 hours
                        NHCHrlyErrorDeg(HrsBeforeLdf) = BasinErrorMiles12 + (BasinErrorMiles24 - BasinErrorMiles12) / (12) * (HrsBeforeLdf - 9)
                    Case 22 To 33 '22 through 33 hours
                        NHCHrlyErrorDeg(HrsBeforeLdf) = BasinErrorMiles24 + (BasinErrorMiles36 - BasinErrorMiles24) / (12) * (HrsBeforeLdf - 21)
                    Case 34 To 45 '34 through 45 hours
                        NHCHrlyErrorDeg(HrsBeforeLdf) = BasinErrorMiles36 + (BasinErrorMiles48 - BasinErrorMiles36) / (12) * (HrsBeforeLdf - 33)
                    Case 46 To 69 '46 through 69 hours
                        NHCHrlyErrorDeg(HrsBeforeLdf) = BasinErrorMiles48 + (BasinErrorMiles72 - BasinErrorMiles48) / (24) * (HrsBeforeLdf - 45)
                    Case 70 To 72 '70 through 72 hours
                        NHCHrlyErrorDeg(HrsBeforeLdf) = BasinErrorMiles72 + (BasinErrorMiles72Plus3 - BasinErrorMiles72) / (3) * (HrsBeforeLdf - 69)
                End Select

                ' Miles become degrees at 60 miles per degree and are then scaled by Ratio, e.g.
                ' 42 miles with Ratio 2 gives 0.7 × 2 = 1.4 degrees.
                NHCHrlyErrorDeg(HrsBeforeLdf) = NHCHrlyErrorDeg(HrsBeforeLdf) / 60 * Ratio
            Next
            'If the County Index is less than zero, return
            If County < 0 Then Exit Sub
            For HrsBeforeLdf = 0 To 72
                ' DistToArea restarts each hour, so the minimum is taken over that hour's five
                ' sampling points alone.
                DistToArea = 10000 'Max error in miles
                'Only consider the sampling points of the county
                For Index = 0 To 4
                    ' Each county in EdgeCoordsArray carries five sampling points, indices 0 to 4,
                    ' and each is tested against this hour's centre.
                    BspLat = EdgeCoordsArray(County).Lat(Index)
                    BspLon = EdgeCoordsArray(County).Lon(Index)
                    DeltaX = BspLat - FcstLat(HrsBeforeLdf)
                    DeltaY = BspLon - FcstLon(HrsBeforeLdf)
                    ' The mean latitude of point and centre picks the longitude shrink factor;
                    ' GetLonLatRatio leaves it in the shared LonToLatRatio, which is read just
                    ' below.
                    LonADistAbs = (BspLat + FcstLat(HrsBeforeLdf)) / 2
                    GetLonLatRatio(LonADistAbs)
                    'avoid division by zero when DeltaY = 0
                    If DeltaY = 0 Then DeltaY = 0.1
                    If DeltaY < 0 Then
                        AngleO2 = 270
                    Else
                        AngleO2 = 90
                    End If
                    AngleOfLandCrossing = AngleO2 + System.Math.Atan(DeltaX / DeltaY) * 180 / 3.1416F
                    AngleOfLandCrossing = CInt(AngleOfLandCrossing / 10)
                    AngleOfLandCrossing = AngleOfLandCrossing + 18
                    If AngleOfLandCrossing > 36 Then AngleOfLandCrossing = AngleOfLandCrossing - 36
                    DeltaLatDeg = System.Math.Abs(FcstLat(HrsBeforeLdf) - BspLat)
                    ' The longitude difference is multiplied by LonToLatRatio so both differences
                    ' are in latitude-sized degrees before they are combined.
                    DeltaLonDeg = System.Math.Abs(FcstLon(HrsBeforeLdf) - BspLon) * LonToLatRatio
                    'avoid division by zero
                    If DeltaLonDeg = 0 Then DeltaLonDeg = 0.0001
                    ' atan, then cos, then division gives the hypotenuse sqrt(dLat² + dLon²). E.g.
                    ' dLat 0.3 and dLon 0.4 give an angle near 0.6435 radians, cosine 0.8, and
                    ' distance 0.4 / 0.8 = 0.5 degrees.
                    MinRad = System.Math.Atan(DeltaLatDeg / DeltaLonDeg)
                    TravelTime = System.Math.Cos(MinRad)
                    DeltaX = DeltaLonDeg / TravelTime
                    ' Keeps the nearest sampling point and also stores its distance in whole miles
                    ' (×60, rounded by CInt) for the test after the loop.
                    If DeltaX < DistToArea Then
                        DistToArea = DeltaX
                        InConeMiles = CInt(DeltaX * 60)
                    End If
                Next
                ' Both sides are in miles; the radius is brought back from degrees by ×60. Strict
                ' < puts a point exactly on the edge outside, and the first hour that passes ends
                ' the search.
                If InConeMiles < NHCHrlyErrorDeg(HrsBeforeLdf) * 60 Then
                    InConeHrs = HrsBeforeLdf
                    Exit For
                End If
            Next
        Catch Err1
            ' Any exception is reported through TimedAlert, and InConeHrs stays -1.
            TimedAlert("There was an error generated in ComputeCountyInErrorCone: " & Err1.Message)
        End Try
    End Sub
    ''' <summary>
    ''' For each QPF polygon, builds a GDI+ region from its vertices. For each county with a
    ''' sampling point inside, it raises that county's QPFAmountDay entry for the polygon's day to
    ''' the polygon's rain amount in hundredths, so overlapping polygons leave the largest amount.
    ''' </summary>
    Public Sub IsInQPFPolygon()
        Dim NumberOfPoints As Long
        Dim PolyCenter As Short
        Dim PolySide As Short
        Dim PolyCorner As Short
        Dim RainTotalHundredsOfInches As Short
        Dim QPFSamplingPoint As Short
        Dim Err1 As Exception
        Dim RainClass As Short
        Dim NumItemsPreviousPolygons As Short

        ' The wait cursor is switched off in the Catch and again after the Try, so it goes off
        ' whether or not an exception occurs.
        Ellaza.WaitCursorOn()
        Try
            For PolyCenter = 0 To QPFPolygons - 1
                '
                If PolyCenter > 0 Then
                    NumItemsPreviousPolygons = NumItemsPreviousPolygons + QPFPolyNumItems(PolyCenter - 1)
                Else
                    ' The running offset starts at 1, one past the first point, because the corner
                    ' loop reads PolyCorner - 1 as each segment's start. E.g. counts 5 and 8 make
                    ' polygon 0 read points 0 to 4, and polygon 1 start its loop at 6, reading
                    ' points 5 to 12.
                    NumItemsPreviousPolygons = 1
                End If
                NumberOfPoints = QPFPolyNumItems(PolyCenter)
                Dim ClosedPolygon As System.Drawing.Drawing2D.GraphicsPath
                Dim LineFirstPoint, LinePoint2 As System.Drawing.PointF
                ClosedPolygon = New System.Drawing.Drawing2D.GraphicsPath
                LineFirstPoint = New System.Drawing.PointF
                LinePoint2 = New System.Drawing.PointF
                ' N points give N - 1 segments here; CloseFigure then adds the edge from the last
                ' point back to the first.
                For PolyCorner = NumItemsPreviousPolygons To NumItemsPreviousPolygons + NumberOfPoints - 2
                    LineFirstPoint.X = -QPFPolygonPoints(PolyCorner - 1).Lon
                    LineFirstPoint.Y = QPFPolygonPoints(PolyCorner - 1).Lat
                    LinePoint2.X = -QPFPolygonPoints(PolyCorner).Lon
                    LinePoint2.Y = QPFPolygonPoints(PolyCorner).Lat
                    ClosedPolygon.AddLine(LineFirstPoint, LinePoint2)
                Next PolyCorner
                ClosedPolygon.CloseFigure()

                Dim QPFPolyRegion As Region
                ' The region is in degrees ×100 with negated longitude, and the county points are
                ' tested in that same form.
                QPFPolyRegion = New System.Drawing.Region(ClosedPolygon)
                QPFPolyRegion.Transform(New System.Drawing.Drawing2D.Matrix(100, 0, 0, 100, 0, 0))
                ' The loop variable walks the counties with computed winds, indexing
                ' EdgeCoordsArray, and each county's five sampling points are tested.
                For PolySide = 0 To NumCountiesWithWindsComputed - 1
                    For QPFSamplingPoint = 0 To 4
                        If QPFPolyRegion.IsVisible(-EdgeCoordsArray(PolySide).Lon(QPFSamplingPoint) * 100, EdgeCoordsArray(PolySide).Lat(QPFSamplingPoint) * 100) Then
                            ' Val reads the leading number of the stored text, so "1.25" becomes
                            ' 125 hundredths; text with no leading number gives 0.
                            RainTotalHundredsOfInches = CShort(Val(QPFPolyRainAmount(PolyCenter)) * 100)
                            If RainTotalHundredsOfInches >= 100 Then
                                RainClass = 2
                            End If
                            ' The stored value is only raised, never lowered, so a larger value
                            ' left from an earlier call is kept.
                            If RainTotalHundredsOfInches > EdgeCoordsArray(PolySide).QPFAmountDay(QPFDayNumber(PolyCenter)) Then
                                EdgeCoordsArray(PolySide).QPFAmountDay(QPFDayNumber(PolyCenter)) = RainTotalHundredsOfInches
                            End If
                        End If
                    Next QPFSamplingPoint
                Next PolySide
            Next PolyCenter
            '
        Catch Err1
            Ellaza.WaitCursorOff()
        End Try
        '
        Ellaza.WaitCursorOff()
    End Sub
    ''' <summary>
    ''' Writes the DecArcMessage lines into a band at the bottom of the view, after DoBlankLineLabel
    ''' is called for the same tag and line count, and marks the legend as displayed. Only messages
    ''' 1 to 3 have cases, so a line count above 3 repeats the third text and offset.
    ''' </summary>
    Public Sub DoDecisionArcLegend()
        Dim SpacingPerLine As Short
        Dim TextBoxStart As Single
        Dim TextSpacing As Single
        Dim TextBoxLat As Single
        Dim TextBoxLon As Short
        Dim I As Short
        Dim DecisionArcLine1 As String = ""
        Dim DecisionArcLine2 As String = ""
        Dim BoxX As Double
        Dim Text As String
        Dim HasBox As Boolean
        Dim TextPen As Pen
        Dim TextFont As Font
        Dim TextRotation As Single
        Dim TextForeColor As Color
        Dim UprLat As Double
        Dim Err1, Err3 As Exception

        If LabelsWanted.DecisionArcLegend Then
            Try
                If LabelsDisplayed.DecisionArcLegend Then
                    For I = 1 To DecArcNumberOfLines
                    Next I
                    LabelsDisplayed.DecisionArcLegend = False
                End If
            Catch Err1
                LabelsDisplayed.DecisionArcLegend = False
            End Try
            DoBlankLineLabel("DecArcLegend", "bottom", DecArcNumberOfLines)
            BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X
            UprLat = Ellaza.StormMap.CurrentExtent.UpperLeftPoint.Y
            TextSpacing = Ellaza.StormMap.CurrentExtent.Width / 40
            TextBoxLat = 0
            For I = 1 To DecArcNumberOfLines
                'First do the text out
                Text = ""
                TextForeColor = Color.Black
                HasBox = False
                TextPen = New Pen(Color.Black, 2)
                TextFont = New Font("Arial", 8, FontStyle.Regular)
                TextRotation = 0
                TextBoxStart = Ellaza.StormMap.CurrentExtent.Width / 6.5
                ' UprLat is reset to the bottom edge on every pass, replacing the top edge read
                ' before the loop, so each line is anchored to the bottom of the view.
                UprLat = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
                SpacingPerLine = 20  'about the size of an 8 pt type face
                TextBoxLon = -5
                Select Case I
                    Case 1
                        DecisionArcLine1 = DecArcMessage(1)
                        'Position the text in from the bottom for each line
                        TextBoxLat = TextBoxLon - SpacingPerLine * (DecArcNumberOfLines - 1)
                    Case 2
                        DecisionArcLine1 = DecArcMessage(2)
                        TextBoxLat = TextBoxLon - SpacingPerLine * (DecArcNumberOfLines - 2)
                    Case 3
                        DecisionArcLine1 = DecArcMessage(3)
                        TextBoxLat = TextBoxLon - SpacingPerLine * (DecArcNumberOfLines - 3)
                End Select
                Text = DecisionArcLine1
                TextForeColor = System.Drawing.Color.Black
                mod_MapLinesBoxes.TextLabelHere(BoxX, UprLat, Text, TextRotation, TextBoxLat, 250, 0, TextForeColor, HasBox, TextPen, TextFont, "DecArcLegend", I)
            Next I
            LabelsDisplayed.DecisionArcLegend = True
        Else
            Try
                If LabelsDisplayed.DecisionArcLegend Then
                    For I = 1 To DecArcNumberOfLines
                    Next I
                    LabelsDisplayed.DecisionArcLegend = False
                End If
            Catch Err3
                LabelsDisplayed.DecisionArcLegend = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Derives the scan box corners from the centre HistoricScanPlacement and the width and height
    ''' lists, or zeroes the centre when HistoricScanAllAreas is set.
    ''' </summary>
    Public Sub ComputeHistoricScanPlacement()

        If HistoricScanAllAreas Then
            HistoricScanPlacement.Lat = 0
            HistoricScanPlacement.Lon = 0
        Else
            ' Each list step adds 60 to the size, and the divisions by 60 below turn it back into
            ' degrees. So index 3 gives 180 and a box 3 degrees across, 1.5 either side of the
            ' centre. With nothing selected, SelectedIndex is -1, which gives -60 and swaps the
            ' corners.
            HistoricScanAreaWidth = CShort(HistoricalScanForm.ScanWidthList.SelectedIndex * 60)
            HistoricScanAreaHeight = CShort(HistoricalScanForm.ScanHeightList.SelectedIndex * 60)
            '
            HistoricScanUprLeftPoint.Lat = CSng(HistoricScanPlacement.Lat + HistoricScanAreaHeight / 60 / 2)
            HistoricScanUprLeftPoint.Lon = CSng(HistoricScanPlacement.Lon - HistoricScanAreaWidth / 60 / 2)
            HistoricScanLwrRightPoint.Lat = CSng(HistoricScanPlacement.Lat - HistoricScanAreaHeight / 60 / 2)
            HistoricScanLwrRightPoint.Lon = CSng(HistoricScanPlacement.Lon + HistoricScanAreaWidth / 60 / 2)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the single top-line legend for the historic track scan and places it one fortieth
    ''' of the width in from the left. The text is either the searched storm name, or the area,
    ''' year, month and category filters with the hit count.
    ''' </summary>
    Public Sub DoHistoricScanLegend()
        Dim StormBasinTitle As String = ""
        Dim BoxAreaText As String = ""
        Dim TextOutlineColor As Color
        Dim II As Short
        Dim BoxX As Double
        Dim HasBox As Boolean
        Dim TextPen As Pen
        Dim TextFont As Font
        Dim LegendString As String
        Dim TextForeColor As Color
        Dim UprLat As Double
        Dim EdgeAdjustmentFactor As Single
        Dim YearsText As String = ""
        Dim SelectedMonthsAbbev As String = ""
        Dim MonthsText As String = ""
        Dim CatsText As String = ""
        Dim LegendStringLine2 As String = ""
        Dim TextSpacing As Single
        Dim Err1 As Exception

        'Turn off if On
        Try
            ' The displayed flag is cleared first, so when the legend is not wanted the routine
            ' leaves with it off.
            If LabelsDisplayed.HistoricScanLegend Then LabelsDisplayed.HistoricScanLegend = False
            If Not LabelsWanted.HistoricScanLegend Then
                Exit Sub
            End If
        Catch Err1
        End Try
        'give it a basin path
        Select Case YearlyPlotTempBasin
            Case 1
                StormBasinTitle = " ATLANTIC "
            Case 2
                StormBasinTitle = " EAST PAC "
            Case 3
                StormBasinTitle = " CENTRAL PAC "
            Case 4
                StormBasinTitle = " WESTERN PAC "
            Case 5
                StormBasinTitle = " SOUTH PAC "
        End Select
        'figure out the area
        If HistoricScanAllAreas Then
            BoxAreaText = "  AREA: ALL"
        Else
            BoxAreaText = "  AREA: Red Box"
        End If
        ' Str adds a leading space to each year, so the text carries a double space before each
        ' number.
        YearsText = "  YEARS: " & Str(HistoricScanFirstYear) & " to " & Str(HistoricScanLastYear)
        'Get the months
        SelectedMonthsAbbev = "JANFEBMARAPRMAYJUNJULAUGSEPOCTNOVDEC"
        ' Each month is three characters of the abbreviation string, starting at 3m - 2, e.g.
        ' month 4 starts at 10 and gives "APR". Months must be 1 to 12: a start below 1 makes Mid
        ' throw, and this part is outside the Try.
        MonthsText = "  MONTHS: " & Mid(SelectedMonthsAbbev, HistoricScanFirstMonth * 3 - 2, 3) & " - " & Mid(SelectedMonthsAbbev, HistoricScanLastMonth * 3 - 2, 3)
        CatsText = ""
        ' Each ticked category from 0 to 5 is added with a trailing comma, e.g. 1, 3 and 4 give
        ' "1,3,4," before the last comma is cut.
        For II = 0 To 5
            If HistoricScanCats(II) Then
                CatsText = CatsText & LTrim(Str(II)) & ","
            End If
        Next II
        ' Cutting the last comma needs at least one ticked category. With none, CatsText is empty
        ' and Left is given length -1, which throws.
        CatsText = "  CATS: " & Left(CatsText, Len(CatsText) - 1)
        ' A name search replaces the filter details entirely; the hit count is appended only to
        ' the filter form.
        If HistoricScanStormName <> "" Then
            LegendStringLine2 = "HISTORICAL TRACKS SCAN -    Search for Storms Named  " & UCase(HistoricScanStormName)
        Else
            LegendStringLine2 = "HISTORICAL TRACKS SCAN -    " & BoxAreaText & "       " & YearsText & "       " & MonthsText & "      " & CatsText
            LegendStringLine2 = LegendStringLine2 & "  Hits - " & Str(HistoricScanTotalHits)
        End If
        '
        DoBlankLineLabel("HistoricScan", "top", 1)
        'Text out
        BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X
        UprLat = Ellaza.StormMap.CurrentExtent.UpperLeftPoint.Y
        'initialize
        LegendString = LegendStringLine2
        TextForeColor = Color.Black
        TextOutlineColor = Color.Black
        HasBox = False
        TextPen = New Pen(Color.Black, 2)
        TextFont = New Font("Arial", 8, FontStyle.Regular)
        TextSpacing = 0
        EdgeAdjustmentFactor = 0
        ' Final anchor: one fortieth of the width in from the left edge, on the top edge, with
        ' offset 15 and tag "HistoricScan" index 1.
        BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 1 / 40
        UprLat = Ellaza.StormMap.CurrentExtent.UpperLeftPoint.Y
        HasBox = False
        TextForeColor = Color.Black
        TextOutlineColor = Color.Black
        TextSpacing = 15
        mod_MapLinesBoxes.TextLabelHere(BoxX, UprLat, LegendString, EdgeAdjustmentFactor, TextSpacing, 250, 0, TextForeColor, HasBox, TextPen, TextFont, "HistoricScan", 1)
        LabelsDisplayed.HistoricScanLegend = True
    End Sub

    ''' <summary>
    ''' Lays out the wind-probability legend along the bottom of the view. A title with the storm
    ''' name and advisory number sits at one fortieth of the width, then three coloured entries for
    ''' the 34, 50 and 64 kt thresholds sit at 6/12, 8/12 and 10/12 of the width, tagged "Probs" 1
    ''' to 4.
    ''' </summary>
    Public Sub DoProbabilitiesLabel()
        Dim I As Short
        Dim OutlineColor As Color
        Dim UprLon, UprLat As Double
        Dim TextboxMaxFitThenStop As Boolean
        Dim BorderPen1 As Pen
        Dim ProbColor2 As System.Drawing.Pen
        Dim ProbColor1 As System.Drawing.Pen
        Dim ProbColor0 As System.Drawing.Pen
        Dim TextFont As System.Drawing.Font
        Dim ProbFontSmall As System.Drawing.Font
        Dim TextString As String
        Dim TextForeColor As System.Drawing.Color
        Dim YTextOffset, XTextOffset As Single
        Dim Err6, Err7 As Exception

        If LabelsWanted.ProbabilitiesLegend Then
            Try
                If LabelsDisplayed.ProbabilitiesLegend Then
                    For I = 1 To 4
                    Next
                    LabelsDisplayed.ProbabilitiesLegend = False
                End If
            Catch Err7
            End Try
            '
            DoBlankLineLabel("Probs", "bottom", 1)
            'Text out
            UprLon = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X
            UprLat = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
            '
            TextString = " "
            TextForeColor = System.Drawing.Color.Black
            OutlineColor = System.Drawing.Color.Black
            TextboxMaxFitThenStop = True
            BorderPen1 = New System.Drawing.Pen(System.Drawing.Color.Black, 2)
            TextFont = New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Regular)
            YTextOffset = 0
            XTextOffset = 0
            '
            UprLon = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 1 / 40
            UprLat = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
            '
            TextboxMaxFitThenStop = False
            ProbFontSmall = New System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Regular)
            TextForeColor = System.Drawing.Color.Black
            OutlineColor = System.Drawing.Color.Black
            YTextOffset = -3
            ' RTrim removes the padding to 12 characters that GetAdvisoryData gives StormName. The
            ' name comes from record 1 but the advisory number comes from the current record
            ' CurrentStormThisRecord, and Str adds a space after the "#".
            TextString = RTrim(Advisory1(1).StormName) & " #" & Str(Advisory1(CurrentStormThisRecord).AdvyNumber) & " Wind Probability (Cumulative 120hour Total)"
            mod_MapLinesBoxes.TextLabelHere(UprLon, UprLat, TextString, XTextOffset, YTextOffset, 125, 0, TextForeColor, TextboxMaxFitThenStop, BorderPen1, ProbFontSmall, "Probs", 1)
            '
            UprLon = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 6 / 12
            UprLat = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
            ' This flag goes where other callers pass HasBox: it is False for the title and True
            ' for each coloured entry, whose 6-wide pen carries the threshold colour.
            TextboxMaxFitThenStop = True
            ProbColor0 = New System.Drawing.Pen(System.Drawing.Color.LightBlue, 6)
            TextForeColor = System.Drawing.Color.Black
            OutlineColor = System.Drawing.Color.Black
            YTextOffset = -3
            TextString = "% 34kt(39mph)"
            ' Entries 2 to 4 differ only in x position, pen colour and text; the fifth argument,
            ' -3, is the same offset the title uses.
            mod_MapLinesBoxes.TextLabelHere(UprLon, UprLat, TextString, XTextOffset, YTextOffset, 25, 0, TextForeColor, TextboxMaxFitThenStop, ProbColor0, ProbFontSmall, "Probs", 2)
            '
            UprLon = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 8 / 12
            UprLat = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
            TextboxMaxFitThenStop = True
            ProbColor1 = New System.Drawing.Pen(System.Drawing.Color.Yellow, 6)
            TextForeColor = System.Drawing.Color.Black
            OutlineColor = System.Drawing.Color.Black
            YTextOffset = -3
            TextString = "% 50kt(58mph)"
            mod_MapLinesBoxes.TextLabelHere(UprLon, UprLat, TextString, XTextOffset, YTextOffset, 25, 0, TextForeColor, TextboxMaxFitThenStop, ProbColor1, ProbFontSmall, "Probs", 3)
            '
            UprLon = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 10 / 12
            UprLat = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
            TextboxMaxFitThenStop = True
            ProbColor2 = New System.Drawing.Pen(System.Drawing.Color.Pink, 6)
            TextForeColor = System.Drawing.Color.Black
            OutlineColor = System.Drawing.Color.Black
            YTextOffset = -3
            TextString = "% 64kt(74mph)"
            mod_MapLinesBoxes.TextLabelHere(UprLon, UprLat, TextString, XTextOffset, YTextOffset, 25, 0, TextForeColor, TextboxMaxFitThenStop, ProbColor2, ProbFontSmall, "Probs", 4)

            LabelsDisplayed.ProbabilitiesLegend = True
        Else
            Try
                If LabelsDisplayed.ProbabilitiesLegend Then
                    For I = 1 To 4
                    Next
                    LabelsDisplayed.ProbabilitiesLegend = False
                End If
            Catch Err6
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Redraws the view-relative overlays in a fixed order: TurnOnOffLatLonHacks with
    ''' OtherWantedItems.LatLonHacks first, then the legends and labels. The routines in this module
    ''' each check their own wanted flag and either place or clear their items, and each reads the
    ''' current view extent when called, so calling this after a zoom or pan re-anchors them.
    ''' </summary>
    Public Sub DrawMapRelativeItems()
        '
        TurnOnOffLatLonHacks(OtherWantedItems.LatLonHacks)
        'Legend & Labels
        Call mod_MapLinesBoxes.DoWarningsLabel()
        Call mod_MapLinesBoxes.DoWindSwathLabel()
        Call DoQPFLabel()
        Call mod_RiversTidesFloods.DoFloodOutlookLabel()
        Call mod_RiversTidesFloods.DrawRiversLegend()
        Call DoProbabilitiesLabel()
        Call DoTextAnnotations()
        Call mod_MapDrawingRoutines.DrawAnalyzedStormLabels()
        Call DoWindDisclaimer()
        Call DoMEOWLegend()
        Call DoHistoricScanLegend()
        Call DoYearlyPlotLegend()
        Call DoDecisionArcLegend()
    End Sub
    ''' <summary>
    ''' Turns the forecast date-time at hour FHr into three values returned through the ByRef
    ''' arguments: a weekday name, a long date such as "March 9, " followed by the year, and a
    ''' 12-hour time followed by FcstHourSuffix(FHr).
    ''' </summary>
    Public Sub GetLongDayDate(ByVal FHr As Short, ByRef DayOfWk As String, ByRef LongDate As String, ByRef LongTime As String)
        Dim DayLongDate As Short
        Dim HourLongTime As Short
        Dim LongHour As String
        Dim LongSuffix As String
        Dim MonthLongDate As Short
        Dim LongMonth As String
        Dim DayIndex As Short
        Dim YearLongDate As Short
        Dim HourIndex As Short

        MonthLongDate = Month(FcstHourDateTime(FHr))
        DayLongDate = DateAndTime.Day(FcstHourDateTime(FHr))
        YearLongDate = Year(FcstHourDateTime(FHr))
        HourLongTime = Hour(FcstHourDateTime(FHr))
        ' With Sunday as the first day, Weekday returns 1 for Sunday through 7 for Saturday,
        ' matching the cases below.
        DayIndex = Weekday(FcstHourDateTime(FHr), FirstDayOfWeek.Sunday)
        LongMonth = ""
        LongSuffix = ""
        Select Case MonthLongDate
            Case 1
                LongMonth = "January"
            Case 2
                LongMonth = "February"
            Case 3
                LongMonth = "March"
            Case 4
                LongMonth = "April"
            Case 5
                LongMonth = "May"
            Case 6
                LongMonth = "June"
            Case 7
                LongMonth = "July"
            Case 8
                LongMonth = "August"
            Case 9
                LongMonth = "September"
            Case 10
                LongMonth = "October"
            Case 11
                LongMonth = "November"
            Case 12
                LongMonth = "December"
        End Select
        Select Case DayIndex
            Case 1
                DayOfWk = "Sunday"
            Case 2
                DayOfWk = "Monday"
            Case 3
                DayOfWk = "Tuesday"
            Case 4
                DayOfWk = "Wednesday"
            Case 5
                DayOfWk = "Thursday"
            Case 6
                DayOfWk = "Friday"
            Case 7
                DayOfWk = "Saturday"
        End Select
        HourIndex = HourLongTime
        ' Hour 0 gets "12 AM ", 12 gets "Noon ", 13 to 23 drop 12 and use "PM", and 1 to 11 keep
        ' their value with "AM"; e.g. 15 gives HourIndex 3 and "PM".
        Select Case HourLongTime
            Case 0
                LongSuffix = "12 AM "
            Case 12
                LongSuffix = "Noon "
            Case Is > 12
                HourIndex = CShort(HourLongTime - 12)
                LongSuffix = "PM"
            Case Else
                LongSuffix = "AM"
        End Select
        LongHour = ""
        LongHour = LTrim(Str(HourIndex))
        ' Only midnight leaves HourIndex at 0. Its number is blanked because the suffix already
        ' says 12 AM, giving " 12 AM  " plus the suffix. Noon keeps 12 and reads "12 Noon " plus
        ' the suffix.
        If HourIndex = 0 Then LongHour = ""
        ' Str adds a leading space, so month 3 and day 9 read "March 9," followed by a space and
        ' the year.
        LongDate = LongMonth & Str(DayLongDate) & "," & Str(YearLongDate)
        LongTime = LongHour & " " & LongSuffix & " " & FcstHourSuffix(FHr)
    End Sub
    ''' <summary>
    ''' Compacts the CustomAnnotation slots 1 to 9, counts the non-empty ones into TotalAnnotations,
    ''' and places each as a text label, either at its own latitude and longitude or at a position
    ''' scaled across the current view.
    ''' </summary>
    Public Sub DoTextAnnotations()
        Dim TotalIndex As Short
        Dim I As Short
        Dim II As Short
        Dim BoxLat As Single
        Dim BoxLon As Single
        Dim HasBox As Boolean
        Dim Text As String = ""
        Dim ShapeTag As String = ""
        Dim LabelColor As Color
        Dim Err1 As Exception
        Dim LabelFont As System.Drawing.Font
        Dim FontStyleUsed As System.Drawing.FontStyle

        LabelFont = New Font("Arial", 12)
        Try
            For I = 1 To NumberCustomAnnotationShapes
            Next
            ' The shape count is reset on every call, including when annotations are switched off
            ' and the routine returns straight after.
            NumberCustomAnnotationShapes = 0
            'also do the text annotations
            If Not OtherWantedItems.CustomAnnotations Then
                Exit Sub
            End If
        Catch Err1
        End Try
        'first, shift the annotation array so there are no blank entries within the array
        For I = 1 To 9
            If CustomAnnotation(I).Text = "" Then
                For II = I To 9
                    CustomAnnotation(II) = CustomAnnotation(II + 1)
                Next II
                Exit For
            End If
        Next I
        '
        For I = 1 To 9
            If CustomAnnotation(I).Text <> "" Then TotalIndex = TotalIndex + 1
        Next I
        ' TotalAnnotations counts the non-empty slots among 1 to 9, and the placing loop walks
        ' slots 1 up to that count.
        TotalAnnotations = TotalIndex
        '
        For I = 1 To TotalAnnotations
            'get the font to use
            If CustomAnnotation(I).FontBold Then FontStyleUsed = System.Drawing.FontStyle.Bold Else FontStyleUsed = System.Drawing.FontStyle.Regular
            ' Bold applies to all three sizes. FontSmall selects 8 point, FontMedium 16 point and
            ' FontLarge 12 point. They are tested in that order, so the last flag set wins; with
            ' none set, the font from the previous annotation, or the 12-point starting font, is
            ' kept.
            Dim myFontH As New System.Drawing.Font("Arial", 12, FontStyleUsed)
            Dim myFontG As New System.Drawing.Font("Arial", 16, FontStyleUsed)
            Dim myFontI As New System.Drawing.Font("Arial", 8, FontStyleUsed)
            If CustomAnnotation(I).FontSmall Then LabelFont = myFontI
            If CustomAnnotation(I).FontMedium Then LabelFont = myFontG
            If CustomAnnotation(I).FontLarge Then LabelFont = myFontH
            If CustomAnnotation(I).TextAtLatLon Then
                BoxLat = CustomAnnotation(I).TextLocation.Lat
                BoxLon = CustomAnnotation(I).TextLocation.Lon
            Else
                ' Scaled placement: PctLat and PctLon multiply LatitudeHeight and LongitudeWidth
                ' and are added to the lower-left corner, e.g. PctLon 0.5 with a width of 20 puts
                ' the text 10 units right of the left edge.
                BoxLat = CSng((Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y) + (CustomAnnotation(I).TextLocation.PctLat * LatitudeHeight))
                BoxLon = CSng((Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X) + (CustomAnnotation(I).TextLocation.PctLon * LongitudeWidth))
            End If
            LabelColor = CustomAnnotation(I).TextColor
            Text = (CustomAnnotation(I).Text)
            ShapeTag = "Annotations"
            ' HasBox is never assigned here, so every annotation is placed with its default False,
            ' under tag "Annotations" with index I.
            mod_MapLinesBoxes.TextLabelHere(BoxLon, BoxLat, Text, 0, 0, 240, 0, LabelColor, HasBox, System.Drawing.Pens.Black, LabelFont, ShapeTag, I)
        Next
    End Sub
    ''' <summary>
    ''' Finds the active storm whose name occurs in StmName, or in the name saved in laststorm.cfg,
    ''' and makes it the selected and only analysed storm. It then loads the storm's advisory file
    ''' and recomputes forecast hours, hourly positions and ranges. Returns True only when every
    ''' step succeeds, after refreshing the map.
    ''' </summary>
    Public Function RestorePreviousStormDisplay(ByVal StmName As String, ByVal StmBasin As String, ByVal refreshMap As Boolean) As Boolean
        Dim NewStormName As String = ""
        Dim NewStormBasin As String = ""
        Dim FullFile As String = ""
        Dim FoundFile As String = ""
        Dim LastStormFilename As String = Folders.HurrevacAppDataDirectory & "\laststorm.cfg"
        Dim Err1, Err2 As Exception
        Dim MinLForecaster, MaxLForecaster, MinBForecaster, MaxBForecaster As Short
        Dim LastStormAdvyNo As Short
        Dim PointIndex As Integer
        Dim StormStatsIndex As Short

        ' Three-letter basin codes become the lower-case names that the InStr tests further down
        ' look for; any other value passes through as it is.
        Select Case StmBasin
            Case "ATL"
                StmBasin = "atlantic"
            Case "EPC"
                StmBasin = "east pac"
            Case "CPC"
                StmBasin = "central pac"
            Case "WPC"
                StmBasin = "west pac"
            Case "SPC"
                StmBasin = "south pac"
        End Select
        '
        NewStormName = StmName
        NewStormBasin = StmBasin
        Try
            'see if last file open was Laststorm
            If StmName = "laststorm" Then
                LastStormRoutineHasBeenCalled = True
                FileOpen(1, LastStormFilename, OpenMode.Input)
                Input(1, NewStormName)
                Input(1, NewStormBasin)
                ' FileClose with no arguments closes every file opened with FileOpen, not only
                ' number 1.
                FileClose()
            End If
            '
        Catch Err1
            ' A missing or unreadable laststorm.cfg makes the function return False.
            Return False
        End Try
        ' An empty name, from either source, returns False before any state is changed.
        If NewStormName.Trim.Length = 0 Then
            Return False
        End If
        Try
            ' If no active storm matches, or a step throws into the empty Catch, the function ends
            ' without a Return and yields the Boolean default, False.
            For StormStatsIndex = 1 To NumberActiveStorms
                ' Matching is a case-insensitive test for each active storm's name within the
                ' requested name, and the first match wins. E.g. a request "storm abc" matches an
                ' active storm named "abc", and an active storm with an empty name matches any
                ' non-empty request.
                If InStr(LCase(NewStormName), LCase(StormStats(StormStatsIndex).StormName)) > 0 Then
                    'reset Landfall analysis to far away
                    MinLForecaster = 10000
                    MaxLForecaster = -10000
                    MinBForecaster = 10000
                    MaxBForecaster = -10000
                    LastStormAdvyNo = 5
                    Ellaza.ActivateAnalysisButtons()
                    'Set Basin in SelectedStorm
                    If InStr(LCase(NewStormBasin), "atlantic") > 0 Then
                        SelectedStorm.BasinID = StormBasin.Atlantic
                        SelectedStorm.BasinName = "atlantic"
                        SelectedStorm.FullBasinName = "Atlantic"
                    End If
                    If InStr(LCase(NewStormBasin), "east pac") > 0 Then
                        SelectedStorm.BasinID = StormBasin.EastPac
                        SelectedStorm.BasinName = "east pac"
                        SelectedStorm.FullBasinName = "EastPacific"
                    End If
                    If InStr(LCase(NewStormBasin), "central pac") > 0 Then
                        SelectedStorm.BasinID = StormBasin.CentPac
                        SelectedStorm.BasinName = "central pac"
                        SelectedStorm.FullBasinName = "CentralPacific"
                    End If
                    If InStr(LCase(NewStormBasin), "west pac") > 0 Then
                        SelectedStorm.BasinID = StormBasin.WestPac
                        SelectedStorm.BasinName = "west pac"
                        SelectedStorm.FullBasinName = "WestPacific"
                    End If
                    If InStr(LCase(NewStormBasin), "south pac") > 0 Then
                        SelectedStorm.BasinID = StormBasin.SouthPac
                        SelectedStorm.BasinName = "south pac"
                        SelectedStorm.FullBasinName = "SouthPacific"
                    End If
                    SelectedStorm.StormName = StormStats(StormStatsIndex).StormName
                    ' The advisory number is the one in the storm's last AdvisoryStats entry,
                    ' indexed by its NumberOfAdvisories.
                    SelectedStorm.AdvisoryNumber = AdvisoryStats(StormStatsIndex, StormStats(StormStatsIndex).NumberOfAdvisories).AdvisoryNumber
                    SelectedStorm.ActiveIndex = StormStatsIndex
                    SelectedStorm.Year = ThisYearString
                    SelectedStorm.STMFileName = GetSTMFileName(String.Empty)
                    '
                    LastActiveStormName = SelectedStorm.StormName
                    LastActiveStormBasin = SelectedStorm.BasinName
                    '
                    'Check existence of file
                    FullFile = SelectedStorm.STMFileFolder & "\" & SelectedStorm.STMFileName
                    ' Dir returns an empty string when the file is absent, so the function returns
                    ' False before CurrentActiveSTMFile is changed. SelectedStorm and the
                    ' LastActive values have already been updated by then.
                    FoundFile = Dir(FullFile, FileAttribute.Normal)
                    If FoundFile.Trim.Length = 0 Then
                        Return False
                    End If
                    CurrentActiveSTMFile = FullFile
                    '
                    GetAdvisoryData(FullFile)
                    If ErrorFoundInStormComputation Then
                        Return False
                    End If
                    'Set the current active storm to be the one you selected
                    'First, null the old one out
                    For PointIndex = 1 To NumberActiveStorms
                        ' Every storm loses its active mark and the one that had it is remembered
                        ' in PreviousActiveStormToAnalyze; then only the chosen storm is marked
                        ' active.
                        StormStats(PointIndex).PreviousActiveStormToAnalyze = False
                        If StormStats(PointIndex).ActiveStormToAnalyze Then
                            StormStats(PointIndex).PreviousActiveStormToAnalyze = True
                            StormStats(PointIndex).ActiveStormToAnalyze = False
                        End If
                    Next PointIndex
                    'Now, activate the new one
                    StormStats(StormStatsIndex).ActiveStormToAnalyze = True
                    StormStats(StormStatsIndex).StormSelected = True
                    '
                    'ok now compute fcst times & rebuild the advisory data
                    CurrentStormThisRecord = CurrentStormTotalRecords
                    FcstHour = 0
                    DisplayMode.WindEllipseON = True
                    ' Same order as in DoAnalysisPlot. The flag is tested after each step, so a
                    ' failure ends the chain with False.
                    ComputeFcstHours()
                    If ErrorFoundInStormComputation Then
                        Return False
                    End If
                    ComputeHrlyPosits()
                    If ErrorFoundInStormComputation Then
                        Return False
                    End If
                    ComputeHrlyRanges()
                    If ErrorFoundInStormComputation Then
                        Return False
                    End If
                    ' Storing the record and file here lets DoAnalysisPlot skip the recomputation,
                    ' which it repeats only when either value differs.
                    PreviousAdvyRecord = CurrentStormThisRecord
                    PreviousStormFile = CurrentFilePath
                    PlotIsForActives = True
                    Ellaza.LoadArchiveAdvisoryText("pub")
                    Ellaza.StormMap.Refresh()
                    Return True
                End If
            Next
        Catch Err2
        End Try

    End Function
    ''' <summary>
    ''' For the scenario ChosenEvacLocationToAlertFor, computes the decision hour as the 34 kt
    ''' arrival hour minus the clearance time. It shows the alert form when that hour lies within 12
    ''' either side of zero and the county is inside the doubled error cone at some hour, and
    ''' otherwise closes the form. AlertCountyInNHCErrorCone records whether the county is also
    ''' inside the normal cone.
    ''' </summary>
    Public Sub ComputeDecisionAlert()
        Dim Err1 As Exception
        Dim CloseIndex As Short
        Dim TempChosenEvacLocation As Short
        Dim SSCatInt1 As Short
        Dim RespLevelInt3 As Short
        Dim OccLevelInt1 As Short
        Dim CLRHrs1 As Short
        Dim DecArcHr1, DecArcHr2 As Short
        Dim SaveTempChosenEvacLocation As Short
        Dim HasDecArcWind As Boolean

        'If there is no chosen county, just get out
        If ChosenEvacLocationToAlertFor < 0 Then
            Exit Sub
        End If
        Try
            'first, find the coordinate for the chosen county number
            For CloseIndex = 0 To NumCountiesWithWindsComputed - 1
                If State(EdgeCoordsArray(CloseIndex).StateNumber).Abbrev = EvacScenario(ChosenEvacLocationToAlertFor).StateAbbrev Then
                    If UCase(RTrim(EdgeCoordsArray(CloseIndex).CountyName)) = UCase(RTrim(EvacScenario(ChosenEvacLocationToAlertFor).CountyName)) Then
                        AlertLocationCoordsArrayIndex = CloseIndex
                        Exit For
                    End If
                End If
            Next CloseIndex
            'get the chosen evac location, and save it
            SaveTempChosenEvacLocation = ChosenEvacLocation
            'load in the right chosen evac
            ChosenEvacLocation = ChosenEvacLocationToAlertFor
            DoSingleEvacLocation = True
            'Computing Time Of Arrival
            Call ComputeDirectHitTimes()
            '
            TempChosenEvacLocation = ChosenEvacLocation
            ' An arrival hour of 73 skips the decision-hour computation, so HasDecArcWind stays
            ' False and the form is closed below.
            If EvacScenario(TempChosenEvacLocation).ArriveHr34Kt <> 73 Then
                ' Response, Occupancy and SSCat are 1-based in the scenario and 0-based in
                ' ClrTime; values below 1 are clamped to index 0.
                RespLevelInt3 = CShort(EvacScenario(TempChosenEvacLocation).Response - 1)
                If RespLevelInt3 < 0 Then RespLevelInt3 = 0
                OccLevelInt1 = CShort(EvacScenario(TempChosenEvacLocation).Occupancy - 1)
                If OccLevelInt1 < 0 Then OccLevelInt1 = 0
                SSCatInt1 = CShort(EvacScenario(TempChosenEvacLocation).SSCat - 1)
                If SSCatInt1 < 0 Then SSCatInt1 = 0
                ' CInt rounds halves to even, so 4.5 alone would give 4. Adding 0.01 makes it
                ' 4.51, which gives 5, so clearance halves round up.
                CLRHrs1 = CInt(EvacScenario(TempChosenEvacLocation).ClrTime(RespLevelInt3, OccLevelInt1, SSCatInt1) + 0.01)
                If UseEvacBuffer Then
                    ' With UseEvacBuffer set, the scenario's BufferHrs is added to the rounded
                    ' clearance hours.
                    CLRHrs1 = CInt(EvacScenario(TempChosenEvacLocation).ClrTime(RespLevelInt3, OccLevelInt1, SSCatInt1) + 0.01) + EvacScenario(TempChosenEvacLocation).BufferHrs
                End If
                'The decision hour is the arrival time less the clearance time
                EvacScenario(TempChosenEvacLocation).DecisionHr = CShort(EvacScenario(TempChosenEvacLocation).ArriveHr34Kt - CLRHrs1)
                ' E.g. arrival at hour 30 with 24 clearance hours gives decision hour 6, inside
                ' the window; arrival at 40 gives 16 and no alert. A decision hour of -12 still
                ' qualifies.
                If Math.Abs(EvacScenario(TempChosenEvacLocation).DecisionHr) <= 12 Then
                    HasDecArcWind = True
                Else
                    HasDecArcWind = False
                End If
            End If
            If HasDecArcWind Then
                'see if the error cone includes the arrival time
                Call ComputeCountyInErrorCone(CSng(2), DecArcHr2, AlertLocationCoordsArrayIndex)
                If DecArcHr2 < 0 Then HasDecArcWind = False
            End If
            If HasDecArcWind Then
                ' The Ratio 1 call only decides AlertCountyInNHCErrorCone and does not cancel the
                ' alert. It also leaves NHCHrlyErrorDeg filled at the unscaled radius.
                Call ComputeCountyInErrorCone(CSng(1), DecArcHr1, AlertLocationCoordsArrayIndex)
                If DecArcHr1 >= 0 Then
                    AlertCountyInNHCErrorCone = True
                Else
                    AlertCountyInNHCErrorCone = False
                End If
            End If
            If HasDecArcWind Then
                If Not AlertForm.Visible Then
                    AlertForm.Show()
                End If
                ' TopMost is set on each alerting pass so the form stays above other windows.
                AlertForm.TopMost = True
            Else
                If AlertForm.Visible Then AlertForm.Close()
            End If
            '
            ChosenEvacLocation = SaveTempChosenEvacLocation
        Catch Err1
        End Try

    End Sub
    ''' <summary>
    ''' Draws a two-row legend under the top edge, after DoBlankLineLabel is called for two lines
    ''' with the same tag. The first row is a title with the area text and the maximum and forward
    ''' speeds in knots and mph; the second holds six translucent swatches for thresholds from 34 to
    ''' 110 kt.
    ''' </summary>
    Public Sub DoMEOWLegend()
        Dim TextBoxStart As Single
        Dim TextSpacing As Single
        Dim TextBoxLat As Single
        Dim I As Short
        Dim LegendLine1 As String = ""
        Dim LegendLine2 As String = ""
        Dim BoxX As Double
        Dim Text As String
        Dim HasBox As Boolean
        Dim TextPen As Pen
        Dim TextFont As Font
        Dim TextRotation As Single
        Dim TextForeColor As Color
        Dim UprLat As Double
        Dim Err1, Err3 As Exception

        If LabelsWanted.MEOWLegend Then
            Try
                If LabelsDisplayed.MEOWLegend Then
                    For I = 0 To 6
                    Next I
                    LabelsDisplayed.MEOWLegend = False
                End If
            Catch Err1
            End Try
            DoBlankLineLabel("MEOWLegend", "top", 2)
            BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X
            UprLat = Ellaza.StormMap.CurrentExtent.UpperLeftPoint.Y
            TextSpacing = Ellaza.StormMap.CurrentExtent.Width / 40
            TextBoxLat = 0
            For I = 0 To 6
                'First do the text out
                Text = ""
                TextForeColor = Color.Black
                HasBox = False
                ' A new pen for each label keeps the colour and width set for one swatch from
                ' carrying over to the next label.
                TextPen = New Pen(Color.Black, 2)
                TextFont = New Font("Arial", 8, FontStyle.Regular)
                TextRotation = 0
                TextBoxStart = Ellaza.StormMap.CurrentExtent.Width / 6.5
                UprLat = Ellaza.StormMap.CurrentExtent.UpperLeftPoint.Y
                Select Case I
                    Case 0
                        LegendLine1 = "Decay Model Maximum Envelope Of Wind- " & CurrentMEOWAreaText & " "
                        ' Knots become mph by the factor 1.1508, rounded by CInt, e.g. 100 kt
                        ' shows 115 mph. Str adds a space before each number.
                        LegendLine1 = LegendLine1 & "    Max Wind " & Str(CurrentMEOWWindSpeed) & "kt (" & Str((CInt(CurrentMEOWWindSpeed * 1.1508))) & "mph)" & "  Forward Speed " & Str(CurrentMEOWFwdSpeed) & "kt (" & Str((CInt(CurrentMEOWFwdSpeed * 1.1508))) & "mph)"
                        BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + TextSpacing
                        ' The title goes at offset 15 and the swatches at 30, the same pair of
                        ' offsets DoWindDisclaimer uses for its two lines.
                        TextBoxLat = 15
                    Case 1
                        BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + TextSpacing + TextBoxStart * (I - 1)
                        TextBoxLat = 30
                        HasBox = True
                        ' Color.FromArgb(alpha, colour) keeps the hue and sets the opacity. The
                        ' red bands rise from 50 to 200, so stronger thresholds are drawn more
                        ' opaque.
                        TextPen.Color = System.Drawing.Color.FromArgb(50, System.Drawing.Color.Blue)
                        TextPen.Width = 6
                        LegendLine1 = ">34Kt(39mph)"
                    Case 2
                        BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + TextSpacing + TextBoxStart * (I - 1)
                        TextBoxLat = 30
                        HasBox = True
                        TextPen.Color = System.Drawing.Color.FromArgb(50, System.Drawing.Color.Yellow)
                        TextPen.Width = 6
                        LegendLine1 = ">50Kt(58mph)"
                    Case 3
                        BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + TextSpacing + TextBoxStart * (I - 1)
                        TextBoxLat = 30
                        HasBox = True
                        TextPen.Color = System.Drawing.Color.FromArgb(50, System.Drawing.Color.Red)
                        TextPen.Width = 6
                        LegendLine1 = ">64Kt(74mph)"
                    Case 4
                        BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + TextSpacing + TextBoxStart * (I - 1)
                        TextBoxLat = 30
                        HasBox = True
                        TextPen.Color = System.Drawing.Color.FromArgb(100, System.Drawing.Color.Red)
                        TextPen.Width = 6
                        LegendLine1 = ">80Kt(92mph)"
                    Case 5
                        BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + TextSpacing + TextBoxStart * (I - 1)
                        TextBoxLat = 30
                        HasBox = True
                        TextPen.Color = System.Drawing.Color.FromArgb(150, System.Drawing.Color.Red)
                        TextPen.Width = 6
                        LegendLine1 = ">95Kt(109mph)"
                    Case 6
                        BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + TextSpacing + TextBoxStart * (I - 1)
                        TextBoxLat = 30
                        HasBox = True
                        TextPen.Color = System.Drawing.Color.FromArgb(200, System.Drawing.Color.Red)
                        TextPen.Width = 6
                        LegendLine1 = ">110kt(127mph)"
                End Select
                Text = LegendLine1
                TextForeColor = System.Drawing.Color.Black
                mod_MapLinesBoxes.TextLabelHere(BoxX, UprLat, Text, TextRotation, TextBoxLat, 250, 0, TextForeColor, HasBox, TextPen, TextFont, "MEOWLegend", I)
            Next
            LabelsDisplayed.MEOWLegend = True
        Else
            Try
                If LabelsDisplayed.MEOWLegend Then
                    For I = 0 To 6
                    Next I
                    LabelsDisplayed.MEOWLegend = False
                End If
            Catch Err3
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Empties the storm's advisory collection, doing nothing when the storm is Nothing or has an
    ''' empty file path.
    ''' </summary>
    Public Sub CreateAdvisoriesForStorm(ByVal theStorm As Storm)

        If theStorm Is Nothing Then Exit Sub
        If theStorm.StormFileFullPath.Length = 0 Then Exit Sub

        theStorm.Advisories.Clear()

    End Sub

    ''' <summary>
    ''' Builds a Storm for stormFile and puts it in the collection with Replace, unless the
    ''' collection already holds this file and that entry reports IsLatestStormFile. A Nothing or
    ''' blank path does nothing.
    ''' </summary>
    Public Sub CreateStorm(ByVal stormFile As String, ByVal stormHelper As IStormRenderHelper, ByVal storms As StormCollection)

        If stormFile Is Nothing Then Exit Sub
        If stormFile.Trim.Length = 0 Then Exit Sub

        If (storms.Contains(stormFile) AndAlso storms(stormFile).IsLatestStormFile()) Then
            Return
        End If

        Dim storm As New Storm(stormHelper, stormFile, storms)
        storms.Replace(storm)

    End Sub

    ''' <summary>
    ''' Loads the advisory file into the shared Advisory1 records, then makes sure the storm
    ''' collection has a current Storm for the same file. CreateStorm runs whether or not the load
    ''' set ErrorFoundInStormComputation.
    ''' </summary>
    Public Sub GetAdvisoryData(ByVal AdvyFil As String, ByVal stormHelper As IStormRenderHelper, ByVal storms As StormCollection)

        GetAdvisoryData(AdvyFil)
        CreateStorm(AdvyFil, stormHelper, storms)

    End Sub
    '
    Public Sub GetAdvisoryData(ByVal AdvyFil As String)
        'This routine opens and reads out the *selected* advisories archive file
        Dim TrimmedFile As String
        ' Decodes AdvyFil into Advisory1(1) up to the record count. The file's first field is the
        ' storm name, and every following non-blank line is one record whose characters are
        ' numeric fields. Missing wind radii at 48 and 72 hours are rebuilt, then the current
        ' record, file path, basin data path and menus are set. Any exception shows an alert and
        ' sets ErrorFoundInStormComputation. The local Advisory array holds records 1 to 150.
        Dim Advisory(150) As String
        Dim FetchString As String = ""
        Dim I As Short
        Dim Line1String As String
        Dim FilePathStart As Short
        Dim ClosePosition As Short
        Dim StormYear As Short
        Dim AdvisoryCount As Short
        Dim MessageString1 As String
        Dim FirstChar As Short
        Dim AdvyValue As Short
        Dim AdvyValueTemp As Short
        Dim AdvyHour As Short
        Dim CurrentLat As Short
        Dim CurrentLon As Short
        Dim CoordIndex As Short
        Dim WindProbRecord As String
        Dim FoundLat As Short
        Dim SevenPt0 As Short
        Dim CharNum As Short
        Dim WindProbHasNoTabs As Short
        Dim NumChar As Short
        Dim WndLocIndex As Short
        Dim WindProbLocIndex As Short
        Dim RewRatio As Single
        Dim FileString As String
        Dim TempIndex As Short
        Dim Err6 As Exception

        ' A Nothing or blank path returns without touching ErrorFoundInStormComputation, so
        ' callers see the value left by the previous call.
        If AdvyFil Is Nothing Then Exit Sub
        If AdvyFil.Trim.Length = 0 Then Exit Sub
        ErrorFoundInStormComputation = False
        TrimmedFile = AdvyFil.Trim
        ' Paths containing "exercisestm", in any case, mark the load as coming from the exercise
        ' folder.
        LoadedFileFromExerciseFolder = InStr(LCase(TrimmedFile), "exercisestm") > 0
        Try
            ' The scan over the untrimmed path keeps the position of the last '.'. The four
            ' characters before it are read as the storm year, e.g. a name ending "ab1234.stm"
            ' yields 1234. Without a dot, the start is clamped to 1.
            For I = 1 To Len(AdvyFil)
                Line1String = Mid(AdvyFil, I, 1)
                If Line1String = "." Then FilePathStart = I
                If Line1String = "\" Then ClosePosition = I
            Next I
            FilePathStart = FilePathStart - 4
            If FilePathStart < 1 Then FilePathStart = 1
            StormYear = CShort(Val(Mid(AdvyFil, FilePathStart, 4)))
            AdvisoryCount = 0
            ' FcstOnNextCycle is cleared here and set again by any record whose probability field
            ' 63 equals 1.
            FcstOnNextCycle = False
            FileOpen(1, TrimmedFile, OpenMode.Input)
            ' Input reads the first comma-delimited field, the storm name; LineInput then takes
            ' each remaining line whole.
            Input(1, FetchString)
            While Not EOF(1)
                AdvisoryCount = AdvisoryCount + 1
                MessageString1 = LineInput(1)
                ' Each blank line takes back its count, so records stay packed from index 1 with
                ' no gaps.
                If MessageString1.Trim().Length = 0 Then
                    AdvisoryCount = AdvisoryCount - 1
                Else
                    Advisory(AdvisoryCount) = MessageString1
                End If
            End While
            FileClose(1)
            'Bring it up to 12 characters
            FetchString = Left(RTrim(FetchString) & "            ", 12)
            ' CurrentStormTotalRecords is the number of non-blank records read.
            CurrentStormTotalRecords = AdvisoryCount
            '
            For I = 1 To CurrentStormTotalRecords
                ' FirstChar is the record length. Positions 1 to that length are decoded, so a
                ' shorter record leaves its later fields at the reset values set just below.
                FirstChar = Len(Advisory(I))
                With Advisory1(I)
                    ' ReDim without Preserve makes fresh zeroed arrays for each record, so nothing
                    ' carries over from a longer earlier record.
                    ReDim .Probability(63)
                    ReDim .WatchWarnType(0 To 10)
                    ReDim .FromLoc(0 To 10)
                    ReDim .ToLoc(0 To 10)
                    ReDim .Basin(0 To 10)
                    ReDim .EastOrWestLon(7)
                    ReDim .WindProb34kt(0 To 252)
                    ReDim .WindProb50kt(0 To 252)
                    ReDim .WindProb64kt(0 To 252)
                    ReDim .FcstPoint(7)
                    .InitLat = 0
                    .InitLon = 0
                    .F12HrLat = 0
                    .F12HrLon = 0
                    .F24HrLat = 0
                    .F24HrLon = 0
                    .F36HrLat = 0
                    .F36HrLon = 0
                    .F48HrLat = 0
                    .F48HrLon = 0
                    .F72HrLat = 0
                    .F72HrLon = 0
                    .F96HrLat = 0
                    .F96HrLon = 0
                    .F120HrLat = 0
                    .F120HrLon = 0
                    .StormName = FetchString
                    .AdvyYear = StormYear
                    For CoordIndex = 0 To 10
                        .WatchWarnType(CoordIndex) = 0
                        .FromLoc(CoordIndex) = 0
                        .ToLoc(CoordIndex) = 0
                    Next
                    .HasWindProbs = False
                    '
                    ' and initialize the following to 99
                    .AdvyDirection = 99
                    .AdvySpeed = 99
                    '
                    For AdvyValue = 1 To FirstChar
                        ' Each character stores one value as its character code minus 32, so a
                        ' space is 0 and 'A' (code 65) is 33.
                        AdvyValueTemp = Asc(Mid(Advisory(I), AdvyValue, 1)) - 32
                        Select Case AdvyValue
                            Case 1
                                .AdvyType = AdvyValueTemp
                                ' Types 3, 4 and 5 take suffixes A, B and C; type 1 and every
                                ' other type get no suffix.
                                Select Case .AdvyType
                                    Case 1
                                        .AdvySuffix = ""
                                    Case 3
                                        .AdvySuffix = "A"
                                    Case 4
                                        .AdvySuffix = "B"
                                    Case 5
                                        .AdvySuffix = "C"
                                    Case Else
                                        .AdvySuffix = ""
                                End Select
                            Case 2
                                .AdvyNumber = AdvyValueTemp
                            Case 3
                                .StatusOfStorm = AdvyValueTemp
                            Case 4
                                .AdvyMonth = AdvyValueTemp
                            Case 5
                                .AdvyDate = AdvyValueTemp
                            Case 6
                                .AdvyTimeZ = AdvyValueTemp
                            Case 7
                                AdvyHour = AdvyValueTemp
                            Case 8
                                ' Pressure spans two fields, with the one before holding the
                                ' hundreds, e.g. 10 and 5 give 1005.
                                .AdvyPress = AdvyHour * 100 + AdvyValueTemp
                            Case 9
                                .InitMaxWind = AdvyValueTemp
                            Case 10
                                CurrentLat = AdvyValueTemp
                            Case 11
                                ' Positions span two fields, whole degrees then hundredths, e.g.
                                ' 25 and 40 give 25.4. A status above 6 makes the latitude
                                ' negative.
                                .InitLat = CurrentLat + AdvyValueTemp / 100
                                If .StatusOfStorm > 6 Then .InitLat = -.InitLat
                                .FcstPoint(0).Lat = .InitLat
                            Case 12
                                CurrentLon = AdvyValueTemp
                            Case 13
                                .InitLon = CurrentLon + AdvyValueTemp / 100
                                ' A status above 3 replaces the longitude with 360 minus it, e.g.
                                ' 170.5 becomes 189.5. FcstPoint(0) to FcstPoint(7) mirror the
                                ' initial, 12, 24, 36, 48, 72, 96 and 120 hour positions.
                                If .StatusOfStorm > 3 Then .InitLon = 360 - .InitLon
                                .FcstPoint(0).Lon = .InitLon
                            Case 14
                                ' Wind radii are stored in fives, so a field value of 12 means 60.
                                .Init64NE = AdvyValueTemp * 5
                            Case 15
                                .Init64SE = AdvyValueTemp * 5
                            Case 16
                                .Init64SW = AdvyValueTemp * 5
                            Case 17
                                .Init64NW = AdvyValueTemp * 5
                            Case 18
                                .Init50NE = AdvyValueTemp * 5
                            Case 19
                                .Init50SE = AdvyValueTemp * 5
                            Case 20
                                .Init50SW = AdvyValueTemp * 5
                            Case 21
                                .Init50NW = AdvyValueTemp * 5
                            Case 22
                                .Init34NE = AdvyValueTemp * 5
                            Case 23
                                .Init34SE = AdvyValueTemp * 5
                            Case 24
                                .Init34SW = AdvyValueTemp * 5
                            Case 25
                                .Init34NW = AdvyValueTemp * 5
                            Case 26
                                ' From here each forecast hour repeats the 17-field layout of the
                                ' initial block: maximum wind, latitude pair, longitude pair, then
                                ' twelve radii. Fields 26, 43, 60, 77 and 94 start the 12, 24, 36,
                                ' 48 and 72 hour blocks, and 218 and 235 start the 96 and 120 hour
                                ' blocks.
                                .F12HrMaxWind = AdvyValueTemp
                            Case 27
                                CurrentLat = AdvyValueTemp
                            Case 28
                                .F12HrLat = CurrentLat + AdvyValueTemp / 100
                                If .StatusOfStorm > 6 Then .F12HrLat = -.F12HrLat
                                .FcstPoint(1).Lat = .F12HrLat
                            Case 29
                                CurrentLon = AdvyValueTemp
                            Case 30
                                .F12HrLon = CurrentLon + AdvyValueTemp / 100
                                If .StatusOfStorm > 3 Then .F12HrLon = 360 - .F12HrLon
                                .FcstPoint(1).Lon = .F12HrLon
                            Case 31
                                .F12Hr64NE = AdvyValueTemp * 5
                            Case 32
                                .F12Hr64SE = AdvyValueTemp * 5
                            Case 33
                                .F12Hr64SW = AdvyValueTemp * 5
                            Case 34
                                .F12Hr64NW = AdvyValueTemp * 5
                            Case 35
                                .F12Hr50NE = AdvyValueTemp * 5
                            Case 36
                                .F12Hr50SE = AdvyValueTemp * 5
                            Case 37
                                .F12Hr50SW = AdvyValueTemp * 5
                            Case 38
                                .F12Hr50NW = AdvyValueTemp * 5
                            Case 39
                                .F12Hr34NE = AdvyValueTemp * 5
                            Case 40
                                .F12Hr34SE = AdvyValueTemp * 5
                            Case 41
                                .F12Hr34SW = AdvyValueTemp * 5
                            Case 42
                                .F12Hr34NW = AdvyValueTemp * 5
                            Case 43
                                .F24HrMaxWind = AdvyValueTemp
                            Case 44
                                CurrentLat = AdvyValueTemp
                            Case 45
                                .F24HrLat = CurrentLat + AdvyValueTemp / 100
                                If .StatusOfStorm > 6 Then .F24HrLat = -.F24HrLat
                                .FcstPoint(2).Lat = .F24HrLat
                            Case 46
                                CurrentLon = AdvyValueTemp
                            Case 47
                                .F24HrLon = CurrentLon + AdvyValueTemp / 100
                                If .StatusOfStorm > 3 Then .F24HrLon = 360 - .F24HrLon
                                .FcstPoint(2).Lon = .F24HrLon
                            Case 48
                                .F24Hr64NE = AdvyValueTemp * 5
                            Case 49
                                .F24Hr64SE = AdvyValueTemp * 5
                            Case 50
                                .F24Hr64SW = AdvyValueTemp * 5
                            Case 51
                                .F24Hr64NW = AdvyValueTemp * 5
                            Case 52
                                .F24Hr50NE = AdvyValueTemp * 5
                            Case 53
                                .F24Hr50SE = AdvyValueTemp * 5
                            Case 54
                                .F24Hr50SW = AdvyValueTemp * 5
                            Case 55
                                .F24Hr50NW = AdvyValueTemp * 5
                            Case 56
                                .F24Hr34NE = AdvyValueTemp * 5
                            Case 57
                                .F24Hr34SE = AdvyValueTemp * 5
                            Case 58
                                .F24Hr34SW = AdvyValueTemp * 5
                            Case 59
                                .F24Hr34NW = AdvyValueTemp * 5
                            Case 60
                                .F36HrMaxWind = AdvyValueTemp
                            Case 61
                                CurrentLat = AdvyValueTemp
                            Case 62
                                .F36HrLat = CurrentLat + AdvyValueTemp / 100
                                If .StatusOfStorm > 6 Then .F36HrLat = -.F36HrLat
                                .FcstPoint(3).Lat = .F36HrLat
                            Case 63
                                CurrentLon = AdvyValueTemp
                            Case 64
                                .F36HrLon = CurrentLon + AdvyValueTemp / 100
                                If .StatusOfStorm > 3 Then .F36HrLon = 360 - .F36HrLon
                                .FcstPoint(3).Lon = .F36HrLon
                            Case 65
                                .F36Hr64NE = AdvyValueTemp * 5
                            Case 66
                                .F36Hr64SE = AdvyValueTemp * 5
                            Case 67
                                .F36Hr64SW = AdvyValueTemp * 5
                            Case 68
                                .F36Hr64NW = AdvyValueTemp * 5
                            Case 69
                                .F36Hr50NE = AdvyValueTemp * 5
                            Case 70
                                .F36Hr50SE = AdvyValueTemp * 5
                            Case 71
                                .F36Hr50SW = AdvyValueTemp * 5
                            Case 72
                                .F36Hr50NW = AdvyValueTemp * 5
                            Case 73
                                .F36Hr34NE = AdvyValueTemp * 5
                            Case 74
                                .F36Hr34SE = AdvyValueTemp * 5
                            Case 75
                                .F36Hr34SW = AdvyValueTemp * 5
                            Case 76
                                .F36Hr34NW = AdvyValueTemp * 5
                            Case 77
                                .F48HrMaxWind = AdvyValueTemp
                            Case 78
                                CurrentLat = AdvyValueTemp
                            Case 79
                                .F48HrLat = CurrentLat + AdvyValueTemp / 100
                                If .StatusOfStorm > 6 Then .F48HrLat = -(.F48HrLat)
                                .FcstPoint(4).Lat = .F48HrLat
                            Case 80
                                CurrentLon = AdvyValueTemp
                            Case 81
                                .F48HrLon = CurrentLon + AdvyValueTemp / 100
                                If .StatusOfStorm > 3 Then .F48HrLon = 360 - .F48HrLon
                                .FcstPoint(4).Lon = .F48HrLon
                            Case 82
                                .F48Hr64NE = AdvyValueTemp * 5
                            Case 83
                                .F48Hr64SE = AdvyValueTemp * 5
                            Case 84
                                .F48Hr64SW = AdvyValueTemp * 5
                            Case 85
                                .F48Hr64NW = AdvyValueTemp * 5
                            Case 86
                                .F48Hr50NE = AdvyValueTemp * 5
                            Case 87
                                .F48Hr50SE = AdvyValueTemp * 5
                            Case 88
                                .F48Hr50SW = AdvyValueTemp * 5
                            Case 89
                                .F48Hr50NW = AdvyValueTemp * 5
                            Case 90
                                .F48Hr34NE = AdvyValueTemp * 5
                            Case 91
                                .F48Hr34SE = AdvyValueTemp * 5
                            Case 92
                                .F48Hr34SW = AdvyValueTemp * 5
                            Case 93
                                .F48Hr34NW = AdvyValueTemp * 5
                            Case 94
                                .F72HrMaxWind = AdvyValueTemp
                            Case 95
                                CurrentLat = AdvyValueTemp
                            Case 96
                                .F72HrLat = CurrentLat + AdvyValueTemp / 100
                                If .StatusOfStorm > 6 Then .F72HrLat = -(.F72HrLat)
                                .FcstPoint(5).Lat = .F72HrLat
                            Case 97
                                CurrentLon = AdvyValueTemp
                            Case 98
                                .F72HrLon = CurrentLon + AdvyValueTemp / 100
                                If .StatusOfStorm > 3 Then .F72HrLon = 360 - .F72HrLon
                                .FcstPoint(5).Lon = .F72HrLon
                            Case 99
                                .F72Hr64NE = AdvyValueTemp * 5
                            Case 100
                                .F72Hr64SE = AdvyValueTemp * 5
                            Case 101
                                .F72Hr64SW = AdvyValueTemp * 5
                            Case 102
                                .F72Hr64NW = AdvyValueTemp * 5
                            Case 103
                                .F72Hr50NE = AdvyValueTemp * 5
                            Case 104
                                .F72Hr50SE = AdvyValueTemp * 5
                            Case 105
                                .F72Hr50SW = AdvyValueTemp * 5
                            Case 106
                                .F72Hr50NW = AdvyValueTemp * 5
                            Case 107
                                .F72Hr34NE = AdvyValueTemp * 5
                            Case 108
                                .F72Hr34SE = AdvyValueTemp * 5
                            Case 109
                                .F72Hr34SW = AdvyValueTemp * 5
                            Case 110
                                .F72Hr34NW = AdvyValueTemp * 5
                            'Wind Probabilities data
                            Case 111 To 173
                                ' Fields 111 to 173 fill Probability(1) to Probability(63).
                                .Probability(AdvyValue - 110) = AdvyValueTemp
                            'watch/warning
                            Case 174, 177, 180, 183, 186, 189, 192, 195, 198, 201, 204
                                ' Eleven watch/warning triples: type, from and to sit at fields
                                ' 174 + 3k, 175 + 3k and 176 + 3k for k = 0 to 10, e.g. field 180
                                ' is the type of entry 2.
                                .WatchWarnType((AdvyValue - 174) \ 3) = AdvyValueTemp
                            Case 175, 178, 181, 184, 187, 190, 193, 196, 199, 202, 205
                                .FromLoc((AdvyValue - 175) \ 3) = AdvyValueTemp
                            Case 176, 179, 182, 185, 188, 191, 194, 197, 200, 203, 206
                                .ToLoc((AdvyValue - 176) \ 3) = AdvyValueTemp
                            Case 207 To 217
                                ' Fields 207 to 217 fill Basin(0) to Basin(10).
                                .Basin(AdvyValue - 207) = AdvyValueTemp
                            Case 218
                                .F96HrMaxWind = AdvyValueTemp
                            Case 219
                                CurrentLat = AdvyValueTemp
                            Case 220
                                .F96HrLat = CurrentLat + AdvyValueTemp / 100
                                If .StatusOfStorm > 6 Then .F96HrLat = -.F96HrLat
                                .FcstPoint(6).Lat = .F96HrLat
                            Case 221
                                CurrentLon = AdvyValueTemp
                            Case 222
                                .F96HrLon = CurrentLon + AdvyValueTemp / 100
                                If .StatusOfStorm > 3 Then .F96HrLon = 360 - .F96HrLon
                                .FcstPoint(6).Lon = .F96HrLon
                            Case 223
                                .F96Hr64NE = AdvyValueTemp * 5
                            Case 224
                                .F96Hr64SE = AdvyValueTemp * 5
                            Case 225
                                .F96Hr64SW = AdvyValueTemp * 5
                            Case 226
                                .F96Hr64NW = AdvyValueTemp * 5
                            Case 227
                                .F96Hr50NE = AdvyValueTemp * 5
                            Case 228
                                .F96Hr50SE = AdvyValueTemp * 5
                            Case 229
                                .F96Hr50SW = AdvyValueTemp * 5
                            Case 230
                                .F96Hr50NW = AdvyValueTemp * 5
                            Case 231
                                .F96Hr34NE = AdvyValueTemp * 5
                            Case 232
                                .F96Hr34SE = AdvyValueTemp * 5
                            Case 233
                                .F96Hr34SW = AdvyValueTemp * 5
                            Case 234
                                .F96Hr34NW = AdvyValueTemp * 5
                            Case 235
                                .F120HrMaxWind = AdvyValueTemp
                            Case 236
                                CurrentLat = AdvyValueTemp
                            Case 237
                                .F120HrLat = CurrentLat + AdvyValueTemp / 100
                                If .StatusOfStorm > 6 Then .F120HrLat = -.F120HrLat
                                .FcstPoint(7).Lat = .F120HrLat
                            Case 238
                                CurrentLon = AdvyValueTemp
                            Case 239
                                .F120HrLon = CurrentLon + AdvyValueTemp / 100
                                If .StatusOfStorm > 3 Then .F120HrLon = 360 - .F120HrLon
                                .FcstPoint(7).Lon = .F120HrLon
                            Case 240
                                .F120Hr64NE = AdvyValueTemp * 5
                            Case 241
                                .F120Hr64SE = AdvyValueTemp * 5
                            Case 242
                                .F120Hr64SW = AdvyValueTemp * 5
                            Case 243
                                .F120Hr64NW = AdvyValueTemp * 5
                            Case 244
                                .F120Hr50NE = AdvyValueTemp * 5
                            Case 245
                                .F120Hr50SE = AdvyValueTemp * 5
                            Case 246
                                .F120Hr50SW = AdvyValueTemp * 5
                            Case 247
                                .F120Hr50NW = AdvyValueTemp * 5
                            Case 248
                                .F120Hr34NE = AdvyValueTemp * 5
                            Case 249
                                .F120Hr34SE = AdvyValueTemp * 5
                            Case 250
                                .F120Hr34SW = AdvyValueTemp * 5
                            Case 251
                                .F120Hr34NW = AdvyValueTemp * 5
                            Case 252
                                ' Direction is stored in tens, so 27 means 270. Direction and
                                ' speed both keep 99 when the record is too short to reach them.
                                .AdvyDirection = AdvyValueTemp * 10
                            Case 253
                                .AdvySpeed = AdvyValueTemp
                            Case 254
                                FoundLat = AdvyValueTemp
                                ' Any positive value in field 254 turns on the probability parsing
                                ' below.
                                If AdvyValueTemp > 0 Then .HasWindProbs = True
                        End Select
                    Next AdvyValue
                    'The wind probabilities are in the line, just following the 255th character
                    If .HasWindProbs Then
                        ' Right(…, FirstChar - 253) is the tail from position 254 on; its length
                        ' divided by 4 counts four-character groups.
                        WindProbRecord = Right(Advisory(I), FirstChar - 253)
                        FoundLat = CShort(Len(WindProbRecord) \ 4)
                        SevenPt0 = 7
                        CharNum = CShort(Len(WindProbRecord))
                        WindProbHasNoTabs = CShort(2 + FoundLat * 4)
                        'otherwise there are NO wind probabilities in the record
                        If FoundLat >= SevenPt0 Then
                            ' The character at position 255 selects the basin. 1 keeps the
                            ' location index, 2 adds NumAtlanticWindProbLocs, and 3 adds that plus
                            ' NumEastPacWindProbLocs, so all basins share one table.
                            NumChar = Asc(Mid(Advisory(I), 255, 1)) - 32
                            For WndLocIndex = 1 To FoundLat - SevenPt0
                                Select Case NumChar
                                    Case 1
                                        'base 0 = atlantic
                                        WindProbLocIndex = Asc(Mid(Advisory(I), 255 + WndLocIndex * 4 - 3, 1)) - 32
                                    Case 2
                                        WindProbLocIndex = Asc(Mid(Advisory(I), 255 + WndLocIndex * 4 - 3, 1)) - 32
                                        WindProbLocIndex = WindProbLocIndex + NumAtlanticWindProbLocs
                                    Case 3
                                        WindProbLocIndex = Asc(Mid(Advisory(I), 255 + WndLocIndex * 4 - 3, 1)) - 32
                                        WindProbLocIndex = WindProbLocIndex + NumAtlanticWindProbLocs + NumEastPacWindProbLocs
                                End Select
                                ' Indexes above 252 are dropped, since the probability arrays were
                                ' sized 0 to 252.
                                If WindProbLocIndex <= 252 Then
                                    .WindProb34kt(WindProbLocIndex) = Asc(Mid(Advisory(I), 255 + WndLocIndex * 4 - 2, 1)) - 32
                                    .WindProb50kt(WindProbLocIndex) = Asc(Mid(Advisory(I), 255 + WndLocIndex * 4 - 1, 1)) - 32
                                    .WindProb64kt(WindProbLocIndex) = Asc(Mid(Advisory(I), 255 + WndLocIndex * 4, 1)) - 32
                                End If
                            Next WndLocIndex
                        End If
                    End If
                    ' One record with probability field 63 equal to 1 is enough to set
                    ' FcstOnNextCycle for the file.
                    If .Probability(63) = 1 Then FcstOnNextCycle = True
                    If .F48HrMaxWind >= 50 Then
                        'Check to see whether the 50kt ring exists at all
                        If .F48Hr50NE + .F48Hr50SE + .F48Hr50SW + .F48Hr50NW = 0 Then
                            'If not, do a complete shell job
                            If .F36HrMaxWind > 0 Then RewRatio = (.F48HrMaxWind / .F36HrMaxWind)
                            ' Missing 48 h 50 kt radii are copied from the 36 h radii scaled by
                            ' the wind ratio, e.g. radius 60 with winds 80 then 100 gives 75. With
                            ' a 36 h wind of 0 the ratio is not recomputed, so the value from an
                            ' earlier use in this call applies, which is 0 at first.
                            .F48Hr50NE = CShort(.F36Hr50NE * RewRatio)
                            .F48Hr50SE = CShort(.F36Hr50SE * RewRatio)
                            .F48Hr50SW = CShort(.F36Hr50SW * RewRatio)
                            .F48Hr50NW = CShort(.F36Hr50NW * RewRatio)
                        End If
                    End If

                    If .F48HrMaxWind >= 34 Then
                        If .F48Hr34NE + .F48Hr34SE + .F48Hr34SW + .F48Hr34NW = 0 Then
                            'Now, the sum of the 34kt radii is 0, but the 50 can still exist
                            If .F48Hr50NE + .F48Hr50SE + .F48Hr50SW + .F48Hr50NW = 0 Then
                                'Both are zero, do the shell job
                                If .F36HrMaxWind > 0 Then RewRatio = (.F48HrMaxWind / .F36HrMaxWind)
                                ' The same scaling rebuilds the 34 kt radii when both the 34 and
                                ' 50 kt rings are empty at 48 h.
                                .F48Hr34NE = CShort(.F36Hr34NE * RewRatio)
                                .F48Hr34SE = CShort(.F36Hr34SE * RewRatio)
                                .F48Hr34SW = CShort(.F36Hr34SW * RewRatio)
                                .F48Hr34NW = CShort(.F36Hr34NW * RewRatio)
                            Else
                                'Must do quadrant by quadrant
                                'This fixes the case where the 34kt radii are 0 while the
                                '50kt radii have a value (See Advisory 44, Hurr Sandy 2012)
                                .F48Hr34NE = CShort((.F36Hr34NE + (.F48Hr50NE - .F36Hr50NE)))
                                ' The quadrant rule shifts the 36 h 34 kt radius by the change in
                                ' the 50 kt radius, e.g. 120 + (80 - 60) = 140. A shrinking 50 kt
                                ' ring can drive the result negative, hence the clamp to 0.
                                If .F48Hr34NE < 0 Then .F48Hr34NE = 0
                                .F48Hr34SE = CShort((.F36Hr34SE + (.F48Hr50SE - .F36Hr50SE)))
                                If .F48Hr34SE < 0 Then .F48Hr34SE = 0
                                .F48Hr34SW = CShort((.F36Hr34SW + (.F48Hr50SW - .F36Hr50SW)))
                                If .F48Hr34SW < 0 Then .F48Hr34SW = 0
                                .F48Hr34NW = CShort((.F36Hr34NW + (.F48Hr50NW - .F36Hr50NW)))
                                If .F48Hr34NW < 0 Then .F48Hr34NW = 0
                            End If
                        End If
                    End If
                    '
                    If .F48HrMaxWind >= 64 Then
                        'If the 64 is zero, try to correct it.
                        If .F48Hr64NE + .F48Hr64SE + .F48Hr64SW + .F48Hr64NW = 0 Then
                            'all ordinates are zero
                            .F48Hr64NE = CInt(.F48Hr50NE / 2)
                            .F48Hr64SE = CInt(.F48Hr50SE / 2)
                            .F48Hr64SW = CInt(.F48Hr50SW / 2)
                            .F48Hr64NW = CInt(.F48Hr50NW / 2)
                        End If
                    End If
                    'This is where the overlay of 72hr on 48hr occurs
                    If .F72HrMaxWind >= 50 Then
                        'Check to see whether the 50kt ring exists at all
                        If .F72Hr50NE + .F72Hr50SE + .F72Hr50SW + .F72Hr50NW = 0 Then
                            'If not, do a complete shell job
                            If .F48HrMaxWind > 0 Then RewRatio = (.F72HrMaxWind / .F48HrMaxWind)
                            ' The 72 h repairs repeat the 48 h ones but start from the 48 h values
                            ' as repaired above, so the 48 h block must run first.
                            .F72Hr50NE = CShort(.F48Hr50NE * RewRatio)
                            .F72Hr50SE = CShort(.F48Hr50SE * RewRatio)
                            .F72Hr50SW = CShort(.F48Hr50SW * RewRatio)
                            .F72Hr50NW = CShort(.F48Hr50NW * RewRatio)
                        End If
                    End If
                    '
                    If .F72HrMaxWind >= 34 Then
                        If .F72Hr34NE + .F72Hr34SE + .F72Hr34SW + .F72Hr34NW = 0 Then
                            'Now, the sum of the 34kt radii is 0, but the 50 can still exist
                            If .F72Hr50NE + .F72Hr50SE + .F72Hr50SW + .F72Hr50NW = 0 Then
                                'Both are zero, do the shell job
                                If .F48HrMaxWind > 0 Then RewRatio = (.F72HrMaxWind / .F48HrMaxWind)
                                .F72Hr34NE = CShort(.F48Hr34NE * RewRatio)
                                .F72Hr34SE = CShort(.F48Hr34SE * RewRatio)
                                .F72Hr34SW = CShort(.F48Hr34SW * RewRatio)
                                .F72Hr34NW = CShort(.F48Hr34NW * RewRatio)
                            Else
                                'Must do quadrant by quadrant
                                .F72Hr34NE = CShort((.F48Hr34NE + (.F72Hr50NE - .F48Hr50NE)))
                                If .F72Hr34NE < 0 Then .F72Hr34NE = 0
                                .F72Hr34SE = CShort((.F48Hr34SE + (.F72Hr50SE - .F48Hr50SE)))
                                If .F72Hr34SE < 0 Then .F72Hr34SE = 0
                                .F72Hr34SW = CShort((.F48Hr34SW + (.F72Hr50SW - .F48Hr50SW)))
                                If .F72Hr34SW < 0 Then .F72Hr34SW = 0
                                .F72Hr34NW = CShort((.F48Hr34NW + (.F72Hr50NW - .F48Hr50NW)))
                                If .F72Hr34NW < 0 Then .F72Hr34NW = 0
                            End If
                        End If
                    End If
                    '
                    If .F72HrMaxWind >= 64 Then
                        'If the 64 is zero, try to correct it.
                        If .F72Hr64NE + .F72Hr64SE + .F72Hr64SW + .F72Hr64NW = 0 Then
                            'all ordinates are zero
                            .F72Hr64NE = CInt(.F72Hr50NE / 2)
                            .F72Hr64SE = CInt(.F72Hr50SE / 2)
                            .F72Hr64SW = CInt(.F72Hr50SW / 2)
                            .F72Hr64NW = CInt(.F72Hr50NW / 2)
                        End If
                    End If
                    '
                    If (.F120HrLat <> 0) And (.F120HrLon <> 0) And (.F96HrLat <> 0) And (.F96HrLon <> 0) Then
                        'The 5 day forecast is in the file
                        Had5DayFcstOnEntry = True
                        Has5DayFcst = True
                    Else
                        Had5DayFcstOnEntry = False
                        Has5DayFcst = False
                    End If
                    '
                    FileString = Right("0" & LTrim(Str(Advisory1(I).AdvyMonth)), 2) & "/"
                    FileString = FileString & Right("0" & LTrim(Str(Advisory1(I).AdvyDate)), 2) & "/"
                    FileString = FileString & Right(Str(Advisory1(I).AdvyYear), 2) & " "
                    FileString = FileString & Right("0" & Trim(Str(Advisory1(I).AdvyTimeZ)), 2)
                    Advisory1(I).AdvyDateTimeZString = FileString
                End With
            Next
            If CurrentStormTotalRecords = 0 Then
                ' A file with no records is deleted and the user is told to select it again;
                ' ErrorFoundInStormComputation stays False on this path.
                Kill(AdvyFil)
                MsgBox(AdvyFil & " is a corrupted .stm file" & vbCr & "select again to download a fresh file")
                Exit Sub
            End If

            'Now, change things from how it was before, to current data
            CurrentStormThisRecord = CurrentStormTotalRecords
            If YearlyPlotRequested = True Then
                Exit Sub
            End If
            ' The path keeps its case, since the file system may tell case apart.
            CurrentFilePath = AdvyFil

            'First, set the variables
            TempIndex = 1
            ' The basin comes from the upper-cased path; later matches override earlier ones, and
            ' a path with none of the names keeps 1.
            If InStr(UCase(CurrentFilePath), "ATLANTIC") > 0 Then
                TempIndex = 1
            End If
            If InStr(UCase(CurrentFilePath), "EASTPAC") > 0 Then
                TempIndex = 2
            End If
            If InStr(UCase(CurrentFilePath), "CENTPAC") > 0 Then
                TempIndex = 3
            End If
            If InStr(UCase(CurrentFilePath), "WESTPAC") > 0 Then
                TempIndex = 4
            End If
            If InStr(UCase(CurrentFilePath), "SOUTHPAC") > 0 Then
                TempIndex = 5
            End If
            SetBasinDataPath(TempIndex)
            AlternateTrackOn = False
            Call SetMenuValues()
        Catch Err6
            ' The alert names only the last folder and the file, e.g. \a\b\c.stm shows b\c.stm.
            Dim StormFolders() As String = TrimmedFile.Split("\"c)
            Dim ShortVersion As String = String.Empty
            If StormFolders.Length >= 2 Then
                ShortVersion = StormFolders(StormFolders.Length - 2) & "\" & StormFolders(StormFolders.Length - 1)
            End If
            TimedAlert("The .STM file could not be downloaded.  Please ensure that your machine is connected to the internet." & CRLF(2) & _
                       "File: " & ShortVersion)

            ' The flag is how callers such as RestorePreviousStormDisplay learn of the failure.
            ErrorFoundInStormComputation = True
            Exit Sub

        End Try

    End Sub
    ''' <summary>
    ''' Reloads the analysed storm shapes without recomputing the forecast. It runs the decision
    ''' alert when ShowDecisionTimeAlerts is set, loads the shape at CurrentStormThisRecord for each
    ''' active or archive storm marked for analysis, then draws decision arcs when they are on.
    ''' </summary>
    Public Sub DoAnalysisPlotAlternate()
        DisplayWithoutStorm = False
        Try
            If ShowDecisionTimeAlerts Then ComputeDecisionAlert()
            If PlotIsForActives Then
                AnalysisDisplayIsOn = True
                For StormIndex As Integer = 1 To NumberActiveStorms
                    If StormStats(StormIndex).ActiveStormToAnalyze Then
                        CurrentAnalyzedActiveStormNumber = CShort(StormIndex)
                        LoadStormShape_Analyzed(StormIndex, CShort(CurrentStormThisRecord))
                        StormStats(StormIndex).AnalyzeDisplayIsON = True
                    End If
                Next
            Else
                AnalysisDisplayIsOn = True
                For StormIndex As Integer = 1 To NumberArchiveStorms
                    If ArchiveStormStats(StormIndex).ArchiveStormToAnalyze Then
                        CurrentAnalyzedArchiveStormNumber = CShort(StormIndex)
                        LoadArchiveStormShape_Analyzed(StormIndex, CShort(CurrentStormThisRecord))
                        ArchiveStormStats(StormIndex).AnalyzeDisplayIsON = True
                    End If
                Next
            End If
        Catch
        End Try
        ' Decision arcs are drawn even when the loading above threw, since the Catch is empty and
        ' execution continues here.
        If DecisionArcsOn Then
            DoDecisionArc()
        End If
    End Sub
    ''' <summary>
    ''' Recomputes forecast hours, hourly positions and ranges only when the record or file has
    ''' changed since the last successful pass. It then loads the analysed shape for each storm
    ''' marked for analysis and draws decision arcs when they are on.
    ''' </summary>
    Public Sub DoAnalysisPlot()

        DisplayWithoutStorm = False
        Try
            ' An error in any compute step leaves the sub at once, skipping the shapes and the
            ' decision arcs, and leaves the Previous values unchanged so the next call tries
            ' again.
            If CurrentStormThisRecord <> PreviousAdvyRecord Or CurrentFilePath <> PreviousStormFile Then
                '
                ComputeFcstHours()
                'Have to hold the rest of this up if ComputeFcstHours has an error
                If ErrorFoundInStormComputation Then Exit Sub
                ComputeHrlyPosits()
                'Have to hold the rest of this up if ComputeHrlyPosits has an error
                If ErrorFoundInStormComputation Then Exit Sub
                ComputeHrlyRanges()
                'Have to hold the rest of this up if ComputeHrlyRanges has an error
                If ErrorFoundInStormComputation Then Exit Sub
                PreviousAdvyRecord = CurrentStormThisRecord
                PreviousStormFile = CurrentFilePath
                ' Here the decision alert runs only after a recompute, whereas
                ' DoAnalysisPlotAlternate runs it on every call.
                If ShowDecisionTimeAlerts Then ComputeDecisionAlert()
            End If

            '
            If PlotIsForActives Then
                AnalysisDisplayIsOn = True
                ' Every storm marked ActiveStormToAnalyze is loaded, and
                ' CurrentAnalyzedActiveStormNumber ends on the last of them.
                For StormIndex As Integer = 1 To NumberActiveStorms
                    If StormStats(StormIndex).ActiveStormToAnalyze Then
                        CurrentAnalyzedActiveStormNumber = CShort(StormIndex)
                        LoadStormShape_Analyzed(StormIndex, CShort(CurrentStormThisRecord))
                        StormStats(StormIndex).AnalyzeDisplayIsON = True
                    End If
                Next
            Else
                AnalysisDisplayIsOn = True
                For StormIndex As Integer = 1 To NumberArchiveStorms
                    If ArchiveStormStats(StormIndex).ArchiveStormToAnalyze Then
                        CurrentAnalyzedArchiveStormNumber = CShort(StormIndex)
                        LoadArchiveStormShape_Analyzed(StormIndex, CShort(CurrentStormThisRecord))
                        ArchiveStormStats(StormIndex).AnalyzeDisplayIsON = True
                    End If
                Next
            End If
        Catch
        End Try

        If DecisionArcsOn Then
            DoDecisionArc()
        End If
    End Sub
    ''' <summary>
    ''' Sets the map view to the box around the storm's recent past points and forecast positions,
    ''' widened by BufferDegrees on each side, then refreshes.
    ''' </summary>
    Public Sub ZoomToActiveStorm(ByVal StormNumber As Short, ByVal BufferDegrees As Short)
        Dim FirstInt As Short
        Dim LatMin As Short
        Dim LonMax As Short
        Dim LonMin As Short
        Dim LatMax As Short
        Dim AdvyIndex As Short

        ' The extremes start at ±10000 so the first point replaces them. Bounds are whole degrees,
        ' rounded by CShort, e.g. 25.6 becomes 26.
        LonMin = 10000
        LonMax = -10000

        LatMin = 10000
        LatMax = -10000
        If StormNumber < 1 Then Exit Sub
        'only get last 20
        If StormStats(StormNumber).NumberOfAdvisories > 20 Then
            ' Advisories N - 20 through N are scanned, which is 21 points when there are more than
            ' 20.
            FirstInt = CShort(StormStats(StormNumber).NumberOfAdvisories - 20)
        Else
            FirstInt = 1
        End If
        For AdvyIndex = FirstInt To StormStats(StormNumber).NumberOfAdvisories
            If (AdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lat > LatMax) Then LatMax = CShort(AdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lat)
            If AdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lat < LatMin Then LatMin = CShort(AdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lat)
            ' Longitudes are negated before comparing, so the box is in map X, the same sign the
            ' view extent uses.
            If -AdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lon > LonMax Then LonMax = CShort(-AdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lon)
            If -AdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lon < LonMin Then LonMin = CShort(-AdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lon)
        Next AdvyIndex
        'Get the fcst hours
        For AdvyIndex = 1 To 120 Step 12
            ' Forecast positions are sampled from the shared FcstLat and FcstLon at hours 1, 13,
            ' 25 and so on up to 109.
            If FcstLat(AdvyIndex) > LatMax Then LatMax = CShort(FcstLat(AdvyIndex))
            If (FcstLat(AdvyIndex) < LatMin) Then LatMin = CShort(FcstLat(AdvyIndex))
            If -FcstLon(AdvyIndex) > LonMax Then LonMax = CShort(-FcstLon(AdvyIndex))
            If (-FcstLon(AdvyIndex) < LonMin) Then LonMin = CShort(-FcstLon(AdvyIndex))
        Next AdvyIndex
        '
        LatMax = CShort(LatMax + BufferDegrees)
        LatMin = CShort(LatMin - BufferDegrees)
        LonMax = CShort(LonMax + BufferDegrees)
        LonMin = CShort(LonMin - BufferDegrees)

        ' RectangleShape takes upper-left X and Y, then lower-right X and Y, so minimum longitude
        ' and maximum latitude come first.
        Dim GetRect As New RectangleShape(LonMin, LatMax, LonMax, LatMin)
        Ellaza.StormMap.CurrentExtent = GetRect
        Ellaza.StormMap.Refresh()

    End Sub
    ''' <summary>
    ''' Same box computation as ZoomToActiveStorm, over the archive tables, rejecting storm numbers
    ''' outside 1 to NumberArchiveStorms. The forecast positions still come from the shared FcstLat
    ''' and FcstLon.
    ''' </summary>
    Public Sub ZoomToArchiveStorm(ByVal StormNumber As Short, ByVal BufferDegrees As Short)
        Dim FirstInt As Short
        Dim LatMin As Short
        Dim LonMax As Short
        Dim LonMin As Short
        Dim LatMax As Short
        Dim AdvyIndex As Short

        LonMin = 10000
        LonMax = -10000

        LatMin = 10000
        LatMax = -10000
        If StormNumber > NumberArchiveStorms Or StormNumber < 1 Then Exit Sub
        'only get last 20
        If ArchiveStormStats(StormNumber).NumberOfAdvisories > 20 Then
            FirstInt = CShort(ArchiveStormStats(StormNumber).NumberOfAdvisories - 20)
        Else
            FirstInt = 1
        End If
        For AdvyIndex = FirstInt To ArchiveStormStats(StormNumber).NumberOfAdvisories
            If (ArchiveAdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lat > LatMax) Then LatMax = CShort(ArchiveAdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lat)
            If ArchiveAdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lat < LatMin Then LatMin = CShort(ArchiveAdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lat)
            If -ArchiveAdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lon > LonMax Then LonMax = CShort(-ArchiveAdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lon)
            If -ArchiveAdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lon < LonMin Then LonMin = CShort(-ArchiveAdvisoryStats(StormNumber, AdvyIndex).PastPoints.Lon)
        Next AdvyIndex
        'Get the fcst hours
        For AdvyIndex = 1 To 120 Step 12
            If FcstLat(AdvyIndex) > LatMax Then LatMax = CShort(FcstLat(AdvyIndex))
            If (FcstLat(AdvyIndex) < LatMin) Then LatMin = CShort(FcstLat(AdvyIndex))
            If -FcstLon(AdvyIndex) > LonMax Then LonMax = CShort(-FcstLon(AdvyIndex))
            If (-FcstLon(AdvyIndex) < LonMin) Then LonMin = CShort(-FcstLon(AdvyIndex))
        Next AdvyIndex
        '
        LatMax = CShort(LatMax + BufferDegrees)
        LatMin = CShort(LatMin - BufferDegrees)
        LonMax = CShort(LonMax + BufferDegrees)
        LonMin = CShort(LonMin - BufferDegrees)

        Dim GetRect As New RectangleShape(LonMin, LatMax, LonMax, LatMin)
        Ellaza.StormMap.CurrentExtent = GetRect
        Ellaza.StormMap.Refresh()

    End Sub
    ''' <summary>
    ''' Traces the outline of ThisRegion on a 0.1-degree grid, starting at (FirstLat, FirstLon), by
    ''' walking its edge and recording the midpoints of inside/outside grid edges. The outline is
    ''' then smoothed, thinned to about 100 points when longer, and written back in degrees to the
    ''' shared BoundaryArray, with the count in TotalPts.
    ''' </summary>
    Public Sub GetBoundaryPoints(ByVal FirstLat As Single, ByVal FirstLon As Single, ByRef ThisRegion As Region, ByRef TotalPts As Integer)
        'computes the boundary points of the region, starting from the given point
        Dim CheckString As String
        Dim PredictFirstLat As Single
        Dim PredictFirstLon As Single
        Dim OntoNextPoint As Single
        ' Raw vertices in grid units; the walk stops once PointNo passes 9999.
        Dim VertexPoint(10000) As LatLon
        Dim GridTick As Short
        Dim GridSize As Single
        Dim LatStep As Single
        Dim DownLatPoint As Single
        Dim UpLonPoint As Single
        Dim DownLonPoint As Single
        Dim UpLatPoint As Single
        Dim StartLat As Single
        Dim StartLon As Single
        Dim PointNo As Short
        Dim ClearIndex As Short
        Dim II As Short
        Dim Dum1 As Short
        Dim LoopCtr As Short
        Dim DumMax As Object
        Dim PointCounter As Short
        Dim PointOffSet As Short
        Dim PtOffSet As Short
        Dim Err1 As Exception

        TotalPts = 0
        ' BoundaryArray is zeroed first, so entries past TotalPts are zero after the call.
        For ClearIndex = 0 To UBound(BoundaryArray, 1)
            BoundaryArray(ClearIndex).Lat = 0
            BoundaryArray(ClearIndex).Lon = 0
        Next ClearIndex
        Try
            ' GridTick 10 scales degrees into the region's units, and GridSize 1 is one grid step
            ' there, i.e. 0.1 degree. ThisRegion is expected in degrees × 10, the scale
            ' CreateAvgErrRegion uses for its regions.
            GridTick = 10
            GridSize = 0.1 * GridTick
            PredictFirstLon = FirstLon * GridTick
            PredictFirstLat = FirstLat * GridTick
            PointNo = -1
            ' Steps one unit in +lon at a time until a probe next to the current point falls
            ' outside, which marks the first edge. The first recorded vertex saves its grid point
            ' as StartLat/StartLon for the closure test.
            Do
                OntoNextPoint = PredictFirstLon + GridSize
                UpLatPoint = PredictFirstLat
                UpLonPoint = OntoNextPoint
                LatStep = PredictFirstLat - GridSize
                DownLonPoint = OntoNextPoint
                DownLatPoint = LatStep
                '
                If Not ThisRegion.IsVisible(PredictFirstLon, PredictFirstLat) Then Exit Do
                If Not ThisRegion.IsVisible(UpLonPoint, LatStep) Then
                    PointNo = PointNo + 1
                    VertexPoint(PointNo).Lon = PredictFirstLon
                    VertexPoint(PointNo).Lat = (PredictFirstLat + LatStep) / 2
                    If PointNo = 0 Then
                        StartLat = PredictFirstLat
                        StartLon = PredictFirstLon
                    End If
                    If ThisRegion.IsVisible(DownLonPoint, DownLatPoint) Then
                        PointNo = PointNo + 1
                        VertexPoint(PointNo).Lon = (UpLonPoint + DownLonPoint) / 2
                        VertexPoint(PointNo).Lat = DownLatPoint
                        PredictFirstLat = PredictFirstLat - GridSize
                        ' Coordinates are rounded to two decimals after each move so repeated
                        ' Single additions stay on the grid and the start comparison can still
                        ' match.
                        PredictFirstLat = CInt(PredictFirstLat * 100) / 100
                        PredictFirstLon = CInt(PredictFirstLon * 100) / 100
                        OntoNextPoint = PredictFirstLon + GridSize
                        OntoNextPoint = CInt(OntoNextPoint * 100) / 100
                        UpLatPoint = PredictFirstLat
                        LatStep = PredictFirstLat - GridSize
                        LatStep = CInt(LatStep * 100) / 100
                        UpLonPoint = PredictFirstLon
                        DownLatPoint = LatStep
                        DownLonPoint = OntoNextPoint
                        GoTo ChoiceB
                    End If
                    If ThisRegion.IsVisible(OntoNextPoint, UpLatPoint) Then
                        PointNo = PointNo + 1
                        VertexPoint(PointNo).Lon = DownLonPoint
                        VertexPoint(PointNo).Lat = (DownLatPoint + UpLatPoint) / 2
                        PredictFirstLon = PredictFirstLon + GridSize
                        PredictFirstLat = CInt(PredictFirstLat * 100) / 100
                        PredictFirstLon = CInt(PredictFirstLon * 100) / 100
                        OntoNextPoint = PredictFirstLon + GridSize
                        OntoNextPoint = CInt(OntoNextPoint * 100) / 100
                        UpLatPoint = PredictFirstLat
                        LatStep = PredictFirstLat - GridSize
                        LatStep = CInt(LatStep * 100) / 100
                        UpLonPoint = PredictFirstLon
                        DownLatPoint = LatStep
                        DownLonPoint = OntoNextPoint
                        GoTo ChoiceA
                    End If
                    PointNo = PointNo + 1
                    VertexPoint(PointNo).Lon = (PredictFirstLon + OntoNextPoint) / 2
                    VertexPoint(PointNo).Lat = UpLatPoint
                    PredictFirstLat = PredictFirstLat + GridSize
                    PredictFirstLat = CInt(PredictFirstLat * 100) / 100
                    PredictFirstLon = CInt(PredictFirstLon * 100) / 100
                    OntoNextPoint = PredictFirstLon + GridSize
                    OntoNextPoint = CInt(OntoNextPoint * 100) / 100
                    UpLatPoint = PredictFirstLat
                    LatStep = PredictFirstLat - GridSize
                    LatStep = CInt(LatStep * 100) / 100
                    UpLonPoint = PredictFirstLon
                    DownLatPoint = LatStep
                    DownLonPoint = OntoNextPoint
                    GoTo ChoiceC
                ElseIf Not ThisRegion.IsVisible(DownLonPoint, DownLatPoint) Then
                    PointNo = PointNo + 1
                    VertexPoint(PointNo).Lon = (UpLonPoint + DownLonPoint) / 2
                    VertexPoint(PointNo).Lat = DownLatPoint
                    If PointNo = 0 Then
                        StartLat = PredictFirstLat
                        StartLon = PredictFirstLon
                    End If
                    If ThisRegion.IsVisible(OntoNextPoint, UpLatPoint) Then
                        PointNo = PointNo + 1
                        VertexPoint(PointNo).Lon = UpLonPoint
                        VertexPoint(PointNo).Lat = (DownLatPoint + UpLatPoint) / 2
                        PredictFirstLon = PredictFirstLon + GridSize
                        PredictFirstLat = CInt(PredictFirstLat * 100) / 100
                        PredictFirstLon = CInt(PredictFirstLon * 100) / 100
                        OntoNextPoint = PredictFirstLon + GridSize
                        OntoNextPoint = CInt(OntoNextPoint * 100) / 100
                        UpLatPoint = PredictFirstLat
                        LatStep = PredictFirstLat - GridSize
                        LatStep = CInt(LatStep * 100) / 100
                        UpLonPoint = PredictFirstLon
                        DownLatPoint = LatStep
                        DownLonPoint = OntoNextPoint
                        GoTo ChoiceA
                    End If
                    PointNo = PointNo + 1
                    VertexPoint(PointNo).Lon = (UpLonPoint + DownLonPoint) / 2
                    VertexPoint(PointNo).Lat = DownLatPoint
                    PredictFirstLat = PredictFirstLat + GridSize
                    PredictFirstLat = CInt(PredictFirstLat * 100) / 100
                    PredictFirstLon = CInt(PredictFirstLon * 100) / 100
                    OntoNextPoint = PredictFirstLon + GridSize
                    OntoNextPoint = CInt(OntoNextPoint * 100) / 100
                    UpLatPoint = PredictFirstLat
                    LatStep = PredictFirstLat - GridSize
                    LatStep = CInt(LatStep * 100) / 100
                    UpLonPoint = PredictFirstLon
                    DownLatPoint = LatStep
                    DownLonPoint = OntoNextPoint
                    GoTo ChoiceC
                ElseIf Not ThisRegion.IsVisible(OntoNextPoint, UpLatPoint) Then
                    PointNo = PointNo + 1
                    VertexPoint(PointNo).Lon = DownLonPoint
                    VertexPoint(PointNo).Lat = (DownLatPoint + UpLatPoint) / 2
                    If PointNo = 0 Then
                        StartLat = PredictFirstLat
                        StartLon = PredictFirstLon
                    End If
                    PointNo = PointNo + 1
                    VertexPoint(PointNo).Lon = (PredictFirstLon + OntoNextPoint) / 2
                    VertexPoint(PointNo).Lat = UpLatPoint
                    PredictFirstLat = PredictFirstLat + GridSize
                    PredictFirstLat = CInt(PredictFirstLat * 100) / 100
                    PredictFirstLon = CInt(PredictFirstLon * 100) / 100
                    OntoNextPoint = PredictFirstLon + GridSize
                    OntoNextPoint = CInt(OntoNextPoint * 100) / 100
                    UpLatPoint = PredictFirstLat
                    LatStep = PredictFirstLat - GridSize
                    LatStep = CInt(LatStep * 100) / 100
                    UpLonPoint = PredictFirstLon
                    DownLatPoint = LatStep
                    DownLonPoint = OntoNextPoint
                    GoTo ChoiceC
                End If
                PredictFirstLon = PredictFirstLon + GridSize
                PredictFirstLon = CInt(PredictFirstLon * 100) / 100
            Loop
            ' Reached only through Exit Do; the routine returns with TotalPts 0 and BoundaryArray
            ' zeroed.
            CheckString = "There was an error in the GetBoundaryPoints routine  Initial point not inside region "
            Exit Sub
' ChoiceA to ChoiceD are the four headings of the edge walk, advancing in +lon, -lat, +lat and
' -lon respectively, in grid units. Each one probes a turn first, then straight on, and otherwise
' takes the other turn. It appends the edge midpoint and jumps to the label of its new heading;
' the last branch of ChoiceB, ChoiceA and ChoiceC falls through to the label written after it.
' This one heads -lat: turn to -lon (D), straight (B), else +lon (A).
ChoiceB:
            ' Ends the walk when the vertex limit is passed or the walk is back on the start grid
            ' point, compared in hundredths to match the rounding.
            If PointNo > 9999 Then GoTo MoveOn
            If CInt(PredictFirstLat * 100) = CInt(StartLat * 100) Then
                If CInt(PredictFirstLon * 100) = CInt(StartLon * 100) Then GoTo MoveOn
            End If
            If ThisRegion.IsVisible(UpLonPoint, LatStep) Then
                PointNo = PointNo + 1
                VertexPoint(PointNo).Lon = PredictFirstLon
                VertexPoint(PointNo).Lat = (PredictFirstLat + LatStep) / 2
                PredictFirstLon = PredictFirstLon - GridSize
                PredictFirstLat = CInt(PredictFirstLat * 100) / 100
                PredictFirstLon = CInt(PredictFirstLon * 100) / 100
                OntoNextPoint = PredictFirstLon + GridSize
                OntoNextPoint = CInt(OntoNextPoint * 100) / 100
                UpLatPoint = PredictFirstLat
                LatStep = PredictFirstLat - GridSize
                LatStep = CInt(LatStep * 100) / 100
                UpLonPoint = PredictFirstLon
                DownLatPoint = LatStep
                DownLonPoint = OntoNextPoint
                GoTo ChoiceD
            End If
            If ThisRegion.IsVisible(DownLonPoint, DownLatPoint) Then
                PointNo = PointNo + 1
                VertexPoint(PointNo).Lon = (UpLonPoint + DownLonPoint) / 2
                VertexPoint(PointNo).Lat = DownLatPoint
                PredictFirstLat = PredictFirstLat - GridSize
                PredictFirstLat = CInt(PredictFirstLat * 100) / 100
                PredictFirstLon = CInt(PredictFirstLon * 100) / 100
                OntoNextPoint = PredictFirstLon + GridSize
                OntoNextPoint = CInt(OntoNextPoint * 100) / 100
                UpLatPoint = PredictFirstLat
                LatStep = PredictFirstLat - GridSize
                LatStep = CInt(LatStep * 100) / 100
                UpLonPoint = PredictFirstLon
                DownLatPoint = LatStep
                DownLonPoint = OntoNextPoint
                GoTo ChoiceB
            End If
            PointNo = PointNo + 1
            VertexPoint(PointNo).Lon = DownLonPoint
            VertexPoint(PointNo).Lat = (DownLatPoint + UpLatPoint) / 2
            PredictFirstLon = PredictFirstLon + GridSize
            PredictFirstLat = CInt(PredictFirstLat * 100) / 100
            PredictFirstLon = CInt(PredictFirstLon * 100) / 100
            OntoNextPoint = PredictFirstLon + GridSize
            OntoNextPoint = CInt(OntoNextPoint * 100) / 100
            UpLatPoint = PredictFirstLat
            LatStep = PredictFirstLat - GridSize
            LatStep = CInt(LatStep * 100) / 100
            UpLonPoint = PredictFirstLon
            DownLatPoint = LatStep
            DownLonPoint = OntoNextPoint
' Heading +lon: turn to -lat (B), straight on (A), else +lat (C).
ChoiceA:
            If PointNo > 9999 Then GoTo MoveOn
            If CInt(PredictFirstLat * 100) = CInt(StartLat * 100) Then
                If CInt(PredictFirstLon * 100) = CInt(StartLon * 100) Then GoTo MoveOn
            End If
            If ThisRegion.IsVisible(DownLonPoint, DownLatPoint) Then
                PointNo = PointNo + 1
                VertexPoint(PointNo).Lon = (UpLonPoint + DownLonPoint) / 2
                VertexPoint(PointNo).Lat = LatStep
                PredictFirstLat = PredictFirstLat - GridSize
                PredictFirstLat = CInt(PredictFirstLat * 100) / 100
                PredictFirstLon = CInt(PredictFirstLon * 100) / 100
                OntoNextPoint = PredictFirstLon + GridSize
                OntoNextPoint = CInt(OntoNextPoint * 100) / 100
                UpLatPoint = PredictFirstLat
                LatStep = PredictFirstLat - GridSize
                LatStep = CInt(LatStep * 100) / 100
                UpLonPoint = PredictFirstLon
                DownLatPoint = LatStep
                DownLonPoint = OntoNextPoint
                GoTo ChoiceB
            End If
            If ThisRegion.IsVisible(OntoNextPoint, UpLatPoint) Then
                PointNo = PointNo + 1
                VertexPoint(PointNo).Lon = DownLonPoint
                VertexPoint(PointNo).Lat = (DownLatPoint + UpLatPoint) / 2
                PredictFirstLon = PredictFirstLon + GridSize
                PredictFirstLat = CInt(PredictFirstLat * 100) / 100
                PredictFirstLon = CInt(PredictFirstLon * 100) / 100
                OntoNextPoint = PredictFirstLon + GridSize
                OntoNextPoint = CInt(OntoNextPoint * 100) / 100
                UpLatPoint = PredictFirstLat
                LatStep = PredictFirstLat - GridSize
                LatStep = CInt(LatStep * 100) / 100
                UpLonPoint = PredictFirstLon
                DownLatPoint = LatStep
                DownLonPoint = OntoNextPoint
                GoTo ChoiceA
            End If
            PointNo = PointNo + 1
            VertexPoint(PointNo).Lon = (OntoNextPoint + PredictFirstLon) / 2
            VertexPoint(PointNo).Lat = UpLatPoint
            PredictFirstLat = PredictFirstLat + GridSize
            PredictFirstLat = CInt(PredictFirstLat * 100) / 100
            PredictFirstLon = CInt(PredictFirstLon * 100) / 100
            OntoNextPoint = PredictFirstLon + GridSize
            OntoNextPoint = CInt(OntoNextPoint * 100) / 100
            UpLatPoint = PredictFirstLat
            LatStep = PredictFirstLat - GridSize
            LatStep = CInt(LatStep * 100) / 100
            UpLonPoint = PredictFirstLon
            DownLatPoint = LatStep
            DownLonPoint = OntoNextPoint
' Heading +lat: turn to +lon (A), straight on (C), else -lon (D).
ChoiceC:
            If PointNo > 9999 Then GoTo MoveOn
            If CInt(PredictFirstLat * 100) = CInt(StartLat * 100) Then
                If CInt(PredictFirstLon * 100) = CInt(StartLon * 100) Then GoTo MoveOn
            End If
            If ThisRegion.IsVisible(OntoNextPoint, UpLatPoint) Then
                PointNo = PointNo + 1
                VertexPoint(PointNo).Lon = DownLonPoint
                VertexPoint(PointNo).Lat = (UpLatPoint + DownLatPoint) / 2
                PredictFirstLon = PredictFirstLon + GridSize
                PredictFirstLat = CInt(PredictFirstLat * 100) / 100
                PredictFirstLon = CInt(PredictFirstLon * 100) / 100
                OntoNextPoint = PredictFirstLon + GridSize
                OntoNextPoint = CInt(OntoNextPoint * 100) / 100
                UpLatPoint = PredictFirstLat
                LatStep = PredictFirstLat - GridSize
                LatStep = CInt(LatStep * 100) / 100
                UpLonPoint = PredictFirstLon
                DownLatPoint = LatStep
                DownLonPoint = OntoNextPoint
                GoTo ChoiceA
            End If
            If ThisRegion.IsVisible(PredictFirstLon, PredictFirstLat) Then
                PointNo = PointNo + 1
                VertexPoint(PointNo).Lon = (PredictFirstLon + OntoNextPoint) / 2
                VertexPoint(PointNo).Lat = UpLatPoint
                PredictFirstLat = PredictFirstLat + GridSize
                PredictFirstLat = CInt(PredictFirstLat * 100) / 100
                PredictFirstLon = CInt(PredictFirstLon * 100) / 100
                OntoNextPoint = PredictFirstLon + GridSize
                OntoNextPoint = CInt(OntoNextPoint * 100) / 100
                UpLatPoint = PredictFirstLat
                LatStep = PredictFirstLat - GridSize
                LatStep = CInt(LatStep * 100) / 100
                UpLonPoint = PredictFirstLon
                DownLatPoint = LatStep
                DownLonPoint = OntoNextPoint
                GoTo ChoiceC
            End If
            PointNo = PointNo + 1
            VertexPoint(PointNo).Lon = UpLonPoint
            VertexPoint(PointNo).Lat = (LatStep + PredictFirstLat) / 2
            PredictFirstLon = PredictFirstLon - GridSize
            PredictFirstLat = CInt(PredictFirstLat * 100) / 100
            PredictFirstLon = CInt(PredictFirstLon * 100) / 100
            OntoNextPoint = PredictFirstLon + GridSize
            OntoNextPoint = CInt(OntoNextPoint * 100) / 100
            UpLatPoint = PredictFirstLat
            LatStep = PredictFirstLat - GridSize
            LatStep = CInt(LatStep * 100) / 100
            UpLonPoint = PredictFirstLon
            DownLatPoint = LatStep
            DownLonPoint = OntoNextPoint
' Heading -lon: turn to +lat (C), straight on (D), else -lat, which jumps back to ChoiceB.
ChoiceD:
            If PointNo > 9999 Then GoTo MoveOn
            If CInt(PredictFirstLat * 100) = CInt(StartLat * 100) Then
                If CInt(PredictFirstLon * 100) = CInt(StartLon * 100) Then GoTo MoveOn
            End If
            If ThisRegion.IsVisible(PredictFirstLon, PredictFirstLat) Then
                PointNo = PointNo + 1
                VertexPoint(PointNo).Lon = (PredictFirstLon + OntoNextPoint) / 2
                VertexPoint(PointNo).Lat = PredictFirstLat
                PredictFirstLat = PredictFirstLat + GridSize
                PredictFirstLat = CInt(PredictFirstLat * 100) / 100
                PredictFirstLon = CInt(PredictFirstLon * 100) / 100
                OntoNextPoint = PredictFirstLon + GridSize
                OntoNextPoint = CInt(OntoNextPoint * 100) / 100
                UpLatPoint = PredictFirstLat
                LatStep = PredictFirstLat - GridSize
                LatStep = CInt(LatStep * 100) / 100
                UpLonPoint = PredictFirstLon
                DownLatPoint = LatStep
                DownLonPoint = OntoNextPoint
                GoTo ChoiceC
            End If
            If ThisRegion.IsVisible(UpLonPoint, LatStep) Then
                PointNo = PointNo + 1
                VertexPoint(PointNo).Lon = UpLonPoint
                VertexPoint(PointNo).Lat = (LatStep + PredictFirstLat) / 2
                PredictFirstLon = PredictFirstLon - GridSize
                PredictFirstLat = CInt(PredictFirstLat * 100) / 100
                PredictFirstLon = CInt(PredictFirstLon * 100) / 100
                OntoNextPoint = PredictFirstLon + GridSize
                OntoNextPoint = CInt(OntoNextPoint * 100) / 100
                UpLatPoint = PredictFirstLat
                LatStep = PredictFirstLat - GridSize
                LatStep = CInt(LatStep * 100) / 100
                UpLonPoint = PredictFirstLon
                DownLatPoint = LatStep
                DownLonPoint = OntoNextPoint
                GoTo ChoiceD
            End If
            PointNo = PointNo + 1
            VertexPoint(PointNo).Lon = (UpLonPoint + DownLonPoint) / 2
            VertexPoint(PointNo).Lat = LatStep
            PredictFirstLat = PredictFirstLat - GridSize
            PredictFirstLat = CInt(PredictFirstLat * 100) / 100
            PredictFirstLon = CInt(PredictFirstLon * 100) / 100
            OntoNextPoint = PredictFirstLon + GridSize
            OntoNextPoint = CInt(OntoNextPoint * 100) / 100
            UpLatPoint = PredictFirstLat
            LatStep = PredictFirstLat - GridSize
            LatStep = CInt(LatStep * 100) / 100
            UpLonPoint = PredictFirstLon
            DownLatPoint = LatStep
            DownLonPoint = OntoNextPoint
            GoTo ChoiceB
MoveOn:
            'If the maximum number of points was reached, close the area at the first point it comes back to
            If PointNo = 10000 Then
                FirstLon = VertexPoint(1).Lon
                FirstLat = VertexPoint(1).Lat
                For II = 1 To PointNo - 2
                    If II > 30 Then 'sometimes there are areas of less than 30 points
                        If System.Math.Abs(VertexPoint(II).Lon - FirstLon) < 1 Then
                            If System.Math.Abs(VertexPoint(II).Lat - FirstLat) < 1 Then
                                PointNo = II
                                Exit For
                            End If
                        End If
                    End If
                Next II
            End If
            'smooth the outline
            For LoopCtr = 1 To 3
                For Dum1 = 1 To PointNo - 2
                    VertexPoint(Dum1).Lon = (VertexPoint(Dum1 - 1).Lon + VertexPoint(Dum1).Lon + VertexPoint(Dum1 + 1).Lon) / 3
                    VertexPoint(Dum1).Lat = (VertexPoint(Dum1 - 1).Lat + VertexPoint(Dum1).Lat + VertexPoint(Dum1 + 1).Lat) / 3
                Next Dum1
            Next LoopCtr
            DumMax = CInt(PointNo / 2)
            TotalPts = 0
            '
            If PointNo > 100 Then
                ' Long outlines keep every PtOffSet-th vertex, e.g. PointNo 450 gives PtOffSet 4
                ' and keeps indices 0, 4 … 448, which is 113 points. Dividing by GridTick turns
                ' them back into degrees.
                PtOffSet = CShort(Int(PointNo / 100))
                For PointOffSet = 0 To PointNo - 1 Step PtOffSet
                    PointCounter = PointCounter + 1
                    If PointOffSet > (PtOffSet * 10) Then
                        If PointOffSet < (PointNo - PtOffSet * 10) Then
                            If PointOffSet < DumMax - PtOffSet * 10 Then If PointOffSet > DumMax + PtOffSet * 10 Then If PointCounter / 2 = Int(PointCounter / 2) Then GoTo OverLoop
                        End If
                    End If
                    TotalPts = TotalPts + 1
                    BoundaryArray(TotalPts - 1).Lon = VertexPoint(PointOffSet).Lon / GridTick
                    BoundaryArray(TotalPts - 1).Lat = VertexPoint(PointOffSet).Lat / GridTick
OverLoop:       Next PointOffSet
            Else
                ' Short outlines are copied whole, vertices 0 to PointNo - 1, converted to
                ' degrees.
                For PointOffSet = 0 To PointNo - 1
                    BoundaryArray(PointOffSet).Lon = VertexPoint(PointOffSet).Lon / GridTick
                    BoundaryArray(PointOffSet).Lat = VertexPoint(PointOffSet).Lat / GridTick
                Next PointOffSet
                TotalPts = PointNo
            End If
        Catch Err1
            TimedAlert("There was an error generated in GetBoundaryPoints routine: " & Err1.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a GDI+ Region covering the average error cone, in degrees × 10 with map X equal to
    ''' -longitude. For each hour 0 to 72 it makes a 36-point ring of the hourly basin error radius
    ''' around the forecast centre, optionally widened by the forecast 34 or 64 kt wind radius, and
    ''' unions the rings with a four-point fan at the start. The result goes to
    ''' AverageErrorPlus34KtRegion or AverageErrorRegion.
    ''' </summary>
    Public Sub CreateAvgErrRegion()
        'Creates the average error cone region, or the average error plus 34kt region
        Dim BCD As Single
        Dim NoharsBeforeLdf As Short
        Dim Index2 As Single
        Dim EdgeAdjustment As Single
        Dim EdgeFactor(36) As Single
        Dim Hr3 As Short
        Dim Err1 As Exception
        Dim MinRad As Single
        Dim Hr5 As Single
        Dim HrsBeforeLdf As Short
        Dim MaxRad As Single
        Dim BCF As Single
        Dim BCNoh As Short
        Dim Hours As Short
        Dim ForecINC As Short
        Dim ForecLoc As Short
        Dim LatForRatio As Single
        Dim NS, EW As Single
        Dim ReturnCode As Short
        Dim NumberOfRadials As Single
        Dim TravelDirection As Single

        Try
            For HrsBeforeLdf = 0 To 72
                ' Same piecewise hourly table as ComputeCountyInErrorCone, written to
                ' BasinHrlyErrorDeg and converted to degrees without any ratio. Past
                ' StormStoppedThisHour, the last value is carried through to hour 72.
                If HrsBeforeLdf > StormStoppedThisHour Then
                    For ForecINC = HrsBeforeLdf To 72
                        BasinHrlyErrorDeg(ForecINC) = BasinHrlyErrorDeg(HrsBeforeLdf - 1)
                    Next
                    Exit For
                End If
                Select Case HrsBeforeLdf
                    Case 0 '0 hours
                        BasinHrlyErrorDeg(HrsBeforeLdf) = BasinErrorMiles0
                    Case 1 To 9 '1 through 9 hours
                        BasinHrlyErrorDeg(HrsBeforeLdf) = BasinErrorMiles0 + (BasinErrorMiles12 - BasinErrorMiles0) / (9) * HrsBeforeLdf
                    Case 10 To 21 '10 through 21 hours
                        BasinHrlyErrorDeg(HrsBeforeLdf) = BasinErrorMiles12 + (BasinErrorMiles24 - BasinErrorMiles12) / (12) * (HrsBeforeLdf - 9)
                    Case 22 To 33 '22 through 33 hours
                        BasinHrlyErrorDeg(HrsBeforeLdf) = BasinErrorMiles24 + (BasinErrorMiles36 - BasinErrorMiles24) / (12) * (HrsBeforeLdf - 21)
                    Case 34 To 45 '34 through 45 hours
                        BasinHrlyErrorDeg(HrsBeforeLdf) = BasinErrorMiles36 + (BasinErrorMiles48 - BasinErrorMiles36) / (12) * (HrsBeforeLdf - 33)
                    Case 46 To 69 '46 through 69 hours
                        BasinHrlyErrorDeg(HrsBeforeLdf) = BasinErrorMiles48 + (BasinErrorMiles72 - BasinErrorMiles48) / (24) * (HrsBeforeLdf - 45)
                    Case 70 To 72 '70 through 72 hours
                        BasinHrlyErrorDeg(HrsBeforeLdf) = BasinErrorMiles72 + (BasinErrorMiles72Plus3 - BasinErrorMiles72) / (3) * (HrsBeforeLdf - 69)
                End Select
                BasinHrlyErrorDeg(HrsBeforeLdf) = (BasinHrlyErrorDeg(HrsBeforeLdf)) / (60)
            Next HrsBeforeLdf
            BCF = BasinHrlyError * 60
            ' BCNoh, the second ForecastedHours entry, is the hour whose centre forms the far end
            ' of the start fan; its latitude also sets the ratio used for the heading.
            BCNoh = ForecastedHours(2)
            '
            LatForRatio = TempFcstLat(BCNoh)
            GetLonLatRatio(LatForRatio)
            NS = TempFcstLat(BCNoh) - TempFcstLat(0)
            EW = TempFcstLon(BCNoh) - TempFcstLon(0)
            NS = NS * (1 / LonToLatRatio) * 0.92 'Convert the NS to degrees longitude
            ' With no movement there is no heading, so fan slots 2628 to 2631 are set to the
            ' initial position.
            If NS = 0 And EW = 0 Then
                For HrsBeforeLdf = 0 To 3
                    AvgErrPlot(2628 + HrsBeforeLdf).Lat = TempFcstLat(0)
                    AvgErrPlot(2628 + HrsBeforeLdf).Lon = TempFcstLon(0)
                Next
            Else
                If EW = 0 Then EW = 0.0001 'avoids divide by zero error.
                ' The heading is 90 or 270, chosen by the sign of EW, plus the atan offset;
                ' dividing by 10 gives a radial index. E.g. a negative EW with NS 0 gives 90 and
                ' radial 9.
                If EW < 0 Then ReturnCode = 90 Else ReturnCode = 270 'W is 90, E is 270
                NumberOfRadials = ReturnCode + System.Math.Atan(NS / EW) * 180 / 3.1416
                TravelDirection = NumberOfRadials / 10 'the principal radial 1-36
                'Low Time Estimate at the initial center
                MaxRad = TravelDirection + 9
                ' MaxRad and MinRad are the radials a quarter turn either side of the heading,
                ' wrapped into 0 to 36, e.g. radial 30 gives MaxRad 39 - 36 = 3 and MinRad 21.
                If MaxRad > 36 Then MaxRad = MaxRad - 36
                MinRad = TravelDirection - 9 'rotates low time est left 90 degrees
                If MinRad < 0 Then MinRad = 36 + MinRad
                '
                EdgeAdjustment = ((1 / LonToLatRatio) - 1) / 9
                EdgeFactor(0) = 1
                EdgeFactor(36) = 1
                EdgeFactor(18) = 1
                For Hours = 1 To 9
                    EdgeFactor(Hours) = 1 + (Hours * EdgeAdjustment)
                    EdgeFactor(36 - Hours) = 1 + (Hours * EdgeAdjustment)
                    EdgeFactor(18 - Hours) = 1 + (Hours * EdgeAdjustment)
                    EdgeFactor(18 + Hours) = 1 + (Hours * EdgeAdjustment)
                Next Hours
                ' Fan corners: the two side radials at the hour-0 radius around the initial
                ' centre, then the same radials at hour BCNoh's radius around that centre, in
                ' order round the quadrilateral. Latitude takes +cos and longitude takes -sin
                ' times EdgeFactor, with 0.0174533 converting degrees to radians.
                AvgErrPlot(2628).Lat = TempFcstLat(0) + System.Math.Cos(MinRad * 10 * 0.0174533F) * (BasinHrlyErrorDeg(0))
                AvgErrPlot(2628).Lon = TempFcstLon(0) - System.Math.Sin(MinRad * 10 * 0.0174533F) * (BasinHrlyErrorDeg(0)) * (EdgeFactor(CInt(MinRad)))
                AvgErrPlot(2629).Lat = TempFcstLat(0) + System.Math.Cos(MaxRad * 10 * 0.0174533F) * (BasinHrlyErrorDeg(0))
                AvgErrPlot(2629).Lon = TempFcstLon(0) - System.Math.Sin(MaxRad * 10 * 0.0174533F) * (BasinHrlyErrorDeg(0)) * (EdgeFactor(CInt(MaxRad)))
                AvgErrPlot(2630).Lat = TempFcstLat(BCNoh) + System.Math.Cos(MaxRad * 10 * 0.0174533F) * (BasinHrlyErrorDeg(BCNoh))
                AvgErrPlot(2630).Lon = TempFcstLon(BCNoh) - System.Math.Sin(MaxRad * 10 * 0.0174533F) * (BasinHrlyErrorDeg(BCNoh)) * (EdgeFactor(CInt(MaxRad)))
                'High time estimate at final center
                AvgErrPlot(2631).Lat = TempFcstLat(BCNoh) + System.Math.Cos(MinRad * 10 * 0.0174533F) * (BasinHrlyErrorDeg(BCNoh))
                AvgErrPlot(2631).Lon = TempFcstLon(BCNoh) - System.Math.Sin(MinRad * 10 * 0.0174533F) * (BasinHrlyErrorDeg(BCNoh)) * (EdgeFactor(CInt(MinRad)))
            End If
            'now the average error cone for all hours ahead
            For Hr3 = 0 To 72
                NoharsBeforeLdf = Hr3
                ' ForecLoc picks the error radius, using the hour shifted by InitFcstOffset and
                ' clamped to 0 to 69. NoharsBeforeLdf picks the centre and is capped at 69 -
                ' InitFcstOffset, so later hours reuse the last centre and radius; e.g. offset 3
                ' caps the centre at hour 66.
                ForecLoc = CShort(Hr3 + InitFcstOffset)
                'Error offset alteration for advisories being less than 5 days
                If NoharsBeforeLdf > 69 - InitFcstOffset Then NoharsBeforeLdf = CShort(69 - InitFcstOffset)
                If ForecLoc > 69 Then ForecLoc = 69
                If ForecLoc < 0 Then ForecLoc = 0
                LatForRatio = TempFcstLat(NoharsBeforeLdf)
                GetLonLatRatio(LatForRatio)
                'the lon factor applies to the current location.
                GetLonLatRatio(TempFcstLat(NoharsBeforeLdf))
                EdgeAdjustment = ((1 / LonToLatRatio) - 1) / 9
                EdgeFactor(0) = 1
                EdgeFactor(36) = 1
                EdgeFactor(18) = 1
                For Hours = 1 To 9
                    EdgeFactor(Hours) = 1 + (Hours * EdgeAdjustment)
                    EdgeFactor(36 - Hours) = 1 + (Hours * EdgeAdjustment)
                    EdgeFactor(18 - Hours) = 1 + (Hours * EdgeAdjustment)
                    EdgeFactor(18 + Hours) = 1 + (Hours * EdgeAdjustment)
                Next Hours
                'create the 36 radials
                For Index2 = 1 To 36
                    ' Hr5 runs 8, 7 … 1, then 36, 35 … 9, so the ring is built in one rotational
                    ' order and radial 0 is written as 36, e.g. Index2 9 gives 0, which becomes
                    ' 36.
                    Hr5 = 9 - Index2
                    If Hr5 < 0 Then Hr5 = 36 + Hr5
                    If Hr5 = 0 Then Hr5 = 36
                    If DoAvgErrorPlus34Kt Then
                        ' The 34 kt option adds that radial's forecast 34 kt radius, divided by
                        ' 60, to the error radius.
                        BCD = BasinHrlyErrorDeg(ForecLoc)
                        AvgErrPlot(Hr3 * 36 + Index2 - 1).Lat = TempFcstLat(NoharsBeforeLdf) + System.Math.Cos(Hr5 * 10 * 0.0174533F) * ((BCD + Fcst34Kt(NoharsBeforeLdf, Hr5) / 60))
                        AvgErrPlot(Hr3 * 36 + Index2 - 1).Lon = TempFcstLon(NoharsBeforeLdf) - System.Math.Sin(Hr5 * 10 * 0.0174533F) * ((BCD + Fcst34Kt(NoharsBeforeLdf, Hr5) / 60)) * EdgeFactor(Hr5)
                    Else
                        AvgErrPlot(Hr3 * 36 + Index2 - 1).Lat = TempFcstLat(NoharsBeforeLdf) + System.Math.Cos(Hr5 * 10 * 0.0174533F) * (BasinHrlyErrorDeg(ForecLoc))
                        AvgErrPlot(Hr3 * 36 + Index2 - 1).Lon = TempFcstLon(NoharsBeforeLdf) - System.Math.Sin(Hr5 * 10 * 0.0174533F) * (BasinHrlyErrorDeg(ForecLoc)) * EdgeFactor(Hr5)
                    End If
                    If DoAvgErrorPlus64Kt Then
                        ' With DoAvgErrorPlus64Kt set, the point is replaced by one using BCD plus
                        ' the radial's 64 kt radius divided by 60.
                        AvgErrPlot(Hr3 * 36 + Index2 - 1).Lat = TempFcstLat(NoharsBeforeLdf) + System.Math.Cos(Hr5 * 10 * 0.0174533F) * ((BCD + Fcst64Kt(NoharsBeforeLdf, Hr5) / 60))
                        AvgErrPlot(Hr3 * 36 + Index2 - 1).Lon = TempFcstLon(NoharsBeforeLdf) - System.Math.Sin(Hr5 * 10 * 0.0174533F) * ((BCD + Fcst64Kt(NoharsBeforeLdf, Hr5) / 60)) * EdgeFactor(Hr5)
                    End If
                Next Index2
            Next Hr3
            Dim NewRegion As Region
            Dim MyRect1 As RectangleF
            ' A parameterless Region would be infinite, so the union starts from a 0.1 by 0.1
            ' square at the scaled initial centre.
            MyRect1 = New RectangleF(-TempFcstLon(0) * 10, TempFcstLat(0) * 10, 0.1F, 0.1F)
            NewRegion = New Region(MyRect1)
            Dim OutlineGrid As Short = 10
            'Now, fill this polygon with points
            For Hr3 = 0 To 72
                Dim LineFirstPoint2 As System.Drawing.PointF
                Dim LinePoint2 As System.Drawing.PointF
                Dim ClosedPolygon2 As System.Drawing.Drawing2D.GraphicsPath
                ClosedPolygon2 = New System.Drawing.Drawing2D.GraphicsPath
                LineFirstPoint2 = New System.Drawing.PointF
                LinePoint2 = New System.Drawing.PointF
                '
                For Index2 = 1 To 35
                    ' Index2 1 to 35 adds 35 edges between consecutive ring points; CloseFigure
                    ' adds the 36th edge back to the start.
                    LineFirstPoint2.X = -AvgErrPlot(Hr3 * 36 + Index2 - 1).Lon * OutlineGrid
                    LineFirstPoint2.Y = AvgErrPlot(Hr3 * 36 + Index2 - 1).Lat * OutlineGrid
                    LinePoint2.X = -AvgErrPlot(Hr3 * 36 + Index2).Lon * OutlineGrid
                    LinePoint2.Y = AvgErrPlot(Hr3 * 36 + Index2).Lat * OutlineGrid
                    ClosedPolygon2.AddLine(LineFirstPoint2, LinePoint2)
                Next Index2
                ClosedPolygon2.CloseFigure()
                NewRegion.Union(ClosedPolygon2)
            Next Hr3
            'Do the high and low fan areas
            Dim ClosedPolygon1 As System.Drawing.Drawing2D.GraphicsPath
            ClosedPolygon1 = New System.Drawing.Drawing2D.GraphicsPath
            Dim LineFirstPoint1 As System.Drawing.PointF
            Dim LinePoint1 As System.Drawing.PointF
            Dim LinePoint11 As System.Drawing.PointF
            Dim LinePoint111 As System.Drawing.PointF
            LineFirstPoint1 = New System.Drawing.PointF
            LinePoint1 = New System.Drawing.PointF
            LinePoint11 = New System.Drawing.PointF
            LinePoint111 = New System.Drawing.PointF
            LineFirstPoint1.X = -AvgErrPlot(2628).Lon * OutlineGrid
            LineFirstPoint1.Y = AvgErrPlot(2628).Lat * OutlineGrid
            LinePoint1.X = -AvgErrPlot(2629).Lon * OutlineGrid
            LinePoint1.Y = AvgErrPlot(2629).Lat * OutlineGrid
            ClosedPolygon1.AddLine(LineFirstPoint1, LinePoint1)
            LinePoint11.X = -AvgErrPlot(2630).Lon * OutlineGrid
            LinePoint11.Y = AvgErrPlot(2630).Lat * OutlineGrid
            ClosedPolygon1.AddLine(LinePoint1, LinePoint11)
            LinePoint111.X = -AvgErrPlot(2631).Lon * OutlineGrid
            LinePoint111.Y = AvgErrPlot(2631).Lat * OutlineGrid
            ClosedPolygon1.AddLine(LinePoint11, LinePoint111)
            ClosedPolygon1.CloseFigure()
            NewRegion.Union(ClosedPolygon1)
            ' The flag chooses which shared field receives the result, replacing the Region it
            ' held before.
            If DoAvgErrorPlus34Kt Then
                AverageErrorPlus34KtRegion = NewRegion
            Else
                AverageErrorRegion = NewRegion
            End If
        Catch Err1
            TimedAlert("There was an error generated in CreateAvgErrRegion routine: " & Err1.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sets LonToLatRatio for the latitude in 5-degree bands, from 0.99 near the equator to 0.69 at
    ''' 45 degrees and above. Negative latitudes use their absolute value.
    ''' </summary>
    Public Sub GetLonLatRatio(ByVal Lati As Single)
        Dim LatIn As Single
        LatIn = Math.Abs(Lati)
        'get the lon to lat ratio (so that lon degrees = lat degrees)
        If LatIn >= 0 AndAlso LatIn <= 15 Then
            LonToLatRatio = 0.99
        ElseIf LatIn >= 15.0001 AndAlso LatIn <= 20 Then
            LonToLatRatio = 0.975
        ElseIf LatIn >= 20.0001 AndAlso LatIn <= 25 Then
            LonToLatRatio = 0.95
        ElseIf LatIn >= 25.0001 AndAlso LatIn <= 30 Then
            LonToLatRatio = 0.92
        ElseIf LatIn >= 30.0001 AndAlso LatIn <= 35 Then
            LonToLatRatio = 0.88
        ElseIf LatIn >= 35.0001 AndAlso LatIn <= 40 Then
            LonToLatRatio = 0.83
        ElseIf LatIn >= 40.0001 AndAlso LatIn <= 45 Then
            LonToLatRatio = 0.77
        ElseIf LatIn >= 45.0001 AndAlso LatIn <= 50 Then
            LonToLatRatio = 0.69
        ElseIf LatIn > 50 Then
            LonToLatRatio = 0.69
        Else
            LonToLatRatio = 0.99
        End If

    End Sub
    ''' <summary>
    ''' For SelectedLocation and each forecast hour 0 to 72, fills PointForecast with whole-mile
    ''' distances to the storm centre and past the 34, 50 and 64 kt wind edges in the direction of
    ''' the location. It also stores the wind speed and direction there, taken from
    ''' WindHereFromAZRAN.
    ''' </summary>
    Public Sub ComputeTimingAtLatLon()
        Dim Delta As Single
        Dim MinRad, BspLon, BspLat As Single
        Dim Err1 As Exception
        Dim AngleO2 As Single
        Dim AngleO4 As Short
        Dim LonADistAbs As Single
        Dim TravelTime As Single
        Dim BspLatDiff As Single
        Dim WindspeedThere As Short
        Dim BspKtNERWAbs1 As Single
        Dim DirectionThere As Short
        Dim BspKtNERWAbs As Single
        Dim BestAzimuth As Single
        Dim HrIndex As Short
        Dim BspKtNERWAbs2 As Single
        Dim BspLonDiff As Single
        Dim SamplingPointIndex As Short
        Dim ContourDist As Single
        Dim CenterDist As Single
        Dim DistBeyondContour As Single
        Dim CountyLon As Single
        Dim CountyLat As Single
        Try
            'Load the components of this location
            CountyLat = SelectedLocation.Lat
            ' The longitude is negated on load, so SelectedLocation uses the opposite sign to
            ' FcstLon.
            CountyLon = -SelectedLocation.Lon
            For HrIndex = 0 To 72
                ' Passes 1, 2 and 3 use the 34, 50 and 64 kt edge tables. The location and centre
                ' are the same in every pass, so the minima are reset each pass and each pass
                ' writes one contour distance, while MilesToCenter and the wind values are
                ' rewritten each time.
                For SamplingPointIndex = 1 To 3
                    'load far distances to close on
                    BspKtNERWAbs1 = CSng(10000)
                    BspKtNERWAbs2 = CSng(10000)
                    BspLat = CountyLat
                    BspLon = CountyLon
                    BspLatDiff = BspLat - FcstLat(HrIndex)
                    BspLonDiff = BspLon - FcstLon(HrIndex)
                    LonADistAbs = (BspLat + FcstLat(HrIndex)) / 2
                    GetLonLatRatio(LonADistAbs)
                    'avoid division by zero when the difference is 0
                    If BspLonDiff = 0 Then BspLonDiff = 0.1
                    If BspLonDiff < 0 Then
                        AngleO4 = 270
                    Else
                        AngleO4 = 90
                    End If
                    ' Bearing from centre to location, as in ComputeCountyInErrorCone: 90 or 270
                    ' by the sign of the longitude difference, plus the atan offset, then /10 and
                    ' CInt for a radial. Adding 18 and wrapping above 36 turns it half round, e.g.
                    ' 9 becomes 27 and 25 becomes 7.
                    AngleO2 = AngleO4 + System.Math.Atan(BspLatDiff / BspLonDiff) * 180 / 3.1416F
                    AngleO2 = CInt(AngleO2 / 10)
                    AngleO2 = AngleO2 + 18
                    If AngleO2 > 36 Then AngleO2 = AngleO2 - 36
                    Select Case SamplingPointIndex
                        Case 1
                            '34 knot radius
                            Delta = Math.Abs(WindEdge34Kt(HrIndex, CInt(AngleO2)).Lat - FcstLat(HrIndex))
                            BspKtNERWAbs = Math.Abs(WindEdge34Kt(HrIndex, CInt(AngleO2)).Lon - FcstLon(HrIndex)) * LonToLatRatio
                        Case 2
                            '50 knot radius
                            Delta = Math.Abs(WindEdge50Kt(HrIndex, CInt(AngleO2)).Lat - FcstLat(HrIndex))
                            BspKtNERWAbs = Math.Abs(WindEdge50Kt(HrIndex, CInt(AngleO2)).Lon - FcstLon(HrIndex)) * LonToLatRatio
                        Case 3
                            '64 knot radius
                            Delta = Math.Abs(WindEdge64Kt(HrIndex, CInt(AngleO2)).Lat - FcstLat(HrIndex))
                            BspKtNERWAbs = Math.Abs(WindEdge64Kt(HrIndex, CInt(AngleO2)).Lon - FcstLon(HrIndex)) * LonToLatRatio
                    End Select
                    If BspKtNERWAbs = 0 Then BspKtNERWAbs = 0.0001
                    MinRad = System.Math.Atan(Delta / BspKtNERWAbs)
                    TravelTime = System.Math.Cos(MinRad)
                    ContourDist = BspKtNERWAbs / TravelTime
                    ' An edge less than 0.0833 degrees from the centre, about 5 miles at 60 per
                    ' degree, counts as no ring.
                    If ContourDist < 0.0833 Then ContourDist = 0
                    'Now, get the storm center values
                    Delta = Math.Abs(FcstLat(HrIndex) - BspLat)
                    BspKtNERWAbs = Math.Abs(FcstLon(HrIndex) - BspLon) * LonToLatRatio
                    If BspKtNERWAbs = 0 Then BspKtNERWAbs = 0.0001
                    MinRad = System.Math.Atan(Delta / BspKtNERWAbs)
                    TravelTime = System.Math.Cos(MinRad)
                    CenterDist = BspKtNERWAbs / TravelTime
                    'is this the closest storm center
                    If CenterDist < BspKtNERWAbs2 Then
                        BspKtNERWAbs2 = CenterDist
                        BestAzimuth = AngleO2
                    End If
                    'subtract the contour radius from the distance to the storm center
                    DistBeyondContour = CenterDist - ContourDist
                    If DistBeyondContour < BspKtNERWAbs1 Then
                        BspKtNERWAbs1 = DistBeyondContour
                        If BspKtNERWAbs1 < 0 Then BspKtNERWAbs1 = 0
                    End If
                    Select Case SamplingPointIndex
                        Case 1
                            '34 kt contour
                            PointForecast(HrIndex).MilesTo34Kt = CShort(Int(BspKtNERWAbs1 * 60))
                        Case 2
                            '50kt contour
                            PointForecast(HrIndex).MilesTo50Kt = CShort(Int(BspKtNERWAbs1 * 60))
                        Case 3
                            '64kt contour
                            PointForecast(HrIndex).MilesTo64Kt = CShort(Int(BspKtNERWAbs1 * 60))
                    End Select
                    PointForecast(HrIndex).MilesToCenter = CShort(Int(BspKtNERWAbs2 * 60))
                    '
                    WindHereFromAZRAN(BestAzimuth, BspKtNERWAbs2, HrIndex, WindspeedThere, DirectionThere)
                    PointForecast(HrIndex).WindSpeed = WindspeedThere
                    PointForecast(HrIndex).WindDirection = DirectionThere
                Next SamplingPointIndex
            Next HrIndex
        Catch Err1
            TimedAlert("There was an error generated in ComputeTimingAtLatLon routine")
        End Try
    End Sub
    ''' <summary>
    ''' Estimates the wind speed at a range and radial for one forecast hour. It interpolates
    ''' linearly from MaxWind at the centre down through the 64, 50 and 34 kt radii of that radial,
    ''' using whichever radii are non-zero. It also gives a direction index offset from the azimuth;
    ''' Speed and Direction are returned ByRef.
    ''' </summary>
    Public Sub WindHereFromAZRAN(ByVal Azimuth As Single, ByVal Range As Single, ByVal FcstHour As Short, ByRef Speed As Short, ByRef Direction As Short)
        'Does the wind inversion and corrections
        Dim Err1 As Exception
        Try
            ' Range arrives in degrees and becomes miles at 60 per degree, the unit of the Fcst
            ' radius tables.
            Range = Range * 60 'converts degrees to miles
            If Fcst64Kt(FcstHour, CInt(Azimuth)) > 0 Then
                'We have three forecast items to extract direct wind from
                Select Case Range
                    Case 0 To Fcst64Kt(FcstHour, CInt(Azimuth))
                        ' Inside the 64 kt radius the speed falls linearly from MaxWind to 64,
                        ' e.g. MaxWind 100, radius 30 and range 15 give 100 - 0.5 × 36 = 82.
                        Speed = CShort(Int(MaxWind(FcstHour) - Range / Fcst64Kt(FcstHour, CInt(Azimuth)) * (MaxWind(FcstHour) - 64)))
                    ' Between the 64 and 50 kt radii it falls from 64 by up to 14, e.g. radii 30
                    ' and 50 with range 40 give 64 - 0.5 × 14 = 57. The case ranges overlap by 1,
                    ' and Select takes the first one that matches.
                    Case Fcst64Kt(FcstHour, CInt(Azimuth)) - 1 To Fcst50Kt(FcstHour, CInt(Azimuth))
                        Speed = CShort(Int(64 - (Range - Fcst64Kt(FcstHour, CInt(Azimuth))) / (Fcst50Kt(FcstHour, CInt(Azimuth)) - Fcst64Kt(FcstHour, CInt(Azimuth))) * 14))
                    Case Fcst50Kt(FcstHour, CInt(Azimuth)) - 1 To Fcst34Kt(FcstHour, CInt(Azimuth))
                        ' From the 50 kt to the 34 kt radius the fall is 16, and beyond the 34 kt
                        ' radius the speed is set to 33. A range matching no case, or a radial
                        ' with all three radii zero, leaves Speed as the caller passed it.
                        Speed = CShort(Int(50 - (Range - Fcst50Kt(FcstHour, CInt(Azimuth))) / (Fcst34Kt(FcstHour, CInt(Azimuth)) - Fcst50Kt(FcstHour, CInt(Azimuth))) * 16))
                    Case Is > Fcst34Kt(FcstHour, CInt(Azimuth))
                        Speed = 33
                End Select
            ElseIf Fcst50Kt(FcstHour, CInt(Azimuth)) > 0 Then
                'We have two forecast items to extract direct wind from
                Select Case Range
                    Case 0 To Fcst50Kt(FcstHour, CInt(Azimuth))
                        Speed = CShort(Int(MaxWind(FcstHour) - Range / Fcst50Kt(FcstHour, CInt(Azimuth)) * (MaxWind(FcstHour) - 50)))
                    Case Fcst50Kt(FcstHour, CInt(Azimuth)) - 1 To Fcst34Kt(FcstHour, CInt(Azimuth))
                        Speed = CShort(Int(50 - (Range - Fcst50Kt(FcstHour, CInt(Azimuth))) / (Fcst34Kt(FcstHour, CInt(Azimuth)) - Fcst50Kt(FcstHour, CInt(Azimuth))) * 16))
                    Case Is > Fcst34Kt(FcstHour, CInt(Azimuth))
                        Speed = 33
                End Select
            ElseIf Fcst34Kt(FcstHour, CInt(Azimuth)) > 0 Then
                'We have one forecast item to extract direct wind from
                Select Case Range
                    Case 0 To Fcst34Kt(FcstHour, CInt(Azimuth))
                        ' With only a 34 kt radius, the speed falls from MaxWind to 34 across it.
                        Speed = CShort(Int(MaxWind(FcstHour) - Range / Fcst34Kt(FcstHour, CInt(Azimuth)) * (MaxWind(FcstHour) - 34)))
                    Case Is > Fcst34Kt(FcstHour, CInt(Azimuth))
                        Speed = 33
                End Select
            Else
            End If
            ' The direction index is the azimuth plus 29 when FcstLat(0) is negative and plus 7
            ' otherwise, wrapped above 36, e.g. azimuth 33 with a positive latitude gives 40 - 36
            ' = 4.
            If FcstLat(0) < 0 Then
                Direction = CShort(Azimuth + 29)
            Else
                Direction = CShort(Azimuth + 7)
            End If
            If Direction > 36 Then Direction = CShort(Direction - 36)
        Catch Err1
            TimedAlert("There was an error generated in WindHereFromAZRAN routine")
        End Try
    End Sub
    ''' <summary>
    ''' Draws the bottom-line legend for archive yearly plots: per-basin counts of storms found,
    ''' then three coloured entries for the 34, 50 and 64 kt thresholds, tagged "YearlyPlot" 1 to 4.
    ''' </summary>
    Private Sub DoYearlyPlotLegend()
        Dim TextBoxLat As Single
        Dim I As Short
        Dim BoxX As Double
        Dim Text As String
        Dim HasBox As Boolean
        Dim TextPen As Pen
        Dim TextFont As Font
        Dim TextRotation As Single
        Dim TextForeColor, TextOutlineColor As Color
        Dim UprLat As Double
        Dim Err2, Err3 As Exception

        ' Not (A OrElse Not B) equals (Not A) AndAlso B, so the legend is drawn only when the plot
        ' is not for active storms and ArchiveLabelsWanted.YearlyPlotLegend is set.
        If Not (PlotIsForActives OrElse Not ArchiveLabelsWanted.YearlyPlotLegend) Then
            Try
                For I = 1 To 4
                Next
            Catch Err3
                'Do nothing
            End Try
            DoBlankLineLabel("YearlyPlot", "bottom", 1)
            'Text out
            BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X
            UprLat = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
            Text = " "
            TextForeColor = Color.Black
            TextOutlineColor = Color.Black
            HasBox = True
            TextPen = New Pen(Color.Black, 2)
            TextFont = New Font("Arial", 12, FontStyle.Regular)
            TextBoxLat = 0
            TextRotation = 0
            '
            BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 1 / 40
            UprLat = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
            ' The title has no box; the three entries that follow set HasBox and use 6-wide
            ' coloured pens.
            HasBox = False
            TextFont = New Font("Arial", 8, FontStyle.Regular)
            TextForeColor = Color.Black
            TextOutlineColor = Color.Black
            TextBoxLat = -3
            ' The ATL count is always shown, even when it is zero; the other basins appear only
            ' with a positive count. Str adds a leading space to each number.
            Text = "Yearly storms found in: ATL " & Str(NumberArchiveATLStorms)
            If NumberArchiveEPCStorms > 0 Then Text = Text & "  EPC " & Str(NumberArchiveEPCStorms)
            If NumberArchiveCPCStorms > 0 Then Text = Text & "  CPC " & Str(NumberArchiveCPCStorms)
            If NumberArchiveWPCStorms > 0 Then Text = Text & "  WPC " & Str(NumberArchiveWPCStorms)
            If NumberArchiveSPCStorms > 0 Then Text = Text & "  SPC " & Str(NumberArchiveSPCStorms)
            mod_MapLinesBoxes.TextLabelHere(BoxX, UprLat, Text, TextRotation, TextBoxLat, 360, 0, TextForeColor, HasBox, TextPen, TextFont, "YearlyPlot", 1)
            '
            BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 6 / 12
            UprLat = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
            HasBox = True
            TextPen = New Pen(Color.LightBlue, 6)
            TextForeColor = Color.Black
            TextOutlineColor = Color.Black
            TextBoxLat = -3
            Text = " 34kt(39mph)"
            mod_MapLinesBoxes.TextLabelHere(BoxX, UprLat, Text, TextRotation, TextBoxLat, 360, 0, TextForeColor, HasBox, TextPen, TextFont, "YearlyPlot", 2)
            'Text out
            BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 8 / 12
            UprLat = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
            HasBox = True
            TextPen = New Pen(Color.Yellow, 6)
            TextForeColor = Color.Black
            TextOutlineColor = Color.Black
            TextBoxLat = -3
            Text = " 50kt(58mph)"
            mod_MapLinesBoxes.TextLabelHere(BoxX, UprLat, Text, TextRotation, TextBoxLat, 360, 0, TextForeColor, HasBox, TextPen, TextFont, "YearlyPlot", 3)
            '
            BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 10 / 12
            UprLat = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
            HasBox = True
            TextPen = New Pen(Color.Pink, 6)
            TextForeColor = Color.Black
            TextOutlineColor = Color.Black
            TextBoxLat = -3
            Text = " 64kt(74mph)"
            mod_MapLinesBoxes.TextLabelHere(BoxX, UprLat, Text, TextRotation, TextBoxLat, 360, 0, TextForeColor, HasBox, TextPen, TextFont, "YearlyPlot", 4)
        Else
            Try
                For I = 1 To 4
                Next
            Catch Err2
                'Do nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Places the two-line wind-range disclaimer just below the top edge, after DoBlankLineLabel is
    ''' called for two lines with the same tag, and tracks it in LabelsDisplayed.NHCDisclaimer.
    ''' </summary>
    Private Sub DoWindDisclaimer()
        Dim TextBoxLat As Single
        Dim I As Short
        Dim Disclaimer1 As String = ""
        Dim Disclaimer2 As String = ""
        Dim BoxX As Double
        Dim Text As String
        Dim HasBox As Boolean
        Dim TextPen As Pen
        Dim TextFont As Font
        Dim TextRotation As Single
        Dim TextForeColor, TextOutlineColor As Color
        Dim UprLat As Double
        Dim Err1 As Exception
        Dim Err3 As Exception

        Disclaimer1 = "National Hurricane Center Disclaimer:  'Wind Range Contours show the maximum extent"
        Disclaimer1 = Disclaimer1 & " of winds expected in each quadrant.  Users are cautioned that winds vary greatly"
        Disclaimer2 = " within each quadrant.  For quadrants extending over land and water, over-water"
        Disclaimer2 = Disclaimer2 & " values are used, which may make the extent of inland wind radii appear unrealistically large ' "

        If LabelsWanted.NHCDisclaimer Then
            Try
                If LabelsDisplayed.NHCDisclaimer Then
                    For I = 1 To 2
                    Next
                    LabelsDisplayed.NHCDisclaimer = False
                End If
            Catch Err1
            End Try
            'Text out
            DoBlankLineLabel("NHCDisclaimer", "top", 2)
            '
            BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X
            UprLat = Ellaza.StormMap.CurrentExtent.UpperLeftPoint.Y
            Text = Disclaimer1
            TextForeColor = Color.Black
            TextOutlineColor = Color.Black
            HasBox = False
            TextPen = New Pen(Color.Black, 2)
            TextFont = New Font("Arial", 8, FontStyle.Regular)
            TextBoxLat = 0
            TextRotation = 0
            ' Both lines share the anchor one fortieth of the width in from the left, on the top
            ' edge.
            BoxX = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 1 / 40
            UprLat = Ellaza.StormMap.CurrentExtent.UpperLeftPoint.Y
            HasBox = False
            TextForeColor = Color.Black
            TextOutlineColor = Color.Black
            ' Offsets 15 and 30 give two rows one spacing apart, the same rows DoMEOWLegend uses
            ' for its title and swatches.
            TextBoxLat = 15
            mod_MapLinesBoxes.TextLabelHere(BoxX, UprLat, Text, TextRotation, TextBoxLat, 250, 0, TextForeColor, HasBox, TextPen, TextFont, "NHCDisclaimer", 1)
            Text = Disclaimer2
            TextBoxLat = 30
            mod_MapLinesBoxes.TextLabelHere(BoxX, UprLat, Text, TextRotation, TextBoxLat, 250, 0, TextForeColor, HasBox, TextPen, TextFont, "NHCDisclaimer", 2)
            LabelsDisplayed.NHCDisclaimer = True
        Else
            Try
                If LabelsDisplayed.NHCDisclaimer Then
                    For I = 1 To 2
                    Next
                    LabelsDisplayed.NHCDisclaimer = False
                End If
            Catch Err3
            End Try
        End If
        '
    End Sub
End Module
