' Handles selection and other events on the active-storm tree. When a selected node's text
' contains an active storm's name, SelectedStorm is filled from StormStats and AdvisoryStats, and
' the parent node's text picks the basin. The node's file is downloaded from the primary web site
' if it is not on disk, then its advisories are loaded into activeStorms and plotted when the
' Active tab is shown. A node that matches no storm sets the map to a basin's default extent and
' may copy the latest rain, rivers, flood, tides or wind-probability file to a dated or chosen
' name. Expand and collapse set _expandCollapse so the AfterSelect that follows is skipped once,
' and a click reruns the selection handler.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Syncfusion.Windows.Forms.Tools

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Runs on AfterSelect and also from the Click handler. Both paths pass the same guards, so a
    ''' selection right after an expand or collapse is ignored once.
    ''' </summary>
    Private Sub ActiveTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActiveTreeView.AfterSelect
        If SettingMenuValues Then Exit Sub
        ' The flag is cleared here so only the one selection raised by the expand or collapse is
        ' dropped. The next real selection is handled normally.
        If _expandCollapse Then
            _expandCollapse = False
            Exit Sub
        End If

        Dim Filename As String
        Dim Response As MsgBoxResult
        Dim i As Integer, j As Integer
        Dim ActiveAnalysisMode As Short
        Dim firstview As Boolean
        Dim ClickedNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim ind As Int16, StatusMessage As String
        Dim ExtFound As Boolean


        ClickedNode = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Filename = ""
        ActiveAnalysisMode = 0
        StatusMessage = ""
        PlotIsForActives = True
        ' With no node selected, SelectedNode is Nothing and reading its Text throws. The Catch
        ' turns that into a quiet exit.
        Try
            If ActiveTreeView.SelectedNode.Text = Nothing Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        ClickedNode = ActiveTreeView.SelectedNode
        If ClickedNode.Text = Nothing Then
            Exit Sub
        End If
        ' From here on, every exit restores the saved timer state, turns the wait cursor off and
        ' calls EndUpdate, either directly or through RestoreState. The timer's prior state is
        ' saved so it is restored rather than forced on.
        ActiveTreeView.BeginUpdate()
        Dim timerWasOn As Boolean = MainTimer.Enabled
        MainTimer.Enabled = False
        Me.WaitCursorOn()

        Dim stmname As String
        stmname = LCase(ClickedNode.Text)
        ind = 0
        Dim activeindex As Short = 0
        ' All popup items are disabled first and re-enabled only when the node matches an active
        ' storm, so the menu is usable only on storm nodes.
        For ind = 0 To TreeViewPopUp1.Items.Count - 1
            TreeViewPopUp1.Items(ind).Enabled = False
        Next
        ' Active storms are indexed from 1. The match is a substring test on lowercased text, and
        ' the first matching storm wins because its branch always leaves the loop.
        For ind = 1 To NumberActiveStorms
            SelectedStorm.ArchiveIndex = 0
            If InStr(stmname, LCase(StormStats(ind).StormName)) > 0 Then
                For activeindex = 0 To TreeViewPopUp1.Items.Count - 1
                    TreeViewPopUp1.Items(activeindex).Enabled = True
                Next
                ActivateAnalysisButtons()
                '**** Get the storm's database index ***
                If InStr(LCase(ClickedNode.Parent.Text), "atlantic") > 0 Then
                    SelectedStorm.BasinID = StormBasin.Atlantic
                    SelectedStorm.BasinName = "atlantic"
                    SelectedStorm.FullBasinName = "Atlantic"
                    SelectedStorm.StormName = StormStats(ind).StormName
                    ' The second index equals the storm's advisory count, so this reads the latest
                    ' advisory number.
                    SelectedStorm.AdvisoryNumber = AdvisoryStats(ind, StormStats(ind).NumberOfAdvisories).AdvisoryNumber
                    SelectedStorm.ActiveIndex = ind
                    SelectedStorm.STMFileName = StormStats(ind).STMFileName
                End If
                If InStr(LCase(ClickedNode.Parent.Text), "east pac") > 0 Then
                    SelectedStorm.BasinID = StormBasin.EastPac
                    SelectedStorm.BasinName = "east pac"
                    SelectedStorm.FullBasinName = "EastPacific"
                    SelectedStorm.StormName = StormStats(ind).StormName
                    SelectedStorm.AdvisoryNumber = AdvisoryStats(ind, StormStats(ind).NumberOfAdvisories).AdvisoryNumber
                    SelectedStorm.ActiveIndex = ind
                    SelectedStorm.STMFileName = StormStats(ind).STMFileName
                End If
                If InStr(LCase(ClickedNode.Parent.Text), "central pac") > 0 Then
                    SelectedStorm.BasinID = StormBasin.CentPac
                    SelectedStorm.BasinName = "central pac"
                    SelectedStorm.FullBasinName = "CentralPacific"
                    SelectedStorm.StormName = StormStats(ind).StormName
                    SelectedStorm.AdvisoryNumber = AdvisoryStats(ind, StormStats(ind).NumberOfAdvisories).AdvisoryNumber
                    SelectedStorm.ActiveIndex = ind
                    SelectedStorm.STMFileName = StormStats(ind).STMFileName
                End If
                If InStr(LCase(ClickedNode.Parent.Text), "west pac") > 0 Then
                    SelectedStorm.BasinID = StormBasin.WestPac
                    SelectedStorm.BasinName = "west pac"
                    SelectedStorm.FullBasinName = "WestPacific"
                    SelectedStorm.StormName = StormStats(ind).StormName
                    SelectedStorm.AdvisoryNumber = AdvisoryStats(ind, StormStats(ind).NumberOfAdvisories).AdvisoryNumber
                    SelectedStorm.ActiveIndex = ind
                    SelectedStorm.STMFileName = StormStats(ind).STMFileName
                End If
                If InStr(LCase(ClickedNode.Parent.Text), "south pac") > 0 Then
                    SelectedStorm.BasinID = StormBasin.SouthPac
                    SelectedStorm.BasinName = "south pac"
                    SelectedStorm.FullBasinName = "SouthPacific"
                    SelectedStorm.StormName = StormStats(ind).StormName
                    SelectedStorm.AdvisoryNumber = AdvisoryStats(ind, StormStats(ind).NumberOfAdvisories).AdvisoryNumber
                    SelectedStorm.ActiveIndex = ind
                    SelectedStorm.STMFileName = StormStats(ind).STMFileName
                End If
                ' The chosen storm name and basin are saved as the last active storm.
                LastActiveStormName = SelectedStorm.StormName
                LastActiveStormBasin = SelectedStorm.BasinName
                SelectedStorm.Year = ThisYearString
                YearOfThisArchiveFile = Trim(Str(ThisYearString))
                ' The STM file name copied in the basin branch is replaced here by
                ' GetSTMFileName's result.
                SelectedStorm.STMFileName = GetSTMFileName("")
                ' The node's Tag holds the storm's file path. The same Tag is the key used to look
                ' the storm up in activeStorms below.
                Filename = CType(ClickedNode.Tag, String)
                CurrentActiveSTMFile = Filename

                Dim LocalFileName As String = ""
                Dim WebBasinName As String = ""
                Dim WebURL As String = ""
                ' A missing file is fetched from PrimaryWebSiteURL/STMFiles/ plus the basin folder
                ' plus the file name. For example, an Atlantic node whose path gives al01.stm
                ' requests PrimaryWebSiteURL/STMFiles/Atlantic/al01.stm and saves it to Filename.
                If Not File.Exists(Filename) Then
                    Select Case SelectedStorm.BasinID
                        Case StormBasin.Atlantic
                            WebBasinName = "Atlantic/"
                        Case StormBasin.EastPac
                            WebBasinName = "EastPac/"
                        Case StormBasin.CentPac
                            WebBasinName = "CentPac/"
                        Case StormBasin.WestPac
                            WebBasinName = "WestPac/"
                        Case StormBasin.SouthPac
                            WebBasinName = "SouthPac/"
                    End Select
                    LocalFileName = FileStringFromPath(Filename, "\")
                    WebURL = PrimaryWebSiteURL & "/STMFiles/" & WebBasinName & LocalFileName
                    '***** WEB ****
                    StatusMessage = "Downloading " & LocalFileName
                    lblStatusBar.Text = StatusMessage
                    GetWebFile(WebURL, Filename, ExtFound)
                    lblStatusBar.Text = LocalFileName & " retrieved"
                End If

                ' Any alternate track is dropped first, also on the map, as the advisory buttons do.
                DropAlternateTrack()
                ' Active storms are shown and archive storms hidden before the advisories are
                ' loaded into activeStorms.
                activeStorms.Display = True
                archiveStorms.Display = False
                GetAdvisoryData(Filename, _mapMaster, activeStorms)
                ' On a computation error, plotting is skipped, but the timer, cursor and tree
                ' updates are still restored.
                If ErrorFoundInStormComputation Then
                    GoTo RestoreState
                End If

                ' Each storm's analysis flag is moved into PreviousActiveStormToAnalyze and
                ' cleared. After that, only the matched storm is marked for analysis.
                For i = 1 To NumberActiveStorms
                    StormStats(i).PreviousActiveStormToAnalyze = False
                    If StormStats(i).ActiveStormToAnalyze Then
                        StormStats(i).PreviousActiveStormToAnalyze = True
                        StormStats(i).ActiveStormToAnalyze = False
                    End If
                Next i

                ' This clears StormSelected across the whole array from index 0, wider than the
                ' 1-based active loop, before marking only the matched storm.
                For j = 0 To StormStats.Length - 1
                    StormStats(j).StormSelected = False
                Next j
                StormStats(ind).StormSelected = True
                StormStats(ind).ActiveStormToAnalyze = True

                ' The current record is set to the last record. The forecast and ellipse hours are
                ' reset to 0 and the wind ellipse is turned on.
                CurrentStormThisRecord = CurrentStormTotalRecords
                FcstHour = 0
                EllipseHr = 0
                DisplayMode.WindEllipseON = True
                ' Only the Active tab (index 0) plots. On other tabs the saved state is restored and the method returns.
                If ActiveAndArchiveTab.SelectedIndex = 0 Then
                    activeStorms.Display = True
                    archiveStorms.Display = False
                    PlotIsForActives = True

                    ' The storm is taken from activeStorms by the node's Tag, selected, and set to
                    ' its current advisory.
                    currentActiveStorm = CType(activeStorms.Item(ClickedNode.Tag), Storm)
                    activeStorms.SelectStorm(activeStorms.Item(ClickedNode.Tag))
                    activeStorms.SelectedStorm.SelectSpecificAdvisory(activeStorms.SelectedStorm.CurrentAdvisory.AdvisoryNumber)
                    ' The node's check box decides whether the storm is displayed. Unchecking it
                    ' removes that storm's layers, matched by name and year, from the map.
                    activeStorms.SelectedStorm.Display = ClickedNode.Checked
                    If Not ClickedNode.Checked Then
                        _mapMaster.RemoveStormLayers(activeStorms.SelectedStorm().Name, activeStorms.SelectedStorm().Year)
                    End If
                    activeStorms.SelectedStorm.Checked = ClickedNode.Checked
                    ' The plot runs twice, first with ErrorEllipsePlus34 on and then with it off.
                    ' This leaves the flag off afterwards.
                    AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
                    DoAnalysisPlot()
                    AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                    DoAnalysisPlot()
                    ' The map zooms only when the storm is not already in the current view.
                    If Not IsCurrentStormInView(activeStorms.SelectedStorm) Then
                        ZoomMapToStorm(activeStorms.SelectedStorm)
                    End If
                Else
                    'Current not being shown in Active tabs
                    'Restore the saved state only
                    GoTo RestoreState
                End If

                ' Unless preLoad is set, the map history restarts from the current extent, which
                ' also becomes the default. The record and advisory text are loaded with "pub".
                If Not preLoad Then
                    MapHistory.ClearHistory()
                    MapHistory.AddMapState(StormMap.CurrentExtent)
                    MapHistory.DefaultExtent = StormMap.CurrentExtent
                    MapHistory.DefaultRecord = CurrentStormThisRecord
                    LoadArchiveAdvisoryText("pub")
                End If

                ' This success path repeats the RestoreState steps, adds FinalizeMap(False), and
                ' exits. That keeps the basin and save-file code below from running for a storm
                ' node.
                MainTimer.Enabled = timerWasOn
                WaitCursorOff()
                SelectedActiveStorm = SelectedStorm
                Me.ActiveTreeView.EndUpdate()
                FinalizeMap(False)
                Exit Sub
            End If
        Next ind

        '*** if no active storm displayed then go to basin ***
        firstview = True

        If firstview = (InStr(stmname, "atlantic") > 0) Then
            _mapMaster.CurrentExtent = _mapMaster.DefaultAtlanticExtent
        ElseIf firstview = (InStr(stmname, "east pac") > 0) Then
            _mapMaster.CurrentExtent = _mapMaster.DefaultEastPacExtent
        ElseIf firstview = (InStr(stmname, "central pac") > 0) Then
            _mapMaster.CurrentExtent = _mapMaster.DefaultCentPacExtent
        ElseIf firstview = (InStr(stmname, "west pac") > 0) Then
            _mapMaster.CurrentExtent = _mapMaster.DefaultWestPacExtent
        ElseIf firstview = (InStr(stmname, "south pac") > 0) Then
            _mapMaster.CurrentExtent = _mapMaster.DefaultSouthPacExtent
        End If


        Dim DestinationFile As String = "", DatedName As String = ""
        Dim SourceFile As String = ""
        ' Month, day and hour are zero-padded to two digits. For example, month 3, day 5, hour 7
        ' give the prefix 030507z_, followed by the four-digit year and the extension.
        Dim Cmonth As String = Strings.Right("0" + Trim(Str(Month(Now))), 2)
        Dim Cdays As String = Strings.Right("0" + Trim(Str(DateAndTime.Day(Now))), 2)
        Dim Chour As String = Strings.Right("0" + Trim(Str(Hour(Now))), 2)
        Dim Yr As String = Trim(Str(Year(Now)))

        Dim testbase As Boolean = True
        ' Select Case True runs the first case whose test is True. If no save command is named,
        ' nothing runs and control falls through to RestoreState.
        Select Case testbase
            'not an activestorm 
            Case InStr(stmname.ToLower, "save rain") > 0
                ' The copy happens only after the user answers Yes, and a copy failure is reported
                ' in a message box. Selection then moves back to the parent node.
                SourceFile = Folders.RainDirectory & "\LATEST.qpf"
                DestinationFile = Folders.RainDirectory & "\" & Cmonth & Cdays & Chour & "z_" & Yr & ".qpf"
                DatedName = Cmonth & Cdays & Chour & "z_" & Yr & ".qpf"
                StatusMessage = "Current Rain File will saved in \rain folder" & vbCrLf & "in a dated file named " & DatedName & vbCrLf & "Continue ??"
                Response = MsgBox(StatusMessage, MsgBoxStyle.YesNo)
                If Response = MsgBoxResult.Yes Then
                    Try
                        FileCopy(SourceFile, DestinationFile)
                    Catch exc As Exception
                        StatusMessage = "Error copying latest.qpf"
                        MsgBox(StatusMessage)
                    End Try
                End If
                ActiveTreeView.SelectedNode = ClickedNode.Parent

            ' Saving rivers asks twice, first for the rivers file and then for the flood-outlook
            ' file. Each copy is confirmed separately.
            Case InStr(stmname.ToLower, "save rivers") > 0
                SourceFile = Folders.RiversDirectory & "\latest.riv"
                DestinationFile = Folders.RiversDirectory & "\" & Cmonth & Cdays & Chour & "z_" & Yr & ".riv"
                DatedName = Cmonth & Cdays & Chour & "z_" & Yr & ".riv"
                StatusMessage = "Current Rivers File will saved in \rivers folder" & vbCrLf & "in a dated file named " & DatedName & vbCrLf & "Continue ??"
                Response = MsgBox(StatusMessage, MsgBoxStyle.YesNo)
                If Response = MsgBoxResult.Yes Then
                    Try
                        FileCopy(SourceFile, DestinationFile)
                    Catch exc As Exception
                        StatusMessage = "Error copying latest.riv"
                        MsgBox(StatusMessage)
                    End Try
                End If
                SourceFile = Folders.FloodDirectory & "\LATEST.rfo"
                DestinationFile = Folders.FloodDirectory & "\" & Cmonth & Cdays & Chour & "z_" & Yr & ".rfo"
                DatedName = Cmonth & Cdays & Chour & "z_" & Yr & ".rfo"
                StatusMessage = "Current FloodOutlook File will saved in \flood folder" & vbCrLf & "in a dated file named " & DatedName & vbCrLf & "Continue ??"
                Response = MsgBox(StatusMessage, MsgBoxStyle.YesNo)
                If Response = MsgBoxResult.Yes Then
                    Try
                        FileCopy(SourceFile, DestinationFile)
                    Catch exc As Exception
                        StatusMessage = "Error copying latest.rfo"
                        MsgBox(StatusMessage)
                    End Try
                End If
                ActiveTreeView.SelectedNode = ClickedNode.Parent

            Case InStr(stmname.ToLower, "save tides") > 0
                SourceFile = Folders.TidesDirectory & "\latest.tid"
                DestinationFile = Folders.TidesDirectory & "\" & Cmonth & Cdays & Chour & "z_" & Yr & ".tid"
                DatedName = Cmonth & Cdays & Chour & "z_" & Yr & ".tid"
                StatusMessage = "Current Tides File will saved in \tides folder" & vbCrLf & "in a dated file named " & DatedName & vbCrLf & "Continue ??"
                Response = MsgBox(StatusMessage, MsgBoxStyle.YesNo)
                If Response = MsgBoxResult.Yes Then
                    Try
                        FileCopy(SourceFile, DestinationFile)
                    Catch exc As Exception
                        StatusMessage = "Error copying latest.tid"
                        MsgBox(StatusMessage)
                    End Try
                End If
                ActiveTreeView.SelectedNode = ClickedNode.Parent

            ' The user picks the destination in a save dialog that defaults to "tpcprblty." plus
            ' the last wind-probabilities file name. The copy overwrites an existing file, and the
            ' dialog is disposed either way.
            Case InStr(stmname.ToLower, "save wind probabilities") > 0
                Dim dialog1 As New System.Windows.Forms.SaveFileDialog()
                dialog1.DefaultExt = ".zip"
                dialog1.InitialDirectory = CurrentUserFolders.WindProbabilitiesDirectory
                dialog1.FileName = "tpcprblty." & CurrentSetupSettings.LastWindProbabilitiesFileName
                Dim result As DialogResult = dialog1.ShowDialog()
                If result = System.Windows.Forms.DialogResult.OK Then
                    Try
                        System.IO.File.Copy(CurrentUserFolders.WindProbabilitiesDirectory & "\LatestWindProbs.zip", dialog1.FileName, True)
                    Catch exc As Exception
                        StatusMessage = "Error copying LatestWindProbs.zip"
                        MsgBox(StatusMessage)
                    End Try
                End If
                dialog1.Dispose()
                ActiveTreeView.SelectedNode = ClickedNode.Parent
        End Select

' This point is reached by GoTo from the storm branch and by falling through from the basin and
' save code. Unlike the success path, it does not call FinalizeMap.
RestoreState:
        MainTimer.Enabled = timerWasOn
        WaitCursorOff()
        SelectedActiveStorm = SelectedStorm
        Me.ActiveTreeView.EndUpdate()
    End Sub

    ''' <summary>
    ''' This sets the flag that the next AfterSelect consumes and clears.
    ''' </summary>
    Private Sub ActiveTreeView_AfterCollapse(ByVal sender As Object, ByVal e As TreeViewAdvNodeEventArgs) Handles ActiveTreeView.AfterCollapse
        _expandCollapse = True
    End Sub

    ''' <summary>
    ''' This sets the same one-shot flag as collapse, so an expand does not act as a selection.
    ''' </summary>
    Private Sub ActiveTreeView_AfterExpand(ByVal sender As Object, ByVal e As TreeViewAdvNodeEventArgs) Handles ActiveTreeView.AfterExpand
        _expandCollapse = True
    End Sub

    ''' <summary>
    ''' This routes clicks through the full selection handling, with the same guards and flag
    ''' checks.
    ''' </summary>
    Private Sub ActiveTreeView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActiveTreeView.Click
        ActiveTreeView_AfterSelect(sender, e)
    End Sub

    Private Sub ActiveTreeView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ActiveTreeView.KeyDown
        Select Case e.KeyCode 'run the procedures associated with this shortcut key
            Case e.Control And Keys.P, e.Alt And Keys.P 'Alt+P and Control+P are print Global commands
                ShowPrintForm()
        End Select
    End Sub

    Private Sub ActiveTreeView_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActiveTreeView.Leave
    End Sub

    ''' <summary>
    ''' Moving the mouse over the tree turns off both new-files blinker flags.
    ''' </summary>
    Private Sub ActiveTreeView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ActiveTreeView.MouseMove
        NewFilesBlinkerOn = False
        NewFilesBlinkerIsRed = False

    End Sub


End Class
