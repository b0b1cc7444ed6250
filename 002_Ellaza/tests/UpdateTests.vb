Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports Ellaza.A_PublicSubs

''' <summary>What the update, text, storm-file and settings tests share: pressing a tool button, answering the
''' program's own dialogs as they open, and reading the session log and the timed announcements.</summary>
Friend NotInheritable Class TestTools
    ''' <summary>Presses a tool button with the given mouse button, as the user does.</summary>
    Shared Sub ClickTool(ByVal item As ToolStripItem, Optional ByVal button As MouseButtons = MouseButtons.Left)
        ' The failure message lists whether the owning strip and its form are enabled, and the
        ' name, visibility and modality of every open form, so a disabled button can be traced to
        ' a dialog left open.
        Assert.True(item.Enabled, item.Text & " is disabled: " & item.Owner.Enabled & item.Owner.FindForm().Enabled & String.Join(",", Application.OpenForms.Cast(Of Form).Select(Function(x) x.Name & x.Visible & x.Modal)))
        ' Raising the item's non-public OnMouseDown through reflection delivers a MouseEventArgs
        ' with the chosen button, so handlers that read the button see it; UpdateNow relies on
        ' this to send the right button as its force request.
        GetType(ToolStripItem).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, {New MouseEventArgs(button, 1, 0, 0, 0)})
        ' Pumping the message loop once lets whatever the press queued, such as timer ticks or a
        ' dialog opening, run before the caller asserts.
        Application.DoEvents()
    End Sub

    ''' <summary>Presses Update Now (right button: force every item), closing the program's download-error dialog if
    ''' one opens.</summary>
    Shared Sub UpdateNow(ByVal f As Global.Ellaza.Ellaza, Optional ByVal force As Boolean = False)
        ' Any download-error dialog shown during the update is closed as soon as the watcher sees
        ' it; leaving the Using block disposes the watcher and ends the watch.
        Using WhenShown(Of Global.Ellaza.DownloadErrorForm)(Sub(d) d.Close())
            ClickTool(f.btnUpdateNow, If(force, MouseButtons.Right, MouseButtons.Left))
        End Using
    End Sub

    ''' <summary>Calls handle, which closes the form, for each visible form of type T (modal dialogs too) until disposed.</summary>
    Shared Function WhenShown(Of T As Form)(ByVal handle As Action(Of T)) As IDisposable
        ' Adapts the typed handler to Watch's Form-based predicate and action; the cast cannot
        ' fail because the predicate admits only forms of type T.
        Return Watch(Function(f) TypeOf f Is T, Sub(f) handle(CType(f, T)))
    End Function

    ''' <summary>Answers the next file dialogs (the framework's open/save dialog) with the given file, until disposed.</summary>
    Shared Function AnswerFileDialog(ByVal fileName As String) As IDisposable
        Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' Only a visible form of type name DialogForm whose private owner field holds a FileDialog
        ' counts as a file dialog; AndAlso keeps the owner field from being read on any other
        ' form.
        Return Watch(Function(f) f.GetType().Name = "DialogForm" AndAlso TypeOf f.GetType().GetField("owner", Hidden).GetValue(f) Is FileDialog,
                     Sub(f) TypeIntoFileDialog(f, fileName))
    End Function

    ''' <summary>Types the path into a shown file dialog (Mono's DialogForm) and presses Open or Save, as the user does.</summary>
    Shared Sub TypeIntoFileDialog(ByVal f As Form, ByVal fileName As String)
        Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' The shown form holds the FileDialog in its private owner field; the dialog's private
        ' name box is filled first and its Open/Save button pressed second, so the dialog accepts
        ' the typed path.
        Dim dialog As Object = f.GetType().GetField("owner", Hidden).GetValue(f)
        CType(GetType(FileDialog).GetField("fileNameComboBox", Hidden).GetValue(dialog), ComboBox).Text = fileName
        CType(GetType(FileDialog).GetField("openSaveButton", Hidden).GetValue(dialog), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Polls every 60 ms on a Windows Forms timer, which ticks on the UI thread whenever messages
    ''' are pumped, including inside a modal dialog's own loop, so handle can reach dialogs that
    ''' block the code that opened them.
    ''' </summary>
    Private Shared Function Watch(ByVal wanted As Func(Of Form, Boolean), ByVal handle As Action(Of Form)) As IDisposable
        Dim timer As New Timer With {.Interval = 60}
        Dim busy As Boolean
        AddHandler timer.Tick, Sub()
                                   ' handle may itself pump messages, for example by clicking a
                                   ' button that opens another modal dialog, and the timer can
                                   ' tick again meanwhile; this flag stops that nested tick from
                                   ' handling the same forms a second time.
                                   If busy Then Return
                                   busy = True
                                   Try
                                       ' The matching forms are copied to a list first because
                                       ' handle usually closes them, which changes
                                       ' Application.OpenForms while it is being walked; hidden
                                       ' forms still in the collection are skipped.
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso wanted(x)).ToList()
                                           handle(f)
                                       Next
                                   Finally
                                       ' Cleared in Finally so a handler that throws does not
                                       ' leave every later tick returning early.
                                       busy = False
                                   End Try
                               End Sub
        timer.Start()
        ' The timer itself is the IDisposable: it keeps watching until the caller disposes it,
        ' normally at the end of a Using block.
        Return timer
    End Function
    Shared Function LogLines() As List(Of String)
        ' Reads the session log from the default LogForm instance, so lines build up over the
        ' whole session; callers count matching lines or take the last one instead of assuming an
        ' empty log.
        Return Global.Ellaza.My.MyProject.Forms.LogForm.LogListBox.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToList()
    End Function

    ''' <summary>The text of the program's timed announcement (TimedAlert).</summary>
    Shared Function Announcement() As String
        Return Global.Ellaza.My.MyProject.Forms.AnnounceForm.TextBox1.Text
    End Function

    ''' <summary>
    ''' Depth-first and pre-order search with a case-insensitive substring match, so a parent is
    ''' returned before its children and the first match wins; for example "TALON" also matches a
    ''' node reading "TALON #4". It returns Nothing when no node matches.
    ''' </summary>
    Shared Function NodeWith(ByVal nodes As TreeNodeAdvCollection, ByVal text As String) As TreeNodeAdv
        For Each n As TreeNodeAdv In nodes
            If n.Text.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0 Then Return n
            Dim c As TreeNodeAdv = NodeWith(n.Nodes, text)
            If c IsNot Nothing Then Return c
        Next
        Return Nothing
    End Function

    ''' <summary>Clicks the tree node whose text holds the given text (its parent first, so the click is always new).</summary>
    Shared Sub Choose(ByVal tree As TreeViewAdv, ByVal text As String)
        ' The text must match some node. Selecting its parent first, or the first root node when
        ' it has none, makes the final assignment a real change, so the tree raises its selection
        ' events even if that node was already selected.
        Dim n As TreeNodeAdv = NodeWith(tree.Nodes, text)
        tree.SelectedNode = If(n.Parent, tree.Nodes(0))
        tree.SelectedNode = n
    End Sub

    ''' <summary>Lets the message loop run until the condition holds or the time is up.</summary>
    Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 10) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        ' Each 20 ms pass pumps messages so timers, downloads and dialogs progress on the UI
        ' thread; with the default 10 seconds that is at most about 500 passes.
        Do Until condition() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        ' The condition is checked once more after the deadline, so one that became true during
        ' the last pass still counts as met.
        Return condition()
    End Function
End Class

''' <summary>
''' As part of the "Program" collection these tests share the single ProgramHost fixture with the
''' storm-file tests and do not run in parallel with them.
''' </summary>
<Collection("Program")>
Public Class UpdateTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    Private Function AppFile(ByVal name As String) As String
        ' Backslashes become slashes so names written with either separator resolve to the same
        ' path under AppData.
        Return Path.Combine(_host.AppData, name.Replace("\", "/"))
    End Function

    <Fact>
    Public Sub StartUpFetchesConfigsAndShowsTheActiveStorm()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Assert.True(File.Exists(AppFile("countyedges.cfg")), String.Join(" | ", _host.Messages))
        Assert.True(Directory.Exists(AppFile("ExerciseSTMFiles/Atlantic")))
        ' Both sides are normalised to backslashes so only the folder, not the separator style, is
        ' compared.
        Assert.Equal(Path.Combine(_host.AppData, "STMFiles\Atlantic").Replace("/", "\"), Folders.STMFileDirectoryATL.Replace("/", "\"))
        Assert.NotNull(TestTools.NodeWith(TestTools.NodeWith(f.ActiveTreeView.Nodes, "Atlantic").Nodes, "TALON"))
        Assert.DoesNotContain(_host.Messages, Function(m) m.Contains("start up"))
    End Sub

    <Fact>
    Public Sub UpdateNowRightClickFetchesEveryListedFile()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        For Each name As String In {"GISStatus.txt", "STMFiles/Atlantic/TALON_2026.stm", "flood/LATEST.rfo", "tides/latest.tid", "archive2026.txt"}
            File.Delete(AppFile(name))
        Next
        TestTools.UpdateNow(f, True)
        For Each name As String In {"GISStatus.txt", "STMFiles/Atlantic/TALON_2026.stm", "flood/LATEST.rfo", "tides/latest.tid", "AdvyText/Atlantic/2026/TALON03.pub", "archive2026.txt"}
            Assert.True(File.Exists(AppFile(name)), name & ": " & String.Join(" | ", TestTools.LogLines()))
        Next
        Assert.NotNull(TestTools.NodeWith(TestTools.NodeWith(f.ActiveTreeView.Nodes, "Atlantic").Nodes, "TALON"))
        ' Forced again: the listed sizes of the outlook, rain discussion, flood, river, tide and the storm's three files.
        TestTools.UpdateNow(f, True)
        ' The log keeps every update's summary line, so only the last one describes the second
        ' forced update.
        Assert.EndsWith("6,318 bytes in  8 files", TestTools.LogLines().Last(Function(l) l.Contains(" bytes in ")))
    End Sub

    <Fact>
    Public Sub ListedDateDecidesWhetherAStormFileIsFetchedAgain()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        ' A forced update first leaves a local copy of the storm file and a fresh filesizes.txt
        ' listing for the later, unforced updates to compare against.
        TestTools.UpdateNow(f, True)
        Dim stm As String = AppFile("STMFiles/Atlantic/TALON_2026.stm")
        Dim listing As String = AppFile("filesizes.txt")
        ' Same dates as the host's listing: the local copy stays as it is.
        Dim old As New Date(2001, 1, 1)
        File.SetLastWriteTime(stm, old)
        TestTools.UpdateNow(f)
        Assert.Equal(old, File.GetLastWriteTime(stm))
        ' An older date in the last listing: the file is fetched again.
        File.WriteAllText(listing, Text.RegularExpressions.Regex.Replace(File.ReadAllText(listing), "(""TALON_2026.stm"",\d+,)""[^""]*""", "$1""Jan 01 2000 00:00"""))
        TestTools.UpdateNow(f)
        Assert.True(File.GetLastWriteTime(stm) > old)
    End Sub

    <Fact>
    Public Sub ExternalLinksAreFetchedOnlyWhenTheHostCopyIsNewer()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim links As String = AppFile("ExternalLinks.xml")
        ' A local file written just now is newer than the host copy, so an unforced update leaves
        ' it alone.
        File.WriteAllText(links, "<Links />")
        TestTools.UpdateNow(f)
        Assert.Equal("<Links />", File.ReadAllText(links))
        File.SetLastWriteTime(links, New Date(2001, 1, 1))
        TestTools.UpdateNow(f)
        Assert.NotEqual("<Links />", File.ReadAllText(links))
    End Sub

    <Fact>
    Public Sub PollingTimerChecksForUpdatesWhenTheIntervalRunsOut()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        ' Each check downloads the listing once, so a rise in these log lines shows that a poll
        ' ran.
        Dim checks As Func(Of Integer) = Function() TestTools.LogLines().Where(Function(l) l.Contains("Downloaded filesizes.txt")).Count()
        Dim before As Integer = checks()
        CurrentSetupSettings.AutoStatusCheck = True
        ' With a two-second interval and nothing elapsed yet, the main timer should reach a poll
        ' well inside the eight-second wait.
        PollTimerStats.PollIntervalInSeconds = 2
        PollTimerStats.ElapsedTimeInSeconds = 0
        f.MainTimer.Enabled = True
        Try
            Assert.True(TestTools.WaitFor(Function() checks() > before, 8), f.lblStatusBar.Text)
        Finally
            ' Restored in Finally so the timer does not poll during later tests that share the
            ' running program.
            f.MainTimer.Enabled = False
            CurrentSetupSettings.AutoStatusCheck = False
        End Try
        ' After the poll the countdown restarts from the download schedule, taken in minutes; for
        ' example, 15 minutes gives 900 seconds.
        Assert.Equal(CurrentSetupSettings.DownLoadScheduleTime * 60, PollTimerStats.TimeLeftUntilPollSeconds)
    End Sub

    <Fact>
    Public Sub NewAdvisoryIsMailedToTheAlertRecipient()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim received As New List(Of String)
        ' A listener on loopback port 25, the standard SMTP port, acting as the mail server named
        ' by the alert settings asserted below.
        Dim sink As New TcpListener(IPAddress.Loopback, 25)
        sink.Start()
        ' A background thread, so a reader still blocked in AcceptTcpClient cannot keep the test
        ' process alive.
        Dim reader As New Threading.Thread(Sub() ReadMail(sink, received)) With {.IsBackground = True}
        reader.Start()
        Try
            Assert.Equal("127.0.0.1", AlertMessage.EmailHost)
            ' No storm known yet: the listed storm's advisory counts as new.
            NumberActiveStorms = 0
            TestTools.UpdateNow(f, True)
            Assert.True(TestTools.WaitFor(Function() received.ToArray().Any(Function(l) l.Contains("TALON"))), String.Join(" | ", TestTools.LogLines()))
        Finally
            ' Stopping the listener makes a pending AcceptTcpClient throw, which ends ReadMail
            ' through its empty Catch.
            sink.Stop()
        End Try
        Dim mail As String = String.Join(vbLf, received.ToArray())
        Assert.Contains("RCPT TO:<duty@example.invalid>", mail)
        Assert.Contains("Subject: New Data", mail)
        Assert.Contains("Atlantic Storm TALON Advisory 3 available", mail)
        Assert.Contains(TestTools.LogLines(), Function(l) l.Contains("New Data Alert sent"))
    End Sub

    ''' <summary>A minimal SMTP server: answers every command and keeps what it receives.</summary>
    Private Shared Sub ReadMail(ByVal sink As TcpListener, ByVal received As List(Of String))
        Try
            Do
                ' Serves one connection at a time until QUIT or end of stream, then waits for the
                ' next; every received line is recorded under a lock because the test thread reads
                ' the list.
                Using c As TcpClient = sink.AcceptTcpClient(), s As NetworkStream = c.GetStream(), r As New StreamReader(s), w As New StreamWriter(s)
                    ' SMTP lines end in CR LF, and AutoFlush sends each reply before the next read
                    ' blocks.
                    w.NewLine = vbCrLf : w.AutoFlush = True
                    ' An SMTP client waits for the 220 greeting before sending its first command.
                    w.WriteLine("220 sink")
                    Dim inData As Boolean = False
                    Do
                        Dim line As String = r.ReadLine()
                        If line Is Nothing Then Exit Do
                        SyncLock received : received.Add(line) : End SyncLock
                        ' Between DATA and a lone "." the lines are the message itself, headers
                        ' such as Subject included; only that final dot is answered, with 250.
                        If inData Then
                            If line = "." Then inData = False : w.WriteLine("250 ok")
                        ElseIf line.StartsWith("DATA") Then
                            inData = True : w.WriteLine("354 go on")
                        ElseIf line.StartsWith("QUIT") Then
                            w.WriteLine("221 bye") : Exit Do
                        Else
                            ' Every other command, such as HELO, MAIL FROM or RCPT TO, is simply
                            ' accepted.
                            w.WriteLine("250 ok")
                        End If
                    Loop
                End Using
            Loop
        Catch ex As Exception
        End Try
    End Sub

    <Fact>
    Public Sub ChangedPluginListFetchesTheStateEvacuationData()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        TestTools.UpdateNow(f, True)
        ' The program starts without the FL risk profile, which is then fetched in the state's zip.
        Assert.Equal("risk profile", CStr(RunReport(f, "Risk Profile for FL").Tag))
        File.Delete(AppFile("evacdata/flrisk.rsk"))
        ' FL001.ctt holds the one facility, so the report dialog then leaves out Facility Timing Details.
        Dim ctt As String = AppFile("evacdata/FL001.ctt")
        File.Delete(ctt)
        ReadSetup()
        RPNamesAddedAlready = False
        ' Assert.Throws needs the thrown type to be exactly Exception, not a subclass.
        Assert.Throws(Of Exception)(Sub() RunReport(f, "Risk Profile for FL"))
        Assert.Throws(Of Exception)(Sub() RunReport(f, "Facility Timing Details"))
        Dim listing As String = AppFile("filesizes.txt")
        ' Unlike the storm file's entry, plugins.cfg's listed date follows its name directly;
        ' setting it older makes the next unforced update treat the plugin list as changed.
        File.WriteAllText(listing, Text.RegularExpressions.Regex.Replace(File.ReadAllText(listing), "(""plugins.cfg"",)""[^""]*""", "$1""Jan 01 2000"""))
        TestTools.UpdateNow(f)
        Assert.True(File.Exists(ctt), String.Join(" | ", TestTools.LogLines()))
        Assert.Contains(TestTools.LogLines(), Function(l) l.Contains("Unzipped") AndAlso l.Contains("FLevac.zip"))
        Assert.Equal("risk profile", CStr(RunReport(f, "Risk Profile for FL").Tag))
        ' The facility fetched is listed again, in its place.
        Dim reports As ListBox.ObjectCollection = Global.Ellaza.My.MyProject.Forms.ReportsSelectionForm.ReportsList.Items
        Assert.Equal("Facility Timing Details", reports(reports.IndexOf("Evacuation Timing Single Location") + 1))
        Tidy(_host)
    End Sub

    <Fact>
    Public Sub VersionButtonShowsTheListedVersion()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        TestTools.UpdateNow(f)
        Dim latest As String = Nothing, running As String = Nothing
        Using TestTools.WhenShown(Of Global.Ellaza.InfoForm2)(Sub(d)
                                                        latest = d.LatestVersionLabel.Text
                                                        running = d.ThisVersionLabel.Text
                                                        d.Button1.PerformClick()
                                                    End Sub)
            ' Exactly one of the two version buttons is visible, as asserted below, and either one
            ' opens the info form.
            If f.VersionToolStripButton.Visible Then f.VersionToolStripButton.PerformClick() Else f.VersionOKToolStripButton.PerformClick()
        End Using
        Assert.Equal("1.0.0", latest)
        ' Only a later listed version shows the "new version" button.
        Assert.Equal(New Version(running) < New Version(1, 0, 0), f.VersionToolStripButton.Visible)
        Assert.NotEqual(f.VersionToolStripButton.Visible, f.VersionOKToolStripButton.Visible)
    End Sub

    <Fact>
    Public Sub LogLinkShowsTheSessionLog()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        TestTools.UpdateNow(f)
        Dim shown As List(Of String) = Nothing
        Using TestTools.WhenShown(Of Global.Ellaza.LogForm)(Sub(d)
                                                      shown = d.LogListBox.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToList()
                                                      d.CloseButton.PerformClick()
                                                  End Sub)
            f.toolStripLink1.PerformClick()
        End Using
        Assert.Contains(shown, Function(l) l.Contains("Downloaded filesizes.txt"))
        Assert.True(f.Enabled, "the main form is usable again after the log is closed")
    End Sub

    <Fact>
    Public Sub HostThatDoesNotAnswerIsReportedAndRetriedInAMinute()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim site As String = PrimaryWebSiteURL
        ' Loopback port 1 makes the connection fail; the real address is restored in Finally so
        ' later tests reach the stub host again.
        PrimaryWebSiteURL = "http://127.0.0.1:1"
        Try
            TestTools.UpdateNow(f)
        Finally
            PrimaryWebSiteURL = site
        End Try
        Assert.Contains("There was an error connecting to the website", TestTools.Announcement())
        Assert.Contains("Will recheck in 1 minute", TestTools.Announcement())
        ' Elapsed time is set to the interval less 60 seconds, so the next poll comes a minute
        ' later; an interval of 900 gives 840.
        Assert.Equal(PollTimerStats.PollIntervalInSeconds - 60, PollTimerStats.ElapsedTimeInSeconds)
        Assert.Contains("Error connecting", f.lblStatusBar.Text)
    End Sub

    <Fact>
    Public Sub MissingListingOnTheHostIsShownAsADownloadError()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim site As String = PrimaryWebSiteURL
        Dim shown As String = Nothing
        PrimaryWebSiteURL = site & "/nothing-here"
        Try
            Using TestTools.WhenShown(Of Global.Ellaza.DownloadErrorForm)(Sub(d)
                                                                    ' Only the first dialog's text is kept, because
                                                                    ' later files may raise dialogs of their own.
                                                                    If shown Is Nothing Then shown = d.Label2.Text
                                                                    d.Close()
                                                                End Sub)
                ' ClickTool is used instead of UpdateNow, whose own watcher would close the error
                ' dialog before this handler could read it.
                TestTools.ClickTool(f.btnUpdateNow)
            End Using
        Finally
            PrimaryWebSiteURL = site
        End Try
        Assert.NotNull(shown)
        Assert.EndsWith("filesizes.txt", shown)
        ' The failed listing leaves the storm already loaded in the active tree.
        Assert.NotNull(TestTools.NodeWith(f.ActiveTreeView.Nodes, "TALON"))
    End Sub

    <Fact>
    Public Sub StatusFileThatCannotBeReadLeavesTheTimerAsItWas()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim status As String = AppFile("GISStatus.txt")
        ' The status file's text is kept so the Finally block can restore it for later tests.
        Dim kept As String = File.ReadAllText(status)
        ' Neither the status file nor its backup is there: the load and its retry on the backup both fail.
        File.Delete(status)
        File.Delete(AppFile("GISStatus.bak"))
        ' The timer is switched on first so the assertion can show that the failed reload does not
        ' switch it off.
        f.MainTimer.Enabled = True
        Try
            f.ReloadActiveStorms()
            Assert.True(f.MainTimer.Enabled)
        Finally
            f.MainTimer.Enabled = False
            File.WriteAllText(status, kept)
        End Try
    End Sub
End Class
