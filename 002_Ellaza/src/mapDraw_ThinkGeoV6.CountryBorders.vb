' Shows country border outlines and country name labels on the map, building them once and reusing
' them afterwards. On each call, any overlay already stored under "layerCountryBoarder" or
' "layerCountryBoarderOffset" is moved to the top of the overlay stack and made visible. If the
' offset overlay is missing, two overlays are built from two country shapefiles in the app data
' directory. One is drawn as stored, and the other passes through an OffsetProjection with offset
' 360. Each overlay holds an outline layer and a label layer, and is added under the key that
' later calls look up.
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.Core.Drawing
Imports ThinkGeo.MapSuite.DesktopEdition
Imports System.Drawing
Imports System.Drawing.Drawing2D
Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper, IDisposable

    Protected Sub ShowCountryBoarders() Implements IStormRenderHelper.ShowCountryBoarders
        ' The check uses the overlay key. Moving the overlay to the top before showing it keeps
        ' the borders drawn above overlays added since the last call.
        If _theMap.Overlays.Contains("layerCountryBoarder") Then
            _theMap.Overlays.MoveToTop("layerCountryBoarder")
            _theMap.Overlays("layerCountryBoarder").IsVisible = True
        End If

        ' Only the offset key decides whether to build. On later calls this branch just raises the
        ' overlay and shows it.
        If _theMap.Overlays.Contains("layerCountryBoarderOffset") Then
            _theMap.Overlays.MoveToTop("layerCountryBoarderOffset")
            _theMap.Overlays("layerCountryBoarderOffset").IsVisible = True
        Else

            ' Both offset layers share this one projection instance, so their features get the
            ' same offset of 360.
            Dim myOffsetProjection As New OffsetProjection()
            myOffsetProjection.offset = 360

            Dim boarderLayer As New ShapeFileFeatureLayer(Folders.HurrevacAppDataDirectory & "\countrieswoUS.shp")
            ' A transparent fill with a 0.5-wide black outline draws only the borders. Because
            ' ZoomLevel01 applies until Level20, the style covers zooms 1 through 20.
            boarderLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.Transparent)
            boarderLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            boarderLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
            boarderLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Width = 0.5
            boarderLayer.Name = "layerCountryBoarder"

            Dim labelLayer As New ShapeFileFeatureLayer(Folders.HurrevacAppDataDirectory & "\countrieswoUS.shp")
            ' Labels use the shapefile's NAME column from ZoomLevel07 through Level20, so names
            ' appear only when zoomed in. The 2-wide white halo keeps the text readable over the
            ' black outlines.
            labelLayer.ZoomLevelSet.ZoomLevel07.DefaultTextStyle = TextStyles.Capital3("NAME")
            labelLayer.ZoomLevelSet.ZoomLevel07.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            labelLayer.ZoomLevelSet.ZoomLevel07.DefaultTextStyle.HaloPen.Color = GeoColor.StandardColors.White
            labelLayer.ZoomLevelSet.ZoomLevel07.DefaultTextStyle.HaloPen.Width = 2
            labelLayer.RequireIndex = False
            labelLayer.DrawingMarginPercentage = 25

            ' This second shapefile gets the same outline style, but its features pass through the
            ' offset projection.
            Dim boarderLayer2 As New ShapeFileFeatureLayer(Folders.HurrevacAppDataDirectory & "\countrieswoUS2.shp")
            boarderLayer2.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.Transparent)
            boarderLayer2.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            boarderLayer2.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
            boarderLayer2.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Width = 0.5
            boarderLayer2.FeatureSource.Projection = myOffsetProjection
            boarderLayer2.Name = "layerCountryBoarderOffset"

            Dim labelLayer2 As New ShapeFileFeatureLayer(Folders.HurrevacAppDataDirectory & "\countrieswoUS2.shp")
            labelLayer2.ZoomLevelSet.ZoomLevel07.DefaultTextStyle = TextStyles.Capital3("NAME")
            labelLayer2.ZoomLevelSet.ZoomLevel07.DefaultTextStyle.HaloPen.Color = GeoColor.StandardColors.White
            labelLayer2.ZoomLevelSet.ZoomLevel07.DefaultTextStyle.HaloPen.Width = 2
            labelLayer2.ZoomLevelSet.ZoomLevel07.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            labelLayer2.DrawingMarginPercentage = 25
            labelLayer2.FeatureSource.Projection = myOffsetProjection

            ' Each overlay pairs an outline layer with its label layer. Layers draw in the order
            ' they are added, so labels draw over the borders.
            Dim newOverlay As New LayerOverlay()
            newOverlay.Name = "layerCountryBoarderOffset"
            newOverlay.Layers.Add(boarderLayer)
            newOverlay.Layers.Add(labelLayer)
            ' The key given here is what Contains, MoveToTop and the indexer look up on later
            ' calls.
            _theMap.Overlays.Add("layerCountryBoarder", newOverlay)

            newOverlay = New LayerOverlay()
            newOverlay.Name = "layerCountryBoarder"
            newOverlay.Layers.Add(boarderLayer2)
            newOverlay.Layers.Add(labelLayer2)

            _theMap.Overlays.Add("layerCountryBoarderOffset", newOverlay)

        End If
    End Sub

End Class
