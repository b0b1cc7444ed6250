' Builds the white, top-centred legend panels that explain what the storm map is showing. There is
' a summary of one advisory hour, a rainfall forecast key, and keys for river gages, watches and
' warnings, forecast-position features and the wind decay envelope. Each routine creates its own
' LegendAdornmentLayer and fills it with text built from advisory or settings data, or with a key
' image from the LegendImages folder under the application data directory, or both. Its vertical
' position comes from LegendOffset, looked up by the panel's name. The finished panel then
' replaces any layer of the same name on the map's adornment overlay. Some routines return early
' and leave the overlay untouched when there is nothing to describe.
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper, IDisposable

#Region " Public Properties "

#End Region




#Region " Private Subroutines to Draw Legend Items "

    ''' <summary>
    ''' Builds two text lines for the advisory's current forecast hour. The bold headline gives the
    ''' storm name, the local date and 12-hour time, the forecast hour when past zero, and the
    ''' advisory number or alternate track name. The second line gives centre position, maximum
    ''' winds with category, and movement.
    ''' </summary>
    Private Sub LegendItem_StormInfo(ByVal theAdvisory As Advisory)

        ' The name joins storm name, advisory number and hour. Redrawing the same advisory hour
        ' replaces its panel, while panels for other hours or advisories keep their own names and
        ' are not removed here.
        Dim layerName As String = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_" & theAdvisory.CurrentHour & "_StormInfoLegend"

        ' Create a new legend adornment layer
        Dim legendAdornmentLayer As New ThinkGeo.MapSuite.Core.LegendAdornmentLayer()
        legendAdornmentLayer.Name = layerName
        legendAdornmentLayer.BackgroundMask = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.White, GeoColor.SimpleColors.White)
        legendAdornmentLayer.Location = AdornmentLocation.UpperCenter
        legendAdornmentLayer.YOffsetInPixel = LegendOffset(layerName)
        ' Add a legend item to this legend adornment layer
        legendAdornmentLayer.Height = 0
        Dim lineHeight As Integer = 14

        Dim itemText As String = String.Empty
        ' Height is zeroed and then set to one and a half line heights plus 4 pixels; with a
        ' 14-pixel line height that is 25. The local lineHeight below sets only each item's
        ' height.
        legendAdornmentLayer.Height += (_lineHeight * 1.5) + 4
        Dim dt As Date = theAdvisory.DateTimeLocal
        ' Starts from the advisory's local time and moves forward by the forecast hour, so hour 12
        ' of an 8 PM advisory is shown as 8 AM the next day.
        dt = dt.AddHours(theAdvisory.CurrentHour)
        ' This turns the 24-hour clock into a 12-hour one. For example, 15 becomes 3, 12 stays 12,
        ' and 0 stays 0 until the next line.
        Dim pHour As String = IIf(dt.Hour > 12, dt.Hour - 12, dt.Hour)
        If CDbl(pHour) = 0 Then pHour = "12"
        Dim pdText As String = theAdvisory.FullStormName.Trim & "  -  "
        pdText &= dt.ToLongDateString() & "  "
        ' The "tt" format adds the AM/PM marker, so midnight reads 12 AM and 15:00 reads 3 PM,
        ' followed by the zone abbreviation for that same shifted time.
        pdText &= pHour & " " & dt.ToString("tt ") & TimeZoneAbbreviation(dt)
        ' Hour 0 means the advisory's own time, so the forecast-hour note is added only for later
        ' hours.
        If theAdvisory.CurrentHour > 0 Then
            pdText &= " (Fcst Hr " & theAdvisory.CurrentHour.ToString
            pdText &= ")"
        End If
        pdText &= "   Advisory #"
        ' Any alternate track selection shows the alternate track's name in place of the advisory
        ' number.
        If AlternateTrackSelection = AlternateTrack.Normal Then
            pdText &= theAdvisory.AdvisoryNumber
        Else
            pdText &= theAdvisory.AltTrackName
        End If
        Dim legendItemHeadline = New LegendItem()
        legendItemHeadline.TextStyle = New TextStyle(pdText, New GeoFont("Arial", 11, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.SimpleColors.Black))
        legendItemHeadline.ImageJustificationMode = LegendImageJustificationMode.ImageRightOfText
        legendItemHeadline.Height = lineHeight
        legendItemHeadline.TextLeftPadding = 0
        legendItemHeadline.TextTopPadding = 4
        legendItemHeadline.TextBottomPadding = 1
        legendItemHeadline.TopPadding = 0
        legendItemHeadline.BottomPadding = 0
        legendItemHeadline.LeftPadding = 8
        legendAdornmentLayer.LegendItems.Add(legendItemHeadline)

        'JULY 2012 use decimals not 3 positions + W

        'center location
        itemText = "Center Location: " & Math.Round(Math.Abs(theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lat), 1) & _
            IIf(theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lat > 0, " N ", " S ") & " "

        ' Latitude has already been rounded to one decimal and labelled N when positive, S
        ' otherwise, so exactly 0 shows S. Longitudes over 180 are treated as 0–360 degrees and
        ' shown East as 360 minus the value, e.g. 200 becomes 160 E. Any other value is shown as
        ' its absolute value West, so -80.27 prints 80.3 W.
        If theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lon > 180 Then ' convert 3-4 digit longitude
            itemText &= Math.Round(Math.Abs(360 - theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lon), 1) & " E   "
        Else
            itemText &= Math.Round(Math.Abs(theAdvisory.Forecasts(theAdvisory.CurrentHour).LatLon.Lon), 1) & " W   "
        End If

        'max winds
        itemText &= "Maximum Sustained Winds: "
        ' The setup's speed unit chooses both the wind figure here and the movement speed below.
        If A_PublicSubs.CurrentSetupSettings.WindSpeedMPH Then
            itemText &= theAdvisory.Forecasts(theAdvisory.CurrentHour).MaximumWindsReport.ToString
            itemText &= " mph (Cat "

        Else
            itemText &= theAdvisory.Forecasts(theAdvisory.CurrentHour).MaximumWindsReportKts.ToString
            itemText &= " kts (Cat "
        End If
        ' The category is always taken from the knots value, whatever unit is shown. GetHashCode
        ' on the returned enum gives its underlying number, which is printed inside "(Cat n)".
        itemText &= NHCProduct.GetStormCategoryFromKnots(theAdvisory.Forecasts(theAdvisory.CurrentHour).MaximumWindsReportKts).GetHashCode.ToString & ") "

        'movement speed and direction
        itemText &= "Movement: "
        If A_PublicSubs.CurrentSetupSettings.WindSpeedMPH Then
            itemText &= theAdvisory.Forecasts(theAdvisory.CurrentHour).StormSpeedRounded.ToString
            itemText &= " mph "
        Else
            itemText &= theAdvisory.Forecasts(theAdvisory.CurrentHour).StormSpeedKTSRounded.ToString
            itemText &= " kts "
        End If

        ' The direction text is appended unchanged after the speed and unit.
        itemText &= theAdvisory.AdvisoryDirection

        legendItemHeadline = New LegendItem()
        legendItemHeadline.TextStyle = New TextStyle(itemText, New GeoFont("Arial", 9, DrawingFontStyles.Regular), New GeoSolidBrush(GeoColor.SimpleColors.Black))
        legendItemHeadline.ImageJustificationMode = LegendImageJustificationMode.ImageRightOfText
        legendItemHeadline.Height = lineHeight
        legendItemHeadline.TextLeftPadding = 0
        legendItemHeadline.TextTopPadding = 8
        legendItemHeadline.TextBottomPadding = 1
        legendItemHeadline.TopPadding = 0
        legendItemHeadline.BottomPadding = 0
        legendItemHeadline.LeftPadding = 8
        ' This second item is added under the key "stormInfo", unlike the headline, which is added
        ' without a key.
        legendAdornmentLayer.LegendItems.Add("stormInfo", legendItemHeadline)

        ' Add the legend adornment layer to the map
        legendAdornmentLayer.Width = Map.Width
        ' Removing any layer with the same name before adding keeps a single panel per name, so
        ' repeated draws replace the panel instead of stacking copies.
        If Map.AdornmentOverlay.Layers.Contains(legendAdornmentLayer.Name) Then
            Map.AdornmentOverlay.Layers.Remove(legendAdornmentLayer.Name)
        End If
        Map.AdornmentOverlay.Layers.Add(legendAdornmentLayer.Name, legendAdornmentLayer)
    End Sub

    ''' <summary>
    ''' Draws the rain key: a bold line naming the 24-hour forecast period for the chosen day, then
    ''' the precipitation colour key image.
    ''' </summary>
    Private Sub LegendItem_Rain(ByVal theRain As Rain, ByVal day As NHCProduct.RainDay)

        ' Without a rain object no panel is built, and any rain panel already on the overlay stays
        ' as it is.
        If theRain Is Nothing Then Return

        ' One fixed name serves all three days, so drawing another day replaces the previous day's
        ' panel.
        Dim layerName As String = "_RainLegend"

        ' Create a new legend adornment layer
        Dim legendAdornmentLayer As New ThinkGeo.MapSuite.Core.LegendAdornmentLayer()
        legendAdornmentLayer.Name = layerName
        legendAdornmentLayer.BackgroundMask = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.White, GeoColor.SimpleColors.White)
        legendAdornmentLayer.Location = AdornmentLocation.UpperCenter
        legendAdornmentLayer.YOffsetInPixel = LegendOffset(layerName)
        legendAdornmentLayer.Height = _lineHeight * 2

        Dim itemText As String = "Quantitative Precipitation Forecast for the 24-hour period beginning "
        ' Dates are converted to local time before formatting. A day value outside these three
        ' cases leaves the text with no date, only the prefix, zone and units.
        Select Case day
            Case NHCProduct.RainDay.Day_1
                itemText &= theRain.RainDate_Day1.ToLocalTime.ToShortDateString & " " & theRain.RainDate_Day1.ToLocalTime.ToShortTimeString
            Case NHCProduct.RainDay.Day_2
                itemText &= theRain.RainDate_Day2.ToLocalTime.ToShortDateString & " " & theRain.RainDate_Day1.ToLocalTime.ToShortTimeString
            Case NHCProduct.RainDay.Day_3
                itemText &= theRain.RainDate_Day3.ToLocalTime.ToShortDateString & " " & theRain.RainDate_Day1.ToLocalTime.ToShortTimeString
        End Select
        ' The zone abbreviation is taken for the current moment rather than for the rain period's
        ' date.
        itemText &= " " & TimeZoneAbbreviation(Now)

        itemText &= " (inches)"
        ' When no rain data exists, the whole sentence, date and units included, is replaced by a
        ' notice. The key image below is still added.
        If theRain.RainDataExists = False Then itemText = "No current rain data exists"

        Dim legendItemHeadline = New LegendItem()
        legendItemHeadline.TextStyle = New TextStyle(itemText, New GeoFont("Arial", 9, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.SimpleColors.Black))
        legendItemHeadline.ImageJustificationMode = LegendImageJustificationMode.ImageRightOfText
        legendItemHeadline.Height = 14
        legendItemHeadline.TextLeftPadding = 0
        legendItemHeadline.TextTopPadding = 4
        legendItemHeadline.TextBottomPadding = 1
        legendItemHeadline.TopPadding = 0
        legendItemHeadline.BottomPadding = 0
        legendItemHeadline.LeftPadding = 7

        legendAdornmentLayer.LegendItems.Add(legendItemHeadline)

        ' Add another legend item to the legend adornment layer
        Dim legendItem = New LegendItem()
        legendItem.ImageStyle = New PointStyle(New GeoImage(Folders.HurrevacAppDataDirectory & "\LegendImages\Legend-RainQPF.png"))
        legendItem.ImageJustificationMode = LegendImageJustificationMode.ImageLeftOfText
        ' The large left padding pushes the key image toward the middle of the full-width panel.
        legendItem.ImageLeftPadding = 350
        legendItem.ImageTopPadding = 8
        legendAdornmentLayer.LegendItems.Add(legendItem)

        ' Add the legend adornment layer to the map
        legendAdornmentLayer.Width = Map.Width
        legendAdornmentLayer.IsVisible = True
        If Map.AdornmentOverlay.Layers.Contains(legendAdornmentLayer.Name) Then
            Map.AdornmentOverlay.Layers.Remove(legendAdornmentLayer.Name)
        End If
        Map.AdornmentOverlay.Layers.Add(legendAdornmentLayer.Name, legendAdornmentLayer)

    End Sub


    Private Sub LegendItem_RiverGages()
        Dim layerName As String = "_RiverGagesLegend"

        ' Create a new legend adornment layer
        Dim legendAdornmentLayer As New ThinkGeo.MapSuite.Core.LegendAdornmentLayer()
        legendAdornmentLayer.Name = layerName
        legendAdornmentLayer.BackgroundMask = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.White, GeoColor.SimpleColors.White)
        legendAdornmentLayer.Location = AdornmentLocation.UpperCenter
        legendAdornmentLayer.YOffsetInPixel = LegendOffset(layerName)
        ' This panel holds only a key image and no text, so one line height plus 4 pixels is
        ' enough.
        legendAdornmentLayer.Height = _lineHeight + 4

        ' Add a legend item to this legend adornment layer
        Dim legendItem = New LegendItem()
        legendItem.ImageStyle = New PointStyle(New GeoImage(Folders.HurrevacAppDataDirectory & "\LegendImages\Legend-RiverGages.png"))
        legendItem.ImageJustificationMode = LegendImageJustificationMode.ImageLeftOfText
        legendItem.ImageLeftPadding = 345
        legendItem.ImageTopPadding = 4
        legendItem.ImageBottomPadding = 0
        legendItem.BottomPadding = 0
        legendAdornmentLayer.LegendItems.Add(legendItem)

        ' Add the legend adornment layer to the map
        legendAdornmentLayer.Width = Map.Width
        legendAdornmentLayer.IsVisible = True
        If Map.AdornmentOverlay.Layers.Contains(legendAdornmentLayer.Name) Then
            Map.AdornmentOverlay.Layers.Remove(legendAdornmentLayer.Name)
        End If
        Map.AdornmentOverlay.Layers.Add(legendAdornmentLayer.Name, legendAdornmentLayer)

    End Sub

    Private Sub LegendItem_WatchWarn()
        Dim layerName As String = "_WatchWarnLegend"

        ' Create a new legend adornment layer
        Dim legendAdornmentLayer As New ThinkGeo.MapSuite.Core.LegendAdornmentLayer()
        legendAdornmentLayer.Name = layerName
        legendAdornmentLayer.BackgroundMask = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.White, GeoColor.SimpleColors.White)
        legendAdornmentLayer.Location = AdornmentLocation.UpperCenter
        legendAdornmentLayer.YOffsetInPixel = LegendOffset(layerName)
        ' Like the river gage panel, this holds a single image, so the height is one line height
        ' plus 4 pixels.
        legendAdornmentLayer.Height = _lineHeight + 4



        ' Add a legend item to this legend adornment layer
        Dim legendItem = New LegendItem()
        legendItem.ImageStyle = New PointStyle(New GeoImage(Folders.HurrevacAppDataDirectory & "\LegendImages\Legend-Warnings.png"))
        legendItem.ImageJustificationMode = LegendImageJustificationMode.ImageLeftOfText
        legendItem.ImageLeftPadding = 306
        legendItem.ImageTopPadding = 4
        legendItem.ImageBottomPadding = 0
        legendItem.BottomPadding = 0
        legendAdornmentLayer.LegendItems.Add(legendItem)

        ' Add the legend adornment layer to the map
        legendAdornmentLayer.Width = Map.Width
        legendAdornmentLayer.IsVisible = True
        If Map.AdornmentOverlay.Layers.Contains(legendAdornmentLayer.Name) Then
            Map.AdornmentOverlay.Layers.Remove(legendAdornmentLayer.Name)
        End If
        Map.AdornmentOverlay.Layers.Add(legendAdornmentLayer.Name, legendAdornmentLayer)


    End Sub

    ''' <summary>
    ''' Draws one forecast-position key image chosen from the current wind ring, wind swath and
    ''' error cone display settings. Nothing is drawn when no storm is selected or when none of
    ''' those features is on.
    ''' </summary>
    Private Sub LegendItem_StormFeatures()
        Dim layerName As String = "_StormFeaturesLegend"
        Dim _selectedStorms As Integer
        ' The value is 0 when either the active or the archive list has a selected storm and 1
        ' when neither has one. The next check treats the Integer as a Boolean, so 1 returns
        ' before any layer is built.
        If activeStorms.SelectedStorm IsNot Nothing OrElse archiveStorms.SelectedStorm IsNot Nothing Then _selectedStorms = 0 Else _selectedStorms = 1

        If _selectedStorms Then Return

        ' Create a new legend adornment layer
        Dim legendAdornmentLayer As New ThinkGeo.MapSuite.Core.LegendAdornmentLayer()
        legendAdornmentLayer.Name = layerName
        legendAdornmentLayer.BackgroundMask = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.White, GeoColor.SimpleColors.White)
        legendAdornmentLayer.Location = AdornmentLocation.UpperCenter
        legendAdornmentLayer.YOffsetInPixel = LegendOffset(layerName)
        legendAdornmentLayer.Height = _lineHeight + 12 'legend height


        ' Add a legend item to this legend adornment layer
        Dim legendItem = New LegendItem()
        legendItem.ImageJustificationMode = LegendImageJustificationMode.ImageLeftOfText
        legendItem.ImageLeftPadding = 300
        legendItem.ImageTopPadding = 7

        legendItem.ImageBottomPadding = 0
        legendItem.BottomPadding = 0
        ' Select Case True takes the first case that holds, so order decides the image. Rings with
        ' cone wins even when the swath is also on. Rings with swath comes next, then rings alone.
        ' Swath with cone but no rings falls to the swath case.
        Select Case True
            Case True = (MapDisplaySettings.DisplayWindRings AndAlso MapDisplaySettings.DisplayErrorCone)
                legendItem.ImageStyle = New PointStyle(New GeoImage(Folders.HurrevacAppDataDirectory & "\LegendImages\Legend-ForecastPositions1.png"))
                legendItem.ImageLeftPadding = 300
            Case True = (MapDisplaySettings.DisplayWindRings AndAlso MapDisplaySettings.DisplayWindSwath)
                legendItem.ImageStyle = New PointStyle(New GeoImage(Folders.HurrevacAppDataDirectory & "\LegendImages\Legend-ForecastPositions3.png"))
                legendItem.ImageLeftPadding = 270
            Case True = MapDisplaySettings.DisplayWindRings
                legendItem.ImageStyle = New PointStyle(New GeoImage(Folders.HurrevacAppDataDirectory & "\LegendImages\Legend-ForecastPositions4.png"))
                legendItem.ImageLeftPadding = 170
                ' The rings-only image uses a smaller top padding than the default of 7 set above.
                legendItem.ImageTopPadding = 4
            Case True = MapDisplaySettings.DisplayWindSwath
                legendItem.ImageStyle = New PointStyle(New GeoImage(Folders.HurrevacAppDataDirectory & "\LegendImages\Legend-ForecastPositions5.png"))
                legendItem.ImageLeftPadding = 192
            Case True = MapDisplaySettings.DisplayErrorCone
                legendItem.ImageStyle = New PointStyle(New GeoImage(Folders.HurrevacAppDataDirectory & "\LegendImages\Legend-ForecastPositions2.png"))
                legendItem.ImageLeftPadding = 192
            Case Else
                ' With no feature shown, the method returns before the replace step, so an earlier
                ' panel of this name is neither removed nor updated.
                Return
        End Select

        legendAdornmentLayer.LegendItems.Add(legendItem)

        ' Add the legend adornment layer to the map
        legendAdornmentLayer.Width = Map.Width
        legendAdornmentLayer.IsVisible = True
        If Map.AdornmentOverlay.Layers.Contains(legendAdornmentLayer.Name) Then
            Map.AdornmentOverlay.Layers.Remove(legendAdornmentLayer.Name)
        End If
        Map.AdornmentOverlay.Layers.Add(legendAdornmentLayer.Name, legendAdornmentLayer)


    End Sub

    ''' <summary>
    ''' Draws the wind decay panel: a heading with the chosen envelope's area, wind speed and
    ''' forward speed, and the category key image.
    ''' </summary>
    Private Sub LegendItem_WindDecay()
        Dim layerName As String = "_WindDecayLegend"

        ' The panel belongs to the decay graphic, so it is built only while DoWindDecayGraphic has
        ' shapes on the map.
        If Not OtherDisplayedItems.MEOWs Then Return

        ' Create a new legend adornment layer
        Dim legendAdornmentLayer As New ThinkGeo.MapSuite.Core.LegendAdornmentLayer()
        legendAdornmentLayer.Name = layerName
        legendAdornmentLayer.BackgroundMask = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.White, GeoColor.SimpleColors.White)
        legendAdornmentLayer.Location = AdornmentLocation.UpperCenter
        legendAdornmentLayer.YOffsetInPixel = LegendOffset(layerName)
        ' Two line heights, as LegendOffset counts this panel: the heading and the key image.
        legendAdornmentLayer.Height = _lineHeight * 2

        ' The heading names the approach and the MEOW chosen in MEOWChooseForm, in knots and mph.
        Dim itemText As String = "Decay Model Maximum Envelope Of Wind- " & CurrentMEOWAreaText & "    Max Wind " & CurrentMEOWWindSpeed & "kt (" & CInt(CurrentMEOWWindSpeed * 1.1508) & "mph)  Forward Speed " & CurrentMEOWFwdSpeed & "kt (" & CInt(CurrentMEOWFwdSpeed * 1.1508) & "mph)"

        ' Speeds are held in knots; multiplying by 1.1508 gives mph, and CInt rounds to a whole
        ' number, so 100 kt prints (115mph).
        Dim legendItemHeadline = New LegendItem()
        legendItemHeadline.TextStyle = New TextStyle(itemText, New GeoFont("Arial", 9, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.SimpleColors.Black))
        legendItemHeadline.ImageJustificationMode = LegendImageJustificationMode.ImageRightOfText
        legendItemHeadline.Height = 14
        legendItemHeadline.TextLeftPadding = 0
        legendItemHeadline.TextTopPadding = 4
        legendItemHeadline.TextBottomPadding = 1
        legendItemHeadline.TopPadding = 0
        legendItemHeadline.BottomPadding = 0
        legendItemHeadline.LeftPadding = 7
        legendAdornmentLayer.LegendItems.Add(legendItemHeadline)

        ' The key image shows the six decay categories (>34 kt to >110 kt) in the graphic's colours.
        Dim legendItem = New LegendItem()
        legendItem.ImageStyle = New PointStyle(New GeoImage(Folders.HurrevacAppDataDirectory & "\LegendImages\Legend-WindDecay.png"))
        legendItem.ImageJustificationMode = LegendImageJustificationMode.ImageLeftOfText
        ' Uses the same image padding as the rain key, so both keys sit at the same horizontal
        ' position.
        legendItem.ImageLeftPadding = 350
        legendItem.ImageTopPadding = 8
        legendAdornmentLayer.LegendItems.Add(legendItem)

        ' Add the legend adornment layer to the map
        legendAdornmentLayer.Width = Map.Width
        legendAdornmentLayer.IsVisible = True
        ' Same replace-by-name step as the other panels: one wind decay panel at a time.
        If Map.AdornmentOverlay.Layers.Contains(legendAdornmentLayer.Name) Then
            Map.AdornmentOverlay.Layers.Remove(legendAdornmentLayer.Name)
        End If
        Map.AdornmentOverlay.Layers.Add(legendAdornmentLayer.Name, legendAdornmentLayer)
    End Sub
#End Region

End Class
