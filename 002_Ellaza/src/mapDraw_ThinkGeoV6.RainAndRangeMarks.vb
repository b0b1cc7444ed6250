' Draws two kinds of storm overlays on a ThinkGeo desktop map: daily rain polygons tinted by
' rainfall amount, and concentric range rings with distance labels around a chosen center. Both
' routines build a LayerOverlay out of InMemoryFeatureLayers whose shapes come from
' well-known-text polygons made by LatLonPointsAsWellKnownData. Each overlay is stored in
' Map.Overlays under a string key, and later calls use that key to find, reuse or remove it. Rain
' overlays are kept per day and per current/archive prefix and are reused when present. Range
' marks are rebuilt from scratch on every call. The two interface methods only forward to the
' protected routines.
Imports useful
Imports Ellaza.A_PublicSubs
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper
    Implements IDisposable


    ''' <summary>
    ''' Overlay keys are the prefix plus the display day's text, so each day keeps its own cached
    ''' overlay. When that key already exists, the overlay is only made visible and moved rather
    ''' than redrawn.
    ''' </summary>
    Protected Sub ShowRain(ByVal theRain As Rain, ByVal current As Boolean, ByVal refresh As Boolean)
        Dim layerPrefix As String = "_Rain_Day_"
        Dim overLayName As String

        ' Archive and current overlays get different keys, so both sets can sit in Map.Overlays at
        ' the same time.
        If Not current Then layerPrefix = "_archive" + layerPrefix

        ' This return happens before the refresh removal and before _lastRain is set, so a Nothing
        ' rain leaves the map and the field untouched.
        If theRain Is Nothing Then Exit Sub

        ' Refresh removes all three day overlays for this prefix. The Contains check below then
        ' misses, and the displayed day is rebuilt from theRain; the other days are rebuilt only
        ' when they are next shown.
        If refresh Then
            overLayName = layerPrefix + NHCProduct.RainDay.Day_1.ToString
            If Map.Overlays.Contains(overLayName) Then
                Map.Overlays.Remove(overLayName)
            End If

            overLayName = layerPrefix + NHCProduct.RainDay.Day_2.ToString
            If Map.Overlays.Contains(overLayName) Then
                Map.Overlays.Remove(overLayName)
            End If

            overLayName = layerPrefix + NHCProduct.RainDay.Day_3.ToString
            If Map.Overlays.Contains(overLayName) Then
                Map.Overlays.Remove(overLayName)
            End If
        End If

        ' The refresh block above only finds these overlays if CurrentDisplayDay's text matches
        ' the NHCProduct.RainDay names used there.
        layerPrefix += theRain.CurrentDisplayDay.ToString
        _lastRain = theRain
        If Map.Overlays.Contains(layerPrefix) Then

            Map.Overlays(layerPrefix).IsVisible = True
            ' Index 3 is also where a newly built overlay is inserted, so reused and rebuilt rain
            ' overlays take the same place in the overlay stack.
            Map.Overlays.MoveTo(Map.Overlays(layerPrefix), 3)
            ShowStatesBoarder()
            ShowCountyBoarders()

        Else


            Dim theOverlay As New LayerOverlay
            Dim theFeatureLayer As New ThinkGeo.MapSuite.Core.InMemoryFeatureLayer
            Dim wkOneShape As String

            ' Each rain shape gets its own feature layer because the fill colour is set on the
            ' layer's default area style, not on the feature.
            For Each r As RainShape In theRain.RainShapes(theRain.CurrentDisplayDay)
                wkOneShape = "POLYGON((" + LatLonPointsAsWellKnownData(r.Points, True) + "))"

                theFeatureLayer = New ThinkGeo.MapSuite.Core.InMemoryFeatureLayer

                theFeatureLayer.InternalFeatures.Add("rainPolygon", New Feature(BaseShape.CreateShapeFromWellKnownData(wkOneShape)))

                ' Upper bounds are inclusive and the first match wins. For example, 0.3 fails the
                ' 0.25 test and matches 0.5, giving RAIN_50_COLOR. Zero or negative amounts get
                ' RAIN_01_COLOR, and anything above 8 gets RAIN_900_COLOR.
                Select Case r.RainAmount

                    Case Is <= 0.01D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_01_COLOR

                    Case Is <= 0.1D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_10_COLOR

                    Case Is <= 0.25D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_25_COLOR

                    Case Is <= 0.5D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_50_COLOR

                    Case Is <= 0.75D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_75_COLOR

                    Case Is <= 1D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_100_COLOR

                    Case Is <= 1.25D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_125_COLOR

                    Case Is <= 1.5D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_150_COLOR

                    Case Is <= 1.75D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_175_COLOR

                    Case Is <= 2D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_200_COLOR

                    Case Is <= 2.5D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_250_COLOR

                    Case Is <= 3D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_300_COLOR

                    Case Is <= 4D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_400_COLOR

                    Case Is <= 5D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_500_COLOR

                    Case Is <= 6D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_600_COLOR

                    Case Is <= 7D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_700_COLOR

                    Case Is <= 8D
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_800_COLOR

                    Case Else
                        theFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = RAIN_900_COLOR

                End Select

                ' The ZoomLevel01 style is carried through Level20, so the fill holds at every
                ' zoom level.
                theFeatureLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ThinkGeo.MapSuite.Core.ApplyUntilZoomLevel.Level20
                theFeatureLayer.Transparency = 75
                theFeatureLayer.IsVisible = True
                theOverlay.Layers.Add(theFeatureLayer)
            Next
            theOverlay.Name = layerPrefix
            ' The overlay name and the collection key are the same string, which is what the
            ' Contains lookup uses on later calls.
            Map.Overlays.Insert(3, layerPrefix, theOverlay)
            ShowStatesBoarder()
            ShowCountyBoarders()
        End If
    End Sub

    ''' <summary>
    ''' Interface entry point; it only forwards to ShowRain.
    ''' </summary>
    Private Sub IStormRenderHelper_ShowRain(ByVal theRain As Rain, ByVal current As Boolean, ByVal refresh As Boolean) Implements IStormRenderHelper.ShowRain
        ShowRain(theRain, current, refresh)

    End Sub

    ''' <summary>
    ''' A missing center turns the setting off and returns before RemoveExistingMapLayer runs, so
    ''' any previously drawn rings stay on the map. Otherwise the old "_rangeMarks" overlay is
    ''' removed and every ring is rebuilt.
    ''' </summary>
    Protected Sub ShowRangeMarks(rangeMarkCenter As RangeMark)
        If rangeMarkCenter.Center Is Nothing Then
            MapDisplaySettings.DisplayRangeMarks = False
            Exit Sub
        End If

        Dim layerPrefix As String = "_rangeMarks"

        ' Holds 37 stretch factors for the longitude offset, one per 10-degree bearing step from 0
        ' to 360.
        Dim plines(36) As Single

        RemoveExistingMapLayer(layerPrefix)

        Dim latMid As Single = Math.Abs(rangeMarkCenter.Center.Lat)
        ' The ratio approximates how much shorter a longitude degree is at the center's latitude,
        ' north or south. Latitudes above 50 share 0.69, and anything that matches no band gets 0.99.
        If latMid >= 0 AndAlso latMid <= 15 Then
            LonToLatRatio = 0.99
        ElseIf latMid >= 15.0001 AndAlso latMid <= 20 Then
            LonToLatRatio = 0.975
        ElseIf latMid >= 20.0001 AndAlso latMid <= 25 Then
            LonToLatRatio = 0.95
        ElseIf latMid >= 25.0001 AndAlso latMid <= 30 Then
            LonToLatRatio = 0.92
        ElseIf latMid >= 30.0001 AndAlso latMid <= 35 Then
            LonToLatRatio = 0.88
        ElseIf latMid >= 35.0001 AndAlso latMid <= 40 Then
            LonToLatRatio = 0.83
        ElseIf latMid >= 40.0001 AndAlso latMid <= 45 Then
            LonToLatRatio = 0.77
        ElseIf latMid >= 45.0001 AndAlso latMid <= 50 Then
            LonToLatRatio = 0.69
        ElseIf latMid > 50 Then
            LonToLatRatio = 0.69
        Else
            LonToLatRatio = 0.99
        End If

        ' The factor rises linearly from 1 at north and south to 1/LonToLatRatio at east and west.
        ' For example, a ratio of 0.88 gives inc = (1.1364 - 1) / 9 ≈ 0.01515, so plines(9) and
        ' plines(27) ≈ 1.1364 while plines(0), plines(18) and plines(36) stay 1.
        Dim inc As Single = ((1 / LonToLatRatio) - 1) / 9
        plines(0) = 1
        plines(36) = 1
        plines(18) = 1
        ' Each step i fills the four mirrored bearings at once, so every quadrant ramps the same
        ' way.
        For i = 1 To 9
            plines(i) = 1 + (i * inc)
            plines(36 - i) = 1 + (i * inc)
            plines(18 - i) = 1 + (i * inc)
            plines(18 + i) = 1 + (i * inc)
        Next

        ' The floor of 25 is written back into rangeMarkCenter.Interval, not just into a local
        ' copy.
        If rangeMarkCenter.Interval < 25 Then rangeMarkCenter.Interval = 25

        Dim rangeMarksize As Short

        Select Case rangeMarkCenter.Interval
            Case Is <= 50
                rangeMarksize = 5
            Case 51 To 100
                rangeMarksize = 3
            Case 101 To 200
                rangeMarksize = 2
            Case Is > 200
                rangeMarksize = 1
        End Select

        Dim theOverlay As New LayerOverlay

        Dim centerPoint As New PointShape(rangeMarkCenter.Center.Lon, rangeMarkCenter.Center.Lat)

        ' This 0.03-radius circle is centred on LastClickedPosition, not on
        ' rangeMarkCenter.Center.
        Dim centerGPSmark As New ThinkGeo.MapSuite.Core.EllipseShape(New PointShape(LastClickedPosition.Lon, LastClickedPosition.Lat), 0.03)
        Dim flCenterMark As New ThinkGeo.MapSuite.Core.InMemoryFeatureLayer
        flCenterMark.InternalFeatures.Add(New Feature(centerGPSmark))
        flCenterMark.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
        flCenterMark.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Width = 0.01
        flCenterMark.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ThinkGeo.MapSuite.Core.ApplyUntilZoomLevel.Level20
        flCenterMark.Transparency = 200
        flCenterMark.DrawingQuality = ThinkGeo.MapSuite.Core.DrawingQuality.HighSpeed
        theOverlay.Layers.Add(flCenterMark)

        Dim cntr As Short
        Dim RngMaxMiles As Single
        Dim RngMaxNM As Single
        Dim RingPoint As LatLonPoint
        Dim pts As LatLonPointCollection

        '-----------------------------------------------------------------------------
        ' Draw range markers 25, 50, 75, etc. up to maximum range
        '-----------------------------------------------------------------------------

        Do While RngMaxMiles <= 4000
            ' RngMaxMiles is tested before it grows, so the first ring beyond 4000 is still drawn.
            ' With an interval of 300, rings run 300 through 3900 and then 4200, for 14 rings in
            ' total.
            cntr += 1
            RngMaxMiles = rangeMarkCenter.Interval * cntr
            ' Statute miles are converted to nautical miles because one nautical mile is taken as
            ' one minute of latitude, hence the division by 60 below. For example, 100 statute
            ' miles becomes 86.9 NM, or about 1.45 degrees.
            If rangeMarkCenter.Mileage = RangeMark.RangeMarkMilageType.Statute Then
                RngMaxNM = RngMaxMiles / 1.1508
            Else
                RngMaxNM = RngMaxMiles
            End If

            pts = New LatLonPointCollection
            Dim pCntr As Short
            For pCntr = 1 To 36
                RingPoint = New LatLonPoint
                ' Sine is subtracted for longitude, so points run from north through west, south
                ' and east and back to north. pCntr 36 (360°) lands due north, and east/west
                ' offsets are widened by plines.
                RingPoint.Lat = rangeMarkCenter.Center.Lat + (Math.Cos(pCntr * 10 * A_PublicSubs.RADIANFACTOR)) * (RngMaxNM / 60)
                RingPoint.Lon = rangeMarkCenter.Center.Lon - (Math.Sin(pCntr * 10 * A_PublicSubs.RADIANFACTOR)) * (RngMaxNM / 60) * plines(pCntr)
                pts.Add(RingPoint)
            Next
            Dim wkRangeCircle As String = LatLonPointsAsWellKnownData(pts, False)
            Dim rangeCircle As String
            rangeCircle = "POLYGON((" & wkRangeCircle & "))"
            Dim theFL2 As New ThinkGeo.MapSuite.Core.InMemoryFeatureLayer
            Dim theFL As New ThinkGeo.MapSuite.Core.InMemoryFeatureLayer
            ' The "range" column is declared on the layer so the feature's ColumnValues("range")
            ' exists for the TextStyle that labels by that column.
            theFL.Open()
            theFL.Columns.Add(New FeatureSourceColumn("range"))
            theFL.Close()
            ' RingPoint holds the last point of the loop, pCntr 36, so each label sits due north
            ' of the center on its ring. The label shows RngMaxMiles in the input units, not the
            ' converted nautical miles.
            Dim theFeatureRange As Feature = New Feature(New PointShape(RingPoint.Lon, RingPoint.Lat))

            theFeatureRange.ColumnValues("range") = RngMaxMiles.ToString

            Dim theFeature1 As Feature = New Feature(BaseShape.CreateShapeFromWellKnownData(rangeCircle))
            theFL2.InternalFeatures.Add("RangeMark", theFeature1)
            theFL2.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.SimpleColors.Black
            theFL2.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Width = 1
            theFL2.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ThinkGeo.MapSuite.Core.ApplyUntilZoomLevel.Level20

            theFL.InternalFeatures.Add("labelPoint", theFeatureRange)
            ' Labels are styled only from ZoomLevel05 through Level20, while the rings use
            ' ZoomLevel01, so at the outer zoom levels the rings draw without labels.
            theFL.ZoomLevelSet.ZoomLevel05.DefaultTextStyle = New TextStyle("range", New GeoFont("Arial", 9, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.StandardColors.Black))
            theFL.ZoomLevelSet.ZoomLevel05.DefaultTextStyle.Mask = New AreaStyle(New GeoPen(GeoColor.SimpleColors.Black, 0.5), New GeoSolidBrush(GeoColor.SimpleColors.White))
            theFL.ZoomLevelSet.ZoomLevel05.DefaultTextStyle.MaskMargin = 2
            theFL.ZoomLevelSet.ZoomLevel05.DefaultTextStyle.DuplicateRule = LabelDuplicateRule.UnlimitedDuplicateLabels
            theFL.ZoomLevelSet.ZoomLevel05.ApplyUntilZoomLevel = ThinkGeo.MapSuite.Core.ApplyUntilZoomLevel.Level20


            theOverlay.Layers.Add(theFL2)
            theOverlay.Layers.Add(theFL)
        Loop

        theOverlay.Name = layerPrefix

        ' The overlay is appended instead of inserted at index 3, and its key matches the one
        ' RemoveExistingMapLayer clears at the start of the next call.
        Map.Overlays.Add(layerPrefix, theOverlay)

    End Sub

    ''' <summary>
    ''' Interface entry point; it only forwards to ShowRangeMarks.
    ''' </summary>
    Private Sub IStormRenderHelper_ShowRangeMarks(rangeMarkCenter As RangeMark) Implements IStormRenderHelper.ShowRangeMarks
        ShowRangeMarks(rangeMarkCenter)
    End Sub

End Class
