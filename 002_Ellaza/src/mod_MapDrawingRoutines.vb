Option Strict Off
Option Explicit On

Imports System.Math
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition


Partial Module mod_MapDrawingRoutines


#Region "See"
    Public Sub DoBlankLineLabel(ByVal ThisRoutine As String, ByVal TopOrBottom As String, ByVal NumLines As Short)

        'DESCRIPTION:
        'Labels in the Legends will not draw unless at least 1 blank line is printed first
        'Also we know if the labels will fit by drawing these "invisible " labels with Opacity of zero, then the position of the other labels is known
        'so we make invisible labels and delete probs and warnings labels immediately

        Dim MaxRows As Integer
        Dim extX, extY, extTopY As Double, NameColumn As System.Data.DataColumn
        Dim dt As DataTable
        Dim r As DataRow
        Dim MapPixelHeight As Single
        Dim PixelsPerDegree As Single

        extX = My.Forms.Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X
        extY = My.Forms.Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
        extTopY = My.Forms.Ellaza.StormMap.CurrentExtent.UpperLeftPoint.Y

        MapPixelHeight = My.Forms.Ellaza.StormMap.Height
        LatitudeHeight = My.Forms.Ellaza.StormMap.CurrentExtent.UpperLeftPoint.Y - My.Forms.Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
        ' This is pixels per degree of latitude: a 600-pixel map showing 20 degrees gives 30.
        PixelsPerDegree = MapPixelHeight / LatitudeHeight

        Select Case TopOrBottom
            Case "bottom"
            Case Else
        End Select
        MaxRows = NumLines * 12


        dt = New DataTable
        NameColumn = New System.Data.DataColumn("NaEllaza")
        NameColumn.DataType = Type.GetType("System.String")
        dt.Columns.Add(NameColumn)
        r = dt.NewRow
        r("NaEllaza") = ".                                                                                                                                                                                                                                                                                                                                                                                      ."
        dt.Rows.Add(r)

        Select Case ThisRoutine

            ' An empty Case does not fall through in VB, so "Probs" and "YearlyPlot" also end
            ' without further work.
            Case "Probs"
            Case "Warnings"
                Exit Sub

            Case "QPF"
                Exit Sub

            Case "StormInfoBanner"
                Exit Sub

            Case "NHCDisclaimer"
                Exit Sub

            Case "MEOWLegend"
                Exit Sub

            Case "HistoricScan"
                Exit Sub

            Case "DecArcLegend"
                Exit Sub

            Case "YearlyPlot"

        End Select


    End Sub


#End Region

#Region "Coordinates Measurement"


    Public Sub DoCoordinatesMeasurement()

        'DESCRIPTION:
        'This procedure updates the Coordinates Measurement Lines when
        'the Measurement Form Button to draw the line is clicked.

        Dim WidthScaleFactor As Single
        Dim LatFrom, LonFrom, LatTo, LonTo As Double
        Dim LineI As Short


        Try
            'Erase Coordinates Measurement circles and line (the only lines DrawLine draws red, 2 wide)
            If NumberCoordinatesMeasurementLineShapes > 0 Then MapLinesOverlay().Layers.Remove("Pen" & Color.Red.ToArgb() & "_2")

            NumberCoordinatesMeasurementLineShapes = 0

            If NumberCoordinatesMeasurementCircleShapes > 0 Then

                For LineI = 0 To NumberCoordinatesMeasurementCircleShapes - 1
                Next LineI
                NumberCoordinatesMeasurementCircleShapes = 0
            End If

            ' Exit Sub inside the Try leaves the routine, so the map is not refreshed when the
            ' setting is off.
            If Not SettingCoordinatesMeasurement Then Exit Sub 'setting is turned off
        Catch ex As Exception
        End Try

        WidthScaleFactor = LongitudeWidth / 150
        ' Exceptions are swallowed, so the counters can stop part way and the refresh still runs.
        Try
            For LineI = 0 To CoordinatesMeasurementLines - 1

                LonFrom = CoordinatesMeasurePoints(LineI).Lon
                LatFrom = CoordinatesMeasurePoints(LineI).Lat
                ' Each segment reads point LineI + 1, so CoordinatesMeasurePoints needs one more
                ' entry than CoordinatesMeasurementLines.
                LonTo = CoordinatesMeasurePoints(LineI + 1).Lon
                LatTo = CoordinatesMeasurePoints(LineI + 1).Lat

                ' Only the last segment's end points reach the form, cut to two decimals, so
                ' 25.456 shows as 25.46.
                If LineI = CoordinatesMeasurementLines - 1 Then
                    'last result; dont display both
                    MeasurementForm.LatFromText.Text = Format(LatFrom, "##.##")
                    MeasurementForm.LonFromText.Text = Format(LonFrom, "###.##")
                    MeasurementForm.LatToText.Text = Format(LatTo, "##.##")
                    MeasurementForm.LonToText.Text = Format(LonTo, "###.##")
                End If

                NumberCoordinatesMeasurementLineShapes = NumberCoordinatesMeasurementLineShapes + 1
                DrawLine(LonFrom, LatFrom, LonTo, LatTo, 2, Color.Red)

                NumberCoordinatesMeasurementCircleShapes = NumberCoordinatesMeasurementCircleShapes + 1

                ' The last segment adds one more circle, so a full loop leaves one more circle
                ' than lines.
                If LineI = CoordinatesMeasurementLines - 1 Then
                    'put a hole in it
                    NumberCoordinatesMeasurementCircleShapes = NumberCoordinatesMeasurementCircleShapes + 1
                End If

            Next LineI
        Catch ex As Exception
        End Try
        My.Forms.Ellaza.StormMap.Refresh()


    End Sub

#End Region


#Region "Decision Arc"


    Public Sub DoDecisionArc()

        'DESCRIPTION:
        'This procedure draws the Decision Arc box and the small lines intersecting it (based on the "Decision Arc Evac Time" from the form)
        'It uses a straight line, distance from the storm.
        'It does not use the shoreline.

        Dim HourlyDirectionIndex, EvacPointDistanceMinutes As Short
        Dim LonDistToEdgeCoordMiles, LatDistToEdgeCoordMiles, EdgeCoordBearingAngle As Single
        Dim TempEdgeCoordsNumber, CountyIndex, NumLine As Short
        Dim EdgeCoordLat, EdgeCoordLon As Single
        Dim TempDistanceToEvacPoint As Single
        Dim ClosestEdgeCoordinateIndex As Short
        Dim DistanceInDegreesLatitude, DistanceInDegreesLongitude As Single
        Dim AngleInRadians, CoordinateDistanceIn60ths, CoordinateDistanceInMiles As Single
        Dim EndMinutesOfLineIndex As Single
        Dim EvacLocationIndex As Short
        Dim DottedPen As Pen
        Dim MobilizeHrsIndex, EvacHrsIndex, ClosureHrsIndex, ResponseIndex, OccupancyIndex, ScenarioHrsIndex As Short
        Dim FacilityNumber, FloodTime As Short
        Dim TotalHrsAtMph As Integer
        Dim AvgSpeedHrs As Short
        Dim FontX As Font
        Dim multiplier(36) As Single
        Dim j, M, FloodDirectionIndex As Short
        Dim Speed34Kt, KtEndInMinutesIndex, KtSpeedType As Short
        Dim NumLines As Short
        Dim FirstTime As Short
        Dim ArcRadius As Short
        Dim TmpStr As String
        ' Static values outlive the call, so the lock branch below can reuse DecArcAvgForwardSpeed
        ' from an earlier call.
        Static LineStartLon(36), LineStartLat(36) As Single
        Static DecArcTempLat As Single
        Static TabLabel As String
        Static DecArcTempLon As Single
        Static ScenarioShortLabel As String
        Static ClearanceTime As Integer
        Static DecArcAvgForwardSpeed As Single

        If ProgramHasTides Then ComputeDirectHitTimes()

        'Dec Arc follows one point unless you switch to another point; then the label is Dec2, then Dec3..then go back to Dec 1

        NumLine = 0
NextArc:
        EvacLocationIndex = DecArcEvacLocation(1)
        ' A facility in slot 1 uses slot 1 on every pass. Any other scenario takes slot NumLine +
        ' 1, so pass two reads DecArcEvacLocation(2).
        If Not EvacScenario(EvacLocationIndex).Facility Then EvacLocationIndex = DecArcEvacLocation(NumLine + 1)
        TempEdgeCoordsNumber = -1
        For CountyIndex = 0 To NumCountiesWithWindsComputed - 1
            If State(EdgeCoordsArray(CountyIndex).StateNumber).Abbrev = EvacScenario(EvacLocationIndex).StateAbbrev Then
                If UCase(RTrim(EdgeCoordsArray(CountyIndex).CountyName)) = UCase(RTrim(EvacScenario(EvacLocationIndex).CountyName)) Then
                    TempEdgeCoordsNumber = CountyIndex  'this is the one
                    TabLabel = EvacScenario(EvacLocationIndex).StateAbbrev & " " & RTrim(EvacScenario(EvacLocationIndex).CountyName)
                    ScenarioShortLabel = EvacScenario(EvacLocationIndex).ScenarioAbbrev
                    EvacScenario(EvacLocationIndex).EdgeCoordsNumber = TempEdgeCoordsNumber
                    Exit For
                End If
            End If

        Next CountyIndex
        ' With no matching county the routine returns at once, so on a later pass the arcs already
        ' drawn stay but the tide note and the legend are skipped.
        If TempEdgeCoordsNumber = -1 Then Exit Sub
        ' This is reset on the first pass only, so any scenario with a tide problem draws the note.
        If NumLine = 0 Then DisplayTideNote = False
        If EvacScenario(EvacLocationIndex).HasTideProblem Then DisplayTideNote = True
        ' The start value exceeds any distance, so the first of the five edge points is always
        ' taken.
        TempDistanceToEvacPoint = 10000
        For ClosestEdgeCoordinateIndex = 0 To 4

            EdgeCoordLat = EdgeCoordsArray(TempEdgeCoordsNumber).Lat(ClosestEdgeCoordinateIndex)  'for latitude (north positive)
            EdgeCoordLon = EdgeCoordsArray(TempEdgeCoordsNumber).Lon(ClosestEdgeCoordinateIndex) ''for longitude (west positive)
            DistanceInDegreesLatitude = EdgeCoordLat - FcstLat(0)
            LonDistToEdgeCoordMiles = EdgeCoordLon - FcstLon(0)
            ' This holds the mean of the storm and edge latitudes and is passed to GetLonLatRatio
            ' before the longitude leg is scaled below.
            LatDistToEdgeCoordMiles = (FcstLat(0) + EdgeCoordLat) / 2
            GetLonLatRatio(LatDistToEdgeCoordMiles)
            If LonDistToEdgeCoordMiles = 0 Then
                'to avoid div by 0 and infinity in atan; make it very small
                LonDistToEdgeCoordMiles = 0.1
            End If

            If LonDistToEdgeCoordMiles < 0 Then
                TotalHrsAtMph = 270
            Else
                TotalHrsAtMph = 90
            End If

            ' A negative longitude difference starts from 270 degrees, otherwise from 90, and the
            ' arctangent turns that by up to 90 degrees. Dividing by 10 and adding 18 turns the
            ' bearing half way round, and the wrap leaves an index from 1 to 36. For example, 90 +
            ' 45 = 135 becomes 14, then 32.
            EdgeCoordBearingAngle = TotalHrsAtMph + Atan(DistanceInDegreesLatitude / LonDistToEdgeCoordMiles) * 180 / PI
            EdgeCoordBearingAngle = CInt(EdgeCoordBearingAngle / 10)
            EdgeCoordBearingAngle = EdgeCoordBearingAngle + 18
            If EdgeCoordBearingAngle > 36 Then EdgeCoordBearingAngle = EdgeCoordBearingAngle - 36

            'Now get the distance
            CoordinateDistanceInMiles = Abs(FcstLat(0) - EdgeCoordLat)
            ' The longitude leg is scaled by LonToLatRatio, and the distance is that leg divided
            ' by the cosine of the arctangent angle, so legs of 4 and 3 give 5 degrees. The 0.0001
            ' floor keeps the division defined when both longitudes match.
            AngleInRadians = Abs(FcstLon(0) - EdgeCoordLon) * LonToLatRatio
            If AngleInRadians = 0 Then AngleInRadians = 0.0001
            EndMinutesOfLineIndex = Atan(CoordinateDistanceInMiles / AngleInRadians)
            DistanceInDegreesLongitude = Cos(EndMinutesOfLineIndex)
            CoordinateDistanceIn60ths = AngleInRadians / DistanceInDegreesLongitude

            If CoordinateDistanceIn60ths < TempDistanceToEvacPoint Then
                'get Rotation angle away from storm of labels for each evac scenarion
                'this is the closest one; but before we overlay, save the evac constants from the closest point for final message
                TempDistanceToEvacPoint = CoordinateDistanceIn60ths
                DecArcTempLat = EdgeCoordsArray(TempEdgeCoordsNumber).Lat(ClosestEdgeCoordinateIndex)
                DecArcTempLon = EdgeCoordsArray(TempEdgeCoordsNumber).Lon(ClosestEdgeCoordinateIndex)
                ' The nearest distance is kept in minutes, so 5 degrees becomes 300. It is the
                ' target the 34-kt walk below must reach, and the bearing index of the same point
                ' picks the 34-kt radius.
                EvacPointDistanceMinutes = CoordinateDistanceIn60ths * 60 'distance*60 for minutes; then convert to lat/lon degrees, send that point
                HourlyDirectionIndex = EdgeCoordBearingAngle
            End If
        Next ClosestEdgeCoordinateIndex

        'Evac Point (index=1) is best candidate evac point and best location to identify the evac hours
        ResponseIndex = EvacScenario(EvacLocationIndex).Response - 1
        If ResponseIndex < 0 Then ResponseIndex = 0
        OccupancyIndex = EvacScenario(EvacLocationIndex).Occupancy - 1
        If OccupancyIndex < 0 Then OccupancyIndex = 0
        ScenarioHrsIndex = EvacScenario(EvacLocationIndex).UserSSCat - 1
        If ScenarioHrsIndex < 0 Then ScenarioHrsIndex = 0
        If EvacScenario(EvacLocationIndex).Facility Then
            'The hours, of course, come from facility file (model applied to facility file)
            FacilityNumber = EvacScenario(EvacLocationIndex).FacilityNumber

            ' Adding 0.01 before narrowing to Short makes a half hour round up. 2.5 alone would
            ' round to even and give 2, while 2.51 gives 3. The same holds for every "+ 0.01"
            ' below.
            MobilizeHrsIndex = FacilityData(FacilityNumber).MobilizeTime(ScenarioHrsIndex) + 0.01
            If UseEvacBuffer Then MobilizeHrsIndex = CInt(FacilityData(FacilityNumber).MobilizeTime(ScenarioHrsIndex) + 0.01) + EvacScenario(EvacLocationIndex).BufferHrs
            EvacHrsIndex = FacilityData(FacilityNumber).EvacTime(ResponseIndex, OccupancyIndex, ScenarioHrsIndex) + 0.01
            ClosureHrsIndex = FacilityData(FacilityNumber).CloseTime(ScenarioHrsIndex) + 0.01
            Dim BreakpointLat, BreakpointLon As Single
            BreakpointLat = 40.65 : BreakpointLon = 74.0
            LatDistToEdgeCoordMiles = BreakpointLat - Advisory1(CurrentStormThisRecord).InitLat
            LonDistToEdgeCoordMiles = BreakpointLon - Advisory1(CurrentStormThisRecord).InitLon

            If LonDistToEdgeCoordMiles >= 0 Then
                TotalHrsAtMph = 270
            Else
                TotalHrsAtMph = 90
            End If
            If LonDistToEdgeCoordMiles = 0 Then LonDistToEdgeCoordMiles = 0.1
            EdgeCoordBearingAngle = TotalHrsAtMph + (Atan(LatDistToEdgeCoordMiles / LonDistToEdgeCoordMiles)) * 180 / 3.1416
            EdgeCoordBearingAngle = Int(EdgeCoordBearingAngle / 10) 'this should give us an index 1 to 36..36 is north; 18 is south
            ' Int floors here, then the angle goes back to degrees and turns by 180. The result is
            ' always a multiple of 10 from 10 to 360, so the gaps between the Case ranges are
            ' never hit and FloodDirectionIndex always ends from 0 to 5.
            FloodDirectionIndex = (CInt(EdgeCoordBearingAngle) * 10) + 180
            If FloodDirectionIndex > 360 Then FloodDirectionIndex = FloodDirectionIndex - 360
            'now it is from blackfoot
            Select Case FloodDirectionIndex
                Case 0 To 110
                    FloodDirectionIndex = 0
                Case 120 To 140
                    FloodDirectionIndex = 1
                Case 150 To 160
                    FloodDirectionIndex = 2
                Case 170 To 190
                    FloodDirectionIndex = 3
                Case 200 To 210
                    FloodDirectionIndex = 4
                Case 220 To 360
                    FloodDirectionIndex = 5
            End Select

            FloodTime = FacilityData(FacilityNumber).FloodHrsBefore(FloodDirectionIndex, ScenarioHrsIndex) + 0.01
            ' Flood time is folded into closure hours here, and the messages below subtract
            ' FloodTime again to show closure alone.
            If FacilityData(FacilityNumber).AffectedType = 2 OrElse FacilityData(FacilityNumber).AffectedType = 1 Then ClosureHrsIndex = ClosureHrsIndex + FloodTime 'moved 9/29/06 from above

        Else
            ClearanceTime = EvacScenario(EvacLocationIndex).ClrTime(ResponseIndex, OccupancyIndex, ScenarioHrsIndex) + 0.01
            If UseEvacBuffer Then ClearanceTime = CInt(EvacScenario(EvacLocationIndex).ClrTime(ResponseIndex, OccupancyIndex, ScenarioHrsIndex) + 0.01) + EvacScenario(EvacLocationIndex).BufferHrs
        End If

        'Big Thing is the Mobilize, Evac, Close Hrs
        KtEndInMinutesIndex = 0
        ' Each forecast hour adds that hour's storm travel to the 34-kt radius in the evac point's
        ' direction. The first hour whose total reaches the distance is the arrival hour. If none
        ' of the 72 reaches it, ArriveHr34Kt keeps its old value and KtSpeedType ends at 73, which
        ' the clamp below brings back to 72.
        For KtSpeedType = 1 To 72
            KtEndInMinutesIndex = KtEndInMinutesIndex + StormSpeed(KtSpeedType)
            Speed34Kt = Fcst34Kt(KtSpeedType, HourlyDirectionIndex)
            EndMinutesOfLineIndex = Speed34Kt
            TotalHrsAtMph = KtEndInMinutesIndex + EndMinutesOfLineIndex
            If EvacLocationIndex = ChosenEvacLocation Then DirectDistanceTo34Kt(KtSpeedType) = EvacPointDistanceMinutes - TotalHrsAtMph 'send the extra miles back to storm center for hurricane winds
            If TotalHrsAtMph >= EvacPointDistanceMinutes Then
                EvacScenario(EvacLocationIndex).ArriveHr34Kt = KtSpeedType
                Exit For
            End If
        Next KtSpeedType

        ' With the arc locked and a speed already stored, neither the average nor the custom speed
        ' is recomputed, on this pass or any later one.
        If DecArcLocked And DecArcAvgForwardSpeed > 0 Then
            'average forward speed was setup on the dialog and it has been put into DecArcAvgForwardSpeed
            GoTo jjj 'skip getting the average forward speed again
        End If

        'assume that it si a 72 hour forecast and compute the forward distance
        If KtSpeedType > 72 Then
            KtSpeedType = 72
            AvgSpeedHrs = 72
        Else
            AvgSpeedHrs = KtSpeedType
        End If
        If AvgSpeedHrs < 1 Then AvgSpeedHrs = 1   'in case arrive 34kt is 0
        TotalHrsAtMph = 0
        For j = 1 To AvgSpeedHrs
            TotalHrsAtMph = TotalHrsAtMph + StormSpeed(j)
        Next j
        ' For example, hourly speeds of 10, 12 and 14 over 3 hours give 12 kt. The plain average
        ' is kept in DefaultDecArcSpeed before any custom speed replaces it.
        DecArcAvgForwardSpeed = TotalHrsAtMph / AvgSpeedHrs 'average forward speed, used to generate a line deg by minutes
        DefaultDecArcSpeed = DecArcAvgForwardSpeed
        If DecArcCustomSpeedOn Then
            DecArcAvgForwardSpeed = DecArcCustomSpeed
        End If
jjj:
        NumLine = NumLine + 1

        If EvacScenario(EvacLocationIndex).Facility Then
            'Facility FloodArcs
            If FacilityData(FacilityNumber).AffectedType = 2 Then NumLines = 4 Else NumLines = 4
            Select Case NumLine
                Case 1
                    ' Each radius is hours times knots, so 6 mobilize + 10 evac + 4 closure hours
                    ' at 15 kt give 300, which becomes 5 degrees below. Later passes shrink
                    ' inward, down to flood time alone.
                    ArcRadius = (MobilizeHrsIndex + EvacHrsIndex + ClosureHrsIndex) * DecArcAvgForwardSpeed
                Case 2
                    ArcRadius = (EvacHrsIndex + ClosureHrsIndex) * DecArcAvgForwardSpeed
                Case 3
                    ArcRadius = ClosureHrsIndex * DecArcAvgForwardSpeed
                Case 4
                    ArcRadius = FloodTime * DecArcAvgForwardSpeed
            End Select
        Else
            NumLines = NumberDecArcs
            ArcRadius = ClearanceTime * DecArcAvgForwardSpeed

        End If
        ' Keeps the arc from collapsing to a point when the hours or the speed are zero.
        If ArcRadius < 1 Then ArcRadius = 1
        GetLonLatRatio(DecArcTempLat)
        Dim StretchStep As Single
        ' The longitude stretch is 1 due north and south and rises in nine equal steps to 1 /
        ' LonToLatRatio due east and west. With a ratio of 0.8 the step is about 0.028 and the
        ' east and west values are 1.25.
        StretchStep = (1 / LonToLatRatio - 1) / 9  '1/ LonToLatRatio = lon degrees for 1 lat degree
        multiplier(0) = 1 : multiplier(36) = 1 : multiplier(18) = 1 'lets get south and north first
        For FirstTime = 1 To 9
            multiplier(FirstTime) = 1 + (FirstTime * StretchStep)
            multiplier(36 - FirstTime) = 1 + (FirstTime * StretchStep)
            multiplier(18 - FirstTime) = 1 + (FirstTime * StretchStep)
            multiplier(18 + FirstTime) = 1 + (FirstTime * StretchStep)
        Next FirstTime
        For M = 1 To 36
            ' Indices step 10 degrees clockwise from north. Longitude is west positive, so
            ' subtracting the sine moves the first half of the circle east, and a negative result
            ' is held at 0.
            LineStartLon(M) = DecArcTempLon - (Sin(M * 10 * RADIANFACTOR) * (ArcRadius / 60) * multiplier(M))
            If LineStartLon(M) < 0 Then LineStartLon(M) = 0
            LineStartLat(M) = DecArcTempLat + (Cos(M * 10 * RADIANFACTOR) * (ArcRadius / 60))
        Next M
        DecArcComputed = True


        For M = 1 To 36

        Next M


        ' A facility reports one line even though it makes four passes.
        If Not EvacScenario(EvacLocationIndex).Facility Then
            DecArcNumberOfLines = NumLine
        Else
            DecArcNumberOfLines = 1
        End If


        'Set Message to draw on the Dec Arc...first line: location just chosen
        If EvacScenario(EvacLocationIndex).Facility Then
            If FacilityData(FacilityNumber).AffectedType = 2 Then
                DecArcMessage(1) = "FLOOD ARCS (use EYE) for: " & TabLabel & " - Hours: Mobilize " & Str(MobilizeHrsIndex)
                DecArcMessage(1) = DecArcMessage(1) & " Evac" & Str(EvacHrsIndex) & "  Close" & Str(ClosureHrsIndex - FloodTime) & "  Pre-Eye Flood" & Str(FloodTime)
                DecArcMessage(1) = DecArcMessage(1) & " (Avg Speed" & Str(CInt(DecArcAvgForwardSpeed)) & " kt)"
            Else
                DecArcMessage(1) = "WIND ARCS (use 34Kt Ring) for: " & TabLabel & " " & ScenarioShortLabel & " - Hours: Mobilize" & Str(MobilizeHrsIndex)
                DecArcMessage(1) = DecArcMessage(1) & "  Evac" & Str(EvacHrsIndex) & "  Close" & Str(ClosureHrsIndex - If(FacilityData(FacilityNumber).AffectedType = 1, FloodTime, 0)) & " Elevation Adjust" & Str(FloodTime)
                DecArcMessage(1) = DecArcMessage(1) & " (Avg Speed" & Str(CInt(DecArcAvgForwardSpeed)) & " kt)"
            End If
        Else
            '"Evac Clearance Time = 14 hrs & Avg Forward Speed = 16 kts." 
            TmpStr = ""
            ' Only passes 1 to 3 set a message, and only they get a letter, so any further arc
            ' gets an empty label.
            Select Case NumLine
                Case 1
                    ' The letter prefix appears only when more than one arc is drawn.
                    If NumberDecArcs > 1 Then TmpStr = "(A) " Else TmpStr = ""
                    DecArcMessage(1) = TmpStr & "Decision Arc for: " & TabLabel & " (" & ScenarioShortLabel & ") - Evac Clearance Time " & Str(ClearanceTime)
                    DecArcMessage(1) = DecArcMessage(1) & " hours.. and Average Forward Speed of Storm " & Str(CInt(DecArcAvgForwardSpeed)) & " kts."

                Case 2
                    TmpStr = "(B) "
                    DecArcMessage(2) = TmpStr & "Decision Arc for: " & TabLabel & " (" & ScenarioShortLabel & ") - Evac Clearance Time " & Str(ClearanceTime)
                    DecArcMessage(2) = DecArcMessage(2) & " hours.. and Average Forward Speed of Storm " & Str(CInt(DecArcAvgForwardSpeed)) & " kts."

                Case 3
                    TmpStr = "(C) "
                    DecArcMessage(3) = TmpStr & "Decision Arc for: " & TabLabel & " (" & ScenarioShortLabel & ") - Evac Clearance Time " & Str(ClearanceTime)
                    DecArcMessage(3) = DecArcMessage(3) & " hours.. and Average Forward Speed of Storm " & Str(CInt(DecArcAvgForwardSpeed)) & " kts."

            End Select
        End If

        'Short label for each dec arc

        TmpStr = ""
        If EvacScenario(EvacLocationIndex).Facility Then
            Select Case NumLine
                Case 1
                    If MobilizeHrsIndex > 0 Then TmpStr = "Mob"
                Case 2
                    If EvacHrsIndex > 0 Then TmpStr = "Evac"
                Case 3
                    If ClosureHrsIndex > 0 Then TmpStr = "Closure"
                Case 4
                    If FloodTime > 0 Then TmpStr = "Flood"
            End Select
        Else
            If NumberDecArcs > 1 Then
                Select Case NumLine
                    Case 1
                        TmpStr = "A"
                    Case 2
                        TmpStr = "B"
                    Case 3
                        TmpStr = "C"
                End Select
            End If
        End If

        DottedPen = New Pen(Color.Black, 2)
        FontX = New Font("Arial", 10, FontStyle.Regular)

        ' The label sits at index 18, the south end of the arc. The longitude is negated for the
        ' map, which reads east as positive.
        Call TextLabelHere(-LineStartLon(18), LineStartLat(18), TmpStr, 0, 0, 250, 0, Color.Black, False, DottedPen, FontX, "none", 1)

        If NumLine < NumLines Then GoTo NextArc

        If DisplayTideNote Then DoTidalNote()

        LabelsWanted.DecisionArcLegend = True

        DoDecisionArcLegend()


    End Sub

#End Region

#Region "Exercise Overlays"


    Public Sub DoExerFcstPlot(ByVal Lat As Single, ByVal Lon As Single, ByVal Advy As Short)

        'DESCRIPTION:
        'This is here so that an exercise can show covering the observed "Best Track"
        ' The forecast point carries its advisory number as a label, as the advisory overlays do.
        ' West longitudes are negated for the map, as in the wizard's own drawing.
        DrawLabel(-Abs(Lon), Lat, Advy, "ExerFcst")
    End Sub

    ''' <summary>
    ''' Puts a text at a map point on the overlay of DrawLine, in the layer named. A text drawn
    ''' again at the same point is kept once.
    ''' </summary>
    Public Sub DrawLabel(ByVal X As Single, ByVal Y As Single, ByVal ThisText As String, ByVal LayerName As String)
        Dim labelKey As String = ThisText & " " & Y & " " & X
        Dim linesOverlay As LayerOverlay = MapLinesOverlay()
        If Not linesOverlay.Layers.Contains(LayerName) Then
            Dim labelLayer As New InMemoryFeatureLayer
            labelLayer.Name = LayerName
            labelLayer.Open()
            labelLayer.Columns.Add(New FeatureSourceColumn("label"))
            labelLayer.Close()
            labelLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle = New TextStyle("label", New GeoFont("Arial", 7, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.StandardColors.Black))
            labelLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            linesOverlay.Layers.Add(LayerName, labelLayer)
        End If
        With CType(linesOverlay.Layers(LayerName), InMemoryFeatureLayer).InternalFeatures
            If Not .Contains(labelKey) Then
                .Add(labelKey, New Feature(New PointShape(X, Y)))
                .Item(labelKey).ColumnValues("label") = ThisText
            End If
        End With
    End Sub

    Public Sub DoExerPlotLine(ByVal Lon1 As Single, ByVal Lat1 As Single, ByVal Lon2 As Single, ByVal Lat2 As Single, ByVal ThisColor As Color)

        'DESCRIPTION:
        'This is here so that an exercise can show covering the observed "Best Track"
        ' West longitudes are negated for the map, as in the wizard's own drawing.
        DrawLine(-Abs(Lon1), Lat1, -Abs(Lon2), Lat2, 1, ThisColor)
    End Sub

#End Region


End Module
