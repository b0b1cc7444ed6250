Imports System.Windows.Forms
Imports ThinkGeo.MapSuite.Core

<Collection("Program")>
Public Class MapNavigationTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    ' Job 13: full extent, zoom in, then back and forward through the map history.
    <Fact>
    Public Sub ZoomsAndStepsBackAndForward()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        PressButton(f.FullExtentButton)
        Dim full As Double = f.StormMap.CurrentExtent.Width
        PressButton(f.ZoomInButton)
        Assert.Equal(full * 0.8, f.StormMap.CurrentExtent.Width, 6)
        f.btnBack.PerformClick()
        Assert.Equal(full, f.StormMap.CurrentExtent.Width, 6)
        f.btnForward.PerformClick()
        Assert.Equal(full * 0.8, f.StormMap.CurrentExtent.Width, 6)
    End Sub

    ' Job 48: with the measurement window open, a click and a move one degree north read 60 nm (69 mi) due north.
    <Fact>
    Public Sub MeasuresDistanceAndBearingOfAMapSegment()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        PressButton(f.FullExtentButton)
        Dim m As Global.Ellaza.MeasurementForm = Global.Ellaza.My.MyProject.Forms.MeasurementForm
        m.Show()
        Try
            Dim a As Drawing.Point = ScreenOf(f.StormMap, 27, -86), b As Drawing.Point = ScreenOf(f.StormMap, 28, -86)
            Mouse(f.StormMap, "OnMouseDown", MouseButtons.Left, a.X, a.Y)
            Mouse(f.StormMap, "OnMouseMove", MouseButtons.None, b.X, b.Y)
            Assert.Equal("60", m.SegNauticalText.Text)
            Assert.Equal("69", m.SegStatuteText.Text)
            Assert.StartsWith(" 360 deg. (N", m.BearingToText.Text)
            Assert.True(HasVertexNear(Features(f.StormMap, "_MapLines"), 28, -86, 0.2))
        Finally
            m.Close()
        End Try
    End Sub

    ' Job 15: every wind tag placed from the map's menu is drawn; after Delete ALL only the tags placed later.
    <Fact>
    Public Sub EveryWindTagIsDrawnUntilDeleted()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim place = Sub(lat As Double, lon As Double)
                        ClickMap(f.StormMap, lat, lon)
                        f.PlaceWindTagHere.PerformClick()
                    End Sub
        Try
            place(28, -88)
            place(29, -89)
            Assert.True(HasVertexNear(Features(f.StormMap, "_windTags"), 28, -88, 0.2) AndAlso HasVertexNear(Features(f.StormMap, "_windTags"), 29, -89, 0.2))
            f.popDeleteAllWindTags.PerformClick()
            place(27, -87)
            Assert.True(HasVertexNear(Features(f.StormMap, "_windTags"), 27, -87, 0.2))
            Assert.False(HasVertexNear(Features(f.StormMap, "_windTags"), 28, -88, 0.2))
        Finally
            f.popDeleteAllWindTags.PerformClick()
        End Try
    End Sub

    ' Job 46: the target box is drawn where the map is clicked; a name scan of the other basin then draws its
    ' storm with its date tags (00Z, here put first) and its name tag on its first fix, in place of the last
    ' scan's tracks (OSWIN 2024, Atlantic: 18.9N 62.0W; NESSA 2024, East Pacific: 00Z 14.0N 92.7W).
    <Fact>
    Public Sub HistoricScanDrawsItsBoxTagsAndBasin()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim site As String = Path.Combine(_host.RepoRoot, "stubs", "datahost", "site", "STMFiles")
        Dim nessa As String = Path.Combine(_host.AppData, "STMFiles", "EastPac", "NESSA_2024.stm")
        Dim l As String() = File.ReadAllText(Path.Combine(site, "EastPac", "NESSA_2024.stm")).Split({vbCrLf}, StringSplitOptions.None)
        File.WriteAllText(nessa, String.Join(vbCrLf, {l(0), l(3), l(1), l(2)}.Concat(l.Skip(4))))
        File.Copy(Path.Combine(site, "Atlantic", "OSWIN_2024.stm"), Path.Combine(_host.AppData, "STMFiles", "Atlantic", "OSWIN_2024.stm"), True)
        Dim h As Global.Ellaza.HistoricalScanForm = Global.Ellaza.My.MyProject.Forms.HistoricalScanForm
        h.Show()
        Try
            h.AllAreasCheck.Checked = False
            ClickMap(f.StormMap, 25, -80)
            Assert.Contains(Features(f.StormMap, "_MapLines"), Function(x) TypeOf x.GetShape() Is RectangleShape AndAlso HasVertexNear({x}, 25, -80, 0.2))
            h.StormNameCheck.Checked = True
            For Each storm As String In {"Oswin", "Nessa"}
                If storm = "Nessa" Then h.EastPacBasinButton.Checked = True
                h.ScanYearFromList.SelectedItem = h.ScanYearFromList.Items.Cast(Of Object).First(Function(x) x.ToString().Trim = "2024")
                h.ScanYearToList.SelectedItem = h.ScanYearFromList.SelectedItem
                h.StormNameText.Text = storm
                h.ScanExecuteBtn.PerformClick()
                h.DisplayTrackBtn.PerformClick()
            Next
            Dim drawn As List(Of Feature) = Features(f.StormMap, "_MapLines")
            Assert.True(HasVertexNear(drawn, 12.5, -92.1) AndAlso Not HasVertexNear(drawn, 18.9, -62.0))
            Assert.True(HasVertexNear(drawn.Where(Function(x) x.ColumnValues.ContainsKey("label")), 14.0, -92.7))
            Assert.True(HasVertexNear(drawn.Where(Function(x) x.ColumnValues.ContainsKey("label") AndAlso x.ColumnValues("label").StartsWith("NESSA")), 14.0, -92.7))
        Finally
            h.Close()
            File.Copy(Path.Combine(site, "EastPac", "NESSA_2024.stm"), nessa, True)
        End Try
    End Sub

    ' A drawing step that throws (a rain area of two points) leaves the later redraws and the layout working.
    <Fact>
    Public Sub RedrawsGoOnAfterAFailedDrawingStep()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim qpf As String = Path.Combine(_host.AppData, "rain", "LATEST.qpf")
        Dim good As String = File.ReadAllText(qpf)
        File.WriteAllText(qpf, "QPF 12/13/2026 12 DTG" & vbLf & "QPFTLN QP VT 12/14/2026 12Z" & vbLf & " 0.50 250120 260120" & vbLf)
        Try
            Assert.ThrowsAny(Of Exception)(Sub() SetChecked(f.ActiveTreeView, "Rain", True))
            SetChecked(f.ActiveTreeView, "Rain", False)
            SetChecked(f.ActiveSettingsTreeView, "City Names", False)
            Assert.False(f.StormMap.Overlays("layerCityNames").IsVisible)
            Dim w As Integer = f.StormMap.Width
            f.Width -= 200
            Assert.Equal(w - 200, f.StormMap.Width)
        Finally
            f.Width += 200
            File.WriteAllText(qpf, good)
            SetChecked(f.ActiveSettingsTreeView, "City Names", True)
        End Try
    End Sub
End Class
