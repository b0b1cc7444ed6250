' Builds and shows a map overlay that labels each forecast location of an advisory with its wind
' speed probabilities and its name. The first call for an advisory fills six label-only in-memory
' layers plus a name layer from the advisory's forecasts. Each wind threshold gets a bright layer
' and a muted layer, and the layer a value lands in depends on whether it reaches that threshold.
' The overlay is stored in the map under a name built from the advisory number. Later calls find
' that overlay by name and only raise it and make it visible instead of rebuilding it, so its
' labels stay as they were on the first build.
Imports System.Data.OleDb
Imports System.Math

Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition




Partial Public Class mapDraw_ThinkGeoV6
    Implements System.IDisposable
    Implements IStormRenderHelper

#Region "Probabilities Support"
    '*******************************************************************************************
    ' Color Scheme for Probability Tracking
    '*******************************************************************************************

#Region "Wind Color Scheme"


#End Region

    ''' <summary>
    ''' Has two paths, both keyed on the overlay name: reuse an overlay that already exists, or
    ''' build and insert a new one. It reads the WIND*_COLOR and WIND*_COLOR_LIGHT values of the
    ''' class for label masks.
    ''' </summary>
    Protected Sub ShowWindProbabilityLocations(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowWindProbabilityLocations

        ' When the setting is off the method returns before touching the map, so an overlay
        ' already shown is left in whatever visibility state it had.
        If MapDisplaySettings.DisplayWindProbabilityLocations = False Then Exit Sub

        ' For example, advisory number 12 gives the name "12_WindProbLocations"; the same name is
        ' set on the overlay when it is built, which is what lets Contains find it on later calls.
        Dim strOverlayName As String = theAdvisory.AdvisoryNumber & "_WindProbLocations"
        If Map.Overlays.Contains(strOverlayName) = True Then

            ' The reuse path moves the overlay to the top of the stack and re-shows it, but does
            ' not re-read theAdvisory.ProbabilitiesForecasts.
            Me.Map.Overlays.MoveToTop(strOverlayName)
            Me.Map.Overlays(strOverlayName).IsVisible = True

        Else

            ' No overlay is created when there are no forecasts, so the next call with this
            ' advisory runs this check again.
            If theAdvisory.ProbabilitiesForecasts.Count = 0 Then Exit Sub

            Dim theLayerOverlay As New LayerOverlay


            ' These bright layers take the probabilities that reach their threshold.
            Dim wind34kLayer As New InMemoryFeatureLayer
            Dim wind50kLayer As New InMemoryFeatureLayer
            Dim wind64kLayer As New InMemoryFeatureLayer

            ' These muted layers take the probabilities below the threshold; they differ from the
            ' bright ones only in the mask brush.
            Dim wind34kLayer_DarkBackground As New InMemoryFeatureLayer
            Dim wind50kLayer_DarkBackground As New InMemoryFeatureLayer
            Dim wind64kLayer_DarkBackground As New InMemoryFeatureLayer

            Dim theLocationLayer As New InMemoryFeatureLayer

            ' The "name" column is added between Open and Close so that features can carry a
            ' "name" value for the TextStyle to read.
            theLocationLayer.Open()
            theLocationLayer.Columns.Add(New FeatureSourceColumn("name"))
            theLocationLayer.Close()

            ' Names are styled from ZoomLevel09 up to Level20 only, so they do not show at the
            ' first eight zoom levels, while the wind labels start at ZoomLevel01.
            theLocationLayer.ZoomLevelSet.ZoomLevel09.DefaultTextStyle = New TextStyle("name", New GeoFont("Arial", 9, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.StandardColors.Black))
            theLocationLayer.ZoomLevelSet.ZoomLevel09.DefaultTextStyle.Mask = New AreaStyle(New GeoPen(GeoColor.SimpleColors.Black, 0.5F), New GeoSolidBrush(GeoColor.StandardColors.White))
            theLocationLayer.ZoomLevelSet.ZoomLevel09.DefaultTextStyle.MaskMargin = 2
            ' NoOverlapping lets the engine drop a label that would collide with another label
            ' instead of drawing them on top of each other.
            theLocationLayer.ZoomLevelSet.ZoomLevel09.DefaultTextStyle.OverlappingRule = LabelOverlappingRule.NoOverlapping
            theLocationLayer.ZoomLevelSet.ZoomLevel09.DefaultTextStyle.DuplicateRule = LabelDuplicateRule.UnlimitedDuplicateLabels
            ' Per location the labels form a vertical stack by pixel offset: name +18, 34K at 0,
            ' 50K at -18, 64K at -36, so the four labels of one point do not cover each other.
            theLocationLayer.ZoomLevelSet.ZoomLevel09.DefaultTextStyle.YOffsetInPixel = 18
            theLocationLayer.ZoomLevelSet.ZoomLevel09.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            wind34kLayer.Open()
            wind34kLayer.Columns.Add(New FeatureSourceColumn("speed"))
            wind34kLayer.Close()

            ' The 34K labels use white text on the WIND34K_COLOR mask and have no Y offset, so
            ' they sit on the point itself.
            wind34kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle = New TextStyle("speed", New GeoFont("Arial", 9, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.StandardColors.White))
            wind34kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.Mask = New AreaStyle(New GeoPen(GeoColor.SimpleColors.Black, 0.5F), New GeoSolidBrush(WIND34K_COLOR))
            wind34kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.MaskMargin = 2
            wind34kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.OverlappingRule = LabelOverlappingRule.NoOverlapping
            wind34kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.DuplicateRule = LabelDuplicateRule.UnlimitedDuplicateLabels
            wind34kLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            wind34kLayer_DarkBackground.Open()
            wind34kLayer_DarkBackground.Columns.Add(New FeatureSourceColumn("speed"))
            wind34kLayer_DarkBackground.Close()

            ' Same style as the bright 34K layer except for the WIND34K_COLOR_LIGHT mask.
            wind34kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle = New TextStyle("speed", New GeoFont("Arial", 9, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.StandardColors.White))
            wind34kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.Mask = New AreaStyle(New GeoPen(GeoColor.SimpleColors.Black, 0.5F), New GeoSolidBrush(WIND34K_COLOR_LIGHT))
            wind34kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.MaskMargin = 2
            wind34kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.OverlappingRule = LabelOverlappingRule.NoOverlapping
            wind34kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.DuplicateRule = LabelDuplicateRule.UnlimitedDuplicateLabels
            wind34kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            wind50kLayer.Open()
            wind50kLayer.Columns.Add(New FeatureSourceColumn("speed"))
            wind50kLayer.Close()

            ' The 50K labels switch to black text and sit 18 pixels off the point in the opposite
            ' direction to the name.
            wind50kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle = New TextStyle("speed", New GeoFont("Arial", 9, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.StandardColors.Black))
            wind50kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.Mask = New AreaStyle(New GeoPen(GeoColor.SimpleColors.Black, 0.5F), New GeoSolidBrush(WIND50K_COLOR))
            wind50kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.MaskMargin = 2
            wind50kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.OverlappingRule = LabelOverlappingRule.NoOverlapping
            wind50kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.DuplicateRule = LabelDuplicateRule.UnlimitedDuplicateLabels
            wind50kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.YOffsetInPixel = -18
            wind50kLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            wind50kLayer_DarkBackground.Open()
            wind50kLayer_DarkBackground.Columns.Add(New FeatureSourceColumn("speed"))
            wind50kLayer_DarkBackground.Close()

            ' Same style as the bright 50K layer except for the WIND50K_COLOR_LIGHT mask.
            wind50kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle = New TextStyle("speed", New GeoFont("Arial", 9, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.StandardColors.Black))
            wind50kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.Mask = New AreaStyle(New GeoPen(GeoColor.SimpleColors.Black, 0.5F), New GeoSolidBrush(WIND50K_COLOR_LIGHT))
            wind50kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.MaskMargin = 2
            wind50kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.OverlappingRule = LabelOverlappingRule.NoOverlapping
            wind50kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.DuplicateRule = LabelDuplicateRule.UnlimitedDuplicateLabels
            wind50kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.YOffsetInPixel = -18
            wind50kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            wind64kLayer.Open()
            wind64kLayer.Columns.Add(New FeatureSourceColumn("speed"))
            wind64kLayer.Close()

            ' The 64K labels use black text and an offset of -36, placing them beyond the 50K
            ' label.
            wind64kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle = New TextStyle("speed", New GeoFont("Arial", 9, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.StandardColors.Black))
            wind64kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.Mask = New AreaStyle(New GeoPen(GeoColor.SimpleColors.Black, 0.5F), New GeoSolidBrush(WIND64K_COLOR))
            wind64kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.MaskMargin = 2
            wind64kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.OverlappingRule = LabelOverlappingRule.NoOverlapping
            wind64kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.DuplicateRule = LabelDuplicateRule.UnlimitedDuplicateLabels
            wind64kLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.YOffsetInPixel = -36
            wind64kLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            wind64kLayer_DarkBackground.Open()
            wind64kLayer_DarkBackground.Columns.Add(New FeatureSourceColumn("speed"))
            wind64kLayer_DarkBackground.Close()

            ' Same style as the bright 64K layer except for the WIND64K_COLOR_LIGHT mask.
            wind64kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle = New TextStyle("speed", New GeoFont("Arial", 9, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.StandardColors.Black))
            wind64kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.Mask = New AreaStyle(New GeoPen(GeoColor.SimpleColors.Black, 0.5F), New GeoSolidBrush(WIND64K_COLOR_LIGHT))
            wind64kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.MaskMargin = 2
            wind64kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.OverlappingRule = LabelOverlappingRule.NoOverlapping
            wind64kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.DuplicateRule = LabelDuplicateRule.UnlimitedDuplicateLabels
            wind64kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.YOffsetInPixel = -36
            wind64kLayer_DarkBackground.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            ' Each location yields four features: one in each bright/muted pair and one name.
            ' Every point is built with x = negated Lon and y = Lat, so a stored Lon of 75.5 and
            ' Lat of 35.2 become the point (-75.5, 35.2).
            For Each theForecastLocation As ProbabilityForecast In theAdvisory.ProbabilitiesForecasts

                ' The 34K cutoff is 3. A value of 5 goes to the bright layer, and a value of 2
                ' goes to the muted layer and is still shown.
                If theForecastLocation.Probability34K >= 3 Then

                    ' Show Probability of 34K wind speed on the Yellow Background
                    Dim theFeature As Feature = New Feature(New PointShape(-theForecastLocation.LatLon.Lon, theForecastLocation.LatLon.Lat))
                    ' The label text is the probability's ToString output, read by the "speed"
                    ' TextStyle.
                    theFeature.ColumnValues("speed") = theForecastLocation.Probability34K.ToString
                    wind34kLayer.InternalFeatures.Add(theFeature)

                Else

                    ' Show Probability of 34K wind speed on the Yellow Background - Dark - Muted
                    Dim theFeature As Feature = New Feature(New PointShape(-theForecastLocation.LatLon.Lon, theForecastLocation.LatLon.Lat))
                    theFeature.ColumnValues("speed") = theForecastLocation.Probability34K.ToString
                    wind34kLayer_DarkBackground.InternalFeatures.Add(theFeature)

                End If

                ' The 50K cutoff is also 3, so a location can be bright for 34K and muted for 50K
                ' at the same time.
                If theForecastLocation.Probability50K >= 3 Then

                    ' Show Probability of 50K wind speed on the Orange Background
                    Dim theFeature As Feature = New Feature(New PointShape(-theForecastLocation.LatLon.Lon, theForecastLocation.LatLon.Lat))
                    theFeature.ColumnValues("speed") = theForecastLocation.Probability50K.ToString
                    wind50kLayer.InternalFeatures.Add(theFeature)

                Else

                    ' Show Probability of 50K wind speed on the Orange Background Dark - Muted
                    Dim theFeature As Feature = New Feature(New PointShape(-theForecastLocation.LatLon.Lon, theForecastLocation.LatLon.Lat))
                    theFeature.ColumnValues("speed") = theForecastLocation.Probability50K.ToString
                    wind50kLayer_DarkBackground.InternalFeatures.Add(theFeature)

                End If

                ' The 64K cutoff is lower, at 1. A value of 1 is bright here, while the same value
                ' would be muted for 34K or 50K; only values below 1 reach the muted 64K layer.
                If theForecastLocation.Probability64K >= 1 Then

                    ' Show Probability of 64K wind speed on the Red Background
                    Dim theFeature As Feature = New Feature(New PointShape(-theForecastLocation.LatLon.Lon, theForecastLocation.LatLon.Lat))
                    theFeature.ColumnValues("speed") = theForecastLocation.Probability64K.ToString
                    wind64kLayer.InternalFeatures.Add(theFeature)

                Else

                    ' Show Probability of 64K wind speed on the Red Background Dark - Muted
                    Dim theFeature As Feature = New Feature(New PointShape(-theForecastLocation.LatLon.Lon, theForecastLocation.LatLon.Lat))
                    theFeature.ColumnValues("speed") = theForecastLocation.Probability64K.ToString
                    wind64kLayer_DarkBackground.InternalFeatures.Add(theFeature)

                End If

                ' The name feature is added for every location whatever its probabilities, so a
                ' location with all values below the cutoffs is still named.
                Dim theLocationFeature As Feature = New Feature(New PointShape(-theForecastLocation.LatLon.Lon, theForecastLocation.LatLon.Lat))
                theLocationFeature.ColumnValues("name") = theForecastLocation.Name
                theLocationLayer.InternalFeatures.Add(theLocationFeature)

            Next

            ' The bright layers are added first, then the muted ones, and the name layer last of
            ' the seven.
            theLayerOverlay.Layers.Add(wind34kLayer)
            theLayerOverlay.Layers.Add(wind50kLayer)
            theLayerOverlay.Layers.Add(wind64kLayer)

            theLayerOverlay.Layers.Add(wind34kLayer_DarkBackground)
            theLayerOverlay.Layers.Add(wind50kLayer_DarkBackground)
            theLayerOverlay.Layers.Add(wind64kLayer_DarkBackground)


            theLayerOverlay.Layers.Add(theLocationLayer)

            ' Setting Name makes the overlay match strOverlayName, the key the Contains check uses
            ' on the next call.
            theLayerOverlay.Name = strOverlayName
            ' Inserting at index Count appends the new overlay after every overlay already in the
            ' map.
            Me.Map.Overlays.Insert(Me.Map.Overlays.Count, strOverlayName, theLayerOverlay)

        End If

    End Sub

#End Region


End Class
