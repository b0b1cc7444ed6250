' Draws storm tracks on the ThinkGeo map as named overlays: the positions of a training exercise,
' chosen by the current wizard step, and one advisory's forecast track in a given colour. A helper
' also reads a timestamp from a folder name. Both drawing routines build in-memory feature layers
' and style them by zoom range. They fill the layers with points, plus two-point line segments
' that join each position to the one before it, then add the overlay to Map under a fixed or given
' name after a removal step for that name. The exercise routine reads shared arrays in
' A_PublicSubs and writes negated longitudes back into them; the advisory routine negates
' longitudes only while drawing.
Imports Syncfusion.Windows.Forms.Tools
Imports System.Runtime.InteropServices
Imports Ellaza.mdlMapDrawing
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

Partial Public Class mapDraw_ThinkGeoV6
  Implements IStormRenderHelper, IDisposable

  ''' <summary>
  ''' Rebuilds the exercise overlay from the A_PublicSubs arrays for _wizardStep. Steps 1 and 2 show
  ''' single positions, step 3 shows the track, and step 4 adds the forecast track, then the map is
  ''' asked to refresh.
  ''' </summary>
  Private Sub ShowExerciseWizardStorm()
    Dim layerName As String = "_exerciseWizardStorm"

    ' Removing the old overlay first means each call replaces the earlier drawing instead of
    ' stacking a second overlay under the same key.
    If Map.Overlays.Contains(layerName) Then
      Map.Overlays.Remove(layerName)
    End If

    Dim stormPath As LineShape
    Dim startPoint As LatLonPoint
    Dim aPoint As Feature

    Dim layerOverlay As New LayerOverlay
    Dim lineLayer As New InMemoryFeatureLayer
    Dim pointShape As PointShape
    Dim pointsLayer As New InMemoryFeatureLayer

    ' ZoomLevel01 styles cover zoom levels 1 to 7, and ZoomLevel08 covers 8 to 20 with larger
    ' symbols, so points grow from 6 to 10 pixels when zoomed in.
    lineLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07
    lineLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Circle
    lineLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 6
    lineLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
    lineLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSolidBrush.Color = GeoColor.StandardColors.White
    lineLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.CenterPen.Color = GeoColor.SimpleColors.DarkBlue
    lineLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Color = GeoColor.SimpleColors.DarkBlue
    lineLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.CenterPen.Width = 0.3

    lineLayer.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

    lineLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Circle
    lineLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSize = 10
    lineLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
    lineLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSolidBrush.Color = GeoColor.StandardColors.White
    lineLayer.ZoomLevelSet.ZoomLevel08.DefaultLineStyle.CenterPen.Color = GeoColor.SimpleColors.DarkBlue
    lineLayer.ZoomLevelSet.ZoomLevel08.DefaultLineStyle.OuterPen.Color = GeoColor.SimpleColors.DarkBlue
    lineLayer.ZoomLevelSet.ZoomLevel08.DefaultLineStyle.CenterPen.Width = 0.3


    ' In ExerWizard1SngParams, index 1 is read as latitude and index 2 as longitude; PointShape
    ' takes x then y, so longitude goes first.
    If _wizardStep < 3 Then  'exercise is wizard step 1 or 2
      ' The sign is flipped in the shared array itself, so 75.5 becomes -75.5 and stays negative,
      ' and later calls do not flip it back.
      If A_PublicSubs.ExerWizard1SngParams(2) > 0 Then A_PublicSubs.ExerWizard1SngParams(2) = -A_PublicSubs.ExerWizard1SngParams(2)
      pointShape = New PointShape(A_PublicSubs.ExerWizard1SngParams(2), A_PublicSubs.ExerWizard1SngParams(1))
      aPoint = New Feature(pointShape)
      lineLayer.InternalFeatures.Add(aPoint)
      layerOverlay.Layers.Add(lineLayer)
    End If
    If _wizardStep = 2 Then
      If A_PublicSubs.ExerWizard2SngParams(2) > 0 Then A_PublicSubs.ExerWizard2SngParams(2) = -A_PublicSubs.ExerWizard2SngParams(2)
      pointShape = New PointShape(A_PublicSubs.ExerWizard2SngParams(2), A_PublicSubs.ExerWizard2SngParams(1))
      aPoint = New Feature(pointShape)
      lineLayer.InternalFeatures.Add(aPoint)
      layerOverlay.Layers.Add(lineLayer)
    End If


    ' Step 4 also runs this block, so the forecast track is drawn on top of the full step-3 track.
    If _wizardStep = 3 OrElse _wizardStep = 4 Then
      pointsLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07
      pointsLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Circle
      pointsLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 12
      pointsLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
      pointsLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSolidBrush.Color = GeoColor.StandardColors.Red

      pointsLayer.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
      pointsLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Circle
      pointsLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSize = 16
      pointsLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
      pointsLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSolidBrush.Color = GeoColor.StandardColors.Red

      ' Index 0 is never drawn, and the Lats length sets the count, so Lons must be at least that
      ' long. With Lats of length 6, positions 1 to 5 are drawn and joined by 4 segments.
      For x As Integer = 1 To (A_PublicSubs.ExerWizard3Lats.Length - 1)
        If A_PublicSubs.ExerWizard3Lons(x) > 0 Then A_PublicSubs.ExerWizard3Lons(x) = -A_PublicSubs.ExerWizard3Lons(x)
        If x > 1 Then
          ' WKT coordinates are "x y", so each pair is longitude then latitude, running from the
          ' current position back to the previous one.
          stormPath = New LineShape(String.Format(System.Globalization.CultureInfo.InvariantCulture, "LINESTRING ({0} {1}, {2} {3})", A_PublicSubs.ExerWizard3Lons(x), A_PublicSubs.ExerWizard3Lats(x), startPoint.Lon, startPoint.Lat))
          Dim aLine As New Feature(stormPath)
          lineLayer.InternalFeatures.Add(aLine)
        End If
        ' The selected advisory goes to pointsLayer as a larger red circle and every other
        ' position stays white on lineLayer. With ExerciseThisAdvisory = 3, position 3 is red and
        ' 1, 2, 4 and 5 are white.
        If x = A_PublicSubs.ExerciseThisAdvisory Then
          aPoint = New Feature(New PointShape(A_PublicSubs.ExerWizard3Lons(x), A_PublicSubs.ExerWizard3Lats(x)))
          pointsLayer.InternalFeatures.Add(aPoint)
        Else
          aPoint = New Feature(New PointShape(A_PublicSubs.ExerWizard3Lons(x), A_PublicSubs.ExerWizard3Lats(x)))
          lineLayer.InternalFeatures.Add(aPoint)
        End If
        startPoint = New LatLonPoint(A_PublicSubs.ExerWizard3Lats(x), A_PublicSubs.ExerWizard3Lons(x))

      Next
      layerOverlay.Layers.Add(lineLayer)
      layerOverlay.Layers.Add(pointsLayer)
    End If

    ' A fresh layer is created because the step-3 lineLayer is already in the overlay, so the
    ' forecast gets its own red and dark-red styles without restyling the track.
    If _wizardStep = 4 Then
      lineLayer = New InMemoryFeatureLayer
      lineLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level07
      lineLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolType = PointSymbolType.Circle
      lineLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSize = 6
      lineLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
      lineLayer.ZoomLevelSet.ZoomLevel01.DefaultPointStyle.SymbolSolidBrush.Color = GeoColor.StandardColors.Red
      lineLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.CenterPen.Color = GeoColor.SimpleColors.DarkRed
      lineLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Color = GeoColor.SimpleColors.DarkRed
      lineLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.CenterPen.Width = 0.3

      lineLayer.ZoomLevelSet.ZoomLevel08.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

      lineLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolType = PointSymbolType.Circle
      lineLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSize = 10
      lineLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolPen.Color = GeoColor.SimpleColors.Black
      lineLayer.ZoomLevelSet.ZoomLevel08.DefaultPointStyle.SymbolSolidBrush.Color = GeoColor.StandardColors.Red
      lineLayer.ZoomLevelSet.ZoomLevel08.DefaultLineStyle.CenterPen.Color = GeoColor.SimpleColors.DarkRed
      lineLayer.ZoomLevelSet.ZoomLevel08.DefaultLineStyle.OuterPen.Color = GeoColor.SimpleColors.DarkRed
      lineLayer.ZoomLevelSet.ZoomLevel08.DefaultLineStyle.CenterPen.Width = 0.3


      ' Reads the eight forecast slots 0 to 7 from the row for the selected advisory, writing
      ' negated longitudes back into that row like the step-3 loop.
      For x As Integer = 0 To 7
        If A_PublicSubs.ExerWizard4Fcsts(A_PublicSubs.ExerciseThisAdvisory, x).Lon > 0 Then A_PublicSubs.ExerWizard4Fcsts(A_PublicSubs.ExerciseThisAdvisory, x).Lon = A_PublicSubs.ExerWizard4Fcsts(A_PublicSubs.ExerciseThisAdvisory, x).Lon * -1
        aPoint = New Feature(New PointShape(A_PublicSubs.ExerWizard4Fcsts(A_PublicSubs.ExerciseThisAdvisory, x).Lon, A_PublicSubs.ExerWizard4Fcsts(A_PublicSubs.ExerciseThisAdvisory, x).Lat))
        lineLayer.InternalFeatures.Add(aPoint)
        ' At x = 0, startPoint still holds the last step-3 position, but no segment is drawn, so
        ' the forecast track starts unjoined from the exercise track.
        If x > 0 Then
          stormPath = New LineShape(String.Format(System.Globalization.CultureInfo.InvariantCulture, "LINESTRING ({0} {1}, {2} {3})", A_PublicSubs.ExerWizard4Fcsts(A_PublicSubs.ExerciseThisAdvisory, x).Lon, A_PublicSubs.ExerWizard4Fcsts(A_PublicSubs.ExerciseThisAdvisory, x).Lat, startPoint.Lon, startPoint.Lat))
          Dim aLine As New Feature(stormPath)
          lineLayer.InternalFeatures.Add(aLine)
        End If
        startPoint = New LatLonPoint(A_PublicSubs.ExerWizard4Fcsts(A_PublicSubs.ExerciseThisAdvisory, x).Lat, A_PublicSubs.ExerWizard4Fcsts(A_PublicSubs.ExerciseThisAdvisory, x).Lon)
      Next

      layerOverlay.Layers.Add(lineLayer)
    End If

    layerOverlay.Name = layerName
    Me.Map.Overlays.Add(layerName, layerOverlay)
    ' RefreshMap is raised here so the new overlay appears without the caller redrawing.
    RaiseEvent RefreshMap()

  End Sub

  ''' <summary>
  ''' Draws one advisory's forecasts in lineColor. Full forecasts become labelled points joined by
  ''' segments, and interpolated hourly forecasts become segments, with a small square every sixth
  ''' hour when hourly display is on.
  ''' </summary>
  Private Sub ShowOverlayTrack(theAdvisory As Advisory, lineColor As GeoColor, layerName As String)
    Dim lineLayer As New LayerOverlay
    Dim hours As Integer = 0
    Dim aPoint As Feature
    Dim stormPath As LineShape
    Dim stormLayer As InMemoryFeatureLayer
    Dim pointLayer As InMemoryFeatureLayer
    Dim advisoryNumberLayer As InMemoryFeatureLayer
    ' startPoint is read as "no earlier position" while both its coordinates are 0; see the check
    ' before adding the first segment.
    Dim startPoint As New LatLonPoint

    stormLayer = New InMemoryFeatureLayer
    pointLayer = New InMemoryFeatureLayer
    advisoryNumberLayer = New InMemoryFeatureLayer

    advisoryNumberLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

    ' The column has to exist in the layer's schema before features set
    ' ColumnValues("advisoryNumber") and before the text style labels by that column.
    advisoryNumberLayer.Open()
    advisoryNumberLayer.Columns.Add(New FeatureSourceColumn("advisoryNumber"))
    advisoryNumberLayer.Close()

    ' Each full-forecast point is labelled with its advisory number in 7-point bold black text on
    ' a white box outlined in lineColor, with a 2-pixel margin.
    advisoryNumberLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle = New TextStyle("advisoryNumber", New GeoFont("Arial", 7, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.StandardColors.Black))
    advisoryNumberLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.Mask = New AreaStyle(New GeoPen(lineColor, 0.5), New GeoSolidBrush(GeoColor.SimpleColors.White))
    advisoryNumberLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.MaskMargin = 2
    ' Overlapping and duplicate labels are allowed, so every full forecast keeps its label even
    ' when the points crowd together.
    advisoryNumberLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.OverlappingRule = LabelOverlappingRule.AllowOverlapping
    advisoryNumberLayer.ZoomLevelSet.ZoomLevel01.DefaultTextStyle.DuplicateRule = LabelDuplicateRule.UnlimitedDuplicateLabels

    advisoryNumberLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.CenterPen.Color = lineColor
    advisoryNumberLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Color = lineColor

    ' pointLayer holds both the six-hour squares, drawn with the area style, and their segments,
    ' drawn with the line style, all in lineColor.
    pointLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20

    pointLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color = lineColor
    pointLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.OutlinePen.Color = lineColor

    pointLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.CenterPen.Color = lineColor
    pointLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Color = lineColor


    stormLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
    stormLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.CenterPen.Color = lineColor
    stormLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen.Color = lineColor


    For Each forecast As StormForecast In theAdvisory.Forecasts
      ' A forecast at the same position as startPoint is skipped so no zero-length segment is
      ' drawn.
      If forecast.LatLon.Lat = startPoint.Lat AndAlso forecast.LatLon.Lon = startPoint.Lon Then
        ' No need to draw if the two forecasts are equal.
      ElseIf forecast.Interpolated Then
        ' hours counts interpolated forecasts since the last full forecast, which resets it to 0.
        hours = hours + 1
        If MapDisplaySettings.DisplayHourlyForecasts Then
          ' After a full forecast, interpolated hours 1 to 5 add plain segments to stormLayer,
          ' hour 6 adds a square and segment to pointLayer, 7 to 11 add segments again, and 12
          ' adds a square.
          If hours Mod 6 = 0 Then
            ' The square is centred on the negated longitude, with corners FORECAST_POINT_SIZE
            ' away on each axis: upper-left first, then lower-right.
            aPoint = New Feature(New RectangleShape(-forecast.LatLon.Lon - FORECAST_POINT_SIZE, forecast.LatLon.Lat + FORECAST_POINT_SIZE, -forecast.LatLon.Lon + FORECAST_POINT_SIZE, forecast.LatLon.Lat - FORECAST_POINT_SIZE))
            Dim areaString As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, "LINESTRING ({0} {1}, {2} {3})", -forecast.LatLon.Lon, forecast.LatLon.Lat, -startPoint.Lon, startPoint.Lat)
            stormPath = New LineShape(areaString)
            Dim aLine As New Feature(stormPath)

            ' Each edit opens the layer, wraps the adds in a transaction, commits, and closes
            ' again, so the layer is always closed between forecasts.
            pointLayer.Open()
            pointLayer.EditTools.BeginTransaction()
            pointLayer.EditTools.Add(aPoint)
            pointLayer.EditTools.Add(aLine)
            pointLayer.EditTools.CommitTransaction()
            pointLayer.Close()

            startPoint = forecast.LatLon
          Else
            ' Longitudes are negated here while drawing rather than stored, so a stored 80 is
            ' drawn at x = -80.
            Dim aString As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, "LINESTRING ({0} {1}, {2} {3})", -forecast.LatLon.Lon, forecast.LatLon.Lat, -startPoint.Lon, startPoint.Lat)
            aPoint = New Feature(New LineShape(aString))
            stormLayer.Open()
            stormLayer.EditTools.BeginTransaction()
            stormLayer.EditTools.Add(aPoint)
            stormLayer.EditTools.CommitTransaction()
            stormLayer.Close()
          End If
        Else
          ' The start point stays on the last full forecast, so the next one is joined to it.
          Continue For
        End If
      Else

        'create layer for the currentfull advisory
        aPoint = New Feature(New PointShape(-forecast.LatLon.Lon, forecast.LatLon.Lat))
        aPoint.ColumnValues("advisoryNumber") = theAdvisory.AdvisoryNumber
        ' The segment joins this full forecast to the previous position, which is the last
        ' interpolated point when hourly display is on, or the previous full forecast when it is
        ' off.
        Dim areaString As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, "LINESTRING ({0} {1}, {2} {3})", -forecast.LatLon.Lon, forecast.LatLon.Lat, -startPoint.Lon, startPoint.Lat)
        stormPath = New LineShape(areaString)
        Dim aLine As New Feature(stormPath)

        advisoryNumberLayer.Open()
        advisoryNumberLayer.EditTools.BeginTransaction()
        advisoryNumberLayer.EditTools.Add(aPoint)
        ' The first position has no earlier one to join.
        If startPoint.Lat <> 0 OrElse startPoint.Lon <> 0 Then advisoryNumberLayer.EditTools.Add(aLine)
        advisoryNumberLayer.EditTools.CommitTransaction()
        advisoryNumberLayer.Close()

        ' Restarting the count at 0 keeps the six-hour squares aligned to six-hour steps after
        ' each full forecast.
        hours = 0
      End If
      ' Not reached for interpolated forecasts while hourly display is off, because of the
      ' Continue For above.
      startPoint = forecast.LatLon

    Next

    ' pointLayer, stormLayer and advisoryNumberLayer are added in this order.
    lineLayer.Layers.Add(pointLayer)
    lineLayer.Layers.Add(stormLayer)
    lineLayer.Layers.Add(advisoryNumberLayer)
    lineLayer.Name = layerName

    ' The removal happens before the add, so a second call with the same name replaces the earlier
    ' track instead of clashing on the overlay key.
    RemoveExistingMapLayer(lineLayer.Name)
    Map.Overlays.Add(layerName, lineLayer)

  End Sub

  ''' <summary>
  ''' Stores in _archiveWindProbsFileDate a date and hour read from the last segment of path, which
  ''' must be an existing directory.
  ''' </summary>
  Private Sub WindProbsFileDate(path As String)
    Dim pathElements() As String = path.Split("\")

    ' If the directory is missing, the method returns before assigning, so
    ' _archiveWindProbsFileDate keeps its earlier value.
    If Not IO.Directory.Exists(path) Then
      Return
    End If

    Dim dateElements() As String
    Dim fileDate As Date
    ' If the name has no single dot or its second part is not numeric, fileDate stays at the
    ' default Date value and that value is stored.
    If pathElements.Length > 1 Then
      Dim fileName As String = pathElements(pathElements.Length - 1)
      dateElements = fileName.Split(".")
      If dateElements.Length = 2 Then
        If IsNumeric(dateElements(1)) Then
          ' The digits after the dot are read by position: four for the year, two for the month,
          ' two for the day, and the ninth and tenth as the hour added below.
          fileDate = New Date(dateElements(1).Substring(0, 4), dateElements(1).Substring(4, 2), dateElements(1).Substring(6, 2))
          fileDate = fileDate.AddHours(CInt(dateElements(1).Substring(8, 2)))
        End If
      End If
    End If
    _archiveWindProbsFileDate = fileDate

  End Sub

End Class
