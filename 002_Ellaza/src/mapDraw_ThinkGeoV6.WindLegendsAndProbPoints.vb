' Builds two bottom-centre legend layers for the map, one for wind-probability shading and one for
' sustained wind speeds, and pads a set of wind-probability grid points with a ring of zero-valued
' points. Each legend is placed above the other legends already on the map, using the offset that
' LegendOffset works out from every other named legend layer that is currently visible. A legend
' that is rebuilt replaces any older layer with the same name in Map.AdornmentOverlay.
' AddSurroundingWindProbPoints turns each point into "X;Y" text and back, using
' ChangePointDataToString and ChangeStringDataToPointShape, so that it can tell whether a padding
' point is already in the data.
Imports ThinkGeo.MapSuite.Core
Imports Ellaza.NHCProduct

Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper

    Implements IDisposable
    ''' <summary>
    ''' Builds the wind-probability legend as two or three text and image items. The title line
    ''' depends on WindProbabilitiesDisplayed. A second line giving the 5-day time window is added
    ''' only when _showWindProbsHasData is set. The last item is the colour-key image.
    ''' </summary>
    Private Sub LegendItem_WindProbs()

        Dim strName As String = "_WindProbsLegend"
        Dim legend As New ThinkGeo.MapSuite.Core.LegendAdornmentLayer
        legend.Name = strName
        legend.BackgroundMask = ThinkGeo.MapSuite.Core.AreaStyles.CreateSimpleAreaStyle(ThinkGeo.MapSuite.Core.GeoColor.SimpleColors.White, ThinkGeo.MapSuite.Core.GeoColor.SimpleColors.White)
        legend.Location = AdornmentLocation.LowerCenter
        legend.YOffsetInPixel = LegendOffset(strName)
        legend.Height = _lineHeight * 2

        Dim windProbLegend As New ThinkGeo.MapSuite.Core.LegendItem
        Dim overLayText As String = "Probability of"
        Select Case WindProbabilitiesDisplayed
            Case WindStrenghKts.TropicalStorm
                overLayText &= " tropical storm force surface winds (1-minute average >= 34kt/39mph"
            Case WindStrenghKts.StrongTropicalStorm
                overLayText &= " strong tropical storm force surface winds (1-minute average >= 50kt/58mph"
            Case WindStrenghKts.Hurricane
                overLayText &= " hurricane force surface winds (1-minute average >= 64kt/74mph"
        End Select
        overLayText &= ") from all tropical cyclones"
        If Not _showWindProbsHasData Then
            overLayText = "No current wind probabilities data"
        End If

        windProbLegend.TextStyle = New ThinkGeo.MapSuite.Core.TextStyle(overLayText, New ThinkGeo.MapSuite.Core.GeoFont("Arial", 9, ThinkGeo.MapSuite.Core.DrawingFontStyles.Italic), New ThinkGeo.MapSuite.Core.GeoSolidBrush(ThinkGeo.MapSuite.Core.GeoColor.SimpleColors.Black))

        windProbLegend.ImageJustificationMode = LegendImageJustificationMode.LeftJustified
        windProbLegend.Height = 14
        windProbLegend.TextLeftPadding = 0
        windProbLegend.TextTopPadding = 4
        windProbLegend.TextBottomPadding = 1
        windProbLegend.TopPadding = 0
        windProbLegend.BottomPadding = 0
        windProbLegend.LeftPadding = 7

        legend.LegendItems.Add(windProbLegend)

        ' The window start and end times come from the live LastWindProbabilities setting when
        ' _currentWindProbs is set. Otherwise they come from the archived date values.
        If _showWindProbsHasData Then
            legend.Height = _lineHeight * 3

            overLayText = "for the 120 hours (5 days) from "
            If _currentWindProbs Then
                ' Removing ":00 " shortens a whole-hour time, so a short time such as "2:00 PM"
                ' becomes "2PM". The time-zone abbreviation is taken for Now, not for the product
                ' time itself.
                overLayText &= A_PublicSubs.CurrentSetupSettings.LastWindProbabilities.ToLocalTime.ToShortTimeString.Replace(":00 ", String.Empty) & " " & TimeZoneAbbreviation(Now) & " " & mod_Miscellaneous.DayOfTheWeek(A_PublicSubs.CurrentSetupSettings.LastWindProbabilities.ToLocalTime.DayOfWeek) & " " & A_PublicSubs.CurrentSetupSettings.LastWindProbabilities.ToLocalTime.ToShortDateString
            Else
                overLayText &= WindProbabilitiesDate.Replace(":00 ", String.Empty)
            End If
            overLayText &= " to "
            If _currentWindProbs Then
                ' The end of the window is the start plus 5 days, to match the 120 hours in the
                ' text.
                overLayText &= A_PublicSubs.CurrentSetupSettings.LastWindProbabilities.AddDays(5).ToLocalTime.ToShortTimeString.Replace(":00 ", String.Empty) & " " & TimeZoneAbbreviation(Now) & " " & mod_Miscellaneous.DayOfTheWeek(A_PublicSubs.CurrentSetupSettings.LastWindProbabilities.AddDays(5).ToLocalTime.DayOfWeek) & " " & A_PublicSubs.CurrentSetupSettings.LastWindProbabilities.AddDays(5).ToLocalTime.ToShortDateString
            Else
                overLayText &= _archiveWindProbsFileDate.AddDays(5).ToLocalTime.ToShortTimeString.Replace(":00 ", String.Empty) & " " & TimeZoneAbbreviation(Now) & " " & mod_Miscellaneous.DayOfTheWeek(WindProbabilitiesDateAsDate.AddDays(5).ToLocalTime.DayOfWeek) & " " & WindProbabilitiesDateAsDate.AddDays(5).ToLocalTime.ToShortDateString
            End If

            ' A new LegendItem is needed here because the first item has already been added to the
            ' legend.
            windProbLegend = New ThinkGeo.MapSuite.Core.LegendItem
            windProbLegend.TextStyle = New ThinkGeo.MapSuite.Core.TextStyle(overLayText, New ThinkGeo.MapSuite.Core.GeoFont("Arial", 9, ThinkGeo.MapSuite.Core.DrawingFontStyles.Italic), New ThinkGeo.MapSuite.Core.GeoSolidBrush(ThinkGeo.MapSuite.Core.GeoColor.SimpleColors.Black))

            windProbLegend.ImageJustificationMode = LegendImageJustificationMode.LeftJustified
            windProbLegend.Height = 14
            windProbLegend.TextLeftPadding = 0
            windProbLegend.TextTopPadding = 4
            windProbLegend.TextBottomPadding = 1
            windProbLegend.TopPadding = 0
            windProbLegend.BottomPadding = 0
            windProbLegend.LeftPadding = 7

            legend.LegendItems.Add(windProbLegend)
        End If

        windProbLegend = New ThinkGeo.MapSuite.Core.LegendItem
        windProbLegend.ImageStyle = New ThinkGeo.MapSuite.Core.PointStyle(New ThinkGeo.MapSuite.Core.GeoImage(A_PublicSubs.Folders.HurrevacAppDataDirectory & "\LegendImages\Legend-GriddedWindProbs.png"))
        windProbLegend.ImageJustificationMode = LegendImageJustificationMode.RightJustified
        windProbLegend.ImageLeftPadding = 350
        windProbLegend.ImageTopPadding = 8
        legend.LegendItems.Add(windProbLegend)

        ' The legend spans the full map width. The image padding values place the key inside that
        ' width.
        legend.Width = Map.Width
        legend.IsVisible = True

        ' Contains returns a Boolean. Removing the old layer before adding the new one means a
        ' rebuilt legend replaces the earlier one under the same name rather than sitting beside
        ' it.
        Dim ndx = Map.AdornmentOverlay.Layers.Contains(legend.Name)
        If ndx Then
            Map.AdornmentOverlay.Layers.Remove(legend.Name)
        End If
        Map.AdornmentOverlay.Layers.Add(legend.Name, legend)
    End Sub

    ''' <summary>
    ''' Builds the one-image sustained-wind legend. Nothing is drawn when no active or archived
    ''' storm is selected.
    ''' </summary>
    Private Sub LegendItem_WindSpeeds()
        Dim strName As String = "_WindSpeedsLegend"

        ' LayerNum is 0 when either storm list has a selection, and 1 when neither does. The
        ' non-zero value is treated as True and the sub exits.
        Dim LayerNum = If((A_PublicSubs.activeStorms.SelectedStorm IsNot Nothing) OrElse (A_PublicSubs.archiveStorms.SelectedStorm IsNot Nothing), 0, 1)
        If LayerNum Then
            Exit Sub
        End If

        Dim legend As New ThinkGeo.MapSuite.Core.LegendAdornmentLayer
        legend.Name = strName
        legend.BackgroundMask = ThinkGeo.MapSuite.Core.AreaStyles.CreateSimpleAreaStyle(ThinkGeo.MapSuite.Core.GeoColor.SimpleColors.White, ThinkGeo.MapSuite.Core.GeoColor.SimpleColors.White)
        legend.Location = AdornmentLocation.LowerCenter
        legend.YOffsetInPixel = LegendOffset(strName)
        ' A single line of height plus 4 pixels of room for the image. This matches the
        ' _lineHeight + padding that LegendOffset adds for this legend.
        legend.Height = _lineHeight + 4

        Dim windSpeedsLegend As New ThinkGeo.MapSuite.Core.LegendItem
        windSpeedsLegend.ImageStyle = New ThinkGeo.MapSuite.Core.PointStyle(New ThinkGeo.MapSuite.Core.GeoImage(A_PublicSubs.Folders.HurrevacAppDataDirectory & "\LegendImages\Legend-SustainedWinds.png"))
        windSpeedsLegend.ImageJustificationMode = LegendImageJustificationMode.RightJustified
        windSpeedsLegend.ImageLeftPadding = 342
        windSpeedsLegend.ImageTopPadding = 5
        windSpeedsLegend.ImageBottomPadding = 0
        windSpeedsLegend.BottomPadding = 0

        legend.LegendItems.Add(windSpeedsLegend)

        legend.IsVisible = True
        legend.Width = Map.Width
        ' Same replace-by-name step as in LegendItem_WindProbs.
        Dim ndx = Map.AdornmentOverlay.Layers.Contains(legend.Name)
        If ndx Then
            Map.AdornmentOverlay.Layers.Remove(legend.Name)
        End If
        Map.AdornmentOverlay.Layers.Add(legend.Name, legend)
    End Sub

    ''' <summary>
    ''' Adds up the heights of every named legend layer that is present and visible, except the
    ''' caller's own, so the caller can sit above them. For example, with _lineHeight 20, a visible
    ''' disclaimer (2*20-4 = 36) and a visible wind-speed legend (20+2 = 22) give 58, returned as
    ''' -58.
    ''' </summary>
    Private Function LegendOffset(ByVal callingItem As String) As Integer
        'loop thru the legendItems that are currently displayed to determine the yOffset

        Dim offset As Integer = 0
        Dim padding As Integer = 2
        Dim currentItem As String

        'NHCDisclaimer
        currentItem = "_NHCDisclaimerLegend"
        ' The names are compared trimmed and in lower case, so a legend never counts its own
        ' height.
        If currentItem.Trim.ToLower <> callingItem.Trim.ToLower Then
            ' Both conditions are needed. The layer must exist and must be visible, and AndAlso
            ' stops the indexer from being read when the name is absent.
            Dim LayerNum = If(Map.AdornmentOverlay.Layers.Contains(currentItem) AndAlso Map.AdornmentOverlay.Layers(currentItem).IsVisible, 1, 0)
            If LayerNum Then
                offset += (_lineHeight * 2) - 4
            End If
        End If

        'DecisionArc
        currentItem = "_DecisionArc"
        If currentItem.Trim.ToLower <> callingItem.Trim.ToLower Then
            Dim LayerNum = If(Map.AdornmentOverlay.Layers.Contains(currentItem) AndAlso Map.AdornmentOverlay.Layers(currentItem).IsVisible, 1, 0)
            If LayerNum Then
                offset += _lineHeight + padding
            End If
        End If

        'StormFeatures
        currentItem = "_StormFeaturesLegend"
        If currentItem.Trim.ToLower <> callingItem.Trim.ToLower Then
            Dim LayerNum = If(Map.AdornmentOverlay.Layers.Contains(currentItem) AndAlso Map.AdornmentOverlay.Layers(currentItem).IsVisible, 1, 0)
            If LayerNum Then
                offset += _lineHeight + padding + 8
            End If
        End If

        'WindProbability
        currentItem = "_WindProbsLegend"
        If currentItem.Trim.ToLower <> callingItem.Trim.ToLower Then
            ' The height counted here follows the same _showWindProbsHasData test that
            ' LegendItem_WindProbs uses: three lines minus 4 with data, two lines minus 4 without.
            If _showWindProbsHasData Then
                Dim LayerNum = If(Map.AdornmentOverlay.Layers.Contains(currentItem) AndAlso Map.AdornmentOverlay.Layers(currentItem).IsVisible, 1, 0)
                If LayerNum Then
                    offset += (_lineHeight * 3) - 4
                End If
            Else
                Dim LayerNum = If(Map.AdornmentOverlay.Layers.Contains(currentItem) AndAlso Map.AdornmentOverlay.Layers(currentItem).IsVisible, 1, 0)
                If LayerNum Then
                    offset += (_lineHeight * 2) - 4
                End If
            End If
        End If

        'WindSpeeds
        currentItem = "_WindSpeedsLegend"
        If currentItem.Trim.ToLower <> callingItem.Trim.ToLower Then
            Dim LayerNum = If(Map.AdornmentOverlay.Layers.Contains(currentItem) AndAlso Map.AdornmentOverlay.Layers(currentItem).IsVisible, 1, 0)
            If LayerNum Then
                offset += _lineHeight + padding
            End If
        End If

        'WatchWarn
        currentItem = "_WatchWarnLegend"
        If currentItem.Trim.ToLower <> callingItem.Trim.ToLower Then
            Dim LayerNum = If(Map.AdornmentOverlay.Layers.Contains(currentItem) AndAlso Map.AdornmentOverlay.Layers(currentItem).IsVisible, 1, 0)
            If LayerNum Then
                offset += _lineHeight + padding
            End If
        End If

        'FloodLegend
        currentItem = "_FloodLegend"
        If currentItem.Trim.ToLower <> callingItem.Trim.ToLower Then
            Dim LayerNum = If(Map.AdornmentOverlay.Layers.Contains(currentItem) AndAlso Map.AdornmentOverlay.Layers(currentItem).IsVisible, 1, 0)
            If LayerNum Then
                offset += _lineHeight + padding
            End If
        End If

        'RiverGage
        currentItem = "_RiverGagesLegend"
        If currentItem.Trim.ToLower <> callingItem.Trim.ToLower Then
            Dim LayerNum = If(Map.AdornmentOverlay.Layers.Contains(currentItem) AndAlso Map.AdornmentOverlay.Layers(currentItem).IsVisible, 1, 0)
            If LayerNum Then
                offset += _lineHeight + padding
            End If
        End If

        'WindDecayLegend
        currentItem = "_WindDecayLegend"
        If currentItem.Trim.ToLower <> callingItem.Trim.ToLower Then
            Dim LayerNum = If(Map.AdornmentOverlay.Layers.Contains(currentItem) AndAlso Map.AdornmentOverlay.Layers(currentItem).IsVisible, 1, 0)
            If LayerNum Then
                offset += (_lineHeight * 2) - 4
            End If
        End If

        'rainlegend
        currentItem = "_RainLegend"
        If currentItem.Trim.ToLower <> callingItem.Trim.ToLower Then
            Dim LayerNum = If(Map.AdornmentOverlay.Layers.Contains(currentItem) AndAlso Map.AdornmentOverlay.Layers(currentItem).IsVisible, 1, 0)
            If LayerNum Then
                offset += (_lineHeight * 2) - 4
            End If
        End If

        'Does the StormInfoLegend
        If Not _currentAdv Is Nothing Then
            ' The storm-info legend's name is built from the current advisory's storm name,
            ' advisory number and hour. It is checked only when an advisory is loaded.
            currentItem = _currentAdv.StormName & "_" & _currentAdv.AdvisoryNumber & "_" & _currentAdv.CurrentHour & "_StormInfoLegend"
            If currentItem.Trim.ToLower <> callingItem.Trim.ToLower Then
                Dim LayerNum = If(Map.AdornmentOverlay.Layers.Contains(currentItem) AndAlso Map.AdornmentOverlay.Layers(currentItem).IsVisible, 1, 0)
                If LayerNum Then
                    ' _lineHeight * 1.5 is a Double, so the sum is converted back to the Integer
                    ' offset. With _lineHeight 15, for instance, the added 22.5 is rounded by
                    ' Visual Basic's conversion.
                    offset += _lineHeight * 1.5
                End If
            End If
        End If

        ' The total is returned as a negative number for use as YOffsetInPixel.
        Return -offset
    End Function

    ''' <summary>
    ''' Returns the input points plus zero-valued points along the edges of a box that reaches 5
    ''' degrees past the data. For example, points at (-80, 25) and (-70, 30) give latitudes 20 to
    ''' 35 and longitudes -85 to -65. Edge points go every 5 degrees: longitudes -65, -70, ..., -85
    ''' along the top and bottom, and latitudes 35, 30, 25, 20 along the sides.
    ''' </summary>
    Private Function AddSurroundingWindProbPoints(ByVal windProjs As Dictionary(Of PointShape, Double)) As Dictionary(Of PointShape, Double)
        Dim lat As Decimal
        Dim lon As Decimal
        Dim surroundingPointsBuffer As Decimal = 5.0
        ' The latitude bounds start inverted, so that the first point sets both of them.
        Dim maxLat As Decimal = -90
        Dim minLat As Decimal = 90
        ' minLon starts at 0 and maxLon at 180. They are compared by absolute value below: minLon
        ' tracks the point farthest from 0 plus the buffer, and maxLon the point nearest to 0
        ' minus the buffer.
        Dim minLon As New Decimal()
        Dim maxLon As Decimal = 180
        'figure out size of rectangle to place points around
        For Each ndx As KeyValuePair(Of PointShape, Double) In windProjs
            lat = CDec(ndx.Key.Y)
            lon = CDec(ndx.Key.X)
            If lat + surroundingPointsBuffer > maxLat Then
                maxLat = lat + surroundingPointsBuffer
            End If

            If lat - surroundingPointsBuffer < minLat Then
                minLat = lat - surroundingPointsBuffer
            End If

            ' Only longitudes within ±180 affect the longitude bounds. Math.Sign pushes each bound
            ' away from or toward 0 on the point's own side of the prime meridian.
            If Math.Abs(lon) <= 180 Then
                If Math.Abs(lon) + surroundingPointsBuffer > Math.Abs(minLon) Then
                    minLon = lon + Math.Sign(lon) * surroundingPointsBuffer
                End If
                If Math.Abs(lon) - surroundingPointsBuffer < Math.Abs(maxLon) Then
                    maxLon = lon - Math.Sign(lon) * surroundingPointsBuffer
                End If
            End If
        Next
        ' Points are keyed by their "X;Y" text so that a padding point is only added where no
        ' point with the same text already exists.
        Dim dictDataPoints As Dictionary(Of String, Double)
        ' Converting to text keys here means duplicate checks compare coordinate text, not
        ' PointShape instances.
        dictDataPoints = ChangePointDataToString(windProjs)

        ' The four corners of the box.
        If Not dictDataPoints.ContainsKey(minLon & ";" & maxLat.ToString) Then
            dictDataPoints.Add(minLon.ToString & ";" & maxLat.ToString, 0)
        End If
        If Not dictDataPoints.ContainsKey(maxLon & ";" & maxLat.ToString) Then
            dictDataPoints.Add(maxLon.ToString & ";" & maxLat.ToString, 0)
        End If
        If Not dictDataPoints.ContainsKey(maxLon & ";" & minLat.ToString) Then
            dictDataPoints.Add(maxLon.ToString & ";" & minLat.ToString, 0)
        End If
        If Not dictDataPoints.ContainsKey(minLon & ";" & minLat.ToString) Then
            dictDataPoints.Add(minLon.ToString & ";" & minLat.ToString, 0)
        End If
        ' The top and bottom edges are filled only when both longitude bounds are negative.
        If minLon < 0 AndAlso maxLon < 0 Then
            ' The negative step walks from maxLon down to minLon. When the span is not a multiple
            ' of 5, the last step falls short of minLon, but the corners added above still cover
            ' that bound.
            For j As Decimal = maxLon To minLon Step -surroundingPointsBuffer
                If Not dictDataPoints.ContainsKey(j.ToString & ";" & maxLat.ToString) Then
                    dictDataPoints.Add(j.ToString & ";" & maxLat.ToString, 0)
                End If
                If Not dictDataPoints.ContainsKey(j.ToString & ";" & minLat.ToString) Then
                    dictDataPoints.Add(j.ToString & ";" & minLat.ToString, 0)
                End If
            Next
        End If

        ' The side edges are filled at every 5 degrees from maxLat down to minLat, whatever the
        ' signs of the longitudes.
        For j As Decimal = maxLat To minLat Step -surroundingPointsBuffer
            If Not dictDataPoints.ContainsKey(maxLon.ToString & ";" & j.ToString) Then
                dictDataPoints.Add(maxLon.ToString & ";" & j.ToString, 0)
            End If
            If Not dictDataPoints.ContainsKey(minLon.ToString & ";" & j.ToString) Then
                dictDataPoints.Add(minLon.ToString & ";" & j.ToString, 0)
            End If
        Next
        ' Every key now has the "X;Y" form, so the conversion back gives one PointShape per entry,
        ' with 0 as the value for each added point.
        windProjs = ChangeStringDataToPointShape(dictDataPoints)
        Return windProjs
    End Function

    ''' <summary>
    ''' Keeps the values and turns each point into "X;Y" text made from the Double ToString of its
    ''' coordinates.
    ''' </summary>
    Private Function ChangePointDataToString(ByVal windProjs As Dictionary(Of PointShape, Double)) As Dictionary(Of String, Double)
        Dim newWindProjs As New Dictionary(Of String, Double)
        For Each ndx As KeyValuePair(Of PointShape, Double) In windProjs
            ' Two points with the same X;Y text make Add throw, so input coordinates must be
            ' distinct.
            newWindProjs.Add(ndx.Key.X.ToString & ";" & ndx.Key.Y.ToString, ndx.Value)
        Next
        Return newWindProjs
    End Function

    ''' <summary>
    ''' Reverses ChangePointDataToString. Each part of the key is read as a Decimal and then
    ''' converted to Double for the PointShape. A part that cannot be read as a number makes the
    ''' conversion throw.
    ''' </summary>
    Private Function ChangeStringDataToPointShape(ByVal windProjs As Dictionary(Of String, Double)) As Dictionary(Of PointShape, Double)
        Dim newWindProjs As New Dictionary(Of PointShape, Double)
        Dim newProjData() As String
        For Each ndx As KeyValuePair(Of String, Double) In windProjs
            ' Each key must contain exactly one semicolon, between X and Y, for this split to read it
            ' back.
            newProjData = ndx.Key.Split(";"c)
            newWindProjs.Add(New PointShape(CDbl(CDec(newProjData(0))), CDbl(CDec(newProjData(1)))), ndx.Value)
        Next
        Return newWindProjs
    End Function

End Class
