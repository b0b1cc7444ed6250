' Draws three kinds of map overlay: river gage markers, state outlines and the current storm
' center. Each method builds a ThinkGeo LayerOverlay and stores it in the map's overlay collection
' under a fixed or computed key. On later calls the stored overlay is shown again instead of being
' rebuilt. River gages are grouped into in-memory layers, one per fill colour and outline width,
' each paired with a half-size layer for closer zoom levels. The private IStormRenderHelper
' members forward to the protected methods, so callers using the interface and callers in
' subclasses run the same code.
Option Explicit On
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition
Imports System.Windows.Forms
Imports System.Drawing
Imports Ellaza.A_PublicSubs

Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper, IDisposable

    ''' <summary>
    ''' Builds or reuses the gage overlay. Live and archived sets get separate overlay keys, so each
    ''' keeps its own cached overlay. Setting refresh drops the cached overlay first so that it is
    ''' rebuilt from theGages.
    ''' </summary>
    Protected Sub ShowRiverGages(ByVal theGages As RiverGageCollection, ByVal refresh As Boolean, archive As Boolean)
        Dim the_gage_size As Single
        Dim the_circle_flag As Boolean
        Dim archiveAdd As String = "_RiverGages"
        Dim layerName As String
        Dim layerSmallName As String
        Dim theGagePointLayer As InMemoryFeatureLayer
        Dim theGagePointLayerSmall As InMemoryFeatureLayer
        Dim theGagePointShape As PointShape
        Dim theRectangleShape1 As RectangleShape
        Dim theRectangleShape2 As RectangleShape
        Dim theEllipse As EllipseShape
        Dim theEllipseSmall As EllipseShape
        Dim theLayers As Dictionary(Of String, InMemoryFeatureLayer)

        ' Drawing variables
        Dim draw_background_color As GeoColor
        Dim draw_border_color As GeoColor

        ' With archive set, the key becomes "_archive_RiverGages"; otherwise it stays
        ' "_RiverGages".
        If archive = True Then
            archiveAdd = "_archive" & archiveAdd
        End If

        If refresh = True Then
            If Map.Overlays.Contains(archiveAdd) = True Then Map.Overlays.Remove(archiveAdd)
        End If

        ' Reusing the overlay ignores theGages, so new gage data appears only after a call with
        ' refresh. MoveToTop keeps the overlay above any overlays added since it was built.
        If Map.Overlays.Contains(archiveAdd) = True Then
            ' Show existing overlay
            Map.Overlays(archiveAdd).IsVisible = True
            Map.Overlays.MoveToTop(archiveAdd)
        Else
            Dim theOverlay As New ThinkGeo.MapSuite.DesktopEdition.LayerOverlay
            Dim theEllipse_size As Single

            ' Create New Layers
            theEllipse = Nothing
            theRectangleShape1 = Nothing
            theEllipseSmall = Nothing
            theRectangleShape2 = Nothing
            ' Holds both the large and the "small" layers for this build, keyed by style. It
            ' starts empty on every rebuild.
            theLayers = New Dictionary(Of String, InMemoryFeatureLayer)
            For Each Gage As RiverGageData In theGages
                ' A gage with no position adds nothing and does not affect the layer keys.
                If Gage.GageLatLon Is Nothing Then
                    Continue For
                End If
                ' A missing time becomes today's date as MM/dd/yyyy followed by hour 00, so the
                ' first five characters parse as today.
                If Gage.ObsDataLatestDTG Is Nothing Then Gage.ObsDataLatestDTG = Now.Month.ToString("00") & "/" & Now.Day.ToString("00") & "/" & Now.Year.ToString() & " 00"
                ' See if time fits (only Hours)
                Dim the_eastern_date As Date = DateAdd("h", Val(Microsoft.VisualBasic.Right(Gage.ObsDataLatestDTG, 2)), CDate(Microsoft.VisualBasic.Left(Gage.ObsDataLatestDTG, 5) & "/" & LTrim(Str(Year(Now)))))
                ' The current time is shifted back by ZtoDaylightOffset hours, so the age is
                ' measured against that shifted clock.
                Dim the_utc_time As Date = DateAdd("h", -ZtoDaylightOffset, Now)
                ' DateDiff with "h" counts the hour boundaries crossed. An observation at 15:00
                ' against a shifted time of 17:40 gives 2. A time ahead of the clock gives a
                ' negative value, which the Math.Abs checks below treat like an old one.
                Dim the_date_diff As Integer = DateDiff("h", the_eastern_date, the_utc_time)
                Dim the_outline_width As Integer = 2

                ' Major, moderate and minor flooding each have their own colour. Below flood
                ' stage, None and any other state share the no-flooding colour. The no-data and
                ' stale rules below can still replace it.
                Select Case Gage.RiverState
                    Case RiverGages.RiverCondition.MajorFlood
                        draw_background_color = RIVER_GAGES_MAJOR_FLOODING_COLOR
                    Case RiverGages.RiverCondition.ModerateFlood
                        draw_background_color = RIVER_GAGES_MODERATE_FLOODING_COLOR
                    Case RiverGages.RiverCondition.MinorFlood
                        draw_background_color = RIVER_GAGES_MINOR_FLOODING_COLOR
                    Case RiverGages.RiverCondition.BelowFloodStage
                        draw_background_color = RIVER_GAGES_NO_FLOODING_COLOR
                    Case RiverGages.RiverCondition.None
                        draw_background_color = RIVER_GAGES_NO_FLOODING_COLOR
                    Case Else
                        draw_background_color = RIVER_GAGES_NO_FLOODING_COLOR
                End Select

                ' Only circles use this factor. A Hawaii forecast circle gets FORECAST_POINT_SIZE
                ' * 0.3, and a Hawaii no-data circle gets 0.03 * 0.3 = 0.009.
                If Gage.StateID = "HI" Then
                    theEllipse_size = 1 * 0.3
                Else
                    theEllipse_size = 1
                End If

                ' A gage with no data becomes a small white circle with a width of 1, whatever its
                ' flood state.
                If Gage.ValidData = False Then
                    ' We got no data at all.
                    the_gage_size = 0.03 * theEllipse_size
                    the_circle_flag = True
                    draw_border_color = GeoColor.SimpleColors.Black
                    draw_background_color = GeoColor.SimpleColors.White
                    the_outline_width = 1

                Else
                    ' OBS data only gages are drawn as squares
                    If Gage.OBSDataOnly = True Then
                        ' Squares never use the_gage_size or theEllipse_size. They are always 0.1
                        ' wide (0.05 on each side of the gage), with a 0.05 wide small copy, even
                        ' in Hawaii.
                        the_circle_flag = False
                    Else
                        the_gage_size = FORECAST_POINT_SIZE * theEllipse_size
                        the_circle_flag = True
                    End If
                End If

                ' This rule applies only to live sets. At 72 hours or more, any gage becomes a
                ' white square, even one that would have been a circle. Archived sets keep their
                ' shape and colour at any age.
                If theGages.ArchivedData = False AndAlso Math.Abs(the_date_diff) >= 72 Then
                    ' Old observation. Show gage as white square.
                    draw_background_color = GeoColor.SimpleColors.White
                    draw_border_color = GeoColor.SimpleColors.Black
                    the_circle_flag = False
                    the_outline_width = 1
                End If
                ' Ages of 31 to 71 hours get a width of 1. An age of exactly 30 keeps 2, and 72 or
                ' more falls outside this range.
                If Math.Abs(the_date_diff) > 30 And Math.Abs(the_date_diff) < 72 Then
                    ' Observation data is between 30 and 72 hours old.
                    the_outline_width = 1
                End If

                ' Add layer to collection
                If the_circle_flag = True Then
                    ' Both circles are centred on the gage, with longitude as x and latitude as y.
                    ' The small one has half the size.
                    theEllipse = New EllipseShape(New PointShape(Gage.GageLatLon.Lon, Gage.GageLatLon.Lat), the_gage_size)
                    theEllipseSmall = New EllipseShape(New PointShape(Gage.GageLatLon.Lon, Gage.GageLatLon.Lat), the_gage_size / 2)

                Else
                    ' The square runs from (lon - size, lat + size) at the upper left to (lon +
                    ' size, lat - size) at the lower right. The small square uses half the offset
                    ' on each side.
                    theGagePointShape = New PointShape(Gage.GageLatLon.Lon - FORECAST_POINT_SIZE, Gage.GageLatLon.Lat + FORECAST_POINT_SIZE)
                    theRectangleShape1 = New RectangleShape(theGagePointShape, New PointShape(Gage.GageLatLon.Lon + FORECAST_POINT_SIZE, Gage.GageLatLon.Lat - FORECAST_POINT_SIZE))
                    theRectangleShape2 = New RectangleShape(New PointShape(Gage.GageLatLon.Lon - FORECAST_POINT_SIZE / 2, Gage.GageLatLon.Lat + FORECAST_POINT_SIZE / 2), _
                    New PointShape(Gage.GageLatLon.Lon + FORECAST_POINT_SIZE / 2, Gage.GageLatLon.Lat - FORECAST_POINT_SIZE / 2))
                End If

                ' Assign Layer name
                layerName = GeoColor.ToWin32(draw_background_color) & "/" & the_outline_width.ToString
                layerSmallName = "small" & GeoColor.ToWin32(draw_background_color) & "/" & the_outline_width.ToString

                ' Test if float exists
                If theLayers.ContainsKey(layerName) Then
                    ' Just add point to existing floater
                    theGagePointLayer = theLayers(layerName)
                    theGagePointLayerSmall = theLayers(layerSmallName)
                    If the_circle_flag = True Then
                        theGagePointLayer.InternalFeatures.Add(New Feature(theEllipse))
                        theGagePointLayerSmall.InternalFeatures.Add(New Feature(theEllipseSmall))
                    Else
                        theGagePointLayer.InternalFeatures.Add(New Feature(theRectangleShape1))
                        theGagePointLayerSmall.InternalFeatures.Add(New Feature(theRectangleShape2))
                    End If
                Else
                    ' Create new floater
                    theGagePointLayer = New InMemoryFeatureLayer
                    theGagePointLayerSmall = New InMemoryFeatureLayer
                    If the_circle_flag = True Then
                        theGagePointLayer.InternalFeatures.Add(New Feature(theEllipse))
                        theGagePointLayerSmall.InternalFeatures.Add(New Feature(theEllipseSmall))
                    Else
                        theGagePointLayer.InternalFeatures.Add(New Feature(theRectangleShape1))
                        theGagePointLayerSmall.InternalFeatures.Add(New Feature(theRectangleShape2))
                    End If
                    ' Style Layer
                    theGagePointLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = draw_background_color
                    theGagePointLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = draw_background_color
                    theGagePointLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Width = 0.01
                    theGagePointLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level08
                    theGagePointLayer.Transparency = 200
                    theGagePointLayer.DrawingQuality = DrawingQuality.HighSpeed

                    ' Add this floater to collection
                    theLayers.Add(layerName, theGagePointLayer)

                    ' Style small layer
                    theGagePointLayerSmall.ZoomLevelSet.ZoomLevel09.DefaultAreaStyle.FillSolidBrush.Color = draw_background_color
                    theGagePointLayerSmall.ZoomLevelSet.ZoomLevel09.DefaultAreaStyle.OutlinePen.Color = GeoColor.SimpleColors.Black
                    theGagePointLayerSmall.ZoomLevelSet.ZoomLevel09.DefaultAreaStyle.OutlinePen.Width = 0.01
                    theGagePointLayerSmall.ZoomLevelSet.ZoomLevel09.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level16
                    theGagePointLayerSmall.Transparency = 200
                    theGagePointLayerSmall.DrawingQuality = DrawingQuality.HighSpeed
                    theLayers.Add(layerSmallName, theGagePointLayerSmall)
                End If
            Next

            ' Loop All layers and create Overlay 
            For Each layer As InMemoryFeatureLayer In theLayers.Values
                theOverlay.Layers.Add(layer)
            Next

            ' The overlay is registered only if at least one gage had a position. Otherwise
            ' nothing is cached, and the next call builds the overlay again.
            If theOverlay.Layers.Count > 0 Then
                theOverlay.Name = archiveAdd
                Map.Overlays.Add(archiveAdd, theOverlay)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Explicit interface member that delegates unchanged to the protected method. The same pattern
    ''' is used for the other two interface members.
    ''' </summary>
    Private Sub IStormRenderHelper_ShowRiverGages(ByVal theGages As RiverGageCollection, ByVal refresh As Boolean, archive As Boolean) Implements IStormRenderHelper.ShowRiverGages
        Me.ShowRiverGages(theGages, refresh, archive)
    End Sub

    ''' <summary>
    ''' Loads the state shapefile into an overlay once. Later calls only move that overlay to the
    ''' top and make it visible.
    ''' </summary>
    Protected Sub ShowStatesBoarder()
        Dim state_color As GeoColor
        ' Check to see if it already exists
        If _theMap.Overlays.Contains("layerStateBoarder") = True Then
            ' It already exists but has been turned off so we just turn it on
            _theMap.Overlays.MoveToTop("layerStateBoarder")
            _theMap.Overlays.Item("layerStateBoarder").IsVisible = True
        Else
            state_color = New GeoColor(204, 204, 255)
            ' It is not there so create it.
            Dim theStateBoarderLayer As ShapeFileFeatureLayer = New ShapeFileFeatureLayer(Folders.HurrevacAppDataDirectory & "\states.shp")
            theStateBoarderLayer.Name = "layerStatesBoarders"
            ' Drawing reaches 25 percent beyond the visible extent, so outlines are already in
            ' place at the edges when the map is panned.
            theStateBoarderLayer.DrawingMarginPercentage = 25
            ' Outlines are drawn with a transparent fill in three zoom bands: 1 to 5, 6 to 7 and 8
            ' to 20.
            theStateBoarderLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.Transparent)
            theStateBoarderLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
            theStateBoarderLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Width = 0.5F
            theStateBoarderLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level05

            theStateBoarderLayer.ZoomLevelSet.ZoomLevel06.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.Transparent)
            theStateBoarderLayer.ZoomLevelSet.ZoomLevel06.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
            theStateBoarderLayer.ZoomLevelSet.ZoomLevel06.DefaultAreaStyle.OutlinePen.Width = 0.5F
            ' State labels come from the STATE_ABBR column and appear only at zoom levels 6 and 7.
            theStateBoarderLayer.ZoomLevelSet.ZoomLevel06.DefaultTextStyle = TextStyles.State1("STATE_ABBR")
            theStateBoarderLayer.ZoomLevelSet.ZoomLevel06.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07

            theStateBoarderLayer.ZoomLevelSet.ZoomLevel08.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.Transparent)
            theStateBoarderLayer.ZoomLevelSet.ZoomLevel08.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
            theStateBoarderLayer.ZoomLevelSet.ZoomLevel08.DefaultAreaStyle.OutlinePen.Width = 0.5F
            theStateBoarderLayer.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            Dim theOverlay As New ThinkGeo.MapSuite.DesktopEdition.LayerOverlay
            theOverlay.Name = "layerStateBoarder"
            theOverlay.Layers.Add(theStateBoarderLayer)
            _theMap.Overlays.Add("layerStateBoarder", theOverlay)
        End If
    End Sub

    Private Sub IStormRenderHelper_ShowStatesBoarder() Implements IStormRenderHelper.ShowStatesBoarder
        Me.ShowStatesBoarder()
    End Sub

    ''' <summary>
    ''' Marks the current storm position with a black disc, using one overlay for each storm
    ''' advisory.
    ''' </summary>
    Protected Sub ShowStormCenter(theAdvisory As Advisory)

        ' Add Storm Center
        Dim theOverlayName As String = theAdvisory.Storm.Name & "_" & theAdvisory.AdvisoryNumber & "_StormCenter"

        ' Check to see if it already exists.
        If Map.Overlays.Contains(theOverlayName) = True Then
            ' Just show overlay
            Map.Overlays.Item(theOverlayName).IsVisible = True
            Return
        End If

        Dim theOverlay As New ThinkGeo.MapSuite.DesktopEdition.LayerOverlay

        ' The position comes from the forecast at the advisory's CurrentHour, cast to
        ' StormForecast.
        Dim theFcst As StormForecast = CType(theAdvisory.Forecasts(theAdvisory.CurrentHour), StormForecast)

        ' The stored longitude is negated, so a value of 75.5 plots at x = -75.5.
        Dim theCenterPoint As New PointShape(-theFcst.LatLon.Lon, theFcst.LatLon.Lat)
        ' The disc radius is fixed at 0.2 map units, so its size on screen grows as the map zooms
        ' in.
        Dim theCenterEllipse As New EllipseShape(theCenterPoint, 0.2)

        Dim theEllipsePointLayer As New InMemoryFeatureLayer()
        theEllipsePointLayer.InternalFeatures.Add(New Feature(theCenterEllipse))

        ' Style Layer
        theEllipsePointLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = GeoColor.StandardColors.Black
        theEllipsePointLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

        theEllipsePointLayer.Transparency = 200
        theOverlay.Layers.Add(theEllipsePointLayer)

        If theOverlay.Layers.Count > 0 Then
            theOverlay.Name = theOverlayName
            Map.Overlays.Add(theOverlayName, theOverlay)
        End If

    End Sub

    Private Sub IStormRenderHelper_ShowStormCenter(theAdvisory As Advisory) Implements IStormRenderHelper.ShowStormCenter
        Me.ShowStormCenter(theAdvisory)
    End Sub

End Class
