' Draws a storm on the ThinkGeo desktop map in two ways. ShowStormLabel builds a map overlay for
' one storm, holding a translucent white box and the storm's name near its current position.
' ShowStormInfoBox builds a screen-anchored legend adornment that reports the selected forecast
' hour: time, position, wind and movement. The legend is either a single-line banner across the
' map or a multi-line box in a chosen corner. Both methods remove any earlier object with the same
' name before adding the new one, so each name maps to one overlay or adornment layer.
Imports System.Drawing.Drawing2D
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper, IDisposable

    Protected Sub ShowStormLabel(theAdvisory As Advisory) Implements IStormRenderHelper.ShowStormLabel

        ' The overlay name is keyed only on storm name, so calling this again for the same storm
        ' replaces its label rather than adding a second one.
        Dim Layername As String = theAdvisory.StormName + "_StormLabel"
        Dim LabelLayer As New InMemoryFeatureLayer()

        ' LayerOverlay to hold Label layer - and anything else we might want
        Dim overlay As New LayerOverlay()
        overlay.Name = Layername
        LabelLayer.IsVisible = True

        ' The StormName column must exist on the layer before a feature carrying a value for it is
        ' committed, and before the text style below reads it.
        LabelLayer.Open()
        LabelLayer.Columns.Add(New FeatureSourceColumn("StormName"))
        LabelLayer.Close()

        ' Railway1 takes its label text from the StormName column, and ApplyUntilZoomLevel
        ' stretches the zoom level 1 style through level 20 so the label shows at every zoom.
        LabelLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle = TextStyles.Railway1("StormName")
        LabelLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

        ' add labels to map
        Dim BoxRec As RectangleShape

        ' Create Rectangle around current location
        Dim labelFeature As New Feature(New PointShape(-theAdvisory.CurrentLocation.Lon - 2, theAdvisory.CurrentLocation.Lat - 2))

        ' The anchor point is the negated longitude minus 2 and the latitude minus 2. This agrees
        ' with the info box below, which prints longitudes up to 180 as west.
        labelFeature.ColumnValues("StormName") = theAdvisory.StormName.ToString()
        ' Half-width, in map units, by which each corner of the label's bounding box is pushed
        ' outward.
        Dim offset As Decimal = 0.5D

        ' The bounding box of a single point starts with all corners on that point. The next eight
        ' lines push the upper corners up, the lower corners down, the left corners left and the
        ' right corners right, each by offset.
        BoxRec = labelFeature.GetBoundingBox()
        BoxRec.UpperLeftPoint.Y += Convert.ToDouble(offset)
        BoxRec.UpperLeftPoint.X -= Convert.ToDouble(offset)
        BoxRec.UpperRightPoint.Y += Convert.ToDouble(offset)
        BoxRec.UpperRightPoint.X += Convert.ToDouble(offset)
        BoxRec.LowerRightPoint.Y -= Convert.ToDouble(offset)
        BoxRec.LowerRightPoint.X += Convert.ToDouble(offset)
        BoxRec.LowerLeftPoint.Y -= Convert.ToDouble(offset)
        BoxRec.LowerLeftPoint.X -= Convert.ToDouble(offset)

        Dim boxFeature As New Feature(BoxRec)

        Dim boxLayer As New InMemoryFeatureLayer()
        boxLayer.InternalFeatures.Add(boxFeature)

        boxLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = GeoColor.SimpleColors.White
        boxLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.SimpleColors.Black
        boxLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
        ' The box layer is added to the overlay before the label layer, so the label is drawn over
        ' the white box.
        boxLayer.Transparency = 80

        overlay.Layers.Add(boxLayer)

        LabelLayer.Open()

        ' Features are added through an edit transaction and only reach the in-memory layer on
        ' CommitTransaction, which needs the layer to be open.
        LabelLayer.EditTools.BeginTransaction()
        LabelLayer.EditTools.Add(labelFeature)
        ' call CommitTransaction to complete edit
        LabelLayer.EditTools.CommitTransaction()

        LabelLayer.Close()

        overlay.Layers.Add(LabelLayer)

        ' Clears any older map layer of the same name before the overlay is swapped in, so the
        ' older label does not stay on the map.
        RemoveExistingMapLayer(Layername)

        ' see if Event Layer already exists - if so, delete
        If Map.Overlays.Contains(Layername) Then
            Map.Overlays.Remove(Layername)
        End If

        Map.Overlays.Add(Layername, overlay)

    End Sub


    ''' <summary>
    ''' Records the advisory in _currentAdv and builds or reshows the adornment legend for the
    ''' advisory's current forecast hour. mapSets supplies the wanted box location, which is copied
    ''' into _mapSettings whenever the box is rebuilt.
    ''' </summary>
    Protected Sub ShowStormInfoBox(ByVal theAdvisory As Advisory, ByVal mapSets As MapSettings) Implements IStormRenderHelper.ShowStormInfoBox
        _currentAdv = theAdvisory
        ' The name combines storm, advisory number and forecast hour, so each hour gets its own
        ' adornment layer. Stepping to a new hour therefore builds a new layer unless one for that
        ' hour already exists.
        Dim InfoBoxLayerName As String = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_" & theAdvisory.CurrentHour & "_StormInfoBox"
        Dim tmpStr As String = String.Empty

        ' see if Info Box already exists and is visible
        If Map.AdornmentOverlay.Layers.Contains(InfoBoxLayerName) AndAlso Not (_mapSettings.StormInfoBoxLocation <> mapSets.StormInfoBoxLocation OrElse mapSets.StormInfoBoxLocation = MapSettings.InfoBoxLocation.UserSelected) Then
            ' Reuse path: the layer already exists, the stored location equals the requested one,
            ' and the location is not UserSelected. UserSelected is always rebuilt so that new X/Y
            ' offsets take effect.
            For Each la As AdornmentLayer In Map.AdornmentOverlay.Layers
                If la.Name = InfoBoxLayerName Then
                    ' set visiblity
                    la.IsVisible = True
                End If
            Next
        Else
            ' isTable switches between the one-line banner and the multi-line box. tableFont is
            ' used as the line height in both.
            Dim isTable = False
            Dim tableFont As Integer = 14

            ' The location is saved so the next call can tell whether the user moved the box.
            _mapSettings.StormInfoBoxLocation = mapSets.StormInfoBoxLocation

            Dim theLayer As New LegendAdornmentLayer()
            theLayer.Name = InfoBoxLayerName
            theLayer.BackgroundMask = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.White, GeoColor.SimpleColors.Black)

            '  ScreenPinpointLocation
            Select Case mapSets.StormInfoBoxLocation
                ' The pixel offsets are measured from the anchored corner. Left anchors shift
                ' right by 18, right anchors shift left by 10, lower anchors shift up by 10 and
                ' upper anchors shift down by 16.
                Case MapSettings.InfoBoxLocation.LowerLeft
                    theLayer.Location = AdornmentLocation.LowerLeft
                    theLayer.XOffsetInPixel = 18
                    theLayer.YOffsetInPixel = -10

                Case MapSettings.InfoBoxLocation.LowerRight
                    theLayer.Location = AdornmentLocation.LowerRight
                    theLayer.XOffsetInPixel = -10
                    theLayer.YOffsetInPixel = -10

                Case MapSettings.InfoBoxLocation.UpperLeft
                    theLayer.Location = AdornmentLocation.UpperLeft
                    theLayer.XOffsetInPixel = 18
                    theLayer.YOffsetInPixel = 16

                Case MapSettings.InfoBoxLocation.UpperRight
                    theLayer.Location = AdornmentLocation.UpperRight
                    theLayer.XOffsetInPixel = -10
                    theLayer.YOffsetInPixel = 16

                ' The banner is anchored upper right with no X offset, because its width is set to
                ' the full map width below.
                Case MapSettings.InfoBoxLocation.BannerAtTop
                    theLayer.Location = AdornmentLocation.UpperRight
                    theLayer.YOffsetInPixel = 16
                    isTable = True

                Case MapSettings.InfoBoxLocation.UserSelected
                    theLayer.Location = AdornmentLocation.UpperLeft
                    ' User-chosen positions are taken as raw pixel offsets from the upper-left
                    ' corner.
                    theLayer.XOffsetInPixel = mapSets.StormInfoBox_X
                    theLayer.YOffsetInPixel = mapSets.StormInfoBox_Y

                Case Else
                    theLayer.Location = AdornmentLocation.UpperRight
                    theLayer.XOffsetInPixel = -10
                    theLayer.YOffsetInPixel = 10
            End Select


            ' The displayed time is the advisory's local time plus CurrentHour hours. For example,
            ' 10 PM plus 24 gives 10 PM the next day.
            Dim forecastTime As DateTime = theAdvisory.DateTimeLocal
            forecastTime = forecastTime.AddHours(theAdvisory.CurrentHour)

            ' Converts to a 12-hour clock. Hour 13 gives "1" and hour 12 stays "12". Hour 0 gives
            ' "0", which the next line turns into "12". The AM/PM mark comes from the "tt" format
            ' later.
            Dim hour As String = CStr(IIf(forecastTime.Hour > 12, forecastTime.Hour - 12, forecastTime.Hour))

            If CDbl(hour) = 0 Then hour = "12"  '7-18-07

            Select Case isTable
                Case True
                    ' Banner height is 14 + 8 = 22 pixels, fitting one text line plus padding.
                    theLayer.Height = tableFont + 8  ' 1-12-16 (+6) ' vs 6 top and 2 bottom padding 
                    theLayer.Width = Map.Width

                    Dim header As String = theAdvisory.FullStormName.Trim + " "
                    header += forecastTime.DayOfWeek.ToString + " " + forecastTime.ToShortDateString() + " "

                    header += hour + " " + forecastTime.ToString("tt ") + _
                        TimeZoneAbbreviation(forecastTime) + " "

                    ' Latitude is printed unsigned with N when it is above 0; zero or negative
                    ' gets S. Longitude above 180 is shown as 360 minus its value with E, so 200
                    ' becomes 160 E. Otherwise the absolute value is shown with W, so 75 becomes
                    ' 75 W. Neither value is rounded here, unlike the box layout.
                    tmpStr = "Location " & Math.Abs(theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lat) & _
                        IIf(theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lat > 0, " N ", " S ") & " "
                    tmpStr += Math.Abs(If(theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lon > 180, 360 - theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lon, theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lon)) & _
                        IIf(theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lon > 180, " E", " W") & " "
                    header += tmpStr

                    tmpStr = "Max Sus. Wind "
                    ' The global setup flag picks mph or knots for display. The category after
                    ' "Cat" is always worked out from the knots value, whichever unit is shown.
                    If A_PublicSubs.CurrentSetupSettings.WindSpeedMPH Then
                        tmpStr += theAdvisory.Forecasts(theAdvisory.CurrentHour).MaximumWindsReport.ToString
                        tmpStr += " mph (Cat "
                    Else
                        tmpStr += theAdvisory.Forecasts(theAdvisory.CurrentHour).MaximumWindsReportKts.ToString()
                        tmpStr += " kts (Cat "
                    End If
                    ' The category returned from the knots is printed through its GetHashCode
                    ' value, which becomes the number shown after "Cat".
                    tmpStr += NHCProduct.GetStormCategoryFromKnots(theAdvisory.Forecasts(theAdvisory.CurrentHour).MaximumWindsReportKts).GetHashCode().ToString + ") "
                    header += tmpStr

                    tmpStr = "Movement "

                    ' Banner movement uses the advisory-level speed. The box layout further down
                    ' uses the per-forecast rounded speed instead.
                    If A_PublicSubs.CurrentSetupSettings.WindSpeedMPH Then
                        tmpStr += theAdvisory.AdvisorySpeedMPH.ToString
                        tmpStr += " mph "
                    Else
                        tmpStr += theAdvisory.AdvisorySpeed.ToString
                        tmpStr += " kts "
                    End If

                    tmpStr += theAdvisory.AdvisoryDirection


                    header += tmpStr

                    Dim line1 As LegendItem = New LegendItem()
                    ' The banner uses a fixed 9 pt bold font, not fontsize. ImageWidth 0 means the
                    ' legend item reserves no room for an image.
                    line1.TextStyle = New TextStyle(header, New GeoFont("Arial", 9, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.SimpleColors.Black))
                    line1.ImageJustificationMode = LegendImageJustificationMode.CenterTop
                    line1.Height = tableFont
                    line1.TextLeftPadding = 4 ' For table overlayout only 2-*-13
                    line1.TextTopPadding = 1
                    line1.TextBottomPadding = 1
                    line1.TopPadding = 0  ' tightens forecast compact
                    line1.BottomPadding = 0
                    line1.ImageWidth = 0
                    ' The banner holds only this one keyed item.
                    theLayer.LegendItems.Add("bo", line1)


                Case Else
                    Dim fontsize As Integer = 11
                    ' Base box size is 120 high. Width is 270 for names under 40 characters and
                    ' 320 otherwise. Medium screen fonts add 56 to the width and 32 to the height,
                    ' so a 45-character name ends up 376 x 152.
                    theLayer.Height = 120
                    Dim topPadAdjustment = 0
                    If theAdvisory.FullStormName.Trim.Length < 40 Then
                        theLayer.Width = 270  ' 1-21-16
                    Else
                        theLayer.Width = 320  ' 10-18-07
                    End If
                    If IsScreenFontMedium Then
                        theLayer.Width += 56
                        theLayer.Height += 32  ' 8-6-15 also effectively adds 16 of buffer ?
                        ' topPadAdjustment adds 4 pixels of top padding to each later line when
                        ' medium fonts are active.
                        topPadAdjustment = 4
                    End If

                    Dim line1 As LegendItem = New LegendItem()
                    line1.TextStyle = New TextStyle(theAdvisory.FullStormName & "  ", New GeoFont("Arial", fontsize, DrawingFontStyles.Italic), New GeoSolidBrush(GeoColor.SimpleColors.Black))
                    line1.ImageJustificationMode = LegendImageJustificationMode.CenterTop
                    line1.TextBottomPadding = 0
                    line1.BottomPadding = 0
                    line1.Height = tableFont
                    theLayer.LegendItems.Add(line1)

                    ' 3-14-08 adjust when to move line down
                    Dim line2 As LegendItem = New LegendItem()
                    '2-27-08 Line below moved down 6
                    tmpStr = forecastTime.ToString("MMMM ") & CStr(forecastTime.Day) & ", " & CStr(forecastTime.Year)
                    ' The advisory number appears on the date line only for the normal track.
                    ' Other tracks get their own line below instead.
                    If AlternateTrackSelection = AlternateTrack.Normal Then tmpStr += " - Advisory " & theAdvisory.AdvisoryNumber
                    line2.TextStyle = New TextStyle(tmpStr, New GeoFont("Arial", fontsize, DrawingFontStyles.Italic), New GeoSolidBrush(GeoColor.SimpleColors.Black))
                    line2.TextTopPadding = 10
                    line2.TextBottomPadding = 0
                    line2.BottomPadding = 0
                    line2.TopPadding = 0 + topPadAdjustment ' tightens bottom?
                    line2.Height = tableFont
                    line2.ImageJustificationMode = LegendImageJustificationMode.CenterTop ' 7-5-16 needed with other line feature change
                    theLayer.LegendItems.Add(line2)

                    ' Alternate tracks add a line with the track name, so the box grows by 20
                    ' pixels to hold it.
                    If AlternateTrackSelection <> AlternateTrack.Normal Then
                        theLayer.Height += 20
                        Dim line2a As LegendItem = New LegendItem()
                        tmpStr = "Advisory " & theAdvisory.AltTrackName
                        line2a.TextStyle = New TextStyle(tmpStr, New GeoFont("Arial", fontsize, DrawingFontStyles.Italic), New GeoSolidBrush(GeoColor.SimpleColors.Black))
                        line2a.TextTopPadding = 10
                        line2a.TextBottomPadding = 0
                        line2a.BottomPadding = 0
                        line2a.TopPadding = 4 + topPadAdjustment ' tightens bottom forecast compact
                        line2a.Height = tableFont
                        line2a.ImageJustificationMode = LegendImageJustificationMode.CenterTop ' 7-12-16
                        theLayer.LegendItems.Add(line2a)
                    End If

                    Dim line3 As LegendItem = New LegendItem()
                    line3.TextStyle = New TextStyle(hour & " " & forecastTime.ToString("tt ") & TimeZoneAbbreviation(forecastTime) & " " & forecastTime.DayOfWeek.ToString(), New GeoFont("Arial", fontsize, DrawingFontStyles.Italic), New GeoSolidBrush(GeoColor.SimpleColors.Black))
                    ' Text top paddings rise line by line (10, 16, 20, 24, 28), and each step
                    ' moves a later line further down within the fixed-height box.
                    line3.TextTopPadding = 16 ' 28 using orig fontsize=10, m.b. shifts down (2-27-08)
                    line3.TextBottomPadding = 0
                    line3.BottomPadding = 0
                    line3.TopPadding = 0 + topPadAdjustment ' tightens bottom
                    line3.Height = tableFont
                    line3.ImageJustificationMode = LegendImageJustificationMode.CenterTop
                    theLayer.LegendItems.Add(line3)

                    Dim line4 As LegendItem = New LegendItem()
                    ' Hour 0 is labelled as the current location. Other hours get a prefix such as
                    ' "24hr ".
                    If (theAdvisory.CurrentHour = 0) Then
                        tmpStr = "Current Location "
                    Else
                        tmpStr = theAdvisory.CurrentHour.ToString() & "hr "
                    End If
                    ' Latitude is formatted to one decimal. Longitude follows the same E/W rule as
                    ' the banner but is rounded to one decimal.
                    tmpStr &= Math.Abs(theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lat).ToString("0.0") & _
                        IIf(theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lat > 0, " N ", " S ")
                    If theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lon > 180 Then
                        tmpStr += Math.Round(Math.Abs(360 - theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lon), 1) & " E   "
                    Else
                        tmpStr += Math.Round(Math.Abs(theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lon), 1) & " W   "
                    End If
                    line4.TextStyle = New TextStyle(tmpStr, New GeoFont("Arial", fontsize, DrawingFontStyles.Italic), New GeoSolidBrush(GeoColor.SimpleColors.Black))
                    line4.TextTopPadding = 20
                    line4.TextBottomPadding = 0
                    line4.BottomPadding = 0
                    line4.TopPadding = 0 + topPadAdjustment ' tightens bottom
                    line4.Height = tableFont
                    line4.ImageJustificationMode = LegendImageJustificationMode.CenterTop
                    theLayer.LegendItems.Add(line4)

                    Dim line5 As LegendItem = New LegendItem()
                    tmpStr = "Max Sustained Wind "
                    If A_PublicSubs.CurrentSetupSettings.WindSpeedMPH Then
                        tmpStr += theAdvisory.Forecasts(theAdvisory.CurrentHour).MaximumWindsReport.ToString
                        tmpStr += " mph (Cat "
                    Else
                        tmpStr += theAdvisory.Forecasts(theAdvisory.CurrentHour).MaximumWindsReportKts.ToString()
                        tmpStr += " kts (Cat "
                    End If
                    tmpStr += NHCProduct.GetStormCategoryFromKnots(theAdvisory.Forecasts(theAdvisory.CurrentHour).MaximumWindsReportKts).GetHashCode().ToString + ") "
                    line5.TextStyle = New TextStyle(tmpStr, New GeoFont("Arial", fontsize, DrawingFontStyles.Italic), New GeoSolidBrush(GeoColor.SimpleColors.Black))
                    line5.TextTopPadding = 24
                    line5.TextBottomPadding = 0
                    line5.BottomPadding = 0
                    line5.TopPadding = 0 + topPadAdjustment ' tightens bottom
                    line5.Height = tableFont
                    line5.ImageJustificationMode = LegendImageJustificationMode.CenterTop
                    theLayer.LegendItems.Add(line5)

                    Dim line6 As LegendItem = New LegendItem()
                    tmpStr = "Current Movement "
                    ' Movement speed comes from the selected forecast's rounded speed in the
                    ' chosen unit, while the direction always comes from the advisory.
                    If A_PublicSubs.CurrentSetupSettings.WindSpeedMPH Then
                        tmpStr += theAdvisory.Forecasts(theAdvisory.CurrentHour).StormSpeedRounded.ToString()
                        tmpStr += " mph "
                    Else
                        tmpStr += theAdvisory.Forecasts(theAdvisory.CurrentHour).StormSpeedKTSRounded.ToString()
                        tmpStr += " kts "
                    End If
                    tmpStr += theAdvisory.AdvisoryDirection
                    line6.TextStyle = New TextStyle(tmpStr, New GeoFont("Arial", fontsize, DrawingFontStyles.Italic), New GeoSolidBrush(GeoColor.SimpleColors.Black))
                    line6.TextTopPadding = 28
                    line6.TextBottomPadding = 0
                    line6.BottomPadding = 0
                    line6.TopPadding = 0 + topPadAdjustment ' tightens bottom
                    line6.Height = tableFont
                    line6.ImageJustificationMode = LegendImageJustificationMode.CenterTop
                    theLayer.LegendItems.Add(line6)
            End Select
            ' Any layer with the same name is removed before the new one is added, so only one
            ' adornment per storm, advisory and hour is kept.
            If Map.AdornmentOverlay.Layers.Contains(InfoBoxLayerName) Then Map.AdornmentOverlay.Layers.Remove(InfoBoxLayerName)
            Map.AdornmentOverlay.Layers.Add(InfoBoxLayerName, theLayer)

        End If


    End Sub

End Class 'Class mapDraw_ThinkGeoV6
