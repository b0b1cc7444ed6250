' Builds the default base map and supplies helpers that turn point collections into
' well-known-text coordinate lists. CreateMapDefaultLayers stacks shapefile layers in one overlay,
' where the order of adding sets the drawing order. It adds a graticule overlay ahead of that
' overlay and a named marker overlay after it, sets the starting extent, and calls
' SetDefaultBasinExtents to fill the per-basin rectangle fields. The coordinate builders return
' bare comma-separated "lon lat" pairs with no geometry keyword or parentheses, so callers must
' wrap the text themselves. Smaller helpers map month numbers to abbreviations, remove an overlay
' by name and reset display flags.
Imports System.Collections.ObjectModel
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper, IDisposable

    '-------------------------------------------------------------------------------
    'define color scheme for this layer
    '-------------------------------------------------------------------------------
    Private Sub CreateMapDefaultLayers()
        ' Shared by the map background and the lake fill, so lakes blend with the surrounding
        ' water.
        Dim clrWater As New GeoColor(204, 204, 255)

        ' Shared by every land layer (countries, both copies, states, counties), so borders show
        ' only through outline pens.
        Dim clrLand As New GeoColor(204, 255, 204)

        '----------------------------------------------
        ' Dateline wrapping
        '----------------------------------------------
        Dim layerOverlay As New LayerOverlay

        ' Attached only to countries2's feature source below; with an offset of 360 that copy is
        ' drawn one full turn of longitude away, so land shows on both sides of the dateline.
        Dim offSetProjection As New OffsetProjection

        '----------------------------------------------
        ' Base layers
        '----------------------------------------------

        Try
            ' Initial extent only; it is replaced further down once all layers have been added.
            _theMap.CurrentExtent = StandardExtent

            offSetProjection.offset = 360

            Map.BackgroundOverlay.BackgroundBrush = New GeoSolidBrush(clrWater)

            ' Paths are built by plain concatenation onto the app-data folder; a missing file
            ' surfaces as an exception caught at the end of this method.
            Dim countries As New ShapeFileFeatureLayer(Folders.HurrevacAppDataDirectory & ("\countrieswoUS.shp"))

            countries.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(clrLand)
            countries.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
            countries.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Width = 0.5
            countries.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            ' Second country layer using the same style; the only difference is the offset
            ' projection set below.
            Dim countries2 As New ShapeFileFeatureLayer(Folders.HurrevacAppDataDirectory & "\countrieswoUS2.shp")

            countries2.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(clrLand)
            countries2.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
            countries2.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Width = 0.5
            countries2.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            countries2.FeatureSource.Projection = offSetProjection

            Dim stateLayer As New ShapeFileFeatureLayer(Folders.HurrevacAppDataDirectory & "\states.shp")

            stateLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(clrLand)
            stateLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
            stateLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Width = 0.5
            ' ApplyUntilZoomLevel makes the level-1 style cover zoom levels 1 through 7; the
            ' level-8 style below covers 8 through 20, so the state fill is drawn at every zoom.
            stateLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07

            stateLayer.ZoomLevelSet.ZoomLevel08.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(clrLand)
            stateLayer.ZoomLevelSet.ZoomLevel08.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
            stateLayer.ZoomLevelSet.ZoomLevel08.DefaultAreaStyle.OutlinePen.Width = 0.5
            stateLayer.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            ' A second copy of the same states file used only for abbreviation labels at zoom
            ' levels 6–7, so the labels can sit above the county layer in the stack.
            Dim stateLayer2 As New ShapeFileFeatureLayer(Folders.HurrevacAppDataDirectory & "\states.shp")
            stateLayer2.ZoomLevelSet.ZoomLevel06.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(clrLand)
            stateLayer2.ZoomLevelSet.ZoomLevel06.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.Black
            stateLayer2.ZoomLevelSet.ZoomLevel06.DefaultAreaStyle.OutlinePen.Width = 0.5
            stateLayer2.ZoomLevelSet.ZoomLevel06.DefaultTextStyle = TextStyles.State1("STATE_ABBR")
            stateLayer2.ZoomLevelSet.ZoomLevel06.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07

            Dim County As New ShapeFileFeatureLayer(Folders.HurrevacAppDataDirectory & "\counties.shp")
            County.ZoomLevelSet.ZoomLevel08.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(clrLand)
            County.ZoomLevelSet.ZoomLevel08.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.DarkGray
            County.ZoomLevelSet.ZoomLevel08.DefaultAreaStyle.OutlinePen.Width = 0.5
            ' Counties are filled without labels at zoom levels 8–9; the level-10 style adds NAME
            ' labels from 10 through 20. Below level 8 the layer has no style, so nothing is
            ' drawn.
            County.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level09


            County.ZoomLevelSet.ZoomLevel10.DefaultTextStyle = TextStyles.State1("NAME")


            County.ZoomLevelSet.ZoomLevel10.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(clrLand)
            County.ZoomLevelSet.ZoomLevel10.DefaultAreaStyle.OutlinePen.Color = GeoColor.StandardColors.DarkGray
            County.ZoomLevelSet.ZoomLevel10.DefaultAreaStyle.OutlinePen.Width = 0.5
            County.ZoomLevelSet.ZoomLevel10.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            ' Extends the area drawn past the view by 25 percent, which helps county shapes and
            ' labels near the edges avoid being clipped between tiles.
            County.DrawingMarginPercentage = 25


            ' Lakes are filled with the water colour and added last among the shapefiles, so they
            ' paint over land from the country and state layers.
            Dim lakes As New ShapeFileFeatureLayer(Folders.HurrevacAppDataDirectory & "\lakes.shp")
            lakes.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle = AreaStyles.CreateSimpleAreaStyle(clrWater)
            lakes.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = GeoColor.SimpleColors.Black
            lakes.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

            '----------------------------------------------
            ' add layers here to make sure that they aren't obscured by other layers
            '----------------------------------------------

            layerOverlay.Name = "DEFAULT_MapBase"
            'order is important
            layerOverlay.Layers.Add(countries)
            ' Later layers draw on top: countries, then the offset copy, states, counties, state
            ' labels, lakes, and finally the lat/lon numbers added below.
            layerOverlay.Layers.Add(countries2)
            layerOverlay.Layers.Add(stateLayer)
            layerOverlay.Layers.Add(County)
            layerOverlay.Layers.Add(stateLayer2)
            layerOverlay.Layers.Add(lakes)


            '----------------------------------------------
            ' overlays are drawn in the order that they are added to the map
            ' therefore lines can be obscured by fills if they are not added first.
            '----------------------------------------------

            'add grid lines to map first so that they don't obscure any other layers
            'in the base map
            Dim defAdornment As New AdornmentOverlay

            Dim LatLon1 As New GraticuleAdornmentLayer()
            LatLon1.Name = LAT_LON_LINES

            defAdornment.Layers.Add(LatLon1)


            ' Added to Map.Overlays before the base overlay, so the grid lines are drawn first and
            ' the land fills then cover them.
            Map.Overlays.Add(defAdornment)


            ' Number
            Dim LatLonNum1 As New LatLonNumAdornmentLayer()
            LatLonNum1.Name = "DEFAULT_Nums"
            ' Placed in the base overlay after the lakes, so the coordinate numbers draw over
            ' every shapefile fill.
            layerOverlay.Layers.Add(LatLonNum1)

            Map.Overlays.Add(layerOverlay)
            '---------------------------------------------
            'Set the location and extent, once we can 
            'rely on the computer having atlantic basin data
            '----------------------------------------------

            Dim UpperLeftLon As Integer = -70
            Dim UpperLeftLat As Integer = 50
            Dim LowerRightLon As Integer = -30
            Dim LowerRightLat As Integer = 30
            _theMap.ThreadingMode = MapThreadingMode.MultiThreaded

            _theMap.DrawingQuality = DrawingQuality.HighQuality

            ' RectangleShape takes upper-left then lower-right; with the values above this is
            ' (-70, 50) to (-40, 0), i.e. 70°W–40°W, 0–50°N. The lower-right variables above are
            ' not used here.
            _theMap.CurrentExtent = New RectangleShape(UpperLeftLon, UpperLeftLat, UpperLeftLon + 30, UpperLeftLat - 50)
            ' Saved so that later code can return to this starting view.
            _defaultExtent = _theMap.CurrentExtent

            SetDefaultBasinExtents()


            Dim latLongGridAtmLayer As New LayerOverlay
            latLongGridAtmLayer.Name = "DEFAULT_MarkerOverlay"

            ' Added under an explicit key, so other code can look this overlay up by name.
            Map.Overlays.Add("DEFAULT_MarkerOverlay", latLongGridAtmLayer)

        Catch ex As Exception
            ' Any failure only shows a message box, and layers added before the failure stay on
            ' the map.
            MsgBox(ex.Message)
        End Try

    End Sub

    '----------------------------------------------
    ' this is a custom filter to eliminate the center of the eye
    '----------------------------------------------
    Private Function LatLonPointsAsWellKnownData(ByVal thePoints As LatLonPointCollection, ByVal reverseLon As Boolean) As String


        ' Returns "lon lat, " pairs in input order, skipping 0,0 points and pairs whose text
        ' already appears in the result. With reverseLon the longitude sign is flipped. Nothing,
        ' or an empty collection, gives an empty string.
        If thePoints Is Nothing Then
            Return String.Empty
        End If

        'This is a custom filter to eliminate the center of the eye.
        Dim wellknowndata As String = String.Empty
        Dim firstPoint As LatLonPoint = Nothing
        Dim sPoint As String = String.Empty

        If (thePoints.Count = 0) Then
            Return String.Empty

        End If

        For Each point As LatLonPoint In thePoints
            ' A point at exactly 0,0 is treated as having no position and is dropped; for example,
            ' the eye centre.
            If point.Lat = 0 AndAlso point.Lon = 0 Then
                'there is no geography to this point
                Continue For
            Else
                sPoint = String.Empty
                If reverseLon Then
                    sPoint += (-point.Lon).ToString(System.Globalization.CultureInfo.InvariantCulture)
                Else
                    sPoint += (point.Lon).ToString(System.Globalization.CultureInfo.InvariantCulture)

                End If
                sPoint += Space(1)
                sPoint += point.Lat.ToString(System.Globalization.CultureInfo.InvariantCulture)
                sPoint += ", "
                ' Duplicates are found by substring search on the text built so far, not by
                ' comparing numbers; a closing point that repeats the first is skipped here.
                If (Not (wellknowndata.Contains(sPoint))) Then

                    wellknowndata += sPoint

                End If


                ' Despite its name, after the loop this holds the last kept point, not the first;
                ' it stays Nothing only when every point was 0,0.
                firstPoint = point
            End If
        Next

        ' Re-appends the last kept pair. If every point was skipped, both strings are empty and
        ' the checks below return empty without touching firstPoint.
        wellknowndata += sPoint

        ' Each pair adds one comma, so at least 4 commas (a Split length of 5 or more) are needed:
        ' three distinct points plus this repeated one.
        If (wellknowndata.Split(","c).Length >= 5) Then

            If ((firstPoint.Lat = thePoints(0).Lat) And (Math.Abs(firstPoint.Lon) = Math.Abs(thePoints(0).Lon))) Then
                ' Ring already closed (for example A,B,C,A gives "A, B, C, A, "): this drops the
                ' final comma and leaves a trailing space.
                wellknowndata = wellknowndata.Remove(wellknowndata.Length - 2, 1)
            Else
                'All else fails, send back the first point.
                If reverseLon Then
                    ' sPoint still holds the last pair with its comma, so this appends that pair
                    ' again followed by the first point's longitude; the latitude follows below.
                    ' For example, (-80,10),(-82,12),(-84,14) gives "-80 10, -82 12, -84 14, -84
                    ' 14, -84 14, -80 10".
                    sPoint += (-thePoints(0).Lon).ToString(System.Globalization.CultureInfo.InvariantCulture)
                Else
                    sPoint += (thePoints(0).Lon).ToString(System.Globalization.CultureInfo.InvariantCulture)

                End If
                wellknowndata += sPoint

                wellknowndata += Space(1)
                wellknowndata += thePoints(0).Lat.ToString(System.Globalization.CultureInfo.InvariantCulture)

            End If

        Else
            wellknowndata = String.Empty
        End If


        ' Fewer than two commas means too few points for a shape, so the caller gets an empty
        ' string.
        If wellknowndata.Split(","c).Length < 3 Then
            Return String.Empty
        Else
            Return wellknowndata
        End If

    End Function
    ''' <summary>
    ''' Joins X and Y as "x y" pairs separated by bare commas and drops the trailing comma; an empty
    ''' collection returns an empty string. ToString here uses the current culture, unlike the other
    ''' builders.
    ''' </summary>
    Private Function LatLonPointsAsWellKnownDataLine(ByVal thePoints As Collection(Of PointShape)) As String
        Dim wellknowndata As String = String.Empty

        For Each point As PointShape In thePoints
            'no need to check for eye
            wellknowndata += point.X.ToString()
            wellknowndata += Space(1)
            wellknowndata += point.Y.ToString()
            wellknowndata += ","
        Next

        If wellknowndata.EndsWith(",") Then
            wellknowndata = wellknowndata.Substring(0, wellknowndata.Length - 1)
        End If
        Return wellknowndata
    End Function
    ''' <summary>
    ''' Produces one ring tracing a ring-shaped area when both collections hold exactly 36 points;
    ''' any other count returns an empty string. Every longitude is negated.
    ''' </summary>
    Private Function LatLonPointsAsWellKnownDataDonut(ByVal thePointsOuter As LatLonPointCollection, ByVal thePointsInner As LatLonPointCollection) As String

        If thePointsOuter.Count = 36 AndAlso thePointsInner.Count = 36 Then
            'Donut!!

            Dim WellknownDataOuter As String = String.Empty
            Dim wkd As String = String.Empty
            Dim cnt As Integer
            ' Outer ring is walked backwards from index 35 to 8 (28 points).
            For cnt = 35 To 8 Step -1
                wkd = String.Empty
                wkd += (-thePointsOuter(cnt).Lon).ToString(System.Globalization.CultureInfo.InvariantCulture)
                wkd += Space(1)
                wkd += thePointsOuter(cnt).Lat.ToString(System.Globalization.CultureInfo.InvariantCulture)
                wkd += ", "
                WellknownDataOuter += wkd  'Outer
            Next

            ' Crosses to the inner ring at index 8 and walks forward to 35, so index 8 forms the
            ' seam joining the two rings.
            For cnt = 8 To 35
                wkd = String.Empty
                wkd += (-thePointsInner(cnt).Lon).ToString(System.Globalization.CultureInfo.InvariantCulture)
                wkd += Space(1)
                wkd += thePointsInner(cnt).Lat.ToString(System.Globalization.CultureInfo.InvariantCulture)
                wkd += ", "
                WellknownDataOuter += wkd 'Inner
            Next

            ' Continues round the inner ring from 0 back to 8, closing it; inner index 8 therefore
            ' appears twice.
            For cnt = 0 To 8
                wkd = String.Empty
                wkd += (-thePointsInner(cnt).Lon).ToString(System.Globalization.CultureInfo.InvariantCulture)
                wkd += Space(1)
                wkd += thePointsInner(cnt).Lat.ToString(System.Globalization.CultureInfo.InvariantCulture)
                wkd += ", "
                WellknownDataOuter += wkd ' the 'eye' is added back to the inner
            Next

            ' Returns to outer index 8 and finishes backwards to 0, giving 28+28+9+9 = 74 pairs in
            ' all.
            For cnt = 8 To 0 Step -1

                wkd = String.Empty
                wkd += (-thePointsOuter(cnt).Lon).ToString(System.Globalization.CultureInfo.InvariantCulture)
                wkd += Space(1)
                wkd += thePointsOuter(cnt).Lat.ToString(System.Globalization.CultureInfo.InvariantCulture)
                wkd += ", "
                WellknownDataOuter += wkd  'Outer
            Next

            ' Strips the final ", " so the list ends on a coordinate.
            Return WellknownDataOuter.Remove(WellknownDataOuter.Length - 2, 2)
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Returns a fixed English abbreviation regardless of culture; any value outside 1–12 gives an
    ''' empty string.
    ''' </summary>
    Private Function MonthAbbreviation(ByVal monthNumber As Integer) As String
        Select Case monthNumber
            Case 1
                Return "Jan"
            Case 2
                Return "Feb"
            Case 3
                Return "Mar"
            Case 4
                Return "Apr"
            Case 5
                Return "May"
            Case 6
                Return "Jun"
            Case 7
                Return "Jul"
            Case 8
                Return "Aug"
            Case 9
                Return "Sep"
            Case 10
                Return "Oct"
            Case 11
                Return "Nov"
            Case 12
                Return "Dec"
            Case Else
                Return String.Empty
        End Select

    End Function

    Private Sub RemoveExistingMapLayer(ByVal layerName As String)

        For Each theOverlay As Overlay In Map.Overlays
            ' Names are compared after trimming and lower-casing both sides; overlays with no name
            ' are skipped.
            If theOverlay.Name IsNot Nothing AndAlso theOverlay.Name.Trim().ToLower() = layerName.Trim().ToLower() Then
                Map.Overlays.Remove(theOverlay)
                ' Only the first match is removed, and returning at once keeps the For Each from
                ' continuing over the collection it just changed.
                Return
            End If
        Next 'theOverlay
    End Sub
    Private Sub SetDefaultBasinExtents()
        ' Each rectangle is upper-left (lon, lat) then lower-right. The west and south Pacific
        ' boxes use longitudes down to -255 (-255 + 360 = 105°E), so they extend past the dateline
        ' toward the 360-offset country copy.
        _defaultAtlanticExtent = New RectangleShape(-90, 50, -50, 0)
        _defaultEastPacExtent = New RectangleShape(-140, 45, -100, 0)
        _defaultCentPacExtent = New RectangleShape(-180, 35, -130, 0)
        _defaultWestPacExtent = New RectangleShape(-255, 45, -180, 0)
        _defaultSouthPacExtent = New RectangleShape(-255, 0, -180, -45)
    End Sub

    ''' <summary>
    ''' Overwrites the passed settings object in place: tracks, labels, cone, wind rings and
    ''' watches/warnings are on; decision arc, wind swath, wind probabilities and the info box are
    ''' off.
    ''' </summary>
    Private Sub SetDisplayItemsDefaults(ByVal theSettings As DisplaySettings)
        theSettings.DisplayActualTrack = True
        theSettings.DisplayAnnotateText = True
        theSettings.DisplayCityNames = True
        theSettings.DisplayHourlyForecasts = True
        theSettings.DisplayPastTracks = True
        theSettings.DisplayForecastInfoLabels = True
        theSettings.DisplayDecisionArc = False
        theSettings.DisplayErrorCone = True
        theSettings.DisplayWindRings = True
        theSettings.DisplayWindSwath = False
        theSettings.DisplayWindProbabilities = False
        theSettings.DisplayWatchesWarnings = True
        theSettings.DisplayForecastInfoLabels = True
        theSettings.DisplayStormInfoBox = False
    End Sub
End Class
