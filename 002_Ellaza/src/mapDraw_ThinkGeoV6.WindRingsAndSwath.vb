' Draws a storm's wind radii on the ThinkGeo map as named overlays: one set for a single forecast
' hour, and one swath spanning the forecast track. Each routine first builds an overlay key from
' the advisory. If an overlay with that key already exists, the routine shows it again. Otherwise
' it builds one in-memory layer per wind band from the forecast's 34, 50 and 64 knot edge points,
' which the LatLonPointsAsWellKnownData helpers turn into well-known text. The interface methods
' only forward to these protected routines.
Option Strict Off
Option Explicit On

#Region " Imports "

Imports System
Imports System.Collections.Generic
Imports Syncfusion.Windows.Forms.Tools

Imports ThinkGeo.MapSuite
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition
Imports System.Drawing
Imports Syncfusion.Windows.Forms

#End Region

Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper, IDisposable

#Region " Shared Members "

#End Region

#Region " ToolTips and Info Windows "

    Protected Sub ShowWindRings(ByVal theAdvisory As Advisory)
        ' The key includes the forecast hour and forecast type, so each pair gets its own overlay.
        ' For example, storm A, advisory 12, hour 24 and type T give A_12_24_WindElipseT.
        Dim existingOverlayName As String = theAdvisory.StormName & "_" _
            & theAdvisory.AdvisoryNumber & "_" & theAdvisory.CurrentHour & "_WindElipse" & MapDisplaySettings.ForecastType.ToString
        ' Each mode first hides the other mode's version for the same key so the two
        ' versions never show at once.
        If MapDisplaySettings.DisplayWindRingBoardersOnly Then
            If (Map.Overlays.Contains(existingOverlayName)) Then
                Map.Overlays(existingOverlayName).IsVisible = False
            End If
            ' Border-only drawings are stored under a separate key with this suffix, since they
            ' hold no fill layers.
            existingOverlayName = existingOverlayName & "_boarderOnly"
        ElseIf (Map.Overlays.Contains(existingOverlayName & "_boarderOnly")) Then
            Map.Overlays(existingOverlayName & "_boarderOnly").IsVisible = False
        End If

        ' An existing overlay is only made visible again, not rebuilt, so newer forecast data
        ' under the same key does not show.
        If (Map.Overlays.Contains(existingOverlayName)) Then
            Map.Overlays(existingOverlayName).IsVisible = True
            Exit Sub
        End If

        Dim tmpLayer As InMemoryFeatureLayer = Nothing
        Dim lkThisOverlay As New LayerOverlay
        Dim tmpStormFcst As StormForecast
        Dim tmpWindPolygonWellKnownText As String
        Dim tmpWindEllipse As EllipseShape
        Dim tmpCenter As PointShape


        ' Forecasts is indexed by the current hour value, and that entry supplies the center and
        ' all three edges.
        tmpStormFcst = theAdvisory.Forecasts(theAdvisory.CurrentHour)
        tmpLayer = New InMemoryFeatureLayer
        ' Longitude is negated for the x coordinate, so a stored 80.5 becomes -80.5; latitude is
        ' used as is.
        tmpCenter = New PointShape(CType(-tmpStormFcst.LatLon.Lon, Double), CType(tmpStormFcst.LatLon.Lat, Double))
        ' A marker ellipse of radius 0.2 map units at the storm center. This layer is always
        ' added, so the overlay always ends up with at least one layer.
        tmpWindEllipse = New EllipseShape(tmpCenter, 0.2)

        tmpLayer.InternalFeatures.Add(New Feature(tmpWindEllipse))
        tmpLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = GeoColor.StandardColors.White
        tmpLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
        ' Setting the style on level 1 and applying it until level 20 lets one style cover every
        ' zoom level.
        tmpLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
        ' Fill layers are partly transparent (120 here, 80 for the bands), while the outline
        ' layers use 255 so edges stay solid.
        tmpLayer.Transparency = 120

        lkThisOverlay.Layers.Add(tmpLayer)


        ' Bands are built strongest first, and each is skipped when maximum winds fall below its
        ' threshold. A 55 knot storm therefore gets only the 50 and 34 knot bands.
        If tmpStormFcst.MaximumWindsKts >= 64 Then
            tmpWindPolygonWellKnownText = LatLonPointsAsWellKnownData(tmpStormFcst.WindEdge64k, True)
            ' Empty text means no edge points, so no layer is built rather than a polygon from
            ' empty text.
            If tmpWindPolygonWellKnownText.Length > 0 Then
                ' In border-only mode the filled layer is skipped and only the outline ring below
                ' is drawn.
                If Not MapDisplaySettings.DisplayWindRingBoardersOnly Then
                    Dim tmpWktPolygon As String = "POLYGON((" + tmpWindPolygonWellKnownText + "))"
                    tmpLayer = New InMemoryFeatureLayer
                    tmpLayer.InternalFeatures.Add("64kPolygon", _
                        New Feature(BaseShape.CreateShapeFromWellKnownData(tmpWktPolygon)))
                    tmpLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = WIND64K_COLOR
                    tmpLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
                    tmpLayer.Transparency = 80

                    lkThisOverlay.Layers.Add(tmpLayer)
                End If

                ' The ring reuses the same edge text but styles only a width-2 outline pen, so it
                ' draws just the band's edge.
                Dim tmpWktRing As String = "POLYGON((" + tmpWindPolygonWellKnownText + "))"
                tmpLayer = New InMemoryFeatureLayer
                tmpLayer.InternalFeatures.Add("64kRing", _
                    New Feature(BaseShape.CreateShapeFromWellKnownData(tmpWktRing)))
                tmpLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen = New GeoPen(WIND64K_COLOR, 2)
                tmpLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
                tmpLayer.Transparency = 255

                lkThisOverlay.Layers.Add(tmpLayer)

            End If
        End If

        If tmpStormFcst.MaximumWindsKts >= 50 Then
            ' When a 64 knot band exists, the 50 knot fill is built from both the 64 and 50 knot
            ' edges so it can leave out the inner band instead of stacking fills. For winds of 50
            ' to 63 knots there is no inner band, so the plain edge is used.
            If tmpStormFcst.MaximumWindsKts >= 64 Then
                tmpWindPolygonWellKnownText = LatLonPointsAsWellKnownDataDonut(tmpStormFcst.WindEdge64k, tmpStormFcst.WindEdge50k)
            Else
                tmpWindPolygonWellKnownText = LatLonPointsAsWellKnownData(tmpStormFcst.WindEdge50k, True)
            End If

            If tmpWindPolygonWellKnownText.Length > 0 Then
                If Not MapDisplaySettings.DisplayWindRingBoardersOnly Then
                    Dim tmpWktPolygon As String = "POLYGON((" + tmpWindPolygonWellKnownText + "))"
                    tmpLayer = New InMemoryFeatureLayer
                    tmpLayer.InternalFeatures.Add("50kPolygon", _
                        New Feature(BaseShape.CreateShapeFromWellKnownData(tmpWktPolygon)))
                    tmpLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = WIND50K_COLOR
                    tmpLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
                    tmpLayer.Transparency = 80

                    lkThisOverlay.Layers.Add(tmpLayer)
                End If

                ' The outline must follow the whole 50 knot edge, so the text is rebuilt from that
                ' edge alone rather than reusing the two-edge fill text.
                tmpWindPolygonWellKnownText = LatLonPointsAsWellKnownData(tmpStormFcst.WindEdge50k, True)
                If tmpWindPolygonWellKnownText.Trim.Length <> 0 Then
                    Dim tmpWktRing As String = "POLYGON((" + tmpWindPolygonWellKnownText + "))"
                    tmpLayer = New InMemoryFeatureLayer
                    tmpLayer.InternalFeatures.Add("50kRing", _
                        New Feature(BaseShape.CreateShapeFromWellKnownData(tmpWktRing)))
                    tmpLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen = New GeoPen(WIND50K_COLOR, 2)
                    tmpLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
                    tmpLayer.Transparency = 255

                    lkThisOverlay.Layers.Add(tmpLayer)
                End If
            End If
        End If

        If tmpStormFcst.MaximumWindsKts >= 34 Then
            ' The 34 knot band follows the same pattern, with the 50 knot edge as its inner edge
            ' whenever winds reach 50.
            If tmpStormFcst.MaximumWindsKts >= 50 Then
                tmpWindPolygonWellKnownText = LatLonPointsAsWellKnownDataDonut(tmpStormFcst.WindEdge50k, tmpStormFcst.WindEdge34k)
            Else
                tmpWindPolygonWellKnownText = LatLonPointsAsWellKnownData(tmpStormFcst.WindEdge34k, True)
            End If

            If tmpWindPolygonWellKnownText.Length > 0 Then
                If Not MapDisplaySettings.DisplayWindRingBoardersOnly Then
                    Dim tmpWktPolygon As String = "POLYGON((" + tmpWindPolygonWellKnownText + "))"
                    tmpLayer = New InMemoryFeatureLayer
                    tmpLayer.InternalFeatures.Add("Polygon34k", _
                        New Feature(BaseShape.CreateShapeFromWellKnownData(tmpWktPolygon)))
                    tmpLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = WIND34K_COLOR
                    tmpLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
                    tmpLayer.Transparency = 80

                    lkThisOverlay.Layers.Add(tmpLayer)
                End If

                tmpWindPolygonWellKnownText = LatLonPointsAsWellKnownData(tmpStormFcst.WindEdge34k, True)
                If tmpWindPolygonWellKnownText.Trim.Length <> 0 Then
                    Dim tmpWktRing As String = "POLYGON((" + tmpWindPolygonWellKnownText + "))"
                    tmpLayer = New InMemoryFeatureLayer
                    tmpLayer.InternalFeatures.Add("34kRing", _
                        New Feature(BaseShape.CreateShapeFromWellKnownData(tmpWktRing)))
                    tmpLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen = New GeoPen(WIND34K_COLOR, 2)
                    tmpLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
                    tmpLayer.Transparency = 255

                    lkThisOverlay.Layers.Add(tmpLayer)
                End If
            End If
        End If

        If lkThisOverlay.Layers.Count > 0 Then
            lkThisOverlay.Name = existingOverlayName
            ' The overlay is added under the key built above, so the next call with the same key
            ' finds it at the Contains checks.
            Map.Overlays.Add(existingOverlayName, lkThisOverlay)
        End If


    End Sub
    ''' <summary>
    ''' Explicit interface implementation, so callers through IStormRenderHelper reach the same
    ''' protected routine.
    ''' </summary>
    Private Sub IStormRenderHelper_ShowWindRings(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowWindRings
        ShowWindRings(theAdvisory)
    End Sub
    Protected Sub ShowWindSwath(ByVal theAdvisory As Advisory)
        ' Keyed by storm and advisory only, with no hour, forecast type or border-only suffix, so
        ' one swath is kept per advisory whatever those settings are.
        Dim existingOverlayName As String = theAdvisory.StormName & "_" _
            & theAdvisory.AdvisoryNumber & "_WindSwath"

        If (Map.Overlays.Contains(existingOverlayName)) Then
            Map.Overlays(existingOverlayName).IsVisible = True
            Exit Sub
        End If
        Dim tmpResultText As String = String.Empty
        Dim lkThisOverlay As New LayerOverlay
        Dim tmpWindPolygonText As String = String.Empty
        Dim tmpLayer As InMemoryFeatureLayer = Nothing
        Dim tmpWindPolygon As PolygonShape
        ' One transparency value is shared by all three swath fills.
        Dim transparency As Integer = 80
        tmpResultText = String.Empty
        ' Each pass collects one band's edge across the forecasts. The loop stops at the first
        ' forecast past 72 hours less its issuance offset: with an offset of 3, any hour above 69
        ' ends the scan. Because entries after the stop are not looked at, the forecasts must be
        ' in increasing hour order.
        For Each tmpStormFcst As StormForecast In theAdvisory.Forecasts
            If tmpStormFcst.Hour > (72 - tmpStormFcst.IssuanceOffset) Then Exit For
            tmpWindPolygonText = LatLonPointsAsWellKnownData(tmpStormFcst.WindEdge34k, True)
            If tmpWindPolygonText.Trim.Length > 0 Then
                ' Each non-empty edge becomes a parenthesized ring followed by a comma and a
                ' space.
                tmpResultText &= "("
                tmpResultText &= tmpWindPolygonText
                tmpResultText &= "), "
            End If
        Next

        If tmpResultText.Trim.Length > 0 Then
            ' Dropping the last two characters removes the trailing comma and space. For example,
            ' "(A), (B), " becomes "(A), (B)", giving POLYGON((A), (B)).
            tmpResultText = tmpResultText.Remove(tmpResultText.Length - 2, 2)
            ' In well-known text the first ring of a POLYGON is its outer boundary and each later
            ' ring is an inner ring. The first collected forecast's edge therefore forms the
            ' boundary of the single shape.
            Dim tmpWktPolygon As String = "POLYGON(" + tmpResultText + ")"
            tmpWindPolygon = New PolygonShape
            ' The cast requires the parsed well-known text to yield a polygon shape.
            tmpWindPolygon = CType(BaseShape.CreateShapeFromWellKnownData(tmpWktPolygon), PolygonShape)
            tmpLayer = New InMemoryFeatureLayer

            tmpLayer.InternalFeatures.Add("Polygon34k", _
                New Feature(tmpWindPolygon))
            tmpLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = WIND34K_COLOR
            tmpLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            tmpLayer.Transparency = transparency

            lkThisOverlay.Layers.Add(tmpLayer)
        End If

        ' The text must be reset before the 50 knot pass, or the 34 knot rings would carry into
        ' it.
        tmpResultText = String.Empty
        For Each tmpStormFcst As StormForecast In theAdvisory.Forecasts
            If tmpStormFcst.Hour > (72 - tmpStormFcst.IssuanceOffset) Then Exit For
            tmpWindPolygonText = LatLonPointsAsWellKnownData(tmpStormFcst.WindEdge50k, True)
            If tmpWindPolygonText.Trim.Length > 0 Then
                tmpResultText &= "("
                tmpResultText &= tmpWindPolygonText
                tmpResultText &= "), "
            End If
        Next

        If tmpResultText.Trim.Length > 0 Then
            tmpResultText = tmpResultText.Remove(tmpResultText.Length - 2, 2)
            Dim tmpWktPolygon As String = "POLYGON(" + tmpResultText + ")"
            tmpWindPolygon = New PolygonShape
            tmpWindPolygon = CType(BaseShape.CreateShapeFromWellKnownData(tmpWktPolygon), PolygonShape)
            tmpLayer = New InMemoryFeatureLayer

            tmpLayer.InternalFeatures.Add("Polygon50k", _
                New Feature(tmpWindPolygon))
            tmpLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = WIND50K_COLOR
            tmpLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            tmpLayer.Transparency = transparency

            lkThisOverlay.Layers.Add(tmpLayer)
        End If

        ' The 64 knot band comes last, so its layer is added after the weaker ones.
        tmpResultText = String.Empty
        For Each tmpStormFcst As StormForecast In theAdvisory.Forecasts
            If tmpStormFcst.Hour > (72 - tmpStormFcst.IssuanceOffset) Then Exit For
            tmpWindPolygonText = LatLonPointsAsWellKnownData(tmpStormFcst.WindEdge64k, True)
            If tmpWindPolygonText.Trim.Length > 0 Then
                tmpResultText &= "("
                tmpResultText &= tmpWindPolygonText
                tmpResultText &= "), "
            End If
        Next

        If tmpResultText.Trim.Length > 0 Then
            tmpResultText = tmpResultText.Remove(tmpResultText.Length - 2, 2)
            Dim tmpWktPolygon As String = "POLYGON(" + tmpResultText + ")"
            tmpWindPolygon = New PolygonShape
            tmpWindPolygon = CType(BaseShape.CreateShapeFromWellKnownData(tmpWktPolygon), PolygonShape)
            tmpLayer = New InMemoryFeatureLayer

            tmpLayer.InternalFeatures.Add("Polygon64k", _
                New Feature(tmpWindPolygon))
            tmpLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = WIND64K_COLOR
            tmpLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            tmpLayer.Transparency = transparency

            lkThisOverlay.Layers.Add(tmpLayer)
        End If

        If lkThisOverlay.Layers.Count > 0 Then
            lkThisOverlay.Name = existingOverlayName
            ' The swath is inserted at position 9 instead of appended, so overlays after that
            ' position draw over it. This position assumes the collection already holds at least
            ' nine overlays.
            Map.Overlays.Insert(9, existingOverlayName, lkThisOverlay)
        End If
    End Sub
    Private Sub IStormRenderHelper_ShowWindSwath(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowWindSwath
        ShowWindSwath(theAdvisory)
    End Sub

#End Region

End Class
