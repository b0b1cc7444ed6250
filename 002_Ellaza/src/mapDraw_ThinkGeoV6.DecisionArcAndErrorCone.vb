' Draws decision arcs and forecast error cones as ThinkGeo map overlays for the storm rendering
' interface. ShowDecisionArc finds the county edge point nearest the first forecast position. It
' then steps the hourly forecast until the 34-knot wind extent reaches that point, averages the
' storm speed over those hours, and turns evacuation or facility hour counts into arc radii. Each
' arc becomes a 36-point polygon, a centre dot and a label, all in one overlay. ShowErrorCone
' turns the advisory's two boundary point lists into polygon layers and reuses an overlay already
' built under the same name. Both routines read and write shared fields of the partial class, such
' as the scenario tables, message arrays and the map's overlay collection, and the interface
' methods at the end forward to them.
Imports ThinkGeo.MapSuite.Core
Imports MapSuiteCore = ThinkGeo.MapSuite.Core
Imports System.Drawing.Imaging
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports RotationMode = ThinkGeo.MapSuite.Core.RotationMode
Imports DesktopEdition = ThinkGeo.MapSuite.DesktopEdition

Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper
    Implements IDisposable

#Region "Storm variables"

#End Region

#Region "Error and Dec Arcs..."

    ''' <summary>
    ''' Each pass of the Do loop below draws one arc into a single overlay keyed by storm, advisory
    ''' and chosen evacuation location. The loop repeats until DecArcNum reaches the arc count set
    ''' for a facility or a county.
    ''' </summary>
    Protected Sub ShowDecisionArc(ByVal theAdvisory As Advisory)
        ' Static, so the arc centre (the nearest county edge point) survives between calls. It is
        ' rewritten whenever a nearer point is found in the edge search.
        Static GcLon, GcLat As Single
        Dim CntyLat, CntyLon, Dist, AngleFromCenter, CenDirectHitLat, LatDiffNM, LonDiffNM As Single
        Dim BearingQuadrant, CosBearing As Single
        Dim EdgeCoordsNum As Short
        Dim AngleNumber, NextAngle, JLat As Short
        Dim CurrentTotMiles As Short
        Dim StormMiles, BigTotalMiles As Integer
        Dim ResponseIndex, OccupancyIndex, CategoryIndex As Short
        Dim AngleNum34Kt, Storm34KtExtent As Short
        Dim FloodHours As Short
        Dim Bearing_Storm_to_EvacLocation, MobilizeTime, EvacTime, CloseTime As Short
        Dim ClosestEdgeCoordsNum As Short
        Dim DecArcSpeedSum As Short
        Dim tmpString, TotalMessage As String
        Static ThisScenario As String
        Dim Dist_EEC_To_CenDirectHitLatLon_NM As Single
        Dim AzimuthArray(36) As Single
        Dim ColorPen As System.Drawing.Pen
        Dim DecArcNum, EvacIndex, EveryOtherDecArc, NumDecArcsToDo As Short
        Dim TextLayer, StormErrorConelayer As InMemoryFeatureLayer
        ' Kept across calls, so that when DecArcLocked is set the previously averaged speed is
        ' reused instead of being recomputed from the new forecast.
        Static SavedDecArcSpeed As Single
        Dim TextFont As System.Drawing.Font
        Dim CircleArc As EllipseShape
        Dim myLayerOverlay As DesktopEdition.LayerOverlay
        Dim overlayName As String
        Static DAlocation As String
        Static ClearanceHours As Integer
        Dim CEFnum, AzimuthArrayCEF, AnglePos As Short
        Dim CollinearDist, CollinearAngle As Short
        Dim StretchLatBy As Single

        Dim IsWindZone, IsFacility As Boolean

        ' Arc vertices for indices 1 to 36, 10 degrees apart; index 0 is unused. Longitudes are
        ' held as positive numbers and negated when handed to the map.
        Static Lon(36) As Single
        Static Lat(36) As Single

        ' New code to create a Dec Arc layer name for the overlay
        overlayName = theAdvisory.Storm.Name & "_" & theAdvisory.AdvisoryNumber & "_DecisionArc_" & ChosenEvacLocation
        ' Removing the old overlay first means each call rebuilds the arcs for this location
        ' rather than stacking them on a previous drawing.
        If Map.Overlays.Contains(overlayName) Then
            RemoveExistingMapLayer(overlayName)
        End If

        If ProgramHasTides Then ComputeDirectHitTimes()

        DecArcNum = 0
        Do
            ' The first assignment is immediately replaced, so the arcs are always drawn for
            ' ChosenEvacLocation.
            EvacIndex = DecArcEvacLocation(1)
            EvacIndex = ChosenEvacLocation

            ClosestEdgeCoordsNum = -1
            ' Matching uses the state abbreviation plus the county name, compared
            ' case-insensitively after trimming trailing spaces. Only the first match is used;
            ' with no match the routine returns without drawing anything.
            For EdgeCoordsNum = 0 To NumCountiesWithWindsComputed - 1

                If State(EdgeCoordsArray(EdgeCoordsNum).StateNumber).Abbrev = EvacScenario(EvacIndex).StateAbbrev AndAlso UCase(RTrim(EdgeCoordsArray(EdgeCoordsNum).CountyName)) = UCase(RTrim(EvacScenario(EvacIndex).CountyName)) Then

                    ClosestEdgeCoordsNum = EdgeCoordsNum
                    DAlocation = EvacScenario(EvacIndex).StateAbbrev & " " & RTrim(EvacScenario(EvacIndex).CountyName)
                    ThisScenario = EvacScenario(EvacIndex).ScenarioAbbrev
                    EvacScenario(EvacIndex).EdgeCoordsNumber = EdgeCoordsNum
                    Exit For
                End If
            Next EdgeCoordsNum
            If ClosestEdgeCoordsNum = -1 Then Exit Sub

            DisplayTideNote = False
            If EvacScenario(EvacIndex).HasTideProblem Then DisplayTideNote = True

            Dist_EEC_To_CenDirectHitLatLon_NM = 10000
            ' Tests the five edge points of the county and keeps the one nearest the first
            ' forecast position as the arc centre, together with its distance and 10-degree
            ' direction bucket.
            For JLat = 0 To 4
                CntyLat = EdgeCoordsArray(ClosestEdgeCoordsNum).Lat(JLat)
                CntyLon = EdgeCoordsArray(ClosestEdgeCoordsNum).Lon(JLat)
                LatDiffNM = CntyLat - FcstLat(0)
                LonDiffNM = CntyLon - FcstLon(0)
                CenDirectHitLat = (FcstLat(0) + CntyLat) / 2
                GetLonLatRatio(CenDirectHitLat)
                If LonDiffNM = 0 Then LonDiffNM = 0.1
                If LonDiffNM < 0 Then Bearing_Storm_to_EvacLocation = 270 Else Bearing_Storm_to_EvacLocation = 90
                ' Turns the direction into a bucket from 1 to 36 in 10-degree steps, shifted by 18
                ' buckets and wrapped. Example: LatDiff 0 and LonDiff -1 give 270 + 0 = 270, then
                ' CInt(27) = 27, then 27 + 18 = 45, wrapped to 9.
                AngleFromCenter = Bearing_Storm_to_EvacLocation + (System.Math.Atan(LatDiffNM / LonDiffNM) * 180 / PI)
                AngleFromCenter = CInt(AngleFromCenter / 10)  ' to see what number set this angle is in
                AngleFromCenter = AngleFromCenter + 18  '* five less than the actual 180 degree difference, in other words to match the arc angles (CirX's)
                If AngleFromCenter > 36 Then AngleFromCenter = AngleFromCenter - 36

                LatDiffNM = System.Math.Abs(FcstLat(0) - CntyLat)
                ' The longitude difference is scaled by LonToLatRatio, read after GetLonLatRatio
                ' is called with the midpoint latitude, so both legs are compared in the same
                ' units.
                LonDiffNM = System.Math.Abs(FcstLon(0) - CntyLon) * LonToLatRatio
                ' A zero here would divide by zero in the atan ratio. The tiny value instead
                ' pushes the angle to nearly 90 degrees, so Dist comes out close to the latitude
                ' difference.
                If LonDiffNM = 0 Then LonDiffNM = 0.0001
                ' Dist is the hypotenuse: LonDiff divided by the cosine of the angle. Example:
                ' LatDiff 3 and LonDiff 4 give atan(0.75), a cosine of 0.8, and Dist 4 / 0.8 = 5
                ' degrees.
                BearingQuadrant = System.Math.Atan(LatDiffNM / LonDiffNM) ' 2nd and 4th Quadrant angles will be reciprocals of this, ie difference from 180 degrees (or pi radians)
                CosBearing = System.Math.Cos(BearingQuadrant)
                Dist = LonDiffNM / CosBearing

                If Dist < Dist_EEC_To_CenDirectHitLatLon_NM Then
                    Dist_EEC_To_CenDirectHitLatLon_NM = Dist
                    GcLat = EdgeCoordsArray(ClosestEdgeCoordsNum).Lat(JLat)
                    GcLon = EdgeCoordsArray(ClosestEdgeCoordsNum).Lon(JLat)

                    ' One degree of latitude is 60 nautical miles, so a 5-degree distance becomes
                    ' 300.
                    CollinearDist = CShort(Dist_EEC_To_CenDirectHitLatLon_NM * 60) ' convert to miles
                    CollinearAngle = AngleFromCenter
                End If
            Next JLat

            ' Scenario values are 1-based, so they are shifted to 0-based table indexes. Zero or
            ' negative values are clamped to the first entry.
            ResponseIndex = EvacScenario(EvacIndex).Response - 1
            If ResponseIndex < 0 Then ResponseIndex = 0
            OccupancyIndex = EvacScenario(EvacIndex).Occupancy - 1
            If OccupancyIndex < 0 Then OccupancyIndex = 0
            CategoryIndex = EvacScenario(EvacIndex).UserSSCat - 1
            If CategoryIndex < 0 Then CategoryIndex = 0

            IsFacility = EvacScenario(EvacIndex).Facility
            If IsFacility = True Then
                CEFnum = EvacScenario(EvacIndex).FacilityNumber
                ' Adding 0.01 before CShort keeps exact halves away from the round-to-even rule
                ' CShort uses, so 2.5 hours becomes 3 rather than 2.
                MobilizeTime = CShort(FacilityData(CEFnum).MobilizeTime(CategoryIndex) + 0.01)
                ' With the buffer on, the buffer hours are added to the rounded mobilisation time,
                ' replacing the value just computed.
                If UseEvacBuffer Then MobilizeTime = CShort(CInt(FacilityData(CEFnum).MobilizeTime(CategoryIndex) + 0.01) + EvacScenario(EvacIndex).BufferHrs)
                EvacTime = CShort(FacilityData(CEFnum).EvacTime(ResponseIndex, OccupancyIndex, CategoryIndex) + 0.01)
                CloseTime = CShort(FacilityData(CEFnum).CloseTime(CategoryIndex) + 0.01)

                ' The bearing used for the flood-hours lookup runs from the storm's current
                ' position to this fixed coordinate pair, not to the county edge point found
                ' above.
                CntyLat = 40.65
                CntyLon = 74.0#

                LatDiffNM = CntyLat - theAdvisory.CurrentLocation.Lat
                LonDiffNM = CntyLon - theAdvisory.CurrentLocation.Lon
                If LonDiffNM >= 0 Then Bearing_Storm_to_EvacLocation = 270 Else Bearing_Storm_to_EvacLocation = 90
                If LonDiffNM = 0 Then LonDiffNM = 0.1
                AngleFromCenter = Bearing_Storm_to_EvacLocation + (System.Math.Atan(LatDiffNM / LonDiffNM) * 180 / 3.1416)
                ' Int floors the angle to a 10-degree step; after adding 180 and wrapping,
                ' AzimuthArrayCEF is a multiple of 10 between 10 and 360. Example: 300 degrees
                ' gives 30, then 300, then 480, wrapped to 120, which selects AnglePos 1.
                AngleFromCenter = Int(AngleFromCenter / 10)
                AzimuthArrayCEF = CInt(AngleFromCenter) * 10

                AzimuthArrayCEF = AzimuthArrayCEF + 180
                If AzimuthArrayCEF > 360 Then AzimuthArrayCEF = AzimuthArrayCEF - 360

                ' Groups the direction into six sectors that index the first dimension of
                ' FloodHrsBefore. Because the values are multiples of 10, the gaps between the
                ' Case ranges are never hit.
                Select Case AzimuthArrayCEF
                    Case 0 To 110
                        AnglePos = 0
                    Case 120 To 140
                        AnglePos = 1
                    Case 150 To 160
                        AnglePos = 2
                    Case 170 To 190
                        AnglePos = 3
                    Case 200 To 210
                        AnglePos = 4
                    Case 220 To 360
                        AnglePos = 5
                End Select
                FloodHours = CShort(FacilityData(CEFnum).FloodHrsBefore(AnglePos, CategoryIndex) + 0.01)
                ' For affected types 1 and 2 the flood hours are added to the closure time. The
                ' messages below subtract them again for display.
                IsWindZone = FacilityData(CEFnum).AffectedType = 2 OrElse FacilityData(CEFnum).AffectedType = 1
                If IsWindZone Then CloseTime = CShort(CloseTime + FloodHours)
            Else
                ' Counties use a single clearance time, rounded the same way as the facility
                ' hours.
                ClearanceHours = CInt(EvacScenario(EvacIndex).ClrTime(ResponseIndex, OccupancyIndex, CategoryIndex) + 0.01)
                If UseEvacBuffer Then ClearanceHours = CInt(EvacScenario(EvacIndex).ClrTime(ResponseIndex, OccupancyIndex, CategoryIndex) + 0.01) + EvacScenario(EvacIndex).BufferHrs

            End If

            ' Steps the forecast hour by hour, adding the track miles so far to the 34-knot extent
            ' in the county's direction bucket. The first hour where this reaches the county
            ' distance is stored as ArriveHr34Kt. If none of the 72 hours reaches it, JLat ends at
            ' 73.
            CurrentTotMiles = 0
            JLat = 1
            Do
                CurrentTotMiles = CurrentTotMiles + StormSpeed(JLat)
                AngleNum34Kt = Fcst34Kt(JLat, CollinearAngle)
                Storm34KtExtent = AngleNum34Kt
                StormMiles = CurrentTotMiles + Storm34KtExtent
                ' The remaining gap is recorded for each hour and goes to zero or below at the
                ' arrival hour.
                If EvacIndex = ChosenEvacLocation Then DirectDistanceTo34Kt(JLat) = CollinearDist - StormMiles
                If StormMiles >= CollinearDist Then
                    EvacScenario(EvacIndex).ArriveHr34Kt = JLat
                    Exit Do
                End If
                JLat = JLat + 1
            Loop Until JLat > 72

            ' When arcs are locked and a speed was already saved, the previous average is kept;
            ' otherwise a new one is computed.
            If Not (DecArcLocked And SavedDecArcSpeed > 0) Then

                ' Caps the averaging window at 72 hours when the wind extent never arrived.
                If JLat > 72 Then
                    JLat = 72
                    NumDecArcsToDo = 72
                Else
                    NumDecArcsToDo = JLat ' JLat is where the 34Kt extent hits the evac location
                End If
                If NumDecArcsToDo < 1 Then NumDecArcsToDo = 1

                ' Will be making the dec arcs only for the time when the storm is more than tropical storm force away from the evac location
                BigTotalMiles = 0
                For EveryOtherDecArc = 1 To NumDecArcsToDo ' was 24, from ArriveHr34kt
                    BigTotalMiles = BigTotalMiles + StormSpeed(EveryOtherDecArc)
                Next EveryOtherDecArc

                ' Average hourly speed over the hours before arrival. Example: speeds of 10, 12
                ' and 14 with arrival at hour 3 give 36 / 3 = 12. A custom speed, when switched
                ' on, replaces the average, while DefaultDecArcSpeed still holds the computed one.
                SavedDecArcSpeed = (CInt(BigTotalMiles) / NumDecArcsToDo)
                DefaultDecArcSpeed = CInt(SavedDecArcSpeed)
                If DecArcCustomSpeedOn = True Then SavedDecArcSpeed = DecArcCustomSpeed
            End If

            DecArcNum = DecArcNum + 1

            If EvacScenario(EvacIndex).Facility Then
                ' EveryOtherDecArc is reused here as the number of arcs to draw. Facilities get
                ' four arcs whatever their type.
                If FacilityData(CEFnum).AffectedType = 2 Then EveryOtherDecArc = 4 Else EveryOtherDecArc = 4
                Select Case DecArcNum
                    Case 1
                        ' Each facility arc radius is hours times speed. The radius shrinks from
                        ' mobilise plus evacuate plus close, to evacuate plus close, to close, to
                        ' flood hours. Example: 6, 12 and 8 hours at 12 kt give 312 nautical miles
                        ' for the first arc.
                        DecArcSpeedSum = CShort(((MobilizeTime + EvacTime) + CloseTime) * SavedDecArcSpeed)
                    Case 2
                        DecArcSpeedSum = CShort((EvacTime + CloseTime) * SavedDecArcSpeed)
                    Case 3
                        DecArcSpeedSum = CShort(CloseTime * SavedDecArcSpeed)
                    Case 4
                        DecArcSpeedSum = CShort(FloodHours * SavedDecArcSpeed)
                End Select
            Else
                ' Counties draw NumberDecArcs arcs, each with a radius of clearance hours times
                ' average speed.
                EveryOtherDecArc = NumberDecArcs
                'Code to take out the part that defined the last dec arc so it is the clear time
                DecArcSpeedSum = CShort(ClearanceHours * SavedDecArcSpeed)
            End If

            ' A floor of 1 mile keeps the polygon from collapsing to a point when the hours or the
            ' speed are zero.
            If DecArcSpeedSum < 1 Then DecArcSpeedSum = 1

            ' Now compute the latitude/longitude coordinate values for each point on the error cone and display it...
            GetLonLatRatio(GcLat)
            ' Longitude offsets are stretched by a factor that rises linearly from 1 at north and
            ' south (indices 0, 18 and 36) to 1 / LonToLatRatio at indices 9 and 27. Example: a
            ' ratio of 0.8 gives StretchLatBy = 0.25 / 9 and a factor of 1.25 at index 9.
            StretchLatBy = ((1 / LonToLatRatio) - 1) / 9
            AzimuthArray(0) = 1.0
            AzimuthArray(36) = 1.0
            AzimuthArray(18) = 1.0
            NextAngle = 1
            Do
                AzimuthArray(NextAngle) = 1 + (NextAngle * StretchLatBy)
                AzimuthArray(36 - NextAngle) = 1 + (NextAngle * StretchLatBy)
                AzimuthArray(18 - NextAngle) = 1 + (NextAngle * StretchLatBy)
                AzimuthArray(18 + NextAngle) = 1 + (NextAngle * StretchLatBy)
                NextAngle = NextAngle + 1
            Loop Until NextAngle > 9 ' from 10 to 36 by ten degrees


            For AngleNumber = 1 To 36
                ' Index 36 is due north, and the radius in miles is divided by 60 to get degrees.
                ' Subtracting the sine puts index 9 east of the centre once longitudes are negated
                ' for the map. Negative results are clamped to 0.
                Lon(AngleNumber) = CSng(GcLon - (System.Math.Sin(AngleNumber * 10 * RADIANFACTOR) * (DecArcSpeedSum / 60) * AzimuthArray(AngleNumber)))
                If Lon(AngleNumber) < 0 Then Lon(AngleNumber) = 0
                Lat(AngleNumber) = CSng(GcLat + (System.Math.Cos(AngleNumber * 10 * RADIANFACTOR) * (DecArcSpeedSum / 60)))
            Next AngleNumber

            ' Added to inform that at least one error cone has been computed.. and must be displayed based on the main screen
            DecArcComputed = True

            ' After the first pass the overlay already exists, so later arcs are added to it
            ' rather than to a new overlay.
            If Map.Overlays.Contains(overlayName) Then
                myLayerOverlay = CType(Map.Overlays(overlayName), DesktopEdition.LayerOverlay)
            Else
                myLayerOverlay = New DesktopEdition.LayerOverlay
            End If
            TextLayer = New InMemoryFeatureLayer
            myLayerOverlay.Name = overlayName

            ' This routine plots the dot for DirectHit

            TextLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = GeoColor.SimpleColors.White
            TextLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.SimpleColors.Black
            TextLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Width = 1.0F
            TextLayer.Transparency = 200

            TextLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ThinkGeo.MapSuite.Core.ApplyUntilZoomLevel.Level20

            ' Marks the arc centre with a small ellipse whose radius is in map units, with the
            ' longitude negated for the map.
            CircleArc = New EllipseShape(New PointShape(-GcLon, GcLat), 0.075)
            TextLayer.InternalFeatures.Add(New MapSuiteCore.Feature(CircleArc))
            myLayerOverlay.Layers.Add(TextLayer)

            ' Now place the circles
            Dim pointCollection As New LatLonPointCollection

            For AngleNumber = 1 To 36
                ' LatLonPoint takes latitude first. The 36 vertices become the ring of a WKT
                ' polygon.
                pointCollection.Add(New LatLonPoint(Lat(AngleNumber), -Lon(AngleNumber)))
            Next AngleNumber

            Dim pointCollectionAsWkt As String = LatLonPointsAsWellKnownData(pointCollection, False)
            Dim wktString As String = "POLYGON((" & pointCollectionAsWkt & "))"
            ' Each arc gets a new layer, so the fixed feature key ErrorCone is reused without
            ' clashing.
            StormErrorConelayer = New InMemoryFeatureLayer
            StormErrorConelayer.InternalFeatures.Add("ErrorCone", New MapSuiteCore.Feature(BaseShape.CreateShapeFromWellKnownData(wktString)))
            StormErrorConelayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.SimpleColors.Black
            StormErrorConelayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Width = 1.0F
            StormErrorConelayer.Transparency = 200
            StormErrorConelayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ThinkGeo.MapSuite.Core.ApplyUntilZoomLevel.Level20

            myLayerOverlay.Layers.Add(StormErrorConelayer)

            ' end of creating the error cone mult-polygon

            If Not Map.Overlays.Contains(overlayName) Then Map.Overlays.Add(overlayName, myLayerOverlay)

            ' Counties report one legend line per arc drawn; facilities put everything on one
            ' line.
            If Not EvacScenario(EvacIndex).Facility Then DecArcNumberOfLines = DecArcNum Else DecArcNumberOfLines = 1

            ' Time to do the labels
            If EvacScenario(EvacIndex).Facility Then
                ' The closure hours shown subtract the flood hours that were added to CloseTime
                ' for affected types 1 and 2. Type 2 is worded as flood arcs; the other types are
                ' worded as wind arcs.
                If FacilityData(CEFnum).AffectedType = 2 Then
                    DecArcMessage(1) = "FLOOD ARCS (use EYE) for: " & DAlocation & " - Hours: Mobilize " & Str(MobilizeTime)
                    DecArcMessage(1) &= " Evac" & Str(EvacTime) & "  Close" & Str(CloseTime - FloodHours) & "  Pre-Eye Flood" & Str(FloodHours)
                    DecArcMessage(1) &= " (Avg Speed" & Str(CInt(SavedDecArcSpeed)) & " kt)"
                Else
                    DecArcMessage(1) = "WIND ARCS (use 34Kt Ring) for: " & DAlocation & " " & ThisScenario & " - Hours: Mobilize" & Str(MobilizeTime)
                    DecArcMessage(1) &= "  Evac" & Str(EvacTime) & "  Close" & Str(CloseTime - If(IsWindZone, FloodHours, 0S)) & " Elevation Adjust" & Str(FloodHours)
                    DecArcMessage(1) &= " (Avg Speed" & Str(CInt(SavedDecArcSpeed)) & " kt)"
                End If
            Else
                ' The legend fields keep the latest location, clearance time and rounded speed.
                ' The letter prefix appears only when more than one arc is drawn.
                TotalMessage = ""
                ' this is added so the label legend display will use the proper location name
                _daLocation = DAlocation & " (" & ThisScenario & ")"
                _daTime = ClearanceHours
                _daSpeed = CInt(SavedDecArcSpeed)
                Select Case DecArcNum
                    Case 1
                        If EveryOtherDecArc > 1 Then TotalMessage = "(A) " Else TotalMessage = ""
                        DecArcMessage(1) = TotalMessage & "Decision Arc for: " & DAlocation & " (" & ThisScenario & ") - Evac Clearance Time " & Str(ClearanceHours) & " hours.. and Average Forward Speed of Storm " & Str(CInt(SavedDecArcSpeed)) & " kts."
                    Case 2
                        TotalMessage = "(B) "
                        DecArcMessage(2) = TotalMessage & "Decision Arc for: " & DAlocation & " (" & ThisScenario & ") - Evac Clearance Time " & Str(ClearanceHours) & " hours.. and Average Forward Speed of Storm " & Str(CInt(SavedDecArcSpeed)) & " kts."
                    Case 3
                        TotalMessage = "(C) "
                        DecArcMessage(3) = TotalMessage & "Decision Arc for: " & DAlocation & " (" & ThisScenario & ") - Evac Clearance Time " & Str(ClearanceHours) & " hours.. and Average Forward Speed of Storm " & Str(CInt(SavedDecArcSpeed)) & " kts."
                End Select
            End If

            tmpString = ""
            ' Facility arcs are labelled with their time band, and the label stays empty when that
            ' band's hour count is zero. County arcs are lettered only when more than one is
            ' drawn.
            If EvacScenario(EvacIndex).Facility Then ' facitilies get the label of mob, evac, close
                Select Case DecArcNum
                    Case 1
                        If MobilizeTime > 0 Then tmpString = "Mob"
                    Case 2
                        If EvacTime > 0 Then tmpString = "Evac"
                    Case 3
                        If CloseTime > 0 Then tmpString = "Closure"
                    Case 4
                        If FloodHours > 0 Then tmpString = "Flood"
                End Select
            Else ' counties get a lable of A, B, or C
                If EveryOtherDecArc > 1 Then
                    Select Case DecArcNum
                        Case 1
                            tmpString = "A"
                        Case 2
                            tmpString = "B"
                        Case 3
                            tmpString = "C"
                    End Select
                End If
            End If

            ColorPen = New System.Drawing.Pen(System.Drawing.Color.Black, 2)
            TextFont = New Font("Arial", 10, FontStyle.Regular)
            ' The label sits at vertex 18, the southernmost point of the arc.
            TextLabelHere(-Lon(18), Lat(18), tmpString, 0.0, 0.0, 250, 0.0, System.Drawing.Color.Black, _
                                 False, ColorPen, TextFont, "none", 1)

            ' Repeats the whole pass, including the county search and the speed average, until the
            ' arc count is reached. Only then is the tide note drawn and the legend flag set.
            If DecArcNum < EveryOtherDecArc Then Continue Do

            If DisplayTideNote Then DoTidalNote()
            LabelsWanted.DecisionArcLegend = True
            Exit Do
        Loop

    End Sub
    ''' <summary>
    ''' Interface entry point that forwards to the protected routine.
    ''' </summary>
    Private Sub IStormRenderHelper_ShowDecisionArc(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowDecisionArc
        Me.ShowDecisionArc(theAdvisory)
    End Sub

    ''' <summary>
    ''' Builds the error cone overlay once per storm, advisory and alternate-track choice. A
    ''' directHit track also keys on SelectedCounty, so each county gets its own overlay.
    ''' </summary>
    Protected Sub ShowErrorCone(ByVal theAdvisory As Advisory)
        Dim overlayName As String
        Dim StormErrorConeEXTlayer, StormErrorConelayer As InMemoryFeatureLayer
        Dim myLayerOverlay As DesktopEdition.LayerOverlay
        Dim pointCollectionAsWkt, wktString As String

        overlayName = theAdvisory.Storm.Name & "_" & theAdvisory.AdvisoryNumber & "_ErrorCone"

        Select Case AlternateTrackSelection
            Case AlternateTrack.directHit
                overlayName = overlayName & "_directHit_" & SelectedCounty.ToString
            Case AlternateTrack.Left
                overlayName = overlayName & "_left"
            Case AlternateTrack.Right
                overlayName = overlayName & "_right"
        End Select

        ' An overlay built earlier is reused: it is moved to index 4 of the overlay collection and
        ' shown, without being rebuilt from the advisory.
        If Map.Overlays.Contains(overlayName) Then
            Map.Overlays.MoveTo(overlayName, 4)
            Map.Overlays(overlayName).IsVisible = True
            Exit Sub
        End If
        myLayerOverlay = New DesktopEdition.LayerOverlay
        StormErrorConelayer = New InMemoryFeatureLayer()
        StormErrorConeEXTlayer = New InMemoryFeatureLayer()

        ' The extended boundary is drawn as an outline-only layer, and only when its point list
        ' yields non-empty WKT.
        pointCollectionAsWkt = LatLonPointsAsWellKnownData(theAdvisory.BoundryArrayExt, False)
        wktString = "POLYGON((" + pointCollectionAsWkt + "))"
        If pointCollectionAsWkt.Length > 0 Then
            StormErrorConeEXTlayer.InternalFeatures.Add("ErrorConeEXT", New MapSuiteCore.Feature(BaseShape.CreateShapeFromWellKnownData(wktString)))
            StormErrorConeEXTlayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
            StormErrorConeEXTlayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ThinkGeo.MapSuite.Core.ApplyUntilZoomLevel.Level20
            StormErrorConeEXTlayer.Transparency = 200

            myLayerOverlay.Layers.Add(StormErrorConeEXTlayer)
        End If

        ' The main boundary gets the ERROR_CONE_COLOR fill and is drawn under the same non-empty
        ' condition.
        pointCollectionAsWkt = LatLonPointsAsWellKnownData(theAdvisory.BoundryArray, False)
        wktString = "POLYGON((" + pointCollectionAsWkt + "))"
        If pointCollectionAsWkt.Length > 0 Then
            StormErrorConelayer.InternalFeatures.Add("ErrorCone", New MapSuiteCore.Feature(BaseShape.CreateShapeFromWellKnownData(wktString)))

            StormErrorConelayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = ERROR_CONE_COLOR
            StormErrorConelayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
            StormErrorConelayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ThinkGeo.MapSuite.Core.ApplyUntilZoomLevel.Level20
            StormErrorConelayer.Transparency = 200

            myLayerOverlay.Layers.Add(StormErrorConelayer)
        End If

        ' When both point lists are empty no overlay is added, so the next call tries to build it
        ' again.
        If myLayerOverlay.Layers.Count > 0 Then
            myLayerOverlay.Name = overlayName
            Map.Overlays.Add(overlayName, myLayerOverlay)
        End If

    End Sub
    ''' <summary>
    ''' Interface entry point that forwards to the protected routine.
    ''' </summary>
    Private Sub IStormRenderHelper_ShowErrorCone(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowErrorCone
        Me.ShowErrorCone(theAdvisory)
    End Sub

#End Region

End Class
