' Draws tide gauges, watch and warning coastlines, and warning flag boxes for a storm advisory as
' ThinkGeo overlays on the map. Each Show method builds a LayerOverlay of InMemoryFeatureLayers
' and registers it in Map.Overlays under a string key, and a private wrapper exposes it through
' IStormRenderHelper. Tides are rebuilt on every call and replace any earlier overlay with that
' key. Warnings and flags are keyed by storm and advisory number, so a repeat call only makes the
' existing overlay visible again. All shapes use the negated stored longitude as X and latitude as
' Y.
Imports ThinkGeo.MapSuite

Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper
    Implements IDisposable

#Region "ADVISORY ALL AND TRACK"

    ''' <summary>
    ''' Rebuilds the tide overlay from the shared DALMELIA tide tables, drawing one circle per
    ''' record; the archive flag only changes the overlay key, so archived and live tides can
    ''' coexist.
    ''' </summary>
    Protected Sub ShowTides(ByVal archive As Boolean)
        Dim strOverlayName As String = "_Tides"
        If archive Then strOverlayName = "_archive" + strOverlayName
        ' Removing first keeps Overlays.Add below from meeting a key that is already present.
        If Map.Overlays.Contains(strOverlayName) Then Map.Overlays.Remove(strOverlayName)

        Dim tidesOverlay As New DesktopEdition.LayerOverlay
        Dim tidesLayer As New Core.InMemoryFeatureLayer With {.Name = "tides"}
        ' Styles set on ZoomLevel01 apply through Level20 because of ApplyUntilZoomLevel, so the
        ' circles look the same at every zoom.
        tidesLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = Core.GeoColor.SimpleColors.White
        tidesLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = Core.GeoColor.SimpleColors.Black
        tidesLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Width = 2
        tidesLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = Core.ApplyUntilZoomLevel.Level20
        tidesLayer.Transparency = 200
        tidesLayer.DrawingQuality = Core.DrawingQuality.HighQuality

        Dim tidePointShape As Core.EllipseShape
        ' The tide tables are read from index 1 through NumberDALMELIATideRecords; a count of zero
        ' leaves the layer empty, but it is still added.
        For i = 1 To A_PublicSubs.NumberDALMELIATideRecords
            Dim tides_from_NDBC As Boolean = False
            Dim dbl_tide_layer_radius As Single = 0.075
            ' Val returns 0 for a gage ID that is zero or does not start with a number; such
            ' records are flagged as NDBC and drawn with the smaller 0.035 radius instead of
            ' 0.075.
            If Val(A_PublicSubs.DALMELIATidalData(i).GageID) = 0 Then
                tides_from_NDBC = True
                dbl_tide_layer_radius = 0.035
            End If
            ' The radius is in map units, so circles grow and shrink with zoom rather than keeping
            ' a fixed pixel size.
            tidePointShape = New Core.EllipseShape(New Core.PointShape(-A_PublicSubs.DALMELIATidalLocs(i).Lon, A_PublicSubs.DALMELIATidalLocs(i).Lat), dbl_tide_layer_radius)
            tidesLayer.InternalFeatures.Add(New Core.Feature(tidePointShape))
        Next
        CType(tidesOverlay, DesktopEdition.LayerOverlay).Layers.Add(tidesLayer)
        If CType(tidesOverlay, DesktopEdition.LayerOverlay).Layers.Count > 0 Then
            CType(tidesOverlay, DesktopEdition.LayerOverlay).Name = strOverlayName
            Map.Overlays.Add(strOverlayName, CType(tidesOverlay, DesktopEdition.Overlay))
        End If
    End Sub
    ''' <summary>
    ''' Explicit interface member that only forwards, so interface callers and subclasses run the
    ''' same protected code.
    ''' </summary>
    Private Sub IStormRenderHelper_ShowTides(ByVal archive As Boolean) Implements IStormRenderHelper.ShowTides
        ShowTides(archive)
    End Sub

    ''' <summary>
    ''' Draws each hurricane or tropical storm watch or warning as a coloured line along the coast
    ''' between its from and to locations, with one layer per entry so each can carry its own pen.
    ''' </summary>
    Protected Sub ShowWarnings(ByVal theAdvisory As Advisory)
        ' The key depends only on storm name and advisory number, so a later call for the same
        ' advisory reuses the overlay without rebuilding it.
        Dim strOverlayName As String = theAdvisory.Storm.Name + "_" + theAdvisory.AdvisoryNumber + "_Warnings"
        If Map.Overlays.Contains(strOverlayName) Then
            Map.Overlays.Item(strOverlayName).IsVisible = True
            Exit Sub
        End If
        Dim warningsOverlay As New DesktopEdition.LayerOverlay
        For Each warningOrWatch As WatchWarning In theAdvisory.WatchesAndWarnings
            Dim JustWarningsLayer As New Core.InMemoryFeatureLayer
            JustWarningsLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = Core.ApplyUntilZoomLevel.Level20
            Select Case warningOrWatch.Type
                Case WatchWarning.WatchWarningType.HurricaneWarning
                    JustWarningsLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Width = HURRICANE_LINE_WIDTH
                    JustWarningsLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Color = HURR_WARNING_LINE_COLOR
                Case WatchWarning.WatchWarningType.HurricaneWatch
                    JustWarningsLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Width = HURRICANE_LINE_WIDTH
                    JustWarningsLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Color = HURR_WATCH_LINE_COLOR
                Case WatchWarning.WatchWarningType.TropicalStormWarning
                    ' Tropical storm lines are half as wide as hurricane lines.
                    JustWarningsLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Width = TS_LINE_WIDTH
                    JustWarningsLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Color = TS_WARNING_LINE_COLOR
                Case WatchWarning.WatchWarningType.TropicalStormWatch
                    JustWarningsLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Width = TS_LINE_WIDTH
                    JustWarningsLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Color = TS_WATCH_LINE_COLOR
                Case Else
                    ' Entry types other than the four handled get no layer at all.
                    Continue For
            End Select
            Dim warningString As String = "LINESTRING ("
            ' A location of 0 on either end means no reach is looked up; the styled layer is still
            ' added, only with no features.
            If warningOrWatch.FromLocation <> 0 AndAlso warningOrWatch.ToLocation <> 0 Then
                Dim warningReach As LatLonPointCollection = theAdvisory.Storm.WatchWarningLocations.WatchWarningsReach(warningOrWatch.FromLocation, warningOrWatch.ToLocation, warningOrWatch.Basin)
                ' In island mode each location between the two ends is fetched and drawn on its
                ' own, so islands become separate lines rather than one line joining them.
                If warningReach IsNot Nothing AndAlso warningReach.Count > 0 AndAlso warningReach(0).Behavior = Advisory.WatchWarnBehavior.Island Then 'this is a hack  for 2011 until they resolve how to cover the Bahamas
                    ' Min and Max make the order of the two ends irrelevant; from 12 to 10 draws
                    ' locations 10, 11 and 12.
                    Dim firstLoc As Integer = Math.Min(warningOrWatch.FromLocation, warningOrWatch.ToLocation)
                    Dim secondLoc As Integer = Math.Max(warningOrWatch.FromLocation, warningOrWatch.ToLocation)
                    For i = firstLoc To secondLoc
                        warningReach = theAdvisory.Storm.WatchWarningLocations.WatchWarningsIslandReach(i, warningOrWatch.Basin)
                        warningString = "LINESTRING ("
                        For Each loc As LatLonPoint In warningReach
                            ' InvariantCulture keeps the decimal point as '.', so a comma-decimal
                            ' locale cannot be confused with the commas that separate WKT points.
                            warningString += (-loc.Lon).ToString(System.Globalization.CultureInfo.InvariantCulture)
                            warningString += " "
                            warningString += loc.Lat.ToString(System.Globalization.CultureInfo.InvariantCulture)
                            warningString += ", "
                        Next
                        ' A string longer than "LINESTRING (" holds at least one point.
                        If warningString.Length > "LINESTRING (".Length Then
                            ' Dropping the trailing ", " closes the WKT; one point at stored lon
                            ' 80, lat 25 becomes "LINESTRING (-80 25)".
                            warningString = warningString.Substring(0, warningString.Length - 2)
                            warningString += ")"
                            Dim warningFeature As New Core.Feature(New Core.LineShape(warningString))
                            ' Features go into the in-memory layer through an EditTools
                            ' transaction, with the layer opened before it and closed after the
                            ' commit.
                            JustWarningsLayer.Open()
                            JustWarningsLayer.EditTools.BeginTransaction()
                            JustWarningsLayer.EditTools.Add(warningFeature)
                            JustWarningsLayer.EditTools.CommitTransaction()
                            JustWarningsLayer.Close()
                            warningString = String.Empty
                        End If
                    Next
                Else
                    If warningReach IsNot Nothing AndAlso warningReach.Count > 0 Then
                        For Each loc As LatLonPoint In warningReach
                            warningString += (-loc.Lon).ToString(System.Globalization.CultureInfo.InvariantCulture)
                            warningString += " "
                            warningString += loc.Lat.ToString(System.Globalization.CultureInfo.InvariantCulture)
                            warningString += ", "
                        Next
                        If warningString.Length > "LINESTRING (".Length Then
                            warningString = warningString.Substring(0, warningString.Length - 2)
                            warningString += ")"
                            ' After trimming, a comma remains only between points, so this keeps
                            ' reaches of a single point from becoming a line feature.
                            If warningString.Contains(",") Then
                                Dim warningFeature As New Core.Feature(New Core.LineShape(warningString))
                                JustWarningsLayer.Open()
                                JustWarningsLayer.EditTools.BeginTransaction()
                                JustWarningsLayer.EditTools.Add(warningFeature)
                                JustWarningsLayer.EditTools.CommitTransaction()
                                JustWarningsLayer.Close()
                            End If
                            warningString = String.Empty
                        End If
                    End If
                End If
            End If
            ' The layer is added even when nothing was drawn into it.
            warningsOverlay.Layers.Add(JustWarningsLayer)
        Next
        CType(warningsOverlay, DesktopEdition.Overlay).Name = strOverlayName
        Map.Overlays.Add(strOverlayName, CType(warningsOverlay, DesktopEdition.Overlay))
    End Sub
    Private Sub IStormRenderHelper_ShowWarnings(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowWarnings
        ShowWarnings(theAdvisory)
    End Sub

    ''' <summary>
    ''' Marks the first point of each watch or warning reach with a small filled box in the matching
    ''' colour, keyed and reused per advisory like the warning lines.
    ''' </summary>
    Protected Sub ShowWarningsFlags(ByVal theAdvisory As Advisory)
        Dim strOverlayName As String = theAdvisory.StormName + "_" + theAdvisory.AdvisoryNumber + "_WarningsFlags"
        If Map.Overlays.Contains(strOverlayName) Then
            Map.Overlays.Item(strOverlayName).IsVisible = True
            Exit Sub
        End If

        Dim Warning_Flags_Overlay As New DesktopEdition.LayerOverlay
        ' The box size follows ScreenWidth: it is 1 between 15 and 40, ScreenWidth/15 below 15 and
        ' ScreenWidth/40 above 40; for example, 60 gives a width of 1.5 and a height of 0.5, and
        ' 10 gives about 0.667 by 0.222.
        Dim Warnings_and_WatchesBoxWidth As Single = 1
        If A_PublicSubs.ScreenWidth < 15 Then Warnings_and_WatchesBoxWidth = A_PublicSubs.ScreenWidth / 15
        If A_PublicSubs.ScreenWidth > 40 Then Warnings_and_WatchesBoxWidth = A_PublicSubs.ScreenWidth / 40
        Dim Warnings_and_WatchesBoxHeight As Single = Warnings_and_WatchesBoxWidth / 3
        Dim Warnings_and_WatchesYOffset As Single = Warnings_and_WatchesBoxHeight / 1.5
        Dim Warnings_and_WatchesXOffset As Single = Warnings_and_WatchesBoxWidth / 15
        Dim warningBoxColor As Core.GeoColor
        Dim Flag_Height As Single = 1

        For Each warningOrWatch As WatchWarning In theAdvisory.WatchesAndWarnings
            Dim Warning_Flag_Layer As New Core.InMemoryFeatureLayer
            Warning_Flag_Layer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = Core.ApplyUntilZoomLevel.Level20
            ' Every entry that is not skipped assigns warningBoxColor before it is used as the
            ' fill below.
            Select Case warningOrWatch.Type
                Case WatchWarning.WatchWarningType.HurricaneWarning
                    warningBoxColor = HURR_WARNING_LINE_COLOR
                Case WatchWarning.WatchWarningType.HurricaneWatch
                    warningBoxColor = HURR_WATCH_LINE_COLOR
                Case WatchWarning.WatchWarningType.TropicalStormWarning
                    warningBoxColor = TS_WARNING_LINE_COLOR
                Case WatchWarning.WatchWarningType.TropicalStormWatch
                    warningBoxColor = TS_WATCH_LINE_COLOR
                Case Else
                    Continue For
            End Select
            Dim lowerLeftPt As Core.PointShape
            Dim upperRightPt As Core.PointShape
            Dim aRect As Core.RectangleShape
            If warningOrWatch.FromLocation <> 0 AndAlso warningOrWatch.ToLocation <> 0 Then
                Dim warningReach As LatLonPointCollection = theAdvisory.Storm.WatchWarningLocations.WatchWarningsReach(warningOrWatch.FromLocation, warningOrWatch.ToLocation, warningOrWatch.Basin)
                ' Island-mode reaches get no box; their layer is still added, but it is empty.
                If warningReach IsNot Nothing AndAlso warningReach.Count > 0 AndAlso warningReach(0).Behavior = Advisory.WatchWarnBehavior.Island Then 'this is a hack  for 2011 until they resolve how to cover the Bahamas
                ElseIf warningReach IsNot Nothing AndAlso warningReach.Count > 0 Then
                    '==========================================================================================================================================
                    'draw a filled rectangle starting at upper right to lower left - a very small rect
                    '==========================================================================================================================================

                    lowerLeftPt = New Core.PointShape(-warningReach(0).Lon + Warnings_and_WatchesBoxWidth, warningReach(0).Lat - Warnings_and_WatchesBoxHeight)
                    ' The box has one corner at the reach's first point and the other shifted by
                    ' the box width in X and down by the box height.
                    upperRightPt = New Core.PointShape(-warningReach(0).Lon, warningReach(0).Lat)
                    aRect = New Core.RectangleShape(upperRightPt, lowerLeftPt)

                    'draw a filled rectangle
                    Warning_Flag_Layer.Open()
                    Warning_Flag_Layer.EditTools.BeginTransaction()
                    Warning_Flag_Layer.EditTools.Add(aRect)
                    Warning_Flag_Layer.EditTools.CommitTransaction()
                    Warning_Flag_Layer.Close()
                End If
            End If
            'Define overall style
            Warning_Flag_Layer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = warningBoxColor
            ' Styles are set after the feature is added; that order works because they are read
            ' when the layer is drawn, not when features are added.
            Warning_Flag_Layer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = Core.GeoColor.StandardColors.Black

            Warning_Flags_Overlay.Layers.Add(Warning_Flag_Layer)
        Next
        CType(Warning_Flags_Overlay, DesktopEdition.Overlay).Name = strOverlayName
        Map.Overlays.Add(strOverlayName, CType(Warning_Flags_Overlay, DesktopEdition.Overlay))
    End Sub
    ''' <summary>
    ''' Forwards the interface call to the protected method, like the other two wrappers.
    ''' </summary>
    Private Sub IStormRenderHelper_ShowWarningsFlags(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowWarningsFlags
        ShowWarningsFlags(theAdvisory)
    End Sub

#End Region
End Class
