' Clears and rebuilds the map's legend adornments, and draws a storm's earlier track as its own
' overlay. ShowLegends suspends map layout and removes each legend layer it knows by name, plus
' any layer whose name contains "_StormInfoLegend". It then re-adds each legend whose LegendItems
' flag and display setting are on, and resumes layout. ShowPreviousTrack builds one overlay per
' storm name and advisory number. The overlay holds a line layer joining past positions and four
' point layers grouped by maximum wind. A later call with the same key only makes the existing
' overlay visible again.
Imports System.Data.SqlClient
Imports ThinkGeo.MapSuite.Core
Imports Microsoft.VisualBasic

Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper, IDisposable

#Region " Legend Private Functions "

    ''' <summary>
    ''' Legends are always removed before being re-added, so repeated calls do not stack duplicates.
    ''' With theAdvisory as Nothing, the disclaimer, decision arc, river, flood, rain and wind
    ''' probability legends can still appear, but the wind decay, wind speed, watch/warning, storm
    ''' feature and storm info legends are skipped.
    ''' </summary>
    Protected Sub ShowLegends(ByVal theAdvisory As Advisory, ByVal activeStorm As Boolean) Implements IStormRenderHelper.ShowLegends
        ' Paired with ResumeLayout at the end, so the many removals and additions below are laid
        ' out together rather than one at a time.
        Map.SuspendLayout()

        Dim tempFloatEmpty As String = String.Empty
        ' These names are the exact layer names removed below. A legend layer added under any
        ' other name would not be cleared and would pile up on later calls.
        Dim legendNameWatchWarn As String = "_WatchWarnLegend"
        Dim legendNameWindSpeeds As String = "_WindSpeedsLegend"
        Dim legendNameWindProbs As String = "_WindProbsLegend"
        Dim legendNameStormDetails As String = "_StormFeaturesLegend"
        Dim legendNameDiscl As String = "_NHCDisclaimerLegend"
        Dim legendNameRain As String = "_RainLegend"
        Dim legendNameFlood As String = "_FloodLegend"
        Dim legendNameRivers As String = "_RiverGagesLegend"
        Dim legendNameWindDecay As String = "_WindDecayLegend"
        Dim legendNameDecisionArc As String = "_DecisionArc"
        Dim liItems As MapLegendItems = LegendItems

        ' Each Contains check stops Remove from running for a legend that was not shown last time.
        If Map.AdornmentOverlay.Layers.Contains(legendNameDiscl) Then Map.AdornmentOverlay.Layers.Remove(legendNameDiscl)
        If Map.AdornmentOverlay.Layers.Contains(legendNameStormDetails) Then Map.AdornmentOverlay.Layers.Remove(legendNameStormDetails)
        If Map.AdornmentOverlay.Layers.Contains(legendNameWindProbs) Then Map.AdornmentOverlay.Layers.Remove(legendNameWindProbs)
        If Map.AdornmentOverlay.Layers.Contains(legendNameWindSpeeds) Then Map.AdornmentOverlay.Layers.Remove(legendNameWindSpeeds)
        If Map.AdornmentOverlay.Layers.Contains(legendNameWatchWarn) Then Map.AdornmentOverlay.Layers.Remove(legendNameWatchWarn)
        If Map.AdornmentOverlay.Layers.Contains(legendNameRain) Then Map.AdornmentOverlay.Layers.Remove(legendNameRain)
        If Map.AdornmentOverlay.Layers.Contains(legendNameFlood) Then Map.AdornmentOverlay.Layers.Remove(legendNameFlood)
        If Map.AdornmentOverlay.Layers.Contains(legendNameRivers) Then Map.AdornmentOverlay.Layers.Remove(legendNameRivers)
        If Map.AdornmentOverlay.Layers.Contains(legendNameWindDecay) Then Map.AdornmentOverlay.Layers.Remove(legendNameWindDecay)
        If Map.AdornmentOverlay.Layers.Contains(legendNameDecisionArc) Then Map.AdornmentOverlay.Layers.Remove(legendNameDecisionArc)
        'clean up old ones
        For i As Integer = Map.AdornmentOverlay.Layers.Count - 1 To 0 Step -1
            ' Storm info legends are matched by substring rather than by exact name. The loop runs
            ' backwards so that RemoveAt does not shift the entries it has yet to visit.
            If Map.AdornmentOverlay.Layers(i).Name.Contains("_StormInfoLegend") Then
                Map.AdornmentOverlay.Layers.RemoveAt(i)
            End If
        Next

        If liItems.NHCDisclaimer Then
            LegendItem_NHCDisclaimer()
        End If
        ' The decision arc depends only on the display setting, not on LegendItems, and uses the
        ' stored _daLocation, _daTime and _daSpeed values.
        If MapDisplaySettings.DisplayDecisionArc Then
            LegendItem_DecisionArc(_daLocation, _daTime, _daSpeed)
        End If
        If liItems.WindDecay AndAlso theAdvisory IsNot Nothing Then
            LegendItem_WindDecay()
        End If
        ' The empty Then branch means the legend is added only when both the LegendItems flag and
        ' the chosen setting are True. IIf picks the live setting for an active storm and the
        ' archived one otherwise. For example, with activeStorm False, RiverGages True and
        ' DisplayArchivedRiverGages True, the river legend is shown.
        If Not (liItems.RiverGages AndAlso IIf(activeStorm, MapDisplaySettings.DisplayRiverGages, MapDisplaySettings.DisplayArchivedRiverGages)) Then

        Else
            LegendItem_RiverGages()
        End If
        If Not (liItems.FloodOutlook AndAlso IIf(activeStorm, MapDisplaySettings.DisplayFloods, MapDisplaySettings.DisplayArchivedFloods)) Then

        Else
            LegendItem_Floods()
        End If
        If Not (liItems.Rain AndAlso IIf(activeStorm, MapDisplaySettings.DisplayRain, MapDisplaySettings.DisplayArchivedRain)) Then

        Else
            ' _lastRain must be set whenever the rain legend is enabled, because its
            ' CurrentDisplayDay is read here to pick the day the legend describes.
            LegendItem_Rain(_lastRain, _lastRain.CurrentDisplayDay)
        End If
        If Not (liItems.WindProbabilities AndAlso IIf(activeStorm, MapDisplaySettings.DisplayWindProbabilities, MapDisplaySettings.DisplayArchivedWindProbabilities)) Then

        Else
            LegendItem_WindProbs()
        End If
        If liItems.WindSpeeds AndAlso theAdvisory IsNot Nothing Then
            LegendItem_WindSpeeds()
        End If
        ' Unlike the other advisory legends, this one also needs the advisory to report watches or
        ' warnings.
        If liItems.WatchesAndWarnings AndAlso theAdvisory IsNot Nothing AndAlso theAdvisory.HasWatchesAndWarnings Then
            LegendItem_WatchWarn()
        End If
        If liItems.StormFeatures AndAlso theAdvisory IsNot Nothing Then
            LegendItem_StormFeatures()
        End If
        If theAdvisory IsNot Nothing Then
            If liItems.StormInfo Then
                LegendItem_StormInfo(theAdvisory)
                ' HideStormInfoBox is called only right after the storm info legend has been
                ' added, with the same advisory.
                HideStormInfoBox(theAdvisory)
            End If
        End If

        Map.ResumeLayout()

    End Sub

#End Region

    ''' <summary>
    ''' Draws earlier positions of the storm as wind-coloured squares joined by a line that ends at
    ''' theAdvisory's current location.
    ''' </summary>
    Protected Sub ShowPreviousTrack(theAdvisory As Advisory) Implements IStormRenderHelper.ShowPreviousTrack
        ' The key is built before the settings check, so theAdvisory must not be Nothing even when
        ' past tracks are turned off.
        Dim layerName = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_PreviousTrack"
        If MapDisplaySettings.DisplayPastTracks = False Then Return
        ' An overlay already built for this storm and advisory is reused as it is; its features
        ' are not rebuilt.
        If Map.Overlays.Contains(layerName) Then
            Map.Overlays(layerName).IsVisible = True
            Return
        End If

        Dim layerOverlay As New ThinkGeo.MapSuite.DesktopEdition.LayerOverlay

        Dim lastPoint As LatLonPoint = Nothing

        ' Positions are split across four layers by maximum wind: 64 and up, 50 to 63, 34 to 49,
        ' and below 34.
        Dim momentLayer64 As New InMemoryFeatureLayer
        Dim momentLayer50 As New InMemoryFeatureLayer
        Dim momentLayer34 As New InMemoryFeatureLayer
        Dim momentLayer34NCNE As New InMemoryFeatureLayer
        Dim trackLine As New InMemoryFeatureLayer

        ' Each point layer has two zoom bands: 6-pixel squares for levels 1 to 7 and 10-pixel
        ' squares for levels 8 to 20.
        momentLayer64.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07
        momentLayer64.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
        momentLayer64.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Square
        momentLayer64.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 6
        momentLayer64.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSolidBrush.Color = WIND64K_COLOR

        momentLayer64.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
        momentLayer64.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
        momentLayer64.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Square
        momentLayer64.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSize = 10
        momentLayer64.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSolidBrush.Color = WIND64K_COLOR

        momentLayer50.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07
        momentLayer50.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
        momentLayer50.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Square
        momentLayer50.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 6
        momentLayer50.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSolidBrush.Color = WIND50K_COLOR

        momentLayer50.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
        momentLayer50.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
        momentLayer50.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Square
        momentLayer50.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSize = 10
        momentLayer50.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSolidBrush.Color = WIND50K_COLOR

        momentLayer34.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07
        momentLayer34.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
        momentLayer34.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Square
        momentLayer34.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 6
        momentLayer34.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSolidBrush.Color = WIND34K_COLOR

        momentLayer34.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
        momentLayer34.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
        momentLayer34.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Square
        momentLayer34.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSize = 10
        momentLayer34.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSolidBrush.Color = WIND34K_COLOR

        ' Points below 34 get a transparent fill, so only their black outline shows.
        momentLayer34NCNE.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07
        momentLayer34NCNE.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
        momentLayer34NCNE.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Square
        momentLayer34NCNE.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 6
        momentLayer34NCNE.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSolidBrush.Color = GeoColor.StandardColors.Transparent

        momentLayer34NCNE.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
        momentLayer34NCNE.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
        momentLayer34NCNE.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Square
        momentLayer34NCNE.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSize = 10
        momentLayer34NCNE.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSolidBrush.Color = GeoColor.StandardColors.Transparent

        ' The track line is dark blue across all zoom levels from 1 to 20.
        trackLine.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Color = GeoColor.SimpleColors.DarkBlue
        trackLine.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

        ' Walks the storm's advisories in list order and stops at the first one that matches the
        ' current AdvisoryNumber, or whose ID appears inside the current ID as "_<id>_ALT". Only
        ' advisories listed before that point are drawn.
        For Each adv As Advisory In theAdvisory.Storm.Advisories

            If adv.AdvisoryNumber <> theAdvisory.AdvisoryNumber AndAlso Not theAdvisory.AdvisoryID.Contains("_" & adv.AdvisoryID & "_ALT") Then
                If lastPoint IsNot Nothing Then
                    ' Longitude is negated for the x value, so a stored Lon of 80 becomes x = -80.
                    ' WKT puts x before y, and InvariantCulture keeps the decimal separator a
                    ' point in every locale.
                    Dim advStr As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, "LINESTRING ({0} {1}, {2} {3})", -adv.CurrentLocation.Lon, adv.CurrentLocation.Lat, -lastPoint.Lon, lastPoint.Lat)
                    ' Each segment joins this advisory to the one before it. Inserting at index 0
                    ' stores the features newest first.
                    trackLine.InternalFeatures.Insert(0, New ThinkGeo.MapSuite.Core.Feature(New ThinkGeo.MapSuite.Core.LineShape(advStr)))
                End If

                ' For example, MaxWind 55 lands in momentLayer50, 34 in momentLayer34, and 20 in
                ' momentLayer34NCNE.
                Dim windSpeed As Integer = adv.CurrentLocation.MaxWind
                If windSpeed >= 64 Then
                    momentLayer64.InternalFeatures.Insert(0, New ThinkGeo.MapSuite.Core.Feature(New ThinkGeo.MapSuite.Core.PointShape(-adv.CurrentLocation.Lon, adv.CurrentLocation.Lat)))
                ElseIf windSpeed >= 50 Then
                    momentLayer50.InternalFeatures.Insert(0, New ThinkGeo.MapSuite.Core.Feature(New ThinkGeo.MapSuite.Core.PointShape(-adv.CurrentLocation.Lon, adv.CurrentLocation.Lat)))
                ElseIf windSpeed >= 34 Then
                    momentLayer34.InternalFeatures.Insert(0, New ThinkGeo.MapSuite.Core.Feature(New ThinkGeo.MapSuite.Core.PointShape(-adv.CurrentLocation.Lon, adv.CurrentLocation.Lat)))
                ElseIf windSpeed < 34 Then
                    momentLayer34NCNE.InternalFeatures.Insert(0, New ThinkGeo.MapSuite.Core.Feature(New ThinkGeo.MapSuite.Core.PointShape(-adv.CurrentLocation.Lon, adv.CurrentLocation.Lat)))
                End If

                ' Remembered so that the next advisory can draw its segment back to this position,
                ' and so that the final segment below can link to the current location.
                lastPoint = adv.CurrentLocation
            Else
                Exit For
            End If

        Next

        'connect to first track
        If lastPoint IsNot Nothing Then

            ' Joins the last earlier position to the current advisory's location. If no earlier
            ' advisory was drawn, lastPoint is Nothing and no segment is added.
            Dim advStr As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, "LINESTRING ({0} {1}, {2} {3})", -theAdvisory.CurrentLocation.Lon, theAdvisory.CurrentLocation.Lat, -lastPoint.Lon, lastPoint.Lat)
            trackLine.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Color = GeoColor.SimpleColors.DarkBlue
            trackLine.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            trackLine.InternalFeatures.Insert(0, New ThinkGeo.MapSuite.Core.Feature(New ThinkGeo.MapSuite.Core.LineShape(advStr)))

        End If

        ' Layers are drawn in the order they are added, so the line sits beneath the markers and
        ' the 64-knot squares are drawn on top.
        layerOverlay.Layers.Add(trackLine)
        layerOverlay.Layers.Add(momentLayer34NCNE)
        layerOverlay.Layers.Add(momentLayer34)
        layerOverlay.Layers.Add(momentLayer50)
        layerOverlay.Layers.Add(momentLayer64)
        layerOverlay.Name = layerName
        ' Stored under layerName, so the Contains check at the top finds this overlay on the next
        ' call.
        Map.Overlays.Add(layerName, layerOverlay)
    End Sub

End Class
