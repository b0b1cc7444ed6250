' Event handlers for the storm map form's pop-up menu and toolbar buttons. They move storm labels,
' step through advisories and forecast hours, toggle error ellipse, cone and label layers, manage
' wind tags, navigate map extent history, trigger downloads, and export grid reports to Excel.
' Almost all of them read and write the shared state held in A_PublicSubs: the active and archive
' storm collections, their Display flags, the wanted-item flags and the current record index. Each
' handler then redraws through DoAnalysisPlot, FinalizeMap or StormMap.Refresh. Wherever both
' collections are checked, handlers act on whichever has Display set, and sometimes on both.
Imports Syncfusion.Windows.Forms
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

#Region "Private Variables and better Constants"

#End Region

    ''' <summary>
    ''' Picks the past or forecast label whose original position is closest to the last mouse-down
    ''' map position, and records that position as the label's new location. MovingStormLabelsOn
    ''' stays True while the search and redraw run. It is cleared on both the early exit and the
    ''' normal path.
    ''' </summary>
    Private Sub MoveStormLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveStormLabel.Click
        ' This occurs logically AFTER the mousedown that sets the LastClickedMapPosition

        'Start loop to find the nearest label during the move
        A_PublicSubs.MovingStormLabelsOn = True

        ' These stay 0 if no label is closer than the starting distance. That only happens when a
        ' list is empty, and the tie test below then exits before either index is used.
        Dim index_LastClickedPastLabel As Int16
        Dim index_LastClickedFcstLable As Int16
        Dim ii As Int16

        Dim LastClickedLatAbs As Single
        Dim LastClickedLonAbs As Single
        Dim ClickedPastLabelDifference As Single
        Dim ClickedFcstLabelDifference As Single

        LastClickedLatAbs = A_PublicSubs.LastClickedMapPosition.Lat
        LastClickedLonAbs = A_PublicSubs.LastClickedMapPosition.Lon

        ' The sentinel exceeds any possible distance in degrees: at most sqrt(180^2 + 360^2),
        ' about 402. The first label checked therefore always replaces it.
        ClickedPastLabelDifference = 10000
        ClickedFcstLabelDifference = 10000

        'First check the nearest label of the past label

        For ii = 1 To A_PublicSubs.NumberPastLabels
            ' Plain Euclidean distance in degrees, with no scaling for longitude. For example, a
            ' click at (25, -80) and a label at (26, -82) gives sqrt(1 + 4) ≈ 2.236. Labels are
            ' indexed from 1 to NumberPastLabels, and a strictly smaller distance is needed to
            ' win, so the first of equally near labels is kept.
            If Math.Sqrt(Math.Abs(LastClickedLatAbs - A_PublicSubs.PastLabelData(ii).OriginalLocation.Lat) ^ 2 + Math.Abs(LastClickedLonAbs - A_PublicSubs.PastLabelData(ii).OriginalLocation.Lon) ^ 2) < ClickedPastLabelDifference Then
                ClickedPastLabelDifference = Math.Abs(LastClickedLatAbs - A_PublicSubs.PastLabelData(ii).OriginalLocation.Lat) ^ 2 + Math.Abs(LastClickedLonAbs - A_PublicSubs.PastLabelData(ii).OriginalLocation.Lon) ^ 2
                ClickedPastLabelDifference = Math.Sqrt(ClickedPastLabelDifference)
                index_LastClickedPastLabel = ii
            End If
        Next

        'Then check the nearest label of the forecast label
        For ii = 1 To A_PublicSubs.NumberFcstLabels
            ' Same nearest-label search over the forecast labels, indexed from 1 to
            ' NumberFcstLabels.
            If Math.Sqrt(Math.Abs(LastClickedLatAbs - A_PublicSubs.FcstLabelData(ii).OriginalLocation.Lat) ^ 2 + Math.Abs(LastClickedLonAbs - A_PublicSubs.FcstLabelData(ii).OriginalLocation.Lon) ^ 2) < ClickedFcstLabelDifference Then
                ClickedFcstLabelDifference = Math.Abs(LastClickedLatAbs - A_PublicSubs.FcstLabelData(ii).OriginalLocation.Lat) ^ 2 + Math.Abs(LastClickedLonAbs - A_PublicSubs.FcstLabelData(ii).OriginalLocation.Lon) ^ 2
                ClickedFcstLabelDifference = Math.Sqrt(ClickedFcstLabelDifference)
                index_LastClickedFcstLable = ii
            End If
        Next

        'Compare which is the nearest from past labels and forecast labels
        If ClickedPastLabelDifference = ClickedFcstLabelDifference Then
            ' An exact tie between the nearest past and forecast distances moves nothing. This
            ' includes the case where both lists are empty and both distances are still 10000.
            A_PublicSubs.MovingStormLabelsOn = False
            Exit Sub
        ElseIf ClickedPastLabelDifference < ClickedFcstLabelDifference Then
            ' OriginalLocation is left untouched and only MovedToLocation changes. Later searches
            ' therefore still measure from where the label was first placed, not from where it was
            ' moved.
            A_PublicSubs.PastLabelData(index_LastClickedPastLabel).LocationChanged = True
            A_PublicSubs.PastLabelData(index_LastClickedPastLabel).MovedToLocation.Lat = LastClickedLatAbs
            A_PublicSubs.PastLabelData(index_LastClickedPastLabel).MovedToLocation.Lon = LastClickedLonAbs
        Else
            ' Forecast label is strictly nearer, so it takes the click position.
            A_PublicSubs.FcstLabelData(index_LastClickedFcstLable).LocationChanged = True
            A_PublicSubs.FcstLabelData(index_LastClickedFcstLable).MovedToLocation.Lat = LastClickedLatAbs
            A_PublicSubs.FcstLabelData(index_LastClickedFcstLable).MovedToLocation.Lon = LastClickedLonAbs
        End If

        'Now redraw the layer
        mod_MapDrawingRoutines.DrawAnalyzedStormLabels()
        ' The flag is cleared only after DrawAnalyzedStormLabels has run with it set.
        A_PublicSubs.MovingStormLabelsOn = False
        StormMap.Refresh()
    End Sub

    ''' <summary>
    ''' Jumps the displayed storm to its nearest advisory and resets the forecast and ellipse hours
    ''' to 0. The active collection takes precedence through ElseIf, so archive storms are handled
    ''' only when actives are not displayed or have no selected advisory.
    ''' </summary>
    Private Sub nearestAdvisory_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) Handles tsNearestAdv.Click
        A_PublicSubs.FcstHour = 0
        A_PublicSubs.EllipseHr = 0

        If A_PublicSubs.activeStorms.Display AndAlso Not A_PublicSubs.activeStorms.SelectedStorm Is Nothing _
            AndAlso A_PublicSubs.activeStorms.SelectedStorm.SelectedAdvisory IsNot Nothing Then
            A_PublicSubs.activeStorms.SelectedStorm.MoveToNearestAdvisory(A_PublicSubs.activeStorms.SelectedStorm)
            ' Keeps the shared record index in step with the advisory the storm object now
            ' selects. Later next-advisory and reset handlers index the stats arrays with it.
            A_PublicSubs.CurrentStormThisRecord = A_PublicSubs.activeStorms.SelectedStorm.SelectedAdvisory.AdvisoryCountPosition

            ' The analysis plot runs once with ErrorEllipsePlus34 set and once with it cleared.
            ' The flag is left False afterward, as the next-advisory and animate handlers also
            ' leave it.
            A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
            DoAnalysisPlot()
            A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
            DoAnalysisPlot()
            FinalizeMap(True)
            ZoomMapToStorm(A_PublicSubs.activeStorms.SelectedStorm)
        ElseIf A_PublicSubs.archiveStorms.Display AndAlso Not A_PublicSubs.archiveStorms.SelectedStorm Is Nothing _
             AndAlso A_PublicSubs.archiveStorms.SelectedStorm.SelectedAdvisory IsNot Nothing Then
            A_PublicSubs.archiveStorms.SelectedStorm.MoveToNearestAdvisory(A_PublicSubs.archiveStorms.SelectedStorm)
            A_PublicSubs.CurrentStormThisRecord = A_PublicSubs.archiveStorms.SelectedStorm.SelectedAdvisory.AdvisoryCountPosition

            A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
            DoAnalysisPlot()
            A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
            DoAnalysisPlot()
            FinalizeMap(True)
            ZoomMapToStorm(A_PublicSubs.archiveStorms.SelectedStorm)
        End If

    End Sub


    ''' <summary>
    ''' Unlike the nearest-advisory handler, the active and archive checks are independent here.
    ''' When both collections are displayed with selected advisories, both move to their nearest
    ''' hourly forecast. No redraw is triggered here.
    ''' </summary>
    Private Sub NearestForecastHourToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs) Handles NearestForecastHourToolStripMenuItem.Click
        If A_PublicSubs.activeStorms.Display AndAlso Not A_PublicSubs.activeStorms.SelectedStorm Is Nothing _
           AndAlso A_PublicSubs.activeStorms.SelectedStorm.SelectedAdvisory IsNot Nothing Then
            A_PublicSubs.activeStorms.SelectedStorm.MoveToNearestHourlyForecast(A_PublicSubs.activeStorms.SelectedStorm.SelectedAdvisory)
        End If

        If A_PublicSubs.archiveStorms.Display AndAlso Not A_PublicSubs.archiveStorms.SelectedStorm Is Nothing _
            AndAlso A_PublicSubs.archiveStorms.SelectedStorm.SelectedAdvisory IsNot Nothing Then
            A_PublicSubs.archiveStorms.SelectedStorm.MoveToNearestHourlyForecast(A_PublicSubs.archiveStorms.SelectedStorm.SelectedAdvisory)
        End If
    End Sub

    Private Sub PlaceWindTagHere_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlaceWindTagHere.Click
        ' Adds a wind tag at the current map position through AddWindTag.
        AddWindTag()
    End Sub

    Private Sub popDeleteAllWindTags_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popDeleteAllWindTags.Click
        ' Only the tag list of a displayed collection is cleared. Tag display is then switched off
        ' in both the map settings and the setup settings.
        If A_PublicSubs.activeStorms.Display Then A_PublicSubs.CurrentSetupSettings.WindTagsActive.Clear()
        If A_PublicSubs.archiveStorms.Display Then A_PublicSubs.CurrentSetupSettings.WindTagsArchive.Clear()
        _mapMaster.MapDisplaySettings.DisplayWindTags = False
        A_PublicSubs.CurrentSetupSettings.DisplayWindTags = False
        FinalizeMap(False)
    End Sub

    ''' <summary>
    ''' Exports every control on the selected tab whose Tag reads "grid", ignoring case and
    ''' surrounding spaces, to an .xlsx file. Each such grid gets its own save dialog. Cancelling
    ''' any dialog leaves the whole handler, so later grids are skipped.
    ''' </summary>
    Private Sub popExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popExportToExcel.Click

        For Each ctl As Control In TextAndMapTab.SelectedTab.Controls
            ' find report controls and export
            If ctl.Tag IsNot Nothing AndAlso ctl.Tag.ToString.Trim.ToLower = "grid" Then
                Dim SFD As New SaveFileDialog

                SFD.Filter = "Excel|*.xlsx"
                ' The proposed file name is the tab caption, and the dialog opens in the user's
                ' documents folder.
                SFD.FileName = TextAndMapTab.SelectedTab.Text.Trim
                SFD.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

                Dim res As DialogResult = SFD.ShowDialog

                If res <> DialogResult.OK Then Exit Sub
                WaitCursorOn()

                'Build the Worksheet Info
                'First Line contains the columns, Second line contains unit strings -- or perhaps a font attribute??
                'Subsequent Lines contain the Data
                'Data is scanned to get the column formats
                'The font in MS Excel is Tahoma 9 points, Hurrevac = Tahoma 8.25 ~ same size
                Dim sArr() As String = TextAndMapTab.SelectedTab.ToolTipText.Split(ControlChars.Lf)
                ' Title and subtitle come from the tab's ToolTipText split on line feeds. With one
                ' line, it is the title and the subtitle is empty. With more, every line but the
                ' last joins into the title, each followed by a space, and the last is the
                ' subtitle. For example, "Wind\nTiming\nMiami" gives the title "Wind Timing " and
                ' the subtitle "Miami".
                Dim sTitle As String
                Select Case sArr.Length
                    Case 0
                        ExcelExporter.ExportReport(CType(ctl, DataGridView), SFD.FileName, TextAndMapTab.SelectedTab.Text, TextAndMapTab.SelectedTab.ToolTipText)
                    Case 1
                        ExcelExporter.ExportReport(CType(ctl, DataGridView), SFD.FileName, sArr(0), String.Empty)
                    Case Else
                        For i As Integer = 0 To sArr.Length - 2
                            sTitle &= sArr(i) & " "
                        Next
                        ExcelExporter.ExportReport(CType(ctl, DataGridView), SFD.FileName, sTitle, sArr(sArr.Length - 1))
                End Select

                ' The wait cursor is only switched on after the user confirms the dialog, so it is
                ' only switched off on that same path.
                WaitCursorOff()
            End If

        Next

    End Sub

    Private Sub RemoveNearestText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNearestText.Click
        ' Hides the user annotation nearest the pointer, then redraws without re-zooming.
        _basicItemsStorm.HideClosestAnnotation(A_PublicSubs.UserAnnotations)

        FinalizeMap(False)
    End Sub

    Private Sub RemoveNearestWindTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveNearestWindTag.Click
        ' Both flags are set before RemoveNearestTag runs, so it sees wind tags as wanted and a
        ' delete in progress.
        A_PublicSubs.OtherWantedItems.WindTags = True
        A_PublicSubs.DeletingWindTags = True
        RemoveNearestTag()

        FinalizeMap(False)
    End Sub

    Private Sub SpecificForecastHourToolStripMenuItem_Click(ByVal sender As System.Object, _
                                                 ByVal e As System.EventArgs) Handles SpecificForecastHourToolStripMenuItem.Click
        ' Moves focus to the specific-hour text box, where the hour is entered.
        txtSpecificHour.Focus()
    End Sub

    Private Sub StormMapPopUp_Opening(ByVal sender As System.Object, _
                                      ByVal e As System.ComponentModel.CancelEventArgs) Handles StormMapPopUp.Opening
        ' Refreshes which storm items are enabled each time the pop-up menu is about to open.
        EnablePopUpMenuStormItems()
    End Sub

    ''' <summary>
    ''' Despite its name, this runs on Click and moves focus to the advisory number box.
    ''' </summary>
    Private Sub tsSpecificAdv_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsSpecificAdv.Click
        txtAdvisoryNumber.Focus()
    End Sub

    Private Sub txtAdvNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAdvisoryNumber.Click
        ' Selects the whole advisory number so typing replaces it.
        txtAdvisoryNumber.SelectAll()
    End Sub


    ''' <summary>
    ''' Builds the wind timing report for the last position the mouse moved over. Because the report
    ''' location is set to NewTab just before the test, the first branch runs. The report is built
    ''' only when LoadAnalysisTab returns True.
    ''' </summary>
    Private Sub WindDetailsThisLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindDetailsThisLocation.Click
        A_PublicSubs.SelectedLocation.Lat = _mapMaster.LastMovedPosition.Lat
        A_PublicSubs.SelectedLocation.Lon = _mapMaster.LastMovedPosition.Lon
        A_PublicSubs.CurrentReportLocation = ReportLocation.NewTab
        A_PublicSubs.CurrentReportName = "Wind Timing for Single Location LatLon"

        If A_PublicSubs.CurrentReportLocation = ReportLocation.NewTab Then
            If LoadAnalysisTab() Then ReportWindTimingSingleLocList(TextAndMapTab.SelectedTab)
        Else
            ReportWindTimingSingleLocList(TextAndMapTab.SelectedTab)
        End If
    End Sub

    ''' <summary>
    ''' Shared by three menu items and buttons. Each displayed collection zooms to its selected
    ''' storm; when both are displayed, the archive zoom runs last and sets the final extent.
    ''' </summary>
    Private Sub ZoomToStorm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomToStormMenuItem.Click, ZoomToStorm.Click, ZoomToSelectedStorm.Click
        If A_PublicSubs.activeStorms.Display Then
            ZoomMapToStorm(A_PublicSubs.activeStorms.SelectedStorm)
        End If
        If A_PublicSubs.archiveStorms.Display Then
            ZoomMapToStorm(A_PublicSubs.archiveStorms.SelectedStorm)
        End If

    End Sub

    Private Sub AreaSelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AreaSelectButton.Click
        ' Puts the map into drag-a-box zoom-in mode and records the cursor in shared state.
        _modeInterOver.MapMode = MapMoveMode.TrackZoomIn
        StormMap.Cursor = Cursors.Default
        A_PublicSubs.StormMapCursor = StormMap.Cursor

        ' Pan is drawn raised and area select flat, showing area select as the active tool. Focus
        ' then returns to the map.
        PanButton.BorderStyleAdv = ButtonAdvBorderStyle.Ridge
        PanButton.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Office12
        AreaSelectButton.BorderStyleAdv = ButtonAdvBorderStyle.Flat
        AreaSelectButton.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Flat
        StormMap.Focus()
    End Sub

    Private Sub AnimateButton_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AnimateButton.MouseDown
        ' Right-click animates faster, at 400 ms per step, and left-click at 700 ms. The interval
        ' is set even when this click stops the animation.
        If e.Button = MouseButtons.Right Then
            AnimateTimer.Interval = 400
        Else
            AnimateTimer.Interval = 700
        End If

        ' The button toggles the animation. Stopping raises the button and resets the forecast
        ' hour, the ellipse hour and each displayed selected advisory to hour 0.
        If AnimateTimer.Enabled Then
            AnimateButton.BorderStyleAdv = ButtonAdvBorderStyle.Ridge
            AnimateButton.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Office12
            AnimateTimer.Enabled = False
            A_PublicSubs.FcstHour = 0
            A_PublicSubs.EllipseHr = A_PublicSubs.FcstHour
            If A_PublicSubs.activeStorms.Display AndAlso A_PublicSubs.activeStorms.HasSelectedStorm Then A_PublicSubs.activeStorms.SelectedStorm.SelectedAdvisory.SelectHour(0)
            If A_PublicSubs.archiveStorms.Display AndAlso A_PublicSubs.archiveStorms.HasSelectedStorm Then A_PublicSubs.archiveStorms.SelectedStorm.SelectedAdvisory.SelectHour(0)


            ' With the ellipse shown, stopping only resets the hours and does not run the analysis plot.
            If A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipse Then

            Else
                ' Without the error ellipse, the analysis is replotted at hour 0. It plots once
                ' with ErrorEllipsePlus34 set and once cleared, leaving it False.
                If A_PublicSubs.activeStorms.Display Then A_PublicSubs.PlotIsForActives = True
                A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
                DoAnalysisPlot()
                A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                DoAnalysisPlot()
            End If
            FinalizeMap(False)
        Else
            ' Starting flattens the button to show it is pressed and enables the timer.
            AnimateButton.BorderStyleAdv = ButtonAdvBorderStyle.Flat
            AnimateButton.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Flat

            AnimateTimer.Enabled = True
        End If

        StormMap.Focus()
    End Sub

    Private Sub AnalysisButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnalysisButton.Click
        ' Runs the analysis report with False as its argument.
        DoAnalysisReport(False)
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' _drawingHistory stays True for the whole extent change and redraw, and is cleared only
        ' after FinalizeMap returns.
        _drawingHistory = True
        If A_PublicSubs.ArchiveStormShapesAreLoaded Then
            ' The archive history is used when archive shapes are loaded, otherwise the active
            ' history. SetForwardBackButtons gets False for archive and True for active.
            StormMap.CurrentExtent = A_PublicSubs.MapHistoryArchive.PreviousMapExtent
            SetForwardBackButtons(False)
        Else
            StormMap.CurrentExtent = A_PublicSubs.MapHistory.PreviousMapExtent
            SetForwardBackButtons(True)
        End If

        FinalizeMap(False)
        _drawingHistory = False
    End Sub

    Private Sub btnForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnForward.Click
        ' Mirrors btnBack_Click, stepping forward in the same history chosen by
        ' ArchiveStormShapesAreLoaded.
        _drawingHistory = True
        If A_PublicSubs.ArchiveStormShapesAreLoaded Then
            StormMap.CurrentExtent = A_PublicSubs.MapHistoryArchive.NextMapExtent
            SetForwardBackButtons(False)
        Else
            StormMap.CurrentExtent = A_PublicSubs.MapHistory.NextMapExtent
            SetForwardBackButtons(True)
        End If

        FinalizeMap(False)
        _drawingHistory = False
    End Sub

    ''' <summary>
    ''' Restores the user's chosen default settings
    ''' </summary>
    Private Sub btnReset_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnReset.MouseDown

        ' Right-click stores the current wanted items, display settings and extent as the default.
        ' Any other button restores them.
        If e.Button = MouseButtons.Right Then
            'Then save the current values as the last setup
            _wantedItems = A_PublicSubs.AnalyzedStorm_WantedItems
            _otherItems = A_PublicSubs.OtherWantedItems
            _userSetDefault = True

            ' The extent is saved into whichever history ArchiveStormShapesAreLoaded selects.
            _mapMaster.SetCurrentDisplaySettingsAsDefault()

            If A_PublicSubs.ArchiveStormShapesAreLoaded Then
                A_PublicSubs.MapHistoryArchive.DefaultExtent = StormMap.CurrentExtent
            Else
                A_PublicSubs.MapHistory.DefaultExtent = StormMap.CurrentExtent
            End If
        Else
            ' Restoring also puts each displayed selected advisory back to hour 0 before the map
            ' is redrawn.
            _mapMaster.SetDefaultDisplaySettingsAsCurrent()

            If A_PublicSubs.activeStorms.Display AndAlso A_PublicSubs.activeStorms.HasSelectedStorm Then
                A_PublicSubs.activeStorms.SelectedStorm.SelectedAdvisory.CurrentHour = 0
            End If
            If A_PublicSubs.archiveStorms.Display AndAlso A_PublicSubs.archiveStorms.HasSelectedStorm Then
                A_PublicSubs.archiveStorms.SelectedStorm.SelectedAdvisory.CurrentHour = 0
            End If

            ' Restoring picks the extent by ArchiveStormShapesAreLoaded, as saving above does.
            ' The two must agree for a saved default extent to come back.
            If A_PublicSubs.ArchiveStormShapesAreLoaded Then
                StormMap.CurrentExtent = A_PublicSubs.MapHistoryArchive.DefaultExtent
            Else
                StormMap.CurrentExtent = A_PublicSubs.MapHistory.DefaultExtent
            End If

            FinalizeMap(False)

            If A_PublicSubs.archiveStorms.Display Then
                ' The advisory number is reread from the stats array at the current record. The
                ' history is then cleared and restarted with only the restored extent, so both
                ' Back and Forward are disabled.
                A_PublicSubs.SelectedStorm.AdvisoryNumber = A_PublicSubs.ArchiveAdvisoryStats(A_PublicSubs.SelectedStorm.ArchiveIndex, A_PublicSubs.CurrentStormThisRecord).AdvisoryNumber
                A_PublicSubs.MapHistoryArchive.ClearHistory()
                A_PublicSubs.MapHistoryArchive.AddMapState(StormMap.CurrentExtent)

            Else
                A_PublicSubs.SelectedStorm.AdvisoryNumber = A_PublicSubs.AdvisoryStats(A_PublicSubs.SelectedStorm.ActiveIndex, A_PublicSubs.CurrentStormThisRecord).AdvisoryNumber
                A_PublicSubs.MapHistory.ClearHistory()
                A_PublicSubs.MapHistory.AddMapState(StormMap.CurrentExtent)
            End If
            btnBack.Enabled = False
            btnForward.Enabled = False
        End If
    End Sub

    Private Sub btnSummaryPDF_Click(sender As System.Object, e As System.EventArgs) Handles btnSummaryPDF.Click
        ' Loads the "pub" advisory text before any summary form opens. A modal summary form is
        ' shown for each displayed collection that has a selected storm, so both can appear in
        ' turn.
        LoadArchiveAdvisoryText("pub")
        If A_PublicSubs.activeStorms.Display AndAlso A_PublicSubs.activeStorms.HasSelectedStorm Then
            Dim frmSSC As New StormSummaryCreatorForm(True, StormMap, A_PublicSubs.activeStorms.SelectedStorm)
            frmSSC.ShowDialog()
        End If
        If A_PublicSubs.archiveStorms.Display AndAlso A_PublicSubs.archiveStorms.HasSelectedStorm Then
            Dim frmSSC As New StormSummaryCreatorForm(True, StormMap, A_PublicSubs.archiveStorms.SelectedStorm)
            frmSSC.ShowDialog()
        End If
    End Sub

    Private Sub btnUpdateNow_MouseDown(ByVal sender As System.Object, _
                                       ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnUpdateNow.MouseDown
        ' Holds the timer state at the time of the click so polling resumes only if it was already
        ' running.
        Dim blTimerStatus As Boolean

        'Save the status of the timer from when the user clicked the button, so it can be restored after the download
        blTimerStatus = MainTimer.Enabled
        'Disable the polling timer
        MainTimer.Enabled = False

        Try
            ' Right-click forces every item to download. The flag is cleared right after
            ' GetStatusCheck so later polls are not forced.
            A_PublicSubs.ForceDownloadOfAllItems = (e.Button = MouseButtons.Right)
            ' The schedule is in minutes and the poll interval in seconds, so 15 becomes 900.
            ' Elapsed time is restarted at 1.
            A_PublicSubs.PollTimerStats.PollIntervalInSeconds = A_PublicSubs.CurrentSetupSettings.DownLoadScheduleTime * 60
            A_PublicSubs.PollTimerStats.ElapsedTimeInSeconds = 1
            GetStatusCheck()
            A_PublicSubs.ForceDownloadOfAllItems = False


            MainTimer.Enabled = blTimerStatus

            FinalizeMap(False)
        Catch myErr As Exception
            ' On any error the message is shown, open VB file handles are closed, and polling
            ' stays off whatever its earlier state.
            MsgBox("An error has occurred in RetrieveButton_MouseDown routine: " & myErr.Message)
            FileClose()

            MainTimer.Enabled = False
        End Try
    End Sub

    Private Sub ErrorEllipseButton_MouseDown1(ByVal sender As System.Object, _
                                              ByVal e As System.Windows.Forms.MouseEventArgs) Handles ErrorEllipseButton.MouseDown

        ' Uses the active collection when it is displayed, otherwise the archive one. This choice
        ' only supplies the hour for the ellipse.
        Dim shown As StormCollection = If(A_PublicSubs.activeStorms.Display, A_PublicSubs.activeStorms, A_PublicSubs.archiveStorms)
        ' Left-click toggles the error ellipse. Turning it on clears the wind swath, wind ring and
        ' wind donut items and the 34-kt swath. It also saves the current wind display type and
        ' switches wind rings off.
        If e.Button = MouseButtons.Left Then
            If Not A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipse Then
                A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipse = True
                A_PublicSubs.AnalyzedStorm_WantedItems.ErrorSwathPlus34 = False
                A_PublicSubs.AnalyzedStorm_WantedItems.WindSwath = False
                A_PublicSubs.AnalyzedStorm_WantedItems.WindRingEllipse = False
                A_PublicSubs.AnalyzedStorm_WantedItems.WindDonutEllipse = False
                A_PublicSubs.LastWindDisplayType = A_PublicSubs.WindDisplayType
                A_PublicSubs.WindDisplayType = WindDisplay.NoWindRings
                ' The ellipse starts at the selected advisory's current hour, or at FcstHour when
                ' no storm is selected. The explanatory dialog is shown unless the user opted out.
                A_PublicSubs.EllipseHr = If(shown.HasSelectedStorm, shown.SelectedStorm.SelectedAdvisory.CurrentHour, A_PublicSubs.FcstHour)
                If Not A_PublicSubs.DontRemindMeHowErrorEllipseWorks Then InfoForm1.ShowDialog()
            Else
                A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipse = False
                A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
            End If
        Else
            ' Any other button turns the ellipse on if needed, without touching ErrorSwathPlus34.
            ' It then flips ErrorEllipsePlus34 on every click.
            If Not A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipse Then
                A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipse = True
                A_PublicSubs.AnalyzedStorm_WantedItems.WindSwath = False
                A_PublicSubs.AnalyzedStorm_WantedItems.WindRingEllipse = False
                A_PublicSubs.AnalyzedStorm_WantedItems.WindDonutEllipse = False
                A_PublicSubs.LastWindDisplayType = A_PublicSubs.WindDisplayType
                A_PublicSubs.WindDisplayType = WindDisplay.NoWindRings
                A_PublicSubs.EllipseHr = If(shown.HasSelectedStorm, shown.SelectedStorm.SelectedAdvisory.CurrentHour, A_PublicSubs.FcstHour)
                If Not A_PublicSubs.DontRemindMeHowErrorEllipseWorks Then InfoForm1.ShowDialog()
            End If
            A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = Not A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34
        End If
        FinalizeMap(False)
    End Sub

    Private Sub ErrorSwathButton_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ErrorSwathButton.MouseDown
        ' Left-click toggles the error cone. Turning it on also clears the 34-kt cone, the wind
        ' swath and ErrorEllipsePlus34; turning it off clears both cone flags.
        If e.Button = MouseButtons.Left Then
            If Not _mapMaster.MapDisplaySettings.DisplayErrorCone Then
                'clear current 34k error cone
                A_PublicSubs.AnalyzedStorm_WantedItems.ErrorSwath = True
                A_PublicSubs.AnalyzedStorm_WantedItems.ErrorSwathEXT = True
                A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                A_PublicSubs.AnalyzedStorm_WantedItems.WindSwath = False
                _mapMaster.MapDisplaySettings.DisplayErrorCone = True
                _mapMaster.MapDisplaySettings.DisplayErrorCone34k = False
                _mapMaster.MapDisplaySettings.DisplayWindSwath = False
            Else
                A_PublicSubs.AnalyzedStorm_WantedItems.ErrorSwath = False
                A_PublicSubs.AnalyzedStorm_WantedItems.ErrorSwathEXT = False
                _mapMaster.MapDisplaySettings.DisplayErrorCone = False
                _mapMaster.MapDisplaySettings.DisplayErrorCone34k = False
            End If
        Else
            ' Any other button toggles the 34-kt cone together with ErrorEllipsePlus34.
            ' ErrorSwathPlus34 is flipped separately, so it keeps its own on/off state.
            If _mapMaster.MapDisplaySettings.DisplayErrorCone34k Then
                _mapMaster.MapDisplaySettings.DisplayErrorCone34k = False
                A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
            Else
                _mapMaster.MapDisplaySettings.DisplayErrorCone34k = True
                A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
            End If
            A_PublicSubs.AnalyzedStorm_WantedItems.ErrorSwathPlus34 = Not A_PublicSubs.AnalyzedStorm_WantedItems.ErrorSwathPlus34
        End If
        FinalizeMap(False)
    End Sub

    Private Sub FcstAdvyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoForecast.Click
        ' Loads the advisory text for the "mar" key when the forecast option is clicked.
        LoadArchiveAdvisoryText("mar")
    End Sub

    Private Sub FullExtentButton_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FullExtentButton.MouseDown
        ' Left-click goes to the standard full extent. Other buttons show the local map instead.
        ' Both paths finalize with True.
        If e.Button = MouseButtons.Left Then
            StormMap.CurrentExtent = A_PublicSubs.MapStandardExtent
        Else
            ShowLocalMap()
        End If
        FinalizeMap(True)
    End Sub

    Private Sub LabelsButton_MouseDown1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelsButton.MouseDown
        ' Left-click toggles forecast info labels in both AdvisoryLabelsWanted and the map
        ' settings, keeping them equal. It also marks the menu for a reset.
        If e.Button = MouseButtons.Left Then
            If _mapMaster.MapDisplaySettings.DisplayForecastInfoLabels Then
                A_PublicSubs.AdvisoryLabelsWanted.AdvisoryLabelsOn = False
                _mapMaster.MapDisplaySettings.DisplayForecastInfoLabels = False
            Else
                A_PublicSubs.AdvisoryLabelsWanted.AdvisoryLabelsOn = True
                _mapMaster.MapDisplaySettings.DisplayForecastInfoLabels = True
            End If
            'Need to reset menu so labels "on" menu is corrected
            A_PublicSubs.MenuResetNeeded = True
        Else
            ' Other buttons open the label setup dialog modally. The selected advisory's forecast
            ' labels are then removed before the map is finalized.
            AdvisoryLabelSetupForm.ShowDialog()
            If A_PublicSubs.activeStorms.Display AndAlso A_PublicSubs.activeStorms.HasSelectedStorm Then
                _mapMaster.RemoveForecastLabels(A_PublicSubs.activeStorms.SelectedStorm.SelectedAdvisory)
            End If
            If A_PublicSubs.archiveStorms.Display AndAlso A_PublicSubs.archiveStorms.HasSelectedStorm Then
                _mapMaster.RemoveForecastLabels(A_PublicSubs.archiveStorms.SelectedStorm.SelectedAdvisory)
            End If
        End If

        FinalizeMap(False)
    End Sub

    ''' <summary>
    ''' Advances one advisory on a left or middle click and three on a right-click. Any alternate
    ''' track is dropped, forecast and ellipse hours return to 0, and a running animation stops.
    ''' </summary>
    Private Sub NextAdvisoryButton_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NextAdvisoryButton.MouseDown
        'Next Advisory Action
        'Clear the alternate advisory if new advisory wanted
        DropAlternateTrack()

        'Restore the forecast hour to 0 if switching advisory
        A_PublicSubs.FcstHour = 0
        If AnimateTimer.Enabled Then AnimateTimer.Enabled = False

        If e.Button = MouseButtons.Right Then
            ' For example, with 10 records and record 9, a right-click gives 12, which is clamped
            ' to 10. This value is then replaced by the selected advisory's own position below.
            A_PublicSubs.CurrentStormThisRecord += 3
        Else
            A_PublicSubs.CurrentStormThisRecord += 1
        End If

        If A_PublicSubs.CurrentStormThisRecord > A_PublicSubs.CurrentStormTotalRecords Then A_PublicSubs.CurrentStormThisRecord = A_PublicSubs.CurrentStormTotalRecords
        'Set the Error ellipse advisory at the 0 - forecast hour
        A_PublicSubs.EllipseHr = 0
        If A_PublicSubs.activeStorms.Display Then
            ' The step is 1 only for the left button and 3 for any other. The shared record index
            ' is then read back from the storm object, so the two agree.
            A_PublicSubs.activeStorms.SelectedStorm.SelectNextAdvisory(CInt(IIf(e.Button = MouseButtons.Left, 1, 3)))
            A_PublicSubs.CurrentStormThisRecord = A_PublicSubs.activeStorms.SelectedStorm.SelectedAdvisory.AdvisoryCountPosition
            A_PublicSubs.PlotIsForActives = True


            ' Replot once with ErrorEllipsePlus34 set and once cleared, leaving it False. Only
            ' this active branch also sets PlotIsForActives.
            A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
            DoAnalysisPlot()
            A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
            DoAnalysisPlot()

        Else
            A_PublicSubs.archiveStorms.SelectedStorm.SelectNextAdvisory(CInt(IIf(e.Button = MouseButtons.Left, 1, 3)))
            A_PublicSubs.CurrentStormThisRecord = A_PublicSubs.archiveStorms.SelectedStorm.SelectedAdvisory.AdvisoryCountPosition

            A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
            DoAnalysisPlot()
            A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
            DoAnalysisPlot()
        End If

        'One of these two shapefiles should already be lLoaded
        If A_PublicSubs.ActiveStormShapesAreLoaded Then
            ' Each loaded shape set rereads the advisory number from its own stats array at the
            ' new record. If both are loaded, the archive number is written last and kept.
            A_PublicSubs.SelectedStorm.AdvisoryNumber = A_PublicSubs.AdvisoryStats(A_PublicSubs.SelectedStorm.ActiveIndex, A_PublicSubs.CurrentStormThisRecord).AdvisoryNumber
        End If

        If A_PublicSubs.ArchiveStormShapesAreLoaded Then
            A_PublicSubs.SelectedStorm.AdvisoryNumber = A_PublicSubs.ArchiveAdvisoryStats(A_PublicSubs.SelectedStorm.ArchiveIndex, A_PublicSubs.CurrentStormThisRecord).AdvisoryNumber
        End If
        FinalizeMap(False)

    End Sub


End Class
