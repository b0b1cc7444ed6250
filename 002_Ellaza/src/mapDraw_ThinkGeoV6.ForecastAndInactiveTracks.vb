' Draws a storm's tracks onto the ThinkGeo map as named LayerOverlays: the forecast track of one
' advisory, built from its forecast points, and the inactive track, built from the storm's earlier
' advisories. Both methods name the overlay from the storm name and advisory number and use that
' name as a cache key. If the map already holds an overlay of that name, it is only made visible;
' otherwise a new overlay is built from in-memory feature layers and added under that name. Each
' point built here negates the advisory longitude before passing it as the map X coordinate. The
' interface members only forward to the protected methods.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel
Imports ThinkGeo.MapSuite.DesktopEdition
Imports ThinkGeo.MapSuite.Core
Imports System.IO


Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper, IDisposable

#Region "Private and Public Members"

#End Region

    ''' <summary>
    ''' Shows the forecast track for one advisory, building its overlay the first time. Official
    ''' forecast points, every sixth interpolated point, and the remaining interpolated points each
    ''' go to their own layer with its own symbol sizes.
    ''' </summary>
    Protected Sub ShowForecastTrack(theAdvisory As Advisory)

        ' The prefix is shared by the hourly and non-hourly variants of this advisory's forecast
        ' overlay, so matching on it below reaches both variants.
        Dim TrackNamePrefix = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_" & "ForecastTrackOfficial"

        'the track name can change based on whether the hourly map display settings are active - so first, hide any forecast layer names matching the basic track name prefix
        For Each theLayer In Map.Overlays
            ' Hides every overlay whose name contains the prefix, so the variant left over from
            ' the other hourly setting does not stay on screen. Overlays without a name are
            ' skipped.
            If theLayer.Name IsNot Nothing Then
                If theLayer.Name.Contains(TrackNamePrefix) Then
                    theLayer.IsVisible = False
                End If
            End If
        Next

        ' The suffix gives each hourly setting its own cached overlay, so toggling the setting
        ' switches between two overlays instead of rebuilding one.
        If MapDisplaySettings.DisplayHourlyForecasts = True Then
            TrackNamePrefix = TrackNamePrefix & "_Hourly"
        Else
            TrackNamePrefix = TrackNamePrefix & "_No_Hourly"
        End If

        'Just set the track path here - let other code toggle layer visibility to hide the solid line and hide alt forecast points
        If AlternateTrackSelection = AlternateTrack.Normal Then
            'Search for existing alternate track layer and remove it rather than hiding - so it is added back above the base map each time.
            For Each theLayer In Map.Overlays
                If theLayer.Name IsNot Nothing Then
                    ' The match ignores case. Exit For leaves the loop right after the removal, so
                    ' enumeration does not continue over the changed collection, and at most one
                    ' matching overlay is removed per call.
                    If theLayer.Name.Trim.ToLower.Contains("_ForecastTrackAlternate".ToLower) Then
                        RemoveExistingMapLayer(theLayer.Name)
                        Exit For
                    End If
                End If
            Next

        End If

        Dim trackLayerName = TrackNamePrefix

        ' Cache hit: the overlay was built by an earlier call with the same storm, advisory and
        ' hourly setting, so it is just shown.
        If Map.Overlays.Contains(trackLayerName) = True Then
            'Show Layer
            Map.Overlays(trackLayerName).IsVisible = True
        Else

            'Create storm ForecastTrackOfficial layers

            Dim AreaOverlay = New LayerOverlay()
            ' Counts interpolated points since the last official point. Official points reset it
            ' to zero, and it decides which interpolated points get the larger symbol.
            Dim HourCounter = 0
            Dim OfficialForecastsLayer = New InMemoryFeatureLayer
            Dim HourlyForecastsLayer = New InMemoryFeatureLayer
            Dim HourlyForecastsNoLabel = New InMemoryFeatureLayer 'black dots
            Dim PrevPoint As New LatLonPoint

            ' Zoom levels 1–7 draw official points as 6-pixel white circles with black outlines;
            ' levels 8–20 draw them at 10 pixels.
            OfficialForecastsLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07
            OfficialForecastsLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Circle
            OfficialForecastsLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 6
            OfficialForecastsLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
            OfficialForecastsLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSolidBrush.Color = GeoColor.StandardColors.White

            OfficialForecastsLayer.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            OfficialForecastsLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Circle
            OfficialForecastsLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSize = 10
            OfficialForecastsLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
            OfficialForecastsLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSolidBrush.Color = GeoColor.StandardColors.White



            ' Hourly points use a black outline at 5 pixels through level 7 and 7 pixels from
            ' level 8; no fill brush is set here.
            HourlyForecastsLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07
            HourlyForecastsLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Circle
            HourlyForecastsLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 5
            HourlyForecastsLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black

            HourlyForecastsLayer.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            HourlyForecastsLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Circle
            HourlyForecastsLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSize = 7
            HourlyForecastsLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black

            'Draw the small black dot for all zoom levels
            HourlyForecastsNoLabel.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Circle
            ' The remaining interpolated points become 1-pixel black dots through level 8 and
            ' 2-pixel dots from level 9 to 20.
            HourlyForecastsNoLabel.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 1
            HourlyForecastsNoLabel.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
            'fill with black as well
            HourlyForecastsNoLabel.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = GeoColor.SimpleColors.Black

            HourlyForecastsNoLabel.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level08
            HourlyForecastsNoLabel.ZoomLevelSet.ZoomLevel09.DefaultPointStyle.SymbolType = PointSymbolType.Circle
            HourlyForecastsNoLabel.ZoomLevelSet.ZoomLevel09.DefaultPointStyle.SymbolSize = 2
            HourlyForecastsNoLabel.ZoomLevelSet.ZoomLevel09.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
            'fill with black as well
            HourlyForecastsNoLabel.ZoomLevelSet.ZoomLevel09.DefaultAreaStyle.FillSolidBrush.Color = GeoColor.SimpleColors.Black

            HourlyForecastsNoLabel.ZoomLevelSet.ZoomLevel09.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            For Each theOfficialForecast In theAdvisory.Forecasts

                ' Skips a forecast whose position equals the previous one, so stacked symbols are
                ' not drawn. Only the immediately preceding point is compared, and a skipped point
                ' does not advance HourCounter.
                If (theOfficialForecast.LatLon.Lat = PrevPoint.Lat AndAlso theOfficialForecast.LatLon.Lon = PrevPoint.Lon) Then
                    Continue For 'Dont let them overlap each other
                End If

                ' Example: an official point is followed by eleven interpolated ones, so the
                ' counter runs 1 to 11. The one at 6 goes to the hourly layer; the others go to
                ' the dot layer. With hourly display off, interpolated points are counted but not
                ' drawn.
                If theOfficialForecast.Interpolated = True Then
                    HourCounter = HourCounter + 1
                    If MapDisplaySettings.DisplayHourlyForecasts = True Then
                        If (HourCounter) Mod 6 = 0 Then
                            'plot an intermediate forecast sometimes
                            Dim HourlyPoint = New Feature(New PointShape(-theOfficialForecast.LatLon.Lon, theOfficialForecast.LatLon.Lat))
                            ' Each point is added in its own open, transaction, commit and close
                            ' sequence on the layer.
                            HourlyForecastsLayer.Open()
                            HourlyForecastsLayer.EditTools.BeginTransaction()
                            HourlyForecastsLayer.EditTools.Add(HourlyPoint)
                            HourlyForecastsLayer.EditTools.CommitTransaction()
                            HourlyForecastsLayer.Close()
                        Else
                            Dim HourlyPoint2 = New Feature(New PointShape(-theOfficialForecast.LatLon.Lon, theOfficialForecast.LatLon.Lat))
                            HourlyForecastsNoLabel.Open()
                            HourlyForecastsNoLabel.EditTools.BeginTransaction()
                            HourlyForecastsNoLabel.EditTools.Add(HourlyPoint2)
                            HourlyForecastsNoLabel.EditTools.CommitTransaction()
                            HourlyForecastsNoLabel.Close()
                        End If
                    End If
                Else
                    Dim OfficialPoint = New Feature(New PointShape(-theOfficialForecast.LatLon.Lon, theOfficialForecast.LatLon.Lat))
                    OfficialForecastsLayer.Open()
                    OfficialForecastsLayer.EditTools.BeginTransaction()
                    OfficialForecastsLayer.EditTools.Add(OfficialPoint)
                    OfficialForecastsLayer.EditTools.CommitTransaction()
                    OfficialForecastsLayer.Close()
                    ' Restarting the count at each official point means the sixth-point rule is
                    ' measured from the latest official forecast, not from the start of the track.
                    HourCounter = 0
                End If
                ' Updated for every forecast that was not skipped, so the duplicate check compares
                ' against the last drawn or counted position.
                PrevPoint = theOfficialForecast.LatLon
            Next

            ' All three layers share one overlay, so showing, hiding or removing the track acts on
            ' them together.
            AreaOverlay.Layers.Add(OfficialForecastsLayer)
            AreaOverlay.Layers.Add(HourlyForecastsLayer)
            AreaOverlay.Layers.Add(HourlyForecastsNoLabel)

            'Add Layer and Store for future use
            AreaOverlay.Name = trackLayerName
            ' Clears any overlay registered under this name before adding, so the add does not
            ' collide with an existing entry of the same key.
            RemoveExistingMapLayer(AreaOverlay.Name)
            Map.Overlays.Add(trackLayerName, AreaOverlay)

        End If

    End Sub

    ''' <summary>
    ''' Explicit interface implementation that only forwards to the protected method.
    ''' </summary>
    Private Sub IStormRenderHelper_ShowForecastTrack(theAdvisory As Advisory) Implements IStormRenderHelper.ShowForecastTrack
        ShowForecastTrack(theAdvisory)
    End Sub

    ''' <summary>
    ''' Shows the past track leading up to an advisory, building its overlay the first time. The
    ''' overlay holds a wind-coloured square per earlier advisory, grey lines joining consecutive
    ''' positions, a pink circle at the current position and a storm-name label.
    ''' </summary>
    Protected Sub ShowInactiveTrack(theAdvisory As Advisory)

        Dim TrackName = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_" & "InactiveTrack"

        ' Cache hit on the overlay name; the inactive track does not depend on the hourly setting,
        ' so one name serves all cases.
        If Map.Overlays.Contains(TrackName) Then
            Map.Overlays(TrackName).IsVisible = True
        Else

            ' Stays Nothing until the first past advisory is drawn. That keeps the first square
            ' from getting a connecting line and tells the code after the loop whether any past
            ' point exists.
            Dim PreviousLocation As LatLonPoint = Nothing


            Dim meanWindColor As GeoColor

            Dim theOverlay = New LayerOverlay()

            ' Add to end of mutable collection - so we can dynamically add and remove it.

            For Each theAdvPast As Advisory In theAdvisory.Storm.Advisories
                ' Advisories are taken in collection order up to the current one. If the current
                ' advisory comes first, nothing is drawn here and PreviousLocation stays Nothing.
                If theAdvPast.AdvisoryNumber = theAdvisory.AdvisoryNumber Then Exit For

                ' Each past advisory gets its own layer, so each square can carry its own fill
                ' colour.
                Dim extendedpoints = New InMemoryFeatureLayer
                ' Square centred on the past location with half-width OFFICIAL_FORECAST_POINT_SIZE
                ' in map units. The arguments are the upper-left X and Y, then the lower-right X
                ' and Y.
                extendedpoints.InternalFeatures.Add(New Feature(New RectangleShape(-CDbl(theAdvPast.CurrentLocation.Lon) - OFFICIAL_FORECAST_POINT_SIZE,
                                                                                    CDbl(theAdvPast.CurrentLocation.Lat) + OFFICIAL_FORECAST_POINT_SIZE,
                                                                                    -CDbl(theAdvPast.CurrentLocation.Lon) + OFFICIAL_FORECAST_POINT_SIZE,
                                                                                    CDbl(theAdvPast.CurrentLocation.Lat) - OFFICIAL_FORECAST_POINT_SIZE)))

                extendedpoints.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
                extendedpoints.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.SimpleColors.Black

                ' Fill is chosen from maximum wind: 64 or more is red, 50–63 yellow, 34–49 blue,
                ' and below 34 transparent. Example: 55 fails the first test and passes the
                ' second, so it is yellow; 30 shows only the black outline.
                Select Case theAdvPast.CurrentLocation.MaxWind
                    Case Is >= 64
                        meanWindColor = GeoColor.SimpleColors.Red
                    Case Is >= 50
                        meanWindColor = GeoColor.SimpleColors.Yellow
                    Case Is >= 34
                        meanWindColor = GeoColor.SimpleColors.Blue
                    Case Is < 34
                        meanWindColor = GeoColor.SimpleColors.Transparent
                End Select

                extendedpoints.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = meanWindColor


                'NEW WAY: Use Lines - so that they will be smoothly connected even when the points fall on different map workspaces.
                Dim thestring As String
                If PreviousLocation IsNot Nothing Then
                    ' Builds a WKT line from this position back to the previous one. The invariant
                    ' culture keeps the decimal separator a period whatever the user's locale,
                    ' which the WKT text needs to parse.
                    thestring = String.Format(System.Globalization.CultureInfo.InvariantCulture, "LINESTRING ({0} {1}, {2} {3})", -theAdvPast.CurrentLocation.Lon, theAdvPast.CurrentLocation.Lat, -PreviousLocation.Lon, PreviousLocation.Lat)
                    extendedpoints.InternalFeatures.Add(New Feature(New LineShape(thestring)))
                End If

                ' Carried into the next iteration so each segment joins consecutive advisories.
                PreviousLocation = theAdvPast.CurrentLocation

                ' Line style for the segment held in this layer; the squares use the area style
                ' set above.
                extendedpoints.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Color = GeoColor.StandardColors.DarkGray

                theOverlay.Layers.Add(extendedpoints)

            Next theAdvPast

            'Tie the previous track point to the edge of the current analysis / forecast circle.
            If PreviousLocation IsNot Nothing Then
                ' Joins the last past position to the current advisory's position. This runs only
                ' when at least one earlier advisory was drawn.
                Dim extendedpoints = New InMemoryFeatureLayer
                Dim thestring As String
                thestring = String.Format(System.Globalization.CultureInfo.InvariantCulture, "LINESTRING ({0} {1}, {2} {3})", -theAdvisory.CurrentLocation.Lon, theAdvisory.CurrentLocation.Lat, -PreviousLocation.Lon, PreviousLocation.Lat)
                extendedpoints.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Color = GeoColor.StandardColors.DarkGray

                extendedpoints.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
                extendedpoints.InternalFeatures.Add(New Feature(New LineShape(thestring)))
                theOverlay.Layers.Add(extendedpoints)
            End If

            'AREA OUTLINE OF CURRENT ANALYSIS/FORECAST
            Dim pastCircleLayerOuter As InMemoryFeatureLayer = New InMemoryFeatureLayer
            ' Centre of the current-position circle, drawn with radius 0.5 in the map's units.
            Dim myInterpolatedLocationOuterCircle As PointShape = New PointShape(-theAdvisory.CurrentLocation.Lon, theAdvisory.CurrentLocation.Lat)
            Dim outerCircle As EllipseShape = New EllipseShape(myInterpolatedLocationOuterCircle, 0.5)

            pastCircleLayerOuter.InternalFeatures.Add(New Feature(outerCircle))

            pastCircleLayerOuter.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = GeoColor.StandardColors.LightPink
            pastCircleLayerOuter.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            ' Partial transparency lets features beneath the pink circle show through.
            pastCircleLayerOuter.Transparency = 120

            theOverlay.Layers.Add(pastCircleLayerOuter)


            'ADD STORM NAME LABEL


            Dim locationLabel As New InMemoryFeatureLayer

            locationLabel = New InMemoryFeatureLayer
            locationLabel.IsVisible = True
            locationLabel.Open()
            ' The StormName column must exist on the layer for the text style to read the label
            ' value from each feature.
            locationLabel.Columns.Add(New FeatureSourceColumn("StormName"))
            locationLabel.Close()


            Dim textStyle As TextStyle
            textStyle = New TextStyle("StormName", New GeoFont("Arial", 12), New GeoSolidBrush(GeoColor.SimpleColors.DarkBlue))
            textStyle.Mask = New AreaStyle(New GeoPen(GeoColor.SimpleColors.Black), New GeoSolidBrush(GeoColor.SimpleColors.White))
            textStyle.Mask.XOffsetInPixel = 0
            textStyle.Mask.YOffsetInPixel = -1

            textStyle.MaskMargin = 2
            locationLabel.ZoomLevelSet.ZoomLevel01.DefaultTextStyle = textStyle
            locationLabel.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            ' The label point sits 2 map units south of the current position, below the 0.5-radius
            ' circle, so the name does not cover the circle.
            Dim locPoint = New Feature(New PointShape(-theAdvisory.CurrentLocation.Lon, (theAdvisory.CurrentLocation.Lat - 2)))

            locPoint.ColumnValues("StormName") = theAdvisory.StormName.ToString


            Dim locFeaturetoPlot As Feature
            Dim pixelsToExtendBoxBy As Decimal
            Dim theShape As RectangleShape

            pixelsToExtendBoxBy = New Decimal(0.25)

            theShape = locPoint.GetBoundingBox()
            theShape.UpperLeftPoint.Y = theShape.UpperLeftPoint.Y + pixelsToExtendBoxBy
            theShape.UpperLeftPoint.X = theShape.UpperLeftPoint.X - pixelsToExtendBoxBy
            theShape.UpperRightPoint.Y = theShape.UpperRightPoint.Y + pixelsToExtendBoxBy
            theShape.UpperRightPoint.X = theShape.UpperRightPoint.X + pixelsToExtendBoxBy
            theShape.LowerRightPoint.Y = theShape.LowerRightPoint.Y - pixelsToExtendBoxBy
            theShape.LowerRightPoint.X = theShape.LowerRightPoint.X + pixelsToExtendBoxBy
            theShape.LowerLeftPoint.Y = theShape.LowerLeftPoint.Y - pixelsToExtendBoxBy
            theShape.LowerLeftPoint.X = theShape.LowerLeftPoint.X - pixelsToExtendBoxBy

            locFeaturetoPlot = New Feature(theShape)

            Dim boxLayer As InMemoryFeatureLayer
            boxLayer = New InMemoryFeatureLayer
            boxLayer.InternalFeatures.Add(locFeaturetoPlot)
            boxLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = GeoColor.SimpleColors.White
            boxLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.SimpleColors.Black
            boxLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            boxLayer.Transparency = 80
            ' The label feature is added in a transaction on the opened layer, which now has the
            ' StormName column defined above.
            locationLabel.Open()
            locationLabel.EditTools.BeginTransaction()
            locationLabel.EditTools.Add(locPoint)
            locationLabel.EditTools.CommitTransaction()
            locationLabel.Close()

            theOverlay.Layers.Add(locationLabel)

            ' The overlay is registered under the cache name checked at the top, so the next call
            ' for this advisory only shows it.
            theOverlay.Name = TrackName
            Map.Overlays.Add(TrackName, theOverlay)

        End If

    End Sub

    ''' <summary>
    ''' Explicit interface implementation that only forwards to the protected method.
    ''' </summary>
    Private Sub IStormRenderHelper_ShowInactiveTrack(theAdvisory As Advisory) Implements IStormRenderHelper.ShowInactiveTrack
        ShowInactiveTrack(theAdvisory)
    End Sub

End Class
