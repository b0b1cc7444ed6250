Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

<Collection("Program")>
Public Class GisTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    ' Job 44: the base map holds the land, state, county and lake shapefiles of the data folder (the
    ' counties over the states' land, so that they show when zoomed in), the second countries layer
    ' shifted by 360 degrees for the date line.
    <Fact>
    Public Sub BaseMapLoadsTheShapefiles()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim shapes As List(Of ShapeFileFeatureLayer) = CType(f.StormMap.Overlays("DEFAULT_MapBase"), LayerOverlay).Layers.OfType(Of ShapeFileFeatureLayer)().ToList()
        Assert.Equal({"countrieswoUS.shp", "countrieswoUS2.shp", "states.shp", "counties.shp", "states.shp", "lakes.shp"},
                     shapes.Select(Function(l) Path.GetFileName(l.ShapePathFilename.Replace("\", "/"))).ToArray())
        Assert.All(shapes, Sub(l) Assert.StartsWith(_host.AppData, l.ShapePathFilename.Replace("\", "/")))
        Assert.Equal(360, CType(shapes(1).FeatureSource.Projection, Global.Ellaza.OffsetProjection).offset)
    End Sub

    Private Function ExportItem(ByVal f As Global.Ellaza.Ellaza, ByVal startsWith As String, ByVal target As String) As String
        Dim g As New Global.Ellaza.GISFileForm
        g.Show()
        Try
            Dim i As Integer = g.GISFieldList.Items.Cast(Of Object).ToList().FindIndex(Function(x) x.ToString().Contains(startsWith))
            Assert.True(i >= 0, String.Join(" | ", g.GISFieldList.Items.Cast(Of Object)))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            SaveAs(target)
            g.GISFieldList.SelectedIndex = i
            _host.Pump(100)
        Finally
            g.Close()
        End Try
        Return target
    End Function

    ' Job 45: the wind ranges of the shown hour export as polygons in the three GIS formats: the
    ' 34-kt area of TALON advisory 3 lies around its centre (27.1N 86.45W), out to about 100 nm.
    <Theory>
    <InlineData(".shp")>
    <InlineData(".mif")>
    <InlineData(".gen")>
    Public Sub WindRangesExportToGisFormats(ByVal ext As String)
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        SetChecked(f.ActiveTreeView, "TALON", True)
        PressButton(f.NextAdvisoryButton, MouseButtons.Right)
        Dim target As String = ExportItem(f, "Wind ranges from hr 0", Path.Combine(_host.DataRoot, "gis" & ext.Substring(1), "winds" & ext))
        Dim pts As New List(Of PointF)
        If ext = ".shp" Then
            Dim b() As Byte = File.ReadAllBytes(target)
            Assert.Equal(b.Length, 2 * BigEndian(b, 24))
            Assert.Equal(5, BitConverter.ToInt32(b, 32))
            pts.Add(New PointF(CSng(BitConverter.ToDouble(b, 36)), CSng(BitConverter.ToDouble(b, 44))))
            pts.Add(New PointF(CSng(BitConverter.ToDouble(b, 52)), CSng(BitConverter.ToDouble(b, 60))))
            Assert.Equal(100 + 8 * 3, New FileInfo(Path.ChangeExtension(target, ".shx")).Length)
            Assert.Equal(3, BitConverter.ToInt32(File.ReadAllBytes(Path.ChangeExtension(target, ".dbf")), 4))
            Assert.StartsWith("GEOGCS", File.ReadAllText(Path.ChangeExtension(target, ".prj")))
        Else
            For Each line As String In File.ReadAllLines(target)
                Dim parts() As String = line.Split({" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim x, y As Single
                If parts.Length = 2 AndAlso Single.TryParse(parts(0), NumberStyles.Float, CultureInfo.InvariantCulture, x) AndAlso
                   Single.TryParse(parts(1), NumberStyles.Float, CultureInfo.InvariantCulture, y) Then pts.Add(New PointF(x, y))
            Next
            If ext = ".mif" Then Assert.Equal({"39", "58", "74"}, File.ReadAllLines(Path.ChangeExtension(target, ".mid")).Where(Function(l) l <> "").ToArray())
        End If
        Assert.InRange(pts.Max(Function(p) p.Y), 28.4, 28.9)
        Assert.InRange(pts.Min(Function(p) p.Y), 25.6, 26.2)
        Assert.InRange(pts.Max(Function(p) p.X), -85.1, -84.6)
    End Sub

    Private Shared Function BigEndian(ByVal b() As Byte, ByVal at As Integer) As Integer
        Return (CInt(b(at)) << 24) Or (CInt(b(at + 1)) << 16) Or (CInt(b(at + 2)) << 8) Or b(at + 3)
    End Function

    ' GIS rule: the forecast track exports its forecast points and line (.gen: one "id, lon,lat" line
    ' per point) at the forecast positions, also when a forecast time falls at midnight.
    <Fact>
    Public Sub ForecastTrackExportsTheForecastPositions()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        SetChecked(f.ActiveTreeView, "TALON", True)
        PressButton(f.NextAdvisoryButton, MouseButtons.Right)
        Dim target As String = ExportItem(f, "Forecasted storm track", Path.Combine(_host.DataRoot, "gistrack", "track.gen"))
        Dim pts As String = File.ReadAllText(Path.Combine(_host.DataRoot, "gistrack", "track_p.gen"))
        Assert.Contains("-86.45,27.10", pts)
        Assert.Contains("-86.25,28.20", pts)
        Assert.Contains("-85.90,29.30", pts)
    End Sub

    ' GIS rule: the rain day shown is offered and exports its polygons (.gen: one "id, lon,lat" line
    ' per point): Rain ticked, day 1 of LATEST.qpf (first point 29.3N 87.0W); Day 2 chosen before Rain
    ' is ticked, day 2 (30.0N 88.0W); an archived rain file, its day 1 also after Day 3 was shown in
    ' the Current tree.
    <Fact>
    Public Sub ShownRainDayExportsItsPolygons()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim days As TreeNodeAdvCollection = TestTools.NodeWith(f.ActiveTreeView.Nodes, "Rain").Nodes
        SetChecked(f.ActiveTreeView, "Rain", True)
        Try
            Dim target As String = ExportItem(f, "HPC rainfall forecast - Day 1", Path.Combine(_host.DataRoot, "gisrain", "rain.gen"))
            Assert.Contains("-87.00,29.30", File.ReadAllText(target))
            SetChecked(f.ActiveTreeView, "Rain", False)
            Click(f.ActiveTreeView, TestTools.NodeWith(days, "Day 2"))
            SetChecked(f.ActiveTreeView, "Rain", True)
            Assert.Contains("-88.00,30.00", File.ReadAllText(ExportItem(f, "HPC rainfall forecast - Day 2", Path.Combine(_host.DataRoot, "gisrain", "rain2.gen"))))
            Click(f.ActiveTreeView, TestTools.NodeWith(days, "Day 3"))
        Finally
            SetChecked(f.ActiveTreeView, "Rain", False)
            Click(f.ActiveTreeView, TestTools.NodeWith(days, "Day 1"))
        End Try
        Dim saved As String = Path.Combine(_host.DataRoot, "121312z_2026.qpf")
        File.Copy(Path.Combine(_host.AppData, "rain", "LATEST.qpf"), saved, True)
        Dim node As TreeNodeAdv = ShowArchivedRain(f, saved)
        Try
            Assert.Contains("-87.00,29.30", File.ReadAllText(ExportItem(f, "HPC rainfall forecast - Day 1", Path.Combine(_host.DataRoot, "gisrain", "rain3.gen"))))
        Finally
            If node.Checked Then Click(f.ArchiveTreeView, node)
            BackToCurrentStorm(f)
        End Try
    End Sub

    ' Job 46: a scan by name finds a storm of a season's .stm files and draws its track (OSWIN 2024:
    ' 18.9N 62.0W at its second advisory).
    <Fact>
    Public Sub HistoricalScanFindsAndDrawsAStorm()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        File.Copy(Path.Combine(_host.RepoRoot, "stubs", "datahost", "site", "STMFiles", "Atlantic", "OSWIN_2024.stm"),
                  Path.Combine(_host.AppData, "STMFiles", "Atlantic", "OSWIN_2024.stm"), True)
        Dim h As Global.Ellaza.HistoricalScanForm = Global.Ellaza.My.MyProject.Forms.HistoricalScanForm
        h.Show()
        Try
            h.ScanYearFromList.SelectedItem = h.ScanYearFromList.Items.Cast(Of Object).First(Function(x) x.ToString().Trim = "2024")
            h.ScanYearToList.SelectedItem = h.ScanYearFromList.SelectedItem
            h.StormNameText.Text = "Oswin"
            h.ScanExecuteBtn.PerformClick()
            Assert.Contains(h.ResultsList.Items.Cast(Of Object), Function(x) x.ToString().Contains("OSWIN"))
            h.DisplayTrackBtn.PerformClick()
            Assert.True(f.StormMap.Overlays.OfType(Of LayerOverlay).Any(Function(o) o.IsVisible AndAlso HasVertexNear(o.Layers.OfType(Of InMemoryFeatureLayer).SelectMany(Function(l) l.InternalFeatures), 18.9, -62.0)))
        Finally
            h.Close()
        End Try
    End Sub

    ' Job 47: the surge map that Setup downloads for a ticked county (Florida, Alpha) is listed by the
    ' graphics viewer and shown.
    <Fact>
    Public Sub RasterViewerShowsACountyMap()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Using TestTools.WhenShown(Of Global.Ellaza.SetupForm)(Sub(d)
                                                               If d.txtInterval.Text = "" Then Return
                                                               d.InundationMapListBox.SelectedItem = "Florida"
                                                               d.InundationMapCountiesListBox.SelectedIndex = 0
                                                               d.InundationMapCountiesListBox.SetItemChecked(0, True)
                                                               d.btnClose.PerformClick()
                                                           End Sub)
            f.SetupButton.PerformClick()
        End Using
        Dim v As Global.Ellaza.RasterMapViewerForm = Global.Ellaza.My.MyProject.Forms.RasterMapViewerForm
        v.Show()
        Try
            Assert.Equal("FL001S01.PNG - FL Alpha Surge Map", v.MapsCombo.Items(0).ToString().Trim)
            Assert.Equal(New Size(24, 16), v.MapsPictureBox.Image.Size)
        Finally
            v.Close()
            Global.Ellaza.A_PublicSubs.AvailableInundationMaps(1).PlugInWanted = False
        End Try
    End Sub

    ' Job 49: a BROWSERS link opens its web page in a new tab beside the map.
    <Fact>
    Public Sub BrowserLinkOpensAWebTab()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim n As TreeNodeAdv = TestTools.NodeWith(f.ActiveSettingsTreeView.Nodes, "Historical Hurricane Tracks")
        f.ActiveSettingsTreeView.SelectedNode = n
        Dim tab As TabPageAdv = f.TextAndMapTab.SelectedTab
        Try
            Assert.Equal("Historical Hurricane Tracks", tab.Text)
            Assert.Single(tab.Controls.OfType(Of WebBrowser)())
        Finally
            ' The tab menu's Remove This Tab closes the web tab (after asking): a tab left after "(+)"
            ' would make the next report select "(+)" and ask for a report again.
            _host.Answer = "OK"
            If tab.Controls.OfType(Of WebBrowser)().Any() Then f.RemoveTab.PerformClick()
            _host.Answer = Nothing
            f.TextAndMapTab.SelectedIndex = 0
            f.ActiveSettingsTreeView.SelectedNode = n.Parent
        End Try
    End Sub

    ' Job 46: a scan by area after a scan by name lists only the storms that reach the target area (OSWIN 2024 stays
    ' far from a box at 40N 100W).
    <Fact>
    Public Sub HistoricalScanByAreaAfterANameScanKeepsToTheArea()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        File.Copy(Path.Combine(_host.RepoRoot, "stubs", "datahost", "site", "STMFiles", "Atlantic", "OSWIN_2024.stm"),
                  Path.Combine(_host.AppData, "STMFiles", "Atlantic", "OSWIN_2024.stm"), True)
        Dim h As Global.Ellaza.HistoricalScanForm = Global.Ellaza.My.MyProject.Forms.HistoricalScanForm
        h.Show()
        Try
            h.AllAreasCheck.Checked = False
            ClickMap(f.StormMap, 40, -100)
            h.ScanYearFromList.SelectedItem = h.ScanYearFromList.Items.Cast(Of Object).First(Function(x) x.ToString().Trim = "2024")
            h.ScanYearToList.SelectedItem = h.ScanYearFromList.SelectedItem
            h.AllMonthsCheck.Checked = True
            For Each c As CheckBox In {h.StormCatTSCheck, h.StormCat1Check, h.StormCat2Check, h.StormCat3Check, h.StormCat4Check, h.StormCat5Check}
                c.Checked = True
            Next
            h.AnywhereOption.Checked = True
            h.StormNameText.Text = "Oswin"
            h.ScanExecuteBtn.PerformClick()
            Assert.Contains(h.ResultsList.Items.Cast(Of Object), Function(x) x.ToString().Contains("OSWIN"))
            h.StormNameText.Text = ""
            h.ScanExecuteBtn.PerformClick()
            Assert.DoesNotContain(h.ResultsList.Items.Cast(Of Object), Function(x) x.ToString().Contains("OSWIN"))
        Finally
            h.Close()
        End Try
    End Sub

    ' Job 47: a maps folder whose pictures are no county map (the weather service's window maps) still
    ' opens the graphics viewer, which lists NONE.
    <Fact>
    Public Sub RasterViewerOpensWithoutACountyMap()
        _host.MainForm()
        Dim maps As String = Path.Combine(_host.DataRoot, "windowmaps")
        Directory.CreateDirectory(maps)
        Using b As New Bitmap(4, 4)
            b.Save(Path.Combine(maps, "TXS_WINDOW_20050824.png"), Imaging.ImageFormat.Png)
        End Using
        Dim kept As String = Global.Ellaza.A_PublicSubs.Folders.MapsFileDirectory
        Global.Ellaza.A_PublicSubs.Folders.MapsFileDirectory = maps
        Dim v As Global.Ellaza.RasterMapViewerForm = Global.Ellaza.My.MyProject.Forms.RasterMapViewerForm
        Try
            v.Show()
            Assert.Equal({"NONE"}, v.MapsCombo.Items.Cast(Of Object).Select(Function(x) x.ToString()).ToArray())
        Finally
            v.Close()
            Global.Ellaza.A_PublicSubs.Folders.MapsFileDirectory = kept
        End Try
    End Sub

    ' GIS rule: the error ellipse of an hour past 72 (TALON hour 96) exports the 72-hour and the
    ' 120-hour ellipses into one file, and the map keeps its ellipse on the hour shown.
    <Fact>
    Public Sub ErrorEllipsePastHour72ExportsBothEllipses()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Using TestTools.WhenShown(Of Global.Ellaza.InfoForm1)(Sub(d) d.Close())
            PressButton(f.ErrorEllipseButton)
        End Using
        Try
            For i As Integer = 1 To 16
                PressButton(f.TimeForwardButton, MouseButtons.Right)
            Next
            Dim target As String = ExportItem(f, "Average error ellipse from hour 96", Path.Combine(_host.DataRoot, "gisellipse", "ellipse.mif"))
            Assert.Equal({"72", "120"}, File.ReadAllLines(Path.ChangeExtension(target, ".mid")))
            ' A redraw afterwards still draws the ellipse of hour 96.
            Click(f.ActiveSettingsTreeView, TestTools.NodeWith(f.ActiveSettingsTreeView.Nodes, "Past Track"))
            Click(f.ActiveSettingsTreeView, TestTools.NodeWith(f.ActiveSettingsTreeView.Nodes, "Past Track"))
            Dim ring As List(Of PointShape) = Vertices(Features(f.StormMap, "TALON_3_ErrorEllipse").Single().GetShape())
            Assert.Equal(Global.Ellaza.A_PublicSubs.activeStorms.SelectedStorm.SelectedAdvisory.Forecasts(96).LatLon.Lat, (ring.Max(Function(v) v.Y) + ring.Min(Function(v) v.Y)) / 2, 0.2)
        Finally
            PressButton(f.ErrorEllipseButton)
            For i As Integer = 1 To 16
                PressButton(f.TimeBackButton, MouseButtons.Right)
            Next
        End Try
    End Sub
End Class
