' Draws storm overlays on the ThinkGeo map: a hatched error cone for one advisory and colored
' flood polygons for one flood date. Each overlay is keyed by a built name, so a later call finds
' the existing overlay and just makes it visible instead of building it again. The cone is
' inserted at overlay position 5, while flood overlays are appended at the end of the overlay
' list. ShowFloods also records the floods passed in as the current flood in a shared field.
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper

    Protected Sub ShowErrorCone34k(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowErrorCone34k

        ' The key combines storm name and advisory number, so each advisory's cone is cached
        ' separately on the map.
        Dim layerKey As String = theAdvisory.Storm.Name & "_" & theAdvisory.AdvisoryNumber & "_ErrorCone34k"
        If Map.Overlays.Contains(layerKey) Then
            Map.Overlays(layerKey).IsVisible = True
            Return
        End If

        Dim theLayer As New LayerOverlay()
        Dim memoryFeatureLayer As New InMemoryFeatureLayer()

        ' An empty point list gives an empty string; the polygon text is then never parsed, and no
        ' overlay is added.
        Dim errorconeplus34 As String = LatLonPointsAsWellKnownData(theAdvisory.BoundryPlus34kArray, False)
        Dim polyString As String = "POLYGON((" & errorconeplus34 & "))"
        If errorconeplus34.Length > 0 Then
            memoryFeatureLayer.InternalFeatures.Add("ErrorConePlus34k", New Feature(BaseShape.CreateShapeFromWellKnownData(polyString)))
            ' This style is applied to levels 1 through 20, so the hatched cone shows at every
            ' zoom level.
            memoryFeatureLayer.ZoomLevelSet.ZoomLevel01.CustomStyles.Add(AreaStyles.CreateHatchStyle(GeoHatchStyle.ForwardDiagonal, ERROR_CONE_COLOR, GeoColor.StandardColors.Transparent, GeoColor.StandardColors.Black))
            memoryFeatureLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            memoryFeatureLayer.Transparency = 180

            theLayer.Layers.Add(memoryFeatureLayer)
        End If

        If theLayer.Layers.Count > 0 Then
            theLayer.Name = layerKey
            ' Inserting at position 5 places the cone at that point in the draw order rather than
            ' on top, and it needs at least five overlays already present.
            Map.Overlays.Insert(5, layerKey, theLayer)

        End If


    End Sub

    Protected Sub ShowFloods(ByVal theFloods As Floods, ByVal refresh As Boolean, ByVal archive As Boolean) Implements IStormRenderHelper.ShowFloods

        Dim LayerName As String = "_Floods_" & theFloods.FloodDate.ToString
        ' The "_archive" prefix keeps an archived flood set separate from a live one with the same
        ' date.
        If archive Then LayerName = "_archive" & LayerName

        If refresh Then
            ' Removing the cached overlay forces the rebuild below; without refresh, changed flood
            ' data would never be redrawn.
            If Map.Overlays.Contains(LayerName) Then Map.Overlays.Remove(LayerName)
        End If

        If Map.Overlays.Contains(LayerName) Then
            Map.Overlays(LayerName).IsVisible = True
            Return
        End If

        Dim theLayer As New LayerOverlay()
        Dim memoryFeatureLayer As New InMemoryFeatureLayer()
        Dim _bufferFeature As New Feature
        ' The field is set before the empty check, so it changes even when nothing is drawn.
        _currentFlood = theFloods
        If theFloods.FloodShapes Is Nothing OrElse theFloods.FloodShapes.Count = 0 Then Exit Sub

        For Each shape As FloodShape In theFloods.FloodShapes
            ' Each shape gets its own layer because fill color is a per-layer style, not a
            ' per-feature one.
            memoryFeatureLayer = New InMemoryFeatureLayer
            memoryFeatureLayer.Open()
            ' The column is declared before the feature is added so its "FloodDate" value can be
            ' stored and read by the zoom 7+ label style.
            memoryFeatureLayer.Columns.Add(New FeatureSourceColumn("FloodDate"))
            memoryFeatureLayer.Close()

            Dim wktPoly As String = "POLYGON((" & LatLonPointsAsWellKnownData(shape.Points, False) & "))"

            _bufferFeature = New Feature(BaseShape.CreateShapeFromWellKnownData(wktPoly))

            ' The label spans the flood date to five days later; for a date of 28 September, the
            ' second part uses October's abbreviation and day 3.
            _bufferFeature.ColumnValues("FloodDate") = MonthAbbreviation(theFloods.FloodDate.Month) & " " _
                                                        & theFloods.FloodDate.Day.ToString & " - " _
                                                        & MonthAbbreviation(theFloods.FloodDate.AddDays(5).Month) & " " _
                                                        & theFloods.FloodDate.AddDays(5).Day.ToString

            memoryFeatureLayer.InternalFeatures.Add("floodPolygon", _bufferFeature)
            ' Type 0 is possible, 1 likely, and 2 imminent; any other value keeps the layer's
            ' default fill.
            Select Case shape.FloodType
                Case 0
                    memoryFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = FLOODS_POSSIBLE_COLOR
                    memoryFeatureLayer.ZoomLevelSet.ZoomLevel07.DefaultAreaStyle.FillSolidBrush.Color = FLOODS_POSSIBLE_COLOR
                Case 2
                    memoryFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = FLOODS_IMMINENT_COLOR
                    memoryFeatureLayer.ZoomLevelSet.ZoomLevel07.DefaultAreaStyle.FillSolidBrush.Color = FLOODS_IMMINENT_COLOR
                Case 1
                    memoryFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = FLOODS_LIKELY_COLOR
                    memoryFeatureLayer.ZoomLevelSet.ZoomLevel07.DefaultAreaStyle.FillSolidBrush.Color = FLOODS_LIKELY_COLOR
            End Select
            memoryFeatureLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.SimpleColors.Black
            ' Levels 1 to 6 draw only the filled outline, while levels 7 to 20 add the date label
            ' below.
            memoryFeatureLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level06
            memoryFeatureLayer.ZoomLevelSet.ZoomLevel07.DefaultAreaStyle.OutlinePen.Color = GeoColor.SimpleColors.Black
            memoryFeatureLayer.ZoomLevelSet.ZoomLevel07.DefaultTextStyle = New TextStyle("FloodDate", New GeoFont("Arial", 7.0F, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.SimpleColors.Black))
            memoryFeatureLayer.ZoomLevelSet.ZoomLevel07.DefaultTextStyle.Mask = New AreaStyle(New GeoPen(GeoColor.SimpleColors.Black, 0.5F), New GeoSolidBrush(GeoColor.SimpleColors.White))
            memoryFeatureLayer.ZoomLevelSet.ZoomLevel07.DefaultTextStyle.Mask.XOffsetInPixel = -1
            memoryFeatureLayer.ZoomLevelSet.ZoomLevel07.DefaultTextStyle.Mask.YOffsetInPixel = -1

            memoryFeatureLayer.ZoomLevelSet.ZoomLevel07.DefaultTextStyle.MaskMargin = 2
            ' NoOverlapping drops labels that would collide, and UnlimitedDuplicateLabels still
            ' lets every polygon carry the same date text.
            memoryFeatureLayer.ZoomLevelSet.ZoomLevel07.DefaultTextStyle.OverlappingRule = LabelOverlappingRule.NoOverlapping
            memoryFeatureLayer.ZoomLevelSet.ZoomLevel07.DefaultTextStyle.BestPlacement = True
            memoryFeatureLayer.ZoomLevelSet.ZoomLevel07.DefaultTextStyle.DuplicateRule = LabelDuplicateRule.UnlimitedDuplicateLabels

            memoryFeatureLayer.ZoomLevelSet.ZoomLevel07.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            memoryFeatureLayer.Transparency = 200
            memoryFeatureLayer.IsVisible = True
            theLayer.Layers.Add(memoryFeatureLayer)
        Next


        theLayer.Name = LayerName
        Map.Overlays.Add(LayerName, theLayer)

    End Sub

End Class
