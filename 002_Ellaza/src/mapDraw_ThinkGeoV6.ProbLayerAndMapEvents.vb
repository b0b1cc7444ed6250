' Builds the point layers that draw wind probability grids and handles two map events: extent
' changes and clicks. WindProbabilityLayer fills a caller-supplied in-memory layer with one
' multipoint feature and square symbols that grow with zoom level. Map_CurrentExtentChanged keeps
' the view inside fixed longitude and latitude bounds, using the shared MapBoundaryLimitReached
' flag and the cached MapCurrentExtent, and publishes the extent size. Map_MapClick opens a tide
' or river gage form for a nearby gage, or passes the click to clearance-time or historic-scan
' placement. It then reads the nearest wind probability from the first visible probability overlay
' into _probsLabel and raises MapLocationClicked.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

Partial Public Class mapDraw_ThinkGeoV6

#Region "Events"

#End Region

#Region "Wind Probabilities"

    ''' <summary>
    ''' Create a wind probability inmemory feature layer
    ''' </summary>
    '''<param name="windPoly">Multipoint shape of the wind probability</param>
    '''<param name="probLayer">Inmemory feature layer for the probability layer</param>
    '''<param name="penColor">Color of the probability layer</param>
    Private Function WindProbabilityLayer(ByVal windPoly As MultipointShape, ByVal probLayer As InMemoryFeatureLayer, ByVal penColor As GeoColor) As InMemoryFeatureLayer
        ' A null or empty shape returns the layer untouched, so no feature or zoom styles are
        ' added and the caller gets back exactly what it passed in.
        If windPoly Is Nothing OrElse windPoly.Points.Count = 0 Then Return probLayer

        ' The whole grid is one feature, and each of its points is drawn with the point style of
        ' the current zoom level set below.
        probLayer.InternalFeatures.Add(New Feature(windPoly))
        ' Transparency applies to the whole layer, while each brush below is built with alpha 255,
        ' so the symbols themselves are opaque and only this layer setting fades them.
        probLayer.Transparency = wind_prob_transparency
        probLayer.DrawingQuality = DrawingQuality.HighQuality

        Dim sizeCalc As Decimal
        Dim size_Diff As Integer
        ' sizeCalc is the base square size and size_Diff the amount subtracted at higher levels.
        ' If degree_Divides matches none of these three values, both stay zero and every symbol
        ' size below is 0.
        Select Case degree_Divides
            Case Storm.WindProbabilityDetail.Maximum
                sizeCalc = CType(1, Decimal)
                size_Diff = 1
            Case Storm.WindProbabilityDetail.Medium
                sizeCalc = New Decimal(12 / 10.0)
                size_Diff = 0
            Case Storm.WindProbabilityDetail.Minimum
                sizeCalc = New Decimal(CDbl(285) / 100.0)
                size_Diff = 0
        End Select
        ' Levels 1 to 4 share the base size, for example 1 for Maximum and 2.85 for Minimum.
        probLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = Convert.ToSingle(sizeCalc)
        probLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Square
        probLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSolidBrush = New GeoSolidBrush(New GeoColor(255, penColor))
        probLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level04

        ' Sizes double at each zoom level. For Maximum the size_Diff terms give 2, 3, 6, 12 and so
        ' on up to 768 at level 14. Medium gives 1.2 at levels 1-4, then 2.4 up to 1228.8. Minimum
        ' gives 2.85, then 5.7 and so on.
        probLayer.ZoomLevelSet.ZoomLevel05.DefaultPointStyle.SymbolSize = CSng(Convert.ToDouble(sizeCalc) * 2)
        probLayer.ZoomLevelSet.ZoomLevel05.DefaultPointStyle.SymbolType = PointSymbolType.Square
        probLayer.ZoomLevelSet.ZoomLevel05.DefaultPointStyle.SymbolSolidBrush = New GeoSolidBrush(New GeoColor(255, penColor))
        ' The subtracted term is a quarter of the multiplier at each level (4 and 1, 8 and 2, 16
        ' and 4), so for Medium and Minimum, where size_Diff is 0, the sizes are just the base
        ' times a power of two.
        probLayer.ZoomLevelSet.ZoomLevel06.DefaultPointStyle.SymbolSize = CSng(Convert.ToDouble(sizeCalc) * 4 - size_Diff)
        probLayer.ZoomLevelSet.ZoomLevel06.DefaultPointStyle.SymbolType = PointSymbolType.Square
        probLayer.ZoomLevelSet.ZoomLevel06.DefaultPointStyle.SymbolSolidBrush = New GeoSolidBrush(New GeoColor(255, penColor))
        probLayer.ZoomLevelSet.ZoomLevel07.DefaultPointStyle.SymbolSize = CSng(Convert.ToDouble(sizeCalc) * 8 - size_Diff * 2)
        probLayer.ZoomLevelSet.ZoomLevel07.DefaultPointStyle.SymbolType = PointSymbolType.Square
        probLayer.ZoomLevelSet.ZoomLevel07.DefaultPointStyle.SymbolSolidBrush = New GeoSolidBrush(New GeoColor(255, penColor))
        probLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSize = CSng(Convert.ToDouble(sizeCalc) * 16 - size_Diff * 4)
        probLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Square
        probLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSolidBrush = New GeoSolidBrush(New GeoColor(255, penColor))
        probLayer.ZoomLevelSet.ZoomLevel09.DefaultPointStyle.SymbolSize = CSng(Convert.ToDouble(sizeCalc) * 32 - size_Diff * 8)
        probLayer.ZoomLevelSet.ZoomLevel09.DefaultPointStyle.SymbolType = PointSymbolType.Square
        probLayer.ZoomLevelSet.ZoomLevel09.DefaultPointStyle.SymbolSolidBrush = New GeoSolidBrush(New GeoColor(255, penColor))
        probLayer.ZoomLevelSet.ZoomLevel10.DefaultPointStyle.SymbolSize = CSng(Convert.ToDouble(sizeCalc) * 64 - size_Diff * 16)
        probLayer.ZoomLevelSet.ZoomLevel10.DefaultPointStyle.SymbolType = PointSymbolType.Square
        probLayer.ZoomLevelSet.ZoomLevel10.DefaultPointStyle.SymbolSolidBrush = New GeoSolidBrush(New GeoColor(255, penColor))
        probLayer.ZoomLevelSet.ZoomLevel11.DefaultPointStyle.SymbolSize = CSng(Convert.ToDouble(sizeCalc) * 128 - size_Diff * 32)
        probLayer.ZoomLevelSet.ZoomLevel11.DefaultPointStyle.SymbolType = PointSymbolType.Square
        probLayer.ZoomLevelSet.ZoomLevel11.DefaultPointStyle.SymbolSolidBrush = New GeoSolidBrush(New GeoColor(255, penColor))
        probLayer.ZoomLevelSet.ZoomLevel12.DefaultPointStyle.SymbolSize = CSng(Convert.ToDouble(sizeCalc) * 256 - size_Diff * 64)
        probLayer.ZoomLevelSet.ZoomLevel12.DefaultPointStyle.SymbolType = PointSymbolType.Square
        probLayer.ZoomLevelSet.ZoomLevel12.DefaultPointStyle.SymbolSolidBrush = New GeoSolidBrush(New GeoColor(255, penColor))
        probLayer.ZoomLevelSet.ZoomLevel13.DefaultPointStyle.SymbolSize = CSng(Convert.ToDouble(sizeCalc) * 512 - size_Diff * 128)
        probLayer.ZoomLevelSet.ZoomLevel13.DefaultPointStyle.SymbolType = PointSymbolType.Square
        probLayer.ZoomLevelSet.ZoomLevel13.DefaultPointStyle.SymbolSolidBrush = New GeoSolidBrush(New GeoColor(255, penColor))
        probLayer.ZoomLevelSet.ZoomLevel14.DefaultPointStyle.SymbolSize = CSng(Convert.ToDouble(sizeCalc) * 1024 - size_Diff * 256)
        probLayer.ZoomLevelSet.ZoomLevel14.DefaultPointStyle.SymbolType = PointSymbolType.Square
        probLayer.ZoomLevelSet.ZoomLevel14.DefaultPointStyle.SymbolSolidBrush = New GeoSolidBrush(New GeoColor(255, penColor))
        ' Level 14's style is stretched through level 20, so zooming in past 14 does not grow the
        ' squares any further.
        probLayer.ZoomLevelSet.ZoomLevel14.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

        Return probLayer

    End Function

    ''' <summary>
    ''' Keeps the view inside longitude -355 to 0 and latitude -60 to 70, rewriting CurrentExtent
    ''' when the view crosses a bound. MapBoundaryLimitReached is set while clamping; if assigning
    ''' the extent raises this handler again, that nested call returns at the first check.
    ''' </summary>
    Private Sub Map_CurrentExtentChanged(ByVal sender As Object, ByVal e As CurrentExtentChangedWinformsMapEventArgs)

        Dim upperLeft As New PointShape
        Dim lowerRight As New PointShape
        Dim s2 As Single

        ' A call that enters while the flag is set does nothing and leaves the flag for the outer
        ' call to clear.
        If MapBoundaryLimitReached Then Exit Sub

        ' Width over height of the control, used to rebuild the clamped width from the clamped
        ' height.
        MapAspectRatio = _theMap.Width / _theMap.Height
        ScreenWidth = _theMap.CurrentExtent.Width
        ScreenHeight = _theMap.CurrentExtent.Height

        If ScreenHeight > 180 Then ScreenHeight = 180

        upperLeft.X = _theMap.CurrentExtent.UpperLeftPoint.X
        If upperLeft.X < -355 Then
            upperLeft.X = -355
            MapBoundaryLimitReached = True
        End If
        upperLeft.Y = _theMap.CurrentExtent.UpperLeftPoint.Y
        If upperLeft.Y > 70 Then
            upperLeft.Y = 70
            MapBoundaryLimitReached = True
        End If
        lowerRight.Y = _theMap.CurrentExtent.LowerRightPoint.Y
        If lowerRight.Y < -60 Then
            lowerRight.Y = -60
            MapBoundaryLimitReached = True
        End If
        ' Height is recomputed from the possibly clamped top and bottom, and the width is height
        ' times aspect ratio less 5 degrees. Example: top 70 and bottom -60 give 130; with aspect
        ' 1.5, s2 is 190, so a left edge of -150 puts the right edge at 40, which is pulled back
        ' to 0 with the left edge moved to -190.
        ScreenHeight = upperLeft.Y - lowerRight.Y
        s2 = (ScreenHeight * MapAspectRatio) - 5
        lowerRight.X = upperLeft.X + s2
        If lowerRight.X > 0 Then
            lowerRight.X = 0
            upperLeft.X = lowerRight.X - s2
            MapBoundaryLimitReached = True
        End If

        ' The extent is replaced only when some bound was crossed; otherwise the user's view
        ' stands as it is.
        If MapBoundaryLimitReached Then
            _theMap.CurrentExtent = New RectangleShape(upperLeft.X, upperLeft.Y, lowerRight.X, lowerRight.Y)
        End If
        ' These shared sizes are updated on every pass that gets this far, clamped or not.
        LatitudeHeight = CSng(_theMap.CurrentExtent.Height)
        LongitudeWidth = CSng(_theMap.CurrentExtent.Width)

        ' An unchanged extent ends the handler early; otherwise the new extent is cached. Both
        ' paths clear the flag so the next user move is checked again.
        If Not MapCurrentExtent Is Nothing Then
            If MapCurrentExtent.Equals(_theMap.CurrentExtent) Then
                MapBoundaryLimitReached = False
                Exit Sub
            Else
                MapCurrentExtent = _theMap.CurrentExtent
            End If
        Else
            MapCurrentExtent = _theMap.CurrentExtent
        End If
        MapBoundaryLimitReached = False

        Exit Sub
    End Sub


    Private Sub Map_MapClick(ByVal sender As Object, ByVal e As MapClickWinformsMapEventArgs)
        Dim xString As String = e.WorldX.ToString("N4", System.Globalization.CultureInfo.InvariantCulture)
        Dim yString As String = e.WorldY.ToString("N4", System.Globalization.CultureInfo.InvariantCulture)
        ' The stored click position is what the clearance-time branch below passes on.
        _clickedX = e.WorldX
        _clickedY = e.WorldY
        Dim formCtr As Integer = 0
        Dim i As Integer
        Dim screenSize As Decimal

        ' Without the label the handler ends here, before any gage, placement or probability work
        ' and before MapLocationClicked is raised.
        If _probsLabel Is Nothing Then
            Exit Sub
        Else
            _probsLabel.Text = String.Empty
        End If

        ' Select Case True runs only the first case whose value is True, so tides take priority
        ' over river gages, and both over the placement modes.
        Select Case True
            Case MapDisplaySettings.DisplayTides, MapDisplaySettings.DisplayArchivedTides
                screenSize = 0.05D
                formCtr = 0
                For i = 1 To NumberDALMELIATideRecords
                    ' Gage longitudes are compared with their sign flipped, and the hit box is
                    ' 0.05 degrees each way in both X and Y. Tide records are read from index 1 up
                    ' to the record count, while river gages start at index 0.
                    If Math.Abs(e.WorldX - (-DALMELIATidalLocs(i).Lon)) < screenSize AndAlso _
                                Math.Abs(e.WorldY - DALMELIATidalLocs(i).Lat) < screenSize Then
                        SelectedDALMELIATideGage = i
                        ' A gage whose ID reads as the number 0 counts as having no data; the
                        ' message is shown and the handler ends without opening a form or raising
                        ' MapLocationClicked.
                        If Val(DALMELIATidalData(SelectedDALMELIATideGage).GageID) = 0 Then
                            MsgBox("No Current DALMELIA Data found for gage " + vbCr + DALMELIATidalConfig(SelectedDALMELIATideGage).Name)
                            Exit Sub
                        End If
                        For Each f As Form In My.Application.OpenForms
                            ' -CShort(True) is 1, so this counts already open forms with that
                            ' name, case-insensitively. The one open window is closed below and
                            ' opened again at (24, 24) for the clicked gage.
                            formCtr += -CShort(f.Name.ToLower = "tidegageform")
                        Next

                        ' The default form instance is closed if it is showing and then shown
                        ' again through My.Forms, so the window reflects the newly selected gage.
                        If My.Forms.TideGageForm.Visible Then My.Forms.TideGageForm.Close()
                        Dim tidef As TideGageForm = My.Forms.TideGageForm
                        tidef.Show()
                        tidef.Location = New Drawing.Point(formCtr * 24, formCtr * 24)
                        ' Returning here skips the wind probability lookup and the
                        ' MapLocationClicked event.
                        Exit Sub
                    End If
                Next
            Case MapDisplaySettings.DisplayRiverGages, MapDisplaySettings.DisplayArchivedRiverGages
                screenSize = 0.05D
                formCtr = 0
                For i = 0 To RiverGage.Length - 1
                    If Math.Abs(e.WorldX - (-RiverGage(i).Lon)) < screenSize AndAlso _
                       Math.Abs(e.WorldY - RiverGage(i).Lat) < screenSize Then
                        SelectedRiverGage = i
                        For Each f As Form In My.Application.OpenForms
                            formCtr += -CShort(f.Name.ToLower = "rivergageform")
                        Next
                        ' Same close-and-reshow pattern as the tide gage form, offset 24 pixels
                        ' for each river gage form already open.
                        If My.Forms.RiverGageForm.Visible Then My.Forms.RiverGageForm.Close()
                        Dim river_f As RiverGageForm = My.Forms.RiverGageForm
                        river_f.Show()
                        river_f.Location = New Drawing.Point(formCtr * 24, formCtr * 24)
                        Exit Sub
                    End If
                Next
            Case A_PublicSubs.SettingClearanceTimeLocation
                ' Latitude is passed first, then longitude.
                LoadClearanceTimeBrowserList(_clickedY, _clickedX)
            Case A_PublicSubs.SettingHistoricalScanLocation
                ' This placement reads LastClickedMapPosition rather than the event's coordinates.
                HistoricScanPlacement.Lat = LastClickedMapPosition.Lat
                HistoricScanPlacement.Lon = LastClickedMapPosition.Lon
                ComputeHistoricScanPlacement()
                PlaceScanTargetArea()
        End Select

        ' The wind lookup runs after the Select Case whenever probabilities are shown, unless a
        ' gage branch has already returned.
        If MapDisplaySettings.DisplayWindProbabilities OrElse MapDisplaySettings.DisplayArchivedWindProbabilities Then
            Dim closestProb As Double = 0
            Dim closestDistance As Double = 999
            Dim winMemOverlay As LayerOverlay = Nothing
            Dim overlayFound As Boolean = True

            Dim inMemWindProbLayer As InMemoryFeatureLayer
            Dim clickPoint As PointShape
            Dim SearchFeaturesFound As Collection(Of Feature)
            Dim distance As Double

            ' Only the first shown overlay is searched, in this order: live 34, 50, 64, then
            ' archived 34, 50, 64.
            Select Case overlayFound
                ' overlayFound is always True here, so this Select Case works like Select Case
                ' True and takes the first overlay that exists and is visible.
                Case Map.Overlays.Contains("_WindProbabilities34") AndAlso Map.Overlays("_WindProbabilities34").IsVisible
                    winMemOverlay = Map.Overlays("_WindProbabilities34")
                Case Map.Overlays.Contains("_WindProbabilities50") AndAlso Map.Overlays("_WindProbabilities50").IsVisible
                    winMemOverlay = Map.Overlays("_WindProbabilities50")
                Case Map.Overlays.Contains("_WindProbabilities64") AndAlso Map.Overlays("_WindProbabilities64").IsVisible
                    winMemOverlay = Map.Overlays("_WindProbabilities64")
                Case Map.Overlays.Contains(CurrentArchivedWindProbsFile + "_WindProbabilities34") AndAlso Map.Overlays(CurrentArchivedWindProbsFile + "_WindProbabilities34").IsVisible
                    winMemOverlay = Map.Overlays(CurrentArchivedWindProbsFile + "_WindProbabilities34")
                Case Map.Overlays.Contains(CurrentArchivedWindProbsFile + "_WindProbabilities50") AndAlso Map.Overlays(CurrentArchivedWindProbsFile + "_WindProbabilities50").IsVisible
                    winMemOverlay = Map.Overlays(CurrentArchivedWindProbsFile + "_WindProbabilities50")
                Case Map.Overlays.Contains(CurrentArchivedWindProbsFile + "_WindProbabilities64") AndAlso Map.Overlays(CurrentArchivedWindProbsFile + "_WindProbabilities64").IsVisible
                    winMemOverlay = Map.Overlays(CurrentArchivedWindProbsFile + "_WindProbabilities64")
            End Select

            If winMemOverlay IsNot Nothing Then

                ' The loop variable is typed InMemoryFeatureLayer, so every layer in the overlay
                ' is converted to that type at run time.
                For Each inMemWindProbLayer In winMemOverlay.Layers

                    clickPoint = e.WorldLocation
                    ' Longitudes below -180 are wrapped for the query, so -200 becomes 160.
                    If clickPoint.X < -180.0 Then
                        clickPoint.X = 360.0 - Math.Abs(clickPoint.X)
                    End If

                    ' The layer is opened only for the query and closed straight after it.
                    inMemWindProbLayer.Open()
                    ' Finds points within 8 miles of the click and asks for no column values.
                    SearchFeaturesFound = inMemWindProbLayer.QueryTools.GetFeaturesWithinDistanceOf(clickPoint, GeographyUnit.DecimalDegree, DistanceUnit.Mile, 8, New String() {})
                    inMemWindProbLayer.Close()

                    If SearchFeaturesFound.Count > 0 Then

                        For Each s As Feature In SearchFeaturesFound

                            Dim p1 As PointShape = s.GetShape

                            ' Candidates are ranked by summed absolute differences of absolute X and Y,
                            ' using the unwrapped click. Clicking (-80.0, 25.0) against a point at
                            ' (-80.1, 25.05) gives 0.1 + 0.05 = 0.15.
                            distance = Math.Abs(Math.Abs(e.WorldX) - Math.Abs(p1.X)) + Math.Abs(Math.Abs(e.WorldY) - Math.Abs(p1.Y))
                            ' closestDistance is not reset between layers, so the closest feature across
                            ' all layers of the overlay supplies the value.
                            If Math.Abs(distance) < Math.Abs(closestDistance) Then
                                closestDistance = Math.Abs(distance)
                                ' The point shape's Tag holds the probability; with Option Strict
                                ' Off it is converted to Double at run time.
                                closestProb = p1.Tag
                            End If
                        Next s
                        ' The value is rounded to two decimals after each layer that had hits.
                        closestProb = Math.Round(closestProb, 2)
                    End If

                Next
                ' A probability of 0 leaves the label empty, as it was cleared above.
                If closestProb > 0 Then _probsLabel.Text = closestProb.ToString
            End If
        End If

        ' Raised with LastClickedPosition rather than the click arguments, on every path that did
        ' not return early.
        RaiseEvent MapLocationClicked(LastClickedPosition)
    End Sub

#End Region

End Class
