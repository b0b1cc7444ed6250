Imports Ellaza.A_PublicSubs

''' <summary>
''' Tests in one xUnit collection run one after another, so these tests can change the program's
''' shared globals and files without racing other classes in the "Program" collection.
''' </summary>
<Collection("Program")>
Public Class AdvisoryTextTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    ''' <summary>
    ''' Resolves a name under the program's app data folder, where fetched advisory files are kept
    ''' and where the tests delete or blank them.
    ''' </summary>
    Private Function AppFile(ByVal name As String) As String
        Return Path.Combine(_host.AppData, name)
    End Function

    Private Function HostPub() As String
        ' Reads the stub data host's own copy of TALON03.pub, so the splitter tests work on fixed
        ' text whatever is in the app data cache.
        Return File.ReadAllText(Path.Combine(_host.RepoRoot, "stubs/datahost/site/AdvyText/Atlantic/2026/TALON03.pub"))
    End Function

    ''' <summary>Selects the active storm's node as the user clicks it (the basin node first, so the click is new).</summary>
    Private Function SelectTalon() As Global.Ellaza.Ellaza
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        TestTools.UpdateNow(f, True)
        ' Index 0 is the active storms page; index 1 is the archive page that the second test
        ' uses.
        f.ActiveAndArchiveTab.SelectedIndex = 0
        Dim storm = TestTools.NodeWith(f.ActiveTreeView.Nodes, "TALON")
        f.ActiveTreeView.SelectedNode = storm.Parent
        f.ActiveTreeView.SelectedNode = storm
        Return f
    End Function

    ''' <summary>Prints To Printer from the print form: the program gives the message and the dialog stays open.</summary>
    Private Sub PrinterSays(ByVal f As Global.Ellaza.Ellaza, ByVal message As String)
        ' The messages are cleared first, so the check below matches only a message raised by this
        ' print attempt.
        _host.Messages.Clear()
        PrintTests.Print(f, Sub(d)
                                d.PrintOutput1.Checked = True
                                d.OKButton.PerformClick()
                                ' The dialog is still visible after OK, which shows that the
                                ' program reported the problem rather than printing; Close then
                                ' ends the dialog.
                                Assert.True(d.Visible)
                                d.Close()
                            End Sub)
        Assert.Contains(message, _host.Messages)
    End Sub

    <Fact>
    Public Sub AdvisoryTabShowsTheSelectedStormsPublicAndForecastText()
        _host.MainForm()
        ' Both cached files are deleted, so selecting the storm must fetch the public and forecast
        ' text again; the check on TALON03.mar then shows that the fetched forecast was written
        ' back to disk.
        For Each ext As String In {"pub", "mar"}
            File.Delete(AppFile("AdvyText/Atlantic/2026/TALON03." & ext))
        Next
        Dim f As Global.Ellaza.Ellaza = SelectTalon()
        Assert.Contains("HURRICANE TALON Advisory Number 3", f.AdvisoryTextBox.Text)
        f.rdoForecast.PerformClick()
        Assert.Contains("HURRICANE TALON FORECAST/ADVISORY NUMBER 3", f.AdvisoryTextBox.Text)
        Assert.True(File.Exists(AppFile("AdvyText/Atlantic/2026/TALON03.mar")))
    End Sub

    <Fact>
    Public Sub TextThatCannotBeFetchedIsReportedInTheTab()
        Dim f As Global.Ellaza.Ellaza = SelectTalon()
        ' With the cached forecast gone and the site pointed at a loopback port where no server is
        ' expected, the fetch fails; Finally restores the shared site global for later tests.
        File.Delete(AppFile("AdvyText/Atlantic/2026/TALON03.mar"))
        Dim site As String = PrimaryWebSiteURL
        PrimaryWebSiteURL = "http://127.0.0.1:1"
        Try
            f.rdoForecast.PerformClick()
        Finally
            PrimaryWebSiteURL = site
        End Try
        Assert.Contains("was not downloaded", f.AdvisoryTextBox.Text)
        ' OSWIN's advisories are not on the host, which answers with its error page: Save finds no file.
        Dim txt As String = Path.Combine(_host.DataRoot, "oswin.txt")
        f.ActiveAndArchiveTab.SelectedIndex = 1
        Try
            ' The 2024 season is ticked before OSWIN, so the storm's node is reachable in the
            ' archive tree.
            SetChecked(f.ArchiveTreeView, "2024", True)
            SetChecked(f.ArchiveTreeView, "OSWIN", True)
            f.rdoForecast.PerformClick()
            Assert.Contains("was not found", f.AdvisoryTextBox.Text)
            PrintTests.SaveFromTab(f, f.AdvisoryTextTab, txt, Function(d) d.PrintWhatOption1)
            ' Nor is its Public Advisory: chosen a second time, it finds the error page saved the first time.
            f.rdoPubAdv.PerformClick()
            ' The second click reads the error page that the first click saved, instead of
            ' fetching it again.
            f.rdoPubAdv.PerformClick()
            Assert.Contains("was not found", f.AdvisoryTextBox.Text)
            PrintTests.SaveFromTab(f, f.AdvisoryTextTab, txt, Function(d) d.PrintWhatOption1)
            ' To Printer says so as well, before any printing (there is no printer here).
            PrinterSays(f, "Advisory Text File not found")
        Finally
            ' The active storm is selected again even when an assert fails, because later tests
            ' expect the current storm.
            BackToCurrentStorm(f)
        End Try
        ' Neither save found an advisory file, so nothing was written to txt.
        Assert.False(File.Exists(txt))
    End Sub

    <Fact>
    Public Sub OutlookTabJoinsTheOutlookAndTheRainDiscussion()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        ' Both spellings of the outlook file and the rain discussion are removed, so the update
        ' must fetch all of them; clearing the box means the asserts see only the new text.
        For Each name As String In {"AdvyText/OUTLOOK.txt", "AdvyText/Outlook.txt", "AdvyText/OutlookDisc.txt", "rain/qpfdisc.txt"}
            File.Delete(AppFile(name))
        Next
        f.TropOutlookTextBox.Clear()
        TestTools.UpdateNow(f, True)
        Assert.StartsWith("TROPICAL WEATHER OUTLOOK", f.TropOutlookTextBox.Text)
        Assert.Contains("QUANTITATIVE PRECIPITATION FORECAST DISCUSSION", f.TropOutlookTextBox.Text)
    End Sub

    <Fact>
    Public Sub OutlookTabSaysSoWhenThereIsNoOutlook()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        For Each name As String In {"AdvyText/OUTLOOK.txt", "AdvyText/Outlook.txt"}
            File.Delete(AppFile(name))
        Next
        f.TropOutlookTextBox.Clear()
        f.LoadTropicalOutlookText()
        Assert.Contains("The Tropical Outlook file was not downloaded", f.TropOutlookTextBox.Text)
        ' As at a start without it (no file was recorded), Save and then To Printer say it is not found.
        TropOutlookFile = Nothing
        PrintTests.SaveFromTab(f, f.TropicalOutlookTab, Path.Combine(_host.DataRoot, "outlook.txt"), Function(d) d.PrintWhatOption1)
        PrinterSays(f, "Tropical Outlook File not found")
    End Sub

    <Theory>
    <InlineData("BulletinText", "TALON BECOMES A HURRICANE...", "not a real storm...", "SUMMARY")>
    <InlineData("SummaryText", "SUMMARY OF 900 PM", "MINIMUM CENTRAL PRESSURE...985 MB", "WATCHES")>
    <InlineData("WatchesAndWarningsText", "WATCHES AND WARNINGS", "Hurricane Warning is in effect", "DISCUSSION AND 48")>
    <InlineData("HazardsText", "HAZARDS AFFECTING LAND", "RAINFALL...2 to 4 inches", "NEXT ADVISORY")>
    <InlineData("NextAdvisoryText", "NEXT ADVISORY", "in 6 hours", "Forecaster")>
    <InlineData("Forecaster", "Forecaster Example", "Example", vbLf)>
    <InlineData("ForecastPositionsText", "FORECAST POSITIONS", "12H   28.2N", "$$")>
    Public Sub SplitterCutsEachSectionFromItsHeadingToTheNext(ByVal section As String, ByVal starts As String, ByVal holds As String, ByVal stopsBefore As String)
        ' CallByName calls the section method named in the InlineData, so one theory covers every
        ' section; for example, "HazardsText" must start at its heading and stop before "NEXT
        ' ADVISORY".
        Dim text As String = CStr(CallByName(New Global.Ellaza.AdvisorySplitter(HostPub(), Nothing), section, CallType.Method))
        Assert.StartsWith(starts, text)
        Assert.Contains(holds, text)
        Assert.DoesNotContain(stopsBefore, text)
        ' No carriage return may remain, so each section comes back with bare line feeds.
        Assert.DoesNotContain(vbCr, text)
    End Sub

    <Fact>
    Public Sub SplitterLeavesASectionEmptyWithoutTheHeadingThatEndsIt()
        ' Renaming "NEXT ADVISORY" removes both the heading that ends Hazards and the one that
        ' starts NextAdvisory, so both come back empty, while Watches and Warnings still ends at a
        ' heading that is present.
        Dim s As New Global.Ellaza.AdvisorySplitter(HostPub().Replace("NEXT ADVISORY", "LATER"), Nothing)
        Assert.Equal("", s.HazardsText())
        Assert.Equal("", s.NextAdvisoryText())
        Assert.NotEqual("", s.WatchesAndWarningsText())
        ' The text is a not-downloaded notice and holds no headings, so the splitter reports no
        ' text loaded and returns empty sections.
        Dim missing As New Global.Ellaza.AdvisorySplitter("The Advisory Text for TALON Advisory 3 was not downloaded.", Nothing)
        Assert.False(missing.AdvisoryTextLoaded)
        Assert.Equal("", missing.SummaryText())
    End Sub

    <Theory>
    <InlineData(30, 25.0, 80.0, "Depression ", 0)>
    <InlineData(50, 25.0, 80.0, "Tropical Storm ", 0)>
    <InlineData(100, 25.0, 80.0, "Hurricane ", 3)>
    <InlineData(100, 20.0, 200.0, "Typhoon ", 3)>
    <InlineData(140, -15.0, 280.0, "Cyclone ", 5)>
    Public Sub SplitterNamesTheStormFromItsWindAndPosition(ByVal wind As Short, ByVal lat As Single, ByVal lon As Single, ByVal kind As String, ByVal category As Integer)
        ' A clone is kept so Finally can copy the values back into the same MaxWind array.
        Dim winds() As Short = CType(MaxWind.Clone(), Short())
        Dim record As Integer = CurrentStormThisRecord, hour As Short = FcstHour, saved = Advisory1(1)
        Try
            Array.Clear(MaxWind, 0, MaxWind.Length)
            ' Only MaxWind(0) is set, with hour 0 and record 1, so the splitter sees one wind and
            ' one position; for example, 100 kt gives "Hurricane " at 80.0 but "Typhoon " at
            ' 200.0, and both are category 3.
            MaxWind(0) = wind : FcstHour = 0 : CurrentStormThisRecord = 1
            Advisory1(1).InitLat = lat : Advisory1(1).InitLon = lon
            Dim s As New Global.Ellaza.AdvisorySplitter(HostPub(), Nothing)
            Assert.Equal(kind, s.StormCategroyDesc)
            Assert.Equal(category, s.MaxCategory)
        Finally
            Array.Copy(winds, MaxWind, winds.Length)
            CurrentStormThisRecord = record : FcstHour = hour : Advisory1(1) = saved
        End Try
    End Sub

    ' Job 19: an empty public advisory on disk (a failed download) is fetched again.
    <Fact>
    Public Sub EmptyPublicAdvisoryOnDiskIsFetchedAgain()
        Dim f As Global.Ellaza.Ellaza = SelectTalon()
        ' An empty file stands for a failed download, and the click must fetch the advisory again
        ' instead of showing an empty box.
        File.WriteAllText(AppFile("AdvyText/Atlantic/2026/TALON03.pub"), "")
        f.rdoPubAdv.PerformClick()
        Assert.Contains("HURRICANE TALON Advisory Number 3", f.AdvisoryTextBox.Text)
    End Sub
End Class
