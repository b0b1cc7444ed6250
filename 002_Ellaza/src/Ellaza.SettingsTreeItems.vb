' Responds to the settings trees: GetActiveCheckSettings handles a node whose check box or option
' button changed, and GetActiveSettings handles a plain item that was selected. Both pick a branch
' by the node's trimmed, lower-cased text, so renaming a tree node means changing its Case string
' here. The check handler writes the choice into shared state (AnalyzedStorm_WantedItems and
' _mapMaster's MapDisplaySettings and LegendItems, plus CurrentSetupSettings) and then redraws
' through FinalizeMap. Child options read their parent's check, and parents read their children's
' options, so either may be clicked first.
Imports MapSuiteCore = ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.WinForms

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Handles a check or option change on any settings tree node. Each branch updates flags and
    ''' ends at the shared FinalizeMap call at the bottom. A branch that calls Exit Sub has either
    ''' redrawn already or has nothing to redraw, so the bottom call is skipped.
    ''' </summary>
    Private Sub GetActiveCheckSettings(sender As Object, e As Syncfusion.Windows.Forms.Tools.TreeNodeAdvEventArgs)
        Dim NewTotalCount As Short = 0
        Dim MSG As String
        Dim CurrentItem As String
        Dim response As MsgBoxResult
        Dim clickedNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        clickedNode = e.Node
        Dim ParentNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        ParentNode = e.Node.Parent
        ' The parent's text is lower-cased here so that "graphic..." nodes, which share one label,
        ' can be told apart by the group they sit in.
        Dim ParentNodeUCase As String = LCase(ParentNode.Text)
        MSG = ""
        ' Trimming and lower-casing lets " Colors " match "colors". VB Select Case does not fall
        ' through, so a case with no body, such as "speeds mph", only reaches the final
        ' FinalizeMap.
        Select Case e.Node.Text.Trim.ToLower
            Case "hourly wind ranges"
                If clickedNode.Checked Then
                    ' Turning the hourly winds on returns the display to forecast hour 0 and
                    ' clears both error-ellipse flags, so wind ranges and the error ellipse are
                    ' not drawn together.
                    FcstHour = 0
                    AnalyzedStorm_WantedItems.ErrorEllipse = False
                    AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                    _mapMaster.MapDisplaySettings.DisplayWindRings = True
                Else
                    ' Only the current type is cleared; LastWindDisplayType keeps the colors/rings
                    ' choice, so re-checking the parent or unchecking the ellipse can bring it
                    ' back.
                    WindDisplayType = WindDisplay.NoWindRings
                    _mapMaster.MapDisplaySettings.DisplayWindRings = False
                End If
            Case "colors"
                ' Acts only when this option is the selected one. LastWindDisplayType records it
                ' for the ellipse branch to restore. The rings are redrawn only if the parent
                ' "hourly wind ranges" is checked; otherwise the style is just stored for later.
                If clickedNode.Optioned Then
                    WindDisplayType = WindDisplay.WindDonutsOnly
                    LastWindDisplayType = WindDisplayType
                    If ParentNode.Checked Then Call DoWindRingDisplay()
                End If
            Case "rings"
                If clickedNode.Optioned Then
                    WindDisplayType = WindDisplay.WindRingsOnly
                    LastWindDisplayType = WindDisplayType
                    If ParentNode.Checked Then Call DoWindRingDisplay()
                End If
            Case "72-hr wind swath"
                ' The wind swath excludes every error-ellipse and error-swath flag. Turning it on
                ' clears them all, while turning it off clears only WindSwath and leaves the
                ' others as they were.
                If clickedNode.Checked Then
                    AnalyzedStorm_WantedItems.WindSwath = True
                    AnalyzedStorm_WantedItems.ErrorEllipse = False
                    AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                    AnalyzedStorm_WantedItems.ErrorSwathEXT = False
                    AnalyzedStorm_WantedItems.ErrorSwathPlus34 = False
                    AnalyzedStorm_WantedItems.ErrorSwath = False
                Else
                    AnalyzedStorm_WantedItems.WindSwath = False
                End If
                _mapMaster.MapDisplaySettings.DisplayWindSwath = clickedNode.Checked
                ' The error cones are hidden only when the swath is turned on, so unchecking it
                ' does not bring a cone back.
                If clickedNode.Checked Then
                    _mapMaster.MapDisplaySettings.DisplayErrorCone = False
                    _mapMaster.MapDisplaySettings.DisplayErrorCone34k = False
                End If
                ' The branch redraws and returns here, so the FinalizeMap at the end of the method
                ' is not also run.
                Call FinalizeMap()
                Exit Sub
            Case "120-hr error swath"
                ' Checking the parent turns on the swath flags, then applies each child's current
                ' state. The loop has no Exit For, so the "error swath" and "swath + winds"
                ' children are both visited.
                If clickedNode.Checked Then
                    AnalyzedStorm_WantedItems.ErrorSwath = True
                    AnalyzedStorm_WantedItems.ErrorSwathEXT = True
                    AnalyzedStorm_WantedItems.ErrorSwathPlus34 = False
                    AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                    AnalyzedStorm_WantedItems.WindSwath = False
                    For Each clickednodechild As Syncfusion.Windows.Forms.Tools.TreeNodeAdv In clickedNode.Nodes
                        Dim NodeTextLCaseTrimmed As String = LCase(Trim(clickednodechild.Text))
                        If NodeTextLCaseTrimmed = "error swath" Then
                            ' The child branch flips the cone according to whether it is already
                            ' displayed. When off, it is turned on without the Plus34 extension;
                            ' when on, the swath flags and both cones are cleared.
                            If Not _mapMaster.MapDisplaySettings.DisplayErrorCone Then
                                AnalyzedStorm_WantedItems.ErrorSwath = True
                                AnalyzedStorm_WantedItems.ErrorSwathEXT = True
                                AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                                AnalyzedStorm_WantedItems.WindSwath = False
                                _mapMaster.MapDisplaySettings.DisplayErrorCone = True
                                _mapMaster.MapDisplaySettings.DisplayErrorCone34k = False
                                _mapMaster.MapDisplaySettings.DisplayWindSwath = False
                            Else
                                AnalyzedStorm_WantedItems.ErrorSwath = False
                                AnalyzedStorm_WantedItems.ErrorSwathEXT = False
                                _mapMaster.MapDisplaySettings.DisplayErrorCone = False
                                _mapMaster.MapDisplaySettings.DisplayErrorCone34k = False
                            End If
                        ElseIf NodeTextLCaseTrimmed = "swath + winds" Then
                            ' The Plus34 cone and both Plus34 flags copy the child's option state,
                            ' so the wider extension follows whichever radio is selected.
                            _mapMaster.MapDisplaySettings.DisplayErrorCone34k = clickednodechild.Optioned
                            AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = clickednodechild.Optioned
                            AnalyzedStorm_WantedItems.ErrorSwathPlus34 = clickednodechild.Optioned
                        End If
                    Next
                Else
                    AnalyzedStorm_WantedItems.ErrorSwathEXT = False
                    AnalyzedStorm_WantedItems.ErrorSwath = False
                    AnalyzedStorm_WantedItems.ErrorSwathPlus34 = False
                End If
                ' The cone flag is set from the parent's check after the loop. The wind swath is
                ' hidden only when the parent is checked.
                _mapMaster.MapDisplaySettings.DisplayErrorCone = clickedNode.Checked
                If clickedNode.Checked Then _mapMaster.MapDisplaySettings.DisplayWindSwath = False
                Call FinalizeMap()
                Exit Sub
            Case "hourly error ellipses"
                ' Checking the ellipse saves the current wind display in LastWindDisplayType
                ' before forcing NoWindRings, so that unchecking can restore it. The explanation
                ' dialog opens modally first, unless DontRemindMeHowErrorEllipseWorks is set.
                If clickedNode.Checked Then
                    ' The ellipse starts on the displayed forecast hour.
                    EllipseHr = FcstHour
                    If Not DontRemindMeHowErrorEllipseWorks Then Call InfoForm1.ShowDialog()
                    AnalyzedStorm_WantedItems.ErrorEllipse = True
                    AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                    AnalyzedStorm_WantedItems.WindSwath = False
                    AnalyzedStorm_WantedItems.WindRingEllipse = False
                    AnalyzedStorm_WantedItems.WindDonutEllipse = False
                    LastWindDisplayType = WindDisplayType
                    WindDisplayType = WindDisplay.NoWindRings
                    ' The first selected child decides ErrorEllipsePlus34: "error ellipse" clears
                    ' it and "ellipse + winds" sets it. If neither is selected, the flag keeps the
                    ' False set just above.
                    For Each clickednodechild As Syncfusion.Windows.Forms.Tools.TreeNodeAdv In clickedNode.Nodes
                        Dim NodeTextLCaseTrimmed As String = clickednodechild.Text.Trim.ToLower

                        If NodeTextLCaseTrimmed = "error ellipse" Then
                            If clickednodechild.Optioned Then
                                AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                                Exit For
                            End If
                        ElseIf NodeTextLCaseTrimmed = "ellipse + winds" Then
                            If clickednodechild.Optioned Then
                                AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
                                Exit For
                            End If
                        End If
                    Next
                Else
                    AnalyzedStorm_WantedItems.ErrorEllipse = False
                    AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                    ' The restored wind type decides whether donuts return with the ellipse. The >
                    ' test treats any WindDisplay value ordered after NoWindRings as a ring
                    ' display. For example, restoring WindDonutsOnly sets WindDonutEllipse, while
                    ' restoring NoWindRings leaves it False.
                    WindDisplayType = LastWindDisplayType
                    If WindDisplayType > WindDisplay.NoWindRings Then AnalyzedStorm_WantedItems.WindDonutEllipse = True
                    FcstHour = 0
                End If
                ' SetMenuValues runs before the common FinalizeMap below, because this branch does
                ' not exit early.
                Call SetMenuValues()
            Case "error swath"
                ' Clicking this child directly applies the plain swath whatever the node's state.
                ' It turns on the cone without the Plus34 extension and hides the wind swath.
                AnalyzedStorm_WantedItems.ErrorSwath = True
                AnalyzedStorm_WantedItems.ErrorSwathEXT = True
                AnalyzedStorm_WantedItems.ErrorSwathPlus34 = False
                AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                AnalyzedStorm_WantedItems.WindSwath = False
                _mapMaster.MapDisplaySettings.DisplayErrorCone = True
                _mapMaster.MapDisplaySettings.DisplayErrorCone34k = False
                _mapMaster.MapDisplaySettings.DisplayWindSwath = False
            Case "swath + winds"
                ' Only the newly selected option turns the winds on, as for "colors" and "rings".
                If clickedNode.Optioned Then
                    _mapMaster.MapDisplaySettings.DisplayErrorCone = True
                    _mapMaster.MapDisplaySettings.DisplayErrorCone34k = True
                    AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
                    AnalyzedStorm_WantedItems.ErrorSwathPlus34 = True
                End If
            Case "error ellipse"
                ' Both ellipse options act only when selected and when the parent ellipse node is
                ' checked. Otherwise no flag changes, but the map is still redrawn at the end.
                ' Each option also re-anchors EllipseHr to the current FcstHour.
                If clickedNode.Optioned Then
                    If ParentNode.Checked Then
                        AnalyzedStorm_WantedItems.ErrorEllipse = True
                        AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                        AnalyzedStorm_WantedItems.WindSwath = False
                        AnalyzedStorm_WantedItems.WindRingEllipse = False
                        AnalyzedStorm_WantedItems.WindDonutEllipse = False
                        EllipseHr = FcstHour
                    End If
                End If
            Case "ellipse + winds"
                If clickedNode.Optioned Then
                    If ParentNode.Checked Then
                        AnalyzedStorm_WantedItems.ErrorEllipse = True
                        AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
                        AnalyzedStorm_WantedItems.WindSwath = False
                        AnalyzedStorm_WantedItems.WindRingEllipse = False
                        AnalyzedStorm_WantedItems.WindDonutEllipse = False
                        EllipseHr = FcstHour
                    End If
                End If
            Case "advisory overlays"
                ' Overlays redraw at once and return, skipping the common redraw.
                _mapMaster.MapDisplaySettings.DisplayAdvisoryOverlays = clickedNode.Checked
                Call FinalizeMap()
                Exit Sub
            Case "last 3"
                ' The count is stored even while overlays are hidden; the map is redrawn only when
                ' they are shown. Both paths return, so a hidden-overlay change causes no redraw
                ' at all.
                If clickedNode.Optioned Then
                    _mapMaster.AdvisoryOverlaysCount = 3
                    If _mapMaster.MapDisplaySettings.DisplayAdvisoryOverlays = True Then
                        FinalizeMap()
                    End If
                End If
                Exit Sub
            Case "last 6"
                If clickedNode.Optioned Then
                    _mapMaster.AdvisoryOverlaysCount = 6
                    If _mapMaster.MapDisplaySettings.DisplayAdvisoryOverlays = True Then
                        FinalizeMap()
                    End If
                End If
                Exit Sub
            Case "watches/warnings"
                ' The toolbar button's flat style mirrors the on state, so the tree and the button
                ' show the same choice.
                If clickedNode.Checked Then
                    WarningsWantedOn = True
                    WarningsButton.FlatStyle = FlatStyle.Flat
                    ' The first selected child sets the pair WarnLineOn/WarnFlagsOn: lines gives
                    ' True/False, flags gives False/True, and both gives True/True. With no child
                    ' selected, the previous pair stays.
                    For Each clickednodechild As Syncfusion.Windows.Forms.Tools.TreeNodeAdv In clickedNode.Nodes
                        Dim NodeTextLCaseTrimmed As String = LCase(Trim(clickednodechild.Text))
                        If NodeTextLCaseTrimmed = "lines" Then
                            If clickednodechild.Optioned Then
                                WarnLineOn = True
                                WarnFlagsOn = False
                                Exit For
                            End If
                        ElseIf NodeTextLCaseTrimmed = "flags" Then
                            If clickednodechild.Optioned Then
                                WarnLineOn = False
                                WarnFlagsOn = True
                                Exit For
                            End If
                        ElseIf NodeTextLCaseTrimmed = "lines + flags" Then
                            If clickednodechild.Optioned Then
                                WarnLineOn = True
                                WarnFlagsOn = True
                                Exit For
                            End If
                        End If
                    Next
                Else
                    ' Turning warnings off also drops their legend entry. WarnLineOn and
                    ' WarnFlagsOn keep their values for the next time.
                    WarningsWantedOn = False
                    LabelsWanted.WarningsLegend = False
                    WarningsButton.FlatStyle = FlatStyle.Standard
                End If
                _mapMaster.MapDisplaySettings.DisplayWatchesWarnings = clickedNode.Checked
                Call FinalizeMap()
                Exit Sub
            Case "past track"
                ' The display flag is stored first, so it takes effect on a later draw. The redraw
                ' is skipped only when the storm list on display has no selected storm or
                ' advisory.
                _mapMaster.MapDisplaySettings.DisplayPastTracks = clickedNode.Checked
                If activeStorms.Display Then
                    If activeStorms.SelectedStorm Is Nothing OrElse activeStorms.SelectedStorm.SelectedAdvisory Is Nothing Then Exit Sub
                Else
                    If archiveStorms.SelectedStorm Is Nothing OrElse archiveStorms.SelectedStorm.SelectedAdvisory Is Nothing Then Exit Sub
                End If
            Case "hourly forecast positions"
                _mapMaster.MapDisplaySettings.DisplayHourlyForecasts = clickedNode.Checked
                If activeStorms.Display Then
                    If activeStorms.SelectedStorm Is Nothing OrElse activeStorms.SelectedStorm.SelectedAdvisory Is Nothing Then Exit Sub
                Else
                    If archiveStorms.SelectedStorm Is Nothing OrElse archiveStorms.SelectedStorm.SelectedAdvisory Is Nothing Then Exit Sub
                End If
            Case "actual track ahead"
                ' Sets both the analysis flag and the map flag for the actual track ahead.
                AnalyzedStorm_WantedItems.FutureTrackAhead = clickedNode.Checked
                _mapMaster.MapDisplaySettings.DisplayActualTrack = clickedNode.Checked
            Case "alternate track"
                _mapMaster.MapDisplaySettings.DisplayAlternateTrack = clickedNode.Checked
                ' Unchecking restores the normal track and then falls to the final redraw.
                If Not clickedNode.Checked Then
                    SetNormalTrack()
                Else
                    ' The optioned child is picked by its text, since the two settings trees list
                    ' the children in different orders; any other child resets to the normal track.
                    For lcntr As Integer = 0 To clickedNode.Nodes.Count - 1
                        If clickedNode.Nodes(lcntr).Optioned Then
                            Select Case clickedNode.Nodes(lcntr).Text.Trim.ToLower
                                Case "direct hit"
                                    _mapMaster.MapDisplaySettings.ForecastType = DisplaySettings.Forecast_Types.Alternate_DirectHit
                                    SetDirectHitAltTrack()
                                Case "avg error left"
                                    _mapMaster.MapDisplaySettings.ForecastType = DisplaySettings.Forecast_Types.Alternate_Left
                                    SetLeftAltTrack()
                                Case "avg error right"
                                    _mapMaster.MapDisplaySettings.ForecastType = DisplaySettings.Forecast_Types.Alternate_Right
                                    SetRightAltTrack()
                                Case Else
                                    _mapMaster.MapDisplaySettings.ForecastType = DisplaySettings.Forecast_Types.Normal
                                    _mapMaster.AlternateTrackSelection = mapDraw_ThinkGeoV6.AlternateTrack.Normal
                                    SetNormalTrack()
                            End Select
                        End If
                    Next
                End If
                Call FinalizeMap()
                Exit Sub
            Case "direct hit"
                ' The selection is recorded even when this option was not selected or the
                ' alternate track is hidden. In that case the method returns without a redraw, and
                ' the parent branch uses the stored value when it is next checked.
                _mapMaster.AlternateTrackSelection = mapDraw_ThinkGeoV6.AlternateTrack.DirectHit
                If clickedNode.Optioned AndAlso _mapMaster.MapDisplaySettings.DisplayAlternateTrack Then
                    SetDirectHitAltTrack()
                Else
                    Exit Sub
                End If
            Case "avg error right"
                _mapMaster.AlternateTrackSelection = mapDraw_ThinkGeoV6.AlternateTrack.Right
                If clickedNode.Optioned AndAlso _mapMaster.MapDisplaySettings.DisplayAlternateTrack Then
                    SetRightAltTrack()
                Else
                    Exit Sub
                End If
            Case "avg error left"
                _mapMaster.AlternateTrackSelection = mapDraw_ThinkGeoV6.AlternateTrack.Left
                If clickedNode.Optioned AndAlso _mapMaster.MapDisplaySettings.DisplayAlternateTrack Then
                    SetLeftAltTrack()
                Else
                    Exit Sub
                End If
            Case "graphic..."
                ' Only the "graphic..." node under "wind decay" is handled; under any other parent
                ' the branch does nothing before the final redraw.
                Select Case ParentNodeUCase
                    Case "wind decay"
                        If clickedNode.Checked Then
                            ' The report name is cleared before the chooser opens. ShowDialog
                            ' returns a DialogResult, and its Cancel has the same numeric value as
                            ' MsgBoxResult.Cancel, so the comparison detects a cancelled chooser.
                            ' A cancel returns without redrawing.
                            WantedReportName = ""
                            response = MsgBoxResult.Cancel
                            response = MEOWChooseForm.ShowDialog
                            If response = MsgBoxResult.Cancel Then
                                Exit Sub
                            Else
                                OtherWantedItems.MEOWs = True 'THere is no undo button for this, so neither in SetMenuValues, am making it the same way
                                Call DoWindDecayGraphic()
                                LabelsWanted.MEOWLegend = True
                                Call DoMEOWLegend()
                            End If
                        Else
                            ' Unchecking clears the wanted flag and the legend flag and calls the
                            ' same two routines that turned them on.
                            OtherWantedItems.MEOWs = False
                            Call DoWindDecayGraphic()
                            LabelsWanted.MEOWLegend = False
                            Call DoMEOWLegend()
                        End If
                End Select
            Case "advisory labels"
                ' The advisory labels are driven by both the map flag and AdvisoryLabelsWanted,
                ' and the Labels button's flat style mirrors the check.
                _mapMaster.MapDisplaySettings.DisplayForecastInfoLabels = clickedNode.Checked
                AdvisoryLabelsWanted.AdvisoryLabelsOn = clickedNode.Checked
                If clickedNode.Checked Then
                    LabelsButton.FlatStyle = FlatStyle.Flat
                Else
                    LabelsButton.FlatStyle = FlatStyle.Standard
                End If
            Case "range marks"
                If clickedNode.Checked Then
                    ' Range marks need a center. Without one, the node is unchecked again and the
                    ' method returns before either Display flag is set, so both keep their earlier
                    ' values.
                    If CurrentSetupSettings.Range_Mark.Center Is Nothing Then
                        MsgBox("A range mark center has not been set.  Please set the range mark center by right-clicking at the desired location on the map, and select 'Show Ranges Marks Here'", vbOKOnly, "Range Mark Center Not Set")
                        clickedNode.Checked = False
                        Exit Sub
                    End If
                End If
                CurrentSetupSettings.Range_Mark.Display = clickedNode.Checked
                _mapMaster.MapDisplaySettings.DisplayRangeMarks = clickedNode.Checked
            Case "custom annotation"
                ' Custom annotations are kept both on the map and in OtherWantedItems.
                _mapMaster.MapDisplaySettings.DisplayAnnotateText = clickedNode.Checked
                OtherWantedItems.CustomAnnotations = clickedNode.Checked
            Case "wind tags"
                ' Wind tags are written to the setup settings, OtherWantedItems and the map. This
                ' branch calls FinalizeMap itself and then reaches the common call as well.
                CurrentSetupSettings.DisplayWindTags = clickedNode.Checked
                OtherWantedItems.WindTags = clickedNode.Checked
                _mapMaster.MapDisplaySettings.DisplayWindTags = clickedNode.Checked
                Call FinalizeMap()
            Case "speeds mph"
            Case "speeds knots"
            Case "disclaimers"
                ' The disclaimer label flag simply follows the check.
                If clickedNode.Checked Then
                    LabelsWanted.NHCDisclaimer = True
                Else
                    LabelsWanted.NHCDisclaimer = False
                End If
            Case "city names"
                ' City names are kept both in OtherWantedItems and on the map.
                OtherWantedItems.PlaceNames = clickedNode.Checked
                _mapMaster.MapDisplaySettings.DisplayCityNames = clickedNode.Checked
            Case "lat/lon hacks"
                ' Both paths store the new state and pass it to TurnOnOffLatLonHacks, which
                ' receives the stored flag rather than the node.
                If clickedNode.Checked Then
                    OtherWantedItems.LatLonHacks = True
                    TurnOnOffLatLonHacks(OtherWantedItems.LatLonHacks)
                Else
                    OtherWantedItems.LatLonHacks = False
                    TurnOnOffLatLonHacks(OtherWantedItems.LatLonHacks)
                End If
            Case "toggle arc"
                AnimateTimer.Enabled = False 'Late addition, To prevent two decision arcs from being created during Maximized Mode
                ' These flags are set while the decision arc is toggled and are cleared at the end
                ' of this branch, or with the arc when it is given up.
                SentFromDecArcToggle = True
                SettingMenuValues = True
                _mapMaster.MapDisplaySettings.DisplayDecisionArc = clickedNode.Checked
                If clickedNode.Checked Then

                    ' Without evacuation scenarios no arc can be drawn. The display flag is
                    ' reverted so the map does not expect an arc.
                    If TotalEvacScenarios = 0 Then
                        CurrentItem = "There were no evacuation data files found..check Setup | Plugins"
                        MsgBox(CurrentItem)
                        _mapMaster.MapDisplaySettings.DisplayDecisionArc = False
                        SettingMenuValues = False
                        SentFromDecArcToggle = False
                        Exit Sub
                    End If
                    ' A zero ChosenEvacLocation means no location has been picked yet, so the
                    ' selection dialog opens first; a cancel reverts the toggle as above.
                    If ChosenEvacLocation = 0 Then
                        EvacScenarioSelectForm.ShowDialog()
                        If EvacScenarioSelectForm.DialogResult = Windows.Forms.DialogResult.Cancel Then
                            _mapMaster.MapDisplaySettings.DisplayDecisionArc = False
                            SettingMenuValues = False
                            SentFromDecArcToggle = False
                            Exit Sub
                        End If
                    End If
                    DecisionArcsOn = True
                    Call DoAnalysisPlot()
                    ' Both arc states are reset after DoAnalysisPlot, so a newly toggled arc
                    ' starts neither computed nor locked.
                    DecArcComputed = False
                    DecArcLocked = False
                    LabelsWanted.DecisionArcLegend = True
                Else
                    DecisionArcsOn = False
                    LabelsWanted.DecisionArcLegend = False
                End If
                SettingMenuValues = False
                SentFromDecArcToggle = False
            Case "storm information"
                ' Storm information in the legend and the separate storm info box are exclusive:
                ' checking the legend item hides the box, and unchecking shows it again.
                _mapMaster.LegendItems.StormInfo = clickedNode.Checked
                CurrentSetupSettings.LegendItems.StormInfo = clickedNode.Checked
                _mapMaster.MapDisplaySettings.DisplayStormInfoBox = Not clickedNode.Checked
            Case "watches-warnings"
                ' Each legend item from here on is written to both the live map legend and
                ' CurrentSetupSettings, so the choice is kept in setup as well as on screen.
                _mapMaster.LegendItems.WatchesAndWarnings = clickedNode.Checked
                CurrentSetupSettings.LegendItems.WatchesAndWarnings = clickedNode.Checked
            Case "wind speeds"
                _mapMaster.LegendItems.WindSpeeds = clickedNode.Checked
                CurrentSetupSettings.LegendItems.WindSpeeds = clickedNode.Checked
            Case "wind probabilities"
                _mapMaster.LegendItems.WindProbabilities = clickedNode.Checked
                CurrentSetupSettings.LegendItems.WindProbabilities = clickedNode.Checked
            Case "wind prob locations"
                ' Probability locations are a map layer only and have no setup copy here.
                _mapMaster.MapDisplaySettings.DisplayWindProbabilityLocations = clickedNode.Checked
            Case "storm features"
                _mapMaster.LegendItems.StormFeatures = clickedNode.Checked
                CurrentSetupSettings.LegendItems.StormFeatures = clickedNode.Checked
            Case "nhc disclaimer"
                _mapMaster.LegendItems.NHCDisclaimer = clickedNode.Checked
                CurrentSetupSettings.LegendItems.NHCDisclaimer = clickedNode.Checked
            Case "rain"
                _mapMaster.LegendItems.Rain = clickedNode.Checked
                CurrentSetupSettings.LegendItems.Rain = clickedNode.Checked
            Case "flood outlook"
                _mapMaster.LegendItems.FloodOutlook = clickedNode.Checked
                CurrentSetupSettings.LegendItems.FloodOutlook = clickedNode.Checked
            Case "wind decay"
                _mapMaster.LegendItems.WindDecay = clickedNode.Checked
                CurrentSetupSettings.LegendItems.WindDecay = clickedNode.Checked
            Case "river gages"
                _mapMaster.LegendItems.RiverGages = clickedNode.Checked
                CurrentSetupSettings.LegendItems.RiverGages = clickedNode.Checked
        End Select
        ' This is the common redraw for every branch that did not return early.
        Call FinalizeMap()
    End Sub

    ''' <summary>
    ''' The settings trees' clickable items (AfterSelect): each opens what its text names. Items
    ''' with check boxes or option buttons are handled by GetActiveCheckSettings; the WEB RESOURCES
    ''' links are opened by ActiveSettingsTreeView_AfterSelect itself.
    ''' </summary>
    Private Sub GetActiveSettings(sender As Object, e As System.EventArgs)
        ' The sender is the tree itself; its SelectedNode may be Nothing, for example after the
        ' selection is cleared, so that case is ignored.
        Dim clickedNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = CType(sender, Syncfusion.Windows.Forms.Tools.TreeViewAdv).SelectedNode
        If clickedNode Is Nothing Then Exit Sub
        ' Matching uses the same trimmed, lower-cased text as the check handler. Labels that match
        ' no Case here fall to the BROWSERS test below.
        Select Case clickedNode.Text.Trim.ToLower
            Case "manual edit..."
                ' Modal dialogs like this block the tree until they close, and nothing is redrawn
                ' afterwards.
                ManualEntryForm.ShowDialog()
            Case "advy decoder..."
                DecodeForm.ShowDialog()
            Case "exercise wizard"
                ShowExerciseWizard()
            Case "export plot (.stm)..."
                ExportSTMFile()
            Case "import plot (.stm)..."
                ImportSTMFile()
            Case "export to gis..."
                GISFileForm.ShowDialog()
            ' These four open as their default instances, which the map code (and PrintForm) reads
            ' and writes, and stay open beside the map so that map clicks reach it.
            Case "historical scan..."
                HistoricalScanForm.Show()
            Case "graphics viewer..."
                RasterMapViewerForm.Show()
            Case "measurement..."
                MeasurementForm.Show()
            Case "set default maps..."
                SetDefaultMapsForm.Show()
            Case "pdf reports..."
                PDFReportSelectionForm.ShowDialog()
            Case "set evac options..."
                EvacOptionsForm.ShowDialog()
            Case "arc setup..."
                ' As for Toggle Arc: a drawn arc is recomputed for the location picked.
                If TotalEvacScenarios = 0 Then
                    MsgBox("There were no evacuation data files found..check Setup | Plugins")
                    Exit Sub
                End If
                ' Unlike Toggle Arc, the location dialog always opens here, even when a location
                ' is already chosen. A cancel leaves the current arc and map untouched.
                EvacScenarioSelectForm.ShowDialog()
                If EvacScenarioSelectForm.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
                If DecisionArcsOn Then Call DoAnalysisPlot()
                FinalizeMap(False)
            Case "adjust speed..."
                ' A cancelled speed dialog changes nothing. Otherwise a displayed arc is replotted
                ' at the new speed before the redraw.
                If DecArcSpeedForm.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
                If DecisionArcsOn Then Call DoAnalysisPlot()
                FinalizeMap(False)
            Case "evac clearance..."
                ' The browser stays open beside the map while counties are picked on it.
                ClearanceTimeBrowserForm.Show()
                ' TopMost keeps the browser above the map window while the user clicks on the map.
                ClearanceTimeBrowserForm.TopMost = True
            Case "setup..."
                ' Advisory Labels setup, as the Labels button's right click.
                AdvisoryLabelSetupForm.ShowDialog()
                ' The forecast labels of the selected advisory are removed from whichever storm
                ' list is on display before the redraw. Each list is checked separately, so both
                ' are handled when both are shown.
                If activeStorms.Display AndAlso activeStorms.HasSelectedStorm Then
                    _mapMaster.RemoveForecastLabels(activeStorms.SelectedStorm.SelectedAdvisory)
                End If
                If archiveStorms.Display AndAlso archiveStorms.HasSelectedStorm Then
                    _mapMaster.RemoveForecastLabels(archiveStorms.SelectedStorm.SelectedAdvisory)
                End If
                FinalizeMap(False)
            Case Else
                ' BROWSERS items hold their web address in Tag.
                If clickedNode.Parent IsNot Nothing AndAlso clickedNode.Parent.Text.Trim.ToLower = "browsers" AndAlso clickedNode.Tag IsNot Nothing Then
                    ' The trimmed label is passed along with the address taken from Tag.
                    NavigateWebSite(clickedNode.Tag.ToString(), clickedNode.Text.Trim)
                End If
        End Select
    End Sub

End Class
