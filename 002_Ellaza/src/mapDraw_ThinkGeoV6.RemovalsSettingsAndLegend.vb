' Removes map overlays by kind or by storm name, swaps the current and default display settings,
' and builds the text legends drawn in the lower-left corner of the map. Overlay removal matches
' substrings of overlay names, walks Map.Overlays from last to first, and then forces a garbage
' collection. Each legend method creates a LegendAdornmentLayer with a white background and gets
' its vertical offset from LegendOffset using the layer's name. It then fills the layer with
' LegendItems, sizes it to the map width and swaps it into Map.AdornmentOverlay under that name,
' so calling the same method again replaces the earlier legend.
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition
Imports System.Windows
Imports System.Data.SqlClient
Imports System.Drawing
Imports Ellaza.A_PublicSubs
Imports Syncfusion.Windows.Forms
Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper
    Implements IDisposable


    ''' <summary>
    ''' Removes every overlay whose name marks it as belonging to the given kind of layer. A kind is
    ''' identified only by fixed substrings such as "_Rain_Day_" or "_Tides", plus whether
    ''' "_archive" appears in the name.
    ''' </summary>
    Public Sub RemoveLayer(ByVal layer As LayerType)

        ' A LayerType that has no Case here removes nothing, but GC.Collect below still runs.
        Select Case layer
            ' ArchivedFloods removes archived "_Floods_" overlays, and Floods removes the
            ' ones without "_archive". Each current kind excludes "_archive" and each archive kind
            ' requires it, so the two never remove the same overlay.
            Case LayerType.ArchivedFloods
                ' The loop runs from the last index down to 0 so that RemoveAt only shifts
                ' overlays that have already been checked, and no overlay is skipped.
                For i = Map.Overlays.Count - 1 To 0 Step -1
                    ' Overlays without a name are passed over, because calling Contains on Nothing
                    ' would throw.
                    If Map.Overlays(i).Name Is Nothing Then Continue For
                    If Map.Overlays(i).Name.Contains("_Floods_") AndAlso Map.Overlays(i).Name.Contains("_archive") Then
                        Map.Overlays.RemoveAt(i)
                    End If
                Next

            Case LayerType.ArchivedRain
                For i = Map.Overlays.Count - 1 To 0 Step -1
                    If Map.Overlays(i).Name Is Nothing Then Continue For
                    If Map.Overlays(i).Name.Contains("_Rain_Day_") AndAlso Map.Overlays(i).Name.Contains("_archive") Then
                        Map.Overlays.RemoveAt(i)
                    End If
                Next

            Case LayerType.ArchivedRiverGages
                For i = Map.Overlays.Count - 1 To 0 Step -1
                    If Map.Overlays(i).Name Is Nothing Then Continue For
                    If Map.Overlays(i).Name.Contains("_RiverGages") AndAlso Map.Overlays(i).Name.Contains("_archive") Then
                        Map.Overlays.RemoveAt(i)
                    End If
                Next

            Case LayerType.ArchivedTides
                For i = Map.Overlays.Count - 1 To 0 Step -1
                    If Map.Overlays(i).Name Is Nothing Then Continue For
                    If Map.Overlays(i).Name.Contains("_Tides") AndAlso Map.Overlays(i).Name.Contains("_archive") Then
                        Map.Overlays.RemoveAt(i)
                    End If
                Next

            Case LayerType.ArchivedWindProbs
                For i = Map.Overlays.Count - 1 To 0 Step -1
                    If Map.Overlays(i).Name Is Nothing Then Continue For
                    ' An archived wind-probability overlay must contain "_archive" and any one of
                    ' the 34, 50 or 64 suffixes, anywhere in its name.
                    If Map.Overlays(i).Name.Contains("_archive") Then
                        If Map.Overlays(i).Name.Contains("_WindProbabilities34") OrElse Map.Overlays(i).Name.Contains("_WindProbabilities50") OrElse Map.Overlays(i).Name.Contains("_WindProbabilities64") Then
                            Map.Overlays.RemoveAt(i)
                        End If
                    End If
                Next


            Case LayerType.Floods
                For i = Map.Overlays.Count - 1 To 0 Step -1
                    If Map.Overlays(i).Name Is Nothing Then Continue For
                    If Map.Overlays(i).Name.Contains("_Floods_") AndAlso Not Map.Overlays(i).Name.Contains("_archive") Then
                        Map.Overlays.RemoveAt(i)
                    End If
                Next

            Case LayerType.Rain
                For i = Map.Overlays.Count - 1 To 0 Step -1
                    If Map.Overlays(i).Name Is Nothing Then Continue For
                    If Map.Overlays(i).Name.Contains("_Rain_Day_") AndAlso Not Map.Overlays(i).Name.Contains("_archive") Then
                        Map.Overlays.RemoveAt(i)
                    End If
                Next

            Case LayerType.RiverGages
                For i = Map.Overlays.Count - 1 To 0 Step -1
                    If Map.Overlays(i).Name Is Nothing Then Continue For
                    If Map.Overlays(i).Name.Contains("_RiverGages") AndAlso Not Map.Overlays(i).Name.Contains("_archive") Then
                        Map.Overlays.RemoveAt(i)
                    End If
                Next

            Case LayerType.Tides
                For i = Map.Overlays.Count - 1 To 0 Step -1
                    If Map.Overlays(i).Name Is Nothing Then Continue For
                    If Map.Overlays(i).Name.Contains("_Tides") AndAlso Not Map.Overlays(i).Name.Contains("_archive") Then
                        Map.Overlays.RemoveAt(i)
                    End If
                Next

            Case LayerType.WindProbs
                For i = Map.Overlays.Count - 1 To 0 Step -1
                    If Map.Overlays(i).Name Is Nothing Then Continue For
                    ' Unlike the other cases, this one compares whole names. Only overlays named
                    ' exactly "_WindProbabilities34", "_WindProbabilities50" or
                    ' "_WindProbabilities64" are removed, so a name with extra text, such as one
                    ' carrying "_archive", stays.
                    Select Case Map.Overlays(i).Name

                        Case "_WindProbabilities34", "_WindProbabilities50", "_WindProbabilities64"
                            Map.Overlays.RemoveAt(i)
                    End Select

                Next
        End Select

        ' Asks the runtime for an immediate full collection, so memory held by the removed
        ' overlays can be reclaimed right away.
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Entry point for IStormRenderHelper. A null storm is ignored, and otherwise the work goes to
    ''' the name-and-year overload.
    ''' </summary>
    Public Sub RemoveStormLayers(ByVal theStorm As Storm) Implements IStormRenderHelper.RemoveStormLayers
        If theStorm Is Nothing Then Exit Sub
        RemoveStormLayers(theStorm.Name, theStorm.Year)

    End Sub

    Public Sub RemoveStormLayers(ByVal stormName As String, ByVal stormYear As Integer)
        ' A null, empty or whitespace name exits early. Without this check, Contains("") would be
        ' true for every overlay and all named overlays would be removed.
        If String.IsNullOrWhiteSpace(stormName) OrElse Not IsNumeric(stormYear) Then Exit Sub
        For i = Map.Overlays.Count - 1 To 0 Step -1
            If Not Map.Overlays(i).Name Is Nothing Then
                ' The match is a case-insensitive substring test against the trimmed name. For
                ' example, " Ike " becomes "ike" and matches an overlay named "Storm_IKE_track".
                ' The year takes no part in the match.
                If Map.Overlays(i).Name.ToLower.Contains(stormName.ToLower.Trim) Then
                    Map.Overlays.RemoveAt(i)
                End If
            End If
        Next

        GC.Collect()
    End Sub

#Region "Display Settings and Legend"

    Public Sub SetCurrentDisplaySettingsAsDefault()
        ' Stores the result of Clone rather than the MapDisplaySettings reference itself.
        DefaultDisplaySettings = MapDisplaySettings.Clone()
    End Sub

    Public Sub SetDefaultDisplaySettingsAsCurrent()
        ' The reverse of SetCurrentDisplaySettingsAsDefault: the current settings become a Clone
        ' of the defaults.
        MapDisplaySettings = DefaultDisplaySettings.Clone()
    End Sub

    Public Sub SetMapStandardExtent(ByVal ULLon As Single, ByVal ULLat As Single, ByVal LRLon As Single, ByVal LRLat As Single)
        ' Longitudes are used as X and latitudes as Y. The upper-left corner supplies min X and
        ' max Y, and the lower-right corner supplies max X and min Y. The shape is only stored in
        ' _standardExtent here.
        _standardExtent = New RectangleShape(ULLon, ULLat, LRLon, LRLat)
    End Sub

    Public Shared Function WindowsColorFromThinkGeoColor(ByVal theGeoColor As GeoColor) As Color
        ' Goes through a Win32 COLORREF integer, which has no alpha channel. For example, a
        ' half-transparent GeoColor comes back as a fully opaque Color with the same red, green
        ' and blue values.
        Return ColorTranslator.FromWin32(GeoColor.ToWin32(theGeoColor))
    End Function

    ''' <summary>
    ''' Adds the single-line "_DecisionArc" legend. An empty or null location adds nothing and
    ''' leaves any existing decision-arc legend unchanged.
    ''' </summary>
    Private Sub LegendItem_DecisionArc(ByVal location As String, ByVal clearanceTime As Integer, ByVal stormSpeed As Integer)
        If String.IsNullOrEmpty(location) Then Exit Sub
        Dim layerName As [String] = "_DecisionArc"
        Dim _legendLayer As New LegendAdornmentLayer()
        _legendLayer.Name = layerName
        _legendLayer.BackgroundMask = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.White, GeoColor.SimpleColors.White)
        _legendLayer.Location = AdornmentLocation.LowerLeft
        'AdornmentLayer.YOffsetInPixel property is to offset the top location of the adornment layer.
        _legendLayer.YOffsetInPixel = LegendOffset(layerName)
        ' One text line tall plus 4 pixels, matching the single title item below.
        _legendLayer.Height = _lineHeight + 4

        ' With location "X", clearanceTime 12 and stormSpeed 10, the text becomes "Decision Arc
        ' for: X - Evacuation Clearance Time: 12 hours   Average Storm Forward Speed: 10 kts".
        Dim legDesc As String = "Decision Arc for: "
        legDesc &= location
        legDesc &= " - Evacuation Clearance Time: "
        legDesc &= clearanceTime.ToString()
        legDesc &= " hours   Average Storm Forward Speed: " & stormSpeed & " kts"
        Dim title As New LegendItem()

        title.TextStyle = New TextStyle(legDesc, New GeoFont("Arial", 9, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.SimpleColors.Black))
        title.ImageJustificationMode = LegendImageJustificationMode.JustifiedToLeft
        title.Height = 14
        title.TextLeftPadding = 0
        title.TextTopPadding = 4
        title.TextBottomPadding = 1
        title.TopPadding = 0
        title.BottomPadding = 0
        title.LeftPadding = 7

        _legendLayer.LegendItems.Add(title)
        ' The layer is made as wide as the map, so the white background mask runs across the full
        ' bottom edge.
        _legendLayer.Width = Map.Width
        'All LegendAdornmentLayers must be marked as visible before being sent to the AdornmentOverlay
        _legendLayer.IsVisible = True
        ' Removing any layer of the same name before adding keeps just one legend per name, so
        ' each call replaces the earlier legend instead of stacking a second one.
        If Map.AdornmentOverlay.Layers.Contains(_legendLayer.Name) Then
            Map.AdornmentOverlay.Layers.Remove(_legendLayer.Name)
        End If
        Map.AdornmentOverlay.Layers.Add(_legendLayer.Name, _legendLayer)
    End Sub


    ''' <summary>
    ''' Adds the "_FloodLegend" layer: a title line describing the current flood outlook, then an
    ''' image item showing the outlook key.
    ''' </summary>
    Private Sub LegendItem_Floods()
        Dim layerName As [String] = "_FloodLegend"
        Dim _legendLayer As New LegendAdornmentLayer()
        _legendLayer.Name = layerName
        _legendLayer.BackgroundMask = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.White, GeoColor.SimpleColors.White)
        _legendLayer.Location = AdornmentLocation.LowerLeft
        'AdornmentLayer.YOffsetInPixel property is to offset the top location of the adornment layer.
        _legendLayer.YOffsetInPixel = LegendOffset(layerName)
        _legendLayer.Height = _lineHeight + 4

        Dim legDesc As String

        ' The title text is chosen in three steps. The long wording is the default, the shorter
        ' wording is used when IsScreenFontMedium is true, and the no-data message replaces either
        ' of them last, so it always wins when FloodDataExists is false.
        legDesc = "River Flood Outlook for 5-day period beginning " & _currentFlood.FloodDate.ToShortDateString & " " & _currentFlood.FloodDate.ToShortTimeString & " " & TimeZoneAbbreviation(Now())
        If IsScreenFontMedium() Then
            legDesc = "River Flood Outlook: 5-days begin " & _currentFlood.FloodDate.ToShortDateString & " " & _currentFlood.FloodDate.ToShortTimeString & " " & TimeZoneAbbreviation(Now())
        End If
        If Not _currentFlood.FloodDataExists Then
            legDesc = "No current flood data"
        End If
        Dim title As New LegendItem()

        title.TextStyle = New TextStyle(legDesc, New GeoFont("Arial", 9, DrawingFontStyles.Bold), New GeoSolidBrush(GeoColor.SimpleColors.Black))
        title.ImageJustificationMode = LegendImageJustificationMode.JustifiedToLeft
        title.Height = 14
        title.TextLeftPadding = 0
        title.TextTopPadding = 6
        title.TextBottomPadding = 1
        title.TopPadding = 0
        title.BottomPadding = 0
        title.LeftPadding = 7

        _legendLayer.LegendItems.Add(title)

        ' LegendItemImage

        Dim li As New LegendItem()
        ' The key image is read from LegendImages under the application data directory and added
        ' as the second item, after the title.
        li.ImageStyle = New PointStyle(New GeoImage(Folders.HurrevacAppDataDirectory & "\LegendImages\Legend-FloodOutlook.png"))
        li.ImageJustificationMode = LegendImageJustificationMode.JustifiedCenter
        li.ImageLeftPadding = 374
        li.ImageTopPadding = 5
        li.ImageBottomPadding = 0
        li.BottomPadding = 0


        _legendLayer.LegendItems.Add(li)

        _legendLayer.Width = Map.Width
        'All LegendAdornmentLayers must be marked as visible before being sent to the AdornmentOverlay
        _legendLayer.IsVisible = True
        If Map.AdornmentOverlay.Layers.Contains(_legendLayer.Name) Then
            Map.AdornmentOverlay.Layers.Remove(_legendLayer.Name)
        End If
        Map.AdornmentOverlay.Layers.Add(_legendLayer.Name, _legendLayer)
    End Sub

    ''' <summary>
    ''' Adds the "_NHCDisclaimerLegend" layer, which holds a fixed three-line disclaimer in
    ''' regular-weight text.
    ''' </summary>
    Private Sub LegendItem_NHCDisclaimer()
        Dim layerName As [String] = "_NHCDisclaimerLegend"
        Dim _legendLayer As New LegendAdornmentLayer()
        _legendLayer.Name = layerName
        _legendLayer.BackgroundMask = AreaStyles.CreateSimpleAreaStyle(GeoColor.SimpleColors.White, GeoColor.SimpleColors.White)
        _legendLayer.Location = AdornmentLocation.LowerLeft
        'AdornmentLayer.YOffsetInPixel property is to offset the top location of the adornment layer.
        _legendLayer.YOffsetInPixel = LegendOffset(layerName)
        ' Sized at two line heights, compared with one line plus 4 pixels for the single-line
        ' legends.
        _legendLayer.Height = _lineHeight * 2
        Dim title As LegendItem

        Dim legDesc As String


        ' Each LegendItem draws its text as its own row, so the disclaimer is split into three
        ' items added in reading order. The breaks fall mid-sentence, so changing the order of
        ' these blocks would scramble the text.
        legDesc = "National Hurricane Center Disclaimer: Wind range contours show the maximum extent of winds expected in each quadrant. "
        title = New LegendItem()
        title.TextStyle = New TextStyle(legDesc, New GeoFont("Arial", 9, DrawingFontStyles.Regular), New GeoSolidBrush(GeoColor.SimpleColors.Black))
        title.ImageJustificationMode = LegendImageJustificationMode.JustifiedToLeft
        title.Height = 14
        title.TextLeftPadding = 0
        title.TextTopPadding = 1
        title.TextBottomPadding = 1
        title.TopPadding = 0
        title.BottomPadding = 0
        title.LeftPadding = 4
        _legendLayer.LegendItems.Add(title)

        legDesc = "Users are cautioned that winds vary greatly within each quadrant. For quadrants extending over land and water, over water values "
        title = New LegendItem()
        title.TextStyle = New TextStyle(legDesc, New GeoFont("Arial", 9, DrawingFontStyles.Regular), New GeoSolidBrush(GeoColor.SimpleColors.Black))
        title.ImageJustificationMode = LegendImageJustificationMode.JustifiedToLeft
        title.Height = 14
        title.TextLeftPadding = 0
        title.TextTopPadding = 1
        title.TextBottomPadding = 1
        title.TopPadding = 0
        title.BottomPadding = 0
        title.LeftPadding = 4
        _legendLayer.LegendItems.Add(title)


        legDesc = "are used, which may make the extent of inland wind radii appear unrealistically large."
        title = New LegendItem()
        title.TextStyle = New TextStyle(legDesc, New GeoFont("Arial", 9, DrawingFontStyles.Regular), New GeoSolidBrush(GeoColor.SimpleColors.Black))
        title.ImageJustificationMode = LegendImageJustificationMode.JustifiedToLeft
        title.Height = 14
        title.TextLeftPadding = 0
        title.TextTopPadding = 1
        title.TextBottomPadding = 1
        title.TopPadding = 0
        title.BottomPadding = 0
        title.LeftPadding = 4
        _legendLayer.LegendItems.Add(title)

        _legendLayer.Width = Map.Width
        'All LegendAdornmentLayers must be marked as visible before being sent to the AdornmentOverlay
        _legendLayer.IsVisible = True
        If Map.AdornmentOverlay.Layers.Contains(_legendLayer.Name) Then
            Map.AdornmentOverlay.Layers.Remove(_legendLayer.Name)
        End If
        Map.AdornmentOverlay.Layers.Add(_legendLayer.Name, _legendLayer)
    End Sub
#End Region

End Class
