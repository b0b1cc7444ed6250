Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports Syncfusion.Windows.Forms.Tools
Imports P = Ellaza.A_PublicSubs

''' <summary>What the report, evacuation, export and print tests share.</summary>
Friend Module ReportTestTools
    ''' <summary>Runs the action once on the program's form of that type when it shows (a modal dialog waits for it).</summary>
    Sub WhenOpen(ByVal typeName As String, ByVal action As Action(Of Form))
        WhenOpen(Function(x) x.GetType().Name = typeName, action)
    End Sub

    Sub WhenOpen(ByVal which As Func(Of Form, Boolean), ByVal action As Action(Of Form))
        Dim t As New Timer With {.Interval = 60}
        AddHandler t.Tick, Sub()
                Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso which(x))
                If f Is Nothing Then Return
                t.Stop()
                Try
                    action(f)
                Catch ex As Exception
                    ' Kept for Rethrow; the dialog is closed so that the program's modal call returns.
                    DialogError = ex
                    If Not f.IsDisposed Then f.Close()
                End Try
            End Sub
        t.Start()
    End Sub

    Private DialogError As Exception

    ''' <summary>Throws what failed in an action on a dialog, once the program's modal call has returned.</summary>
    Sub Rethrow()
        Dim ex As Exception = DialogError
        DialogError = Nothing
        If ex IsNot Nothing Then Throw New Exception("In a dialog: " & ex.Message, ex)
    End Sub

    ''' <summary>Answers the next file dialog with the path, as the user types it and presses Save.</summary>
    Sub SaveAs(ByVal path As String)
        WhenOpen("DialogForm", Sub(f) TestTools.TypeIntoFileDialog(f, path))
    End Sub

    ''' <summary>Clicks the named button of a form.</summary>
    Sub PressNamed(ByVal f As Form, ByVal buttonName As String)
        CType(f.Controls.Find(buttonName, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>The main form with the current storm TALON ticked in the Current tree, and the evacuation data of the
    ''' data host read as at a start after the plug-ins were unzipped.</summary>
    Function Talon(ByVal host As ProgramHost) As Global.Ellaza.Ellaza
        Dim f As Global.Ellaza.Ellaza = host.MainForm()
        If P.TotalEvacScenarios = 0 Then ReadSetup()
        Dim n As TreeNodeAdv = TestTools.NodeWith(f.ActiveTreeView.Nodes, "TALON")
        If Not n.Checked OrElse Trim(P.Advisory1(1).StormName) <> "TALON" OrElse P.CurrentStormThisRecord <> P.CurrentStormTotalRecords Then
            If n.Checked Then Click(f.ActiveTreeView, n)
            Click(f.ActiveTreeView, n)
            host.Pump()
        End If
        Return f
    End Function

    ''' <summary>Reads all settings and data files as the start does (GetDefaultSetup), keeping the storms already loaded.</summary>
    Sub ReadSetup()
        Dim a As Global.Ellaza.StormCollection = P.activeStorms, b As Global.Ellaza.StormCollection = P.archiveStorms
        Dim s As Global.Ellaza.settingsImportExport = P.CurrentSetupSettings
        Global.Ellaza.mod_DefaultSettings.GetDefaultSetup(New Global.Ellaza.MapSettings)
        P.activeStorms = a : P.archiveStorms = b
        If s IsNot Nothing Then P.CurrentSetupSettings = s
    End Sub

    ''' <summary>Runs a report as the toolbar's report button does, choosing it and its location (the dialog's button
    ''' ReportLocation1 a new tab, ReportLocation3 the floating window) in the selection dialog; returns the selected tab.
    ''' A button given is pressed in place of the toolbar's (e.g. the floating window's New Scenario).</summary>
    Function RunReport(ByVal f As Global.Ellaza.Ellaza, ByVal name As String, Optional ByVal location As String = "ReportLocation1", Optional ByVal press As Button = Nothing) As TabPageAdv
        WhenOpen("ReportsSelectionForm", Sub(d)
            Dim l As ListBox = CType(d.Controls.Find("ReportsList", True)(0), ListBox)
            l.SelectedItem = l.Items.Cast(Of Object).First(Function(i) CStr(i).StartsWith(name))
            CType(d.Controls.Find(location, True)(0), RadioButton).Checked = True
            PressNamed(d, "OKButton")
        End Sub)
        If press Is Nothing Then f.AnalysisButton.PerformClick() Else press.PerformClick()
        Application.DoEvents()
        Rethrow()
        Return f.TextAndMapTab.SelectedTab
    End Function

    ''' <summary>Answers the next county dialog with that Florida county, picked as the user picks state and county.</summary>
    Sub ChooseCounty(ByVal county As String)
        WhenOpen("SelectCountyForm", Sub(d)
            Dim c As Global.Ellaza.SelectCountyForm = CType(d, Global.Ellaza.SelectCountyForm)
            c.StateList.SelectedIndex = c.StateList.FindString("Florida")
            Mouse(c.StateList, "OnClick")
            c.CountyList.SelectedIndex = c.CountyList.FindString(county)
            c.OKButton.PerformClick()
        End Sub)
    End Sub

    ''' <summary>Answers the next evacuation scenario dialog with the scenario of that abbreviation.</summary>
    Sub ChooseScenario(ByVal abbrev As String)
        WhenOpen("EvacScenarioSelectForm", Sub(x)
            Dim d As Global.Ellaza.EvacScenarioSelectForm = CType(x, Global.Ellaza.EvacScenarioSelectForm)
            d.EvacSelectGrid.ClearSelection()
            d.EvacSelectGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = abbrev).Selected = True
            d.ContinueButton.PerformClick()
        End Sub)
    End Sub

    ''' <summary>Ticks or unticks a node's check box as a mouse click does.</summary>
    Sub Click(ByVal tree As TreeViewAdv, ByVal n As TreeNodeAdv)
        GetType(TreeViewAdv).GetMethod("Tick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, {n, TreeViewAdvAction.ByMouse})
        Application.DoEvents()
    End Sub

    ''' <summary>Closes the report tabs the tests opened and shows the map tab again, as the tab menu's Remove ALL does,
    ''' so that the tests that follow find the main form as it was.</summary>
    Sub Tidy(ByVal host As ProgramHost)
        If P.activeStorms Is Nothing Then Return
        Dim f As Global.Ellaza.Ellaza = host.MainForm()
        For Each t As TabPageAdv In f.TextAndMapTab.TabPages
            If {"report", "risk profile", "graph"}.Contains(CStr(t.Tag)) Then
                P.LoadingRemovingNewTabs = True
                f.TextAndMapTab.Controls.Remove(t)
            End If
        Next
        P.AnalysisTabCount = 0
        f.TextAndMapTab.SelectedIndex = 0
        host.Pump(100)
    End Sub

    Function Grid(ByVal tab As Control) As DataGridView
        Return tab.Controls.OfType(Of DataGridView)().First(Function(g) g.Name = "reportlist")
    End Function

    ''' <summary>The rows of the grid as trimmed cell texts.</summary>
    Function Cells(ByVal g As DataGridView) As List(Of String())
        Return g.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells.Cast(Of DataGridViewCell).Select(Function(c) Trim(CStr(c.Value & ""))).ToArray()).ToList()
    End Function

    ''' <summary>What a command-line tool prints: the text of a saved file as unzip -p (an .xlsx's XML parts) or pdftotext reads it.</summary>
    Function ToolOutput(ByVal tool As String, ByVal arguments As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo(tool, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function
End Module


''' <summary>The analysis reports (job 31) and their tabs (job 32).</summary>
<Collection("Program")>
Public Class ReportTests
    Implements IDisposable
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tidy(_host)
    End Sub

    Private Shared Function Row(ByVal tab As Control, ByVal first As String) As String()
        Return Cells(Grid(tab)).First(Function(r) r(0) = first)
    End Function

    ''' <summary>Runs a report with the Wind Probabilities overlay shown, as it must be, and hides it again.</summary>
    Friend Shared Function RunWithWindProbabilities(ByVal f As Global.Ellaza.Ellaza, ByVal name As String, Optional ByVal location As String = "ReportLocation1") As TabPageAdv
        Dim n As TreeNodeAdv = TestTools.NodeWith(f.ActiveTreeView.Nodes, "Wind Probabilities")
        If Not n.Checked Then Click(f.ActiveTreeView, n)
        Try
            Return RunReport(f, name, location)
        Finally
            Click(f.ActiveTreeView, n)
        End Try
    End Function

    <Fact>
    Public Sub ReportChosenInTheSelectionDialogOpensInANewTab()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim before As Integer = f.TextAndMapTab.TabCount
        Dim tab As TabPageAdv = RunReport(f, "Storm Statistics")
        Assert.Equal(before + 1, f.TextAndMapTab.TabCount)
        Assert.Equal({"Storm Stats", "report"}, {tab.Text, CStr(tab.Tag)})
        Assert.Contains("Advisory 3", tab.Controls("headlinelabel").Text)
        Dim rows As List(Of String()) = Cells(Grid(tab))
        Assert.Equal({"Advisory # 1", "25.4 N", "86.6 W"}, rows(0).Skip(1).Take(3))
        Assert.Equal({"27.1 N", "86.5 W"}, rows.First(Function(r) r(1) = "0 hr fcst").Skip(2).Take(2))
        ' Cancel in the dialog opened from the toolbar's Go leaves the map shown, though the report tab was shown before.
        f.TextAndMapTab.SelectedIndex = 0
        WhenOpen("ReportsSelectionForm", Sub(d) PressNamed(d, "CancelBtn"))
        f.AnalysisButton.PerformClick()
        Rethrow()
        Assert.Equal(0, f.TextAndMapTab.SelectedIndex)
    End Sub

    <Fact>
    Public Sub EvacuationDecisionIsWindArrivalLessRoundedClearance()
        Dim tab As TabPageAdv = RunReport(Talon(_host), "Evacuation Timing All Affected Areas")
        Dim listed As List(Of String()) = Cells(Grid(tab))
        Assert.Equal(5, listed.Count)
        For Each r As String() In listed
            Dim s As P.EvacRecord = P.EvacScenario.First(Function(x) x.ScenarioAbbrev = r(1) AndAlso Not x.Facility)
            Dim clear As Integer = CInt(s.ClrTime(s.Response - 1, s.Occupancy - 1, s.SSCat - 1) + 0.01)
            Assert.True(s.ArriveHr34Kt < 73, r(1))
            Assert.Equal(s.ArriveHr34Kt - clear, CInt(s.DecisionHr))
            Assert.Equal(CStr(clear), r(3))
            Assert.Equal(s.DecisionHr <= 0, r(2).EndsWith("[Past]"))
        Next
        ' A clearance of 12.5 h (Alpha Zone A, category 2, medium response and occupancy) counts as 13, not 12.
        Assert.Equal("13", Row(tab, "FL Alpha")(3))
        ' In Error Cone leaves out Charlie, which lies outside the cone; All Items lists it again.
        CType(tab.Controls("bottombuttonerrorcone"), Button).PerformClick()
        Assert.Equal({"ALPA", "BRVA", "BRVB"}, Cells(Grid(tab)).Select(Function(r) r(1)).OrderBy(Function(s) s))
        CType(tab.Controls("bottombuttonallitems"), Button).PerformClick()
        Assert.Equal(5, Cells(Grid(tab)).Count)
        ' With Alpha the only local county, the local report lists its one scenario.
        Dim alpha As Integer = Array.FindIndex(P.EdgeCoordsArray, Function(c) Trim(c.CountyName) = "Alpha")
        Dim logged As Integer = TestTools.LogLines().Count
        P.EdgeCoordsArray(alpha).DefaultCounty = True
        Try
            tab = RunReport(Talon(_host), "Evacuation Timing Local Areas")
        Finally
            P.EdgeCoordsArray(alpha).DefaultCounty = False
        End Try
        Assert.Equal({"ALPA"}, Cells(Grid(tab)).Select(Function(r) r(1)))
        Assert.Empty(TestTools.LogLines().Skip(logged))
        ' Refreshed with no local county left, it says so, with no times of the scenario listed before.
        CType(tab.Controls("bottombuttonrefresh"), Button).PerformClick()
        Assert.Equal({"No Local", "Evac Times", "", "", "", "", "", "", "", ""}, Cells(Grid(tab)).Single())
    End Sub

    <Fact>
    Public Sub WindTimingListsTheArrivalOfEachStrength()
        Dim tab As TabPageAdv = RunReport(Talon(_host), "Wind Timing All Affected Areas")
        Dim rows As List(Of String()) = Cells(Grid(tab))
        Assert.Equal({"FL Alpha", "FL Bravo"}, rows.Select(Function(r) r(0)))
        Dim at As Func(Of String, Date) = Function(c) Date.ParseExact(c.Substring(0, 8), "MM/dd HH", Globalization.CultureInfo.InvariantCulture)
        For Each r As String() In rows
            ' 34, 50 and 64 kt arrive in that order; each END column gives in brackets the hours since that strength came.
            Assert.True(at(r(1)) <= at(r(2)) AndAlso at(r(2)) <= at(r(3)), String.Join(" | ", r))
            For Each pair As Integer() In {New Integer() {1, 6}, New Integer() {2, 5}, New Integer() {3, 4}}
                Assert.Equal((at(r(pair(1))) - at(r(pair(0)))).TotalHours, CDbl(r(pair(1)).Split("["c)(1).TrimEnd("]"c)))
            Next
        Next
        Assert.StartsWith("77kt", Row(tab, "FL Alpha")(7))
        ' One county in the floating window, from the map tab reached from the outlook tab: the wind direction is named
        ' by its compass point, and the main tabs keep their names and selection.
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        f.TextAndMapTab.SelectedIndex = 2
        f.TextAndMapTab.SelectedIndex = 0
        Dim tabs As String() = f.TextAndMapTab.TabPages.Cast(Of TabPageAdv).Select(Function(t) t.Text).ToArray()
        Dim floating As Form = Global.Ellaza.My.MyProject.Forms.FloatingReportForm
        WhenOpen("SelectCountyForm", Sub(d) PressNamed(d, "OKButton"))
        Try
            RunReport(f, "Wind Timing for Single Location", "ReportLocation3")
            Dim directions As List(Of String) = Cells(Grid(floating)).Where(Function(r) r(0) <> "").Select(Function(r) r(2)).ToList()
            Assert.NotEmpty(directions)
            Assert.All(directions, Sub(d) Assert.Matches("^(Variable|[NESW]{1,3} \(\d{3}\))$", d))
            ' The name is the 16-point one of the bearing (330 is NNW).
            Dim points As String() = Split("N NNE NE ENE E ESE SE SSE S SSW SW WSW W WNW NW NNW")
            Assert.All(directions.Where(Function(d) d <> "Variable"), Sub(d) Assert.Equal(points(CInt(CInt(d.Substring(d.Length - 4, 3)) / 22.5) Mod 16), d.Split(" "c)(0)))
        Finally
            floating.Close()
        End Try
        Assert.Equal(0, f.TextAndMapTab.SelectedIndex)
        Assert.Equal(tabs, f.TextAndMapTab.TabPages.Cast(Of TabPageAdv).Select(Function(t) t.Text))
        ' Refresh keeps the first county (Alpha, county 0) chosen before or after Bravo's, on its tab and in the floating window.
        Dim timingOf As Func(Of String, String, TabPageAdv) = Function(county, location)
            ChooseCounty(county)
            Return RunReport(f, "Wind Timing for Single Location", location)
        End Function
        Dim alpha As TabPageAdv = timingOf("Alpha", "ReportLocation1")
        timingOf("Bravo", "ReportLocation1")
        floating = Global.Ellaza.My.MyProject.Forms.FloatingReportForm
        Try
            timingOf("Alpha", "ReportLocation3")
            PressNamed(floating, "bottombuttonrefresh")
            Assert.EndsWith("(FL Alpha)", floating.Controls("typeofreportlabel").Text)
        Finally
            floating.Close()
        End Try
        f.TextAndMapTab.SelectedTab = alpha
        CType(alpha.Controls("bottombuttonrefresh"), Button).PerformClick()
        Assert.Equal("Wind Timing (Alpha, FL)", alpha.Text)
    End Sub

    <Fact>
    Public Sub StatisticsGraphPlotsForwardSpeedInMph()
        Dim g As PictureBox = RunReport(Talon(_host), "Storm Statistics Graph").Controls.OfType(Of PictureBox)().First()
        ' The plot spans 12 to 90 % of the width and 12 to 80 % of the height; its speed axis (mph) runs from 0 at the
        ' bottom to 100 at the top. Advisories 1 and 2 moved at the same speed (knots): a flat line between them.
        Dim s As P.OldStormStats() = P.Stats, left As Integer = CInt(g.Width * 0.12), bottom As Integer = CInt(g.Height * 0.8)
        Dim x As Integer = CInt(left + (CInt(g.Width * 0.9) - left) / P.GraphDays / 4 * (s(1).GraphPoint + s(2).GraphPoint) / 2)
        Dim y As Integer = Enumerable.Range(bottom - 60, 59).First(Function(r) CType(g.Image, Bitmap).GetPixel(x, r).ToArgb() = Color.Black.ToArgb())
        Dim mph As Double = s(1).Movement * 1.1508 / 100 * (bottom - CInt(g.Height * 0.12))
        Assert.InRange(bottom - y, mph - 1.5, mph + 1.5)
    End Sub

    <Fact>
    Public Sub ClosestApproachGivesNauticalAndStatuteMiles()
        Dim tab As TabPageAdv = RunReport(Talon(_host), "Closest Approach Of Storm Center")
        ' The track crosses Alpha; Bravo and Charlie lie west of it.
        Assert.Equal({"10 or less", "10 or less", "In County"}, {Row(tab, "FL Alpha")(1), Row(tab, "FL Alpha")(2), Row(tab, "FL Alpha")(4)})
        Assert.Equal({"13", "15", "ESE"}, {Row(tab, "FL Bravo")(1), Row(tab, "FL Bravo")(2), Row(tab, "FL Bravo")(5)})
        Assert.Equal({"104", "120", "E"}, {Row(tab, "AL Charlie")(1), Row(tab, "AL Charlie")(2), Row(tab, "AL Charlie")(5)})
        ' Closest puts the nearest first, whatever the order before. The sort buttons' choice holds for later reports.
        Dim sortType As Short = P.AnalysisSortType
        Try
            CType(tab.Controls("bottombuttonsortalphabetical"), Button).PerformClick()
            CType(tab.Controls("bottombuttonsortclosest"), Button).PerformClick()
        Finally
            P.AnalysisSortType = sortType
        End Try
        Assert.Equal({"FL Alpha", "FL Bravo", "AL Charlie"}, Cells(Grid(tab)).Select(Function(r) r(0)))
    End Sub

    <Fact>
    Public Sub WindProbabilitiesAddUpOverThePeriods()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim tab As TabPageAdv = RunWithWindProbabilities(f, "Wind Probabilities All Affected Areas")
        Dim rows As List(Of String()) = Cells(Grid(tab))
        Assert.Equal("16 (16)|16 (32)|16 (48)|17 (65)", String.Join("|", Row(tab, "FL Alpha - 34kt").Skip(1).Take(4)).Replace("  ", " ").Replace("  ", " "))
        ' Each period gives its own chance and, in brackets, the chance so far.
        For Each r As String() In rows
            Dim total As Integer = 0
            For Each c As String In r.Skip(1).Where(Function(x) Not x.StartsWith("X"))
                total += CInt(c.Split("("c)(0))
                Assert.Equal(total, CInt(c.Split("("c)(1).TrimEnd(")"c)))
            Next
        Next
    End Sub

    <Fact>
    Public Sub WindProbabilityGraphChartsEachPeriodOfTheCounty()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim graphOf As Func(Of String, TabPageAdv) = Function(county)
            ChooseCounty(county)
            Return RunWithWindProbabilities(f, "Wind Probabilities Single Location Graph")
        End Function
        Dim tab As TabPageAdv = graphOf("Alpha")
        ' Alpha's highest point, 30.2N 85.5W, lies 2/5 of the way from 30.0N to 30.5N: in the first 6 h 7.8 to 8.4 % (34 kt)
        ' gives 8.04, 4.5 to 4.9 (50 kt) 4.66, 2.2 to 2.4 (64 kt) 2.28, rounded 8, 5 and 2. The periods add up to the
        ' chance by 48 h: 62.8 to 67.4 gives 64.64, 65 %.
        Dim s As Series() = CType(tab.Controls("reportchart"), Chart).Series.ToArray()
        Assert.Equal({"WindProbs34", "WindProbs50", "WindProbs64"}, s.Select(Function(x) x.Name))
        Assert.All(s, Sub(x) Assert.Equal(20, x.Points.Count))
        Assert.Equal({8.0, 5.0, 2.0}, s.Select(Function(x) x.Points(0).YValues(0)))
        Assert.Equal(65.0, s(0).Points.Sum(Function(p) p.YValues(0)))
        ' Saved from the print form as a graphics file: the chart's image.
        Dim bmp As String = Path.Combine(_host.DataRoot, "windprobs.bmp")
        WhenOpen("PrintForm", Sub(d)
            CType(d, Global.Ellaza.PrintForm).PrintOutput2.Checked = True
            SaveAs(bmp)
            PressNamed(d, "OKButton")
        End Sub)
        f.PrintToolStripButton.PerformClick()
        Rethrow()
        Using img As Image = Image.FromFile(bmp)
            Assert.Equal(tab.Controls("reportchart").Size, img.Size)
        End Using
        ' With a later issue (09Z) unzipped beside the first, a new graph (Bravo's, on a new tab) and, as after a start,
        ' a refreshed one chart from 09Z: their first period ends when the 03Z graph's second did. The refresh on
        ' Alpha's tab charts Alpha again.
        Dim latest As String = Path.Combine(_host.AppData, "WindProbs", "latest")
        File.Copy(Path.Combine(latest, "tpcprblty.2026121303.zip"), Path.Combine(latest, "tpcprblty.2026121309.zip"))
        Try
            Dim at09Z As String = s(0).Points(1).AxisLabel
            Assert.Equal(at09Z, CType(graphOf("Bravo").Controls("reportchart"), Chart).Series(0).Points(0).AxisLabel)
            f.TextAndMapTab.SelectedTab = tab
            P.windProbsDir = ""
            CType(tab.Controls("bottombuttonrefresh"), Button).PerformClick()
            Dim refreshed As Chart = CType(tab.Controls("reportchart"), Chart)
            Assert.Equal({"Percent Probabilities Graph for Alpha, FL", at09Z}, {refreshed.Titles(0).Text, refreshed.Series(0).Points(0).AxisLabel})
            ' So does the text report after a start, before Wind Probabilities is ticked: Alpha's 8 % by 15Z.
            P.windProbsDir = ""
            ChooseCounty("Alpha")
            Dim at15Z As Date = New Date(2026, 12, 13, 15, 0, 0, DateTimeKind.Utc).ToLocalTime()
            Assert.Equal(at15Z.ToShortDateString & " " & at15Z.Hour.ToString("00") & Global.Ellaza.mod_DefaultSettings.TimeZoneAbbreviation(at15Z) & "|8 (8)",
                         Cells(Grid(RunReport(f, "Wind Probabilities Single Location"))).Select(Function(r) r(0) & "|" & r(1)).FirstOrDefault())
        Finally
            File.Delete(Path.Combine(latest, "tpcprblty.2026121309.zip"))
        End Try
    End Sub

    <Fact>
    Public Sub RainfallReportGivesTheDailyRainOfEachCounty()
        Dim tab As TabPageAdv = RunReport(Talon(_host), "Rainfall For All Affected Areas")
        Assert.Equal({"AL Charlie", "FL Alpha", "FL Bravo"}, Cells(Grid(tab)).Select(Function(r) r(0)).OrderBy(Function(s) s))
        Assert.Equal({"1.00 to 1.50 Inches", "0.50 to 1.00 Inches", "0.00 Inches", "1.50 Inches or more"}, Row(tab, "FL Bravo").Skip(1))
        Assert.Equal({"0.00 Inches", "0.50 to 1.00 Inches", "0.00 Inches", "0.50 Inches or more"}, Row(tab, "AL Charlie").Skip(1))
        ' Most Rain puts the largest totals first, whatever the order before.
        CType(tab.Controls("bottombuttonsortalphabeticalrain"), Button).PerformClick()
        CType(tab.Controls("bottombuttonsortbyraintotal"), Button).PerformClick()
        Assert.Equal("AL Charlie", Cells(Grid(tab)).Last()(0))
        ' Refresh keeps the rain sort chosen last, and sorts as Most Rain does whichever sort a wind report chose last. A
        ' third day of 3.00 over Bravo and Charlie: Most Rain gives Bravo 4.50, Charlie 3.50 (none on day 1), Alpha 1.50.
        Dim sortType As Short = P.AnalysisSortType, f As Global.Ellaza.Ellaza = _host.MainForm(), wind As TabPageAdv = RunReport(f, "Wind Timing All Affected Areas")
        Dim qpf As String = Path.Combine(_host.AppData, "rain", "LATEST.qpf"), stock As String = File.ReadAllText(qpf)
        Try
            File.AppendAllText(qpf, "QPFTLN QP VT 12/16/2026 12Z" & vbCrLf & " 3.00 300880 310880 310858 300858 300880" & vbCrLf)
            For Each sort As String In {"bottombuttonsortstrongest", "bottombuttonsortearliest", "bottombuttonsortalphabeticalrain", "bottombuttonsortbyraintotal"}
                Dim sorted As TabPageAdv = If(sort.Contains("rain"), tab, wind)
                f.TextAndMapTab.SelectedTab = sorted
                CType(sorted.Controls(sort), Button).PerformClick()
                f.TextAndMapTab.SelectedTab = tab
                CType(tab.Controls("bottombuttonrefresh"), Button).PerformClick()
                Assert.Equal(If(sort.EndsWith("rain"), {"AL Charlie", "FL Alpha", "FL Bravo"}, {"FL Bravo", "AL Charlie", "FL Alpha"}), Cells(Grid(tab)).Select(Function(r) r(0)))
            Next
        Finally
            File.WriteAllText(qpf, stock)
            P.AnalysisSortType = sortType
        End Try
    End Sub

    <Fact>
    Public Sub WindDecayListsTheCountiesInTheDecayArea()
        WhenOpen("MEOWChooseForm", Sub(d) PressNamed(d, "OKButton"))
        Dim tab As TabPageAdv = RunReport(Talon(_host), "Wind Decay Affected Areas")
        ' The category 2 area of gulf.mew covers Alpha and Bravo; Charlie lies west of both areas.
        Assert.Equal({"FL Alpha", "FL Bravo"}, Cells(Grid(tab)).Select(Function(r) r(0)))
        Assert.Equal(">=050 knots (58mph) and <65 knots (75mph)", Row(tab, "FL Alpha")(1))
        Assert.EndsWith("( 2 Items)", tab.Controls("typeofreportlabel").Text)
    End Sub

    <Fact>
    Public Sub RainfallTitleCountsTheListedCounties()
        Dim tab As TabPageAdv = RunReport(Talon(_host), "Rainfall For All Affected Areas")
        Assert.Equal("Rainfall Report (3 Items)", tab.Controls("typeofreportlabel").Text)
    End Sub

    <Fact>
    Public Sub ReportTabsAreRenamedAndRemoved()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        RunReport(f, "Storm Statistics")
        Dim tab As TabPageAdv = RunReport(f, "Storm Statistics")
        WhenOpen(Function(d) d.Text = "Rename Report Tab", Sub(d)
            d.Controls.OfType(Of TextBox)().First().Text = "My report"
            d.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
        End Sub)
        f.popRenameTab.PerformClick()
        Assert.Equal("My report", tab.Text)
        ' Both removals ask first.
        _host.Answer = "OK"
        Try
            f.RemoveTab.PerformClick()
            Assert.DoesNotContain(tab, f.TextAndMapTab.TabPages.Cast(Of TabPageAdv))
            f.RemoveAllAnalysisTabs.PerformClick()
        Finally
            _host.Answer = Nothing
        End Try
        Assert.Empty(f.TextAndMapTab.TabPages.Cast(Of TabPageAdv).Where(Function(t) CStr(t.Tag) = "report"))
        Assert.Equal({0, 0}, {CInt(P.AnalysisTabCount), f.TextAndMapTab.SelectedIndex})
    End Sub

    <Fact>
    Public Sub FloatingReportButtonsRedoTheList()
        Dim floating As Form = Global.Ellaza.My.MyProject.Forms.FloatingReportForm
        Dim listed As Integer
        Try
            RunReport(Talon(_host), "Evacuation Timing All Affected Areas", "ReportLocation3")
            ' In Error Cone leaves out Charlie, which lies outside the cone.
            PressNamed(floating, "bottombuttonerrorcone")
            listed = Cells(Grid(floating)).Count
        Finally
            PressNamed(floating, "bottombuttonallitems")
            floating.Close()
        End Try
        Assert.Equal(3, listed)
        ' Rainfall's Refresh keeps the order of the rain sort chosen last: Charlie first only after Alphabetical.
        Dim sortType As Short = P.AnalysisSortType
        Try
            RunReport(Talon(_host), "Rainfall For All Affected Areas", "ReportLocation3")
            floating = Global.Ellaza.My.MyProject.Forms.FloatingReportForm
            For Each sort As String In {"bottombuttonsortbyraintotal", "bottombuttonsortalphabeticalrain", "bottombuttonsortbyraintotal"}
                PressNamed(floating, sort)
                PressNamed(floating, "bottombuttonrefresh")
                Assert.Equal(sort.EndsWith("rain"), Cells(Grid(floating))(0)(0) = "AL Charlie")
            Next
        Finally
            floating.Close()
            P.AnalysisSortType = sortType
        End Try
    End Sub

    ' The storm statistics list gives the past advisories' times with their zone's initial, as it
    ' gives the forecast hours'.
    <Fact>
    Public Sub StormStatisticsGiveEachTimeItsZone()
        Dim rows As List(Of String()) = Cells(Grid(RunReport(Talon(_host), "Storm Statistics")))
        Dim zone As String = rows.First(Function(r) r(1) = "0 hr fcst")(0).Substring(11)
        Assert.NotEqual("", zone)
        Assert.All(rows.Where(Function(r) r(1).StartsWith("Advisory")), Sub(r) Assert.Equal(zone, r(0).Substring(11)))
    End Sub

    <Fact>
    Public Sub CountyDialogListsTheCountiesOfTheStatePickedWithTheKeys()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ' The dialog opens on Florida; Alabama is reached with the arrow keys, without a click.
        P.DefaultSingleLocStateItem = 1 : P.DefaultSingleLocCountyItem = 0
        WhenOpen("SelectCountyForm", Sub(d)
            Dim c As Global.Ellaza.SelectCountyForm = CType(d, Global.Ellaza.SelectCountyForm)
            c.StateList.SelectedIndex = c.StateList.FindString("Alabama")
            c.CountyList.SelectedIndex = 0
            c.OKButton.PerformClick()
        End Sub)
        Assert.Equal("Wind Timing (Charlie, AL)", RunReport(f, "Wind Timing for Single Location").Text)
    End Sub

    <Fact>
    Public Sub SingleLocationWindIsAtLeastTropicalStormInsideThe34KtArea()
        ' Bravo lies in the 34-kt area from 14 UTC of the 13th, outside the 64-kt area until 04 UTC of the 14th.
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ChooseCounty("Bravo")
        Dim rows As List(Of String()) = Cells(Grid(RunReport(f, "Wind Timing for Single Location")))
        Assert.Contains(rows, Function(r) r(3) = "0 miles" AndAlso r(5) <> "0 miles")
        Assert.DoesNotContain(rows, Function(r) r(3) = "0 miles" AndAlso r(1) = "less than 34kt")
    End Sub

    <Fact>
    Public Sub TimelineRowKeepsAnActionWhoseFirstWordFillsTheColumn()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim line As Global.Ellaza.TimeLineItem = P.UserSetupSetting.TimeLines(0), action As String = line.Action
        line.Action = "Notifications to the made-up shelters"
        Try
            ChooseCounty("Alpha")
            Dim tab As TabPageAdv = RunReport(f, "Wind Timing for Single Location")
            CType(tab.Controls("bottombuttontimeline"), Button).PerformClick()
            Dim row As String() = Cells(Grid(tab)).First(Function(r) r(0).EndsWith("hrs -->"))
            Assert.Equal("notifications to the made-up shelters", String.Join(" ", row.Skip(1).Where(Function(c) c <> "")))
        Finally
            line.Action = action
            P.TimeLineOn = False
        End Try
    End Sub

    <Fact>
    Public Sub ClosestApproachLocalsOnlySaysWhenNoneIsSetUp()
        Dim tab As TabPageAdv = RunReport(Talon(_host), "Closest Approach Of Storm Center")
        Dim alpha As Integer = Array.FindIndex(P.EdgeCoordsArray, Function(c) Trim(c.CountyName) = "Alpha")
        Dim logged As Integer = TestTools.LogLines().Count
        Try
            ' No local county: the notice fills the one row. Alpha alone: its row, with no error.
            CType(tab.Controls("bottombuttonlocalscloseapchonly"), Button).PerformClick()
            Assert.Equal({"No Locals", "Set Up"}, Cells(Grid(tab)).Single().Take(2))
            P.EdgeCoordsArray(alpha).DefaultCounty = True
            CType(tab.Controls("bottombuttonlocalscloseapchonly"), Button).PerformClick()
            Assert.Equal({"FL Alpha"}, Cells(Grid(tab)).Select(Function(r) r(0)))
        Finally
            P.EdgeCoordsArray(alpha).DefaultCounty = False
            CType(tab.Controls("bottombuttonallitems"), Button).PerformClick()
        End Try
        Assert.Empty(TestTools.LogLines().Skip(logged))
    End Sub

    ' Under each day line the statistics graph gives the hour with its zone's initial, as the statistics list does,
    ' where the zone's name is one word too (as on this machine).
    <Fact>
    Public Sub StatisticsGraphGivesEachDaysHourWithItsZone()
        Dim g As PictureBox = RunReport(Talon(_host), "Storm Statistics Graph").Controls.OfType(Of PictureBox)().First()
        ' Below the first day line the date (five characters) inks rows 5 to 15 under the plot, the hour rows 16 to 27.
        Dim bm As Bitmap = CType(g.Image, Bitmap), left As Integer = CInt(g.Width * 0.12), bottom As Integer = CInt(g.Height * 0.8)
        Dim x As Integer = CInt(left + (CInt(g.Width * 0.9) - left) / P.GraphDays)
        Dim inked As Func(Of Integer, Integer, Integer) = Function(top, rows) Enumerable.Range(x - 20, 50).Count(Function(c) Enumerable.Range(top, rows).Any(Function(r) bm.GetPixel(c, r).GetBrightness() < 0.5))
        ' Three characters ink over half as many columns as five; the hour's first digit alone does not.
        Assert.True(2 * inked(bottom + 16, 12) > inked(bottom + 5, 11))
    End Sub
End Class
