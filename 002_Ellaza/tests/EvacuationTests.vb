Imports System.Drawing
Imports System.Windows.Forms
Imports Ellaza
Imports P = Ellaza.A_PublicSubs

''' <summary>Evacuation data, options, scenario choice, clearance times, facilities and the risk profile (jobs 26-30).</summary>
<Collection("Program")>
Public Class EvacuationTests
    Implements IDisposable
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tidy(_host)
    End Sub

    Private Shared Function Scenario(ByVal abbrev As String) As Integer
        Return Array.FindIndex(P.EvacScenario, Function(s) s.ScenarioAbbrev = abbrev AndAlso Not s.Facility)
    End Function

    Private Shared Function Log() As String
        Return String.Join(vbLf, Global.Ellaza.My.MyProject.Forms.LogForm.LogListBox.Items.Cast(Of Object))
    End Function

    <Fact>
    Public Sub EvacDataIsReadFromEveryCttFile()
        Talon(_host)
        ReadSetup()
        ' FL001: 1 scenario + 1 facility, FL003: 2 scenarios, AL001: 2 scenarios; a facility is also a scenario.
        Assert.Equal(6S, P.TotalEvacScenarios)
        Assert.Equal(1S, P.TotalFacilities)
        ' 80 hours per scenario: per category, per response (Immediate..Slow), the occupancies Low..Worst.
        Dim a As P.EvacRecord = P.EvacScenario(Scenario("ALPA"))
        Assert.Equal({6.0F, 7.0F, 7.5F, 8.5F, 23.5F}, {a.ClrTime(0, 0, 0), a.ClrTime(0, 1, 0), a.ClrTime(1, 0, 0), a.ClrTime(0, 0, 1), a.ClrTime(3, 3, 4)})
        Dim fac As P.FacilityRecord = P.FacilityData(0)
        Assert.Equal({20S, 10S, 13S}, {CShort(fac.MobilizeTime(2)), CShort(fac.CloseTime(2)), CShort(fac.FloodHrsBefore(5, 0))})
        Assert.Equal(27.5F, CSng(fac.EvacTime(3, 3, 4)))
        Dim fs As P.EvacRecord = P.EvacScenario.First(Function(s) s.Facility)
        Assert.Equal("Alpha Shores Care Home (made up)", fs.ScenarioName)
        Assert.Equal(CSng(fac.EvacTime(2, 1, 0)), fs.ClrTime(2, 1, 0))
        ' Each scenario is tied to its county of countyedges.cfg (Charlie is the third).
        Assert.Equal(2S, CShort(P.EvacScenario(Scenario("CHRB")).EdgeCoordsNumber))
    End Sub

    <Fact>
    Public Sub UnreadableCttFileIsReportedAndTheOthersStillLoad()
        Talon(_host)
        Dim bad As String = Path.Combine(_host.AppData, "evacdata", "ZZ999.ctt")
        File.WriteAllText(bad, """ZZ"",""Zulu"",1,0" & vbCrLf & """Zulu A"",""ZULA""" & vbCrLf & "six,seven" & vbCrLf)
        Try
            ReadSetup()
            Assert.Contains("DefaultSetup_EvacData", Log())
            Assert.Contains("ZZ999.ctt", Log())
            Assert.Equal(6S, P.TotalEvacScenarios)
        Finally
            File.Delete(bad)
            ReadSetup()
        End Try
    End Sub

    <Fact>
    Public Sub NoEvacuationDataGivesThePluginMessage()
        Talon(_host)
        Dim dir As String = Path.Combine(_host.AppData, "evacdata")
        Directory.Move(dir, dir & "-away")
        Try
            ReadSetup()
            Assert.Equal(0S, P.TotalEvacScenarios)
            _host.Messages.Clear()
            Using d As New EvacScenarioSelectForm
                d.Show()
                _host.Pump()
            End Using
            Assert.Contains(_host.Messages, Function(m) m.StartsWith("There are no EvacData plugins on your PC."))
        Finally
            Directory.Move(dir & "-away", dir)
            ReadSetup()
        End Try
    End Sub

    <Fact>
    Public Sub NewerEvacDataFromUpdateNowIsReadAtOnce()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ' The local FL003.ctt is older than the plug-in list's date and names its first zone otherwise.
        Dim ctt As String = Path.Combine(_host.AppData, "evacdata", "FL003.ctt")
        File.WriteAllText(ctt, File.ReadAllText(ctt).Replace("Bravo Zone A", "Bravo Zone Old"))
        File.SetLastWriteTime(ctt, New Date(2020, 1, 1))
        ReadSetup()
        Assert.Contains(P.EvacScenario, Function(s) s.ScenarioName = "Bravo Zone Old")
        ' An older plugins.cfg in the last listing: Update Now fetches it, then the newer FL evacuation zip.
        Dim listing As String = Path.Combine(_host.AppData, "filesizes.txt")
        File.WriteAllText(listing, File.ReadAllText(listing).Replace("""plugins.cfg"",""Dec 01 2026""", """plugins.cfg"",""Nov 01 2026"""))
        TestTools.UpdateNow(f)
        Assert.Contains(P.EvacScenario, Function(s) s.ScenarioName = "Bravo Zone A")
    End Sub

    <Fact>
    Public Sub EvacOptionsApplyToAllScenariosAndCancelRestores()
        Talon(_host)
        Dim was As String = Nothing
        Using d As New EvacOptionsForm
            d.Show()
            _host.Pump()
            was = String.Join(";", P.EvacScenario.Select(Function(s) String.Join(",", s.SSCat, s.Occupancy, s.Response, s.BufferHrs)))
            Try
                Assert.Equal(5, d.EvacOptionsGrid.Rows.Cast(Of DataGridViewRow).Count(Function(r) CStr(r.Cells(1).Value & "") <> ""))
                d.SSCat3Option.Checked = True
                d.TouristOption3.Checked = True
                d.ResponseOption3.Checked = True
                d.BufferYesOption.Checked = True
                d.BufferCombo.SelectedIndex = 2
                d.ApplyToAllBtn.PerformClick()
                For Each ab As String In {"ALPA", "BRVA", "BRVB", "CHRA", "CHRB"}
                    Dim s As P.EvacRecord = P.EvacScenario(Scenario(ab))
                    Assert.Equal({3S, 4S, 4S, 2S}, {CShort(s.SSCat), CShort(s.Occupancy), CShort(s.Response), CShort(s.BufferHrs)})
                    Dim row As DataGridViewRow = d.EvacOptionsGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = ab)
                    Assert.Equal(s.ClrTime(3, 3, 2) + 2, CSng(row.Cells(6).Value))
                Next
            Finally
                d.EvacOptionsCancelBtn.PerformClick()
            End Try
        End Using
        ' Cancel puts back every scenario as it was, the facility's and the buffer too.
        Assert.Equal(was, String.Join(";", P.EvacScenario.Select(Function(s) String.Join(",", s.SSCat, s.Occupancy, s.Response, s.BufferHrs))))
    End Sub

    <Fact>
    Public Sub ScenarioChosenInTheSelectDialogBecomesTheEvacLocation()
        Talon(_host)
        Dim shown As Func(Of EvacScenarioSelectForm, List(Of DataGridViewRow)) = Function(d) d.EvacSelectGrid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).ToList()
        Using d As New EvacScenarioSelectForm
            WhenOpen("EvacScenarioSelectForm", Sub(x)
                d.StateList.SelectedItem = "Alabama"
                Assert.Equal({"AL Charlie", "AL Charlie"}, shown(d).Select(Function(r) CStr(r.Cells(0).Value)))
                d.EvacSelectGrid.ClearSelection()
                shown(d).First(Function(r) CStr(r.Cells(1).Value) = "CHRA").Selected = True
                d.ContinueButton.PerformClick()
            End Sub)
            Assert.Equal(DialogResult.OK, d.ShowDialog())
            Rethrow()
            Assert.Equal(Scenario("CHRA"), CInt(P.ChosenEvacLocation))
            ' Opened again, it lists every state once and every scenario, with the choice (the first row) selected.
            WhenOpen("EvacScenarioSelectForm", Sub(x)
                Assert.Equal({"   All Scenarios", "Alabama", "Florida"}, d.StateList.Items.Cast(Of String))
                Assert.Equal({"CHRA"}, shown(d).Where(Function(r) r.Selected).Select(Function(r) CStr(r.Cells(1).Value)))
                Assert.Equal(6, shown(d).Count)
                d.CancelItButton.PerformClick()
            End Sub)
            d.ShowDialog()
            Rethrow()
        End Using
    End Sub

    <Fact>
    Public Sub SingleLocationRefreshKeepsTheScenarioOfItsTabAndOfTheFloatingWindow()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ' BRVB on a tab, then ALPA floating: each Refresh keeps its own scenario.
        ChooseScenario("BRVB")
        Dim brvb As Control = RunReport(f, "Evacuation Timing Single Location", "ReportLocation1")
        Dim floating As Form = Global.Ellaza.My.MyProject.Forms.FloatingReportForm
        Try
            ChooseScenario("ALPA")
            RunReport(f, "Evacuation Timing Single Location", "ReportLocation3")
            PressNamed(floating, "bottombuttonrefresh")
            Assert.EndsWith("ALPA", floating.Controls("typeofreportlabel").Text)
            ' Its New Scenario asks for the report and scenario again.
            ChooseScenario("BRVA")
            RunReport(f, "Evacuation Timing Single Location", "ReportLocation3", CType(floating.Controls("bottombuttonnewscenario"), Button))
            Assert.EndsWith("BRVA", floating.Controls("typeofreportlabel").Text)
        Finally
            floating.Close()
        End Try
        CType(brvb.Controls("bottombuttonrefresh"), Button).PerformClick()
        Assert.EndsWith("BRVB", brvb.Controls("typeofreportlabel").Text)
    End Sub

    <Fact>
    Public Sub RiskProfileResourceOpensTheClearanceTimeBrowser()
        Talon(_host)
        RiskProfile.LoadRiskProfile("FL")
        P.RPLocalOrState = "Local" : P.RPCounty = "Alpha" : P.RPCountyStateAbbrev = "FL"
        mod_Miscellaneous.GetRPResourcesAction(CShort(Array.FindIndex(P.RiskProfileStateReferences, Function(r) r.ActionString = "clrtimebrowser")))
        Dim b As ClearanceTimeBrowserForm = Global.Ellaza.My.MyProject.Forms.ClearanceTimeBrowserForm
        Try
            Assert.True(b.Visible)
            Assert.Equal("Clearance Times (hours) for FL Alpha", b.Text)
            Assert.Contains("Alpha Zone A", b.ClrTimeTextBox.Text)
            Assert.DoesNotContain("Bravo", b.ClrTimeTextBox.Text)
            ' One row a line: Alpha Zone A's hours for a category 1 storm and an immediate response.
            Assert.Contains(" Immediate       06.00  07.00  08.00  09.00", b.ClrTimeTextBox.Lines)
        Finally
            b.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FacilityTimingIsListedAndExported()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim tab As Control = RunReport(f, "Facility Timing Details")
        Dim row As String() = Cells(Grid(tab)).Single()
        Assert.Equal({"Alpha", "Surge", "FL Alpha", "Made-up Health Inc", "NH"}, {row(0), row(1), row(7), row(8), row(9)})
        ' Mobilize and closure show the facility's hours for the category of its scenario.
        Dim cat As Integer = P.EvacScenario.First(Function(s) s.Facility).SSCat - 1
        Assert.EndsWith("(" & Str(P.FacilityData(0).MobilizeTime(cat)) & ")", row(2))
        Assert.EndsWith("(" & Str(P.FacilityData(0).CloseTime(cat)) & ")", row(4))
        Dim csv As String = Path.Combine(_host.DataRoot, "facilities.csv")
        SaveAs(csv)
        CType(f.TextAndMapTab.SelectedTab.Controls("bottombuttonfacilityexport1"), Button).PerformClick()
        Dim lines As String() = File.ReadAllLines(csv)
        Assert.StartsWith("""Facility Location"",""EvacType""", lines(0))
        Assert.EndsWith("""Facility Name"",""Owner Usage"",""Hazard Type""", lines(0))
        Assert.EndsWith("""Alpha Shores Care Home (made up)"",""Nursing home"",""FLOOD""", lines(1))
        ' Floating, it opens and refreshes with no error.
        Dim floating As Form = Global.Ellaza.My.MyProject.Forms.FloatingReportForm, logged As Integer = TestTools.LogLines().Count
        Try
            RunReport(f, "Facility Timing Details", "ReportLocation3")
            PressNamed(floating, "bottombuttonrefresh")
            Assert.Equal("Alpha", Cells(Grid(floating)).Single()(0))
        Finally
            floating.Close()
        End Try
        Assert.Empty(TestTools.LogLines().Skip(logged))
    End Sub

    <Fact>
    Public Sub FacilityOptionsCancelPutsBackEveryEvacuationHour()
        Dim tab As Control = RunReport(Talon(_host), "Facility Timing Details")
        Dim was As Single(,,) = CType(P.FacilityData(0).EvacTime.Clone(), Single(,,))
        WhenOpen("FacilityOptionsForm", Sub(d)
            Dim fo As FacilityOptionsForm = CType(d, FacilityOptionsForm)
            fo.EvacButton.Checked = True
            fo.EvacTextBox.Text = "2"
            fo.ApplyToAllButton.PerformClick()
            fo.CancelBtn.PerformClick()
        End Sub)
        CType(tab.Controls("bottombuttonfacilityoptions"), Button).PerformClick()
        Rethrow()
        Assert.Equal(was, P.FacilityData(0).EvacTime)
    End Sub

    <Fact>
    Public Sub FacilityFilterListsOnlyTheTickedJurisdictions()
        Dim tab As Control = RunReport(Talon(_host), "Facility Timing Details")
        Try
            For Each keep As Boolean In {True, False}
                WhenOpen("FacilityFilterForm", Sub(d)
                    Dim ff As FacilityFilterForm = CType(d, FacilityFilterForm)
                    ff.UseSelectedButton.Checked = True
                    ff.JurisdictionListBox.SetItemChecked(0, keep)
                    ff.ApplyButton.PerformClick()
                End Sub)
                CType(tab.Controls("bottombuttonfacilityfilter"), Button).PerformClick()
                Assert.Equal(If(keep, 1, 0), Cells(Grid(tab)).Where(Function(r) r(0) = "Alpha").Count())
            Next
        Finally
            P.FacilityFilter.ListSelectedOnly = False : P.FacilityFilter.SelectedJurisdiction = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub RiskProfileReportDrawsTheStateProfile()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ' Run on the Current Tab over another report.
        RunReport(f, "Storm Statistics")
        Dim tab As Control = RunReport(f, "Risk Profile for FL", "ReportLocation2")
        Assert.Equal("risk profile", CStr(tab.Tag))
        Assert.Equal({"Florida", "1", "2", "2"}, {P.RiskStateFullName, CStr(P.NumberStateGroups), CStr(P.RPCCounties), CStr(P.NumberOfStateReferencesLoaded)})
        ChooseProfileCounty(tab, "FL Alpha")
        Dim pic As PictureBox = CType(tab.Controls("riskprofilegraph"), PictureBox)
        Dim drawn As Func(Of Boolean) = Function()
                Dim bmp As Bitmap = CType(pic.Image, Bitmap)
                Return Enumerable.Range(0, bmp.Width \ 4).Any(Function(x) Enumerable.Range(0, bmp.Height \ 4).Any(Function(y) bmp.GetPixel(x * 4, y * 4).ToArgb() <> Color.White.ToArgb()))
            End Function
        Assert.Equal("Alpha", P.RPCounty)
        Assert.True(drawn())
        ' The summary, then a step back one advisory, redraw the profile.
        Dim first As Image = pic.Image
        Dim summary As Button = CType(tab.Controls("riskprofilebottombuttonsummary"), Button)
        summary.PerformClick()
        Assert.Equal("Summary (All Advy)", summary.Text)
        Assert.NotSame(first, pic.Image)
        Assert.True(drawn())
        CType(tab.Controls("riskprofilebottombuttonadvyminus"), Button).PerformClick()
        Assert.Equal(P.CurrentStormTotalRecords - 1, CInt(P.CurrentStormThisRecord))
        Assert.True(drawn())
        CType(tab.Controls("riskprofilebottombuttonadvyplus"), Button).PerformClick()
        Assert.Equal(P.CurrentStormTotalRecords, P.CurrentStormThisRecord)
        ' The main toolbar's Print, To Graphics File, saves the graph.
        Dim shown As String = Path.Combine(_host.DataRoot, "riskshown.bmp")
        PrintTests.SaveFromTab(f, tab, shown, Function(d) d.PrintWhatOption1)
        Using img As Image = Image.FromFile(shown)
            Assert.Equal(pic.Size, img.Size)
        End Using
        ' Made floating with the map tab selected, the profile leaves that tab's Tag alone (Remove ALL keeps the tab),
        ' and the floating window's Print, To Graphics File, saves the floating graph.
        Dim floating As Form = Global.Ellaza.My.MyProject.Forms.FloatingReportForm, saved As String = Path.Combine(_host.DataRoot, "risk.bmp")
        Try
            f.TextAndMapTab.SelectedTab = f.StormMapTab
            Dim mapTag As Object = f.StormMapTab.Tag
            RunReport(f, "Risk Profile for FL", "ReportLocation3")
            Assert.Equal(mapTag, f.StormMapTab.Tag)
            PrintTests.SaveFromFloating(saved, False)
            Using img As Image = Image.FromFile(saved)
                Assert.Equal(floating.Controls("riskprofilegraph").Size, img.Size)
            End Using
        Finally
            floating.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CountyProfileNamesTheScenarioOfTheLongestClearance()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ' For a while a made-up FL profile: two state groups, and one county group that asks for the clearance time.
        Dim buffer As Boolean = P.UseEvacBuffer
        Dim category() As String = {"""Current category of the storm"",""CURRENTCATOFSTORM"",""FL"",1", """Any"","">=0"","""",""green"",0"}
        WithRiskProfile({"statename,""Florida""", "state,2", """Statewide"",1", """Storm"",1"}.Concat(category).Concat(category).Concat({
            "local,1", """County"",1", """Clearance time"",""COUNTYGETCLEARANCETIME"",""FL"",1", """Any"","">=0"","""",""green"",0",
            "regions,1", """Made-up Coast"",""CST"",1", "counties,1", """FL"",""Bravo""", "watchwarncounties,1", """FL"",""Bravo"",2.5,3.5",
            "references,1", """hurrevac"",""Clearance time browser"",""clrtimebrowser"""}), Sub()
        Try
            ' Zone A set to Worst / Slow with a 1 hour buffer has the longest time; the later Zones A and B, set to
            ' Low / Immediate with a 4 hour buffer, stays shorter.
            P.UseEvacBuffer = True
            P.EvacScenario(Scenario("BRVA")).Occupancy = 4 : P.EvacScenario(Scenario("BRVA")).Response = 4 : P.EvacScenario(Scenario("BRVA")).BufferHrs = 1
            P.EvacScenario(Scenario("BRVB")).Occupancy = 1 : P.EvacScenario(Scenario("BRVB")).Response = 1 : P.EvacScenario(Scenario("BRVB")).BufferHrs = 4
            Dim tab As Control = RunReport(f, "Risk Profile for FL")
            ' Each level shows a button for each of its groups: two at the state, one at a county.
            Dim buttons As Func(Of IEnumerable(Of Boolean)) = Function() {"riskareadefinition", "stormintensity", "evaccharacteristics", "otherconsiderations", "onewayconcerns"}.Select(Function(n) tab.Controls("riskprofilebutton" & n).Visible)
            Assert.Equal({True, True, False, False, False}, buttons())
            ChooseProfileCounty(tab, "FL Bravo")
            Assert.Equal({True, False, False, False, False}, buttons())
            Assert.Contains(" Worst Occ. / Slow Resp.", P.LocalResultAmount(1, 1))
            Assert.EndsWith(" (includes 1 hrs buffer)", P.LocalResultAmount(1, 1))
        Finally
            P.UseEvacBuffer = buffer
        End Try
        End Sub)
    End Sub

    <Fact>
    Public Sub MissingRiskProfileFileIsReported()
        Talon(_host)
        RiskProfile.LoadRiskProfile("GA")
        Assert.Contains("There was an error generated in LoadRiskProfile routine", Log())
        Assert.Contains("garisk.rsk", Log())
    End Sub

    <Fact>
    Public Sub StateHoursToLandfallCountFromTheFirstHourInTheState()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ' For a while a made-up FL profile whose one state criterion asks for the hours to landfall.
        WithRiskProfile({"statename,""Florida""", "state,1", """Statewide"",1", """Hours to landfall"",""STATECPAHOURSTOLANDFALL"",""FL"",1",
            """Any"","">=0"","""",""green"",0", "regions,1", """Made-up Coast"",""CST"",2", "counties,2", """FL"",""Alpha""", """FL"",""Bravo""",
            "references,1", """hurrevac"",""Clearance time browser"",""clrtimebrowser"""}, Sub()
            RunReport(f, "Risk Profile for FL")
            ' Talon's track, tested against the counties at a tenth of a degree, is inside Alpha from hour 29 to 31.
            Assert.Equal(" 29 hrs", P.StateResultAmount(1, 1))
        End Sub)
    End Sub

    <Fact>
    Public Sub CountyProfileRatesTheCountysOwnWarningsAndProbabilities()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ' For a while a made-up FL profile: Alpha's coast runs from 1.5 to 3.5, and a made-up AL Alpha comes first
        ' in the probability list.
        Dim any As String = """Any"","">=0"","""",""green"",0"
        WithRiskProfile({"statename,""Florida""", "state,1", """Statewide"",1", """Current category of the storm"",""CURRENTCATOFSTORM"",""FL"",1", any,
            "local,1", """County"",2", """Watch or warning"",""COUNTYINWATCHORWARN"",""FL"",1", any, """Strike probability"",""COUNTYSTRIKEPROBRELATIVE"",""FL"",1", any,
            "regions,1", """Made-up Coast"",""CST"",1", "counties,1", """FL"",""Alpha""", "watchwarncounties,1", """FL"",""Alpha"",1.5,3.5",
            "probcounties,2", """AL"",""Alpha"",2,2,100", """FL"",""Alpha"",1,1,100",
            "references,1", """hurrevac"",""Clearance time browser"",""clrtimebrowser"""}, Sub()
            Dim tab As Control = RunReport(f, "Risk Profile for FL")
            ChooseProfileCounty(tab, "FL Alpha")
            ' The last advisory's hurricane warning from 2 to 3 lies wholly on Alpha's coast, between the tropical
            ' storm warnings that cross its ends.
            Assert.Equal(" Hurricane Warning", P.LocalResultAmount(1, 1))
            ' FL Alpha's point 1 holds the highest probability; AL Alpha's point 2 holds none.
            Assert.Equal(" Red =Very High", P.LocalResultAmount(1, 2))
        End Sub)
    End Sub

    <Fact>
    Public Sub StateProfileCountsACountyWhoseCoastHoldsAWholeHurricaneWarning()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ' For a while a made-up FL profile whose one state criterion rates a landfall declaration; Alpha's coast runs
        ' from 1.5 to 3.5.
        WithRiskProfile({"statename,""Florida""", "state,1", """Statewide"",1", """Landfall declaration"",""STATEPRELANDFALLDECLARATION"",""FL"",1",
            """Any"","">=0"","""",""green"",0", "regions,1", """Made-up Coast"",""CST"",1", "counties,1", """FL"",""Alpha""",
            "watchwarncounties,1", """FL"",""Alpha"",1.5,3.5"}, Sub()
            RunReport(f, "Risk Profile for FL")
            ' The last advisory's hurricane warning from 2 to 3 lies wholly on Alpha's coast.
            Assert.Equal("Not likely.. 1 Counties with hurricane warning", P.StateResultAmount(1, 1))
        End Sub)
    End Sub

    ' Selects a county in the risk profile's list, which works out that county's rows.
    Private Sub ChooseProfileCounty(ByVal tab As Control, ByVal county As String)
        Dim list As ListBox = CType(tab.Controls("riskprofileboxcountylist"), ListBox)
        list.SelectedIndex = list.FindString(county)
        _host.Pump()
    End Sub

    ''' <summary>Runs the action with a made-up FL risk profile of these lines, then puts the data host's profile back
    ''' and reads the setup again.</summary>
    Private Sub WithRiskProfile(ByVal lines As IEnumerable(Of String), ByVal action As Action)
        Dim rsk As String = Path.Combine(_host.AppData, "evacdata", "flrisk.rsk")
        Dim was As String = File.ReadAllText(rsk)
        File.WriteAllLines(rsk, lines)
        Try
            action()
        Finally
            File.WriteAllText(rsk, was)
            ReadSetup()
        End Try
    End Sub

    <Fact>
    Public Sub StateProfileFindsAWarningOnTheEdgesOfItsOneCounty()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ' For a while a made-up FL profile whose one state criterion asks for watches and warnings; Alpha's coast runs
        ' from 2 to 3.
        WithRiskProfile({"statename,""Florida""", "state,1", """Statewide"",1", """Watch or warning"",""STATEINWATCHORWARN"",""FL"",1",
            """Any"","">=0"","""",""green"",0", "regions,1", """Made-up Coast"",""CST"",1", "counties,1", """FL"",""Alpha""",
            "watchwarncounties,1", """FL"",""Alpha"",2,3"}, Sub()
            RunReport(f, "Risk Profile for FL")
            ' The last advisory's hurricane warning runs from 2 to 3, Alpha's own ends.
            Assert.Equal(" Hurricane Warning", P.StateResultAmount(1, 1))
        End Sub)
    End Sub

    <Fact>
    Public Sub StateWindHoursCountACountyThatTheCentreCrossesBetweenItsEdgePoints()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ' For a while a made-up FL profile whose one state criterion asks for the hours to tropical storm winds.
        WithRiskProfile({"statename,""Florida""", "state,1", """Statewide"",1", """Hours to winds"",""STATECPATROPSTORMWINDHOURS"",""FL"",1",
            """Any"","">=0"","""",""green"",0", "regions,1", """Made-up Coast"",""CST"",1", "counties,1", """FL"",""Alpha"""}, Sub()
            ' Alpha made a long thin county across Talon's inland track, its ends farther from the centre than the
            ' 34 kt radius: the centre comes between its ends at hour 57.
            Dim alpha As Integer = Array.FindIndex(P.EdgeCoordsArray, Function(c) Trim(c.CountyName) = "Alpha")
            P.EdgeCoordsArray(alpha).Lat = {33.9F, 32.1F, 32.0F, 33.8F, 33.9F}
            P.EdgeCoordsArray(alpha).Lon = {84.53F, 82.39F, 82.5F, 84.65F, 84.53F}
            RunReport(f, "Risk Profile for FL")
            Assert.Equal(" 57 hrs in Alpha", P.StateResultAmount(1, 1))
        End Sub)
    End Sub

    <Fact>
    Public Sub CountyErrorConeHoursReachPastHour72()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ' For a while a made-up FL profile whose one county criterion asks for the hours to the error cone.
        WithRiskProfile({"statename,""Florida""", "state,1", """Statewide"",1", """Current category of the storm"",""CURRENTCATOFSTORM"",""FL"",1",
            """Any"","">=0"","""",""green"",0", "local,1", """County"",1", """Hours in error cone"",""COUNTYINERRORCONEHOURS"",""FL"",1",
            """Any"","">=0"","""",""green"",0", "regions,1", """Made-up Coast"",""CST"",1", "counties,1", """FL"",""Alpha""",
            "watchwarncounties,1", """FL"",""Alpha"",1.5,2.5"}, Sub()
            ' Alpha moved inland onto Talon's track after hour 72; the error radii are as at a start, when no state
            ' profile has yet filled them.
            Dim alpha As Integer = Array.FindIndex(P.EdgeCoordsArray, Function(c) Trim(c.CountyName) = "Alpha")
            P.EdgeCoordsArray(alpha).Lat = {36.5F, 36.7F, 36.7F, 36.5F, 36.5F}
            P.EdgeCoordsArray(alpha).Lon = {78.6F, 78.6F, 78.4F, 78.4F, 78.6F}
            Array.Clear(P.NHCHrlyErrorDeg, 0, P.NHCHrlyErrorDeg.Length)
            Dim tab As Control = RunReport(f, "Risk Profile for FL")
            ChooseProfileCounty(tab, "FL Alpha")
            Assert.Equal("  82 hours", P.LocalResultAmount(1, 1))
        End Sub)
    End Sub

    ' The options open on the stored default row; OK with no row selected stores -1, and a stored row can be one past
    ' the last. Either way the form opens with no plugin error.
    <Fact>
    Public Sub EvacOptionsOpenWithNoStoredRowOrOnePastTheLast()
        Talon(_host)
        Dim was As Short = P.DefaultEvacOptionsListItem
        P.DefaultEvacOptionsListItem = -1
        Try
            For Each pass As Integer In {1, 2}
                _host.Messages.Clear()
                Using d As New EvacOptionsForm
                    d.Show()
                    _host.Pump()
                    Assert.DoesNotContain(_host.Messages, Function(m) m.StartsWith("There are either no Evacuation Data plugins"))
                    P.DefaultEvacOptionsListItem = CShort(d.EvacOptionsGrid.RowCount)
                    d.EvacOptionsCancelBtn.PerformClick()
                End Using
            Next
        Finally
            P.DefaultEvacOptionsListItem = was
        End Try
    End Sub

    ' A list left wholly unticked (the one jurisdiction, both hazards) while the owners stay ticked is shown so again.
    <Fact>
    Public Sub FacilityFilterKeepsAListLeftWhollyUnticked()
        Dim tab As Control = RunReport(Talon(_host), "Facility Timing Details")
        Dim ticked As Boolean() = Nothing
        Try
            For Each pass As Integer In {1, 2}
                WhenOpen("FacilityFilterForm", Sub(d)
                    Dim ff As FacilityFilterForm = CType(d, FacilityFilterForm)
                    If pass = 1 Then
                        ff.JurisdictionListBox.SetItemChecked(0, False)
                        ff.FloodAffectedCheckBox.Checked = False
                        ff.WindAffectedCheckBox.Checked = False
                    End If
                    ticked = {ff.JurisdictionListBox.GetItemChecked(0), ff.FloodAffectedCheckBox.Checked, ff.WindAffectedCheckBox.Checked, ff.OwnerListBox.GetItemChecked(0)}
                    ff.ApplyButton.PerformClick()
                End Sub)
                CType(tab.Controls("bottombuttonfacilityfilter"), Button).PerformClick()
                Rethrow()
            Next
            Assert.Equal({False, False, False, True}, ticked)
        Finally
            P.FacilityFilter = Nothing
        End Try
    End Sub

    ' The one-way decision row reads the decision hours of the daylight row, which is listed after it and so is
    ' never drawn: the decision row works them out though the wind hours row above has already run.
    <Fact>
    Public Sub OneWayDecisionWorksOutTheDaylightRowAfterTheWindHoursRow()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim any As String = """Any"","">=0"","""",""green"",0"
        WithRiskProfile({"statename,""Florida""", "onewayhours,36", "state,1", """Statewide"",3", """Hours to winds"",""STATECPATROPSTORMWINDHOURS"",""FL"",1", any,
            """One-way decision"",""STATECLOSETOONEWAYSETUP"",""FL"",1", any, """Daylight"",""STATEHRSDAYLIGHTAFTERONEWAYSETUP"",""FL"",1", any,
            "regions,1", """Made-up Coast"",""CST"",1", "counties,1", """FL"",""Alpha"""}, Sub()
            RunReport(f, "Risk Profile for FL")
            ' Winds at hour 12 leave no time for 36 setup hours, so the decision time has passed, whatever the time zone.
            Assert.Matches("^ \d+ hrs past OneWay Decision time  at ", P.StateResultAmount(1, 2))
        End Sub)
    End Sub

    ' The clearance time, asked for first, runs the rows that decide the evacuation category; their answers go to
    ' their own rows, not to the clearance time's.
    <Fact>
    Public Sub ClearanceTimeLeavesItsPrerequisitesInTheirOwnRows()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim any As String = """Any"","">=0"","""",""green"",0"
        WithRiskProfile({"statename,""Florida""", "state,1", """Statewide"",1", """Current category of the storm"",""CURRENTCATOFSTORM"",""FL"",1", any,
            "local,1", """County"",3", """Clearance time"",""COUNTYGETCLEARANCETIME"",""FL"",1", any, """Next category"",""WITHINMPHOFNEXTCAT"",""FL"",1", any,
            """Zones up"",""EVACZONEUPONECAT"",""FL"",1", any, "regions,1", """Made-up Coast"",""CST"",1", "counties,1", """FL"",""Bravo""",
            "watchwarncounties,1", """FL"",""Bravo"",2.5,3.5"}, Sub()
            Dim tab As Control = RunReport(f, "Risk Profile for FL")
            ChooseProfileCounty(tab, "FL Bravo")
            Assert.Contains(" hrs for Cat", P.LocalResultAmount(1, 1))
            Assert.Contains(" mph from Cat", P.LocalResultAmount(1, 2))
            Assert.Contains("Evac Zones", P.LocalResultAmount(1, 3))
        End Sub)
    End Sub

    ' With no evacuation data read, the clearance time says that the county has none.
    <Fact>
    Public Sub ClearanceTimeWithNoEvacuationDataSaysThereIsNone()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        WithRiskProfile({"statename,""Florida""", "state,0", "local,1", """County"",1", """Clearance time"",""COUNTYGETCLEARANCETIME"",""FL"",1",
            """Any"","">=0"","""",""green"",0", "regions,1", """Made-up Coast"",""CST"",1", "counties,1", """FL"",""Bravo""",
            "watchwarncounties,1", """FL"",""Bravo"",2.5,3.5"}, Sub()
            Dim tab As Control = RunReport(f, "Risk Profile for FL")
            ReDim P.EvacScenario(-1) : P.TotalEvacScenarios = 0
            ChooseProfileCounty(tab, "FL Bravo")
            Assert.Equal(" No clearance time for county", P.LocalResultAmount(1, 1))
        End Sub)
    End Sub
End Class
