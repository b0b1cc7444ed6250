' Keeps the storm map's surrounding controls in step with the map: toolbar layout, extent history,
' window collapse, timer-driven animation and update polling, and advisory text retrieval. The
' dock menu handlers store a new value in HurrevacToolbarDockStyle and then call
' SetToolbarLocation, which lays out the 19 buttons, 5 separator panels and the map around that
' value. Map draws and wheel zooms record the current extent into MapHistoryArchive when archive
' storms are displayed, and into MapHistory otherwise. MinimizePanelButton_Click and
' DropDownButton_Click share the saved size and location fields, so each collapse is paired with
' one restore. MainTimer counts seconds in PollTimerStats between update checks, and AnimateTimer
' repeatedly animates the selected storm.
Imports System.Windows.Forms.DataVisualization.Charting
Imports ThinkGeo.MapSuite.DesktopEdition
Imports ThinkGeo.MapSuite.Core
Imports System.Threading
Imports System.Math
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports GemBox.Spreadsheet

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Turns the archive year label state on or off; ArchiveYearLabelOn makes repeated calls with
    ''' the same argument do nothing. Turning it on computes a pivot point and builds a one-row
    ''' table whose Name column holds the label text; turning it off only clears the flag.
    ''' </summary>
    Public Sub DoArchiveYearLabel(ByVal OnOrOff As Boolean)
        If OnOrOff Then
            If ArchiveYearLabelOn = False Then
                Dim IsexercisStormsorFavorites As Boolean = (YearOfThisArchiveFile = "9999") Or (YearOfThisArchiveFile = "9998")

                Dim MidXPercent As Integer
                If IsexercisStormsorFavorites Then
                    MidXPercent = 2
                Else
                    MidXPercent = 2
                End If
                ' Both branches give a divisor of 2, so the pivot sits mid-width measured back
                ' from the right edge. Example: right X of -60 and width 40 give a pivot X of -80.
                ' The Y pivot sits one tenth of the height below the top edge.
                Dim MappivotX As Double = Me.StormMap.CurrentExtent.UpperRightPoint.X - (Me.StormMap.CurrentExtent.Width / MidXPercent)
                Dim MappivotY As Double = Me.StormMap.CurrentExtent.UpperRightPoint.Y - (Me.StormMap.CurrentExtent.Height / 10)
                Dim ArchiveLabelTable As New DataTable()
                Dim ArchiveLabelCommon As New DataColumn("Name")
                ArchiveLabelCommon.DataType = Type.GetType("System.String")
                ArchiveLabelTable.Columns.Add(ArchiveLabelCommon)
                Dim MJ As DataRow = ArchiveLabelTable.NewRow()
                Dim YearLabelText As String = ""
                ' "9999" is shown as "Favorites" and "9998" as "Exercise"; any other value is
                ' shown as the year string unchanged.
                If YearOfThisArchiveFile = "9999" Then
                    YearLabelText = "Favorites"
                Else
                    YearLabelText = YearOfThisArchiveFile
                End If
                If YearOfThisArchiveFile = "9998" Then
                    YearLabelText = "Exercise"
                End If
                MJ("Name") = YearLabelText
                ArchiveLabelTable.Rows.Add(MJ)

                ArchiveYearLabelOn = True
            End If
        Else
            If ArchiveYearLabelOn Then ArchiveYearLabelOn = False
        End If
    End Sub

    Public Sub ShowFullExtentMap()
        StormMap.CurrentExtent = MapStandardExtent
    End Sub

    ''' <summary>
    ''' Pushes the finished extent onto the history list for the current mode; each history is
    ''' skipped while it is still Nothing. SetForwardBackButtons gets False in archive mode and True
    ''' otherwise.
    ''' </summary>
    Private Sub StormMap_AfterMapDraw()
        If archiveStorms.Display Then
            If MapHistoryArchive Is Nothing Then Exit Sub
            MapHistoryArchive.AddMapState(StormMap.CurrentExtent)
            SetForwardBackButtons(False)
        Else
            If MapHistory Is Nothing Then Exit Sub
            MapHistory.AddMapState(StormMap.CurrentExtent)
            SetForwardBackButtons(True)
        End If

    End Sub

    ''' <summary>
    ''' `=` binds tighter than `And`, so this reads as Control And (KeyCode = W), i.e. Ctrl+W.
    ''' </summary>
    Private Sub StormMap_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles StormMap.KeyDown
        If e.Control And e.KeyCode = Keys.W Then
            ' The flag is True only for the length of the AddWindTag call, so code that reads it
            ' during that call sees the keyboard path.
            _keyDownWindTag = True
            AddWindTag()
            _keyDownWindTag = False
        End If

    End Sub

    ''' <summary>
    ''' Records the extent in the same way as StormMap_AfterMapDraw, but without the Nothing checks.
    ''' The button state is passed as Not archiveStorms.Display, which gives the same True/False
    ''' split.
    ''' </summary>
    Private Sub StormMap_MouseWheel(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles StormMap.MouseWheel
        If archiveStorms.Display Then
            MapHistoryArchive.AddMapState(StormMap.CurrentExtent)
        Else
            MapHistory.AddMapState(StormMap.CurrentExtent)
        End If
        Dim isActive As Boolean = Not archiveStorms.Display
        SetForwardBackButtons(isActive)
    End Sub

    ''' <summary>
    ''' Pairs with StormMap_OverlaysDrawn: the wait cursor shows from the start of an overlay redraw
    ''' until it ends, and any exception from setting the cursor is ignored.
    ''' </summary>
    Private Sub StormMap_OverlaysDrawing(sender As System.Object, e As ThinkGeo.MapSuite.DesktopEdition.OverlaysDrawingWinformsMapEventArgs) Handles StormMap.OverlaysDrawing
        Try
            Cursor = Cursors.WaitCursor
        Catch ex As Exception
            'problems with wait cursors
        End Try
    End Sub

    Private Sub StormMap_OverlaysDrawn(sender As System.Object, e As ThinkGeo.MapSuite.DesktopEdition.OverlaysDrawnWinformsMapEventArgs) Handles StormMap.OverlaysDrawn
        Try
            Cursor = Cursors.Default
        Catch ex As Exception
            'problems with wait cursors
        End Try

    End Sub

    ''' <summary>
    ''' Each dock handler returns early when the toolbar is already in that position, so layout is
    ''' redone only on a real change.
    ''' </summary>
    Private Sub DockAtBottomToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        If HurrevacToolbarDockStyle = ToolBarLocation.DockBottom Then Exit Sub
        HurrevacToolbarDockStyle = ToolBarLocation.DockBottom
        SetToolbarLocation()

    End Sub

    Private Sub DockAtLeftToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        If HurrevacToolbarDockStyle = ToolBarLocation.DockLeft Then Exit Sub
        HurrevacToolbarDockStyle = ToolBarLocation.DockLeft
        SetToolbarLocation()
    End Sub

    Private Sub DockAtRightToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        If HurrevacToolbarDockStyle = ToolBarLocation.DockRight Then Exit Sub
        HurrevacToolbarDockStyle = ToolBarLocation.DockRight
        SetToolbarLocation()
    End Sub

    Private Sub DockAtTopToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        If HurrevacToolbarDockStyle = ToolBarLocation.DockTop Then Exit Sub
        HurrevacToolbarDockStyle = ToolBarLocation.DockTop
        SetToolbarLocation()

    End Sub

    ''' <summary>
    ''' Undoes MinimizePanelButton_Click by restoring the saved height, width and location. Swapping
    ''' which button is enabled means each collapse is followed by exactly one restore.
    ''' </summary>
    Private Sub DropDownButton_Click(sender As System.Object, e As System.EventArgs) Handles DropDownButton.Click
        Me.WindowState = FormWindowState.Normal
        Me.Height = OriginalPanelHeight
        Me.Width = OriginalPanelWidth
        Me.Location = OriginalPanelLocation
        Me.DropDownButton.Enabled = False
        Me.MinimizePanelButton.Enabled = True
    End Sub

    Private Sub HelpToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles HelpToolStripButton.Click
        ' Opens the compiled help (.chm) file found in the program directory, with this form as
        ' its owner.
        Dim HelpPath As String = Folders.HurrevacProgramDirectory + "\Hurrevac.chm"

        System.Windows.Forms.Help.ShowHelp(Me, HelpPath)
    End Sub

    ''' <summary>
    ''' Collapses the form to a strip near the screen's top-right corner. The current map extent and
    ''' the full-size geometry are saved first so DropDownButton_Click can restore them.
    ''' </summary>
    Public Sub MinimizePanelButton_Click(sender As System.Object, e As System.EventArgs) Handles MinimizePanelButton.Click
        Me.WindowState = FormWindowState.Normal
        MapCurrentExtent = Me.StormMap.CurrentExtent

        Dim p As New Point(1, 1)
        Dim r As Rectangle

        r = New Rectangle()

        ' Uses the bounds of the screen that contains point (1,1). The left edge is placed 910
        ' pixels in from that screen's right edge, and Y stays 1.
        r = Screen.GetBounds(p)
        p.X = r.Right - 905 - 5

        OriginalPanelHeight = Me.Height
        OriginalPanelWidth = Me.Width
        OriginalPanelLocation = Me.Location
        Me.Location = p
        ' Takes the height of TextAndMapTab off the form height; the rest of the form stays
        ' visible.
        Me.Height = Me.Height - Me.TextAndMapTab.Height
        Me.DropDownButton.Enabled = True
        ' Disabling this button stops a second collapse from overwriting the saved full-size
        ' values with the collapsed ones.
        Me.MinimizePanelButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Positions toolbar buttons and separators in pixels from the dock style. Slots 1 to 25 are
    ''' computed, but only slots 1 to 19 are assigned to buttons. Gaps come before slots 6, 9, 11,
    ''' 14 and 17, and these are filled in order by SeparatorPanel1 to SeparatorPanel5. The toolbar
    ''' thickness is 34 and the margin (Col) is 2.
    ''' </summary>
    Public Sub SetToolbarLocation()
        Dim ButtonHt As Object = 34
        Dim Col As Short = 2
        Dim ButtonTop(25), ButtonLeft(25) As Short
        Dim SeparatorTop(25), SeparatorLeft(25) As Short

        Dim J, SeparatorCount, ButtonCount, Sep, PosDirection As Short
        Dim SeparatorBeforeButton(25), howMuchSeparation As Boolean
        Dim ZoomedToolBarWidth, SeparatorDirectionVertical, FullToolBarHt, SeparatorDirectionHorizontal As Short
        SeparatorDirectionVertical = 4
        SeparatorDirectionHorizontal = 8
        SeparatorBeforeButton(6) = True
        SeparatorBeforeButton(9) = True
        SeparatorBeforeButton(11) = True
        SeparatorBeforeButton(14) = True
        SeparatorBeforeButton(17) = True

        ' Default grid with every slot stacked vertically at Col spacing. These values stay in
        ' effect if the dock style matches none of the cases below. Index J-1 can reach 0 only for
        ' slot 1, which has no separator.
        For J = 1 To 25

            'top in pixels is number of buttons above it
            ButtonTop(J) = CShort((J * Col) + ((J - 1) * FullExtentButton.Height))
            'left in pixels is number of buttons to the left
            ButtonLeft(J) = CShort(J * Col)
        Next J

        Select Case HurrevacToolbarDockStyle
            ' Vertical layout with an 8-pixel gap per separator, less 2 overall. Example with
            ' button height H: at J=6 the count is 1 and the offset is 6. SeparatorTop(6) =
            ' ButtonTop(5) (15+4H) + H + 4 = 19+5H, and ButtonTop(6) = 12+5H+6+5 = 23+5H, so the
            ' 1-pixel separator sits 4 pixels above the sixth button.
            Case ToolBarLocation.DockLeft ' left
                For J = 1 To 25
                    If SeparatorBeforeButton(J) Then
                        SeparatorCount = SeparatorCount + 1

                        FullToolBarHt = (Col * SeparatorDirectionVertical * SeparatorCount) - 2
                        'Set where the separator goes
                        SeparatorTop(J) = CShort(ButtonTop(J - 1) + FullExtentButton.Height + ((Col * SeparatorDirectionVertical) \ 2))
                        SeparatorLeft(J) = 7
                    End If
                    ' The running offset is added to every later button, so each gap pushes down
                    ' all the buttons after it.
                    ButtonTop(J) = CShort(J * Col + ((J - 1) * FullExtentButton.Height) + FullToolBarHt + 5)
                    ButtonLeft(J) = CShort(Col + 2)
                Next J
                Me.StormMap.Top = 2
                Me.StormMap.Left = Col + ButtonHt + Col
                Me.StormMap.Width = Me.StormMapTab.Width - Me.StormMap.Left - Col
                Me.StormMap.Height = Me.StormMapTab.Height - Col * 2
                Me.MapToolbarPanel.Left = Col
                Me.MapToolbarPanel.Top = Col
                Me.MapToolbarPanel.Height = Me.StormMapTab.Height - Col * 2
                Me.MapToolbarPanel.Width = ButtonHt
                Me.MapToolbarPanel.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink

            ' Horizontal layout with a 16-pixel gap per separator. Example: ButtonLeft(5) = 12+4H,
            ' SeparatorLeft(6) = 12+4H+H+8 = 20+5H, and ButtonLeft(6) = 12+5H+16+2 = 30+5H, so the
            ' separator sits about midway in the gap.
            Case ToolBarLocation.DockTop ' top

                For J = 1 To 25 ' change where separators appear
                    If SeparatorBeforeButton(J) Then
                        SeparatorCount = SeparatorCount + 1

                        FullToolBarHt = CShort(SeparatorDirectionHorizontal * Col * SeparatorCount)
                        SeparatorLeft(J) = CShort(ButtonLeft(J - 1) + FullExtentButton.Height + ((Col * SeparatorDirectionHorizontal) \ 2))
                        SeparatorTop(J) = SeparatorDirectionVertical
                    End If
                    ButtonLeft(J) = CShort(J * Col + ((J - 1) * FullExtentButton.Height) + FullToolBarHt + 2)
                    ButtonTop(J) = Col
                Next J
                Me.MapToolbarPanel.Left = Col
                Me.MapToolbarPanel.Top = Col
                Me.MapToolbarPanel.Width = Me.StormMapTab.Width - Col * 2 + 2
                Me.MapToolbarPanel.Height = ButtonHt
                Me.StormMap.Left = Col
                Me.StormMap.Top = Col + ButtonHt + Col
                Me.StormMap.Height = Me.StormMapTab.Height - Me.StormMap.Top - Col
                Me.StormMap.Width = Me.StormMapTab.Width - Col * 2

            ' Vertical layout like the left dock, but with 16-pixel gaps and the toolbar panel
            ' against the tab's right edge. The map width is reduced by the toolbar width and the
            ' margins.
            Case ToolBarLocation.DockRight ' right
                For J = 1 To 25
                    If SeparatorBeforeButton(J) Then
                        SeparatorCount = SeparatorCount + 1

                        FullToolBarHt = CShort(SeparatorDirectionHorizontal * Col * SeparatorCount)
                        SeparatorTop(J) = CShort(ButtonTop(J - 1) + FullExtentButton.Height + ((Col * SeparatorDirectionHorizontal) \ 2))
                        SeparatorLeft(J) = SeparatorDirectionVertical
                    End If
                    ButtonTop(J) = CShort(J * Col + ((J - 1) * FullExtentButton.Height) + FullToolBarHt)
                    ButtonLeft(J) = Col

                Next J
                Me.MapToolbarPanel.Left = Me.StormMapTab.Width - Col - ButtonHt
                Me.MapToolbarPanel.Top = Col
                Me.MapToolbarPanel.Height = Me.StormMapTab.Height - Col * 2
                Me.MapToolbarPanel.Width = ButtonHt
                Me.StormMap.Top = 2
                Me.StormMap.Left = Col
                Me.StormMap.Width = Me.StormMapTab.Width - Col - ButtonHt - Col * 2
                Me.StormMap.Height = Me.StormMapTab.Height - Col * 2

            Case ToolBarLocation.DockBottom ' bottom
                ' Resets the counters explicitly; the other cases rely on the zero defaults of the
                ' local variables.
                SeparatorCount = 0
                FullToolBarHt = 0
                For J = 1 To 25
                    If SeparatorBeforeButton(J) Then
                        SeparatorCount = SeparatorCount + 1
                        FullToolBarHt = CShort(SeparatorDirectionHorizontal * Col * SeparatorCount)
                        SeparatorLeft(J) = CShort(ButtonLeft(J - 1) + FullExtentButton.Height + ((Col * SeparatorDirectionHorizontal) \ 2))
                        SeparatorTop(J) = SeparatorDirectionVertical
                    End If
                    ButtonLeft(J) = CShort(J * Col + ((J - 1) * FullExtentButton.Height) + FullToolBarHt)
                    ButtonTop(J) = Col
                Next J

                Me.MapToolbarPanel.Height = ButtonHt
                Me.MapToolbarPanel.Left = Col
                Me.MapToolbarPanel.Top = Me.StormMapTab.Height - Col - ButtonHt
                Me.MapToolbarPanel.Width = Me.StormMapTab.Width - Col * 2
                Me.StormMap.Left = Col
                Me.StormMap.Top = Col
                ' The map's height leaves room for the toolbar plus three margins: above the map,
                ' between the map and the toolbar, and below the toolbar.
                Me.StormMap.Height = Me.StormMapTab.Height - ButtonHt - (Col * 3)
                Me.StormMap.Width = Me.StormMapTab.Width - (Col * 2)

        End Select

        Me.AreaSelectButton.Top = ButtonTop(1)
        Me.AreaSelectButton.Left = ButtonLeft(1)

        Me.PanButton.Top = ButtonTop(2)
        Me.PanButton.Left = ButtonLeft(2)

        Me.FullExtentButton.Top = ButtonTop(3)
        Me.FullExtentButton.Left = ButtonLeft(3)

        Me.ZoomInButton.Top = ButtonTop(4)
        Me.ZoomInButton.Left = ButtonLeft(4)

        Me.ZoomOutButton.Top = ButtonTop(5)
        Me.ZoomOutButton.Left = ButtonLeft(5)

        Me.TimeForwardButton.Top = ButtonTop(6)
        Me.TimeForwardButton.Left = ButtonLeft(6)

        Me.TimeBackButton.Top = ButtonTop(7)
        Me.TimeBackButton.Left = ButtonLeft(7)

        Me.AnimateButton.Top = ButtonTop(8)
        Me.AnimateButton.Left = ButtonLeft(8)

        Me.NextAdvisoryButton.Top = ButtonTop(9)
        Me.NextAdvisoryButton.Left = ButtonLeft(9)

        Me.PreviousAdvisoryButton.Top = ButtonTop(10)
        Me.PreviousAdvisoryButton.Left = ButtonLeft(10)

        Me.WindRingsButton.Top = ButtonTop(11)
        Me.WindRingsButton.Left = ButtonLeft(11)

        Me.WindSwathButton.Top = ButtonTop(12)
        Me.WindSwathButton.Left = ButtonLeft(12)

        Me.ErrorSwathButton.Top = ButtonTop(13)
        Me.ErrorSwathButton.Left = ButtonLeft(13)

        Me.LabelsButton.Top = ButtonTop(14)
        Me.LabelsButton.Left = ButtonLeft(14)

        Me.WarningsButton.Top = ButtonTop(15)
        Me.WarningsButton.Left = ButtonLeft(15)

        Me.ProbsButton.Top = ButtonTop(16)
        Me.ProbsButton.Left = ButtonLeft(16)

        Me.btnBack.Top = ButtonTop(17)
        Me.btnBack.Left = ButtonLeft(17)

        Me.btnForward.Top = ButtonTop(18)
        Me.btnForward.Left = ButtonLeft(18)

        Me.btnReset.Top = ButtonTop(19)
        Me.btnReset.Left = ButtonLeft(19)

        ' Resets the count so the loop below can map the nth separator slot to SeparatorPanel n.
        SeparatorCount = 0
        Dim longPanel As Short = 19
        Dim shortPanel As Short = 1
        ' Horizontal toolbars get separators that are 1 wide and 19 tall; vertical toolbars get 19
        ' wide and 1 tall.
        If HurrevacToolbarDockStyle = ToolBarLocation.DockBottom Or HurrevacToolbarDockStyle = ToolBarLocation.DockTop Then
            Me.SeparatorPanel1.Width = shortPanel
            Me.SeparatorPanel1.Height = longPanel

            Me.SeparatorPanel2.Width = shortPanel
            Me.SeparatorPanel2.Height = longPanel

            Me.SeparatorPanel3.Width = shortPanel
            Me.SeparatorPanel3.Height = longPanel

            Me.SeparatorPanel4.Width = shortPanel
            Me.SeparatorPanel4.Height = longPanel

            Me.SeparatorPanel5.Width = shortPanel
            Me.SeparatorPanel5.Height = longPanel

        Else
            Me.SeparatorPanel1.Width = longPanel
            Me.SeparatorPanel1.Height = shortPanel

            Me.SeparatorPanel2.Width = longPanel
            Me.SeparatorPanel2.Height = shortPanel

            Me.SeparatorPanel3.Width = longPanel
            Me.SeparatorPanel3.Height = shortPanel

            Me.SeparatorPanel4.Width = longPanel
            Me.SeparatorPanel4.Height = shortPanel

            Me.SeparatorPanel5.Width = longPanel
            Me.SeparatorPanel5.Height = shortPanel

        End If

        For J = 1 To 25
            If SeparatorBeforeButton(J) Then
                SeparatorCount = SeparatorCount + 1
                Select Case SeparatorCount
                    Case 1
                        Me.SeparatorPanel1.Top = SeparatorTop(J)
                        Me.SeparatorPanel1.Left = SeparatorLeft(J)
                    Case 2
                        Me.SeparatorPanel2.Top = SeparatorTop(J)
                        Me.SeparatorPanel2.Left = SeparatorLeft(J)
                    Case 3
                        Me.SeparatorPanel3.Top = SeparatorTop(J)
                        Me.SeparatorPanel3.Left = SeparatorLeft(J)

                    Case 4
                        Me.SeparatorPanel4.Top = SeparatorTop(J)
                        Me.SeparatorPanel4.Left = SeparatorLeft(J)

                    Case 5
                        Me.SeparatorPanel5.Top = SeparatorTop(J)
                        Me.SeparatorPanel5.Left = SeparatorLeft(J)

                End Select
            End If
        Next J
    End Sub

    ''' <summary>
    ''' The timer is stopped while one animation step runs and is restarted only when a selected
    ''' storm exists. If the archive view is displayed, its selection wins over the active one.
    ''' </summary>
    Private Sub AnimateTimer_Tick(sender As System.Object, e As System.EventArgs) Handles AnimateTimer.Tick
        AnimateTimer.Enabled = False
        Dim selSt As Storm
        If activeStorms.Display Then
            If activeStorms.HasSelectedStorm Then
                selSt = activeStorms.SelectedStorm
            End If
        End If
        If archiveStorms.Display Then
            If archiveStorms.HasSelectedStorm Then
                selSt = archiveStorms.SelectedStorm
            End If
        End If
        ' With no selected storm, animation stops and the map is finalized with False.
        If selSt Is Nothing Then
            AnimateTimer.Enabled = False
            FinalizeMap(False)
            Exit Sub
        Else
            _mapMaster.AnimateStorm(selSt, _mapSettings)
            StormMap.Refresh()
            AnimateTimer.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Counts each tick as one second toward the next poll. Disabling at entry and enabling at exit
    ''' times the next tick from the end of this one. When ExerciseWizardOn is set, the method
    ''' returns with the timer still disabled.
    ''' </summary>
    Private Sub MainTimer_Tick(sender As System.Object, e As System.EventArgs) Handles MainTimer.Tick
        MainTimer.Enabled = False

        If ExerciseWizardOn Then Exit Sub
        Dim lngMinutes As Long = CLng(0)
        Dim lngSeconds As Long = CLng(0)
        PollTimerStats.ElapsedTimeInSeconds += 1
        ' Example: PollIntervalInSeconds 900 and 800 elapsed leave 100, which splits into 1 minute
        ' and 40 seconds.
        PollTimerStats.TimeLeftUntilPollSeconds = PollTimerStats.PollIntervalInSeconds - PollTimerStats.ElapsedTimeInSeconds
        lngMinutes = PollTimerStats.TimeLeftUntilPollSeconds \ 60
        lngSeconds = PollTimerStats.TimeLeftUntilPollSeconds Mod 60

        If CurrentSetupSettings.AutoStatusCheck Then
            ' A poll runs when the countdown reaches zero or when the settings flag a change. The
            ' value stored here is recomputed from PollIntervalInSeconds on the next tick.
            If PollTimerStats.TimeLeftUntilPollSeconds < 1 OrElse CurrentSetupSettings.AutoStatusChanged Then
                lblStatusBar.Text = "Checking for updates"
                PollTimerStats.TimeLeftUntilPollSeconds = CurrentSetupSettings.DownLoadScheduleTime * 60
                PollTimerStats.ElapsedTimeInSeconds = 0
                GetStatusCheck()
                ' The startup wait cursor is cleared after the first status check, or on the first
                ' tick when auto checking is off.
                If ProgramLoadWaitCursorOn Then
                    ProgramLoadWaitCursorOn = False
                    WaitCursorOff()
                End If
                CurrentSetupSettings.AutoStatusChanged = False
            ElseIf PollTimerStats.TimeLeftUntilPollSeconds < 180 Then
                ' The countdown text appears only in the last 3 minutes. The plural "s" is added
                ' only above 1 second, so 1 and 0 both read "second".
                lblStatusBar.Text = "Next update check in " + lngMinutes.ToString("#0") + " minutes, " + lngSeconds.ToString("#0") & " second" & IIf(lngSeconds > 1, "s", String.Empty)
            End If
        Else
            If lblStatusBar.Text <> "Automatic Update Check is Off" Then lblStatusBar.Text = "Automatic Update Check is Off"
            If ProgramLoadWaitCursorOn Then
                ProgramLoadWaitCursorOn = False
                WaitCursorOff()
            End If
        End If

        If NewFilesBlinkerOn Then
            If PollTimerStats.TimeLeftUntilPollSeconds > 180 Then
                ' Floating and integer division agree only for even counts, so the refresh button
                ' turns red on even seconds (when NewFilesBlinkerIsRed) and clear on odd seconds,
                ' blinking once per second.
                If PollTimerStats.ElapsedTimeInSeconds / 2 = PollTimerStats.ElapsedTimeInSeconds \ 2 Then
                    If NewFilesBlinkerIsRed Then
                        Me.toolStripMapRefresh.BackColor = Color.Red
                    Else
                        Me.toolStripMapRefresh.BackColor = Color.Transparent
                    End If
                Else
                    Me.toolStripMapRefresh.BackColor = Color.Transparent
                End If
            Else
                ' Blinking ends for good once the next poll is 3 minutes or less away.
                NewFilesBlinkerOn = False
                Me.toolStripMapRefresh.BackColor = Color.Transparent
            End If
        Else
            Me.toolStripMapRefresh.BackColor = Color.Transparent
        End If

        MainTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' FilType "mar" or "pub" chooses the remote and local file pair under the AdvyText path. Any
    ''' other value leaves both paths empty.
    ''' </summary>
    Sub GetAdvisoryTextFromWeb(ByVal FilType As String)
        ' This is a general download that will work with both LocalRetrieveMARFilSpec and LocalRetrievePUBFilSpec
        Dim RemoteFilSpec, LocalFil, CheckLocalForMarFil, STR(), AllLocalFilContents As String
        Dim GetWebFileResult, FileNotFound As Boolean
        RemoteFilSpec = ""
        LocalFil = ""
        CheckLocalForMarFil = ""
        If FilType = "mar" Then
            RemoteFilSpec = PrimaryWebSiteURL + "/AdvyText/" + RemoteRetrieveMARFilSpec
            LocalFil = LocalRetrieveMARFilSpec
        End If
        If FilType = "pub" Then
            RemoteFilSpec = PrimaryWebSiteURL + "/AdvyText/" + RemoteRetrievePUBFilSpec
            LocalFil = LocalRetrievePUBFilSpec
        End If
        Call mod_WebAndFiles.GetWebFile(RemoteFilSpec, LocalFil, GetWebFileResult)
        AllLocalFilContents = ""
        ' With no answer from the server GetWebFile leaves no file, which gives the not-downloaded message.
        If GetWebFileResult OrElse Dir(LocalFil) = "" Then
            ' look for the output file, and read its contents
            CheckLocalForMarFil = Dir(LocalFil)
            If CheckLocalForMarFil = "" Then
                AdvisoryTextBox.Text = CRLF(1) + "The Advisory Text for " + SelectedStorm.StormName + " Advisory " + SelectedStorm.AdvisoryNumber + " was not downloaded." + CRLF(1) + "Either it was not found on the Hurrevac.com Website, or there was a problem in downloading." + CRLF(1) + "Please ensure that your computer is connected to the internet."
            Else
                AdvisoryTextBox.LoadFile(LocalFil, RichTextBoxStreamType.PlainText)
                AdvisoryTextFile = LocalFil
                ' Only the first line is read, on file channel 1, to look for the server's
                ' error-page marker. FileClose with no arguments closes every file opened with
                ' FileOpen.
                FileOpen(1, LocalFil, OpenMode.Input)
                If Not EOF(1) Then AllLocalFilContents = LineInput(1)
                FileClose()
                If InStr(AllLocalFilContents, "DOCTYPE") > 0 Then ' its the error file we put on the web server
                    FileNotFound = True
                End If
            End If
            ' The retrieve button is re-enabled only when the server returned its error page.
            If FileNotFound Then
                AdvisoryTextBox.Text = CRLF(1) + "The Advisory Text for " + SelectedStorm.StormName + " Advisory " + SelectedStorm.AdvisoryNumber + " was not found on the Hurrevac Server." + CRLF(1) + "If this is a current storm you can try again later with Update Now button."
                RetrieveTextButton.Enabled = True
                ' Clearing AdvisoryTextFile drops the reference to the error page that LoadFile
                ' displayed just above.
                AdvisoryTextFile = ""
            End If
        End If
    End Sub
End Class
