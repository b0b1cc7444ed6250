' Builds the map overlays this renderer adds on top of the base map: an alternate forecast track
' from an advisory's forecasts, free-text annotations, city labels read from shapefiles, and
' county/state outlines. Each method works with a named overlay in the map's overlay collection,
' filling in-memory or shapefile feature layers whose styles are set on one zoom level and applied
' up to Level20. The track and annotation overlays are removed and rebuilt on every call. The city
' and county overlays are built once; later calls only change their visibility or their position
' in the collection.
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.WinForms
Imports Ellaza.frmMain.MapShape
Imports System.IO


Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper, IDisposable

#Region " Internal (Private) Properties "

#End Region

#Region " Public Subs "


    ''' <summary>
    ''' The overlay key joins storm name, advisory number and a fixed suffix, so advisory 12 of a
    ''' storm named Alpha gives "Alpha_12_ForecastTrackAlternate". Each advisory therefore owns a
    ''' separate alternate-track overlay, and redrawing the same advisory replaces it.
    ''' </summary>
    Protected Sub ShowAlternativeTrack(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowAlternativeTrack
        Dim LayerName As String = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_" & "ForecastTrackAlternate"

        If (Map.Overlays.Contains(LayerName)) Then
            RemoveExistingMapLayer(LayerName)
        End If
        Dim theLayerOverlay As New ThinkGeo.MapSuite.DesktopEdition.LayerOverlay
        Dim myRectangle As ThinkGeo.MapSuite.Core.RectangleShape
        Dim myPoint As ThinkGeo.MapSuite.Core.PointShape
        Dim myFeature As Feature


        ' Counts interpolated forecasts seen since the last non-interpolated one. The hourly
        ' marker pattern depends on this value, so forecasts must arrive in time order.
        Dim cnt As Integer = 0
        Dim myInterpFL As New InMemoryFeatureLayer
        Dim myIntepPointFL As New InMemoryFeatureLayer
        Dim myOfficalPointFL As New InMemoryFeatureLayer

        Dim theForecasts As StormForecastCollection = theAdvisory.Forecasts

        'create styles
        myInterpFL.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
        ' Holds a white square with a black outline for each non-interpolated forecast.
        myInterpFL.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.SimpleColors.Black
        myInterpFL.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = GeoColor.SimpleColors.White
        ' Holds hollow squares with a black outline, one for every sixth interpolated forecast.
        myIntepPointFL.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
        myIntepPointFL.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = GeoColor.SimpleColors.Transparent
        myIntepPointFL.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.SimpleColors.Black
        ' Holds square point symbols for the remaining interpolated forecasts before hour 72.
        myOfficalPointFL.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Square
        myOfficalPointFL.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 0.95
        myOfficalPointFL.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
        myOfficalPointFL.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
        myOfficalPointFL.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = GeoColor.SimpleColors.Black

        For Each Forecast As StormForecast In theForecasts

            ' Interpolated forecasts add features only when hourly forecasts are enabled. The
            ' counter still increases when they are disabled, and it is reset only by the next
            ' non-interpolated forecast.
            If Forecast.Interpolated = True Then

                cnt += 1
                If MapDisplaySettings.DisplayHourlyForecasts = True Then
                    ' Starting after a non-interpolated forecast, interpolated entries 6, 12 and
                    ' 18 become hollow squares. Entries 1–5 and 7–11 become points, but only while
                    ' their hour is below 72.
                    If cnt Mod 6 = 0 Then
                        ' The stored longitude is negated to get the map X, so a stored 80 is
                        ' drawn at X = -80. The corners (x - size, y + size) and (x + size, y -
                        ' size) form a square 2 × FORECAST_POINT_SIZE wide, centred on the
                        ' forecast position.
                        myRectangle = New ThinkGeo.MapSuite.Core.RectangleShape(-Forecast.LatLon.Lon - FORECAST_POINT_SIZE, Forecast.LatLon.Lat + FORECAST_POINT_SIZE, -Forecast.LatLon.Lon + FORECAST_POINT_SIZE, Forecast.LatLon.Lat - FORECAST_POINT_SIZE)
                        myFeature = New Feature(myRectangle)
                        ' The layer is opened around each edit because EditTools work only on an
                        ' open layer. Each feature is committed in its own transaction.
                        myIntepPointFL.Open()
                        myIntepPointFL.EditTools.BeginTransaction()
                        myIntepPointFL.EditTools.Add(myFeature)
                        myIntepPointFL.EditTools.CommitTransaction()
                        myIntepPointFL.Close()
                    ElseIf Forecast.Hour < 72 Then
                        myPoint = New PointShape(-Forecast.LatLon.Lon, Forecast.LatLon.Lat)
                        myFeature = New Feature(myPoint)
                        myOfficalPointFL.Open()
                        myOfficalPointFL.EditTools.BeginTransaction()
                        myOfficalPointFL.EditTools.Add(myFeature)
                        myOfficalPointFL.EditTools.CommitTransaction()
                        myOfficalPointFL.Close()
                    End If
                End If
            Else

                ' Same negated-longitude square, sized by OFFICIAL_FORECAST_POINT_SIZE instead.
                myRectangle = New ThinkGeo.MapSuite.Core.RectangleShape(-Forecast.LatLon.Lon - OFFICIAL_FORECAST_POINT_SIZE, Forecast.LatLon.Lat + OFFICIAL_FORECAST_POINT_SIZE, -Forecast.LatLon.Lon + OFFICIAL_FORECAST_POINT_SIZE, Forecast.LatLon.Lat - OFFICIAL_FORECAST_POINT_SIZE)
                myFeature = New Feature(myRectangle)
                myInterpFL.Open()
                myInterpFL.EditTools.BeginTransaction()
                myInterpFL.EditTools.Add(myFeature)
                myInterpFL.EditTools.CommitTransaction()
                myInterpFL.Close()
                ' Restarts the six-step count from this forecast, so the hollow squares line up
                ' with each non-interpolated forecast, not with the start of the list.
                cnt = 0

            End If

        Next

        ' All three layers go into one overlay, so the whole alternate track is removed or
        ' replaced as a unit under its key.
        theLayerOverlay.Layers.Add(myInterpFL)
        theLayerOverlay.Layers.Add(myIntepPointFL)
        theLayerOverlay.Layers.Add(myOfficalPointFL)
        theLayerOverlay.Name = LayerName


        ' Removing by the same name again just before the add means the add never finds an entry
        ' with this key already present.
        RemoveExistingMapLayer(theLayerOverlay.Name)
        Map.Overlays.Add(LayerName, theLayerOverlay)

    End Sub

    ''' <summary>
    ''' All annotations share the fixed key "_annotateText", so each call replaces every annotation
    ''' drawn by the previous call.
    ''' </summary>
    Protected Sub ShowAnnotateText(ByVal theAnnos As AnnotationCollection) Implements IStormRenderHelper.ShowAnnotateText

        'first remove graphics layer if it exists
        Dim LayerName As String = "_annotateText"

        RemoveExistingMapLayer(LayerName)

        'create the overlay to store
        Dim annoLayers As New ThinkGeo.MapSuite.DesktopEdition.LayerOverlay
        Dim myTextStyle As ThinkGeo.MapSuite.Core.TextStyle
        Dim myText As ThinkGeo.MapSuite.Core.GeoFont
        Dim myTextColor As ThinkGeo.MapSuite.Core.GeoColor


        Dim myFeature As Feature
        Dim myLayer As InMemoryFeatureLayer
        Dim textLoc As PointShape

        ' Each annotation gets its own layer because font and colour are set per layer through its
        ' default text style.
        For Each theAnno As Annotation In theAnnos

            'create a new layer for each as we will have min distance to display
            myLayer = New InMemoryFeatureLayer
            myLayer.Open()
            ' The "annoText" column lets the text style read each label from the feature's column
            ' value.
            myLayer.Columns.Add(New FeatureSourceColumn("annoText"))
            myLayer.Close()

            'set the text props
            Select Case True
                ' Select Case True takes the first true branch. Bold sizes are tested first, and
                ' large wins over medium over small. With medium and small both set and bold off,
                ' the result is 12pt regular. With no size flag set, the result is 12pt regular
                ' even when bold is set.
                Case theAnno.FontLarge = True And theAnno.FontBold = True
                    myText = New GeoFont("Arial", 16, DrawingFontStyles.Bold)
                Case theAnno.FontMedium = True And theAnno.FontBold = True
                    myText = New GeoFont("Arial", 12, DrawingFontStyles.Bold)
                Case theAnno.FontSmall = True And theAnno.FontBold = True
                    myText = New GeoFont("Arial", 8, DrawingFontStyles.Bold)
                Case theAnno.FontLarge = True
                    myText = New GeoFont("Arial", 16, DrawingFontStyles.Regular)
                Case theAnno.FontMedium = True
                    myText = New GeoFont("Arial", 12, DrawingFontStyles.Regular)
                Case theAnno.FontSmall
                    myText = New GeoFont("Arial", 8, DrawingFontStyles.Regular)
                Case Else
                    myText = New GeoFont("Arial", 12, DrawingFontStyles.Regular)
            End Select

            'set the color
            Select Case theAnno.TextColor
                ' System.Drawing.Color equality also compares the named-colour state. A colour
                ' with Blue's ARGB value that was not taken from Color.Blue falls through to
                ' black.
                Case System.Drawing.Color.Black
                    myTextColor = GeoColor.SimpleColors.Black
                Case System.Drawing.Color.Blue
                    myTextColor = GeoColor.SimpleColors.Blue
                Case System.Drawing.Color.Red
                    myTextColor = GeoColor.SimpleColors.Red
                Case Else
                    myTextColor = GeoColor.SimpleColors.Black
            End Select


            'set the style
            myTextStyle = New ThinkGeo.MapSuite.Core.TextStyle("annoText", myText, New ThinkGeo.MapSuite.Core.GeoSolidBrush(myTextColor))
            myLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle = myTextStyle
            ' CenterRight places the label to the right of its point. NoOverlapping lets the label
            ' be dropped when it would overlap another label.
            myLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.PointPlacement = PointPlacement.CenterRight
            myLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.OverlappingRule = LabelOverlappingRule.NoOverlapping
            myLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            'create the text location feature
            textLoc = New PointShape(theAnno.TextLocation.Lon, theAnno.TextLocation.Lat)
            myFeature = New Feature(textLoc)
            myFeature.ColumnValues("annoText") = theAnno.Text

            'add the label to the layer
            myLayer.IsVisible = True
            myLayer.Open()
            myLayer.EditTools.BeginTransaction()
            myLayer.InternalFeatures.Add(myFeature)
            myLayer.EditTools.CommitTransaction()
            myLayer.Close()

            'add the point layer to the LO collection for future rmoval
            annoLayers.Layers.Add(myLayer)

        Next

        ' The name is set to the same key used for the add, so the removal at the top of the next
        ' call finds this overlay.
        annoLayers.Name = LayerName

        'add new shape layer
        Map.Overlays.Add(LayerName, annoLayers)

    End Sub


    ''' <summary>
    ''' Builds the city overlay only when it is missing and wanted. Otherwise it just syncs the
    ''' existing overlay's visibility with the display setting.
    ''' </summary>
    Protected Sub ShowCityNames() Implements IStormRenderHelper.ShowCityNames


        Dim file1 As String
        Dim file2 As String
        Dim theCitiesLayer1 As ShapeFileFeatureLayer
        Dim theCitiesLayer2 As ShapeFileFeatureLayer
        Dim theFont As GeoFont
        Dim theCityOverlay As ThinkGeo.MapSuite.DesktopEdition.LayerOverlay

        '  IMPORTANT NOTE:  ALSO SEE:  "CapabilitiesForm/Take_Action_On_CheckBox_DisplayCityNames"


        If Me._theMap.Overlays.Contains("layerCityNames") = True Then


            ' Case 1.  If the Cities ShapeFileFeatureLayer already exists,
            '          then just make sure that it's "visible" property matches
            '          the requested setting.

            Me._theMap.Overlays.MoveToTop("layerCityNames")
            ' Moving the overlay to the top on every call keeps city labels above overlays added
            ' after it was first created.
            Me._theMap.Overlays("layerCityNames").IsVisible = Me.MapDisplaySettings.DisplayCityNames
        Else
            If Me.MapDisplaySettings.DisplayCityNames = False Then

                ' Case 2.  If the Cities ShapeFileFeatureLayer *DOES NOT* already exists,
                '          and we do NOT want to display them, then just return
                '          from this function.  (Because, we don't want to add them.)


            Else

                ' Case 3.  If the Cities ShapeFileFeatureLayer *DOES NOT* already exist,
                '          but we DO want to display them, then add them to the map.

                file1 = Folders.HurrevacAppDataDirectory & "\cities1.shp"
                ' Default shapefile paths, each checked separately below for a custom replacement.
                file2 = Folders.HurrevacAppDataDirectory & "\cities2.shp"

                ' Each custom file replaces only its own default, so a custom first file can sit
                ' alongside the stock second file.
                If File.Exists(Folders.HurrevacAppDataDirectory & "\customcities1.shp") Then file1 = Folders.HurrevacAppDataDirectory & "\customcities1.shp"
                If File.Exists(Folders.HurrevacAppDataDirectory & "\customcities2.shp") Then file2 = Folders.HurrevacAppDataDirectory & "\customcities2.shp"

                theFont = New GeoFont("Ariel", 8, DrawingFontStyles.Regular)

                ' The first layer is styled from ZoomLevel08 through Level20, so its cities appear
                ' one zoom level earlier than the second layer's, which starts at ZoomLevel09. Its
                ' labels read the "city_name" column, and the second layer's read "NAME", so each
                ' shapefile must contain that column.
                theCitiesLayer1 = New ShapeFileFeatureLayer(file1)
                theCitiesLayer1.ZoomLevelSet.ZoomLevel08.DefaultPointStyle = PointStyles.City5
                theCitiesLayer1.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Circle
                theCitiesLayer1.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolPen.Color = GeoColor.StandardColors.RoyalBlue
                theCitiesLayer1.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSolidBrush.Color = GeoColor.StandardColors.RoyalBlue
                theCitiesLayer1.ZoomLevelSet.ZoomLevel08.DefaultTextStyle = New TextStyle("city_name", _
                                                                                      New GeoFont("Arial", 11), _
                                                                                      New GeoSolidBrush(GeoColor.StandardColors.Navy))
                theCitiesLayer1.ZoomLevelSet.ZoomLevel08.DefaultTextStyle.XOffsetInPixel = 4
                theCitiesLayer1.ZoomLevelSet.ZoomLevel08.DefaultTextStyle.OverlappingRule = LabelOverlappingRule.NoOverlapping
                theCitiesLayer1.ZoomLevelSet.ZoomLevel08.DefaultTextStyle.BestPlacement = True
                theCitiesLayer1.ZoomLevelSet.ZoomLevel08.DefaultTextStyle.HaloPen.Color = GeoColor.StandardColors.White
                theCitiesLayer1.ZoomLevelSet.ZoomLevel08.DefaultTextStyle.HaloPen.Width = 1
                theCitiesLayer1.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
                ' With RequireIndex off, the shapefile can be opened without a spatial index file.
                theCitiesLayer1.RequireIndex = False
                ' A 25 percent margin around the view is drawn as well, so points and labels just
                ' outside the edge are still included.
                theCitiesLayer1.DrawingMarginPercentage = 25
                theCitiesLayer1.Name = "layerCities1"

                theCitiesLayer2 = New ShapeFileFeatureLayer(file2)
                theCitiesLayer2.ZoomLevelSet.ZoomLevel09.DefaultPointStyle = PointStyles.City6
                theCitiesLayer2.ZoomLevelSet.ZoomLevel09.DefaultPointStyle.SymbolPen.Color = GeoColor.StandardColors.RoyalBlue
                theCitiesLayer2.ZoomLevelSet.ZoomLevel09.DefaultPointStyle.SymbolSolidBrush.Color = GeoColor.StandardColors.RoyalBlue
                theCitiesLayer2.ZoomLevelSet.ZoomLevel09.DefaultTextStyle = New TextStyle("NAME", _
                                                                                          New GeoFont("Arial", 9), _
                                                                                          New GeoSolidBrush(GeoColor.StandardColors.Navy))
                theCitiesLayer2.ZoomLevelSet.ZoomLevel09.DefaultTextStyle.XOffsetInPixel = 4
                theCitiesLayer2.ZoomLevelSet.ZoomLevel09.DefaultTextStyle.OverlappingRule = LabelOverlappingRule.NoOverlapping
                theCitiesLayer2.ZoomLevelSet.ZoomLevel09.DefaultTextStyle.BestPlacement = True
                theCitiesLayer2.ZoomLevelSet.ZoomLevel09.DefaultTextStyle.HaloPen.Color = GeoColor.StandardColors.White
                theCitiesLayer2.ZoomLevelSet.ZoomLevel09.DefaultTextStyle.HaloPen.Width = 1
                theCitiesLayer2.ZoomLevelSet.ZoomLevel09.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
                theCitiesLayer2.RequireIndex = False
                theCitiesLayer2.DrawingMarginPercentage = 25
                theCitiesLayer2.Name = "layerCities2"

                theCityOverlay = New ThinkGeo.MapSuite.DesktopEdition.LayerOverlay

                'Fixed per ThinkGeo recommendation
                theCityOverlay.Name = "layerCityNames"
                theCityOverlay.Layers.Add(theCitiesLayer1)
                theCityOverlay.Layers.Add(theCitiesLayer2)

                ' Once this overlay is added, later calls take the first branch and only update
                ' visibility and order.
                Me._theMap.Overlays.Add("layerCityNames", theCityOverlay)

            End If


        End If

    End Sub

    ''' <summary>
    ''' There is no hide path here: an existing overlay is always made visible, and a missing one is
    ''' created visible.
    ''' </summary>
    Protected Sub ShowCountyBoarders() Implements IStormRenderHelper.ShowCountyBoarders

        Dim theLayer As ShapeFileFeatureLayer
        Dim theOverlay As ThinkGeo.MapSuite.DesktopEdition.LayerOverlay

        If Me._theMap.Overlays.Contains("layerCountyBoarder") Then

            'always reset the position to keep sequence properly
            Me._theMap.Overlays.MoveTo("layerCountyBoarder", 4)
            ' The visibility is forced on each call, even if other code turned it off.
            Me._theMap.Overlays("layerCountyBoarder").IsVisible = True

        Else

            ' The path is built from the app-data folder; no custom override is checked here,
            ' unlike the city files.
            theLayer = New ShapeFileFeatureLayer(Folders.HurrevacAppDataDirectory + "\counties.shp")

            'State Boarders
            theLayer.ZoomLevelSet.ZoomLevel08.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.Transparent)
            theLayer.ZoomLevelSet.ZoomLevel08.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.DarkGray
            theLayer.ZoomLevelSet.ZoomLevel08.DefaultAreaStyle.OutlinePen.Width = 0.5
            ' Zoom levels 8–9 draw only dark gray 0.5-width outlines with a transparent fill.
            ' Levels below 8 have no style, so nothing is drawn there.
            theLayer.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level09

            'County Boarders
            theLayer.ZoomLevelSet.ZoomLevel10.DefaultTextStyle = TextStyles.State1("NAME")
            theLayer.ZoomLevelSet.ZoomLevel10.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.Transparent)
            theLayer.ZoomLevelSet.ZoomLevel10.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.DarkGray
            theLayer.ZoomLevelSet.ZoomLevel10.DefaultAreaStyle.OutlinePen.Width = 0.5
            theLayer.ZoomLevelSet.ZoomLevel10.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            theLayer.DrawingMarginPercentage = 25
            theOverlay = New ThinkGeo.MapSuite.DesktopEdition.LayerOverlay

            'Fixed per ThinkGeo recommendation
            theOverlay.Name = "layerCountyBoarder"
            theOverlay.Layers.Add(theLayer)
            ' The first call creates the overlay. Later calls find the key and take the
            ' reposition-and-show branch instead.
            Me._theMap.Overlays.Add("layerCountyBoarder", theOverlay)

        End If

    End Sub

#End Region

End Class
