' Builds wind-speed probability tables for a report grid, either for every county point or for one
' chosen county. Both routines pick the archive or live folder and load the 34, 50 and 64 kt
' projection arrays. They come from the default loader or from Latest_*.csv files in that folder.
' Each time step is interpolated at maximum detail and rekeyed by a "Y X" string. The all-counties
' routine matches county points at selected steps and passes three 20-slot arrays to
' LoadWindProbsAllAffected. The single-county routine takes the closest point per step and writes
' 20 six-hour rows with incremental and cumulative values.
Option Strict Off
Option Explicit On

Imports Ellaza.Storm
Imports Ellaza.CPA.Cyclone.StructWindProjections
Imports Ellaza.FileUtilities
Imports Ellaza.NHCProduct
Imports System.Collections.ObjectModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports ThinkGeo.MapSuite.Core

Partial Module mod_ReportsGraph

    ''' <summary>
    ''' Fills the grid with every affected county for the three wind thresholds.
    ''' </summary>
    Private Sub ComputeWindProbabilitiesLocals(ByVal theGrid As DataGridView)

        ' This one county point list is given to the CSV loaders and to each county match, so
        ' every threshold is matched against the same points.
        Dim tempLocalCCCPointsList As New CountyCoordinatesCollection

        Dim tempLocalCCCPointsDictList() As Dictionary(Of String, Double)
        Dim tempLocalCCCPointsDictList34 As Dictionary(Of PointShape, Double)()
        Dim tempLocalCCCPointsDictList50 As Dictionary(Of PointShape, Double)()
        Dim tempLocalCCCPointsDictList64 As Dictionary(Of PointShape, Double)()

        Dim tempProbFolder As String = windProbsDir
        If archiveWindProbs Then tempProbFolder = windProbsDirArchive
        ' The default loader is used when the folder is blank or its path contains "\latest\" in
        ' any letter case. Otherwise the three Latest_*.csv files in the folder are read.
        If Not (tempProbFolder.Trim.Length <> 0 AndAlso Not tempProbFolder.ToLower.Contains("\latest\")) Then
            tempLocalCCCPointsDictList34 = LoadWindProjections(WindStrenghKts.TropicalStorm, False, -1)
            tempLocalCCCPointsDictList50 = LoadWindProjections(WindStrenghKts.StrongTropicalStorm, False, -1)
            tempLocalCCCPointsDictList64 = LoadWindProjections(WindStrenghKts.Hurricane, False, -1)
        Else
            tempLocalCCCPointsDictList34 = LoadWindProjections(tempProbFolder & "\Latest_34k.csv", WindStrenghKts.TropicalStorm, False, -1, tempLocalCCCPointsList)
            tempLocalCCCPointsDictList50 = LoadWindProjections(tempProbFolder & "\Latest_50k.csv", WindStrenghKts.StrongTropicalStorm, False, -1, tempLocalCCCPointsList)
            tempLocalCCCPointsDictList64 = LoadWindProjections(tempProbFolder & "\Latest_64k.csv", WindStrenghKts.Hurricane, False, -1, tempLocalCCCPointsList)
        End If

        ' All three result arrays hold 20 slots, indexes 0 to 19.
        ReDim tempLocalCCCPointsDictList(19)
        Dim tempLocalCCCPointsDictList_50(19) As Dictionary(Of String, Double)
        Dim tempLocalCCCPointsDictList_64(19) As Dictionary(Of String, Double)

        ' Every slot starts as an empty dictionary, so LoadWindProbsAllAffected gets an empty
        ' entry rather than Nothing for steps that are never matched.
        For i As Integer = 0 To 19

            tempLocalCCCPointsDictList(i) = New Dictionary(Of String, Double)
            tempLocalCCCPointsDictList_50(i) = New Dictionary(Of String, Double)
            tempLocalCCCPointsDictList_64(i) = New Dictionary(Of String, Double)

        Next

        ' The loop runs to the 34 kt array's length. Only the indexes listed in the Case are
        ' processed, so any index above 19 is skipped and the remaining slots stay empty.
        For i As Integer = 0 To tempLocalCCCPointsDictList34.Length - 1

            Select Case i
                Case 1, 3, 5, 7, 11, 15, 19
                    Dim windProbsByLocation As New Dictionary(Of String, Double)
                    Dim windProbsAtHour As Dictionary(Of PointShape, Double) = InterpolateWindProjectionsForReports(tempLocalCCCPointsDictList34(i), Storm.WindProbabilityDetail.Maximum, 0.1D)

                    For Each aWindProbPoint In windProbsAtHour
                        ' Points are keyed by their Y and X formatted as one string. If two points
                        ' format to the same key, the first value is kept and the later one is
                        ' dropped.
                        If Not windProbsByLocation.ContainsKey(aWindProbPoint.Key.Y.ToString & " " & aWindProbPoint.Key.X.ToString) Then
                            windProbsByLocation.Add(aWindProbPoint.Key.Y.ToString & " " & aWindProbPoint.Key.X.ToString, aWindProbPoint.Value)
                        End If
                    Next

                    ' - County Points
                    tempLocalCCCPointsDictList(i) = FindAllDefaultCountiesInWindProbsForecast(tempLocalCCCPointsList, windProbsByLocation, WindStrenghKts.TropicalStorm)
            End Select

        Next

        ' This is the same pass for the 50 kt data. It also uses the 34 kt array's length and the
        ' same selected indexes, so the three arrays line up slot for slot.
        For i As Integer = 0 To tempLocalCCCPointsDictList34.Length - 1

            Select Case i
                Case 1, 3, 5, 7, 11, 15, 19
                    Dim windProbsByLocation As New Dictionary(Of String, Double)
                    Dim windProbsAtHour As Dictionary(Of PointShape, Double) = InterpolateWindProjectionsForReports(tempLocalCCCPointsDictList50(i), Storm.WindProbabilityDetail.Maximum, 0.1D)

                    For Each aWindProbPoint In windProbsAtHour
                        If Not windProbsByLocation.ContainsKey(aWindProbPoint.Key.Y.ToString & " " & aWindProbPoint.Key.X.ToString) Then
                            windProbsByLocation.Add(aWindProbPoint.Key.Y.ToString & " " & aWindProbPoint.Key.X.ToString, aWindProbPoint.Value)
                        End If
                    Next

                    ' - County Points
                    tempLocalCCCPointsDictList_50(i) = FindAllDefaultCountiesInWindProbsForecast(tempLocalCCCPointsList, windProbsByLocation, WindStrenghKts.StrongTropicalStorm)
            End Select

        Next

        ' This is the same pass for the 64 kt data, writing into the 64 kt result array.
        For i As Integer = 0 To tempLocalCCCPointsDictList34.Length - 1

            Select Case i
                Case 1, 3, 5, 7, 11, 15, 19
                    Dim windProbsByLocation As New Dictionary(Of String, Double)
                    Dim windProbsAtHour As Dictionary(Of PointShape, Double) = InterpolateWindProjectionsForReports(tempLocalCCCPointsDictList64(i), Storm.WindProbabilityDetail.Maximum, 0.1D)

                    For Each aWindProbPoint In windProbsAtHour
                        If Not windProbsByLocation.ContainsKey(aWindProbPoint.Key.Y.ToString & " " & aWindProbPoint.Key.X.ToString) Then
                            windProbsByLocation.Add(aWindProbPoint.Key.Y.ToString & " " & aWindProbPoint.Key.X.ToString, aWindProbPoint.Value)
                        End If
                    Next

                    ' - County Points
                    tempLocalCCCPointsDictList_64(i) = FindAllDefaultCountiesInWindProbsForecast(tempLocalCCCPointsList, windProbsByLocation, WindStrenghKts.Hurricane)
            End Select

        Next

        ' The three arrays are passed in 34, 50, 64 order, and each is indexed by forecast step.
        LoadWindProbsAllAffected(theGrid, tempLocalCCCPointsDictList, tempLocalCCCPointsDictList_50, tempLocalCCCPointsDictList_64)

    End Sub


    ''' <summary>
    ''' Fills the grid with one row per six-hour step for the county at the given index in
    ''' EdgeCoordsArray.
    ''' </summary>
    Private Sub ComputeWindProbabilitesSingleLocation(ByVal county As Integer, theGrid As DataGridView)
        ' Each collection receives one closest-point pair per loaded time step, in step order.
        Dim _34kblPts As New Collection(Of KeyValuePair(Of PointShape, Double))
        Dim _50kblPts As New Collection(Of KeyValuePair(Of PointShape, Double))
        Dim _64kblPts As New Collection(Of KeyValuePair(Of PointShape, Double))
        Dim start As Date
        Dim wind34Data(), wind50Data(), wind64Data() As Dictionary(Of PointShape, Double)
        Dim row As System.Windows.Forms.DataGridViewRow
        Dim c As DataGridViewCell
        Dim forecastTime As Date
        Dim temp34TS_WindProbsDictAt24_A(19) As Dictionary(Of PointShape, Double)
        Dim temp50TS_WindProbsDictAt24_A(19) As Dictionary(Of PointShape, Double)
        Dim temp64TS_WindProbsDictAt24_A(19) As Dictionary(Of PointShape, Double)
        Dim tempLocalCCCPointsList As New CountyCoordinatesCollection

        ' The county is looked up by its FIPS code. If no points are found, the routine leaves
        ' without loading data or touching the grid.
        Dim ccPoint As CountyCoordinates = tempLocalCCCPointsList.GetCountyPoints(A_PublicSubs.EdgeCoordsArray(county).CountyFIPS)
        If ccPoint Is Nothing Then Exit Sub

        Dim tempProbFolder = windProbsDir
        If archiveWindProbs Then tempProbFolder = windProbsDirArchive
        If Not (tempProbFolder.Trim.Length <> 0 AndAlso Not tempProbFolder.ToLower.Contains("\latest\")) Then
            wind34Data = LoadWindProjections(WindStrenghKts.TropicalStorm, False, -1)
            wind50Data = LoadWindProjections(WindStrenghKts.StrongTropicalStorm, False, -1)
            wind64Data = LoadWindProjections(WindStrenghKts.Hurricane, False, -1)

        Else
            ' The county's points are passed to the CSV loader and to the interpolation so that
            ' processing is limited to that location.
            wind34Data = LoadWindProjections(tempProbFolder & "\Latest_34k.csv", WindStrenghKts.TropicalStorm, False, -1, ccPoint)
            wind50Data = LoadWindProjections(tempProbFolder & "\Latest_50k.csv", WindStrenghKts.StrongTropicalStorm, False, -1, ccPoint)
            wind64Data = LoadWindProjections(tempProbFolder & "\Latest_64k.csv", WindStrenghKts.Hurricane, False, -1, ccPoint)

        End If
        For i As Integer = 0 To wind34Data.Length - 1
            Dim temp34DataPt As New Dictionary(Of String, Double)
            Dim windProbsAtHour As Dictionary(Of PointShape, Double) = InterpolateWindProjectionsForReports(wind34Data(i), Storm.WindProbabilityDetail.Maximum, 0.1D, ccPoint)
            For Each aWindProbPoint In windProbsAtHour
                If Not temp34DataPt.ContainsKey(aWindProbPoint.Key.Y.ToString & " " & aWindProbPoint.Key.X.ToString) Then
                    temp34DataPt.Add(aWindProbPoint.Key.Y.ToString & " " & aWindProbPoint.Key.X.ToString, aWindProbPoint.Value)
                End If
            Next
            ' Only the forecast point closest to the county is kept for this step, so the
            ' collection index matches the step index.
            Dim closestKeyValuePair = FindClosestWindProbForecastPointRounded(ccPoint, temp34DataPt)
            _34kblPts.Add(closestKeyValuePair)
        Next

        For i As Integer = 0 To wind50Data.Length - 1
            Dim temp50DataPt As New Dictionary(Of String, Double)
            Dim windProbsAtHour As Dictionary(Of PointShape, Double) = InterpolateWindProjectionsForReports(wind50Data(i), Storm.WindProbabilityDetail.Maximum, 0.1D, ccPoint)
            For Each aWindProbPoint In windProbsAtHour
                If Not temp50DataPt.ContainsKey(aWindProbPoint.Key.Y.ToString & " " & aWindProbPoint.Key.X.ToString) Then
                    temp50DataPt.Add(aWindProbPoint.Key.Y.ToString & " " & aWindProbPoint.Key.X.ToString, aWindProbPoint.Value)
                End If
            Next
            Dim closestKeyValuePair = FindClosestWindProbForecastPointRounded(ccPoint, temp50DataPt)
            _50kblPts.Add(closestKeyValuePair)
        Next

        For i As Integer = 0 To wind64Data.Length - 1
            Dim temp64DataPt As New Dictionary(Of String, Double)
            Dim windProbsAtHour As Dictionary(Of PointShape, Double) = InterpolateWindProjectionsForReports(wind64Data(i), Storm.WindProbabilityDetail.Maximum, 0.1D, ccPoint)
            For Each aWindProbPoint In windProbsAtHour
                If Not temp64DataPt.ContainsKey(aWindProbPoint.Key.Y.ToString & " " & aWindProbPoint.Key.X.ToString) Then
                    temp64DataPt.Add(aWindProbPoint.Key.Y.ToString & " " & aWindProbPoint.Key.X.ToString, aWindProbPoint.Value)
                End If
            Next
            Dim closestKeyValuePair = FindClosestWindProbForecastPointRounded(ccPoint, temp64DataPt)
            _64kblPts.Add(closestKeyValuePair)
        Next

        ' The running cumulative values start at zero, so the first row's increment equals its
        ' cumulative value.
        Dim diff34 As Decimal = 0
        Dim diff50 As Decimal = 0
        Dim diff64 As Decimal = 0
        Dim temp34prob As Decimal = 0
        Dim temp50prob As Decimal = 0
        Dim temp64prob As Decimal = 0

        ' Row times are based on the wind probability file date for the chosen folder, converted
        ' to local time.
        start = WindProbsFileDate(tempProbFolder)
        start = start.ToLocalTime 'local time zone adjustment
        For i As Integer = 0 To 19
            ' The time is advanced before the row is written, so row i ends at file time plus
            ' (i+1)*6 hours. For example, the first row ends at +6 h and the last at +120 h.
            start = start.AddHours(6)

            theGrid.Rows.Add()
            row = theGrid.Rows(theGrid.Rows.Count - 1)
            ' The first column shows the end of the interval as the short date, a two-digit hour
            ' and the time zone abbreviation.
            row.Cells(0).Value = start.ToShortDateString & " " & start.Hour.ToString("00") & mod_DefaultSettings.TimeZoneAbbreviation(start)
            ' Each interval starts six hours before its end time. Columns 4 and 5 show the same
            ' range, and only column 5 gets the elapsed-hours suffix.
            forecastTime = start.AddHours(-6)
            row.Cells(4).Value = FormatDateToDate(forecastTime, start, True, False, False)
            row.Cells(5).Value = FormatDateToDate(forecastTime, start, True, False, False)

            c = row.Cells(5)
            c.Value = c.Value & "   (" & ((i + 1) * 6).ToString & " hrs)"

            ' The 34 kt cell is filled only when a value exists for this step.
            If _34kblPts.Count > i Then
                If IsNumeric(_34kblPts(i).Value) Then
                    ' The increment is this step's cumulative value minus the previous row's
                    ' cumulative value, capped at 100. For example, cumulative values 5 then 12
                    ' display as "5 (5)" and then "7 (12)". A zero in either part is shown as X.
                    diff34 = CDec(_34kblPts(i).Value - temp34prob)
                    diff34 = Math.Min(diff34, 100)
                    row.Cells(1).Value = IIf(diff34 = 0, "X", diff34) & " (" & IIf(_34kblPts(i).Value = 0, "X", _34kblPts(i).Value) & ")"
                    ' An increment of 3 or more gets the stronger blue; anything smaller gets
                    ' light blue.
                    If diff34 >= 3 Then row.Cells(1).Style.BackColor = Color.CornflowerBlue Else row.Cells(1).Style.BackColor = _
                        Color.LightBlue
                    ' This step's cumulative value becomes the baseline for the next row's
                    ' increment.
                    temp34prob = _34kblPts(i).Value
                End If
            End If

            ' The 50 kt column follows the same increment, cap and X rules as 34 kt, with a
            ' highlight threshold of 3.
            If IsNumeric(_50kblPts(i).Value) Then
                diff50 = CDec(_50kblPts(i).Value - temp50prob)
                diff50 = Math.Min(diff50, 100)
                row.Cells(2).Value = IIf(diff50 = 0, "X", diff50) & " (" & IIf(_50kblPts(i).Value = 0, "X", _50kblPts(i).Value) & ")"

                If diff50 >= 3 Then row.Cells(2).Style.BackColor = Color.Yellow Else row.Cells(2).Style.BackColor = _
                    Color.LemonChiffon
                temp50prob = _50kblPts(i).Value
            End If


            ' The 64 kt column highlights in red when the increment is at least 1, a lower
            ' threshold than the other two columns.
            If IsNumeric(_64kblPts(i).Value) Then
                diff64 = CDec(_64kblPts(i).Value - temp64prob)
                diff64 = Math.Min(diff64, 100)
                row.Cells(3).Value = IIf(diff64 = 0, "X", diff64) & " (" & IIf(_64kblPts(i).Value = 0, "X", _64kblPts(i).Value) & ")"
                If diff64 >= 1 Then row.Cells(3).Style.BackColor = Color.Red Else row.Cells(3).Style.BackColor = Color.Pink
                temp64prob = _64kblPts(i).Value
            End If
        Next

        ' The grid is redrawn once, after all 20 rows have been added.
        theGrid.Refresh()
    End Sub

End Module
