' Draws and redraws the storm map's extra layers as ThinkGeo overlays: wind-speed tags around the
' storm centre, the error ellipse, forecast and past-advisory labels, and groups of gage, border
' and track layers that MapDisplaySettings switches on. Click handlers pick the annotation,
' advisory or forecast hour nearest the stored click point. They either move the annotation and
' redraw it, or raise an event so the host redraws. Most layers are found again by a name built
' from the storm, the advisory and sometimes the hour, so a later call can replace, hide or remove
' them. AnimateStorm steps the selected advisory's hour and redraws rings, legends and the info
' box for it.
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition


Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper
    Implements IDisposable


#Region " WIND TAGS "
    ''' <summary>
    ''' Builds one overlay, "_windTags", from the stored tags. Each tag gets an arrow-icon layer
    ''' rotated to a computed angle and, when the speed is positive, a speed-text layer beside the
    ''' arrow. Returns at once when wind tags are off, and any existing overlay stays as it is. With
    ''' no advisory, every arrow gets the fallback angle and no speed.
    ''' </summary>
    Protected Sub ShowWindTags(ByVal theAdvisory As Advisory, ByVal theTags As WindTagCollection)
        Dim angleToPoint As Single
        Dim cosAngle As Single
        Dim distanceToPoint As Single
        Dim tempWindTagNL As Integer
        Dim tempSpot As Single
        Dim tempAngle As Integer
        Dim actualDistanceToPoint As Single
        Dim tempDistanceToPoint As Single
        Dim oneWindTagX As Integer
        Dim oneWindTagY As Integer
        ' Holds the value written to the "speed" column. It keeps its value from one loop pass to
        ' the next and stays 0 while theAdvisory is Nothing.
        Dim tempSpot2 As Integer

        Dim tagPoint As Feature
        Dim layerName As String
        Dim speedLayer As InMemoryFeatureLayer
        Dim textLayer As InMemoryFeatureLayer
        Dim lo As LayerOverlay
        Dim bitmapStream As IO.MemoryStream
        Dim iconcolor As GeoColor
        Dim iconImage As GeoImage
        Dim counter As Integer
        Dim tempLat, tempLon As Single

        Dim oneTag As Wind_Tag


        If Not Me.MapDisplaySettings.DisplayWindTags Then
            Return
        End If

        layerName = "_windTags"
        ' The overlay is rebuilt from the stored tags each time.
        If Map.Overlays.Contains(layerName) Then Map.Overlays.Remove(layerName)
        If Not Map.Overlays.Contains(layerName) Then
            lo = New LayerOverlay
            bitmapStream = New IO.MemoryStream
            ' The arrow bitmap is read once into one GeoImage, and every tag layer below shares
            ' it.
            My.Resources.wind_tag_arrow.Save(bitmapStream)
            iconImage = New GeoImage(bitmapStream)

            counter = 0
            For Each oneTag In theTags
                counter += 1
                If theAdvisory Is Nothing Then
                    ' Fallback angle when there is no advisory; the remap below turns 350 into
                    ' 190, which takes the 181 to 202 text offsets.
                    tempWindTagNL = 350
                Else
                    ' Offsets of the tag from the current forecast centre. The tag longitude is
                    ' taken as absolute so it is compared on the same sign as the centre's.
                    tempLat = oneTag.Lat - theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lat
                    tempLon = Math.Abs(oneTag.Lon) - theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lon
                    ' The mid latitude of the tag and the centre goes to the ratio routine; this
                    ' call comes before LonToLatRatio is read in the distance step.
                    tempSpot = (oneTag.Lat + theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lat) / 2
                    mod_MapRoutines.GetLonLatRatio(tempSpot)
                    ' A zero longitude offset becomes 0.1 so the Atan division cannot divide by
                    ' zero. A tag due north or south then gives Atan of plus or minus about 84
                    ' degrees.
                    If tempLon = 0 Then tempLon = 0.1#
                    ' Quadrant base: 90 for a non-negative longitude offset and 270 for a negative
                    ' one, so Atan's -90 to 90 result spreads the bearing over 0 to 360.
                    If tempLon < 0 Then
                        tempAngle = 270
                    Else
                        tempAngle = 90
                    End If
                    tempSpot = tempAngle + Math.Atan(tempLat / tempLon) * 180 / 3.1416F
                    ' The bearing becomes a ten-degree sector: divide by 10, round with CInt, add
                    ' 18 and fold anything past 36, giving 1 to 36. Example: tempLat 0 and tempLon
                    ' 2 give 90, so 9 + 18 = 27; tempLon -2 gives 270, so 27 + 18 = 45, folded to
                    ' 9.
                    tempSpot = CInt(tempSpot / 10)
                    tempSpot += 18
                    If tempSpot > 36 Then tempSpot -= 36

                    ' Get the distance between from storms "official" center point and the wind tag's center point - in degrees.
                    actualDistanceToPoint = Math.Abs(theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lat - (oneTag.Lat))
                    ' The longitude gap is scaled by LonToLatRatio so both legs are in latitude
                    ' degrees. A zero gap becomes 0.0001 to keep the next division defined.
                    tempDistanceToPoint = Math.Abs((theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lon) - (Math.Abs(oneTag.Lon))) * LonToLatRatio
                    If tempDistanceToPoint = 0 Then tempDistanceToPoint = 0.0001#
                    ' The straight distance is the adjacent leg over the cosine of the angle.
                    ' Example: a latitude gap of 3 and a scaled longitude gap of 4 give atan(0.75)
                    ' = 36.87 degrees, cosine 0.8, and 4 / 0.8 = 5 degrees.
                    angleToPoint = Math.Atan(actualDistanceToPoint / tempDistanceToPoint)
                    cosAngle = Math.Cos(angleToPoint)
                    distanceToPoint = tempDistanceToPoint / cosAngle

                    ' Sector, distance and current hour go to WindHereFromAZRAN, which fills
                    ' tempSpot2 and tempWindTagNL. The latter is multiplied by 10 into the 0 to
                    ' 360 scale the remap and offset table work in.
                    Call mod_MapRoutines.WindHereFromAZRAN(tempSpot, distanceToPoint, theAdvisory.CurrentHour, tempSpot2, tempWindTagNL)
                    tempWindTagNL *= 10
                End If

                ' Remaps the angle into the arrow rotation: 360 or more gives 180, above 180 gives
                ' 540 minus the value, below 180 gives 180 minus the value, and exactly 180 gives
                ' 0. Examples: 30 gives 150, 270 stays 270, 350 gives 190.
                Select Case True
                    Case tempWindTagNL >= 360 : tempWindTagNL = 180
                    Case tempWindTagNL > 180 : tempWindTagNL = 180 + (360 - tempWindTagNL)
                    Case tempWindTagNL < 180 : tempWindTagNL = 180 - tempWindTagNL
                    Case tempWindTagNL = 180 : tempWindTagNL = 0
                End Select

                ' Pixel offsets for the speed text, one pair for each slice of about 22.5 degrees
                ' of rotation, so the number is placed relative to where the rotated arrow points.
                ' A value outside 0 to 360 matches no case and keeps the previous tag's offsets.
                Select Case tempWindTagNL
                    Case 0 To 22 : oneWindTagX = -4 : oneWindTagY = -12
                    Case 23 To 45 : oneWindTagX = 2 : oneWindTagY = -8
                    Case 46 To 67 : oneWindTagX = 6 : oneWindTagY = -4
                    Case 68 To 90 : oneWindTagX = 10 : oneWindTagY = 0
                    Case 91 To 112 : oneWindTagX = 10 : oneWindTagY = 0
                    Case 113 To 135 : oneWindTagX = 6 : oneWindTagY = 4
                    Case 136 To 157 : oneWindTagX = 2 : oneWindTagY = 8
                    Case 158 To 180 : oneWindTagX = -4 : oneWindTagY = 12
                    Case 181 To 202 : oneWindTagX = -14 : oneWindTagY = 14
                    Case 203 To 225 : oneWindTagX = -12 : oneWindTagY = 14
                    Case 226 To 247 : oneWindTagX = -14 : oneWindTagY = 10
                    Case 248 To 270 : oneWindTagX = -20 : oneWindTagY = 0
                    Case 271 To 292 : oneWindTagX = -20 : oneWindTagY = 0
                    Case 293 To 315 : oneWindTagX = -14 : oneWindTagY = -10
                    Case 316 To 332 : oneWindTagX = -12 : oneWindTagY = -14
                    Case 333 To 360 : oneWindTagX = -4 : oneWindTagY = -12
                End Select

                Select Case tempSpot2
                    Case Is < 34 : iconcolor = GeoColor.StandardColors.Transparent
                    Case Else : iconcolor = GeoColor.StandardColors.Black
                End Select

                iconcolor = GeoColor.StandardColors.Black

                ' create the point for the symbol. then put it in the drawing layer.
                tagPoint = New Feature(New PointShape(oneTag.Lon, oneTag.Lat))

                ' Only speeds of 34 or more are written. When MPH is set, knots are converted with
                ' 1.150779, so 64 becomes Round(73.65) = 74. Below 34 the column gets an empty
                ' string.
                If tempSpot2 >= 34 Then
                    If A_PublicSubs.CurrentSetupSettings.WindSpeedMPH Then
                        tagPoint.ColumnValues("speed") = CStr(CInt(Math.Round((tempSpot2 * 1.150779F), 0)))
                    Else
                        tagPoint.ColumnValues("speed") = tempSpot2.ToString
                    End If
                Else
                    tagPoint.ColumnValues("speed") = String.Empty
                End If

                ' DRAW WIND TAGS POINT LAYER
                textLayer = New InMemoryFeatureLayer
                ' The tag counter makes each tag's layer names distinct inside the overlay.
                textLayer.Name = "wt" & counter.ToString
                textLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.PointType = PointType.Bitmap
                textLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.Image = iconImage
                ' The rotation is the remapped angle. The same feature object is added to this
                ' layer and to the speed layer.
                textLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.RotationAngle = tempWindTagNL
                textLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
                textLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.OverlappingRule = LabelOverlappingRule.NoOverlapping
                textLayer.InternalFeatures.Add(tagPoint)
                lo.Layers.Add(textLayer)

                ' DRAW WIND TAGS TEXT LAYER   
                ' Put text in the layer here
                If tempSpot2 > 0 Then
                    ' A speed layer exists only for a positive value; for 1 to 33 it draws the
                    ' empty string set above. With no advisory, tempSpot2 stays 0, so no speed
                    ' layers are made.
                    speedLayer = New InMemoryFeatureLayer
                    speedLayer.Name = "speed" & counter.ToString
                    ' The "speed" column is declared between Open and Close, before the feature is
                    ' added, so the TextStyle below has a column to read.
                    speedLayer.Open()
                    speedLayer.Columns.Add(New FeatureSourceColumn("speed"))
                    speedLayer.Close()
                    speedLayer.InternalFeatures.Add(tagPoint)
                    speedLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle = New TextStyle("speed", New GeoFont("Arial", 9, DrawingFontStyles.Bold), New GeoSolidBrush(iconcolor))
                    speedLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.XOffsetInPixel = oneWindTagX
                    speedLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.YOffsetInPixel = oneWindTagY
                    ' A white mask with a thin black outline and a 2-pixel margin boxes the
                    ' number. NoOverlapping drops a label that would collide, and
                    ' UnlimitedDuplicateLabels lets equal speeds on different tags all show.
                    speedLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.Mask = New AreaStyle(New GeoPen(GeoColor.SimpleColors.Black, 0.5), New GeoSolidBrush(GeoColor.SimpleColors.White))
                    speedLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.MaskMargin = 2
                    speedLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.OverlappingRule = LabelOverlappingRule.NoOverlapping
                    speedLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.DuplicateRule = LabelDuplicateRule.UnlimitedDuplicateLabels
                    speedLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
                    lo.Layers.Add(speedLayer)
                End If
            Next oneTag

            ' The overlay is added under its name as key so the Contains check above finds it on
            ' later calls.
            lo.Name = layerName
            Map.Overlays.Add(layerName, lo)
        End If
    End Sub

    ''' <summary>
    ''' Interface entry point. This wrapper and the other IStormRenderHelper_ wrappers below pass
    ''' their arguments unchanged to the Protected method of the same name.
    ''' </summary>
    Private Sub IStormRenderHelper_ShowWindTags(ByVal theAdvisory As Advisory, ByVal theTags As WindTagCollection) Implements IStormRenderHelper.ShowWindTags
        ShowWindTags(theAdvisory, theTags)
    End Sub

    ''' <summary>
    ''' Finds the annotation whose text location is nearest the stored click, sets its text location
    ''' to the click point and redraws all annotations through ShowAnnotateText.
    ''' </summary>
    Protected Sub MoveClosestTextToHere(ByVal theAnnos As AnnotationCollection)

        Dim shortestDistance As Double
        Dim tempDistance As Decimal
        Dim tempSelected As Integer
        Dim count As Integer

        ' Sentinel larger than any real distance. Only a strictly smaller distance replaces the
        ' pick, so on a tie the earliest annotation wins.
        shortestDistance = 999999
        tempSelected = -1
        count = 0

        ' Loop through the annotations. Find the closest one, move it to where the user clicked
        ' and redraw.
        For Each oneAnno As Annotation In theAnnos
            ' The distance is half the sum of the latitude and longitude gaps, taken on absolute
            ' values so the sign is ignored. Example: an annotation at 25, 80 and a click at 26,
            ' 82 give (1 + 2) / 2 = 1.5.
            tempDistance = (Math.Abs(Math.Abs(oneAnno.TextLocation.Lat) - Math.Abs(_clickedY)) + Math.Abs(Math.Abs(oneAnno.TextLocation.Lon) - Math.Abs(_clickedX))) / 2
            If tempDistance < shortestDistance Then
                shortestDistance = tempDistance
                tempSelected = count
            End If
            count += 1
        Next oneAnno

        ' An empty collection leaves tempSelected at -1, so nothing moves or redraws. The index is
        ' the zero-based position in the For Each order.
        If tempSelected >= 0 Then
            theAnnos.Item(tempSelected).TextLocation.Lon = CSng(_clickedX)
            theAnnos.Item(tempSelected).TextLocation.Lat = CSng(_clickedY)
            ShowAnnotateText(theAnnos)
        End If

    End Sub

    Private Sub IStormRenderHelper_MoveClosestTextToHere(ByVal theAnnos As AnnotationCollection) Implements IStormRenderHelper.MoveClosestTextToHere
        MoveClosestTextToHere(theAnnos)
    End Sub


    Protected Sub MoveStormInfoBox(ByVal x As Integer, ByVal y As Integer)
        ' The screen point is kept as a UserSelected location, so boxes built later sit there too,
        ' and the box on the map moves to it as ShowStormInfoBox places a UserSelected box.
        _mapSettings.StormInfoBox_X = x
        _mapSettings.StormInfoBox_Y = y
        _mapSettings.StormInfoBoxLocation = MapSettings.InfoBoxLocation.UserSelected
        ' The location is saved even without a current advisory; only the move on screen needs
        ' one.
        If _currentAdv Is Nothing Then Return

        ' The name includes the current hour, so only the box for the hour now shown is moved. If
        ' no such layer exists, nothing is refreshed.
        Dim InfoBoxLayerName As String = _currentAdv.StormName & "_" & _currentAdv.AdvisoryNumber & "_" & _currentAdv.CurrentHour & "_StormInfoBox"
        If Map.AdornmentOverlay.Layers.Contains(InfoBoxLayerName) Then
            ' The UpperLeft anchor makes x and y pixel offsets from the map's top-left corner.
            Map.AdornmentOverlay.Layers(InfoBoxLayerName).Location = AdornmentLocation.UpperLeft
            Map.AdornmentOverlay.Layers(InfoBoxLayerName).XOffsetInPixel = x
            Map.AdornmentOverlay.Layers(InfoBoxLayerName).YOffsetInPixel = y
            Map.Refresh()
        End If
    End Sub

    Private Sub IStormRenderHelper_MoveStormInfoBox(ByVal x As Integer, ByVal y As Integer) Implements IStormRenderHelper.MoveStormInfoBox
        MoveStormInfoBox(x, y)
    End Sub


    ''' <summary>
    ''' Picks the advisory whose CurrentLocation is nearest the stored click, by the same half-sum
    ''' distance as MoveClosestTextToHere, and raises DisplayAdvisory for the host to show it. An
    ''' empty list, or no advisory closer than 99999, raises nothing.
    ''' </summary>
    Protected Sub MoveToNearestAdvisory(ByVal theStorm As Storm)

        Dim shortestDistance As Double
        Dim tempDistance As Double
        Dim shortestAdvisory As Advisory


        shortestDistance = 99999
        shortestAdvisory = Nothing

        For Each oneAdvisory As Advisory In theStorm.Advisories
            tempDistance = (Math.Abs(Math.Abs(oneAdvisory.CurrentLocation.Lat) - Math.Abs(_clickedY)) + Math.Abs(Math.Abs(oneAdvisory.CurrentLocation.Lon) - Math.Abs(_clickedX))) / 2
            If tempDistance < shortestDistance Then
                shortestDistance = tempDistance
                shortestAdvisory = oneAdvisory
            End If
        Next oneAdvisory

        If shortestAdvisory IsNot Nothing Then RaiseEvent DisplayAdvisory(shortestAdvisory)

    End Sub

    Private Sub IStormRenderHelper_MoveToNearestAdvisory(ByVal theStorm As Storm) Implements IStormRenderHelper.MoveToNearestAdvisory
        MoveToNearestAdvisory(theStorm)
    End Sub

    ''' <summary>
    ''' Same nearest-point search over the advisory's forecasts. DisplayForecastHour is raised with
    ''' the chosen forecast's Hour, not with the forecast itself.
    ''' </summary>
    Protected Sub MoveToNearestHourlyForecast(ByVal theAdvisory As Advisory)

        Dim shortestDistance As Double
        Dim tempDistance As Double
        Dim shortestForecast As StormForecast = Nothing


        shortestDistance = 99999


        For Each oneForecast As StormForecast In theAdvisory.Forecasts
            tempDistance = (Math.Abs(Math.Abs(oneForecast.LatLon.Lat) - Math.Abs(_clickedY)) + Math.Abs(Math.Abs(oneForecast.LatLon.Lon) - Math.Abs(_clickedX))) / 2
            If tempDistance < shortestDistance Then
                shortestDistance = tempDistance
                shortestForecast = oneForecast
            End If
        Next oneForecast

        If shortestForecast IsNot Nothing Then RaiseEvent DisplayForecastHour(shortestForecast.Hour)

    End Sub

    Private Sub IStormRenderHelper_MoveToNearestHourlyForecast(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.MoveToNearestHourlyForecast
        MoveToNearestHourlyForecast(theAdvisory)
    End Sub

    Protected Sub ReDrawBoarders()
        ShowCountryBoarders()
        ShowCountyBoarders()
        ShowStatesBoarder()
        ShowCityNames()
    End Sub

    Private Sub IStormRenderHelper_ReDrawBoarders() Implements IStormRenderHelper.ReDrawBoarders
        ReDrawBoarders()
    End Sub


    ''' <summary>
    ''' Redraws the gage-type layers. activeMap picks the live display flags or the archived ones.
    ''' The archived branch passes True to ShowFloods, ShowRiverGages and ShowTides, and passes
    ''' probsFile to ShowWindProjections.
    ''' </summary>
    Protected Sub ReDrawGages(ByVal theFloods As Floods, ByVal refreshFloods As Boolean, ByVal theRain As Rain, ByVal currentRain As Boolean, ByVal refreshRain As Boolean, ByVal windSpeed As NHCProduct.WindStrenghKts, ByVal probsFile As String, ByVal activeMap As Boolean, ByVal theAdvisory As Advisory, ByVal windTags As WindTagCollection, ByVal theRiverGages As RiverGageCollection, ByVal refreshRiverGages As Boolean)

        If activeMap Then
            If MapDisplaySettings.DisplayFloods Then ShowFloods(theFloods, refreshFloods, False)
            If MapDisplaySettings.DisplayRain Then ShowRain(theRain, currentRain, refreshRain)
            If MapDisplaySettings.DisplayRiverGages Then ShowRiverGages(theRiverGages, refreshRiverGages, False)
            If MapDisplaySettings.DisplayTides Then ShowTides(False)
            ' Wind probabilities are drawn here only when no advisory is given.
            If theAdvisory Is Nothing Then
                If MapDisplaySettings.DisplayWindProbabilities Then ShowWindProjections(windSpeed)
            End If
        Else
            If MapDisplaySettings.DisplayArchivedFloods Then ShowFloods(theFloods, refreshFloods, True)
            If MapDisplaySettings.DisplayArchivedRain Then ShowRain(theRain, currentRain, refreshRain)
            If MapDisplaySettings.DisplayArchivedRiverGages Then ShowRiverGages(theRiverGages, refreshRiverGages, True)
            If MapDisplaySettings.DisplayArchivedTides Then ShowTides(True)
            If theAdvisory Is Nothing Then
                If MapDisplaySettings.DisplayArchivedWindProbabilities Then ShowWindProjections(windSpeed, probsFile)
            End If
        End If

        ' These layers are drawn for both live and archived maps. ShowWindTags checks
        ' DisplayWindTags again itself.
        If MapDisplaySettings.DisplayAnnotateText Then ShowAnnotateText(A_PublicSubs.UserAnnotations)
        If MapDisplaySettings.DisplayWindTags Then ShowWindTags(theAdvisory, windTags)
        If MapDisplaySettings.DisplayRangeMarks Then ShowRangeMarks(A_PublicSubs.CurrentSetupSettings.Range_Mark)
        If MapDisplaySettings.DisplayAdvisoryOverlays Then ShowAdvisoryOverlays(theAdvisory, AdvisoryOverlaysCount)
        If MapDisplaySettings.DisplayExerciseWizard Then
            ShowExerciseWizardStorm()
        Else
            ' With the wizard off, its layer is removed so an earlier wizard storm does not stay
            ' on the map.
            RemoveExistingMapLayer("_exerciseWizardStorm")
        End If
    End Sub

    Private Sub IStormRenderHelper_ReDrawGages(ByVal theFloods As Floods, ByVal refreshFloods As Boolean, ByVal theRain As Rain, ByVal currentRain As Boolean, ByVal refreshRain As Boolean, ByVal windSpeed As NHCProduct.WindStrenghKts, ByVal probsFile As String, ByVal activeMap As Boolean, ByVal theAdvisory As Advisory, ByVal windTags As WindTagCollection, ByVal theRiverGages As RiverGageCollection, ByVal refreshRiverGages As Boolean) Implements IStormRenderHelper.ReDrawGages
        ReDrawGages(theFloods, refreshFloods, theRain, currentRain, refreshRain, windSpeed, probsFile, activeMap, theAdvisory, windTags, theRiverGages, refreshRiverGages)
    End Sub

    ''' <summary>
    ''' Draws the area layers for the storm's selected advisory. theAdvisory must not be Nothing,
    ''' since the ellipse name is built from it on every call.
    ''' </summary>
    Protected Sub ReDrawStormPolygons(ByVal theAdvisory As Advisory, ByVal windTags As WindTagCollection, ByVal rangeMarkSpot As RangeMark, ByVal windSpeed As NHCProduct.WindStrenghKts, ByVal probsFile As String)

        If MapDisplaySettings.DisplayErrorCone34k Then
            theAdvisory.Storm.ShowErrorCone34k(theAdvisory.Storm.SelectedAdvisory)
            ' Showing the 34-kt cone also sets DisplayErrorCone, so the standard cone is drawn
            ' below as well and stays switched on in the settings.
            MapDisplaySettings.DisplayErrorCone = True
        End If

        ' An empty or blank probsFile means live probabilities; a file name means archived ones.
        If probsFile Is Nothing OrElse probsFile.Trim.Length = 0 Then
            If MapDisplaySettings.DisplayWindProbabilities Then ShowWindProjections(windSpeed)
        Else
            If MapDisplaySettings.DisplayArchivedWindProbabilities Then ShowWindProjections(windSpeed, probsFile)
        End If

        If MapDisplaySettings.DisplayErrorCone Then theAdvisory.Storm.ShowErrorCone(theAdvisory.Storm.SelectedAdvisory)
        ' The error ellipse at EllipseHr: 36 points per hour, from AvgErrPlot up to hour 69 and from
        ' AvgErrPlotEXT (hours 70 to 118) after, as PlotAvgError and PlotAvgErrorExtended leave them.
        Dim ellipseName As String = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_ErrorEllipse"
        ' The ellipse is removed first on every call, so it never stacks and it disappears when it
        ' is not wanted or EllipseHr is over 118.
        RemoveExistingMapLayer(ellipseName)
        If AnalyzedStorm_WantedItems.ErrorEllipse AndAlso EllipseHr <= 118 Then
            Dim ellipse As New LatLonPointCollection
            For n As Integer = 0 To 35
                ' Example: EllipseHr 12 reads AvgErrPlot(432) to (467); EllipseHr 80 reads
                ' AvgErrPlotEXT(360) to (395).
                Dim p As LatLon = If(EllipseHr < 70, AvgErrPlot(EllipseHr * 36 + n), AvgErrPlotEXT((EllipseHr - 70) * 36 + n))
                ellipse.Add(New LatLonPoint(p.Lat, p.Lon))
            Next
            Dim ellipseLayer As New InMemoryFeatureLayer
            ellipseLayer.InternalFeatures.Add("ErrorEllipse", New Feature(BaseShape.CreateShapeFromWellKnownData("POLYGON((" & LatLonPointsAsWellKnownData(ellipse, True) & "))")))
            ellipseLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = ERROR_CONE_COLOR
            ellipseLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
            ellipseLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            Dim ellipseOverlay As New LayerOverlay With {.Name = ellipseName}
            ellipseOverlay.Layers.Add(ellipseLayer)
            Map.Overlays.Add(ellipseName, ellipseOverlay)
        End If
        If MapDisplaySettings.DisplayWindRings Then theAdvisory.Storm.ShowWindRings(theAdvisory.Storm.SelectedAdvisory)
        If MapDisplaySettings.DisplayWindSwath Then theAdvisory.Storm.ShowWindSwath(theAdvisory.Storm.SelectedAdvisory)

        If MapDisplaySettings.DisplayWatchesWarnings Then
            If MapDisplaySettings.DisplayWatchesWarningsLines Then theAdvisory.Storm.ShowWarnings(theAdvisory.Storm.SelectedAdvisory)
            If MapDisplaySettings.DisplayWatchesWarningsFlags Then theAdvisory.Storm.ShowWarningsFlags(theAdvisory.Storm.SelectedAdvisory)
        End If

        If MapDisplaySettings.DisplayDecisionArc Then ShowDecisionArc(theAdvisory.Storm.SelectedAdvisory)
    End Sub

    Private Sub IStormRenderHelper_ReDrawStormPolygons(ByVal theAdvisory As Advisory, ByVal windTags As WindTagCollection, ByVal rangeMarkSpot As RangeMark, ByVal windSpeed As NHCProduct.WindStrenghKts, ByVal probsFile As String) Implements IStormRenderHelper.ReDrawStormPolygons
        ReDrawStormPolygons(theAdvisory, windTags, rangeMarkSpot, windSpeed, probsFile)
    End Sub

    ''' <summary>
    ''' Draws the alternate track in place of the forecast track when chosen, then adds the actual
    ''' track and the past tracks with their labels if enabled. ShowForecastInfoLabels is called on
    ''' every pass.
    ''' </summary>
    Protected Sub ReDrawStormTracks(ByVal theAdvisory As Advisory)
        If MapDisplaySettings.DisplayAlternateTrack Then
            theAdvisory.Storm.ShowAlternativeTrack(theAdvisory.Storm.SelectedAdvisory)
        Else
            theAdvisory.Storm.ShowForecastTrack(theAdvisory.Storm.SelectedAdvisory)
        End If
        If MapDisplaySettings.DisplayActualTrack Then ShowActualTrack(theAdvisory)
        If MapDisplaySettings.DisplayPastTracks Then
            theAdvisory.Storm.ShowPreviousTrack(theAdvisory.Storm.SelectedAdvisory)
            theAdvisory.Storm.ShowPreviousTrackLabels(theAdvisory.Storm.SelectedAdvisory)
        End If
        theAdvisory.Storm.ShowForecastInfoLabels(theAdvisory.Storm.SelectedAdvisory)
    End Sub

    Private Sub IStormRenderHelper_ReDrawStormTracks(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ReDrawStormTracks
        ReDrawStormTracks(theAdvisory)
    End Sub
#End Region


#Region " SCREEN RESOLUTION "

    ''' <summary>
    ''' Reads the horizontal DPI of the desktop screen (FromHwnd with IntPtr.Zero). Returns True
    ''' only at exactly 120, the 125% scale of 96, so 96 or 144 give False.
    ''' </summary>
    Public Shared Function IsScreenFontMedium() As Boolean
        ' This returns the DPI resolution for the system fonts.
        Dim lngCaps As Long

        Using screenGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
            lngCaps = CLng(screenGraphics.DpiX)
        End Using

        If lngCaps = 120 Then
            ' this is for medium font
            Return True
        Else
            Return False
        End If
    End Function

#End Region

    Public Sub AnimateStorm(ByVal theStorm As Storm, ByVal theSettings As MapSettings)

        ' Only theStorm is checked. Its SelectedAdvisory must exist and have at least six official
        ' forecasts for the wrap test below.
        If theStorm Is Nothing Then Return

        ' Rings are hidden before the hour changes so the old hour's rings go away; they are drawn
        ' again for the new hour below.
        If MapDisplaySettings.DisplayWindRings Then
            HideWindRings(theStorm.SelectedAdvisory)
        End If

        ' True while another forecast entry follows the current one; at the last entry the
        ' animation wraps to hour 0.
        If theStorm.SelectedAdvisory.CurrentHour + 1 <= theStorm.SelectedAdvisory.Forecasts.Count - 1 Then
            theStorm.SelectedAdvisory.SelectNextHour(1)
            ' Wraps once the step passes the sixth official forecast's hour. For example, if that
            ' hour is 72 and the step reaches 73, the animation restarts at 0.
            If theStorm.SelectedAdvisory.CurrentHour > theStorm.SelectedAdvisory.OfficialForecasts(5).Hour Then
                theStorm.SelectedAdvisory.SelectHour(0)
            End If
        Else
            theStorm.SelectedAdvisory.SelectHour(0)
        End If

        ' The public forecast hour is kept in step with the animation.
        A_PublicSubs.FcstHour = CShort(theStorm.SelectedAdvisory.CurrentHour)

        If MapDisplaySettings.DisplayWindRings Then
            ShowWindRings(theStorm.SelectedAdvisory)
        End If

        ShowLegends(theStorm.SelectedAdvisory, theStorm.ArchivedStorm)


        If MapDisplaySettings.DisplayStormInfoBox Then theStorm.ShowStormInfoBox(theStorm.SelectedAdvisory, theSettings)

    End Sub

    ''' <summary>
    ''' Detaches the extent-change and mouse handlers, so the map no longer calls into this object
    ''' after disposal.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Map.CurrentExtentChanged, AddressOf Map_CurrentExtentChanged
        RemoveHandler Map.MouseUp, AddressOf Map_MouseUp
        RemoveHandler Map.MouseDown, AddressOf Map_MouseDown
        RemoveHandler Map.MouseMove, AddressOf Map_MouseMove
    End Sub

#Region " Wizard "

    Public Sub DrawWizardStorm(ByVal wizardStep As Integer)
        ' The step is stored before the wizard storm is drawn, since the drawing reads it; the
        ' drawing raises RefreshMap when done.
        _wizardStep = wizardStep
        ShowExerciseWizardStorm()
    End Sub


#End Region

    ''' <summary>
    ''' Pushes the current overlays and extent onto the history only when record is True; otherwise
    ''' it does nothing.
    ''' </summary>
    Public Sub FinalizeMap(ByVal record As Boolean, ByVal history As MapStack)
        If record Then history.AddMapState(Map.Overlays, Map.CurrentExtent)
    End Sub

    ''' <summary>
    ''' Redrawing is done by whoever handles RefreshMap.
    ''' </summary>
    Public Sub RedrawStormMap()
        RaiseEvent RefreshMap()
    End Sub

    ''' <summary>
    ''' The name is built with Storm.Name, matching ShowForecastInfoLabels. Removing the overlay
    ''' forces a rebuild on the next call there, because that method only toggles visibility on an
    ''' existing overlay.
    ''' </summary>
    Public Sub RemoveForecastLabels(ByVal theAdvisory As Advisory)
        Dim layerName As String

        layerName = theAdvisory.Storm.Name & "_" & theAdvisory.AdvisoryNumber & "_ForecastLabels"
        If Map.Overlays.Contains(layerName) = True Then
            Map.Overlays.Remove(layerName)
        End If
    End Sub

    ''' <summary>
    ''' Labels the forecast points every AdvisoryLabelsWanted.PlotInterval hours, under the name
    ''' RemoveForecastLabels removes when the label setup changes.
    ''' </summary>
    Protected Sub ShowForecastInfoLabels(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowForecastInfoLabels
        Dim layerName As String = theAdvisory.Storm.Name & "_" & theAdvisory.AdvisoryNumber & "_ForecastLabels"
        ' The floor of 1 keeps the Mod below from dividing by zero.
        Dim labelInterval As Integer = Math.Max(CInt(AdvisoryLabelsWanted.PlotInterval), 1)
        Dim lastPoint As LatLonPoint = Nothing
        Dim labelLayer As InMemoryFeatureLayer
        Dim labelOverlay As New LayerOverlay

        ' An existing overlay only gets its visibility set, so a changed interval shows only after
        ' RemoveForecastLabels.
        If Map.Overlays.Contains(layerName) Then
            Map.Overlays(layerName).IsVisible = MapDisplaySettings.DisplayForecastInfoLabels
            Return
        End If
        ' Nothing is built unless both the display flag and the forecast-point option are on.
        If Not (MapDisplaySettings.DisplayForecastInfoLabels AndAlso AdvisoryLabelsWanted.LabelForecastPoints) Then Return

        labelLayer = AdvisoryLabelLayer()
        For Each theForecast As StormForecast In theAdvisory.Forecasts
            ' Hours count from the forecast cycle (Hour + IssuanceOffset), as the official points
            ' do; the IssuanceOffset slots ComputeHourlyPosits appends past hour 120 have no time.
            ' A point at the same position as the last labelled one gets no second label.
            If (theForecast.Hour = 0 OrElse (theForecast.Hour + theForecast.IssuanceOffset) Mod labelInterval = 0) AndAlso theForecast.Hour + theForecast.IssuanceOffset <= 120 AndAlso Not (lastPoint IsNot Nothing AndAlso theForecast.LatLon.Lat = lastPoint.Lat AndAlso theForecast.LatLon.Lon = lastPoint.Lon) Then
                ' Example: with interval 12 and IssuanceOffset 3, Hour 9 gives 12 Mod 12 = 0 and
                ' is labelled, while Hour 12 gives 15 and is not. Hour 0 is always labelled.
                AddAdvisoryLabel(labelLayer, theForecast, theAdvisory)
                lastPoint = theForecast.LatLon
            End If
        Next

        labelOverlay.Layers.Add(labelLayer)
        labelOverlay.Name = layerName
        Map.Overlays.Add(layerName, labelOverlay)
    End Sub

    ''' <summary>
    ''' Labels every (PlotInterval / 6)th past advisory position that ShowPreviousTrack draws. The
    ''' labels are built again on each call, so a change in the label setup shows at once.
    ''' </summary>
    Protected Sub ShowPreviousTrackLabels(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowPreviousTrackLabels
        Dim layerName As String = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_PreviousTrackLabels"
        ' Integer division by 6 with a floor of 1. PlotInterval 12 gives 2, so the 1st, 3rd and
        ' 5th past advisories are labelled; 5 gives 0, raised to 1, so every past advisory is
        ' labelled.
        Dim labelStep As Integer = Math.Max(AdvisoryLabelsWanted.PlotInterval \ 6, 1)
        Dim pastCount As Integer = 0
        Dim labelLayer As InMemoryFeatureLayer
        Dim labelOverlay As New LayerOverlay

        ' Removing the old overlay first makes each call a full rebuild, and when labels are off
        ' the overlay is simply gone.
        RemoveExistingMapLayer(layerName)
        If Not (MapDisplaySettings.DisplayForecastInfoLabels AndAlso AdvisoryLabelsWanted.LabelPastAdvisories) Then Return

        labelLayer = AdvisoryLabelLayer()
        For Each adv As Advisory In theAdvisory.Storm.Advisories
            ' Only advisories before the selected one in collection order are labelled. The loop
            ' stops at the selected advisory, or at the one whose ID appears in the selected
            ' alternate's "_<id>_ALT" ID.
            If adv.AdvisoryNumber = theAdvisory.AdvisoryNumber OrElse theAdvisory.AdvisoryID.Contains("_" & adv.AdvisoryID & "_ALT") Then Exit For
            ' Each past advisory is labelled at its first forecast point.
            If pastCount Mod labelStep = 0 Then AddAdvisoryLabel(labelLayer, adv.Forecasts(0), adv)
            pastCount += 1
        Next

        labelOverlay.Layers.Add(labelLayer)
        labelOverlay.Name = layerName
        Map.Overlays.Add(layerName, labelOverlay)
    End Sub

    ''' <summary>
    ''' Returns an empty layer with a "Label" column and a shared text style; AddAdvisoryLabel fills
    ''' it.
    ''' </summary>
    Private Function AdvisoryLabelLayer() As InMemoryFeatureLayer
        Dim labelLayer As New InMemoryFeatureLayer
        Dim labelStyle As TextStyle

        ' The column is declared between Open and Close before any feature is added, so the
        ' "Label" TextStyle has a column to read.
        labelLayer.Open()
        labelLayer.Columns.Add(New FeatureSourceColumn("Label"))
        labelLayer.Close()

        labelStyle = New TextStyle("Label", New GeoFont("Arial", 8, If(AdvisoryLabelsWanted.FontBold, DrawingFontStyles.Bold, DrawingFontStyles.Regular)), New GeoSolidBrush(GeoColor.SimpleColors.Black))
        If AdvisoryLabelsWanted.FcstLabelsMasked Then
            labelStyle.Mask = New AreaStyle(New GeoPen(GeoColor.SimpleColors.Black, 0.5F), New GeoSolidBrush(GeoColor.StandardColors.White))
            labelStyle.MaskMargin = 2
        End If
        labelStyle.YOffsetInPixel = 14
        ' Labels that would collide are dropped rather than drawn over each other.
        labelStyle.OverlappingRule = LabelOverlappingRule.NoOverlapping
        labelLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle = labelStyle
        labelLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
        Return labelLayer
    End Function

    ''' <summary>
    ''' The label parts are joined in the order of the label setup form.
    ''' </summary>
    Private Sub AddAdvisoryLabel(ByVal labelLayer As InMemoryFeatureLayer, ByVal theForecast As StormForecast, ByVal theAdvisory As Advisory)
        ' Date parts come from the forecast's local time.
        Dim labelTime As DateTime = theForecast.ForecastTimeLocal
        Dim labelText As String = ""
        ' The longitude is negated for the map's X coordinate, so a stored 80 is drawn at -80.
        Dim labelPoint As New Feature(New PointShape(-theForecast.LatLon.Lon, theForecast.LatLon.Lat))

        With AdvisoryLabelsWanted
            ' Each chosen part ends with a space. With only the advisory number and knots chosen,
            ' the text is "Advy# 12 100kt " before the trim below.
            If .TextAdvisoryNumber Then labelText &= "Advy# " & theAdvisory.AdvisoryNumber & " "
            If .TextDayOfWeek Then labelText &= labelTime.ToString("ddd ")
            If .TextDate Then labelText &= labelTime.ToString("MMM d ")
            If .TextTime Then labelText &= labelTime.ToString("h tt ")
            If .TextMaxWind Then labelText &= If(.SpeedsInMPH, theForecast.MaximumWindsMPH & "mph ", theForecast.MaximumWindsKts & "kt ")
            If .TextSSCat Then labelText &= "SSCat " & theForecast.Category & " "
            ' The pressure is known only at the advisory's own position.
            If .TextPressure AndAlso theForecast.Hour = 0 Then labelText &= theAdvisory.Pressure & "mb "
            If .TextFwdSpeed Then labelText &= "movg " & If(.SpeedsInMPH, theForecast.StormSpeedRounded & "mph ", theForecast.StormSpeedKTSRounded & "kt ")
        End With

        ' Trim removes the trailing space; with no parts chosen the label is an empty string.
        labelPoint.ColumnValues("Label") = labelText.Trim
        labelLayer.InternalFeatures.Add(labelPoint)
    End Sub

End Class
