Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

<Collection("Program")>
Public Class OverlayTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    Private Function TempFile(ByVal name As String, ByVal text As String) As String
        Dim p As String = Path.Combine(_host.DataRoot, name)
        File.WriteAllText(p, text)
        Return p
    End Function

    ' Job 37: the Rain item draws the day-1 QPF areas of rain\LATEST.qpf; day 2 shows the next day's areas.
    <Fact>
    Public Sub RainOverlayShowsTheForecastDays()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        SetChecked(f.ActiveTreeView, "Rain", True)
        Try
            Assert.True(HasVertexNear(Features(f.StormMap, "_Rain_Day_Day_1"), 29.3, -87.0))
            Click(f.ActiveTreeView, TestTools.NodeWith(TestTools.NodeWith(f.ActiveTreeView.Nodes, "Rain").Nodes, "Day 2"))
            Assert.True(HasVertexNear(Features(f.StormMap, "_Rain_Day_Day_2"), 30.0, -88.0))
            Assert.Empty(Features(f.StormMap, "_Rain_Day_Day_1"))
        Finally
            Click(f.ActiveTreeView, TestTools.NodeWith(TestTools.NodeWith(f.ActiveTreeView.Nodes, "Rain").Nodes, "Day 1"))
            SetChecked(f.ActiveTreeView, "Rain", False)
        End Try
    End Sub

    ''' <summary>Presses a gage window's Print button and saves its graph as the PNG file from the print form.</summary>
    Private Sub PrintToFile(ByVal printButton As Button, ByVal png As String)
        WhenOpen("PrintForm", Sub(d)
                                  Dim p As Global.Ellaza.PrintForm = CType(d, Global.Ellaza.PrintForm)
                                  p.PrintOutput2.Checked = True
                                  SaveAs(png)
                                  p.OKButton.PerformClick()
                                  p.Close()
                              End Sub)
        printButton.PerformClick()
        Rethrow()
        Assert.True(File.Exists(png))
    End Sub

    ' Job 38: River Gages draws the gages of FL.rvr; a click on one opens its gage window, whose Print
    ' saves the graph as an image and whose Map button shows the gage's map of the maps folder; the
    ' map viewer, left open, shows the map of the next gage whose Map is pressed (BRVR1, 30 x 20).
    <Fact>
    Public Sub RiverGagesShowAndOpenTheGageWindow()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Directory.CreateDirectory(Path.Combine(_host.AppData, "maps"))
        File.Copy(Path.Combine(_host.RepoRoot, "stubs", "datahost", "zips", "Maps", "FL", "FLgagemaps1", "ALFR1.jpg"), Path.Combine(_host.AppData, "maps", "ALFR1.jpg"), True)
        Using b As New Drawing.Bitmap(30, 20) : b.Save(Path.Combine(_host.AppData, "maps", "BRVR1.jpg"), Drawing.Imaging.ImageFormat.Jpeg) : End Using
        SetChecked(f.ActiveTreeView, "River Gages", True)
        Try
            Dim gages As List(Of Feature) = Features(f.StormMap, "_RiverGages")
            Assert.True(HasVertexNear(gages, 30.4, -85.5) AndAlso HasVertexNear(gages, 30.55, -86.1))
            ClickMap(f.StormMap, 30.4, -85.5)
            Dim w As Global.Ellaza.RiverGageForm = Application.OpenForms.OfType(Of Global.Ellaza.RiverGageForm)().FirstOrDefault()
            Assert.NotNull(w)
            PrintToFile(w.PrintBtn, Path.Combine(_host.DataRoot, "river.png"))
            w.MapBtn.PerformClick()
            Assert.Equal(New Drawing.Size(24, 16), Global.Ellaza.My.MyProject.Forms.GageViewerForm.GagePictureBox.Image.Size)
            ClickMap(f.StormMap, 30.55, -86.1)
            w = Application.OpenForms.OfType(Of Global.Ellaza.RiverGageForm)().First()
            w.MapBtn.PerformClick()
            Dim v As Global.Ellaza.GageViewerForm = Global.Ellaza.My.MyProject.Forms.GageViewerForm
            Assert.Equal(New Drawing.Size(30, 20), v.GagePictureBox.Image.Size)
            v.Close()
            w.Close()
        Finally
            SetChecked(f.ActiveTreeView, "River Gages", False)
        End Try
    End Sub

    ' River gages read again: ticking River Gages once more reads the changed latest.riv afresh, so
    ' ALFR1 (flood stage 12, major 18) is drawn in major flooding at 19 ft, and as a forecast gage
    ' (a circle, no longer the square of the earlier observed-only load); a gage that no .rvr file
    ' lists (XXXX1, after ALFR1) leaves ALFR1's readings alone.
    <Fact>
    Public Sub RiverGagesShowTheReadingsOfEachLoad()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim riv As String = Path.Combine(_host.AppData, "rivers", "latest.riv")
        Dim record = Function(id As String, level As String, forecast As String) {"""" & id & """", """" & Now.ToString("MM\/dd HH") & """"}.Concat(Enumerable.Repeat(level, 37)).Concat({"6"}).Concat(Enumerable.Repeat(forecast, 21)).Concat({"0", "0", "0", "0", "0", "6", "0", "0", "0", "0"})
        SetChecked(f.ActiveTreeView, "River Gages", True)
        SetChecked(f.ActiveTreeView, "River Gages", False)
        File.WriteAllText(riv, String.Join(vbCrLf, {"1"}.Concat(record("ALFR1", "19", "0"))))
        SetChecked(f.ActiveTreeView, "River Gages", True)
        SetChecked(f.ActiveTreeView, "River Gages", False)
        File.WriteAllText(riv, String.Join(vbCrLf, {"2"}.Concat(record("ALFR1", "19", "19")).Concat(record("XXXX1", "1", "1"))))
        SetChecked(f.ActiveTreeView, "River Gages", True)
        Try
            Dim alfr1 As InMemoryFeatureLayer = CType(f.StormMap.Overlays("_RiverGages"), LayerOverlay).Layers.OfType(Of InMemoryFeatureLayer).First(Function(l) HasVertexNear(l.InternalFeatures, 30.4, -85.5))
            Assert.Equal(Global.Ellaza.mapDraw_ThinkGeoV6.RIVER_GAGES_MAJOR_FLOODING_COLOR, alfr1.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle.FillSolidBrush.Color)
            Assert.IsType(Of EllipseShape)(alfr1.InternalFeatures.First().GetShape())
            Assert.Equal(19.0!, Global.Ellaza.A_PublicSubs.RiverGage.First(Function(g) Trim(g.ID) = "ALFR1").ObsData(0))
            Assert.False(Global.Ellaza.A_PublicSubs.RiverGage.First(Function(g) Trim(g.ID) = "ALFR1").ObsDataOnly)
        Finally
            SetChecked(f.ActiveTreeView, "River Gages", False)
            File.Delete(riv)
        End Try
    End Sub

    ' Job 39: Flood Outlook draws the outlook areas of flood\LATEST.rfo.
    <Fact>
    Public Sub FloodOutlookShowsTheOutlookAreas()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        SetChecked(f.ActiveTreeView, "Flood Outlook", True)
        Try
            Dim areas As List(Of Feature) = Features(f.StormMap, "_Floods_")
            Assert.True(HasVertexNear(areas, 30.6, -85.9) AndAlso HasVertexNear(areas, 31.2, -87.3))
        Finally
            SetChecked(f.ActiveTreeView, "Flood Outlook", False)
        End Try
        Assert.Empty(Features(f.StormMap, "_Floods_"))
    End Sub

    ' Job 40: Tide Gages fetches tides\latest.tid when it is missing and draws both gages of noaatide.cfg;
    ' a click on the second, Charlie Harbor, opens its tide window, whose Print saves the graph as an image.
    <Fact>
    Public Sub TideGagesShowAndOpenTheTideWindow()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        File.Delete(Path.Combine(_host.AppData, "tides", "latest.tid"))
        SetChecked(f.ActiveTreeView, "Tide Gages", True)
        Try
            Dim tides As List(Of Feature) = Features(f.StormMap, "_Tides")
            Assert.True(HasVertexNear(tides, 30.05, -85.45) AndAlso HasVertexNear(tides, 30.22, -87.75))
            ClickMap(f.StormMap, 30.22, -87.75)
            Dim w As Global.Ellaza.TideGageForm = Application.OpenForms.OfType(Of Global.Ellaza.TideGageForm)().FirstOrDefault()
            Assert.NotNull(w)
            PrintToFile(w.PrintBtn, Path.Combine(_host.DataRoot, "tide.png"))
            w.Close()
        Finally
            SetChecked(f.ActiveTreeView, "Tide Gages", False)
        End Try
    End Sub

    ' Jobs 41 and 16: Wind Probabilities draws the 34-kt probabilities of the downloaded zip, dated by the
    ' issue time that its tpcprblty.2026121303.zip names (the newest, also beside older ones left in the
    ' folder; kept in UserSettings.xml for the next start), and a click at a grid point shows its
    ' probability in the status bar (Latest_34k.csv: 29.5N 86.0W, 35.5 %).
    <Fact>
    Public Sub WindProbabilitiesShowAndReadAtTheClickedPoint()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim probs As String = Path.Combine(_host.AppData, "WindProbs")
        Dim settings As String = Path.Combine(_host.AppData, "UserSettings.xml")
        File.Delete(Path.Combine(probs, "LatestWindProbs.zip"))
        File.Delete(settings)
        ' The newest name is made first, so that an older one follows it in the folder's listing.
        For Each stamp As String In {"2026121303", "2026121221", "2026121215", "2026121209"}
            File.WriteAllText(Path.Combine(probs, "tpcprblty." & stamp & ".zip"), "")
        Next
        SetChecked(f.ActiveTreeView, "Wind Probabilities", True)
        Try
            Assert.Equal(New Date(2026, 12, 13, 3, 0, 0), Global.Ellaza.A_PublicSubs.CurrentSetupSettings.LastWindProbabilities)
            Assert.Equal("2026121303", Global.Ellaza.A_PublicSubs.CurrentSetupSettings.LastWindProbabilitiesFileName)
            Dim saved As Global.Ellaza.settingsImportExport = Global.Ellaza.xmlFiles.LoadSettingsFile(settings, New Global.Ellaza.settingsImportExport)
            Assert.Equal(New Date(2026, 12, 13, 3, 0, 0), saved.LastWindProbabilities)
            Assert.Equal("2026121303", saved.LastWindProbabilitiesFileName)
            Assert.True(HasVertexNear(Features(f.StormMap, "_WindProbabilities34"), 29.5, -86.0, 0.01))
            ClickMap(f.StormMap, 29.5, -86.0)
            Assert.Equal("35.5", f.lblWindProb.Text)
            Click(f.ActiveTreeView, TestTools.NodeWith(f.ActiveTreeView.Nodes, "64 kt"))
            ClickMap(f.StormMap, 29.5, -86.0)
            Assert.Equal("10", f.lblWindProb.Text)
        Finally
            Click(f.ActiveTreeView, TestTools.NodeWith(f.ActiveTreeView.Nodes, "34 kt"))
            SetChecked(f.ActiveTreeView, "Wind Probabilities", False)
            For Each older As String In Directory.GetFiles(probs, "tpcprblty.*")
                File.Delete(older)
            Next
        End Try
    End Sub

    ' Job 42: "Save Rain" keeps the current QPF file under a dated name (MMDDHHz_YYYY.qpf) once confirmed.
    <Fact>
    Public Sub SaveRainKeepsADatedCopy()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim rain As String = Path.Combine(_host.AppData, "rain")
        Dim dated As String = Path.Combine(rain, Now.ToString("MMddHH") & "z_" & Now.Year & ".qpf")
        _host.Answer = "Yes"
        Try
            f.ActiveTreeView.SelectedNode = TestTools.NodeWith(f.ActiveTreeView.Nodes, "Save Rain")
        Finally
            _host.Answer = Nothing
        End Try
        Assert.True(File.Exists(dated), String.Join(" | ", Directory.GetFiles(rain)))
        Assert.Equal(File.ReadAllText(Path.Combine(rain, "LATEST.qpf")), File.ReadAllText(dated))
    End Sub

    ' Job 43: with an archived storm shown, a saved rain file picked under "Other Archived Data" is drawn
    ' as the archived rain overlay.
    <Fact>
    Public Sub ArchivedRainFileIsDrawn()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim saved As String = TempFile("121312z_2026.qpf", File.ReadAllText(Path.Combine(_host.AppData, "rain", "LATEST.qpf")))
        Dim node As TreeNodeAdv = ShowArchivedRain(f, saved)
        Try
            Assert.True(HasVertexNear(Features(f.StormMap, "_archive_Rain_Day_"), 29.3, -87.0))
        Finally
            If node.Checked Then Click(f.ArchiveTreeView, node)
            BackToCurrentStorm(f)
        End Try
    End Sub

    ' River gage rules (RiverGageCollection.LoadRiverGageData, as the overlay and an archived .riv
    ' load it): the state comes from the highest of the latest reading and the forecasts against
    ' the gage's flood stage and categories (ALFR1 in FL.rvr: stage 12, moderate 15, major 18);
    ' the trend from the latest reading against the one 6 hours before, steady within 0.2 ft.
    <Theory>
    <InlineData(6.0, 7.0, 6.0, 1, -1)>
    <InlineData(11.0, 10.0, 11.6, 2, 1)>
    <InlineData(11.0, 10.7, 13.0, 3, 1)>
    <InlineData(11.0, 11.0, 16.0, 4, 0)>
    <InlineData(11.0, 11.0, 19.0, 5, 0)>
    Public Sub RiverGageStateAndTrendFollowTheReadings(ByVal latest As Double, ByVal sixHoursBefore As Double, ByVal peak As Double, ByVal state As Integer, ByVal trend As Integer)
        _host.MainForm()
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim lines As New List(Of String) From {"1", """ALFR1""", """12/13 03""", latest.ToString(inv)}
        lines.AddRange(Enumerable.Repeat(sixHoursBefore.ToString(inv), 36))
        lines.Add("6")
        lines.AddRange(Enumerable.Repeat(peak.ToString(inv), 21))
        lines.AddRange({"0", "0.1", "0.1", "0.1", "0.1", "6", "0.2", "0.2", "0.2", "0.2"})
        Dim gages As New Global.Ellaza.RiverGageCollection(TempFile("rules.riv", String.Join(vbCrLf, lines)))
        Dim g As Global.Ellaza.RiverGageData = gages.ContainsID("ALFR1")
        Assert.Equal(state, CInt(g.RiverState))
        Assert.Equal(trend, CInt(g.RiverTrend))
    End Sub

    ' QPF rules (Rain.GetQPFData): a point is six digits of tenths, latitude then longitude; a longitude
    ' under 40 stands for 100 more (west of 100W); a " QP VT " line starts the next day.
    <Fact>
    Public Sub RainFileIsReadByDayAndLongitudeWest()
        _host.MainForm()
        Dim qpf As String = TempFile("rules.qpf", "QPF 12/13/2026 12 DTG" & vbLf &
            "QPFTLN QP VT 12/14/2026 12Z" & vbLf & " 0.50 250120 260120 260110 250120" & vbLf &
            "QPFTLN QP VT 12/15/2026 12Z" & vbLf & " 1.25 300880 310880 310870 300880" & vbLf)
        Dim r As New Global.Ellaza.Rain(qpf)
        r.GetQPFData()
        Dim day1 = r.RainShapes(Global.Ellaza.NHCProduct.RainDay.Day_1)
        Dim day2 = r.RainShapes(Global.Ellaza.NHCProduct.RainDay.Day_2)
        Assert.Equal(1, day1.Count)
        Assert.Equal(0.5D, day1(0).RainAmount)
        Assert.Equal(25.0!, day1(0).Points(0).Lat)
        Assert.Equal(112.0!, day1(0).Points(0).Lon)
        Assert.Equal(1.25D, day2(0).RainAmount)
        Assert.Equal(88.0!, day2(0).Points(0).Lon)
        Assert.Equal(New Date(2026, 12, 13, 12, 0, 0, DateTimeKind.Utc).ToLocalTime(), r.RainDate_Day1)
    End Sub

    ' Error paths: a missing or an empty flood outlook file gives no flood areas and no data date.
    <Fact>
    Public Sub MissingOrEmptyFloodFileGivesNoAreas()
        _host.MainForm()
        Dim fl As New Global.Ellaza.Floods
        fl.GetFloodData(Path.Combine(_host.DataRoot, "none.rfo"))
        Assert.False(CBool(fl.FloodDataExists))
        fl.GetFloodData(TempFile("empty.rfo", ""))
        Assert.False(CBool(fl.FloodDataExists))
        Assert.True(fl.FloodShapes Is Nothing OrElse fl.FloodShapes.Count = 0)
    End Sub

    ' Job 43 with job 3: choosing another day of an archived rain file leaves the update timer running.
    <Fact>
    Public Sub ArchivedRainDayChoiceKeepsTheUpdateTimer()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim saved As String = TempFile("121312z_2026.qpf", File.ReadAllText(Path.Combine(_host.AppData, "rain", "LATEST.qpf")))
        Dim node As TreeNodeAdv = ShowArchivedRain(f, saved)
        f.MainTimer.Enabled = True
        Try
            Click(f.ArchiveTreeView, TestTools.NodeWith(node.Nodes, "Day 2"))
            Assert.True(f.MainTimer.Enabled)
        Finally
            f.MainTimer.Enabled = False
            Click(f.ArchiveTreeView, TestTools.NodeWith(node.Nodes, "Day 1"))
            If node.Checked Then Click(f.ArchiveTreeView, node)
            BackToCurrentStorm(f)
        End Try
    End Sub

    ' Job 16: zoomed in on the probabilities, a click at 29.54N 86.04W shows the value of the nearest point,
    ' the grid point 29.5N 86.0W (35.5 %), not that of a farther point off to the north or west.
    <Fact>
    Public Sub WindProbabilityClickReadsTheNearestPoint()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim extent As RectangleShape = f.StormMap.CurrentExtent
        SetChecked(f.ActiveTreeView, "Wind Probabilities", True)
        Try
            f.StormMap.CurrentExtent = New RectangleShape(-86.5, 30.0, -85.5, 29.0)
            ClickMap(f.StormMap, 29.54, -86.04)
            Assert.Equal("35.5", f.lblWindProb.Text)
        Finally
            f.StormMap.CurrentExtent = extent
            SetChecked(f.ActiveTreeView, "Wind Probabilities", False)
        End Try
    End Sub

    ' Job 43: with the current wind probabilities on, an archived 34-kt file opened for an archived storm
    ' is drawn in their place: the current 34-kt probabilities are hidden.
    <Fact>
    Public Sub ArchivedWindProbabilitiesReplaceTheCurrentOnes()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim folder As String = Path.Combine(_host.DataRoot, "archivedprobs")
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(_host.RepoRoot, "stubs", "datahost", "zips", "WindProbs", "LatestWindProbs", "Latest_34k.csv"), Path.Combine(folder, "Latest_34k.csv"), True)
        Dim node As TreeNodeAdv = TestTools.NodeWith(TestTools.NodeWith(f.ArchiveTreeView.Nodes, "Other Archived Data").Nodes, "Wind Probabilities")
        SetChecked(f.ActiveTreeView, "Wind Probabilities", True)
        Try
            f.ActiveAndArchiveTab.SelectedIndex = 1
            SetChecked(f.ArchiveTreeView, "2024", True)
            SetChecked(f.ArchiveTreeView, "OSWIN", True)
            SaveAs(Path.Combine(folder, "Latest_34k.csv"))
            Click(f.ArchiveTreeView, node)
            Assert.True(f.StormMap.Overlays(folder & "_WindProbabilities34").IsVisible)
            Assert.False(f.StormMap.Overlays("_WindProbabilities34").IsVisible)
        Finally
            If node.Checked Then Click(f.ArchiveTreeView, node)
            BackToCurrentStorm(f)
            SetChecked(f.ActiveTreeView, "Wind Probabilities", False)
        End Try
    End Sub

    ' With no time zone chosen the gage graph takes the machine's zone for its times, and draws.
    <Fact>
    Public Sub RiverGageGraphDrawsWithNoTimeZoneChosen()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim zone As TimeZoneInfo = Global.Ellaza.A_PublicSubs.UserSelectedTimeZone
        SetChecked(f.ActiveTreeView, "River Gages", True)
        Try
            Global.Ellaza.A_PublicSubs.UserSelectedTimeZone = Nothing
            _host.Messages.Clear()
            ClickMap(f.StormMap, 30.4, -85.5)
            Application.OpenForms.OfType(Of Global.Ellaza.RiverGageForm)().First().Close()
            Assert.DoesNotContain(_host.Messages, Function(m) m.StartsWith("There was an error creating the river graph"))
        Finally
            Global.Ellaza.A_PublicSubs.UserSelectedTimeZone = zone
            SetChecked(f.ActiveTreeView, "River Gages", False)
        End Try
    End Sub

    ' A gage whose readings span 1.0 ft (3.3 to 4.3) gets the 0.4 ft grid step, so its observed
    ' readings fill about half the graph box rather than a sliver of a 90 ft scale.
    <Fact>
    Public Sub RiverGageGraphScalesAOneFootSpread()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim riv As String = Path.Combine(_host.AppData, "rivers", "latest.riv")
        File.WriteAllText(riv, String.Join(vbCrLf, {"1", """ALFR1""", """12/13 03"""}.Concat(Enumerable.Repeat("4.3", 19)).Concat(Enumerable.Repeat("3.3", 18)).Concat({"6"}).Concat(Enumerable.Repeat("0", 21)).Concat({"0", "0", "0", "0", "0", "6", "0", "0", "0", "0"})))
        SetChecked(f.ActiveTreeView, "River Gages", True)
        Try
            ClickMap(f.StormMap, 30.4, -85.5)
            Dim w As Global.Ellaza.RiverGageForm = Application.OpenForms.OfType(Of Global.Ellaza.RiverGageForm)().First()
            Dim b As Drawing.Bitmap = CType(w.RiverPicture.Image, Drawing.Bitmap)
            Dim rows As New List(Of Integer)
            For y = CInt(b.Height * 0.16) To CInt(b.Height * 0.78)
                For x = 0 To b.Width - 1
                    Dim c As Drawing.Color = b.GetPixel(x, y)
                    If c.B > 200 AndAlso c.R < 80 AndAlso c.G < 80 Then rows.Add(y) : Exit For
                Next
            Next
            w.Close()
            Assert.True(rows.Max() - rows.Min() > b.Height * 0.62 / 4)
        Finally
            SetChecked(f.ActiveTreeView, "River Gages", False)
            File.Delete(riv)
        End Try
    End Sub
End Class
