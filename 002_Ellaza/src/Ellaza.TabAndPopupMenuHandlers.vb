' Handles events from the main form's tab strip, pop-up menus and entry boxes: removing archived
' GIS advisory folders, opening, renaming and removing report tabs, jumping to an advisory or
' forecast hour, and map commands such as annotation and range marks. Handlers share state through
' A_PublicSubs. Tab Enter events set PrintSelection for printing. LoadingRemovingNewTabs is raised
' before tabs are removed and consumed by the next SelectedIndexChanged. CurrentStormThisRecord is
' saved and restored around a failed advisory lookup. Map changes end in FinalizeMap, and most
' handlers try the active-storm collection before the archive one.
Imports Syncfusion.Windows.Forms.Tools

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' For each checked advisory of the selected storm, confirms, deletes the files in its folder
    ''' and then the folder. With storm name N, year Y and advisory 05, the folder is
    ''' BasinSTMFilePath(basin)\N_Y\N05_Y.
    ''' </summary>
    Private Sub RemoveArchiveFilesPopMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim advisoryFolder, stormFolder As String
        Dim advIndex As Short
        Dim timerWasOn As Boolean
        Dim message As String
        Dim fileName As Object

        ' The timer's state is recorded and the timer is stopped, because the loop shows modal
        ' message boxes. The timer is restored to the recorded state at the end.
        If MainTimer.Enabled Then timerWasOn = True Else timerWasOn = False
        MainTimer.Enabled = False

        stormFolder = " "
        advisoryFolder = " "
        message = " "
        advIndex = 0

        ' AdvisoryToDownload is read from index 1. When AdvisoriesToDownload is 0 the loop does
        ' not run, and the message after the loop reports that nothing was checked.
        For advIndex = 1 To A_PublicSubs.AdvisoriesToDownload
            stormFolder = A_PublicSubs.BasinSTMFilePath(A_PublicSubs.SelectedStorm.BasinID) & "\" & A_PublicSubs.SelectedStorm.StormName & "_" & A_PublicSubs.SelectedStorm.Year & "\"
            advisoryFolder = stormFolder & A_PublicSubs.SelectedStorm.StormName & A_PublicSubs.AdvisoryToDownload(advIndex) & "_" & A_PublicSubs.SelectedStorm.Year

            ' Dir returns an empty string when the advisory folder does not exist, so that branch
            ' only reports and moves on.
            fileName = Dir(advisoryFolder, FileAttribute.Directory)
            If fileName <> "" Then
                message = "Remove GIS files for " & A_PublicSubs.SelectedStorm.StormName & " Advisory " & A_PublicSubs.AdvisoryToDownload(advIndex) & " ??"
                ' Cancel is treated like No. It skips this advisory only, and the loop goes on to
                ' the next one.
                If MsgBox(message, MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Continue For
            Else
                message = "There are no " & A_PublicSubs.SelectedStorm.StormName & " Advisory " & A_PublicSubs.AdvisoryToDownload(advIndex) & " GIS files to remove"
                MsgBox(message, MsgBoxStyle.OkOnly)
                Continue For
            End If

            ' Dir with a pattern starts the listing and Dir() with no argument returns the next
            ' name. An exception stops the deletions at that file, and fileName still holds its
            ' name for the message.
            fileName = Dir(advisoryFolder & "\*.*", FileAttribute.Normal)
            Try
                Do While fileName <> ""
                    Kill(advisoryFolder & "\" & fileName)
                    fileName = Dir()
                Loop
            Catch ex As Exception
                message = "Unable to remove file " & advisoryFolder & "\" & fileName & vbCrLf & "check to see if these files are protected in some way"
                MsgBox(message, MsgBoxStyle.OkOnly)
            End Try

            Try
                ' RmDir needs an empty folder, so any entry the file loop left behind sends it to
                ' the message below.
                RmDir(advisoryFolder)
            Catch ex As Exception
                message = "Unable to remove folder " & advisoryFolder & vbCrLf & "check to see if this folder isnt protected in some way"
                MsgBox(message, MsgBoxStyle.OkOnly)
            End Try
        Next

        If A_PublicSubs.AdvisoriesToDownload = 0 Then
            message = "No checked Advisories to remove.."
            MsgBox(message, MsgBoxStyle.OkOnly)
        End If

        ' Puts the timer back to the state recorded before the loop.
        If timerWasOn Then MainTimer.Enabled = True Else MainTimer.Enabled = False
    End Sub

    Private Sub AddTab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddTab.Click
        ' As selecting the "(+)" tab: a new analysis report.
        mod_ReportsGraph.DoAnalysisReport(False)
        WaitCursorOff()
    End Sub

    Private Sub CopyArchiveToAssortedFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyArchiveToAssortedFolder.Click
        ' ArchiveTreeView_AfterSelect names this item "Remove From Favorites" for a Favorites storm.
        If CopyArchiveToAssortedFolder.Text = "Remove From Favorites" Then RemoveArchiveFromAssortedFolder() Else CopyArchvToAssortedFolder()
    End Sub

    ''' <summary>
    ''' When the menu was not opened over a control, SourceControl is Nothing and the advisory box
    ''' is the one copied.
    ''' </summary>
    Private Sub CopyToClipboardToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyToClipboardToolStripMenuItem.Click
        ' The menu serves the advisory and the outlook text boxes.
        CType(If(TextBoxPopUpMenu.SourceControl, AdvisoryTextBox), TextBoxBase).Copy()
    End Sub

    Private Sub RemoveTab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveTab.Click
        RemoveAnalysisTab(TextAndMapTab.SelectedTab)
    End Sub

    ''' <summary>
    ''' After confirmation, removes every tab whose Tag contains "report", "graph" or "risk profile"
    ''' in any case. Tabs with other tags stay.
    ''' </summary>
    Private Sub RemoveAllAnalysisTabs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveAllAnalysisTabs.Click
        Dim prompt As String = ""
        prompt = "Remove ALL Report Tabs?"
        Dim answer As MsgBoxResult = MsgBox(prompt, MsgBoxStyle.OkCancel)
        Dim page As TabPageAdv
        If answer = MsgBoxResult.Ok Then
            ' ToList takes a snapshot, so removing pages does not change the collection being
            ' enumerated.
            For Each page In TextAndMapTab.TabPages.Cast(Of TabPageAdv)().ToList()
                ' Raised before each removal so the SelectedIndexChanged that the removal may
                ' raise skips its normal work, including opening a new report on the "(+)" tab.
                A_PublicSubs.LoadingRemovingNewTabs = True
                ' A tab with no Tag gets an empty string, so the ToString calls below cannot fail.
                If page.Tag Is Nothing Then page.Tag = String.Empty
                If page.Tag.ToString.ToLower.Contains("report") OrElse page.Tag.ToString.ToLower.Contains("graph") OrElse page.Tag.ToString.ToLower.Contains("risk profile") Then
                    TextAndMapTab.Controls.Remove(page)
                End If
            Next
            A_PublicSubs.AnalysisTabCount = 0
            TextAndMapTab.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' InputBox returns an empty string on Cancel, so the length check below leaves the name
    ''' unchanged. Text longer than 30 characters is cut to its first 30, so a 35-character name
    ''' keeps characters 1 to 30.
    ''' </summary>
    Private Sub RenameTab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles popRenameTab.Click
        Dim newName As String = InputBox("Enter New Tab Name (maximum 30 characters)", "Rename Report Tab", TextAndMapTab.SelectedTab.Text)
        If newName.Trim.Length > 30 Then newName = newName.Substring(0, 30)
        If newName.Trim.Length > 0 Then TextAndMapTab.SelectedTab.Text = newName
    End Sub

    ''' <summary>
    ''' Finds the tab whose Text equals the Name of the list box's parent, falling back to the
    ''' selected tab. It copies the list's text into that tab's "typeofreportlabel" control.
    ''' sender.parent.name is resolved at run time through the Object reference.
    ''' </summary>
    Private Sub ReportListBox_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim reportList As ListBox
        Dim thisTab As TabPageAdv = TextAndMapTab.SelectedTab
        reportList = CType(sender, ListBox)
        Dim page As TabPageAdv
        Dim ctrl As Control

        For Each page In TextAndMapTab.TabPages
            If page.Text = sender.parent.name Then
                thisTab = page
                Exit For
            End If
        Next

        For Each ctrl In thisTab.Controls
            If ctrl.Name = "typeofreportlabel" Then ctrl.Text = reportList.Text
        Next
    End Sub

    ''' <summary>
    ''' StormMapTab, AdvisoryTextTab and TropicalOutlookTab each set PrintSelection on Enter, so
    ''' printing follows the last tab entered.
    ''' </summary>
    Private Sub StormMapTab_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles StormMapTab.Enter
        A_PublicSubs.PrintSelection = A_PublicSubs.TypeOfPrint.PrintMap
    End Sub

    Private Sub AdvisoryTextTab_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles AdvisoryTextTab.Enter
        A_PublicSubs.PrintSelection = A_PublicSubs.TypeOfPrint.PrintAdvisoryText
    End Sub

    ''' <summary>
    ''' Selecting all of the text on focus lets the first keystroke replace the old advisory number.
    ''' </summary>
    Private Sub txtAdvNumber_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtAdvisoryNumber.GotFocus
        txtAdvisoryNumber.SelectionStart = 0
        txtAdvisoryNumber.SelectionLength = txtAdvisoryNumber.Text.Length
    End Sub

    ''' <summary>
    ''' Allows an advisory number of digits with at most one trailing "a" or "b", and runs the
    ''' lookup on Enter. Cases are tested in order and the first match wins. A letter is refused in
    ''' an empty box. For "12" the text is numeric, so "a" is accepted and gives "12a". For "5a" the
    ''' text is two characters and not numeric, so a further digit or letter is refused unless text
    ''' is selected. Upper-case letters fall to Case Else and are refused.
    ''' </summary>
    Private Sub txtAdvNumber_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtAdvisoryNumber.KeyPress
        Dim advNumber As String
        Dim savedRecord As Integer
        Dim found As Boolean

        Select Case True
            Case e.KeyChar = "a" AndAlso txtAdvisoryNumber.Text.Trim.Length = 0
                e.Handled = True
            Case e.KeyChar = "b" AndAlso txtAdvisoryNumber.Text.Trim.Length = 0
                e.Handled = True
            Case e.KeyChar = "a" AndAlso txtAdvisoryNumber.Text.Trim.Length = 2 AndAlso Not IsNumeric(txtAdvisoryNumber.Text) AndAlso txtAdvisoryNumber.SelectionLength = 0
                e.Handled = True
            Case e.KeyChar = "b" AndAlso txtAdvisoryNumber.Text.Trim.Length = 2 AndAlso Not IsNumeric(txtAdvisoryNumber.Text) AndAlso txtAdvisoryNumber.SelectionLength = 0
                e.Handled = True
            Case IsNumeric(e.KeyChar) AndAlso txtAdvisoryNumber.Text.Trim.Length = 2 AndAlso Not IsNumeric(txtAdvisoryNumber.Text) AndAlso txtAdvisoryNumber.SelectionLength = 0
                e.Handled = True
            Case e.KeyChar = "a", e.KeyChar = "b", IsNumeric(e.KeyChar)
            Case e.KeyChar = ControlChars.Cr
                ' A new advisory drops any alternate track and goes back to the normal track
                ' before the record moves, as the next and previous buttons do.
                DropAlternateTrack()
                savedRecord = A_PublicSubs.CurrentStormThisRecord
                found = False
                advNumber = txtAdvisoryNumber.Text.Trim.ToLower
                ' Pads a short entry for the not-found message, turning "5" into "05" and "5a"
                ' into "05a". The lookups themselves use the unpadded trimmed text.
                If advNumber.Length = 1 OrElse (advNumber.Length = 2 AndAlso Not IsNumeric(advNumber)) Then advNumber = "0" & advNumber

                ' The archive block below is not an Else. When both collections show a selected
                ' storm, both are searched and the archive match sets CurrentStormThisRecord last.
                If A_PublicSubs.activeStorms.Display AndAlso A_PublicSubs.activeStorms.HasSelectedStorm Then
                    If A_PublicSubs.activeStorms.SelectedStorm().SelectSpecificAdvisory(txtAdvisoryNumber.Text.Trim.ToLower) Then
                        A_PublicSubs.activeStorms.SelectedStorm().SelectedAdvisory = A_PublicSubs.activeStorms.SelectedStorm().Advisories.AdvisoryByNumber(txtAdvisoryNumber.Text.Trim.ToLower)
                        A_PublicSubs.CurrentStormThisRecord = A_PublicSubs.activeStorms.SelectedStorm().SelectedAdvisory.AdvisoryCountPosition
                        A_PublicSubs.PlotIsForActives = True
                        ' DoAnalysisPlot runs once with ErrorEllipsePlus34 set and once with it
                        ' cleared. The flag is left False for later plots.
                        A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
                        mod_MapRoutines.DoAnalysisPlot()
                        A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                        mod_MapRoutines.DoAnalysisPlot()
                        FinalizeMap(True)
                        found = True
                        ZoomMapToStorm(A_PublicSubs.activeStorms.SelectedStorm())
                    End If
                End If

                If A_PublicSubs.archiveStorms.Display AndAlso A_PublicSubs.archiveStorms.HasSelectedStorm Then
                    If A_PublicSubs.archiveStorms.SelectedStorm().SelectSpecificAdvisory(txtAdvisoryNumber.Text.Trim.ToLower) Then
                        A_PublicSubs.archiveStorms.SelectedStorm().SelectedAdvisory = A_PublicSubs.archiveStorms.SelectedStorm().Advisories.AdvisoryByNumber(txtAdvisoryNumber.Text.Trim.ToLower)
                        A_PublicSubs.CurrentStormThisRecord = A_PublicSubs.archiveStorms.SelectedStorm().SelectedAdvisory.AdvisoryCountPosition
                        A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
                        mod_MapRoutines.DoAnalysisPlot()
                        A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                        mod_MapRoutines.DoAnalysisPlot()
                        found = True
                        ZoomMapToStorm(A_PublicSubs.archiveStorms.SelectedStorm())
                    End If
                End If

                ' The pop-up is closed whether or not the advisory was found.
                StormMapPopUp.Close()

                If Not found Then
                    MsgBox("Advisory '" & advNumber & "' does not exist", MsgBoxStyle.OkOnly)
                    ' The record position is restored so a failed lookup leaves the current
                    ' advisory unchanged; the map is redrawn, as any alternate track was dropped above.
                    A_PublicSubs.CurrentStormThisRecord = savedRecord
                    FinalizeMap(False)
                    Exit Sub
                End If

                ' After a successful jump, animation stops and FcstHour and EllipseHr return to 0.
                If AnimateTimer.Enabled Then AnimateTimer.Enabled = False
                A_PublicSubs.FcstHour = 0
                A_PublicSubs.EllipseHr = 0
            ' Other control characters, such as Backspace, pass through to the box unhandled.
            Case Char.IsControl(e.KeyChar)
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Sub txtSpecificHour_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtSpecificHour.GotFocus
        txtSpecificHour.SelectionStart = 0
        txtSpecificHour.SelectionLength = txtSpecificHour.Text.Length
    End Sub

    Private Sub txtSpecificHour_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtSpecificHour.KeyDown
        Select Case e.KeyCode
            Case Keys.Return
                ' Text that is not a number, such as an empty box or a lone decimal point, is
                ' ignored.
                If Not IsNumeric(txtSpecificHour.Text) Then Exit Sub
                If A_PublicSubs.activeStorms.Display AndAlso A_PublicSubs.activeStorms.HasSelectedStorm Then
                    ' CInt rounds fractional text to even, so "12.5" becomes 12 and "13.5"
                    ' becomes 14. Only numeric text reaches this point.
                    A_PublicSubs.activeStorms.SelectedStorm().SelectedAdvisory.SelectHour(CInt(txtSpecificHour.Text))
                    FinalizeMap(True)
                    Exit Sub
                End If
                If A_PublicSubs.archiveStorms.Display AndAlso A_PublicSubs.archiveStorms.HasSelectedStorm Then
                    A_PublicSubs.archiveStorms.SelectedStorm().SelectedAdvisory.SelectHour(CInt(txtSpecificHour.Text))
                    FinalizeMap(True)
                End If
                ' The active-storm branch exits before this point. The pop-up is closed here after
                ' the archive branch, or when neither collection has a selected storm.
                StormMapPopUp.Close()
            Case Keys.Back, Keys.Delete
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Accepts digits, Backspace and ".", and refuses every other key. A repeated "." can be typed,
    ''' and the IsNumeric check on Return then ignores the text. Enter arrives here as a carriage
    ''' return and is marked handled; the hour is applied in KeyDown.
    ''' </summary>
    Private Sub txtSpecificHour_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtSpecificHour.KeyPress
        Select Case True
            Case IsNumeric(e.KeyChar)
            Case e.KeyChar = ControlChars.Back, e.KeyChar = "."c
                Exit Sub
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Adds one per tick. When the count passes 10, on the eleventh tick, it closes AnnounceForm if
    ''' it is showing, resets the count and stops the timer.
    ''' </summary>
    Private Sub TimeoutTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimeoutTimer.Tick
        A_PublicSubs.TimeoutTimerCountSecs += 1
        If A_PublicSubs.TimeoutTimerCountSecs > 10 Then
            If My.Forms.AnnounceForm.Visible Then My.Forms.AnnounceForm.Close()
            A_PublicSubs.TimeoutTimerCountSecs = 0
            TimeoutTimer.Enabled = False
        End If
    End Sub

    Private Sub TropicalOutlookTab_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles TropicalOutlookTab.Enter
        A_PublicSubs.PrintSelection = A_PublicSubs.TypeOfPrint.PrintTropOutlookText
    End Sub

    ''' <summary>
    ''' Moving the mouse over the panel clears both new-files blinker flags.
    ''' </summary>
    Private Sub TextAndMapPanel_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        A_PublicSubs.NewFilesBlinkerOn = False
        A_PublicSubs.NewFilesBlinkerIsRed = False
    End Sub

    Private Sub TextAndMapTab_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextAndMapTab.KeyDown
        Select Case e.KeyCode
            ' The Booleans are combined bitwise with Keys.P. With Ctrl held, True (-1) And Keys.P
            ' gives Keys.P, which matches a P key press. Without Ctrl or Alt, both values are
            ' Keys.None, so a plain P does not match.
            Case e.Control And Keys.P, e.Alt And Keys.P
                ShowPrintForm()
        End Select
    End Sub

    ''' <summary>
    ''' The Tag decides whether Rename and Export are enabled, and the tab text then overrides that.
    ''' "(+)" opens a new analysis report, as AddTab does. "map", "outlook" and "advisory" get no
    ''' context menu. Any other tab gets TextAndMapTabPopUp with Remove and Rename on, while Export
    ''' keeps its Tag-based value.
    ''' </summary>
    Private Sub TextAndMapTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextAndMapTab.SelectedIndexChanged
        Dim noMenu As ContextMenuStrip = Nothing
        Dim tabText As String

        If TextAndMapTab.SelectedTab.Tag Is Nothing Then TextAndMapTab.SelectedTab.Tag = String.Empty

        ' A change caused by adding or removing tabs only consumes the flag and clears the context
        ' menu, so it does not start a report.
        If A_PublicSubs.LoadingRemovingNewTabs Then
            A_PublicSubs.LoadingRemovingNewTabs = False
            TextAndMapTab.ContextMenuStrip = noMenu
        Else
            popRenameTab.Enabled = TextAndMapTab.SelectedTab.Tag.ToString.Trim.ToLower = "report" Or TextAndMapTab.SelectedTab.Tag.ToString.Trim.ToLower = "graph"
            popExportToExcel.Enabled = TextAndMapTab.SelectedTab.Tag.ToString.Trim.ToLower = "report"

            tabText = TextAndMapTab.SelectedTab.Text.Trim.ToLower
            Select Case tabText
                Case "(+)"
                    RemoveTab.Enabled = False
                    popRenameTab.Enabled = False
                    popExportToExcel.Enabled = False
                    mod_ReportsGraph.DoAnalysisReport(False)
                    WaitCursorOff()
                Case "map", "outlook", "advisory"
                    TextAndMapTab.ContextMenuStrip = noMenu
                    RemoveTab.Enabled = False
                    popRenameTab.Enabled = False
                    popExportToExcel.Enabled = False
                Case Else
                    TextAndMapTab.ContextMenuStrip = TextAndMapTabPopUp
                    RemoveTab.Enabled = True
                    popRenameTab.Enabled = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Stores the index before it changes. A failed conversion is swallowed, leaving the last
    ''' stored value in place.
    ''' </summary>
    Private Sub TextAndMapTab_SelectedIndexChanging(ByVal sender As Object, ByVal args As SelectedIndexChangingEventArgs) Handles TextAndMapTab.SelectedIndexChanging
        Try
            A_PublicSubs.PreviousTextAndMapTabIndex = CShort(TextAndMapTab.SelectedIndex)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes menu state each time the pop-up shows or hides. Remove All is enabled when any
    ''' tab's text contains "Report" or when the selected tab's Tag is report, graph or risk
    ''' profile. Export is enabled only for a report Tag.
    ''' </summary>
    Private Sub TextAndMapTabPopUp_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextAndMapTabPopUp.VisibleChanged
        Dim hasReportTab As Boolean
        Dim page As TabPageAdv

        For Each page In TextAndMapTab.TabPages
            If InStr(page.Text, "Report") <> 0 Then
                hasReportTab = True
                Exit For
            End If
        Next

        If TextAndMapTab.SelectedTab.Tag Is Nothing Then TextAndMapTab.SelectedTab.Tag = String.Empty

        RemoveAllAnalysisTabs.Enabled = hasReportTab Or TextAndMapTab.SelectedTab.Tag.ToString.Trim.ToLower = "report" Or TextAndMapTab.SelectedTab.Tag.ToString.Trim.ToLower = "graph" Or TextAndMapTab.SelectedTab.Tag.ToString.Trim.ToLower = "risk profile"
        popExportToExcel.Enabled = TextAndMapTab.SelectedTab.Tag.ToString.Trim.ToLower = "report"
    End Sub

    Private Sub toolStripLink1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolStripLink1.Click
        My.Forms.LogForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens the annotation dialog at the map's last clicked position and redraws only when the
    ''' dialog sets DrawAnnotation. The dialog is disposed explicitly, because a form shown with
    ''' ShowDialog is not disposed when it closes.
    ''' </summary>
    Private Sub AnnotateTextHere_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AnnotateTextHere.Click
        A_PublicSubs.TextAnnotationPositionDone = True
        Dim annotate As New AnnotateForm(_mapMaster.LastClickedPosition.Lat, _mapMaster.LastClickedPosition.Lon)
        annotate.ShowDialog()
        If annotate.DrawAnnotation Then FinalizeMap(False)
        annotate.Dispose()
    End Sub

    Private Sub CenterRangeMarksHere_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CenterRangeMarksHere.Click
        ' Uses the map's last mouse-move position, not the last click, as the new centre. Range
        ' mark display is then switched on.
        A_PublicSubs.CurrentSetupSettings.Range_Mark.Center = New LatLonPoint(_mapMaster.LastMovedPosition.Lat, _mapMaster.LastMovedPosition.Lon)
        _mapMaster.MapDisplaySettings.DisplayRangeMarks = True
        FinalizeMap(False)
    End Sub

    ''' <summary>
    ''' Returns the selected storm to its CurrentAdvisory, trying the active collection first and
    ''' the archive one only when no active storm is shown.
    ''' </summary>
    Private Sub currentAdvisory_Click(ByVal sender As Object, ByVal e As EventArgs)
        If A_PublicSubs.activeStorms.Display AndAlso A_PublicSubs.activeStorms.HasSelectedStorm Then
            A_PublicSubs.activeStorms.SelectedStorm().SelectedAdvisory = A_PublicSubs.activeStorms.SelectedStorm().CurrentAdvisory
            FinalizeMap(True)
            ZoomMapToStorm(A_PublicSubs.activeStorms.SelectedStorm())
        ElseIf A_PublicSubs.archiveStorms.Display AndAlso A_PublicSubs.archiveStorms.HasSelectedStorm Then
            A_PublicSubs.archiveStorms.SelectedStorm().SelectedAdvisory = A_PublicSubs.archiveStorms.SelectedStorm().CurrentAdvisory
            FinalizeMap(True)
            ZoomMapToStorm(A_PublicSubs.archiveStorms.SelectedStorm())
        End If
    End Sub

    ''' <summary>
    ''' Clears the stored annotations and hides those already drawn before the map is redrawn.
    ''' </summary>
    Private Sub DeleteAllText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteAllText.Click
        A_PublicSubs.UserAnnotations.Clear()
        _basicItemsStorm.HideAllAnnotateText()
        FinalizeMap(False)
    End Sub

    Private Sub latestAdvisory_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsLatestAdv.Click
        If A_PublicSubs.activeStorms.Display AndAlso A_PublicSubs.activeStorms.HasSelectedStorm Then
            ' The advisory at index Count - 1, the last in Advisories, is taken as the latest.
            A_PublicSubs.activeStorms.SelectedStorm().SelectedAdvisory = A_PublicSubs.activeStorms.SelectedStorm().Advisories(A_PublicSubs.activeStorms.SelectedStorm().Advisories.Count - 1)
            FinalizeMap(True)
            ZoomMapToStorm(A_PublicSubs.activeStorms.SelectedStorm())
        ElseIf A_PublicSubs.archiveStorms.Display AndAlso A_PublicSubs.archiveStorms.HasSelectedStorm Then
            A_PublicSubs.archiveStorms.SelectedStorm().SelectedAdvisory = A_PublicSubs.archiveStorms.SelectedStorm().Advisories(A_PublicSubs.archiveStorms.SelectedStorm().Advisories.Count - 1)
            FinalizeMap(True)
            ZoomMapToStorm(A_PublicSubs.archiveStorms.SelectedStorm())
        End If
    End Sub

    Private Sub MoveNearestTextHere_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoveNearestTextHere.Click
        ' Moves the stored annotation closest to the map's last position there, and the redraw
        ' then shows it in its new place.
        _basicItemsStorm.MoveClosestTextToHere(A_PublicSubs.UserAnnotations)
        FinalizeMap(False)
    End Sub

    Private Sub MoveStormInfoBoxHere(ByVal sender As Object, ByVal e As EventArgs) Handles mnuMoveStormInfoBox.Click
        MoveStormInfoBox()
    End Sub

End Class
