' Handles the main form's toolbar buttons and the check events of the active-storm tree, turning
' each click into changes of shared display flags and then redrawing through FinalizeMap. The time
' buttons step the forecast hour of the selected advisory, in the active or the archive storm set
' depending on which is displayed, and copy the result into FcstHour and EllipseHr. The layer
' buttons toggle flags in _mapMaster.MapDisplaySettings, and a right click cycles through
' sub-modes. The tree handler picks its action from the node text, loading data before a layer is
' shown and removing the layer when it is hidden. Nodes that match no layer are compared against
' active storm names. The handler returns at once while SettingMenuValues is set, and calls
' SetMenuValues when it finishes.
Option Explicit On

Imports System.IO
Imports System.Math
Imports System.Windows.Forms.DataVisualization.Charting
Imports Syncfusion.Windows.Forms.Tools

Imports MapSuiteCore.Web
Imports MapSuiteCore.Geometries
Imports MapSuiteCore.Prj
Imports MapSuiteCore.WebStyle
Imports MapSuiteCore.Layers
Imports MapSuiteCore.Styles
Imports MapSuiteCore.Overlays
Imports MapSuiteCore.Exceptions
Imports ThinkGeo.MapSuite.DesktopEdition


Partial Public Class Ellaza
    Inherits HurrevacBaseForm

#Region "variables"

#End Region


    Private Sub RetrieveTextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RetrieveTextButton.Click

        ' The product code depends on the text colour of rdoForecast. A black ForeColor gives
        ' "pub" and any other colour gives "mar", so the radio's colour stands in for its
        ' selection state.
        Dim product As String = ""
        If rdoForecast.ForeColor = Color.Black Then
            product = "pub"
        Else
            product = "mar"
        End If

        GetAdvisoryTextFromWeb(product)

    End Sub

    Private Sub SetupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetupButton.Click

        ' The main timer stays off while the modal setup dialog is open. Afterwards it is turned
        ' back on only if AutoStatusCheck is set, so it can stay off after setup closes.
        MainTimer.Enabled = False
        Dim setup As New SetupForm
        setup.ShowDialog()
        setup.Dispose()
        ' The poll counters restart from the new schedule, which is given in minutes. For example,
        ' a DownLoadScheduleTime of 15 gives 900 seconds for both the time left and the interval.
        PollTimerStats.ElapsedTimeInSeconds = 0
        PollTimerStats.TimeLeftUntilPollSeconds = CurrentSetupSettings.DownLoadScheduleTime * 60
        PollTimerStats.PollIntervalInSeconds = CurrentSetupSettings.DownLoadScheduleTime * 60
        MainTimer.Enabled = CurrentSetupSettings.AutoStatusCheck

    End Sub

#Region "toolstrip buttons"

    ''' <summary>
    ''' Any running animation is stopped first so that the manual step stands. A right click steps
    ''' back six hours and any other button steps back one. At hour 0 it beeps and returns without
    ''' redrawing.
    ''' </summary>
    Private Sub TimeBackButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TimeBackButton.MouseDown

        If AnimateTimer.Enabled = True Then
            AnimateTimer.Enabled = False
        End If

        ' Display on the active set decides whether the active or the archive storm's advisory is
        ' stepped. Both branches do the same thing on their own set.
        If activeStorms.Display Then
            If activeStorms.SelectedStorm.SelectedAdvisory.CurrentHour = 0 Then
                Beep()
                Exit Sub
            Else
                ' IIf returns an Object, so the step of -6 or -1 is passed through late binding.
                ' The hour-0 check above is the only bound tested here.
                activeStorms.SelectedStorm.SelectedAdvisory.SelectPreviousHour(IIf(e.Button = Windows.Forms.MouseButtons.Right, -6, -1))
                FcstHour = activeStorms.SelectedStorm.SelectedAdvisory.CurrentHour
            End If
        Else
            If archiveStorms.SelectedStorm.SelectedAdvisory.CurrentHour = 0 Then
                Beep()
                Exit Sub
            Else
                archiveStorms.SelectedStorm.SelectedAdvisory.SelectPreviousHour(IIf(e.Button = Windows.Forms.MouseButtons.Right, -6, -1))
                FcstHour = archiveStorms.SelectedStorm.SelectedAdvisory.CurrentHour
            End If
        End If

        ' The error-ellipse hour follows the forecast hour. The map is then redrawn with False, as
        ' for every layer change in this file; only the zoom buttons pass True.
        EllipseHr = FcstHour
        FinalizeMap(False)

    End Sub

    Private Sub TimeForwardButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TimeForwardButton.MouseDown

        If AnimateTimer.Enabled = True Then
            AnimateTimer.Enabled = False
        End If

        If activeStorms.Display Then
            ' The forward step is +6 on a right click and +1 otherwise. Unlike the back button, no
            ' beep or bound check is done before stepping.
            activeStorms.SelectedStorm.SelectedAdvisory.SelectNextHour(IIf(e.Button = Windows.Forms.MouseButtons.Right, 6, 1))
            FcstHour = activeStorms.SelectedStorm.SelectedAdvisory.CurrentHour
        Else
            archiveStorms.SelectedStorm.SelectedAdvisory.SelectNextHour(IIf(e.Button = Windows.Forms.MouseButtons.Right, 6, 1))
            FcstHour = archiveStorms.SelectedStorm.SelectedAdvisory.CurrentHour
        End If

        EllipseHr = FcstHour
        FinalizeMap(False)

    End Sub

    Private Sub ToolStripLogButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LogForm.ShowDialog()
    End Sub


    ''' <summary>
    ''' Both version buttons open the same InfoForm2 dialog modally.
    ''' </summary>
    Private Sub VersionOKToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersionOKToolStripButton.Click
        InfoForm2.ShowDialog()

    End Sub

    Private Sub VersionToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersionToolStripButton.Click
        InfoForm2.ShowDialog()

    End Sub

    Private Sub WarningsButton_MouseDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WarningsButton.MouseDown

        ' A right click cycles the lines/flags mode: lines only goes to flags only, flags only
        ' goes to both, and both goes to lines only. Neither shown also goes to lines only. After
        ' cycling, warnings are always switched on.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Select Case True runs the first Case whose expression is True. The four cases cover
            ' every combination of the two flags, so exactly one branch runs.
            Select Case True

                Case _mapMaster.MapDisplaySettings.DisplayWatchesWarningsLines = True And _
                    _mapMaster.MapDisplaySettings.DisplayWatchesWarningsFlags = False
                    _mapMaster.MapDisplaySettings.DisplayWatchesWarningsLines = False
                    _mapMaster.MapDisplaySettings.DisplayWatchesWarningsFlags = True

                Case _mapMaster.MapDisplaySettings.DisplayWatchesWarningsLines = False And _
                    _mapMaster.MapDisplaySettings.DisplayWatchesWarningsFlags = True
                    _mapMaster.MapDisplaySettings.DisplayWatchesWarningsLines = True
                    _mapMaster.MapDisplaySettings.DisplayWatchesWarningsFlags = True

                Case _mapMaster.MapDisplaySettings.DisplayWatchesWarningsLines = True And _
                    _mapMaster.MapDisplaySettings.DisplayWatchesWarningsFlags = True
                    _mapMaster.MapDisplaySettings.DisplayWatchesWarningsLines = True
                    _mapMaster.MapDisplaySettings.DisplayWatchesWarningsFlags = False

                Case _mapMaster.MapDisplaySettings.DisplayWatchesWarningsLines = False And _
                    _mapMaster.MapDisplaySettings.DisplayWatchesWarningsFlags = False
                    _mapMaster.MapDisplaySettings.DisplayWatchesWarningsLines = True
                    _mapMaster.MapDisplaySettings.DisplayWatchesWarningsFlags = False

            End Select

            _mapMaster.MapDisplaySettings.DisplayWatchesWarnings = True

        Else
            ' A left or middle click only toggles whether warnings are shown. The lines/flags mode
            ' is kept for the next time they are on.
            _mapMaster.MapDisplaySettings.DisplayWatchesWarnings = Not (_mapMaster.MapDisplaySettings.DisplayWatchesWarnings)

        End If

        FinalizeMap(False)

    End Sub

    Private Sub WindRingsButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WindRingsButton.MouseDown
        ' A right click cycles the rings. Rings on and full switch to borders only, and rings on
        ' with borders only switch back to full. Rings off switch on with borders only. Rings off
        ' with borders only set matches no case, so a right click leaves it unchanged.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Select Case True
                Case _mapMaster.MapDisplaySettings.DisplayWindRings = True And _
                   _mapMaster.MapDisplaySettings.DisplayWindRingBoardersOnly = False
                    _mapMaster.MapDisplaySettings.DisplayWindRingBoardersOnly = True
                Case _mapMaster.MapDisplaySettings.DisplayWindRings = True And _
                    _mapMaster.MapDisplaySettings.DisplayWindRingBoardersOnly = True

                    _mapMaster.MapDisplaySettings.DisplayWindRingBoardersOnly = False
                Case _mapMaster.MapDisplaySettings.DisplayWindRings = False And _
                   _mapMaster.MapDisplaySettings.DisplayWindRingBoardersOnly = False

                    _mapMaster.MapDisplaySettings.DisplayWindRingBoardersOnly = True
                    _mapMaster.MapDisplaySettings.DisplayWindRings = True
            End Select
        Else
            ' A left or middle click toggles the rings and keeps the border-only setting.
            _mapMaster.MapDisplaySettings.DisplayWindRings = Not (_mapMaster.MapDisplaySettings.DisplayWindRings)
        End If

        FinalizeMap(False)
    End Sub

    Private Sub WindSwathButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WindSwathButton.MouseDown
        ' The wind swath and the error cone are exclusive. Turning the swath on clears every error
        ' ellipse and error swath wanted item and hides the cone. Turning the swath off clears
        ' only the swath and its legend, and does not bring the cone back.
        If Not _mapMaster.MapDisplaySettings.DisplayWindSwath Then
            AnalyzedStorm_WantedItems.WindSwath = True
            AnalyzedStorm_WantedItems.ErrorEllipse = False
            AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
            AnalyzedStorm_WantedItems.ErrorSwathEXT = False
            AnalyzedStorm_WantedItems.ErrorSwathPlus34 = False
            AnalyzedStorm_WantedItems.ErrorSwath = False
            LabelsWanted.WindSwathLegend = True
            _mapMaster.MapDisplaySettings.DisplayWindSwath = True
            _mapMaster.MapDisplaySettings.DisplayErrorCone = False
        Else
            AnalyzedStorm_WantedItems.WindSwath = False
            LabelsWanted.WindSwathLegend = False
            _mapMaster.MapDisplaySettings.DisplayWindSwath = False

        End If
        FinalizeMap(False)
    End Sub

    Private Sub ZoomInButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ZoomInButton.MouseDown
        ' A left click zooms in by 20 and any other button by 40. The redraw passes True, unlike
        ' the layer toggles.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            StormMap.ZoomIn(20)
        Else
            StormMap.ZoomIn(40)

        End If

        FinalizeMap(True)


    End Sub

    Private Sub ZoomOutButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ZoomOutButton.MouseDown
        ' The zoom-out steps mirror zoom in: 20 for a left click and 40 for any other button.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            StormMap.ZoomOut(20)
        Else
            StormMap.ZoomOut(40)
        End If
        FinalizeMap(True)
    End Sub

#End Region

    Private Sub ActiveTreeView_AfterCheck(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Tools.TreeNodeAdvEventArgs) Handles ActiveTreeView.AfterCheck

        ' While SettingMenuValues is set, the check event is ignored entirely, so the menu and
        ' tree state set by code cause no reloads.
        If SettingMenuValues Then Exit Sub

        Dim t As Short = 0
        Dim sC As Storm

        ' Any check event that passes the guard marks the plot as being for active storms,
        ' whatever node was clicked.
        PlotIsForActives = True

        If e.Node.Checked Then
            ActiveTreeView.SelectedNode = e.Node
        End If

        Dim itemChecked As Boolean = False

        ' Events with an Unknown action skip both the layer dispatch and the storm matching below.
        ' They still reach SetMenuValues and WaitCursorOff at the end.
        If e.Action <> TreeViewAdvAction.Unknown Then
            itemChecked = True

            ' The match is on the exact node text. The Rain, Day, River Gages, Flood Outlook and
            ' Tide Gages cases end with Exit Sub, which skips the storm matching, the history
            ' reset, SetMenuValues and WaitCursorOff. The tide option and wind probability cases
            ' fall through to them.
            Select Case e.Node.Text

                Case "Rain"
                    If e.Node.Checked Then
                        ' Rain data is fetched before the day is chosen. The day comes from
                        ' whichever child node is optioned, so if no child is optioned the
                        ' previous CurrentDisplayDay stays.
                        _rain.GetQPFData()

                        _mapMaster.MapDisplaySettings.DisplayRain = True

                        For Each childNode As TreeNodeAdv In e.Node.Nodes
                            If childNode.Optioned = True Then
                                Select Case childNode.Text.Trim.ToLower
                                    Case "day 1"
                                        _rain.CurrentDisplayDay = NHCProduct.RainDay.Day_1
                                    Case "day 2"
                                        _rain.CurrentDisplayDay = NHCProduct.RainDay.Day_2
                                    Case "day 3"
                                        _rain.CurrentDisplayDay = NHCProduct.RainDay.Day_3
                                End Select
                            End If
                        Next

                        ' ActiveQPFDayChosen mirrors the chosen day while rain is on. It is reset
                        ' to 0 when rain is unchecked.
                        ActiveQPFDayChosen = _rain.CurrentDisplayDay

                        LabelsWanted.QPFLegend = True
                    Else
                        ActiveQPFDayChosen = 0

                        LabelsWanted.QPFLegend = False

                        _mapMaster.MapDisplaySettings.DisplayRain = False
                        ' Hiding rain removes its map layer as well as clearing the flag, so the
                        ' next FinalizeMap draws none.
                        _mapMaster.RemoveLayer(mapDraw_ThinkGeoV6.LayerType.Rain)

                    End If

                    _mapMaster.MapDisplaySettings.DisplayRain = e.Node.Checked
                    FinalizeMap(False)
                    Exit Sub

                Case "Day 1"

                    ' A day option acts only when it is the selected option and the Rain parent is
                    ' checked. Otherwise it only hides the legend. The three day cases differ only
                    ' in the day set.
                    If e.Node.Optioned = True AndAlso e.Node.Parent.Checked = True Then
                        _rain.CurrentDisplayDay = NHCProduct.RainDay.Day_1

                        ' The OtherWantedItems day flags are kept one-hot, and ActiveQPFDayChosen
                        ' takes the plain number 1, 2 or 3.
                        OtherWantedItems.RainDay1 = True
                        OtherWantedItems.RainDay2 = False
                        OtherWantedItems.RainDay3 = False
                        ActiveQPFDayChosen = 1

                        LabelsWanted.QPFLegend = True

                        _mapMaster.MapDisplaySettings.DisplayRain = True

                    Else
                        LabelsWanted.QPFLegend = False

                    End If
                    FinalizeMap(False)
                    Exit Sub

                Case "Day 2"

                    If e.Node.Optioned = True AndAlso e.Node.Parent.Checked = True Then
                        _rain.CurrentDisplayDay = NHCProduct.RainDay.Day_2

                        OtherWantedItems.RainDay1 = False
                        OtherWantedItems.RainDay2 = True
                        OtherWantedItems.RainDay3 = False
                        ActiveQPFDayChosen = 2

                        LabelsWanted.QPFLegend = True

                        _mapMaster.MapDisplaySettings.DisplayRain = True

                    Else
                        LabelsWanted.QPFLegend = False

                    End If
                    FinalizeMap(False)
                    Exit Sub

                Case "Day 3"

                    If e.Node.Optioned = True AndAlso e.Node.Parent.Checked = True Then
                        _rain.CurrentDisplayDay = NHCProduct.RainDay.Day_3

                        OtherWantedItems.RainDay1 = False
                        OtherWantedItems.RainDay2 = False
                        OtherWantedItems.RainDay3 = True
                        ActiveQPFDayChosen = 3

                        LabelsWanted.QPFLegend = True

                        _mapMaster.MapDisplaySettings.DisplayRain = True

                    Else
                        LabelsWanted.QPFLegend = False

                    End If
                    FinalizeMap(False)
                    Exit Sub

                Case "River Gages"
                    ' GagesOn always follows the check state. The latest gage data is fetched
                    ' every time the node is checked.
                    _riverGages.GagesOn = e.Node.Checked

                    If e.Node.Checked = True Then
                        _riverGages.GetLatestRiverGageData()

                        ActiveTreeView.SelectedNode = e.Node
                        ' RiverGagesOn acts as a toggle. Checking the node while RiverGagesOn is
                        ' already True turns the gage display off instead of on.
                        If Not RiverGagesOn Then
                            ' The gage data is read only when a gage config is present. Showing
                            ' river gages also turns DALMELIATideGagesOn off.
                            If HaveRiverGageConfig Then GetRiverGageData(String.Empty)
                            RiverGagesOn = True
                            If DALMELIATideGagesOn Then DALMELIATideGagesOn = False
                            _mapMaster.MapDisplaySettings.DisplayRiverGages = True

                        Else
                            RiverGagesOn = False
                            _mapMaster.MapDisplaySettings.DisplayRiverGages = False
                        End If

                    Else
                        RiverGagesOn = False
                        _mapMaster.MapDisplaySettings.DisplayRiverGages = False
                        _mapMaster.RemoveLayer(mapDraw_ThinkGeoV6.LayerType.RiverGages)

                    End If
                    FinalizeMap(False)
                    Exit Sub

                Case "Flood Outlook"
                    ' DisplayFloods follows the check state first. The FloodOutlookOn toggle below
                    ' then decides whether the outlook and its legend are shown, in the same
                    ' pattern as the river gages.
                    _mapMaster.MapDisplaySettings.DisplayFloods = e.Node.Checked

                    If e.Node.Checked = True Then
                        _flood.GetFloodData()
                        If Not FloodOutlookOn Then
                            ' GetFloodOutlook runs only on the off-to-on change of FloodOutlookOn,
                            ' and that change also turns DALMELIATideGagesOn off.
                            GetFloodOutlook()
                            FloodOutlookOn = True
                            LabelsWanted.FloodOutlookLegend = True
                            If DALMELIATideGagesOn Then DALMELIATideGagesOn = False
                        Else
                            FloodOutlookOn = False
                            LabelsWanted.FloodOutlookLegend = False

                        End If
                    Else
                        FloodOutlookOn = False
                        LabelsWanted.FloodOutlookLegend = False
                        _mapMaster.RemoveLayer(mapDraw_ThinkGeoV6.LayerType.Floods)
                    End If
                    FinalizeMap(False)
                    Exit Sub

                Case "Tide Gages"
                    If e.Node.Checked Then
                        ' Checking tides turns RiverGagesOn off. Which data loads then depends on
                        ' TidesWanted, which is set by the Current Tides and Old Tides options.
                        RiverGagesOn = False
                        Select Case TidesWanted
                            Case TideGagesWanted.CurrentGages
                                ' Both loaded flags are cleared so that current gages always
                                ' reload. Locations load first with GetFullDALMELIATideConfig False,
                                ' then the full data loads with it True.
                                DALMELIATideLocsLoaded = False
                                DALMELIATidesLoaded = False

                                If Not DALMELIATideLocsLoaded Then
                                    GetFullDALMELIATideConfig = False
                                    GetDALMELIATidesConfig()
                                End If

                                If Not DALMELIATidesLoaded Then
                                    GetFullDALMELIATideConfig = True
                                    GetDALMELIATidesConfig()
                                End If

                                DALMELIATideGagesOn = True
                                ActiveTreeView.SelectedNode = e.Node
                                _mapMaster.MapDisplaySettings.DisplayTides = True
                            Case TideGagesWanted.OldGages
                                ' Old gages reuse locations that are already loaded.
                                ' LoadOldDALMELIATideFile must be set before the full load, so that
                                ' the load reads the old file.
                                If Not DALMELIATideLocsLoaded Then
                                    GetFullDALMELIATideConfig = False
                                    GetDALMELIATidesConfig()
                                End If

                                LoadOldDALMELIATideFile = True


                                GetFullDALMELIATideConfig = True
                                DALMELIATidesLoaded = False
                                GetDALMELIATidesConfig()
                                DALMELIATideGagesOn = True
                                _mapMaster.MapDisplaySettings.DisplayTides = True
                        End Select

                    Else
                        DALMELIATideGagesOn = False
                        ' Unchecking tides closes the gage window if it is open and removes the
                        ' Tides layer.
                        If TideGageForm.Visible Then TideGageForm.Close()

                        _mapMaster.MapDisplaySettings.DisplayTides = False
                        _mapMaster.RemoveLayer(mapDraw_ThinkGeoV6.LayerType.Tides)

                    End If
                    FinalizeMap(False)
                    Exit Sub


                Case "Current Tides"

                    ' This case acts only when the option becomes selected. It clears the loaded
                    ' flag and the old-file flag, then unchecks and selects the Tide Gages parent,
                    ' so the tides load again in the new mode the next time the parent is checked.
                    If e.Node.Optioned Then
                        TidesWanted = TideGagesWanted.CurrentGages
                        DALMELIATidesLoaded = False
                        LoadOldDALMELIATideFile = False
                        If e.Node.Parent.Checked Then e.Node.Parent.Checked = False
                        ActiveTreeView.SelectedNode = e.Node.Parent

                    Else
                        ' Deselecting an option returns here, before the storm matching and the
                        ' menu refresh.
                        Exit Sub
                    End If
                Case "Old Tides"
                    If e.Node.Optioned Then
                        ' Old Tides sets the mode and clears only the loaded flag. The parent is
                        ' unchecked in the same way as for Current Tides.
                        TidesWanted = TideGagesWanted.OldGages
                        ' LoadOldDALMELIATideFile is left set here and is cleared only when Current
                        ' Tides is chosen.
                        DALMELIATidesLoaded = False
                        If e.Node.Parent.Checked Then e.Node.Parent.Checked = False

                        ActiveTreeView.SelectedNode = e.Node.Parent
                    Else
                        Exit Sub
                    End If

                Case "Wind Probabilities"
                    ' The wait cursor is set directly on the form here, separate from the
                    ' WaitCursorOn call used for storm matching below.
                    Me.Cursor = Cursors.WaitCursor
                    _mapMaster.MapDisplaySettings.DisplayWindProbabilities = e.Node.Checked
                    If e.Node.Checked Then
                        ' The download is tried first. The zip is unpacked and its date recorded
                        ' only when the download succeeds; otherwise the files already present are
                        ' used.
                        If DownLoadLatestWindProbFile() Then
                            UnzipThisFile(Folders.WindProbabilitiesDirectory & "\LatestWindProbs.zip", Folders.WindProbabilitiesDirectory)
                            RecordWindProbsDate()
                        End If

                        archiveWindProbs = False
                        ' Directory.GetFiles throws if the "latest" folder does not exist. The
                        ' sort is ordinal, so the last entry is the greatest name.
                        Dim files As String() = Directory.GetFiles(Folders.WindProbabilitiesDirectory & "\latest")
                        Array.Sort(files)
                        ' windProbsDir is taken from the newest issue in "latest" (the names sort by
                        ' issue time), with its last four characters removed (for example "a.zip"
                        ' gives "a"). With no file, the previous value stays.
                        If files.Length > 0 Then
                            windProbsDir = files.Last.Replace("/", "\").Substring(0, files.Last.Length - 4)
                        End If
                        ' Clearing the archived location and archiveWindProbs makes the map use
                        ' the active probabilities rather than an archived set.
                        _basicItemsStorm.ArchivedWindProbsLocation = String.Empty
                        ' The threshold comes from the optioned child's text. Each known text sets
                        ' the wind strength and redraws; any other text leaves the selection as it
                        ' was and draws nothing.
                        Select Case e.Node.OptionedChild.Text.ToLower
                            Case "34 kt / 39 mph"
                                activeStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.TropicalStorm
                                FinalizeMap(False)

                            Case "50 kt / 58 mph"
                                activeStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.StrongTropicalStorm
                                FinalizeMap(False)

                            Case "64 kt / 74 mph"
                                activeStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.Hurricane
                                FinalizeMap(False)

                        End Select
                    Else
                        ' Unchecking removes the wind probability layer. DisplayWindProbabilities
                        ' was already set False above.
                        _mapMaster.RemoveLayer(mapDraw_ThinkGeoV6.LayerType.WindProbs)
                        FinalizeMap(False)

                    End If

                Case "34 kt / 39 mph"
                    ' The threshold is stored even while the parent is unchecked, so it applies
                    ' the next time wind probabilities are shown. The map is redrawn only when the
                    ' parent is checked and this option is selected.
                    _basicItemsStorm.ArchivedWindProbsLocation = String.Empty
                    activeStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.TropicalStorm
                    If e.Node.Parent.Checked Then
                        archiveWindProbs = False
                        If e.Node.Optioned Then
                            FinalizeMap(False)
                        End If
                    End If

                Case "50 kt / 58 mph"
                    ' This case works the same as the 34 kt case, with the strong tropical storm
                    ' strength.
                    _basicItemsStorm.ArchivedWindProbsLocation = String.Empty
                    activeStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.StrongTropicalStorm
                    If e.Node.Parent.Checked Then
                        archiveWindProbs = False
                        If e.Node.Optioned Then
                            FinalizeMap(False)
                        End If
                    End If
                Case "64 kt / 74 mph"
                    ' This case works the same as the 34 kt case, with the hurricane strength.
                    _basicItemsStorm.ArchivedWindProbsLocation = String.Empty
                    activeStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.Hurricane
                    If e.Node.Parent.Checked Then
                        archiveWindProbs = False
                        If e.Node.Optioned Then
                            FinalizeMap(False)
                        End If
                    End If
                Case Else
                    ' Unmatched text clears itemChecked, so only a storm-name match below can set
                    ' it again.
                    itemChecked = False

            End Select
        End If

        If e.Action <> TreeViewAdvAction.Unknown Then 'Don't get rid of this or menu state changes get picked up as user clicks

            Dim tempText As String = LCase(e.Node.Text)
            WaitCursorOn()
            ' StormStats is read from index 1 to NumberActiveStorms. The first storm whose
            ' lowercase name is found anywhere in the lowercase node text wins; for example, the
            ' text "hurricane ana" matches the name "Ana".
            For t = 1 To NumberActiveStorms
                If InStr(tempText, LCase(StormStats(t).StormName)) > 0 Then
                    StormStats(t).StormSelected = e.Node.Checked
                    ' The Storm object is looked up by the node's Tag, not by the index t. The tag
                    ' and the matched name must refer to the same storm.
                    sC = activeStorms.Item(e.Node.Tag)
                    sC.Checked = e.Node.Checked
                    sC.Display = e.Node.Checked
                    itemChecked = True
                    FinalizeMap(False)
                    Exit For
                End If
            Next t

            ' itemChecked is True after a storm match or after a tide option or wind probability
            ' case. In that case the default history record is cleared to -1, the user default
            ' flag is dropped, the wanted items are rebuilt from new, and the map control is
            ' refreshed.
            If itemChecked Then
                MapHistory.DefaultRecord = -1
                _userSetDefault = False

                _wantedItems = New ItemsDisplayed

                StormMap.Refresh()

            End If

        End If

        ' The menus are resynced with the tree and the wait cursor is cleared. The Exit Sub paths
        ' above skip both steps.
        SetMenuValues()
        WaitCursorOff()

    End Sub

End Class
