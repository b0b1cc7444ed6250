' Controls which storm overlays and legend adornments are visible on a ThinkGeo desktop map, and
' builds two kinds of track overlays on demand. Overlays are found by name strings built from the
' advisory's storm name, advisory number and sometimes its current hour. These names must match
' the ones used wherever the overlays are created. HideAllStormFeatures resets every overlay and
' adornment layer from the display settings, and HideLegends sets legend layers from the legend
' flags. The Show methods either reveal an existing overlay by name or build and add a new one.
' Shared state lives on the partial class: the map, the clicked coordinates, the display and
' legend settings and the wind colors.
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper, IDisposable
#Region "Members"
    Private d As Single()


#End Region

#Region "Properties"


#End Region

#Region "Constructor & Initializer"


#End Region

#Region "Public Methods"

#Region "Hides"

    ''' <summary>
    ''' Hides all layers that have to do with storms.  Will usually call before calling renderStorm.
    ''' Pass an advisory to make sure and delete its layers as well.
    ''' </summary>
    ''' <param name="theAdvisory"></param>
    ''' <remarks></remarks>
    Protected Sub HideAllStormFeatures(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.HideAllStormFeatures
        ' Select Case True idiom: each Case is a Boolean test and the first one that is True wins,
        ' so the order of the cases matters; an overlay whose name matches none falls through to
        ' Case Else.
        Dim selectCase As Boolean

        For Each curOverlay As Overlay In Map.Overlays
            selectCase = True
            Select Case selectCase
                ' Overlays with no name match here and keep their current visibility, since this
                ' branch is empty.
                Case curOverlay.Name Is Nothing
                ' Names join storm name, underscore, advisory number and a suffix; for example
                ' storm "Alpha" with advisory 12 gives "Alpha_12_ErrorCone".
                Case curOverlay.Name = theAdvisory.Storm.Name & "_" & theAdvisory.AdvisoryNumber & "_ErrorCone"
                    curOverlay.IsVisible = MapDisplaySettings.DisplayErrorCone
                Case curOverlay.Name = theAdvisory.Storm.Name & "_" & theAdvisory.AdvisoryNumber & "_ErrorCone34k"
                    curOverlay.IsVisible = MapDisplaySettings.DisplayErrorCone34k
                Case curOverlay.Name = theAdvisory.Storm.Name & "_" & theAdvisory.AdvisoryNumber & "_Warnings"
                    ' Warning lines need both the general watches/warnings switch and the lines
                    ' switch; the flags overlay below does the same with the flags switch.
                    curOverlay.IsVisible = MapDisplaySettings.DisplayWatchesWarnings AndAlso MapDisplaySettings.DisplayWatchesWarningsLines
                Case curOverlay.Name = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_WarningsFlags"
                    curOverlay.IsVisible = MapDisplaySettings.DisplayWatchesWarnings AndAlso MapDisplaySettings.DisplayWatchesWarningsFlags
                ' This name has no storm-name prefix, so it matches the locations overlay of any
                ' storm with the same advisory number.
                Case curOverlay.Name = theAdvisory.AdvisoryNumber & "_WindProbLocations"
                    curOverlay.IsVisible = MapDisplaySettings.DisplayWindProbabilityLocations
                Case curOverlay.Name = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_WindSwath"
                    curOverlay.IsVisible = MapDisplaySettings.DisplayWindSwath
                ' The wind tags and the three wind probability overlays below are matched by fixed
                ' names, independent of the advisory.
                Case curOverlay.Name = "_windTags"
                    curOverlay.IsVisible = MapDisplaySettings.DisplayWindTags
                Case curOverlay.Name = theAdvisory.Storm.Name & "_" & theAdvisory.AdvisoryNumber & "_actualTrack"
                    curOverlay.IsVisible = MapDisplaySettings.DisplayActualTrack
                Case curOverlay.Name = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_ForecastTrackOfficial"
                    ' The plain official forecast track is always hidden here, while its _Hourly
                    ' and _No_Hourly variants further down are always made visible.
                    curOverlay.IsVisible = False
                Case curOverlay.Name = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_PreviousTrack"
                    curOverlay.IsVisible = MapDisplaySettings.DisplayPastTracks
                ' The county border overlay is always forced visible by this reset.
                Case curOverlay.Name = "layerCountyBoarder"
                    curOverlay.IsVisible = True
                ' Wind ring names also carry the advisory's current hour and the forecast type
                ' text, the same format HideWindRings builds, so only the ring for the current
                ' hour and forecast type is matched here.
                Case curOverlay.Name = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_" & theAdvisory.CurrentHour & "_WindElipse" & MapDisplaySettings.ForecastType.ToString()
                    curOverlay.IsVisible = MapDisplaySettings.DisplayWindRings
                Case curOverlay.Name = theAdvisory.Storm.Name & "_" & theAdvisory.AdvisoryNumber & "_ForecastLabels"
                    curOverlay.IsVisible = MapDisplaySettings.DisplayForecastInfoLabels
                Case curOverlay.Name = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_ForecastTrackOfficial_Hourly"
                    curOverlay.IsVisible = True
                Case curOverlay.Name = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_ForecastTrackOfficial_No_Hourly"
                    curOverlay.IsVisible = True
                Case curOverlay.Name = "_WindProbabilities34" 'New way
                    curOverlay.IsVisible = MapDisplaySettings.DisplayWindProbabilities
                Case curOverlay.Name = "_WindProbabilities50" 'New way
                    curOverlay.IsVisible = MapDisplaySettings.DisplayWindProbabilities
                Case curOverlay.Name = "_WindProbabilities64" 'New way
                    curOverlay.IsVisible = MapDisplaySettings.DisplayWindProbabilities
                ' The wind decay shapes stay while DoWindDecayGraphic has them on, as their legend does.
                Case curOverlay.Name = "_MEOW"
                    curOverlay.IsVisible = OtherDisplayedItems.MEOWs
                ' Anything else is hidden unless its name contains "DEFAULT_", which marks
                ' overlays that survive this reset.
                Case Else
                    If Not curOverlay.Name?.Contains("DEFAULT_") Then
                        curOverlay.IsVisible = False
                    End If
            End Select
        Next

        ' Every adornment layer without "DEFAULT_" in its name is hidden, legends and info boxes
        ' included; HideLegends can set legend layers back from the legend flags.
        For Each curLayer As AdornmentLayer In Map.AdornmentOverlay.Layers
            If Not curLayer.Name?.Contains("DEFAULT_") Then
                curLayer.IsVisible = False
            End If
        Next


        ' Redraws once after all visibility flags are set, rather than once per overlay.
        Map.Refresh()
    End Sub

    ''' <summary>
    ''' Removes the annotation whose text location is nearest the last clicked point (_clickedX,
    ''' _clickedY) and redraws the remaining ones through ShowAnnotateText.
    ''' </summary>
    Protected Sub HideClosestAnnotation(ByVal theAnnos As AnnotationCollection) Implements IStormRenderHelper.HideClosestAnnotation
        Dim idx As Integer = -1
        Dim minDiff As Decimal
        ' Starting value large enough that the first annotation within that distance becomes the
        ' candidate.
        Dim closestDiff As Double = 999999
        Dim i As Integer = 0
        For Each curAnno As Annotation In theAnnos
            ' Distance is the mean of the lat and lon differences, compared on absolute values so
            ' signs are ignored; an annotation at lat 25, lon 80 and a click at 26, -82 give
            ' (|25-26| + |80-82|) / 2 = 1.5.
            minDiff = (System.Math.Abs(System.Math.Abs(curAnno.TextLocation.Lat) - System.Math.Abs(_clickedY)) + System.Math.Abs(System.Math.Abs(curAnno.TextLocation.Lon) - System.Math.Abs(_clickedX))) / 2D
            ' Strict less-than keeps the earlier annotation when two are equally close.
            If minDiff < closestDiff Then
                closestDiff = minDiff
                idx = i
            End If
            i += 1
        Next
        ' An empty collection leaves idx at -1, so nothing is removed and no redraw happens.
        If idx >= 0 Then
            theAnnos.RemoveAt(idx)
            ShowAnnotateText(theAnnos)
        End If
    End Sub

    ''' <summary>
    ''' Hides all legends on the map.  Pass it an advisory so it knows which legends to hide.
    ''' </summary>
    ''' <param name="theAdvisory"></param>
    ''' <remarks></remarks>
    Protected Sub HideLegends(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.HideLegends
        ' Stays empty unless an advisory is given; the storm info legend name uses storm name,
        ' advisory number and current hour.
        Dim theStrAdvisory As String = String.Empty
        If theAdvisory IsNot Nothing Then
            theStrAdvisory = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_" & theAdvisory.CurrentHour & "_StormInfoLegend"
        End If
        ' These legend names are fixed and shared by all storms, unlike the storm info legend
        ' name.
        Dim theWatchWarnLegend As String = "_WatchWarnLegend"
        Dim theWindSpeeds As String = "_WindSpeedsLegend"
        Dim theWindProbs As String = "_WindProbsLegend"
        Dim theStormFeatures As String = "_StormFeaturesLegend"
        Dim theDisclaimer As String = "_NHCDisclaimerLegend"
        Dim theRainLegend As String = "_RainLegend"
        Dim theFloodLegend As String = "_FloodLegend"
        Dim theRiverGagesLegend As String = "_RiverGagesLegend"
        Dim theWindDecayLegend As String = "_WindDecayLegend"

        ' Each legend is checked with Contains before indexing, so legends that were never added
        ' are skipped.
        If theAdvisory IsNot Nothing Then
            If Map.AdornmentOverlay.Layers.Contains(theStrAdvisory) Then
                Map.AdornmentOverlay.Layers(theStrAdvisory).IsVisible = LegendItems.StormInfo
            End If
        End If
        ' Each present legend's visibility is set from its LegendItems flag, so this method can
        ' show a legend as well as hide it.
        If Map.AdornmentOverlay.Layers.Contains(theWatchWarnLegend) Then
            Map.AdornmentOverlay.Layers(theWatchWarnLegend).IsVisible = LegendItems.WatchesAndWarnings
        End If
        If Map.AdornmentOverlay.Layers.Contains(theWindSpeeds) Then
            ' And on two Booleans: the wind speeds legend shows only when its flag is set and an
            ' advisory was passed; the storm features legend follows the same rule.
            Map.AdornmentOverlay.Layers(theWindSpeeds).IsVisible = LegendItems.WindSpeeds And (Not theAdvisory Is Nothing)
        End If
        If Map.AdornmentOverlay.Layers.Contains(theWindProbs) Then
            Map.AdornmentOverlay.Layers(theWindProbs).IsVisible = LegendItems.WindProbabilities
        End If
        If Map.AdornmentOverlay.Layers.Contains(theStormFeatures) Then
            Map.AdornmentOverlay.Layers(theStormFeatures).IsVisible = LegendItems.StormFeatures And (Not theAdvisory Is Nothing)
        End If
        If Map.AdornmentOverlay.Layers.Contains(theDisclaimer) Then
            Map.AdornmentOverlay.Layers(theDisclaimer).IsVisible = LegendItems.NHCDisclaimer
        End If
        If Map.AdornmentOverlay.Layers.Contains(theFloodLegend) Then
            Map.AdornmentOverlay.Layers(theFloodLegend).IsVisible = LegendItems.FloodOutlook
        End If
        If Map.AdornmentOverlay.Layers.Contains(theRiverGagesLegend) Then
            Map.AdornmentOverlay.Layers(theRiverGagesLegend).IsVisible = LegendItems.RiverGages
        End If
        'Wind Decay
        If Map.AdornmentOverlay.Layers.Contains(theWindDecayLegend) Then
            Map.AdornmentOverlay.Layers(theWindDecayLegend).IsVisible = LegendItems.WindDecay
        End If

    End Sub

    ''' <summary>
    ''' Hides any visible state boundaries on the map.  Will usually call before and after calling renderStorm.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub HideStatesBoarder() Implements IStormRenderHelper.HideStatesBoarder
        ' Works on _theMap, hiding the state border overlay if it has been added and leaving
        ' everything else alone.
        Dim theStateBorderName As String = "layerStateBoarder"
        If _theMap.Overlays.Contains(theStateBorderName) Then
            _theMap.Overlays(theStateBorderName).IsVisible = False
        End If
    End Sub

    ''' <summary>
    ''' Hides a storm details box on the map (the one with the storm name, lat, lon, pressure,...).  
    ''' Pass the advisory being removed so it knows what storm details box to look for.
    ''' </summary>
    ''' <param name="theAdvisory"></param>
    ''' <remarks></remarks>
    Protected Sub HideStormInfoBox(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.HideStormInfoBox
        ' theAdvisory is read without a null check, so callers must pass one; the name matches the
        ' storm info legend's format apart from the suffix.
        Dim theStormInfoBoxName As String = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_" & theAdvisory.CurrentHour & "_StormInfoBox"
        If Map.AdornmentOverlay.Layers.Contains(theStormInfoBoxName) Then
            Map.AdornmentOverlay.Layers(theStormInfoBoxName).IsVisible = False

        End If
    End Sub

    ''' <summary>
    ''' Hides the wind ring overlay for the advisory's current hour and forecast type.
    ''' </summary>
    Private Sub HideWindRings(ByVal theAdvisory As Advisory)
        Dim theWindRingName As String = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_" & theAdvisory.CurrentHour & "_WindElipse" & MapDisplaySettings.ForecastType.ToString()

        ' In borders-only mode both the filled ring overlay and its "_boarderOnly" variant are
        ' hidden; otherwise only the base name is looked up.
        If MapDisplaySettings.DisplayWindRingBoardersOnly = True Then
            If Map.Overlays.Contains(theWindRingName) Then
                Map.Overlays(theWindRingName).IsVisible = False
            End If
            ' Suffix appended so the check below targets the border variant.
            theWindRingName = theWindRingName & "_boarderOnly"
        End If

        If Map.Overlays.Contains(theWindRingName) Then
            Map.Overlays(theWindRingName).IsVisible = False
        End If
    End Sub

#End Region

#Region "Shows"

    ''' <summary>
    ''' Shows the current actual track for a given storm.  Pass the advisory to be shown.
    ''' </summary>
    ''' <param name="theAdvisory"></param>
    ''' <remarks></remarks>
    Protected Sub ShowActualTrack(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowActualTrack
        ' An existing track overlay is reused by name, so the track is built once per storm name
        ' and advisory number; later changes to the advisories do not rebuild it.
        Dim overlayName As String = theAdvisory.Storm.Name & "_" & theAdvisory.AdvisoryNumber & "_actualTrack"
        If (Map.Overlays.Contains(overlayName)) Then
            Map.Overlays(overlayName).IsVisible = True
        Else
            ' Alternate advisories start the track from OrigionalAdvisoryCount and all others from
            ' AdvisoryCountPosition; this value is the first index of Storm.Advisories that is
            ' drawn.
            Dim countFrom As Integer
            If (theAdvisory.IsALTAdvisory) Then
                countFrom = theAdvisory.OrigionalAdvisoryCount
            Else
                countFrom = theAdvisory.AdvisoryCountPosition
            End If
            Dim theActualOverlay As New LayerOverlay
            Dim currentLoc As LatLonPoint = Nothing

            'Style setup for layers 
            Dim theActualLayer As New InMemoryFeatureLayer
            ' One point layer per wind band, so each band gets its own fill color; LowerWindPoints
            ' draws circles with a transparent fill.
            Dim OlderPoints_64 As New InMemoryFeatureLayer
            Dim OlderPoints_50 As New InMemoryFeatureLayer
            Dim OlderPoints_34 As New InMemoryFeatureLayer
            Dim LowerWindPoints As New InMemoryFeatureLayer

            'OlderPoints
            OlderPoints_64.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07
            ' Zoom levels 1 through 7 use symbol size 6 and levels 8 through 20 use size 10; the
            ' same pattern repeats for every point layer below.
            OlderPoints_64.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Circle
            OlderPoints_64.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 6
            OlderPoints_64.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
            OlderPoints_64.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSolidBrush.Color = WIND64K_COLOR
            OlderPoints_64.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            OlderPoints_64.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Circle
            OlderPoints_64.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSize = 10
            OlderPoints_64.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
            OlderPoints_64.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSolidBrush.Color = WIND64K_COLOR

            OlderPoints_50.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07
            OlderPoints_50.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Circle
            OlderPoints_50.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 6
            OlderPoints_50.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
            OlderPoints_50.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSolidBrush.Color = WIND50K_COLOR
            OlderPoints_50.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            OlderPoints_50.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Circle
            OlderPoints_50.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSize = 10
            OlderPoints_50.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
            OlderPoints_50.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSolidBrush.Color = WIND50K_COLOR

            OlderPoints_34.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07
            OlderPoints_34.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Circle
            OlderPoints_34.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 6
            OlderPoints_34.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
            OlderPoints_34.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSolidBrush.Color = WIND34K_COLOR
            OlderPoints_34.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            OlderPoints_34.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Circle
            OlderPoints_34.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSize = 10
            OlderPoints_34.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
            OlderPoints_34.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSolidBrush.Color = WIND34K_COLOR

            LowerWindPoints.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07
            LowerWindPoints.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Circle
            LowerWindPoints.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 6
            LowerWindPoints.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
            LowerWindPoints.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSolidBrush.Color = GeoColor.SimpleColors.Transparent
            LowerWindPoints.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            LowerWindPoints.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Circle
            LowerWindPoints.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSize = 10
            LowerWindPoints.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
            LowerWindPoints.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSolidBrush.Color = GeoColor.SimpleColors.Transparent

            'End Style 
            theActualLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            ' The track line uses one blue style across all zoom levels, 1 through 20.
            theActualLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Color = GeoColor.SimpleColors.Blue

            ' The first segment starts at the passed advisory's own location; each later segment
            ' joins an advisory to the one handled before it, because currentLoc moves forward at
            ' the end of each pass.
            currentLoc = theAdvisory.CurrentLocation
            ' Draws from countFrom through the last entry of the storm's advisory list.
            Dim countTo As Integer = theAdvisory.Storm.Advisories.Count - 1
            For i As Integer = countFrom To countTo
                Dim theAdv As Advisory = theAdvisory.Storm.Advisories(i)
                ' If the passed advisory has no location, the first segment is skipped;
                ' theAdv.CurrentLocation is still read below, so each advisory in range needs a
                ' location.
                If currentLoc IsNot Nothing Then
                    'Actual Track line
                    Dim loc1 As String
                    ' Longitudes are negated before plotting, so a stored 80 is drawn at -80;
                    ' InvariantCulture keeps the decimal point a period in the WKT string whatever
                    ' the system locale.
                    loc1 = String.Format(System.Globalization.CultureInfo.InvariantCulture, "LINESTRING ({0} {1}, {2} {3})", -theAdv.CurrentLocation.Lon, theAdv.CurrentLocation.Lat, -currentLoc.Lon, currentLoc.Lat)
                    ' Insert at 0 puts the most recently handled advisory first in each layer's
                    ' feature list.
                    theActualLayer.InternalFeatures.Insert(0, New Feature(New LineShape(loc1)))
                End If
                'points for older advisories
                Select Case theAdv.CurrentLocation.MaxWind
                    Case Is >= 64
                        OlderPoints_64.InternalFeatures.Insert(0, New Feature(New PointShape(-theAdv.CurrentLocation.Lon, theAdv.CurrentLocation.Lat)))
                    Case Is >= 50
                        OlderPoints_50.InternalFeatures.Insert(0, New Feature(New PointShape(-theAdv.CurrentLocation.Lon, theAdv.CurrentLocation.Lat)))
                    Case Is >= 34
                        OlderPoints_34.InternalFeatures.Insert(0, New Feature(New PointShape(-theAdv.CurrentLocation.Lon, theAdv.CurrentLocation.Lat)))
                    Case Is < 34
                        LowerWindPoints.InternalFeatures.Insert(0, New Feature(New PointShape(-theAdv.CurrentLocation.Lon, theAdv.CurrentLocation.Lat)))
                End Select

                currentLoc = theAdv.CurrentLocation
            Next
            ' Layers are added line first, then wind bands from 64 down to below 34.
            theActualOverlay.Layers.Add(theActualLayer)
            theActualOverlay.Layers.Add(OlderPoints_64)
            theActualOverlay.Layers.Add(OlderPoints_50)
            theActualOverlay.Layers.Add(OlderPoints_34)
            theActualOverlay.Layers.Add(LowerWindPoints)

            ' The overlay name is both its Name property and its map key, which is what the
            ' Contains check at the top and HideAllStormFeatures look up.
            theActualOverlay.Name = overlayName
            Map.Overlays.Add(overlayName, theActualOverlay)
        End If

    End Sub

    ''' <summary>
    ''' Shows all advisory overlays from the given advisory back for the given storm.  Pass it an advisory and how many previous advisories to show.
    ''' <example>
    '''     Shows overlays from the current and two advisories ago for the given storm
    '''     <code>
    '''          showAdvisoryOverlays(theAdvisory, 2)
    '''     </code>
    ''' </example>
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub ShowAdvisoryOverlays(ByVal theAdvisory As Advisory, ByVal howMany As Integer) Implements IStormRenderHelper.ShowAdvisoryOverlays
        ' The first advisory has nothing before it, so there is nothing to show.
        If theAdvisory.AdvisoryCountPosition = 1 Then
            Exit Sub
        End If
        ' Clamps the count so the walk back stops at the first advisory: at position 3 with
        ' howMany 5, 3 - 5 = -2, so howMany becomes 2.
        If theAdvisory.AdvisoryCountPosition - howMany <= 0 Then
            howMany = theAdvisory.AdvisoryCountPosition - 1
        End If
        ' At most six earlier advisories, one per color in the Select Case below.
        If howMany > 6 Then
            howMany = 6
        End If
        Dim bwIdx As Integer = 0
        Dim previous As Integer = 0
        ' bwIdx counts advisories actually drawn, while previous counts every step back, so
        ' skipped advisories do not use up a color.
        Do Until bwIdx >= howMany
            Dim theAdv As Advisory
            'unfortunately with the new multiple forecast types, it is possible that some advisories
            'do not have a Traditional forecast type.  Thus, there may be older advisories missing from the list
            previous = previous + 1
            ' With previous = 1 the index is AdvisoryCountPosition - 2; at position 5 the steps
            ' read indexes 3, 2, 1 and so on.
            theAdv = theAdvisory.Storm.Advisories(theAdvisory.AdvisoryCountPosition - (previous + 1))
            ' Advisories whose number is not numeric are skipped without advancing bwIdx.
            If IsNumeric(theAdv.AdvisoryNumber) Then
                Dim newColor As GeoColor
                ' Colors follow draw order: the nearest drawn advisory is orange, then dark blue,
                ' dark red, dark green, dark khaki and dark goldenrod.
                Select Case bwIdx
                    Case 0
                        newColor = GeoColor.StandardColors.Orange
                    Case 1
                        newColor = GeoColor.StandardColors.DarkBlue
                    Case 2
                        newColor = GeoColor.StandardColors.DarkRed
                    Case 3
                        newColor = GeoColor.StandardColors.DarkGreen
                    Case 4
                        newColor = GeoColor.StandardColors.DarkKhaki
                    Case 5
                        newColor = GeoColor.StandardColors.DarkGoldenrod
                End Select
                ' The name includes both advisory numbers and howMany, so the same earlier
                ' advisory shown under a different count gets a separate overlay.
                Dim overlayName As String = theAdvisory.StormName & "_" & theAdvisory.AdvisoryNumber & "_" & theAdv.AdvisoryNumber & "_AdvisoryOverlays_" & howMany.ToString()
                If Map.Overlays.Contains(overlayName) Then
                    Map.Overlays(overlayName).IsVisible = True
                Else
                    ShowOverlayTrack(theAdv, newColor, overlayName)
                End If
                bwIdx = bwIdx + 1
                ' Reaching the storm's first advisory ends the loop early by setting bwIdx to
                ' howMany.
                If theAdv.AdvisoryCountPosition = 1 Then
                    bwIdx = howMany
                End If
            End If

        Loop
    End Sub

#End Region
#End Region
End Class
