' A single click handler shared by the report tabs' buttons and lists. It reads the sender's Name,
' updates form-wide report state, and redraws the report on the tab that sent the click. It first
' finds the tab page whose caption matches the sender's parent Name, then locates that page's
' controls by their Name strings. Risk-profile senders set RPGroup and RPSummaryOn, then call
' DoRiskProfile or DoRiskProfileSummary. Most bottom-button senders set a flag or AnalysisSortType
' and rerun DoAnalysisReport(False), bracketed by JustRefreshTheAnalysis being set True and then
' False. The advisory step buttons move CurrentStormThisRecord and recompute the forecast data
' before redrawing.
Imports System
Imports System.Math
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports Syncfusion.Windows.Forms.Tools
Partial Public Class Ellaza
    Inherits HurrevacBaseForm

#Region "Report Button Clicks"
    ''' <summary>
    ''' The sender is typed Object, so members such as parent, name, Text and AccessibleName are
    ''' bound late, at run time. Every sender therefore needs a Parent that has Name and
    ''' AccessibleName. The risk-profile block runs first for any sender whose lowercased name
    ''' contains "riskprofile". After that, the bottom-button ElseIf chain is tested for every
    ''' sender against exact names.
    ''' </summary>
    Public Sub ReportButtons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Starts as the tab that is showing now. The loop below replaces it with the page whose
        ' Text equals the sender's parent Name. If no page matches, the selected tab is kept.
        Dim CurrentTextAndMapTab As TabPageAdv = TextAndMapTab.SelectedTab
        Dim RiskProfileBoxCountyList As DataGridView = Nothing, RiskProfileBoxCountyListList As ListBox = Nothing, RiskProfileBottomButtonReferencesList As ComboBox = Nothing
        Dim x As Short, PossibleStateNumber As Short = Nothing, DoRepeatReport As Boolean, TribeBasicsTitle As String = "", y As Short
        Dim CountyAndStForThisForm As String = "", TypeOfReportThisForm As String = "", Space As Short
        Dim HeadLineLabel As Label = Nothing, GridTop As Short = Nothing, GraphTop As Short = Nothing, ReportDescription As String = "", GridHeight As Short = Nothing, GraphHeight As Short = Nothing
        Dim LengthOfLabel As Short = Nothing, YOfLabel As Short = Nothing, ReportRadioButtonsVisible As Boolean

        ' CurrentReportName comes from the parent panel's AccessibleName. The bottom Refresh
        ' branch later replaces it with the button's own AccessibleName, and the facility filter
        ' and options branches force a fixed name.
        CurrentReportLocation = ReportLocation.ExistingTab
        CurrentReportName = sender.parent.AccessibleName
        'See which tab we are on
        For Each TextAndMapTabPages As TabPageAdv In TextAndMapTab.TabPages
            ' Matching compares a tab caption with a control Name, so each report panel must be
            ' named exactly like the caption of its tab.
            If TextAndMapTabPages.Text = sender.parent.name Then
                CurrentTextAndMapTab = TextAndMapTabPages
                Exit For
            End If
        Next
        ' If several controls are named "reportlist", the last one found wins. The variable stays
        ' Nothing when the tab has none. The grid-sort and facility-export buttons use this grid.
        For Each reportcontrol As Control In CurrentTextAndMapTab.Controls
            If reportcontrol.Name = "reportlist" Then
                RiskProfileBoxCountyList = DirectCast(reportcontrol, DataGridView)
            End If
        Next
        ' The sender name is lowercased before the test, so the match does not depend on how the
        ' name is cased.
        If VB.InStr(LCase(sender.name), "riskprofile") > 0 Then
            For Each riskprofilecontrol As Control In CurrentTextAndMapTab.Controls
                If riskprofilecontrol.Name = "typeofreportlabel" Then
                    ' Takes the last two characters of the trimmed label text as a state
                    ' abbreviation. For example, a label ending "... FL" gives "FL".
                    ' LoadRiskProfile runs only when that abbreviation differs from
                    ' RiskStateAbbrev, which avoids a reload for the same state.
                    TypeOfReportThisForm = UCase(Trim(VB.Right(Trim(riskprofilecontrol.Text), 2)))
                      If Trim(UCase(TypeOfReportThisForm)) <> Trim(UCase(RiskStateAbbrev)) Then LoadRiskProfile(TypeOfReportThisForm)
                End If
                If riskprofilecontrol.Name = "riskprofileboxcountylist" Then
                    RiskProfileBoxCountyListList = DirectCast(riskprofilecontrol, ListBox)
                    ' The list text is expected to start with a two-letter state abbreviation, a
                    ' separator character, then the place name. The state entries also contain
                    ' "State Profile".
                    CountyAndStForThisForm = RiskProfileBoxCountyListList.Text
                    TypeOfReportThisForm = UCase(VB.Left(Trim(CountyAndStForThisForm), 2))
                    ' A "State Profile" entry selects the state level, and RPCounty takes
                    ' RiskStateFullName. DoRepeatReport becomes True only when the level has 5 or
                    ' more groups, and it controls whether the fifth group button is shown.
                    If VB.InStr(CountyAndStForThisForm, "State Profile") > 0 Then
                        RPLocalOrState = "State"
                        RPCounty = RiskStateFullName
                        RPCountyStateAbbrev = UCase(VB.Left(Trim(CountyAndStForThisForm), 2))
                        If NumberStateGroups < 5 Then
                            DoRepeatReport = False
                        Else
                            DoRepeatReport = True
                        End If
                    Else
                        RPLocalOrState = "Local"
                        ' Drops the first three characters, meaning the abbreviation and its
                        ' separator. For example, "FL Monroe" has length 9, so Right(…, 6) gives
                        ' "Monroe".
                        RPCounty = VB.Right(CountyAndStForThisForm, Len(CountyAndStForThisForm) - 3)
                        RPCountyStateAbbrev = UCase(VB.Left(Trim(CountyAndStForThisForm), 2))
                        If NumberLocalGroups < 5 Then
                            DoRepeatReport = False
                        Else
                            DoRepeatReport = True
                        End If
                    End If
                End If
                If riskprofilecontrol.Name = "riskprofilebottombuttonreferenceslist" Then
                    RiskProfileBottomButtonReferencesList = DirectCast(riskprofilecontrol, ComboBox)
                End If
                If riskprofilecontrol.Name = "headlinelabel" Then
                    HeadLineLabel = DirectCast(riskprofilecontrol, Label)
                End If
            Next
            ' Buttons 2 to 4 likewise follow the chosen level's group count.
            Dim LevelGroups As Integer = If(RPLocalOrState = "State", NumberStateGroups, NumberLocalGroups)
            ' LevelGroups is worked out after the first loop because RPLocalOrState is only set
            ' there. If no county list was found, the value left from an earlier click is used.
            ' For example, with 3 groups, the second and third group buttons show and the fourth
            ' and fifth hide.
            For Each riskprofilecontrol As Control In CurrentTextAndMapTab.Controls
                If riskprofilecontrol.Name = "riskprofilebuttononewayconcerns" Then
                    riskprofilecontrol.Visible = DoRepeatReport
                End If
                If riskprofilecontrol.Name = "riskprofilebuttonstormintensity" Then riskprofilecontrol.Visible = LevelGroups > 1
                If riskprofilecontrol.Name = "riskprofilebuttonevaccharacteristics" Then riskprofilecontrol.Visible = LevelGroups > 2
                If riskprofilecontrol.Name = "riskprofilebuttonotherconsiderations" Then riskprofilecontrol.Visible = LevelGroups > 3
            Next
            ' Picking a list entry starts over at group 1, leaves summary mode and clears
            ' RPSummaryResultsDone before drawing.
            If sender.Name = "riskprofileboxcountylist" Then
                RPGroup = 1
                RPSummaryOn = False
                RPSummaryResultsDone = False
                DoRiskProfile(CurrentTextAndMapTab)
            End If
            ' Each group button maps to an RPGroup number from 1 to 5 and leaves summary mode.
            ' Unlike a list selection, these buttons do not clear RPSummaryResultsDone.
            If sender.name = "riskprofilebuttonriskareadefinition" Then
                RPGroup = 1
                RPSummaryOn = False
                DoRiskProfile(CurrentTextAndMapTab)
            End If
            If sender.name = "riskprofilebuttonstormintensity" Then
                RPGroup = 2
                RPSummaryOn = False
                DoRiskProfile(CurrentTextAndMapTab)
            End If
            If sender.name = "riskprofilebuttonevaccharacteristics" Then
                RPGroup = 3
                RPSummaryOn = False
                DoRiskProfile(CurrentTextAndMapTab)
            End If
            If sender.name = "riskprofilebuttonotherconsiderations" Then
                RPGroup = 4
                RPSummaryOn = False
                DoRiskProfile(CurrentTextAndMapTab)
            End If
            If sender.name = "riskprofilebuttononewayconcerns" Then
                RPGroup = 5
                RPSummaryOn = False
                DoRiskProfile(CurrentTextAndMapTab)
            End If
            ' Summary mode always draws from group 1. Each click flips
            ' RiskProfileSummaryShowAllAdvys, and the button caption names the mode that is now in
            ' effect: "Main Advy" when the flag turns False, "All Advy" when it turns True.
            If sender.name = "riskprofilebottombuttonsummary" Then
                RPGroup = 1
                RPSummaryOn = True
                If RiskProfileSummaryShowAllAdvys Then
                    RiskProfileSummaryShowAllAdvys = False
                    sender.text = "Summary (Main Advy)"
                Else
                    RiskProfileSummaryShowAllAdvys = True
                    sender.text = "Summary (All Advy)"
                End If
                ' Every redraw path in this handler calls ClearProceduresDoneSettings and then
                ' FigureIfLiveOrOld, in that order, before drawing.
                ClearProceduresDoneSettings()
                FigureIfLiveOrOld()
                RPGroup = 1
                RPSummaryResultsDone = False
                ' RPDecisionTimePanelActive is True only for the length of this one
                ' DoRiskProfileSummary call. The refresh and advisory-step paths draw the summary
                ' with it False.
                RPDecisionTimePanelActive = True
                DoRiskProfileSummary(CurrentTextAndMapTab)
                RPDecisionTimePanelActive = False
                HeadLineLabel.Text = GetReportHeadlineLabel()
            End If
            ' Steps forward one advisory record. Past CurrentStormTotalRecords the counter is
            ' clamped back, the handler beeps and exits without redrawing. For example, with 12
            ' records on record 12, the value goes to 13, back to 12, and nothing is recomputed.
            If sender.name = "riskprofilebottombuttonadvyplus" Then
                CurrentStormThisRecord += 1
                If CurrentStormThisRecord > CurrentStormTotalRecords Then
                    CurrentStormThisRecord = CurrentStormTotalRecords
                    Beep()
                    Exit Sub
                End If
                ' Forecast hours, hourly positions and hourly ranges are recomputed in this order
                ' for the newly selected record, before any report is redrawn.
                ComputeFcstHours()
                ComputeHrlyPosits()
                ComputeHrlyRanges()
                ClearProceduresDoneSettings()
                FigureIfLiveOrOld()
                ' The report is redrawn in whichever mode is active. A summary redraw restarts at
                ' group 1, while a group redraw keeps the current RPGroup.
                If RPSummaryOn Then
                    RPGroup = 1
                    RPSummaryResultsDone = False
                    DoRiskProfileSummary(CurrentTextAndMapTab)
                Else
                    DoRiskProfile(CurrentTextAndMapTab)
                End If
                HeadLineLabel.Text = GetReportHeadlineLabel()
            End If
            ' Steps back one record, with the lower limit fixed at 1 rather than 0. Going below 1
            ' clamps, beeps and exits without redrawing.
            If sender.name = "riskprofilebottombuttonadvyminus" Then
                CurrentStormThisRecord -= 1
                If CurrentStormThisRecord < 1 Then
                    CurrentStormThisRecord = 1
                    Beep()
                    Exit Sub
                End If
                ComputeFcstHours()
                ComputeHrlyPosits()
                ComputeHrlyRanges()
                ClearProceduresDoneSettings()
                FigureIfLiveOrOld()
                If RPSummaryOn Then
                    RPGroup = 1
                    RPSummaryResultsDone = False
                    DoRiskProfileSummary(CurrentTextAndMapTab)
                Else
                    DoRiskProfile(CurrentTextAndMapTab)
                End If
                HeadLineLabel.Text = GetReportHeadlineLabel()
            End If
            ' Redraws the current record in the current mode without moving
            ' CurrentStormThisRecord.
            If sender.name = "riskprofilebottombuttonrefresh" Then
                ClearProceduresDoneSettings()
                FigureIfLiveOrOld()
                If RPSummaryOn Then
                    RPGroup = 1
                    RPSummaryResultsDone = False
                    DoRiskProfileSummary(CurrentTextAndMapTab)
                Else
                    DoRiskProfile(CurrentTextAndMapTab)
                End If
                HeadLineLabel.Text = GetReportHeadlineLabel()
            End If
            If sender.name = "riskprofilebottombuttonevacoptions" Then
                EvacOptionsForm.ShowDialog()
            End If
            If sender.name = "riskprofilebottombuttonreferenceslistgo" Then
                ' Searches the loaded state references, indexed from 1, for the first VisibleName
                ' equal to the trimmed combo text. If nothing matches, PossibleStateNumber keeps
                ' its initial value of 0, and that is what gets passed on.
                For x = 1 To NumberOfStateReferencesLoaded
                    If Trim(RiskProfileBottomButtonReferencesList.Text) = RiskProfileStateReferences(x).VisibleName Then
                        PossibleStateNumber = x
                        Exit For
                    End If
                Next
                GetRPResourcesAction(PossibleStateNumber)
            End If
        End If
        If sender.name = "bottombuttonnewlocation" Then
            ' Skipped while CalledFromDoAnalysisReport is True. The current tab index is saved
            ' first so that the new location report can refer back to it.
            If CalledFromDoAnalysisReport = False Then
                PreviousTextAndMapTabIndex = TextAndMapTab.SelectedIndex
                DoAnalysisReport(False)
            End If
        ElseIf sender.name = "bottombuttonevacoptions" Then
            EvacOptionsForm.ShowDialog()
        ElseIf sender.name = "bottombuttonnewscenario" Then
            If CalledFromDoAnalysisReport = False Then
                DoAnalysisReport(False)
            End If
        ElseIf sender.name = "bottombuttonrefresh" Then
            ' LocationSpeedDone is cleared so the refreshed report does not reuse the earlier
            ' location-speed result. Select Case compares the trimmed, lowercased AccessibleName,
            ' so the Case strings must stay lowercase.
            JustRefreshTheAnalysis = True
            LocationSpeedDone = False
            CurrentReportName = sender.AccessibleName
            Select Case CurrentReportName.Trim.ToLower
                Case "evacuation timing single location"
                    Dim senderButton As Button = CType(sender, Button)
                    If senderButton IsNot Nothing AndAlso senderButton.Parent IsNot Nothing Then
                        ' Val turns the description text into a number, and text that is not
                        ' numeric gives 0.
                        ChosenEvacLocation = Val(senderButton.Parent.AccessibleDescription)                      ' Preserve chosen location when we hit refresh button
                    End If
                    For Each AnalysisControl As Control In CurrentTextAndMapTab.Controls
                        If AnalysisControl.Name = "bottombuttontimeline" Then
                            ' The timeline button is enabled only when
                            ' CurrentSetupSettings.TimeLines has at least one entry. The loop
                            ' stops at the first control with that name.
                            AnalysisControl.Enabled = CurrentSetupSettings.TimeLines.Length <> 0
                            Exit For
                        End If
                    Next
                Case "wind timing for single location"
                    ' The wind reports keep the chosen county index in the button's
                    ' AccessibleDefaultActionDescription, and it is read back here before the
                    ' rerun.
                    SelectedCounty = Val(sender.AccessibleDefaultActionDescription)
                Case "wind probabilities single location", "wind probabilities single location graph"
                    SelectedCounty = Val(sender.AccessibleDefaultActionDescription)
                Case "facility timing details"
                    Dim ChosenCat As Short
                    For Each facilitycontrol As Control In CurrentTextAndMapTab.Controls
                        If facilitycontrol.Name = "bottombuttonfacilitycategoryused" Then
                            ' The category digit is read at four characters past the start of
                            ' "CAT". The items are built with Str(x), which adds a leading space
                            ' to positive numbers, giving text such as "CAT 3 (user selected)".
                            ' Here "CAT" is found at position 1 and Mid(text, 5, 1) gives "3".
                            Dim InStringPosit As Short = InStr(facilitycontrol.Text, "CAT")
                            ChosenCat = Val(Mid(facilitycontrol.Text, InStringPosit + 4, 1))
                            Dim facilitycategoryusedcombobox As ComboBox = DirectCast(facilitycontrol, ComboBox)
                            Dim s As String
                            s = ""
                            ' The five items are rebuilt on every refresh. The one matching
                            ' MaxForecastCatThisAdvisory is labelled as the forecast category, and
                            ' the others as user selected. The selection is then restored by
                            ' index: category 3 becomes SelectedIndex 2.
                            facilitycategoryusedcombobox.Items.Clear()
                            For x = 1 To 5
                                s = "CAT" & Str(x) & " (user selected)"
                                If x = MaxForecastCatThisAdvisory Then s = "CAT" & Str(x) & " (NHC forecast)"
                                facilitycategoryusedcombobox.Items.Add((s))
                            Next
                            facilitycategoryusedcombobox.SelectedIndex = ChosenCat - 1
                        End If
                    Next
                    ' EvacScenario is indexed from 0 up to TotalEvacScenarios minus 1. Each
                    ' scenario gets the chosen category in both SSCat and UserSSCat.
                    For x = 0 To TotalEvacScenarios - 1
                        EvacScenario(x).SSCat = ChosenCat
                        EvacScenario(x).UserSSCat = ChosenCat
                        'Causes all Confidence Ranges to be set to the new Category (not sure if we should do this when User has Forecast on)
                        EvacScenario(x).RPCatChanged = True
                    Next
            End Select
            ' Every Refresh case falls through to the same rerun, so the wind and facility cases
            ' only prepare state for it.
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttontimeline" Then
            ' Flips TimeLineOn, and the caption shows the state that is now in effect before the
            ' analysis reruns.
            If TimeLineOn = False Then
                TimeLineOn = True
                sender.Text = "Timeline (ON)"
            Else
                TimeLineOn = False
                sender.Text = "Timeline (OFF)"
            End If
            JustRefreshTheAnalysis = True
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonerrorcone" Then
            ' Sets both the evacuation and the wind error-cone flags. Only the "all items" button
            ' clears them again.
            JustRefreshTheAnalysis = True
            EvacEffectsErrorCone = True
            WindEffectsErrorCone = True
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonallrainitems" Then
            ' The rain and flood buttons come in pairs. "All" sets QPFLocalAreas or
            ' FloodLocalAreas to False, and "locals only" sets it to True. Each pair touches only
            ' its own flag.
            JustRefreshTheAnalysis = True
            QPFLocalAreas = False
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonallflooditems" Then
            JustRefreshTheAnalysis = True
            FloodLocalAreas = False
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonlocalsrainonly" Then
            JustRefreshTheAnalysis = True
            QPFLocalAreas = True
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonlocalsfloodonly" Then
            JustRefreshTheAnalysis = True
            FloodLocalAreas = True
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonsortbyraintotal" Then
            ' The grid sorts reorder rows already shown and do not rerun DoAnalysisReport.
            ' RiskProfileBoxCountyList is the tab's "reportlist" grid, or Nothing if the tab has
            ' none. The rain sorts record their sort type, which the report's Refresh keeps.
            AnalysisSortType = 6
            SortThisGrid(RiskProfileBoxCountyList, 6, 4)
        ElseIf sender.name = "bottombuttonsortbyfloodtotal" Then
            ' Unlike the rain-total sort, this flood-total sort does not record an
            ' AnalysisSortType.
            SortThisGrid(RiskProfileBoxCountyList, 1, 1)
        ElseIf sender.name = "bottombuttonlocalserroronly" Then
            JustRefreshTheAnalysis = True
            ErrorSwathLocalAreas = True
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonlocalscloseapchonly" Then
            JustRefreshTheAnalysis = True
            ClosestApchLocalAreas = True
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonlocalsmeowonly" Then
            JustRefreshTheAnalysis = True
            MEOWEffectsLocalAreas = True
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonallitems" Then
            ' Clears the wind and evacuation error-cone flags, MEOWEffectsLocalAreas and
            ' ClosestApchLocalAreas. It leaves ErrorSwathLocalAreas, QPFLocalAreas and
            ' FloodLocalAreas as they are, and ErrorSwathLocalAreas has its own "all error items"
            ' button.
            JustRefreshTheAnalysis = True
            WindEffectsErrorCone = False
            MEOWEffectsLocalAreas = False
            EvacEffectsErrorCone = False
            ClosestApchLocalAreas = False
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonallerroritems" Then
            JustRefreshTheAnalysis = True
            ErrorSwathLocalAreas = False
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonerrorpluswinds" Then
            JustRefreshTheAnalysis = True
            ' Each click flips DoAvgErrorPlus34Kt, then reruns the analysis.
            If DoAvgErrorPlus34Kt Then
                DoAvgErrorPlus34Kt = False
            Else
                DoAvgErrorPlus34Kt = True
            End If
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonsortearliest" Then
            JustRefreshTheAnalysis = True
            ' These buttons choose a sort by code: earliest 1, closest 2, alphabetical 3, mobilize
            ' 4, close 5, strongest 6. The rain-grid sorts reuse codes 6 and 3.
            AnalysisSortType = 1
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonsortmobilize" Then
            JustRefreshTheAnalysis = True
            AnalysisSortType = 4
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonsortstrongest" Then
            JustRefreshTheAnalysis = True
            AnalysisSortType = 6
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonsortclose" Then
            JustRefreshTheAnalysis = True
            AnalysisSortType = 5
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonfacilityfilter" Then
            JustRefreshTheAnalysis = True
            ' The filter dialog is modal, so FacilityFilter is read only after it closes. The
            ' caption shows "SOME" when ListSelectedOnly is set and "ALL" otherwise.
            FacilityFilterForm.ShowDialog()
            If FacilityFilter.ListSelectedOnly Then
                sender.Text = "Filter (SOME)"
            Else
                sender.Text = "Filter (ALL)"
            End If
            ' The report name is forced so that the rerun always produces the facility report,
            ' whatever the parent's AccessibleName holds.
            CurrentReportName = "Facility Timing Details"
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonfacilityexport1" Then
            ' Exports the tab's "reportlist" grid together with FacilityData.
            WriteFacilitiesToFile(RiskProfileBoxCountyList, FacilityData)
        ElseIf sender.name = "bottombuttonfacilityoptions" Then
            FacilityOptionsForm.ShowDialog()
            JustRefreshTheAnalysis = True
            CurrentReportName = "Facility Timing Details"
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "facilitybottombuttonadvyplus" Then
            ' Uses the same clamping and recompute order as the risk-profile step buttons, so an
            ' out-of-range step beeps and changes nothing else.
            CurrentStormThisRecord += 1
            If CurrentStormThisRecord > CurrentStormTotalRecords Then
                CurrentStormThisRecord = CurrentStormTotalRecords
                Beep()
                Exit Sub
            End If
            ComputeFcstHours()
            ComputeHrlyPosits()
            ComputeHrlyRanges()
            ClearProceduresDoneSettings()
            FigureIfLiveOrOld()

            Dim ChosenCat As Short
            ' After stepping, the category combo is rebuilt so its forecast label follows
            ' MaxForecastCatThisAdvisory for the new record. The category already shown is kept
            ' and copied into every evacuation scenario before the rerun.
            For Each AnalysisControl As Control In CurrentTextAndMapTab.Controls
                If AnalysisControl.Name = "bottombuttonfacilitycategoryused" Then
                    Dim InStringPosit As Short = InStr(AnalysisControl.Text, "CAT")
                    ChosenCat = Val(Mid(AnalysisControl.Text, InStringPosit + 4, 1))
                    Dim facilitycategoryusedcombobox As ComboBox = DirectCast(AnalysisControl, ComboBox)
                    Dim s As String
                    s = ""
                    facilitycategoryusedcombobox.Items.Clear()
                    For x = 1 To 5
                        s = "CAT" & Str(x) & " (user selected)"
                        If x = MaxForecastCatThisAdvisory Then s = "CAT" & Str(x) & " (NHC forecast)"
                        facilitycategoryusedcombobox.Items.Add((s))
                    Next
                    facilitycategoryusedcombobox.SelectedIndex = ChosenCat - 1
                End If
            Next
            For x = 0 To TotalEvacScenarios - 1
                EvacScenario(x).SSCat = ChosenCat
                EvacScenario(x).UserSSCat = ChosenCat
                'Causes all Confidence Ranges to be set to the new Category (not sure if we should do this when User has Forecast on)
                EvacScenario(x).RPCatChanged = True
            Next
            JustRefreshTheAnalysis = True
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "facilitybottombuttonadvyminus" Then
            ' The lower limit is 1. Below it the counter is clamped, the handler beeps and exits
            ' before any recompute or rerun.
            CurrentStormThisRecord -= 1
            If CurrentStormThisRecord < 1 Then
                CurrentStormThisRecord = 1
                Beep()
                Exit Sub
            End If
            ComputeFcstHours()
            ComputeHrlyPosits()
            ComputeHrlyRanges()
            ClearProceduresDoneSettings()
            FigureIfLiveOrOld()

            Dim ChosenCat As Short
            For Each AnalysisControl As Control In CurrentTextAndMapTab.Controls
                If AnalysisControl.Name = "bottombuttonfacilitycategoryused" Then
                    Dim InStringPosit As Short = InStr(AnalysisControl.Text, "CAT")
                    ChosenCat = Val(Mid(AnalysisControl.Text, InStringPosit + 4, 1))
                    Dim facilitycategoryusedcombobox As ComboBox = DirectCast(AnalysisControl, ComboBox)
                    Dim s As String
                    s = ""
                    facilitycategoryusedcombobox.Items.Clear()
                    For x = 1 To 5
                        s = "CAT" & Str(x) & " (user selected)"
                        If x = MaxForecastCatThisAdvisory Then s = "CAT" & Str(x) & " (NHC forecast)"
                        facilitycategoryusedcombobox.Items.Add((s))
                    Next
                    facilitycategoryusedcombobox.SelectedIndex = ChosenCat - 1
                End If
            Next
            For x = 0 To TotalEvacScenarios - 1
                EvacScenario(x).SSCat = ChosenCat
                EvacScenario(x).UserSSCat = ChosenCat
                'Causes all Confidence Ranges to be set to the new Category (not sure if we should do this when User has Forecast on)
                EvacScenario(x).RPCatChanged = True
            Next
            JustRefreshTheAnalysis = True
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonsortclosest" Then
            JustRefreshTheAnalysis = True
            AnalysisSortType = 2
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonsortalphabetical" Then
            JustRefreshTheAnalysis = True
            AnalysisSortType = 3
            DoAnalysisReport(False)
            JustRefreshTheAnalysis = False
        ElseIf sender.name = "bottombuttonsortalphabeticalrain" Then
            ' The alphabetical rain sort records code 3, the same code as the full alphabetical
            ' sort. The flood version below only reorders the grid.
            AnalysisSortType = 3
            SortThisGrid(RiskProfileBoxCountyList, 3, 0)
        ElseIf sender.name = "bottombuttonsortalphabeticalflood" Then
            SortThisGrid(RiskProfileBoxCountyList, 3, 0)
        ElseIf sender.name = "explanationtoggle" Then
            '-----------------------------------------
            'Figures out where grid and graph go, present or not present
            '-----------------------------------------
            Dim x1 As Short, CautionRightBorderPosit As Short, ComboLeftBorderPosit As Short, YValueOfThing As Short, y2 As Short, ExplanationHeadLinePresent As Boolean, RiskProfileEMLogoBox As PictureBox = Nothing, LengthOfTheLabel As Short, HeightOfReportRadioButtons As Short, AHeight As Short, GridBottom As Short
            ' ExplanationHeadLinePresent ends up True when the explanation headline is hidden
            ' right now. It therefore means "show the explanation after this toggle", and each
            ' click flips all four explanation and caution labels together.
            For Each AnalysisControl As Control In CurrentTextAndMapTab.Controls
                If AnalysisControl.Name = "explanationheadlinelabel" Then
                    If AnalysisControl.Visible = False Then
                        ExplanationHeadLinePresent = True
                        Exit For
                    End If
                End If
            Next
            For Each AnalysisControl As Control In CurrentTextAndMapTab.Controls
                If AnalysisControl.Name = "explanationheadlinelabel" Then
                    If ExplanationHeadLinePresent Then
                        AnalysisControl.Visible = True
                    Else
                        AnalysisControl.Visible = False
                    End If
                End If
                If AnalysisControl.Name = "explanationlabel" Then
                    If ExplanationHeadLinePresent Then
                        AnalysisControl.Visible = True
                    Else
                        AnalysisControl.Visible = False
                    End If
                    ' Label bottoms are read whether or not a label is visible. AHeight keeps the
                    ' largest bottom seen, and it is updated on every pass of the loop.
                    YValueOfThing = AnalysisControl.Top + AnalysisControl.Height
                End If
                If AnalysisControl.Name = "cautionaryheadlinelabel" Then
                    If ExplanationHeadLinePresent Then
                        AnalysisControl.Visible = True
                    Else
                        AnalysisControl.Visible = False
                    End If
                End If
                If AnalysisControl.Name = "cautionarylabel" Then
                    If ExplanationHeadLinePresent Then
                        AnalysisControl.Visible = True
                    Else
                        AnalysisControl.Visible = False
                    End If
                    YValueOfThing = AnalysisControl.Top + AnalysisControl.Height
                End If
                If AnalysisControl.Name = "riskprofileemlogobox" Then
                    RiskProfileEMLogoBox = DirectCast(AnalysisControl, PictureBox)
                End If
                If YValueOfThing > AHeight Then
                    AHeight = YValueOfThing
                End If
            Next
            ' When the explanation is shown, the grid and graphs start 10 pixels under the lowest
            ' label. Otherwise they start at a fixed top of 85. Height fills the tab minus a
            ' 10-pixel gap and ReportBottomButtonHeight. For example, a tab height of 600, AHeight
            ' of 200 and button height of 30 give Top 210, Height 350 and GridBottom 560.
            For Each AnalysisControl As Control In CurrentTextAndMapTab.Controls
                If AnalysisControl.Name = "reportlist" Then
                    If ExplanationHeadLinePresent Then
                        AnalysisControl.Top = AHeight + 10
                        AnalysisControl.Height = TextAndMapTab.SelectedTab.Height - AnalysisControl.Top - 10 - ReportBottomButtonHeight
                        GridBottom = AnalysisControl.Bottom
                    Else
                        AnalysisControl.Top = 85
                        AnalysisControl.Height = TextAndMapTab.SelectedTab.Height - AnalysisControl.Top - 10 - ReportBottomButtonHeight
                        GridBottom = AnalysisControl.Bottom
                    End If
                End If
                'Figures out where graph goes, present or not present
                If AnalysisControl.Name = "reportgraph" Then
                    If ExplanationHeadLinePresent Then
                        AnalysisControl.Top = AHeight + 10
                        AnalysisControl.Height = TextAndMapTab.SelectedTab.Height - AnalysisControl.Top - 10 - ReportBottomButtonHeight
                        GridBottom = AnalysisControl.Bottom
                    Else
                        AnalysisControl.Top = 85
                        AnalysisControl.Height = TextAndMapTab.SelectedTab.Height - AnalysisControl.Top - 10 - ReportBottomButtonHeight
                        GridBottom = AnalysisControl.Bottom
                    End If
                    ' The location-speed graph is reloaded after being resized so it draws to its
                    ' new size.
                    LoadLocationSpeedIntoGraph(AnalysisControl)
                End If
                ' The risk-profile graph is redrawn in the current mode. Continue For keeps it out
                ' of the "riskprofile" offset below, because its Top has already been set.
                If AnalysisControl.Name = "riskprofilegraph" Then
                    If ExplanationHeadLinePresent Then
                        AnalysisControl.Top = AHeight + 10
                        AnalysisControl.Height = TextAndMapTab.SelectedTab.Height - AnalysisControl.Top - 10 - ReportBottomButtonHeight
                        GridBottom = AnalysisControl.Bottom
                    Else
                        AnalysisControl.Top = 85
                        AnalysisControl.Height = TextAndMapTab.SelectedTab.Height - AnalysisControl.Top - 10 - ReportBottomButtonHeight
                        GridBottom = AnalysisControl.Bottom
                        ' With the explanation hidden, the logo box is made square by setting its
                        ' height equal to its width.
                        RiskProfileEMLogoBox.Height = RiskProfileEMLogoBox.Width
                    End If
                    If RPSummaryOn Then
                        RPGroup = 1
                        RPSummaryResultsDone = False
                        DoRiskProfileSummary(CurrentTextAndMapTab)
                    Else
                        DoRiskProfile(CurrentTextAndMapTab)
                    End If
                    Continue For
                End If
                ' Every other control whose name contains "riskprofile", the logo box included,
                ' moves by |85 - AHeight| + 10 - 97. For example, AHeight 300 gives 128 pixels
                ' down when shown and 128 up when hidden. Two toggles return the controls to their
                ' places as long as the label geometry has not changed in between.
                If InStr(AnalysisControl.Name, "riskprofile") > 0 Then
                    If ExplanationHeadLinePresent Then
                        LengthOfLabel = Abs(85 - AHeight) + 10 - 97
                        AnalysisControl.Top += LengthOfLabel
                        RiskProfileEMLogoBox.Visible = False
                    Else
                        LengthOfLabel = Abs(85 - AHeight) + 10 - 97
                        AnalysisControl.Top -= LengthOfLabel
                        RiskProfileEMLogoBox.Visible = True
                    End If
                End If
            Next
            ' Controls whose names contain "bottombutton", including the risk-profile bottom
            ' buttons, go 5 pixels below GridBottom. The references-list label also contains that
            ' text, so the second test then overrides it to 10 pixels above GridBottom. For
            ' example, a GridBottom of 560 puts the buttons at 565 and the label at 550.
            For Each AnalysisControl As Control In CurrentTextAndMapTab.Controls
                If InStr(AnalysisControl.Name, "bottombutton") > 0 Then
                    AnalysisControl.Top = (GridBottom + 5)
                End If
                If InStr(AnalysisControl.Name, "bottombuttonreferenceslistlabel") > 0 Then
                    AnalysisControl.Top = (GridBottom - 10)
                End If
            Next
        End If

    End Sub
#End Region

End Class
