' Redraws the storm map and runs the form-level helpers around it: toggling the analysis buttons
' and the wait cursor, removing and re-adding tabs, sizing report controls, adding wind tags and
' doing one-time startup work. FinalizeMap is the central path. It chooses active mode, archive
' mode or neither, then picks one of four drawing cases by how much of the selected storm and
' advisory exists. It calls hide and redraw methods on the storm objects and on _basicItemsStorm,
' re-ticks the settings tree views and refreshes the map. AddWindTag stores a position and then
' calls FinalizeMap. Shared flags such as _inFinalize, WaitCursorIsOn, AnalysisTabCount and the
' TabsVisible entries carry state between these methods.
Option Strict Off
Option Explicit On

Imports System.Diagnostics
Imports System.XML
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows

Imports System.Collections.Generic
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports System.IO


Imports MapSuiteCore = ThinkGeo.MapSuite.Core
Imports Briderix.CalriTo.Zip
Imports ThinkGeo.MapSuite.DesktopEdition
Imports ThinkGeo.MapSuite.Core
Imports System
Imports System.Threading
Imports EO.Pdf


Partial Public Class Ellaza
    Inherits HurrevacBaseForm



    ''' <summary>
    ''' Enables the same twelve controls that DeActivateAnalysisButtons disables, so a control added
    ''' to one list must be added to the other to stay in step.
    ''' </summary>
    Public Sub ActivateAnalysisButtons()
        Me.TimeForwardButton.Enabled = True
        Me.TimeBackButton.Enabled = True
        Me.AnimateButton.Enabled = True
        Me.NextAdvisoryButton.Enabled = True
        Me.PreviousAdvisoryButton.Enabled = True
        Me.WindRingsButton.Enabled = True
        Me.ErrorSwathButton.Enabled = True
        Me.WindSwathButton.Enabled = True
        Me.WarningsButton.Enabled = True
        Me.ProbsButton.Enabled = True
        Me.LabelsButton.Enabled = True
        Me.btnSummaryPDF.Enabled = True
    End Sub

    Public Sub DeActivateAnalysisButtons()
        Me.TimeForwardButton.Enabled = False
        Me.TimeBackButton.Enabled = False
        Me.AnimateButton.Enabled = False
        Me.NextAdvisoryButton.Enabled = False
        Me.PreviousAdvisoryButton.Enabled = False
        Me.WindRingsButton.Enabled = False
        Me.ErrorSwathButton.Enabled = False
        Me.WindSwathButton.Enabled = False
        Me.WarningsButton.Enabled = False
        Me.ProbsButton.Enabled = False
        Me.LabelsButton.Enabled = False
        Me.btnSummaryPDF.Enabled = False
    End Sub

    ''' <summary>
    ''' Asks for confirmation before removing the given tab, then decides whether any report tab is
    ''' still open so AnalysisTabCount can be reset.
    ''' </summary>
    Public Sub RemoveAnalysisTab(ByVal Tab As TabPageAdv)
        Dim answer As Long
        Dim I As TabPageAdv
        Dim IsReportOpen As Boolean
        Dim strRemoveTab As String
        strRemoveTab = ""
        strRemoveTab = "Remove the tab labeled " & Tab.Text & "?"

        ' MsgBox returns a MsgBoxResult, which is widened into the Long here and compared back
        ' against MsgBoxResult.Ok.
        answer = MsgBox(strRemoveTab, MsgBoxStyle.OkCancel)
        If answer = MsgBoxResult.Ok Then
            ' The flag is raised before Remove, so it is already true while the tab control
            ' handles the removal.
            LoadingRemovingNewTabs = True
            Me.TextAndMapTab.Controls.Remove(Tab)
        End If

        ' This scan runs whether or not the user confirmed. InStr returns 0 when "Report" is
        ' absent, so any remaining tab whose title contains it keeps AnalysisTabCount unchanged.
        For Each I In TextAndMapTab.TabPages
            If InStr(I.Text, "Report") <> 0 Then IsReportOpen = True
        Next
        ' If the last page is selected, selection jumps to the first. For example, with 4 tabs an
        ' index of 3 becomes 0.
        If TextAndMapTab.SelectedIndex = TextAndMapTab.TabPages.Count - 1 Then TextAndMapTab.SelectedIndex = 0
        If Not IsReportOpen Then AnalysisTabCount = 0
    End Sub

    ''' <summary>
    ''' Undoes WaitCursorOn on the same six controls. The map gets back StormMapCursor, its current
    ''' tool cursor, rather than the default arrow.
    ''' </summary>
    Public Sub WaitCursorOff()
        Me.StormMap.Cursor = StormMapCursor
        Me.ActiveAndArchiveTab.Cursor = Cursors.Default
        Me.ArchiveTreeView.Cursor = Cursors.Default
        Me.ActiveTreeView.Cursor = Cursors.Default

        Me.MapToolbarPanel.Cursor = Cursors.Default
        Me.TextAndMapTab.Cursor = Cursors.Default
        WaitCursorIsOn = False
    End Sub

    ''' <summary>
    ''' Puts the wait cursor on the map, tree views, toolbar and tab controls together and records
    ''' the state in WaitCursorIsOn.
    ''' </summary>
    Public Sub WaitCursorOn()
        Me.StormMap.Cursor = Cursors.WaitCursor
        Me.ActiveAndArchiveTab.Cursor = Cursors.WaitCursor
        Me.ArchiveTreeView.Cursor = Cursors.WaitCursor
        Me.ActiveTreeView.Cursor = Cursors.WaitCursor

        Me.MapToolbarPanel.Cursor = Cursors.WaitCursor
        Me.TextAndMapTab.Cursor = Cursors.WaitCursor
        WaitCursorIsOn = True
    End Sub

    ''' <summary>
    ''' Redraws every map layer for the current mode and selection. The optional record value is
    ''' passed on to _mapMaster so it can decide whether this redraw is added to the map history.
    ''' </summary>
    Friend Sub FinalizeMap(Optional ByVal record As Boolean = False)
        ' Guards against re-entry: a nested call while a redraw is under way returns at once and
        ' does nothing. The flag is set before any work and cleared at the end, even after a throw.
        If _inFinalize Then Exit Sub

        _inFinalize = True
        Try
        WaitCursorOn()
        ' Layout of both the map and the form is suspended for the whole redraw and resumed in the
        ' Finally block, so the many layer changes below are not laid out one at a time.
        Me.StormMap.SuspendLayout()

        Me.SuspendLayout()

        ' The record value is kept in _recordHistory as well as being passed to _mapMaster below.
        ' The history list passed is the archive one when archive storms are displayed, otherwise
        ' the active one.
        _recordHistory = record
        MenuResetNeeded = True
        StormOptionButtons()

        _mapMaster.FinalizeMap(record, IIf(archiveStorms.Display, MapHistoryArchive, MapHistory))

        ' Select Case True runs the first case that is true. Because activeStorms.Display is
        ' tested first, active mode wins if both displays are set.
        Select Case True
            Case activeStorms.Display
                Me.SelectStormFeaturesAndAnnotationItems(Me.ActiveSettingsTreeView)

                ' The order of these cases matters. The Is Nothing tests come first, so the later
                ' cases can dereference SelectedStorm and SelectedAdvisory without meeting a null.
                Select Case True
                    Case activeStorms.SelectedStorm Is Nothing
                        _basicItemsStorm.HideAllStormFeatures()
                        _basicItemsStorm.HideLegends(Nothing)

                        ' With no storm selected, only base items are drawn: gages with no
                        ' advisory, the current wind-probability strength and the latest 34-knot
                        ' CSV, followed by borders, legends and the tracks of the storms that are
                        ' not selected.
                        _basicItemsStorm.ReDrawGages(Me._flood, True, Me._rain, True, True, activeStorms.CurrentWindProbabilitiesSelected, Folders.WindProbabilitiesDirectory & "\Latest_34k.csv", True, Nothing, CurrentSetupSettings.WindTagsActive, Me._riverGages, True)

                        _basicItemsStorm.ReDrawBoarders()

                        _basicItemsStorm.ShowLegends(Nothing, True)
                        ShowInactiveStormTracks()

                    Case activeStorms.SelectedStorm.SelectedAdvisory Is Nothing
                        activeStorms.SelectedStorm.HideAllStormFeatures()
                        _basicItemsStorm.HideLegends(Nothing)

                        _basicItemsStorm.ReDrawGages(Me._flood, True, Me._rain, True, True, activeStorms.CurrentWindProbabilitiesSelected, Folders.WindProbabilitiesDirectory & "\Latest_34k.csv", True, Nothing, CurrentSetupSettings.WindTagsActive, Me._riverGages, True)

                        _basicItemsStorm.ReDrawBoarders()

                        _basicItemsStorm.ShowLegends(Nothing, True)
                        ShowInactiveStormTracks()

                    ' The storm and advisory exist but the storm is hidden. Its features and
                    ' legends are removed, and the map otherwise draws as if nothing were
                    ' selected.
                    Case activeStorms.SelectedStorm.Display = False
                        activeStorms.SelectedStorm.HideAllStormFeatures()
                        activeStorms.SelectedStorm.HideLegends(activeStorms.SelectedStorm.SelectedAdvisory)

                        _basicItemsStorm.ReDrawGages(Me._flood, True, Me._rain, True, True, activeStorms.CurrentWindProbabilitiesSelected, Folders.WindProbabilitiesDirectory & "\Latest_34k.csv", True, Nothing, CurrentSetupSettings.WindTagsActive, Me._riverGages, True)

                        _basicItemsStorm.ReDrawBoarders()

                        _basicItemsStorm.ShowLegends(Nothing, True)
                        ShowInactiveStormTracks()
                    ' Full draw for a visible storm with an advisory. Features are hidden apart
                    ' from that advisory, then polygons, borders and gages tied to the advisory
                    ' are drawn. The selected track is drawn after the inactive tracks, followed
                    ' by legends, wind-probability points and, if enabled, the info box.
                    Case Else
                        activeStorms.SelectedStorm.HideAllStormFeatures(activeStorms.SelectedStorm.SelectedAdvisory)

                        ' Active mode passes String.Empty as the probability location, whereas the
                        ' archive branch passes ArchivedWindProbsLocation.
                        activeStorms.SelectedStorm.ReDrawStormPolygons(activeStorms.SelectedStorm.SelectedAdvisory, CurrentSetupSettings.WindTagsActive, CurrentSetupSettings.Range_Mark, activeStorms.CurrentWindProbabilitiesSelected, String.Empty)
                        _basicItemsStorm.ReDrawBoarders()

                        _basicItemsStorm.ReDrawGages(Me._flood, True, Me._rain, True, True, activeStorms.CurrentWindProbabilitiesSelected, Folders.WindProbabilitiesDirectory & "\Latest_34k.csv", True, activeStorms.SelectedStorm.SelectedAdvisory, CurrentSetupSettings.WindTagsActive, Me._riverGages, True)

                        ShowInactiveStormTracks()
                        activeStorms.SelectedStorm.ReDrawStormTracks(activeStorms.SelectedStorm.SelectedAdvisory)
                        _basicItemsStorm.ShowLegends(activeStorms.SelectedStorm.SelectedAdvisory, True)
                        activeStorms.SelectedStorm.ShowWindProbabilityLocations(activeStorms.SelectedStorm.SelectedAdvisory)

                        If _mapMaster.MapDisplaySettings.DisplayStormInfoBox Then activeStorms.SelectedStorm.ShowStormInfoBox(activeStorms.SelectedStorm.SelectedAdvisory, _mapSettings)

                End Select
                ' The general check boxes are re-ticked from the tree view that matches the mode
                ' just drawn.
                Me.SelectGeneralCheckBoxItems(Me.ActiveTreeView)

            Case archiveStorms.Display

                Me.SelectStormFeaturesAndAnnotationItems(Me.ArchiveSettingsTreeView)

                Select Case True
                    Case archiveStorms.SelectedStorm Is Nothing
                        Me._basicItemsStorm.HideAllStormFeatures()
                        Me._basicItemsStorm.HideLegends(Nothing)

                        ' The archive branches use the old flood, rain and river-gage sets, the
                        ' archived probability location and the archive wind-tag list, with False
                        ' in the flag positions where the active branches pass True.
                        Me._basicItemsStorm.ReDrawGages(Me._oldFlood, False, Me._oldRain, False, False, archiveStorms.CurrentWindProbabilitiesSelected, _basicItemsStorm.ArchivedWindProbsLocation, False, Nothing, CurrentSetupSettings.WindTagsArchive, Me._oldRiverGages, True)
                        Me._basicItemsStorm.ShowLegends(Nothing, False)
                        Me._basicItemsStorm.ReDrawBoarders()

                        ShowInactiveArchivedStormTracks()
                    Case archiveStorms.SelectedStorm.SelectedAdvisory Is Nothing
                        archiveStorms.SelectedStorm.HideAllStormFeatures()
                        Me._basicItemsStorm.HideLegends(Nothing)

                        Me._basicItemsStorm.ReDrawGages(Me._oldFlood, False, Me._oldRain, False, False, archiveStorms.CurrentWindProbabilitiesSelected, _basicItemsStorm.ArchivedWindProbsLocation, False, Nothing, CurrentSetupSettings.WindTagsArchive, Me._oldRiverGages, True)
                        Me._basicItemsStorm.ShowLegends(Nothing, False)
                        Me._basicItemsStorm.ReDrawBoarders()

                        ShowInactiveArchivedStormTracks()
                    Case archiveStorms.SelectedStorm.Display = False
                        archiveStorms.SelectedStorm.HideAllStormFeatures()
                        archiveStorms.SelectedStorm.HideLegends(archiveStorms.SelectedStorm.SelectedAdvisory)

                        Me._basicItemsStorm.ReDrawGages(Me._oldFlood, False, Me._oldRain, False, False, archiveStorms.CurrentWindProbabilitiesSelected, _basicItemsStorm.ArchivedWindProbsLocation, False, Nothing, CurrentSetupSettings.WindTagsArchive, Me._oldRiverGages, True)
                        Me._basicItemsStorm.ShowLegends(Nothing, False)
                        Me._basicItemsStorm.ReDrawBoarders()

                        ShowInactiveArchivedStormTracks()
                    Case Else
                        archiveStorms.SelectedStorm.HideAllStormFeatures(archiveStorms.SelectedStorm.SelectedAdvisory)

                        archiveStorms.SelectedStorm.ReDrawStormPolygons(archiveStorms.SelectedStorm.SelectedAdvisory, CurrentSetupSettings.WindTagsArchive, CurrentSetupSettings.Range_Mark, archiveStorms.CurrentWindProbabilitiesSelected, _basicItemsStorm.ArchivedWindProbsLocation)
                        Me._basicItemsStorm.ReDrawBoarders()

                        Me._basicItemsStorm.ReDrawGages(Me._oldFlood, False, Me._oldRain, False, False, archiveStorms.CurrentWindProbabilitiesSelected, _basicItemsStorm.ArchivedWindProbsLocation, False, archiveStorms.SelectedStorm.SelectedAdvisory, CurrentSetupSettings.WindTagsArchive, Me._oldRiverGages, True)
                        ShowInactiveArchivedStormTracks()
                        archiveStorms.SelectedStorm.ReDrawStormTracks(archiveStorms.SelectedStorm.SelectedAdvisory)
                        Me._basicItemsStorm.ShowLegends(archiveStorms.SelectedStorm.SelectedAdvisory, False)
                        archiveStorms.SelectedStorm.ShowWindProbabilityLocations(archiveStorms.SelectedStorm.SelectedAdvisory)

                        If _mapMaster.MapDisplaySettings.DisplayStormInfoBox Then archiveStorms.SelectedStorm.ShowStormInfoBox(archiveStorms.SelectedStorm.SelectedAdvisory, _mapSettings)

                End Select

                Me.SelectGeneralCheckBoxItems(Me.ArchiveTreeView)

            ' Neither mode is displayed, so the tab page that is selected decides which data set
            ' is drawn. Index 0 is treated as the active side.
            Case Else
                Me._basicItemsStorm.HideAllStormFeatures()
                Dim curProb As NHCProduct.WindStrenghKts
                If Me.ActiveAndArchiveTab.SelectedIndex = 0 Then
                    ' Only the three listed strengths are copied. Any other value leaves curProb
                    ' at the enum's default value.
                    Select Case activeStorms.CurrentWindProbabilitiesSelected
                        Case NHCProduct.WindStrenghKts.TropicalStorm
                            curProb = NHCProduct.WindStrenghKts.TropicalStorm
                        Case NHCProduct.WindStrenghKts.StrongTropicalStorm
                            curProb = NHCProduct.WindStrenghKts.StrongTropicalStorm
                        Case NHCProduct.WindStrenghKts.Hurricane
                            curProb = NHCProduct.WindStrenghKts.Hurricane
                    End Select
                    Me._basicItemsStorm.ReDrawGages(Me._flood, False, Me._rain, True, False, curProb, Folders.WindProbabilitiesDirectory & "\Latest_34k.csv", True, Nothing, CurrentSetupSettings.WindTagsActive, Me._riverGages, True)
                    Me._basicItemsStorm.ShowLegends(Nothing, True)
                Else
                    Select Case archiveStorms.CurrentWindProbabilitiesSelected
                        Case NHCProduct.WindStrenghKts.TropicalStorm
                            curProb = NHCProduct.WindStrenghKts.TropicalStorm
                        Case NHCProduct.WindStrenghKts.StrongTropicalStorm
                            curProb = NHCProduct.WindStrenghKts.StrongTropicalStorm
                        Case NHCProduct.WindStrenghKts.Hurricane
                            curProb = NHCProduct.WindStrenghKts.Hurricane
                    End Select

                    Me._basicItemsStorm.ReDrawGages(Me._oldFlood, False, Me._oldRain, False, False, NHCProduct.WindStrenghKts.TropicalStorm, Folders.WindProbabilitiesDirectory & "\Latest_34k.csv", False, Nothing, CurrentSetupSettings.WindTagsArchive, Me._oldRiverGages, True)
                    Me._basicItemsStorm.ShowLegends(Nothing, False)
                End If

                ' The tree views re-ticked here follow the same tab choice as the drawing above.
                If Me.ActiveAndArchiveTab.SelectedIndex = 0 Then
                    Me.SelectStormFeaturesAndAnnotationItems(Me.ActiveSettingsTreeView)
                    Me.SelectGeneralCheckBoxItems(Me.ActiveTreeView)
                Else
                    Me.SelectStormFeaturesAndAnnotationItems(Me.ArchiveSettingsTreeView)
                    Me.SelectGeneralCheckBoxItems(Me.ArchiveTreeView)
                End If

                Me._basicItemsStorm.ReDrawBoarders()
        End Select

        ' The "Nums" overlay is lifted above the layers just redrawn, but only if it has been
        ' created.
        If Me.StormMap.Overlays.Contains("Nums") Then
            Me.StormMap.Overlays.MoveToTop("Nums")
        End If

        ' Forward and back buttons get Not archiveStorms.Display as their argument.
        Me.SetForwardBackButtons(Not archiveStorms.Display)

        WaitCursorOff()

        Finally
            _inFinalize = False
            Me.StormMap.ResumeLayout()
            Me.ResumeLayout()
        End Try
        ' Refresh and GC.Collect sit outside the Try. If the redraw throws, the Finally block
        ' still runs, but these two lines are skipped as the exception propagates.
        Me.StormMap.Refresh()

        System.GC.Collect()

    End Sub

    ''' <summary>
    ''' Puts back the advisory text and tropical outlook tabs if they were removed. The TabsVisible
    ''' flags keep either tab from being added twice.
    ''' </summary>
    Private Sub AddTextTabsIfNeeded()
        If TabsVisible.AdvyTextTabVisible = False Then
            Me.TextAndMapTab.TabPages.Add(Me.AdvisoryTextTab)
            TabsVisible.AdvyTextTabVisible = True
        End If
        If TabsVisible.TropOutlookTextTabVisible = False Then
            ' The outlook tab is inserted at position 2, the third tab, rather than appended to
            ' the end.
            Me.TextAndMapTab.TabPages.Insert(2, Me.TropicalOutlookTab)
            TabsVisible.TropOutlookTextTabVisible = True
        End If

    End Sub

    ''' <summary>
    ''' Places a wind tag at either the last pointer-move position (when _keyDownWindTag is set) or
    ''' the last clicked position, then redraws the map.
    ''' </summary>
    Private Sub AddWindTag()
        Dim wt As New Wind_Tag
        If _keyDownWindTag Then
            wt.Lat = _mapMaster.LastMovedPosition.Lat
            wt.Lon = _mapMaster.LastMovedPosition.Lon
        Else

            wt.Lat = _mapMaster.LastClickedPosition.Lat
            wt.Lon = _mapMaster.LastClickedPosition.Lon
        End If

        ' The same Wind_Tag instance is added to each list whose mode is displayed, so with both
        ' displays set it appears in both.
        If activeStorms.Display Then
            CurrentSetupSettings.WindTagsActive.Add(wt)
        End If
        If archiveStorms.Display Then
            CurrentSetupSettings.WindTagsArchive.Add(wt)
        End If
        ' Tag display is switched on before the redraw so the new tag shows at once, and
        ' FinalizeMap(False) keeps this redraw out of the history.
        _mapMaster.MapDisplaySettings.DisplayWindTags = True
        Call FinalizeMap(False)

    End Sub

    ''' <summary>
    ''' Stretches report lists and graphs down to fill the selected tab, then moves the bottom
    ''' buttons and labels below the last control it sized.
    ''' </summary>
    Private Sub AdjustReportHeight()
        Dim bottom As Integer

        With Me.TextAndMapTab.SelectedTab
            For Each C As Control In .Controls
                If C.Name = "reportlist" Then
                    If C.Height < 233 Then C.Height = 233
                    ' The height fills the tab below the control's top, less a 10-pixel margin and
                    ' the bottom button strip. For example, tab height 600, top 40 and
                    ' ReportBottomButtonHeight 30 give 600 - 40 - 10 - 30 = 520.
                    C.Height = .Height - C.Top - 10 - ReportBottomButtonHeight
                    bottom = C.Bottom
                End If
                If C.Name = "reportgraph" Then
                    If C.Height < 233 Then C.Height = 233
                    C.Height = .Height - C.Top - 10 - ReportBottomButtonHeight
                    bottom = C.Bottom
                    ' The graph data is reloaded after resizing, so it is drawn for the new
                    ' height.
                    Call LoadLocationSpeedIntoGraph(C)
                End If
                If C.Name = "riskprofilegraph" Then
                    If C.Height < 233 Then C.Height = 233
                    C.Height = .Height - C.Top - 10 - ReportBottomButtonHeight
                    bottom = C.Bottom
                    ' The summary path first resets RPGroup to 1 and clears RPSummaryResultsDone
                    ' before recomputing. The other path recomputes the detailed risk profile for
                    ' the same tab.
                    If RPSummaryOn Then
                        RPGroup = 1
                        RPSummaryResultsDone = False
                        RiskProfile2.DoRiskProfileSummary(Me.TextAndMapTab.SelectedTab)  'get stats for RP Summary
                    Else
                        RiskProfile2.DoRiskProfile(Me.TextAndMapTab.SelectedTab)
                    End If
                End If
            Next
            ' The variable bottom holds the bottom edge of the last sized control, or 0 if none
            ' was found. Any name containing "bottombuttonreferenceslistlabel" also contains
            ' "bottombutton", so it is set to bottom + 2 and then to bottom - 10, and the later
            ' value stays.
            For Each C As Control In .Controls
                If InStr(C.Name, "bottombutton") > 0 Then
                    C.Top = bottom + 2
                End If
                If C.Name = "evacsettingslabel" Then
                    C.Top = bottom + 8
                End If
                If InStr(C.Name, "bottombuttonreferenceslistlabel") > 0 Then
                    C.Top = bottom - 10
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Widens the report list to the tab's right edge less 10 pixels. For example, tab width 900
    ''' and left 8 give 882. Refresh buttons are then placed 16 pixels inside the list's right edge.
    ''' </summary>
    Private Sub AdjustReportWidth()
        Dim right As Integer

        With Me.TextAndMapTab.SelectedTab
            For Each C As Control In .Controls
                If C.Name = "reportlist" Then
                    If C.Width < 652 Then C.Width = 652
                    C.Width = .Width - C.Left - 10
                    right = C.Right
                End If
            Next
            For Each C As Control In .Controls
                If InStr(C.Name, "bottombuttonrefresh") > 0 Then
                    C.Left = right - C.Width - 16
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Runs once on the first Application.Idle after load, so these startup steps do not delay
    ''' showing the form.
    ''' </summary>
    Private Sub AfterLoadHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        'for performance reasons do a couple of startup tasks after idle time
        Dim Step_Renamed As String = String.Empty
        Try
            Step_Renamed = "remove handler"
            ' The handler unhooks itself first, so later idle events do not run it again.
            RemoveHandler Application.Idle, AddressOf AfterLoadHandler

            Step_Renamed = "select legend checkbox items"
            Call SelectLegendCheckboxItems()

            Step_Renamed = "set modeInterOver"
            ' A new interactive overlay set to pan mode is installed as the map's extent overlay.
            ' Step_Renamed names each step so the error box reports where a failure happened.
            _modeInterOver = New TrackZoomInWithoutShiftKey.ModeInteractiveOverlay

            Step_Renamed = "set mapmode"
            _modeInterOver.MapMode = MapMoveMode.Pan


            Step_Renamed = "set extentoverlay"
            Me.StormMap.ExtentOverlay = _modeInterOver

        Catch ex As Exception


            MsgBox("An error has occured during Hurrevac's start up process." _
                   & "  Please contact Hurrevac user support, and relay the contents of this message." _
                 & CRLF(2) _
                 & "Error: " & ex.Message _
                 & CRLF(2) _
                 & "At: " & Step_Renamed)
        End Try

        ' These layout adjustments sit outside the Try, so they run even when a step above has
        ' failed.
        ActiveSettingsTreeView.Height = 284
        ArchiveSettingsTreeView.Height = 284
        ArchiveSettingsTreeView.Location = New System.Drawing.Point(2, 1)
        If mapDraw_ThinkGeoV6.IsScreenFontMedium Then
            ' Each coordinate label gains 10 pixels and the status bar loses 20, so the row's
            ' total width stays the same.
            lblLocationLat.Width += 10
            lblLocationLon.Width += 10
            lblStatusBar.Width -= 20

            'resize the text radio buttons
            Me.rdoPubAdv.Font = New Drawing.Font("Microsoft Sans Serif", 7.0!)
            Me.rdoForecast.Font = New Drawing.Font("Microsoft Sans Serif", 7.0!)

        End If

    End Sub

    ''' <summary>
    ''' Shows a fixed caution that the forecast wind ranges may not fit an alternate track, and
    ''' tells the user how the disabled features come back.
    ''' </summary>
    Private Sub AlternateTrackCaution()
        Dim MsgAlt As String
        MsgAlt = "You have chosen an alternate track for this storm/advisory." & vbCr & _
        "Depending on how much deviation there is from the forecast, " & vbCr & _
        "the Forecast Wind Ranges, developed for the forecast track" & vbCr & _
        "may not apply to the alternate track." & vbCr & vbCr & _
        "Certain features are disabled while an alternate track is shown but" & vbCr & _
        "will be restored by selecting Original Track... or" & vbCr & _
        "by changing to another advisory or storm file."
        MsgBox(MsgAlt)
    End Sub

    ''' <summary>
    ''' Checks the download folder of each of the five basins and tries to create any that are
    ''' missing, with the main timer stopped during the checks.
    ''' </summary>
    Private Sub CheckForInitialSetup()
        Dim i As Short
        Dim mt As Boolean
        Dim folderError As Boolean

        mt = MainTimer.Enabled
        MainTimer.Enabled = False 'otherwise, downloading timer runs multiple instances and disk access collision.

        ' Dir with the Directory attribute returns an empty string when the path is missing. Each
        ' basin is handled on its own, so a failed MkDir shows a message for that path and the
        ' loop goes on to the next.
        For i = 1 To 5
            'Check if Download Folders Exist
            If Dir(BasinSTMFilePath(i), FileAttribute.Directory) = "" Then
                'Create the root Hurrevac folder
                Try

                    MkDir(BasinSTMFilePath(i))
                Catch ex As Exception
                    Dim s As String
                    s = " Unable to create necessary Download Folders on your system" & vbCrLf & "at " & BasinSTMFilePath(i) & vbCrLf & " it could be a rights issue..." & vbCrLf
                    s = s & " If you want the download folders elsewhere then do Setup and save..."
                    MsgBox(s)
                    folderError = True
                End Try
            End If
        Next i

    End Sub

End Class
