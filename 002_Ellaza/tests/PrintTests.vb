Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports Ellaza
Imports P = Ellaza.A_PublicSubs

''' <summary>Printing and saving (job 34), the storm summary PDF (35), the PDF report selection (36).</summary>
<Collection("Program")>
Public Class PrintTests
    Implements IDisposable
    ''' <summary>
    ''' The host is the fixture shared by every class in the "Program" collection, so all these
    ''' tests drive the same running program and must leave it as they found it.
    ''' </summary>
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    ''' <summary>
    ''' xUnit makes a new instance for each test and disposes it afterwards, so Tidy runs after
    ''' every test here, whether it passed or failed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Tidy(_host)
    End Sub

    ''' <summary>Presses the toolbar's Print button and acts on the print form the program shows.</summary>
    Friend Shared Sub Print(ByVal f As Global.Ellaza.Ellaza, ByVal action As Action(Of PrintForm))
        ' The handler is registered before the click, so it is in place when the click shows the
        ' print form; Rethrow then follows the click.
        WhenOpen("PrintForm", Sub(d) action(CType(d, PrintForm)))
        f.PrintToolStripButton.PerformClick()
        Rethrow()
    End Sub

    ''' <summary>Shows the tab as entering it does and saves to the file what the print form offers there, checking first
    ''' that the choice given is the one offered.</summary>
    Friend Shared Sub SaveFromTab(ByVal f As Global.Ellaza.Ellaza, ByVal tab As TabPageAdv, ByVal target As String, ByVal offered As Func(Of PrintForm, RadioButton))
        f.TextAndMapTab.SelectedTab = tab
        ' Control.OnEnter is protected, so it is reached by reflection; this runs the tab's Enter
        ' handling as if the user had entered it, which decides what the print form offers.
        GetType(Control).GetMethod("OnEnter", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tab, {EventArgs.Empty})
        Print(f, Sub(d)
                     ' The offered choice is asserted before anything on the form is changed, so
                     ' it shows what the form picked for this tab by itself.
                     Assert.True(offered(d).Checked)
                     ' PrintOutput2 sends the output to a file rather than a printer; the target
                     ' is passed to SaveAs before OK is pressed.
                     d.PrintOutput2.Checked = True
                     SaveAs(target)
                     d.OKButton.PerformClick()
                     d.Close()
                 End Sub)
    End Sub

    ''' <summary>Saves to the file, as comma-separated text or not, what the floating window's own Print offers.</summary>
    Friend Shared Sub SaveFromFloating(ByVal target As String, ByVal asCsv As Boolean)
        WhenOpen("PrintForm", Sub(d)
            CType(d, PrintForm).PrintOutput2.Checked = True
            ' The CSV option is set whichever way asCsv says, not only when it is true, so the
            ' format follows the argument whatever state the form opens in.
            CType(d, PrintForm).optCSV.Checked = asCsv
            SaveAs(target)
            CType(d, PrintForm).OKButton.PerformClick()
            d.Close()
        End Sub)
        ' The floating window's Print button is found by its name and pressed; the handler above
        ' acts on the print form it shows.
        PressNamed(Global.Ellaza.My.MyProject.Forms.FloatingReportForm, "printbutton")
        Rethrow()
    End Sub

    ''' <summary>Opens the storm summary from the toolbar, makes the choices given on it, creates its PDF under the name
    ''' given and closes it; the map, which the summary zooms to the storm, is given its extent back.</summary>
    Private Shared Sub CreateSummary(ByVal f As Global.Ellaza.Ellaza, ByVal pdf As String, Optional ByVal choose As Action(Of StormSummaryCreatorForm) = Nothing)
        ' The extent is kept before the summary runs because creating the summary zooms the shared
        ' map to the storm.
        Dim extent As ThinkGeo.MapSuite.Core.RectangleShape = f.StormMap.CurrentExtent
        Try
            WhenOpen("StormSummaryCreatorForm", Sub(d)
                ' With no choose action, the summary is created with the choices its form opens
                ' with.
                If choose IsNot Nothing Then choose(CType(d, StormSummaryCreatorForm))
                SaveAs(pdf)
                ' Create PDF writes the file, then Cancel closes the summary form so no form stays
                ' open for the next test.
                PressNamed(d, "btnCreatePDF")
                PressNamed(d, "btnCancel")
            End Sub)
            f.btnSummaryPDF.PerformClick()
            Rethrow()
        Finally
            f.StormMap.CurrentExtent = extent
            f.StormMap.Refresh()
        End Try
    End Sub

    <Fact>
    Public Sub ReportIsSavedAsTextFromThePrintForm()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        RunReport(f, "Rainfall For All Affected Areas")
        Dim txt As String = Path.Combine(_host.DataRoot, "rain.txt")
        Print(f, Sub(d)
                     d.PrintOutput2.Checked = True
                     SaveAs(txt)
                     d.OKButton.PerformClick()
                 End Sub)
        Dim text As String = File.ReadAllText(txt)
        Assert.Contains("Rainfall Report", text)
        ' This is one whole report line, so it checks both the county's ranges and the way the
        ' columns are laid out in the text output.
        Assert.Contains("FL Bravo 1.00 to 1.50 Inc 0.50 to 1.00 Inc", text)
        ' As CSV: the header and every county.
        Dim csv As String = Path.Combine(_host.DataRoot, "rain.csv")
        Print(f, Sub(d)
                     d.PrintOutput2.Checked = True
                     d.optCSV.Checked = True
                     SaveAs(csv)
                     d.OKButton.PerformClick()
                 End Sub)
        Dim lines As String() = File.ReadAllLines(csv)
        ' The header stays first and the remaining lines are sorted before their first fields are
        ' compared, so the order in which counties are written does not matter; for example
        ' "Location,…", "FL Bravo,…", "AL Charlie,…", "FL Alpha,…" gives Location, AL Charlie, FL
        ' Alpha, FL Bravo.
        Assert.Equal({"Location", "AL Charlie", "FL Alpha", "FL Bravo"}, lines.Take(1).Concat(lines.Skip(1).OrderBy(Function(l) l)).Select(Function(l) l.Split(","c)(0)))
    End Sub

    <Fact>
    Public Sub FloatingWindowPrintSavesItsReportAndChart()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ' This is the project's default instance of the floating window, the same one
        ' SaveFromFloating presses Print on.
        Dim floating As Form = Global.Ellaza.My.MyProject.Forms.FloatingReportForm
        Dim csv As String = Path.Combine(_host.DataRoot, "floating.csv"), bmp As String = Path.Combine(_host.DataRoot, "floating.bmp")
        Try
            ' With the main window on the map tab (entered as SaveFromTab does), the floating window's Print saves the
            ' floating report; the main window's Print still offers its map.
            GetType(Control).GetMethod("OnEnter", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.StormMapTab, {EventArgs.Empty})
            ' The runs given "ReportLocation3" are the floating ones, so here the rainfall report
            ' goes to the floating window.
            RunReport(f, "Rainfall For All Affected Areas", "ReportLocation3")
            SaveFromFloating(csv, True)
            ' Here the header is sorted together with the rows, and "Location" sorts after the
            ' "AL"/"FL" names, so it comes last.
            Assert.Equal({"AL Charlie", "FL Alpha", "FL Bravo", "Location"}, File.ReadAllLines(csv).Select(Function(l) l.Split(","c)(0)).OrderBy(Function(l) l))
            Print(f, Sub(d)
                         ' PrintWhatOption2 is the map choice; the form is closed without OK, so
                         ' nothing is printed or saved.
                         Assert.True(d.PrintWhatOption2.Checked)
                         d.Close()
                     End Sub)
            ' The graph's chart goes into the floating window in place of its grid, leaving the report tab shown as it
            ' was, and is what Save writes.
            Dim tab As TabPageAdv = RunReport(f, "Storm Statistics Graph")
            ' The tab is fingerprinted by its Tag, tooltip, and the names and texts of its
            ' controls; any change a later report makes to the tab changes this string.
            Dim shown As Func(Of String) = Function() tab.Tag & tab.ToolTipText & String.Join("|", tab.Controls.Cast(Of Control).Select(Function(c) c.Name & c.Text))
            Dim before As String = shown()
            ' The county dialog the graph run brings up is answered with OK, and this handler is
            ' registered before that run.
            WhenOpen("SelectCountyForm", Sub(d) PressNamed(d, "OKButton"))
            ReportTests.RunWithWindProbabilities(f, "Wind Probabilities Single Location Graph", "ReportLocation3")
            Assert.Equal(before, shown())
            ' The hidden grid shows that the chart took the grid's place in the floating window.
            Assert.False(Grid(floating).Visible)
            SaveFromFloating(bmp, False)
            Using img As Image = Image.FromFile(bmp)
                ' A saved bitmap the same size as the chart control shows that Save wrote the
                ' chart rather than the grid.
                Assert.Equal(floating.Controls("reportchart").Size, img.Size)
            End Using
            ' Storm Statistics Graph and Rainfall floating leave the report tab as it was too.
            RunReport(f, "Storm Statistics Graph", "ReportLocation3")
            RunReport(f, "Rainfall For All Affected Areas", "ReportLocation3")
            Assert.Equal(before, shown())
            ' So do the other reports made floating (their dialogs answered with the first choice).
            Using county As IDisposable = TestTools.WhenShown(Of SelectCountyForm)(Sub(d) d.OKButton.PerformClick()),
                  decay As IDisposable = TestTools.WhenShown(Of MEOWChooseForm)(Sub(d) d.OKButton.PerformClick()),
                  evac As IDisposable = TestTools.WhenShown(Of EvacScenarioSelectForm)(Sub(d)
                                                                                       ' The first evacuation scenario is selected before
                                                                                       ' Continue is pressed, because Continue acts on the
                                                                                       ' selected row.
                                                                                       d.EvacSelectGrid.Rows(0).Selected = True
                                                                                       d.ContinueButton.PerformClick()
                                                                                   End Sub)
                For Each name As String In {"Wind Probabilities Single Location", "Wind Probabilities All Affected Areas", "Wind Probabilities Local Areas", "Facility Timing Details", "Error Swath Affected Areas",
                                            "Evacuation Timing All Affected Areas", "Evacuation Timing Single Location", "Flood Outlook For All Affected Areas", "Storm Statistics",
                                            "Wind Decay Affected Areas", "Wind Timing All Affected Areas", "Wind Timing for Single Location"}
                    ReportTests.RunWithWindProbabilities(f, name, "ReportLocation3")
                    ' The message carries the report's name and the tab's new fingerprint, so a
                    ' failure shows which of the twelve reports changed the tab.
                    Assert.True(before = shown(), name & ": " & shown())
                Next
                ' Nor do they drop the "Report " of a rainfall tab's label.
                Dim rain As TabPageAdv = RunReport(f, "Rainfall For All Affected Areas")
                ReportTests.RunWithWindProbabilities(f, "Wind Probabilities Single Location", "ReportLocation3")
                ' There are three items because the rainfall report covers three areas: AL
                ' Charlie, FL Alpha and FL Bravo, as in the CSV above.
                Assert.Equal("Rainfall Report (3 Items)", rain.Controls("typeofreportlabel").Text)
            End Using
        Finally
            ' The floating window is closed in Finally so that its default instance does not carry
            ' a report into other tests.
            floating.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WindProbabilityGraphRefreshReplacesItsChart()
        WhenOpen("SelectCountyForm", Sub(d) PressNamed(d, "OKButton"))
        Dim tab As TabPageAdv = ReportTests.RunWithWindProbabilities(Talon(_host), "Wind Probabilities Single Location Graph")
        Dim before As Control = tab.Controls("reportchart")
        CType(tab.Controls("bottombuttonrefresh"), Button).PerformClick()
        ' Exactly one control named reportchart shows that the refresh removed the old chart
        ' instead of adding a second one beside it.
        Assert.Equal(1, tab.Controls.Cast(Of Control).Count(Function(c) c.Name = "reportchart"))
        ' The control is a different instance, so the chart was rebuilt rather than just redrawn.
        Assert.NotSame(before, tab.Controls("reportchart"))
    End Sub

    <Fact>
    Public Sub AdvisoryTextIsSavedFromThePrintForm()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        TestTools.Choose(f.ActiveTreeView, "TALON")
        Dim txt As String = Path.Combine(_host.DataRoot, "advisory.txt")
        SaveFromTab(f, f.AdvisoryTextTab, txt, Function(d) d.PrintWhatOption1)
        ' The saved text must match the program's own advisory text file byte for byte.
        Assert.Equal(File.ReadAllText(P.AdvisoryTextFile), File.ReadAllText(txt))
        ' The text of the storm shown next (NESSA), fetched from the host as its public advisory is shown, is the one saved.
        Dim nessa As String = Path.Combine(_host.DataRoot, "nessa.txt")
        ' Because the local copy of the advisory is deleted first, the saved text can match the
        ' stub only if it was fetched again.
        File.Delete(Path.Combine(_host.AppData, "AdvyText", "EastPac", "2024", "NESSA03.pub"))
        ' Index 1 switches to the archive tree, where a past storm is picked by checking its year
        ' and then its name.
        f.ActiveAndArchiveTab.SelectedIndex = 1
        Try
            SetChecked(f.ArchiveTreeView, "2024", True)
            SetChecked(f.ArchiveTreeView, "NESSA", True)
            f.rdoPubAdv.PerformClick()
            SaveFromTab(f, f.AdvisoryTextTab, nessa, Function(d) d.PrintWhatOption1)
        Finally
            ' Going back to the current storm is in Finally, so the steps below and later tests
            ' see the original storm even if the save failed.
            BackToCurrentStorm(f)
        End Try
        ' The expected text is the file the stub data host serves, which is a different source
        ' from the program's own advisory file.
        Assert.Equal(File.ReadAllText(Path.Combine(_host.RepoRoot, "stubs", "datahost", "site", "AdvyText", "EastPac", "2024", "NESSA03.pub")), File.ReadAllText(nessa))
        ' After a graph report, Storm Map and then Report Text chosen again still save the advisory text.
        Dim afterGraph As String = Path.Combine(_host.DataRoot, "aftergraph.txt")
        Try
            RunReport(f, "Storm Statistics Graph")
            SaveFromTab(f, f.AdvisoryTextTab, afterGraph, Function(d)
                                                               ' Checking Option2 and then Option1 acts like
                                                               ' choosing Storm Map and then Report Text; the
                                                               ' function returns Option1, which must still be
                                                               ' checked.
                                                               d.PrintWhatOption2.Checked = True
                                                               d.PrintWhatOption1.Checked = True
                                                               Return d.PrintWhatOption1
                                                           End Function)
        Finally
            ' Tidy runs here as well as in Dispose because the graph report has changed the main
            ' window's tabs.
            Tidy(_host)
        End Try
        Assert.Equal(File.ReadAllText(P.AdvisoryTextFile), File.ReadAllText(afterGraph))
    End Sub

    <Fact>
    Public Sub MapIsSavedAsAnImage()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ' A graph report shown before leaves the map's choice as it is.
        RunReport(f, "Storm Statistics Graph")
        Dim png As String = Path.Combine(_host.DataRoot, "map.png")
        ' PrintWhatOption2 must still be the offered choice on the map tab even after the graph
        ' report.
        SaveFromTab(f, f.StormMapTab, png, Function(d) d.PrintWhatOption2)
        Using img As Image = Image.FromFile(png)
            ' A saved image the same size as the map control shows that the map was drawn at its
            ' on-screen size.
            Assert.Equal(f.StormMap.Size, img.Size)
            Assert.Equal(Imaging.ImageFormat.Png, img.RawFormat)
        End Using
    End Sub

    <Fact>
    Public Sub PdfReportSelectionWritesItsPage()
        ' The form writes to c:\HelloWorld.pdf, which Mono takes as the folder "c:" under the current one.
        Dim drive As String = Path.Combine(Environment.CurrentDirectory, "c:")
        ' The folder has to exist before the form writes into it.
        Directory.CreateDirectory(drive)
        ' The licence flag is set only for this run and cleared in Finally;
        ' SummaryPdfIsRefusedWithoutALicence relies on the flag being off.
        EO.Pdf.Runtime.Licensed = True
        Try
            Using d As New PDFReportSelectionForm
                d.Show()
                d.CreateReportButton.PerformClick()
            End Using
            ' The path is quoted because it contains "c:"; the "-" argument makes pdftotext write
            ' the text to standard output.
            Assert.Contains("Hello World!", ToolOutput("pdftotext", """" & Path.Combine(drive, "HelloWorld.pdf") & """ -"))
        Finally
            EO.Pdf.Runtime.Licensed = False
            ' The folder is deleted recursively, together with the PDF inside it.
            Directory.Delete(drive, True)
        End Try
    End Sub

    <Fact>
    Public Sub SummaryPdfHoldsTheAdvisory()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim pdf As String = Path.Combine(_host.DataRoot, "talon.pdf")
        ' Wind Timing for Bravo and Evacuation Timing for BRVB, included from the summary, leave the selected graph tab as it was.
        Dim tab As TabPageAdv = RunReport(f, "Storm Statistics Graph")
        ' This fingerprint uses the tab's visible text as well as its Tag and tooltip.
        Dim shown As Func(Of String) = Function() tab.Tag & "|" & tab.Text & "|" & tab.ToolTipText
        Dim before As String = shown()
        EO.Pdf.Runtime.Licensed = True
        Try
            CreateSummary(f, pdf, Sub(d)
                                      ChooseCounty("Bravo")
                                      Mouse(d.txtTimingReportLocation, "OnClick")
                                      d.chkWindTiming.Checked = True
                                      ChooseScenario("BRVB")
                                      d.chkEvacTiming.Checked = True
                                  End Sub)
        Finally
            EO.Pdf.Runtime.Licensed = False
        End Try
        Assert.Equal(before, shown())
        Dim text As String = ToolOutput("pdftotext", """" & pdf & """ -")
        ' These lines come from the advisory, and the two after them come from the sections that
        ' were ticked, so the PDF is shown to hold both.
        Assert.Contains("HURRICANE TALON Advisory Number 3", text)
        Assert.Contains("A Hurricane Warning is in effect from Cape Alpha to Bravo Inlet.", text)
        Assert.Contains("Wind Analysis for Bravo, FL", text)
        Assert.Contains("Evacuation Timing for Bravo, FL BRVB Scenario", text)
    End Sub

    <Fact>
    Public Sub SummaryPdfIsRefusedWithoutALicence()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim pdf As String = Path.Combine(_host.DataRoot, "refused.pdf")
        ' The message list is cleared so that only messages from this creation are searched.
        _host.Messages.Clear()
        ' The answer is set only around the creation and reset in Finally, so no later test is
        ' answered by it.
        _host.Answer = "Yes"
        Try
            CreateSummary(f, pdf)
        Finally
            _host.Answer = Nothing
        End Try
        ' No file at the target shows the save was refused rather than written and then reported.
        Assert.False(File.Exists(pdf))
        Assert.Contains(_host.Messages, Function(m) m.StartsWith("An error occurred saving the PDF file"))
    End Sub

    <Fact>
    Public Sub SummaryWindTimesHoldWhereTheDayComesFirst()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim pdf As String = Path.Combine(_host.DataRoot, "talon-gb.pdf")
        ' The thread's culture is kept so it can be restored in Finally; other tests run on the
        ' same program.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim said As String
        ' en-GB puts the day before the month, which the summary's wind times must still handle.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        EO.Pdf.Runtime.Licensed = True
        Try
            CreateSummary(f, pdf, Sub(d)
                                      ChooseCounty("Bravo")
                                      Mouse(d.txtTimingReportLocation, "OnClick")
                                      d.chkWindTiming.Checked = True
                                  End Sub)
            ' Bravo's winds peak at 70 kt at 06 UTC of 14 December.
            Dim peak As Date = New Date(2026, 12, 14, 6, 0, 0, DateTimeKind.Utc).ToLocalTime()
            ' The expected text is built while en-GB is still in force, so its time and date
            ' formats match what the program wrote under the same culture.
            said = "peak at 70kt/80mph around " & peak.ToShortTimeString & " on " & peak.ToLongDateString
        Finally
            EO.Pdf.Runtime.Licensed = False
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        ' Runs of whitespace are collapsed to single spaces because pdftotext can break the phrase
        ' across lines.
        Assert.Contains(said, System.Text.RegularExpressions.Regex.Replace(ToolOutput("pdftotext", """" & pdf & """ -"), "\s+", " "))
    End Sub
End Class

''' <summary>Help, shrinking the main window, the error-ellipse explanation (jobs 54-56).</summary>
<Collection("Program")>
Public Class MainWindowTests
    Implements IDisposable
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tidy(_host)
    End Sub

    <Fact>
    Public Sub HelpShowsTheHelpFileOfTheProgramFolder()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        ' Mono hands help files to the viewer that MONO_HELP_VIEWER names; this one notes what it is given.
        Dim seen As String = Path.Combine(_host.DataRoot, "help.txt"), viewer As String = Path.Combine(_host.DataRoot, "viewer.sh")
        ' The viewer is a shell script that writes its first argument, the help file path, to the
        ' seen file.
        File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$1"" > '" & seen & "'" & vbLf)
        ' The script must be executable before Mono can run it as the viewer.
        Process.Start("chmod", "+x " & viewer).WaitForExit()
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer)
        Try
            f.HelpToolStripButton.PerformClick()
            ' The viewer runs as a separate process, so the test polls up to 50 times, pumping for
            ' 100 ms each time, which is about five seconds.
            For i As Integer = 1 To 50
                If File.Exists(seen) Then Exit For
                _host.Pump(100)
            Next
        Finally
            ' The variable is cleared in Finally, so later help requests go back to the normal
            ' viewer.
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Nothing)
        End Try
        Dim shown As String = File.ReadAllText(seen).Trim()
        ' Backslashes are turned into slashes so the program folder can be compared with the
        ' Unix-style path the viewer received.
        Assert.Equal(Folders.HurrevacProgramDirectory.Replace("\", "/"), Path.GetDirectoryName(shown))
        Assert.EndsWith(".chm", shown)
    End Sub

    <Fact>
    Public Sub PanelShrinksAndIsRestored()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        ' The window is set to Normal so that its bounds can change and be compared.
        f.WindowState = FormWindowState.Normal
        Dim before As Rectangle = f.Bounds
        Dim tab As Integer = f.TextAndMapTab.Height
        Assert.Equal({False, True}, {f.DropDownButton.Enabled, f.MinimizePanelButton.Enabled})
        f.MinimizePanelButton.PerformClick()
        ' The window shrinks by exactly the tab's height; for example, an 800-pixel window with a
        ' 500-pixel tab becomes 300 pixels high.
        Assert.Equal(before.Height - tab, f.Height)
        Assert.Equal({True, False}, {f.DropDownButton.Enabled, f.MinimizePanelButton.Enabled})
        f.DropDownButton.PerformClick()
        ' The whole rectangle is compared, so position and width must come back as well as height.
        Assert.Equal(before, f.Bounds)
        Assert.Equal({False, True}, {f.DropDownButton.Enabled, f.MinimizePanelButton.Enabled})
    End Sub

    <Fact>
    Public Sub ErrorEllipseExplanationIsShownUntilDeclined()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ' OnMouseDown is protected, so a left-button press at 5,5 is raised on the button by
        ' reflection.
        Dim press As Action = Sub() GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.ErrorEllipseButton, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
        P.DontRemindMeHowErrorEllipseWorks = False
        ' If the ellipse is already on, one press turns it off, so the next press turns it on and
        ' can show the explanation.
        If P.AnalyzedStorm_WantedItems.ErrorEllipse Then press()
        Dim shown As Integer = 0, text As String = ""
        WhenOpen("InfoForm1", Sub(d)
            shown += 1
            text = CType(d, InfoForm1).Label1.Text
            ' Ticking the "don't remind" box before closing is what should stop the explanation
            ' from appearing again.
            CType(d, InfoForm1).DontRemindCheckBox.Checked = True
            CType(d, InfoForm1).Button1.PerformClick()
        End Sub)
        press()
        Rethrow()
        Assert.Equal(1, shown)
        Assert.Contains("error ellipse", text)
        Assert.True(P.DontRemindMeHowErrorEllipseWorks)
        Assert.True(P.AnalyzedStorm_WantedItems.ErrorEllipse)
        ' Tracing the presses: after the press above the ellipse is on; this press turns it off,
        ' the next turns it back on with no explanation, so shown stays 1.
        press()
        press()
        Assert.Equal(1, shown)
        ' The fourth press turns the ellipse off again.
        press()
        Assert.False(P.AnalyzedStorm_WantedItems.ErrorEllipse)
    End Sub

    <Fact>
    Public Sub MapPreviewDrawsOnlyThePageOfItsOwnPrintForm()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        f.TextAndMapTab.SelectedTab = f.StormMapTab
        GetType(Control).GetMethod("OnEnter", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.StormMapTab, {EventArgs.Empty})
        ' The page handlers on the print forms' shared document while each preview shows: the second print form's only.
        Dim handlers As New List(Of Integer)
        For i As Integer = 1 To 2
            PrintTests.Print(f, Sub(d)
                                    ' docToPrint is a static field, so every print form shares the
                                    ' same document.
                                    Dim doc As Object = GetType(PrintForm).GetField("docToPrint", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
                                    ' The document's private field of type PrintPageEventHandler
                                    ' is taken to be the backing delegate of its PrintPage event.
                                    Dim page As FieldInfo = GetType(Printing.PrintDocument).GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(x) x.FieldType Is GetType(Printing.PrintPageEventHandler))
                                    WhenOpen("PrintPreviewDialog", Sub(v)
                                                                       Dim h As [Delegate] = CType(page.GetValue(doc), [Delegate])
                                                                       ' The number of page handlers attached while the
                                                                       ' preview shows is recorded, with 0 if there are
                                                                       ' none.
                                                                       handlers.Add(If(h Is Nothing, 0, h.GetInvocationList().Length))
                                                                       ' The preview is cancelled so that nothing is
                                                                       ' printed.
                                                                       v.DialogResult = DialogResult.Cancel
                                                                   End Sub)
                                    d.PrintPreviewButton.PerformClick()
                                    d.Close()
                                End Sub)
        Next
        ' Both previews must see exactly one handler; a 2 on the second preview would mean the
        ' first print form's handler was still attached.
        Assert.Equal({1, 1}, handlers)
    End Sub

    <Fact>
    Public Sub ReportSavedAsCsvKeepsRowsWithEmptyCells()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        ChooseCounty("Alpha")
        Dim tab As TabPageAdv = RunReport(f, "Wind Timing for Single Location")
        Dim csv As String = Path.Combine(_host.DataRoot, "timing.csv")
        PrintTests.Print(f, Sub(d)
                                d.PrintOutput2.Checked = True
                                d.optCSV.Checked = True
                                SaveAs(csv)
                                d.OKButton.PerformClick()
                                d.Close()
                            End Sub)
        ' The header and every row, those with blank cells too.
        Assert.Equal(Grid(tab).RowCount + 1, File.ReadAllLines(csv).Length)
    End Sub
End Class
