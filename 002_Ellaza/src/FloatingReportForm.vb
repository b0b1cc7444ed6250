''' <summary>
''' Hosts one analysis report in its own window. LoadAnalysisForm builds the header labels, a hidden
''' explanation panel, a data grid or picture box and a row of buttons for that report, and wires
''' most of them to FloatingReportButtons_Click. That handler tells controls apart only by their
''' Name strings. It changes shared module-level settings such as sort type, area filters, timeline,
''' forecast category or advisory record, then rebuilds the report through DoAnalysisReport,
''' DoRiskProfile or DoRiskProfileSummary, or reorders the grid in place. The form's AccessibleName
''' carries the report name from the builder to the handler, and layout code moves controls whose
''' names contain "bottombutton" or "riskprofile". ResizeEnd and AdjustFloatingReportWidth keep the
''' grid or graph filling the window with the button row just under it, and closing the form marks
''' the report as no longer shown.
''' </summary>
Public Class FloatingReportForm

    ''' <summary>
    ''' Shared event handler for the controls LoadAnalysisForm creates: Click for the buttons,
    ''' SelectedIndexChanged for the county and resource lists, and Resize for the risk profile
    ''' graph. It runs a chain of If tests on sender.name, and most branches end in Return, so
    ''' normally only one action runs per event. Risk profile controls share one block because their
    ''' names all contain "riskprofile". The explanation toggle comes last and also reflows the
    ''' layout.
    ''' </summary>
    Private Sub FloatingReportButtons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim i As Short
        Dim ii As Short
        Dim HeightOfNextControl As Short
        Dim Tempstr As String
        Dim BottomOfReportList As Short
        Dim BottomOfControls As Short
        Dim ShowExplanation As Boolean
        Dim CountyCatThis As Short
        Dim CountyCatNow As Short
        Dim HeadlineLabel As Windows.Forms.Label
        Dim Cat1ComboBox As Windows.Forms.ComboBox = Nothing
        Dim localstatebox As Windows.Forms.ListBox = Nothing
        Dim ComboBR As Windows.Forms.ComboBox
        Dim SelectedTabPage As Windows.Forms.TabPage = Nothing

        Dim ctl As Windows.Forms.Control

        Dim DatGrid As Windows.Forms.DataGridView = Nothing

        Cat1ComboBox = Nothing
        localstatebox = Nothing
        HeadlineLabel = Nothing

        ' Set on every event, before any rebuild starts, so the shared location value names this
        ' window while the handler runs; FormClosed puts it back to 0.
        CurrentReportLocation = ReportLocation.Floating '0-hidden, 1-In Ellaza report tab., 2=In floating Report form
        ' The form's AccessibleName holds the report it shows (LoadAnalysisForm).
        CurrentReportName = Me.AccessibleName

        ' Find the report grid by name. DatGrid stays Nothing if no control is called
        ' "reportlist"; only the in-place sorts and the facility export below use it.
        For Each ctl In Me.Controls
            If ctl.Name = "reportlist" Then
                DatGrid = ctl
                Exit For
            End If
        Next

        ' Both buttons start a fresh report rather than refreshing this one. The main window's
        ' selected tab index is saved first, and DoAnalysisReport is called without setting
        ' JustRefreshTheAnalysis.
        If sender.name = "bottombuttonnewlocation" Or sender.name = "bottombuttonnewscenario" Then   'New Location (created after a user clicks on a feature) or New Scenario, will call up a new screen
            PreviousTextAndMapTabIndex = Ellaza.TextAndMapTab.SelectedIndex  'Store the main form report type
            DoAnalysisReport(0)
            Return
        End If

        If sender.name = "printbutton" Then
            ' The print form prints this window's report; the main window's print choice is put back after.
            Dim MainPrintSelection As TypeOfPrint = PrintSelection
            PrintCalledFromFloatingReport = True
            ' ShowDialog is modal, so PrintCalledFromFloatingReport is True only while the print
            ' form is open.
            PrintForm.ShowDialog()
            PrintCalledFromFloatingReport = False
            PrintSelection = MainPrintSelection
            Return
        End If

        ' Refresh: the button's AccessibleName holds the report name set by LoadAnalysisForm, and
        ' that name becomes CurrentReportName. A few reports re-read a value before the rebuild.
        ' The Select Case compares the trimmed lower-case name, so only the exact names listed
        ' match, and the "-Summary" variants go straight to the rebuild.
        If sender.name = "bottombuttonrefresh" Then
            ' JustRefreshTheAnalysis is True only around the DoAnalysisReport call and is reset to
            ' False right after it. Every rebuilding branch below uses the same bracket.
            JustRefreshTheAnalysis = True
            CurrentReportName = sender.AccessibleName
            Select Case CurrentReportName.Trim.ToLower

                Case "evacuation timing single location" 'Have to see if user selected a new forecast CAT value

                    ' The button was added to this form's Controls, so its Parent is the form, and
                    ' the location number is read from the form's AccessibleDescription. Val turns
                    ' text that is not numeric into 0.
                    Dim myButton As Button = CType(sender, Button)
                    If Not myButton Is Nothing Then
                        If Not myButton.Parent Is Nothing Then ChosenEvacLocation = CShort(Val(myButton.Parent.AccessibleDescription))
                    End If
                    ' Enable the timeline toggle only when timelines are set up, the same test
                    ' LoadAnalysisForm uses when it builds the button.
                    For Each ctl In Me.Controls
                        If ctl.Name = "bottombuttontimeline" Then
                            ctl.Enabled = CurrentSetupSettings.TimeLines.Length <> 0
                            Exit For
                        End If
                    Next
                Case "wind timing for single location"
                    ' The county number for the wind timing report comes from the refresh button's
                    ' AccessibleDefaultActionDescription, converted through Val.
                    SelectedCounty = CShort(Val(sender.AccessibleDefaultActionDescription))
                Case "facility timing details"
                    ' Read the chosen category back from the combo box text, rebuild its five
                    ' items and reselect the same one. Example: Str adds a leading space to
                    ' positive numbers, so the text is "CAT 3 (user selected)". "CAT" is found at
                    ' position 1, Mid takes the character at 5, which gives 3 and SelectedIndex 2.
                    For Each ctl In Me.Controls
                        If ctl.Name = "bottombuttonfacilitycategoryused" Then
                            CountyCatThis = CShort(InStr(ctl.Text, "CAT", CompareMethod.Binary))
                            CountyCatNow = CShort(Val(Mid(ctl.Text, CountyCatThis + 4, 1)))
                            Cat1ComboBox = ctl
                            Tempstr = ""
                            Cat1ComboBox.Items.Clear()
                            For i = 1 To 5
                                Tempstr = "CAT" & Str(i) & " (user selected)"
                                ' Only the entry equal to MaxForecastCatThisAdvisory is labelled
                                ' as the forecast. A value outside 1 to 5 leaves all five labelled
                                ' as user selected.
                                If i = MaxForecastCatThisAdvisory Then Tempstr = "CAT" & Str(i) & " (NHC forecast)"
                                Cat1ComboBox.Items.Add(Tempstr)
                            Next
                            ' Clearing Items drops the selection, so it is set again from the
                            ' parsed number. A parsed 0 would give -1, which leaves nothing
                            ' selected.
                            Cat1ComboBox.SelectedIndex = CountyCatNow - 1
                        End If
                    Next
                    ' Push the chosen category into each evacuation scenario, indexes 0 to
                    ' TotalEvacScenarios - 1, as both the category and the user category, and flag
                    ' each as changed before the rebuild.
                    For i = 0 To TotalEvacScenarios - 1
                        EvacScenario(i).SSCat = CountyCatNow
                        EvacScenario(i).UserSSCat = CountyCatNow
                        EvacScenario(i).RPCatChanged = True
                    Next
            End Select
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        ' Flip the timeline setting, show the new state in the button text and rebuild.
        If sender.name = "bottombuttontimeline" Then
            If TimeLineOn = False Then
                TimeLineOn = True
                sender.Text = "Timeline (ON)"
            Else
                TimeLineOn = False
                sender.Text = "Timeline (OFF)"
            End If
            JustRefreshTheAnalysis = True
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If
        ' Both cone flags are set together. They are cleared by bottombuttonallitems and by
        ' bottombuttonallerroritems.
        If sender.name = "bottombuttonerrorcone" Then
            JustRefreshTheAnalysis = True
            EvacEffectsErrorCone = True
            WindEffectsErrorCone = True
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        ' Limits the rain report to local areas. Its "All Items" button, bottombuttonallrainitems,
        ' clears the flag again.
        If sender.name = "bottombuttonlocalsrainonly" Then
            JustRefreshTheAnalysis = True
            QPFLocalAreas = True
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If
        ' Limits the flood report to local areas. bottombuttonallflooditems clears the flag again.
        If sender.name = "bottombuttonlocalsfloodonly" Then
            JustRefreshTheAnalysis = True
            FloodLocalAreas = True
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        ' The rain and flood sorts reorder the existing grid in place with SortThisGrid and do not
        ' rerun the analysis. Other reports sort by setting AnalysisSortType and rebuilding; the rain
        ' sorts record theirs too, which the report's Refresh keeps.
        If sender.name = "bottombuttonsortbyraintotal" Then
            AnalysisSortType = 6
            SortThisGrid(DatGrid, 6, 4)
            Return
        End If
        If sender.name = "bottombuttonsortbyfloodtotal" Then
            SortThisGrid(DatGrid, 1, 1)
            Return
        End If
        If sender.name = "bottombuttonsortalphabeticalrain" Then
            AnalysisSortType = 3
            SortThisGrid(DatGrid, 3, 0)
            Return
        End If
        If sender.name = "bottombuttonsortalphabeticalflood" Then
            SortThisGrid(DatGrid, 3, 0)
            Return
        End If

        ' These two clear only their own report's local-area flag and leave the other area flags
        ' as they are.
        If sender.name = "bottombuttonallrainitems" Then
            JustRefreshTheAnalysis = True
            QPFLocalAreas = False
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If
        If sender.name = "bottombuttonallflooditems" Then
            JustRefreshTheAnalysis = True
            FloodLocalAreas = False
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        ' The error swath and closest-approach reports limit to local areas through their own
        ' flags. bottombuttonallerroritems clears the first and bottombuttonallitems clears the
        ' second.
        If sender.name = "bottombuttonlocalserroronly" Then
            JustRefreshTheAnalysis = True
            ErrorSwathLocalAreas = True
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If
        If sender.name = "bottombuttonlocalscloseapchonly" Then
            JustRefreshTheAnalysis = True
            ClosestApchLocalAreas = True
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If
        ' Clears the error swath local flag and both cone flags, but leaves ClosestApchLocalAreas
        ' and MEOWEffectsLocalAreas untouched.
        If sender.name = "bottombuttonallerroritems" Then
            JustRefreshTheAnalysis = True
            ErrorSwathLocalAreas = False
            EvacEffectsErrorCone = False
            WindEffectsErrorCone = False
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        ' Flips DoAvgErrorPlus34Kt on each click. The button text never changes, so the current
        ' state shows only in the rebuilt report.
        If sender.name = "bottombuttonerrorpluswinds" Then
            JustRefreshTheAnalysis = True
            If DoAvgErrorPlus34Kt = True Then
                DoAvgErrorPlus34Kt = False
            Else
                DoAvgErrorPlus34Kt = True
            End If
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        ' Sort codes stored in AnalysisSortType by this handler: 1 earliest, 2 closest, 3
        ' alphabetical, 4 mobilize, 5 close, 6 strongest. Facility reports start at 0. The
        ' rebuilding sort buttons store their code and call DoAnalysisReport, which orders the
        ' rows.
        If sender.name = "bottombuttonsortstrongest" Then
            JustRefreshTheAnalysis = True
            AnalysisSortType = 6    'order by strongest wind
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        If sender.name = "bottombuttonsortbyraintotal" Then
            JustRefreshTheAnalysis = True
            AnalysisSortType = 6    'order by strongest wind
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        ' Restricts the MEOW effects report to local areas; bottombuttonallitems clears the flag.
        If sender.name = "bottombuttonlocalsmeowonly" Then
            JustRefreshTheAnalysis = True
            MEOWEffectsLocalAreas = True
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        ' Resets the evacuation and wind cone flags, the MEOW local flag and the closest-approach
        ' local flag. The error swath, rain and flood local flags are kept.
        If sender.name = "bottombuttonallitems" Then
            JustRefreshTheAnalysis = True
            EvacEffectsErrorCone = False
            MEOWEffectsLocalAreas = False
            WindEffectsErrorCone = False
            ClosestApchLocalAreas = False
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        If sender.name = "bottombuttonsortearliest" Then
            JustRefreshTheAnalysis = True
            AnalysisSortType = 1    'order by earliest
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        If sender.name = "bottombuttonsortclosest" Then
            JustRefreshTheAnalysis = True
            AnalysisSortType = 2
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        If sender.name = "bottombuttonsortmobilize" Then
            JustRefreshTheAnalysis = True
            AnalysisSortType = 4
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If
        If sender.name = "bottombuttonsortclose" Then
            JustRefreshTheAnalysis = True
            AnalysisSortType = 5
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        ' FacilityFilterForm is modal, so FacilityFilter is read after the user closes it. The
        ' button text then shows whether only selected facilities are listed.
        If sender.name = "bottombuttonfacilityfilter" Then
            JustRefreshTheAnalysis = True
            FacilityFilterForm.ShowDialog()
            If FacilityFilter.ListSelectedOnly = True Then
                sender.text = "Filter (SOME)"
            Else
                sender.text = "Filter (ALL)"
            End If
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        ' Writes the grid's rows and FacilityData out through WriteFacilitiesToFile. No rebuild
        ' follows, and no later test in this handler matches this name.
        If sender.name = "bottombuttonfacilityexport1" Then
            WriteFacilitiesToFile(DatGrid, FacilityData)
        End If

        ' Options are edited in a modal form, and the report is rebuilt once that form closes.
        If sender.name = "bottombuttonfacilityoptions" Then
            JustRefreshTheAnalysis = True
            FacilityOptionsForm.ShowDialog()
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        ' Step to the next advisory record. At the last record the index is held at
        ' CurrentStormTotalRecords, a beep sounds and nothing is recomputed. Otherwise forecast
        ' hours, hourly positions and ranges are recomputed, done flags are cleared and live or
        ' old status is refigured. The category combo and scenarios are then reset as in the
        ' facility refresh branch before the rebuild.
        If sender.name = "facilitybottombuttonadvyplus" Then
            CurrentStormThisRecord += 1
            If CurrentStormThisRecord > CurrentStormTotalRecords Then
                CurrentStormThisRecord = CurrentStormTotalRecords
                Beep()
                Return
            End If
            ComputeFcstHours()
            ComputeHrlyPosits()
            ComputeHrlyRanges()
            ClearProceduresDoneSettings()
            FigureIfLiveOrOld()
            For Each ctl In Me.Controls
                If ctl.Name = "bottombuttonfacilitycategoryused" Then
                    CountyCatThis = CShort(InStr(ctl.Text, "CAT", CompareMethod.Binary))
                    CountyCatNow = CShort(Val(Mid(ctl.Text, CountyCatThis + 4, 1)))
                    Cat1ComboBox = ctl
                    Tempstr = ""
                    Cat1ComboBox.Items.Clear()
                    For i = 1 To 5
                        Tempstr = "CAT" & Str(i) & " (user selected)"
                        If i = MaxForecastCatThisAdvisory Then Tempstr = "CAT" & Str(i) & " (NHC forecast)"
                        Cat1ComboBox.Items.Add(Tempstr)
                    Next
                    Cat1ComboBox.SelectedIndex = CountyCatNow - 1
                End If
            Next
            For i = 0 To TotalEvacScenarios - 1
                EvacScenario(i).SSCat = CountyCatNow
                EvacScenario(i).UserSSCat = CountyCatNow
                EvacScenario(i).RPCatChanged = True
            Next
            JustRefreshTheAnalysis = True
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        ' Same sequence as the forward step, held at record 1 at the lower end.
        If sender.name = "facilitybottombuttonadvyminus" Then
            CurrentStormThisRecord -= 1
            If CurrentStormThisRecord < 1 Then
                CurrentStormThisRecord = 1
                Beep()
                Return
            End If
            ComputeFcstHours()
            ComputeHrlyPosits()
            ComputeHrlyRanges()
            ClearProceduresDoneSettings()
            FigureIfLiveOrOld()
            For Each ctl In Me.Controls
                If ctl.Name = "bottombuttonfacilitycategoryused" Then
                    CountyCatThis = CShort(InStr(ctl.Text, "CAT", CompareMethod.Binary))
                    CountyCatNow = CShort(Val(Mid(ctl.Text, CountyCatThis + 4, 1)))
                    Cat1ComboBox = ctl
                    Tempstr = ""
                    Cat1ComboBox.Items.Clear()
                    For i = 1 To 5
                        Tempstr = "CAT" & Str(i) & " (user selected)"
                        If i = MaxForecastCatThisAdvisory Then Tempstr = "CAT" & Str(i) & " (NHC forecast)"
                        Cat1ComboBox.Items.Add(Tempstr)
                    Next
                    Cat1ComboBox.SelectedIndex = CountyCatNow - 1
                End If
            Next
            For i = 0 To TotalEvacScenarios - 1
                EvacScenario(i).SSCat = CountyCatNow
                EvacScenario(i).UserSSCat = CountyCatNow
                EvacScenario(i).RPCatChanged = True
            Next
            JustRefreshTheAnalysis = True
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If
        ' Alphabetical order for reports that rebuild. The rain and flood reports have their own
        ' alphabetical buttons, which sort in place.
        If sender.name = "bottombuttonsortalphabetical" Then
            JustRefreshTheAnalysis = True
            AnalysisSortType = 3
            DoAnalysisReport(0)
            JustRefreshTheAnalysis = False
            Return
        End If

        Dim localtemp As String = ""
        Dim State1 As String = ""

        Dim SumResults As Boolean

        ' Any control whose name contains "riskprofile" enters here: the side buttons, the bottom
        ' buttons, the county list, the resource list, and the graph through its Resize event.
        ' Each event first re-reads the state, the county and the controls found below, then runs
        ' the action for its own name. Names with no action of their own, such as the graph and
        ' the resource list, stop after this setup.
        If InStr(LCase(sender.name), "riskprofile") > 0 Then
            For Each ctl In Me.Controls
                If ctl.Name = "typeofreportlabel" Then
                    ' The state abbreviation is the last two characters of the report name in
                    ' typeofreportlabel, so a name ending in "FL" gives "FL". Profile data is
                    ' reloaded only when this differs from RiskStateAbbrev, ignoring case and
                    ' surrounding spaces.
                    State1 = UCase(Trim(Strings.Right(ctl.Text, 2)))
                    If Trim(UCase(State1)) = Trim(UCase(RiskStateAbbrev)) Then

                    Else
                        LoadRiskProfile(State1)
                    End If
                End If
                ' The county list entry decides which profile is drawn. InStr returns a position,
                ' so any entry containing "State Profile" selects the whole state. Other entries
                ' are read as a two-letter state, a separator and the county: "FL Lee" gives
                ' RPCounty "Lee" through Right(length - 3) and abbreviation "FL". SumResults is
                ' True when the matching group count is 5 or more.
                If ctl.Name = "riskprofileboxcountylist" Then
                    localstatebox = ctl
                    localtemp = localstatebox.Text
                    If InStr(localtemp, "State Profile") Then
                        RPLocalOrState = "State"
                        RPCounty = RiskStateFullName
                        RPCountyStateAbbrev = UCase(Strings.Left(Trim(localtemp), 2))
                        If NumberStateGroups < 5 Then SumResults = False Else SumResults = True
                    Else
                        RPLocalOrState = "Local"
                        RPCounty = Strings.Right(localtemp, Len(localtemp) - 3)
                        RPCountyStateAbbrev = UCase(Strings.Left(Trim(localtemp), 2))
                        If NumberLocalGroups < 5 Then SumResults = False Else SumResults = True
                    End If
                End If
                ' Kept for the GO button, which looks up the chosen resource by this combo box's
                ' text.
                If ctl.Name = "riskprofilebottombuttonreferenceslist" Then ComboBR = ctl

                If ctl.Name = "headlinelabel" Then
                    HeadlineLabel = ctl
                End If
            Next
            ' Done in a second pass because SumResults is final only after the county list has
            ' been read. The one-way concerns button shows only with 5 or more groups, and it
            ' stays hidden if no county list exists.
            For Each ctl In Me.Controls
                If ctl.Name = "riskprofilebuttononewayconcerns" Then
                    ctl.Visible = SumResults
                End If
            Next

            ' A new county choice starts at group 1 in the detailed view and marks the summary
            ' results for recomputation. SelectedTabPage is never assigned in this handler, so the
            ' risk profile routines always get Nothing from here.
            If sender.Name = "riskprofileboxcountylist" Then
                RPGroup = 1
                RPSummaryOn = False
                RPSummaryResultsDone = False
                DoRiskProfile(SelectedTabPage)
            End If

            ' The five side buttons pick the group that is drawn: 1 risk area definition, 2 storm
            ' intensity, 3 evacuation characteristics, 4 other considerations, 5 one-way concerns.
            ' Each one also leaves summary mode.
            If sender.name = "riskprofilebuttonriskareadefinition" Then
                RPGroup = 1
                RPSummaryOn = False
                DoRiskProfile(SelectedTabPage)
            End If

            If sender.name = "riskprofilebuttonstormintensity" Then
                RPGroup = 2
                RPSummaryOn = False
                DoRiskProfile(SelectedTabPage)
            End If

            If sender.name = "riskprofilebuttonevaccharacteristics" Then
                RPGroup = 3
                RPSummaryOn = False
                DoRiskProfile(SelectedTabPage)
            End If

            If sender.name = "riskprofilebuttonotherconsiderations" Then
                RPGroup = 4
                RPSummaryOn = False
                DoRiskProfile(SelectedTabPage)
            End If

            If sender.name = "riskprofilebuttononewayconcerns" Then
                RPGroup = 5
                RPSummaryOn = False
                DoRiskProfile(SelectedTabPage)
            End If

            ' Each click flips between a summary for all advisories and one for the main advisory,
            ' and the button text shows the mode just chosen. RPDecisionTimePanelActive is True
            ' only while the summary is drawn.
            If sender.name = "riskprofilebottombuttonsummary" Then
                RPGroup = 1
                RPSummaryOn = True

                If RiskProfileSummaryShowAllAdvys = True Then
                    RiskProfileSummaryShowAllAdvys = False
                    sender.text = "Summary (Main Advy)"
                Else
                    RiskProfileSummaryShowAllAdvys = True
                    sender.text = "Summary (All Advy)"
                End If

                RPDecisionTimePanelActive = True
                DoRiskProfileSummary(SelectedTabPage)
                RPDecisionTimePanelActive = False
            End If

            ' Advisory stepping for the risk profile, held to 1..CurrentStormTotalRecords with a
            ' beep at either end. After the same recompute chain as the facility buttons, the
            ' current view is redrawn; summary mode restarts at group 1 and recomputes its
            ' results.
            If sender.name = "riskprofilebottombuttonadvyplus" Then
                CurrentStormThisRecord += 1
                If CurrentStormThisRecord > CurrentStormTotalRecords Then
                    CurrentStormThisRecord = CurrentStormTotalRecords
                    Beep()
                    Return
                End If
                ComputeFcstHours()
                ComputeHrlyPosits()
                ComputeHrlyRanges()
                ClearProceduresDoneSettings()
                FigureIfLiveOrOld()
                If RPSummaryOn = True Then
                    RPGroup = 1
                    RPSummaryResultsDone = False
                    DoRiskProfileSummary(SelectedTabPage)
                Else
                    DoRiskProfile(SelectedTabPage)
                End If
                ' HeadlineLabel was found in the setup loop above. GetReportHeadlineLabel runs
                ' after the recompute, so its text is built with the new record.
                HeadlineLabel.Text = GetReportHeadlineLabel()
            End If

            If sender.name = "riskprofilebottombuttonadvyminus" Then
                CurrentStormThisRecord -= 1
                If CurrentStormThisRecord < 1 Then
                    CurrentStormThisRecord = 1
                    Beep()
                    Return
                End If
                ComputeFcstHours()
                ComputeHrlyPosits()
                ComputeHrlyRanges()
                ClearProceduresDoneSettings()
                FigureIfLiveOrOld()
                If RPSummaryOn = True Then
                    RPGroup = 1
                    RPSummaryResultsDone = False
                    DoRiskProfileSummary(SelectedTabPage)
                Else
                    DoRiskProfile(SelectedTabPage)
                End If
                HeadlineLabel.Text = GetReportHeadlineLabel()
            End If


            ' Refresh keeps the current record. It clears the done flags, re-checks live or old
            ' status, redraws the current view and rebuilds the headline.
            If sender.name = "riskprofilebottombuttonrefresh" Then
                ClearProceduresDoneSettings()
                FigureIfLiveOrOld()
                If RPSummaryOn = True Then
                    RPGroup = 1
                    RPSummaryResultsDone = False
                    DoRiskProfileSummary(SelectedTabPage)
                Else
                    DoRiskProfile(SelectedTabPage)
                End If
                HeadlineLabel.Text = GetReportHeadlineLabel()
            End If

            ' EvacOptionsForm is shown modally, and no redraw follows here.
            If sender.name = "riskprofilebottombuttonevacoptions" Then EvacOptionsForm.ShowDialog()

            ' Search entries 1..NumberOfStateReferencesLoaded for a VisibleName equal to the
            ' trimmed combo text. If nothing matches, ii keeps its value, and GetRPResourcesAction
            ' receives that value.
            If sender.name = "riskprofilebottombuttonreferenceslistgo" Then
                For i = 1 To NumberOfStateReferencesLoaded
                    If Trim(ComboBR.Text) = RiskProfileStateReferences(i).VisibleName Then
                        ii = i
                        Exit For
                    End If
                Next
                GetRPResourcesAction(ii)
            End If

        End If

        ' Explanation toggle. The first pass picks the new state: show if the explanation headline
        ' is hidden now. The second pass shows or hides the four explanation labels and finds the
        ' lowest bottom edge of the two text labels. Later passes move the grid, the graphs, the
        ' risk profile side panel and the button row to fit.
        If sender.name = "explanationtoggle" Then
            For Each ctl In Me.Controls

                If ctl.Name = "explanationheadlinelabel" Then
                    If ctl.Visible = False Then
                        ShowExplanation = True
                        Exit For
                    End If
                End If

            Next
            For Each ctl In Me.Controls

                If ctl.Name = "explanationheadlinelabel" Then
                    ctl.Visible = ShowExplanation
                End If

                If ctl.Name = "explanationlabel" Then
                    ctl.Visible = ShowExplanation
                    ' Bottoms are measured whether or not the labels are visible, so showing and
                    ' hiding give the same value.
                    HeightOfNextControl = CShort(ctl.Top + ctl.Height)
                End If

                If ctl.Name = "cautionaryheadlinelabel" Then
                    ctl.Visible = ShowExplanation
                End If

                If ctl.Name = "cautionarylabel" Then
                    ctl.Visible = ShowExplanation
                    HeightOfNextControl = CShort(ctl.Top + ctl.Height)
                End If

                ' Runs for each control, so BottomOfReportList ends as the larger of the two text
                ' label bottoms, or 0 if neither exists.
                If HeightOfNextControl > BottomOfReportList Then BottomOfReportList = HeightOfNextControl

            Next

            ' Distance the risk profile side panel moves. With label bottoms at 97 and 157 it is
            ' |85 - 157| + 10 = 82. Label positions do not change between clicks, so the same
            ' amount is added on show and subtracted on hide, and the panel returns to its place.
            Dim Hchange As Short = Math.Abs(85 - BottomOfReportList) + 10
            For Each ctl In Me.Controls
                ' The grid and graphs go 10 px below the explanation text when it is shown, or
                ' back to 85 when it is hidden, and keep filling the window down to the button
                ' row. With a form height of 500, top 85 and ReportBottomButtonHeight 30, the
                ' height is 500 - 85 - 38 - 30 = 347.
                If ctl.Name = "reportlist" Then
                    If ShowExplanation Then
                        ctl.Top = BottomOfReportList + 10
                        ctl.Height = Me.Height - ctl.Top - 38 - ReportBottomButtonHeight
                        BottomOfControls = CShort(ctl.Bottom)
                    Else
                        ctl.Top = 85
                        ctl.Height = Me.Height - ctl.Top - 38 - ReportBottomButtonHeight
                        BottomOfControls = CShort(ctl.Bottom)
                    End If

                End If
                If ctl.Name = "reportgraph" Then
                    If ShowExplanation Then
                        ctl.Top = BottomOfReportList + 10
                        ctl.Height = Me.Height - ctl.Top - 38 - ReportBottomButtonHeight
                        BottomOfControls = CShort(ctl.Bottom)
                    Else
                        ctl.Top = 85
                        ctl.Height = Me.Height - ctl.Top - 38 - ReportBottomButtonHeight
                        BottomOfControls = CShort(ctl.Bottom)
                    End If

                    ' The speed graph is redrawn for its new size.
                    LoadLocationSpeedIntoGraph(ctl)
                End If

                If ctl.Name = "riskprofilegraph" Then
                    If ShowExplanation Then
                        ctl.Top = BottomOfReportList + 10
                        ctl.Height = Me.Height - ctl.Top - 38 - ReportBottomButtonHeight
                        BottomOfControls = CShort(ctl.Bottom)
                    Else
                        ctl.Top = 85
                        ctl.Height = Me.Height - ctl.Top - 38 - ReportBottomButtonHeight
                        BottomOfControls = CShort(ctl.Bottom)
                    End If

                    ' The profile is redrawn after its graph moves. Changing the PictureBox height
                    ' also raises its Resize event, which is routed back into this handler's risk
                    ' profile setup.
                    If RPSummaryOn = True Then
                        RPGroup = 1
                        RPSummaryResultsDone = False
                        DoRiskProfileSummary(SelectedTabPage)
                    Else
                        DoRiskProfile(SelectedTabPage)
                    End If

                Else
                    ' This Else belongs to the risk profile graph test. Every other control with
                    ' "riskprofile" in its name, including the logo, the county list and the side
                    ' buttons, is shifted by Hchange. Those whose names also contain
                    ' "bottombutton" are placed again in the next loop.
                    If InStr(ctl.Name, "riskprofile") > 0 Then
                        If ShowExplanation Then
                            ctl.Top = ctl.Top + Hchange
                        Else
                            ctl.Top = ctl.Top - Hchange
                        End If
                    End If
                End If
            Next

            ' The button row sits 2 px under the last grid or graph handled above. The resource
            ' label's name also contains "bottombutton", so it is first set to +2 and then moved
            ' to 10 px above that bottom. The second test must stay after the first.
            For Each ctl In Me.Controls
                If InStr(ctl.Name, "bottombutton") > 0 Then
                    ctl.Top = BottomOfControls + 2
                End If

                If InStr(ctl.Name, "bottombuttonreferenceslistlabel") > 0 Then
                    ctl.Top = BottomOfControls - 10
                End If

            Next
            Return
        End If

    End Sub
    ''' <summary>
    ''' Builds, or rebuilds in place, the window for the report named by CurrentReportName. First
    ''' come the common header, the explanation labels, the toggle and print buttons and the grid.
    ''' Then come the buttons for this report in the Select Case, and for risk profile reports the
    ''' graph and left panel. Each button gets a Name string and is wired to
    ''' FloatingReportButtons_Click, which identifies controls only by those names, so renaming a
    ''' control changes or stops its action.
    ''' </summary>
    Sub LoadAnalysisForm()

        Dim Temp1 As String = ""
        Dim HeadlineLabel As Windows.Forms.Label
        Dim TypeofReportLabel As Windows.Forms.Label
        Dim DescriptionHeadlineLabel As Windows.Forms.Label
        Dim DescriptionLabel As Windows.Forms.Label
        Dim CautionaryHeadlineLabel As Windows.Forms.Label
        Dim CautionaryLabel As Windows.Forms.Label
        Dim explanationtoggle As Windows.Forms.Button
        Dim i As Short

        Dim SaveCurrentReportName As String = ""
        Dim ReportListBox As Windows.Forms.DataGridView

        Temp1 = "Report (" & CStr(AnalysisTabCount) & ")"
        SaveCurrentReportName = Temp1

        ' Read back as CurrentReportName at the start of each event in
        ' FloatingReportButtons_Click.
        Me.AccessibleName = CurrentReportName

        ' When the form is already on screen, its old controls are removed, so the name lookups in
        ' the handler see only the controls from this build.
        If Me.Visible = True Then
            Me.Controls.Clear()
        End If

        HeadlineLabel = New Windows.Forms.Label
        Dim LastRain As Short

        Dim PrevFont As Font
        ' Each label copies only the family name of the main window's tab font and sets its own
        ' size and style: 12 bold for the headline and report name, 8 for the explanation text.
        PrevFont = Ellaza.TextAndMapTab.Font
        HeadlineLabel.Name = "headlinelabel"
        Me.Controls.Add(HeadlineLabel)
        HeadlineLabel.Top = 10
        HeadlineLabel.Left = 20
        HeadlineLabel.AutoSize = True
        HeadlineLabel.Text = GetReportHeadlineLabel()
        PrevFont = Ellaza.TextAndMapTab.Font
        HeadlineLabel.Font = New Font(PrevFont.Name, 12, FontStyle.Bold)

        TypeofReportLabel = New Windows.Forms.Label
        TypeofReportLabel.Name = "typeofreportlabel"
        Me.Controls.Add(TypeofReportLabel)
        ' Header layout: headline at 10, report name at 61, then the explanation block from 85.
        ' The grid also starts at 85, so the toggle has to move the grid down before the
        ' explanation can be read.
        TypeofReportLabel.Top = 61
        TypeofReportLabel.Left = 20
        TypeofReportLabel.AutoSize = True
        TypeofReportLabel.Text = CurrentReportName
        PrevFont = Ellaza.TextAndMapTab.Font
        TypeofReportLabel.Font = New Font(PrevFont.Name, 12, FontStyle.Bold)
        TypeofReportLabel.ForeColor = System.Drawing.Color.Blue

        DescriptionHeadlineLabel = New Windows.Forms.Label
        DescriptionHeadlineLabel.Name = "explanationheadlinelabel"
        DescriptionHeadlineLabel.Text = "Meaning Of Report"
        Me.Controls.Add(DescriptionHeadlineLabel)
        DescriptionHeadlineLabel.Top = 85
        DescriptionHeadlineLabel.Left = 20
        DescriptionHeadlineLabel.AutoSize = True
        PrevFont = Ellaza.TextAndMapTab.Font
        DescriptionHeadlineLabel.Font = New Font(PrevFont.Name, 8, FontStyle.Bold)
        DescriptionHeadlineLabel.ForeColor = System.Drawing.Color.Black

        DescriptionLabel = New Windows.Forms.Label
        DescriptionLabel.Name = "explanationlabel"
        Me.Controls.Add(DescriptionLabel)
        DescriptionLabel.Top = 97
        DescriptionLabel.Left = 20
        DescriptionLabel.AutoSize = True
        PrevFont = Ellaza.TextAndMapTab.Font
        DescriptionLabel.Font = New Font(PrevFont.Name, 8, FontStyle.Regular)
        DescriptionLabel.ForeColor = System.Drawing.Color.Black

        CautionaryHeadlineLabel = New Windows.Forms.Label
        CautionaryHeadlineLabel.Name = "cautionaryheadlinelabel"
        CautionaryHeadlineLabel.Text = "Cautionary Note:"
        Me.Controls.Add(CautionaryHeadlineLabel)
        CautionaryHeadlineLabel.Top = 85
        ' The cautionary note sits beside the explanation at left 320, with its headline at 85 and
        ' its text at 97.
        CautionaryHeadlineLabel.Left = 320
        CautionaryHeadlineLabel.AutoSize = True
        PrevFont = Ellaza.TextAndMapTab.Font
        CautionaryHeadlineLabel.Font = New Font(PrevFont.Name, 8, FontStyle.Bold)
        CautionaryHeadlineLabel.ForeColor = System.Drawing.Color.Black

        CautionaryLabel = New Windows.Forms.Label
        CautionaryLabel.Name = "cautionarylabel"
        Me.Controls.Add(CautionaryLabel)
        CautionaryLabel.Top = 97
        CautionaryLabel.Left = 320
        CautionaryLabel.AutoSize = True
        PrevFont = Ellaza.TextAndMapTab.Font
        CautionaryLabel.Font = New Font(PrevFont.Name, 8, FontStyle.Regular)
        CautionaryLabel.ForeColor = System.Drawing.Color.Black

        'loop through saved report explanations
        For i = 1 To UBound(ReportExplanation)
            ' Entries are scanned from index 1. The first entry that either has exactly this
            ' report name or, for a risk profile report, has "risk profile" in its name supplies
            ' both texts. Both tests run on each entry, so an earlier risk profile entry wins over
            ' a later exact match. With no match the labels stay empty.
            If ReportExplanation(i).ReportName = CurrentReportName Then
                DescriptionLabel.Text = ReportExplanation(i).ReportExplain
                CautionaryLabel.Text = ReportExplanation(i).ReportCautions
                Exit For
            End If
            If InStr(LCase(CurrentReportName), "risk profile") > 0 AndAlso InStr(LCase(ReportExplanation(i).ReportName), "risk profile") > 0 Then
                DescriptionLabel.Text = ReportExplanation(i).ReportExplain
                CautionaryLabel.Text = ReportExplanation(i).ReportCautions
                Exit For
            End If
        Next


        ' The explanation block starts hidden, so the toggle's first click shows it, because the
        ' headline label is then not visible.
        DescriptionHeadlineLabel.Visible = False
        DescriptionLabel.Visible = False
        CautionaryHeadlineLabel.Visible = False
        CautionaryLabel.Visible = False

        'setup explanation toggle button

        explanationtoggle = New Windows.Forms.Button
        ' The toggle and print buttons sit side by side at the top right, at left 652 and 617 in a
        ' window 705 wide, and reuse images from the main window's buttons.
        explanationtoggle.Name = "explanationtoggle"
        Me.Controls.Add(explanationtoggle)
        explanationtoggle.Top = 5
        explanationtoggle.Left = 652
        explanationtoggle.Width = 28
        explanationtoggle.Height = 25
        explanationtoggle.TextImageRelation = Windows.Forms.TextImageRelation.Overlay
        explanationtoggle.Image = CType(Ellaza.LabelsButton, ButtonBase).Image
        AddHandler explanationtoggle.Click, AddressOf FloatingReportButtons_Click

        Dim printbutton As Windows.Forms.Button
        printbutton = New Windows.Forms.Button
        printbutton.Name = "printbutton"
        Me.Controls.Add(printbutton)
        printbutton.Top = 5
        printbutton.Left = 617
        printbutton.Width = 28
        printbutton.Height = 25
        printbutton.TextImageRelation = Windows.Forms.TextImageRelation.Overlay
        printbutton.Image = Ellaza.PrintToolStripButton.Image
        AddHandler printbutton.Click, AddressOf FloatingReportButtons_Click

        ReportListBox = New Windows.Forms.DataGridView
        ReportListBox.Name = "reportlist"
        CurrentDataGridView = ReportListBox  'save for later if user changes filter or wants to write to file
        Me.Controls.Add(ReportListBox)
        ' The grid is fixed at 675 wide from left 10, and the form is made 30 px wider, 705. Its
        ' height uses a 42 px margin here against 38 in the toggle and resize code, so the first
        ' toggle or resize can change it by 4 px.
        ReportListBox.Top = 85
        ReportListBox.Left = 10
        ReportListBox.Width = 675
        Me.Width = ReportListBox.Width + 30
        ReportListBox.Height = Me.Height - ReportListBox.Top - ReportBottomButtonHeight - 42
        ReportListBox.AllowUserToResizeRows = False
        ReportListBox.AllowUserToAddRows = False
        ReportListBox.ReadOnly = True
        ReportListBox.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader

        ' Each case adds the button row for one report. Refresh buttons are right-aligned 16 px
        ' inside the grid's right edge: a default 75 px button on a grid ending at 685 sits at
        ' 594. Other buttons run left to right from the grid's left edge with 6 px gaps, 5 px
        ' below the grid. AutoSize gives each button its text width before the next is placed
        ' beside it.
        Select Case CurrentReportName

            Case "Storm Statistics"
                Dim button2 As Windows.Forms.Button
                button2 = New Windows.Forms.Button
                button2.Name = "bottombuttonrefresh"
                button2.AccessibleName = CurrentReportName
                Me.Controls.Add(button2)
                button2.Top = ReportListBox.Bottom + 5
                button2.Left = ReportListBox.Right - button2.Width - 16
                button2.Text = "Refresh"
                AddHandler button2.Click, AddressOf FloatingReportButtons_Click
                ' Column-header sorting of this grid uses DataGridView_SortCompare; the other
                ' reports sort through their bottom buttons.
                AddHandler ReportListBox.SortCompare, AddressOf DataGridView_SortCompare

            Case "Storm Statistics Graph"
                Dim button2 As Windows.Forms.Button
                Dim reportgraph As Windows.Forms.PictureBox
                ' The statistics graph is a PictureBox in the grid's place. The hidden grid still
                ' sets where the refresh button goes.
                ReportListBox.Visible = False
                reportgraph = New Windows.Forms.PictureBox
                reportgraph.Name = "reportgraph"
                Me.Controls.Add(reportgraph)
                reportgraph.Top = 85
                reportgraph.Left = 10
                reportgraph.Width = 675
                reportgraph.Height = Me.Height - reportgraph.Top - ReportBottomButtonHeight - 38
                button2 = New Windows.Forms.Button
                button2.Name = "bottombuttonrefresh"
                button2.AccessibleName = CurrentReportName
                Me.Controls.Add(button2)
                button2.Top = ReportListBox.Bottom + 5
                button2.Left = ReportListBox.Right - button2.Width - 16
                button2.Text = "Refresh"
                AddHandler button2.Click, AddressOf FloatingReportButtons_Click

            Case "Wind Probabilities Single Location Graph"
                ' The chart that the report puts here takes the hidden grid's place.
                ReportListBox.Visible = False

            Case "Error Swath Affected Area"
                Dim button1 As Windows.Forms.Button

                'setup refresh button 
                button1 = New Windows.Forms.Button
                button1.Name = "bottombuttonrefresh"
                button1.AccessibleName = CurrentReportName
                Me.Controls.Add(button1)
                button1.Top = ReportListBox.Bottom + 5
                button1.Left = ReportListBox.Right - button1.Width - 16
                button1.Text = "Refresh"
                AddHandler button1.Click, AddressOf FloatingReportButtons_Click

                'setup buttons to allow sorting by earliest or by alphabetical or ErrorPlus Up or ErrorChunk Usage
                Dim button4 As Windows.Forms.Button
                button4 = New Windows.Forms.Button
                button4.Name = "bottombuttonsortearliest"
                Me.Controls.Add(button4)
                button4.AutoSize = True
                button4.Top = ReportListBox.Bottom + 5
                button4.Left = ReportListBox.Left
                button4.Text = "Earliest"
                AddHandler button4.Click, AddressOf FloatingReportButtons_Click

                Dim button2 As Windows.Forms.Button
                button2 = New Windows.Forms.Button
                button2.Name = "bottombuttonsortalphabetical"
                Me.Controls.Add(button2)
                button2.AutoSize = True
                button2.Top = ReportListBox.Bottom + 5
                button2.Left = button4.Right + 6
                button2.Text = "Alphabetical"
                AddHandler button2.Click, AddressOf FloatingReportButtons_Click

                Dim button5 As Windows.Forms.Button
                button5 = New Windows.Forms.Button
                ' Plus >34kt flips DoAvgErrorPlus34Kt in the handler and rebuilds.
                button5.Name = "bottombuttonerrorpluswinds"
                Me.Controls.Add(button5)
                button5.AutoSize = True
                button5.Top = ReportListBox.Bottom + 5
                button5.Left = button2.Right + 6
                button5.Text = "Plus >34kt Winds"
                AddHandler button5.Click, AddressOf FloatingReportButtons_Click

                Dim button7 As Windows.Forms.Button
                button7 = New Windows.Forms.Button
                button7.Name = "bottombuttonallerroritems"
                Me.Controls.Add(button7)
                button7.AutoSize = True
                button7.Top = ReportListBox.Bottom + 5
                button7.Left = button5.Right + 6
                button7.Text = "All Items"
                AddHandler button7.Click, AddressOf FloatingReportButtons_Click

                'setup locals only button
                Dim button6 As Windows.Forms.Button
                button6 = New Windows.Forms.Button
                button6.Name = "bottombuttonlocalserroronly"
                Me.Controls.Add(button6)
                button6.AutoSize = True
                button6.Top = ReportListBox.Bottom + 5
                button6.Left = button7.Right + 6
                button6.Text = "Locals Only"
                AddHandler button6.Click, AddressOf FloatingReportButtons_Click

            Case "Wind Decay Affected Areas"

                Dim button1 As Windows.Forms.Button

                'setup refresh button 
                button1 = New Windows.Forms.Button
                button1.Name = "bottombuttonrefresh"
                button1.AccessibleName = CurrentReportName
                Me.Controls.Add(button1)
                button1.Top = ReportListBox.Bottom + 5
                button1.Left = ReportListBox.Right - button1.Width - 16
                button1.Text = "Refresh"
                AddHandler button1.Click, AddressOf FloatingReportButtons_Click

                'sort by strongest button
                Dim button8 As Windows.Forms.Button
                button8 = New Windows.Forms.Button
                button8.Name = "bottombuttonsortstrongest"
                Me.Controls.Add(button8)
                button8.AutoSize = True
                button8.Top = ReportListBox.Bottom + 5
                button8.Left = ReportListBox.Left
                button8.Text = "Strongest"
                AddHandler button8.Click, AddressOf FloatingReportButtons_Click

                'sort alphabetical button
                Dim button9 As Windows.Forms.Button
                button9 = New Windows.Forms.Button
                button9.Name = "bottombuttonsortalphabetical"
                Me.Controls.Add(button9)
                button9.AutoSize = True
                button9.Top = ReportListBox.Bottom + 5
                button9.Left = button8.Right + 6
                button9.Text = "Alphabetical"
                AddHandler button9.Click, AddressOf FloatingReportButtons_Click

                ' Wind decay's cone filter has the same name, bottombuttonerrorcone, as the
                ' evacuation reports, so it sets both the evacuation and the wind cone flags.
                Dim button2A As Windows.Forms.Button
                button2A = New Windows.Forms.Button
                button2A.Name = "bottombuttonerrorcone"
                Me.Controls.Add(button2A)
                button2A.AutoSize = True
                button2A.Top = ReportListBox.Bottom + 5
                button2A.Left = button9.Right + 6
                button2A.Text = "In Error Cone"
                AddHandler button2A.Click, AddressOf FloatingReportButtons_Click

                Dim button7 As Windows.Forms.Button
                button7 = New Windows.Forms.Button
                button7.Name = "bottombuttonallerroritems"
                Me.Controls.Add(button7)
                button7.AutoSize = True
                button7.Top = ReportListBox.Bottom + 5
                button7.Left = button2A.Right + 6
                button7.Text = "All Items"
                AddHandler button7.Click, AddressOf FloatingReportButtons_Click

                'setup locals only button
                Dim button6 As Windows.Forms.Button
                button6 = New Windows.Forms.Button
                ' Locals Only here sets ErrorSwathLocalAreas, the same flag the error swath report
                ' uses.
                button6.Name = "bottombuttonlocalserroronly"
                Me.Controls.Add(button6)
                button6.AutoSize = True
                button6.Top = ReportListBox.Bottom + 5
                button6.Left = button7.Right + 6
                button6.Text = "Locals Only"
                AddHandler button6.Click, AddressOf FloatingReportButtons_Click

            Case "Rainfall For All Affected Areas"

                Dim button1 As Windows.Forms.Button

                'setup refresh button 
                button1 = New Windows.Forms.Button
                button1.Name = "bottombuttonrefresh"
                button1.AccessibleName = CurrentReportName
                Me.Controls.Add(button1)
                button1.Top = ReportListBox.Bottom + 5
                button1.Left = ReportListBox.Right - button1.Width - 16
                button1.Text = "Refresh"
                AddHandler button1.Click, AddressOf FloatingReportButtons_Click

                'sort by most rain button
                Dim button8 As Windows.Forms.Button
                button8 = New Windows.Forms.Button
                ' Most Rain and the rain Alphabetical button reorder the grid without a rebuild.
                ' All Items and Locals Only rebuild with QPFLocalAreas cleared or set.
                button8.Name = "bottombuttonsortbyraintotal"
                Me.Controls.Add(button8)
                button8.AutoSize = True
                button8.Top = ReportListBox.Bottom + 5
                button8.Left = ReportListBox.Left
                button8.Text = "Most Rain"
                AddHandler button8.Click, AddressOf FloatingReportButtons_Click

                'sort alphabetical button
                Dim button9 As Windows.Forms.Button
                button9 = New Windows.Forms.Button
                button9.Name = "bottombuttonsortalphabeticalrain"
                Me.Controls.Add(button9)
                button9.AutoSize = True
                button9.Top = ReportListBox.Bottom + 5
                button9.Left = button8.Right + 6
                button9.Text = "Alphabetical"
                AddHandler button9.Click, AddressOf FloatingReportButtons_Click

                Dim button2A As Windows.Forms.Button
                button2A = New Windows.Forms.Button
                button2A.Name = "bottombuttonallrainitems"
                Me.Controls.Add(button2A)
                button2A.AutoSize = True
                button2A.Top = ReportListBox.Bottom + 5
                button2A.Left = button9.Right + 6
                button2A.Text = "All Items"
                AddHandler button2A.Click, AddressOf FloatingReportButtons_Click

                Dim button6 As Windows.Forms.Button
                button6 = New Windows.Forms.Button
                button6.Name = "bottombuttonlocalsrainonly"
                Me.Controls.Add(button6)
                button6.AutoSize = True
                button6.Top = ReportListBox.Bottom + 5
                button6.Left = button2A.Right + 6
                button6.Text = "Locals Only"
                AddHandler button6.Click, AddressOf FloatingReportButtons_Click


            Case "Flood Outlook For All Affected Areas"

                Dim button1 As Windows.Forms.Button

                'setup refresh button 
                button1 = New Windows.Forms.Button
                button1.Name = "bottombuttonrefresh"
                button1.AccessibleName = CurrentReportName
                Me.Controls.Add(button1)
                button1.Top = ReportListBox.Bottom + 5
                button1.Left = ReportListBox.Right - button1.Width - 16
                button1.Text = "Refresh"
                AddHandler button1.Click, AddressOf FloatingReportButtons_Click

                'sort by worst probability button
                Dim button8 As Windows.Forms.Button
                button8 = New Windows.Forms.Button
                ' Greatest Risk and the flood Alphabetical button reorder the grid without a
                ' rebuild. All Items and Locals Only rebuild with FloodLocalAreas cleared or set.
                button8.Name = "bottombuttonsortbyfloodtotal"
                Me.Controls.Add(button8)
                button8.AutoSize = True
                button8.Top = ReportListBox.Bottom + 5
                button8.Left = ReportListBox.Left
                button8.Text = "Greatest Risk"
                AddHandler button8.Click, AddressOf FloatingReportButtons_Click

                'sort alphabetical flood button
                Dim button9 As Windows.Forms.Button
                button9 = New Windows.Forms.Button
                button9.Name = "bottombuttonsortalphabeticalflood"
                Me.Controls.Add(button9)
                button9.AutoSize = True
                button9.Top = ReportListBox.Bottom + 5
                button9.Left = button8.Right + 6
                button9.Text = "Alphabetical"
                AddHandler button9.Click, AddressOf FloatingReportButtons_Click

                Dim button2A As Windows.Forms.Button
                button2A = New Windows.Forms.Button
                button2A.Name = "bottombuttonallflooditems"
                Me.Controls.Add(button2A)
                button2A.AutoSize = True
                button2A.Top = ReportListBox.Bottom + 5
                button2A.Left = button9.Right + 6
                button2A.Text = "All Items"
                AddHandler button2A.Click, AddressOf FloatingReportButtons_Click

                Dim button6 As Windows.Forms.Button
                button6 = New Windows.Forms.Button
                button6.Name = "bottombuttonlocalsfloodonly"
                Me.Controls.Add(button6)
                button6.AutoSize = True
                button6.Top = ReportListBox.Bottom + 5
                button6.Left = button2A.Right + 6
                button6.Text = "Locals Only"
                AddHandler button6.Click, AddressOf FloatingReportButtons_Click

            Case "Wind Timing for Single Location", "Wind Timing for Single Location-Summary"

                'setup refresh button 
                Dim button1 As Windows.Forms.Button
                button1 = New Windows.Forms.Button
                button1.Name = "bottombuttonrefresh"
                button1.AccessibleName = CurrentReportName
                Me.Controls.Add(button1)
                button1.Top = ReportListBox.Bottom + 5
                button1.Left = ReportListBox.Right - button1.Width - 16
                button1.Text = "Refresh"
                AddHandler button1.Click, AddressOf FloatingReportButtons_Click

                ' The timeline button starts with text matching TimeLineOn and is disabled when no
                ' timelines are set up. The evacuation single-location refresh re-checks that
                ' condition later.
                Dim bottombuttontimeline = New Button
                bottombuttontimeline.Name = "bottombuttontimeline"
                bottombuttontimeline.AutoSize = True
                Me.Controls.Add(bottombuttontimeline)
                If TimeLineOn = False Then
                    bottombuttontimeline.Text = "Timeline (OFF)"
                Else
                    bottombuttontimeline.Text = "Timeline (ON)"
                End If
                bottombuttontimeline.Enabled = CurrentSetupSettings.TimeLines.Length <> 0
                bottombuttontimeline.Top = ReportListBox.Bottom + 5
                bottombuttontimeline.Left = ReportListBox.Left
                AddHandler bottombuttontimeline.Click, AddressOf FloatingReportButtons_Click

                Dim bottombuttonnewlocation As Windows.Forms.Button
                bottombuttonnewlocation = New Windows.Forms.Button
                ' New Report goes through the handler's new-report path, which asks
                ' DoAnalysisReport for a fresh report instead of a refresh.
                bottombuttonnewlocation.Name = "bottombuttonnewlocation"
                Me.Controls.Add(bottombuttonnewlocation)
                bottombuttonnewlocation.AutoSize = True
                bottombuttonnewlocation.Text = "New Report"
                bottombuttonnewlocation.Top = ReportListBox.Bottom + 5
                bottombuttonnewlocation.Left = bottombuttontimeline.Right + 6
                AddHandler bottombuttonnewlocation.Click, AddressOf FloatingReportButtons_Click

            Case "Wind Timing All Affected Areas", "Wind Timing for Local Areas Only"
                'refresh the report
                Dim button1 As Windows.Forms.Button
                Dim button2 As Windows.Forms.Button
                button1 = New Windows.Forms.Button
                button1.Name = "bottombuttonrefresh"
                button1.AccessibleName = CurrentReportName
                Me.Controls.Add(button1)
                button1.Top = ReportListBox.Bottom + 5
                button1.Left = ReportListBox.Right - button1.Width - 16
                button1.Text = "Refresh"
                AddHandler button1.Click, AddressOf FloatingReportButtons_Click

                button2 = New Windows.Forms.Button
                button2.Name = "bottombuttonsortearliest"
                Me.Controls.Add(button2)
                button2.AutoSize = True
                button2.Top = ReportListBox.Bottom + 5
                button2.Left = ReportListBox.Left
                button2.Text = "Earliest"
                AddHandler button2.Click, AddressOf FloatingReportButtons_Click

                Dim button2b As Windows.Forms.Button
                button2b = New Windows.Forms.Button
                button2b.Name = "bottombuttonsortstrongest"
                Me.Controls.Add(button2b)
                button2b.AutoSize = True
                button2b.Top = ReportListBox.Bottom + 5
                button2b.Left = button2.Right + 6
                button2b.Text = "Strongest"
                AddHandler button2b.Click, AddressOf FloatingReportButtons_Click

                Dim button3 As Windows.Forms.Button
                button3 = New Windows.Forms.Button
                button3.Name = "bottombuttonsortalphabetical"
                Me.Controls.Add(button3)
                button3.AutoSize = True
                button3.Top = ReportListBox.Bottom + 5
                button3.Left = button2b.Right + 6
                button3.Text = "Alphabetical"
                AddHandler button3.Click, AddressOf FloatingReportButtons_Click

            Case "Evacuation Timing Single Location", "Evacuation Timing Single Location-Summary"
                'setup refresh button
                Dim button1 As Windows.Forms.Button
                button1 = New Windows.Forms.Button
                button1.Name = "bottombuttonrefresh"
                button1.AccessibleName = CurrentReportName
                Me.Controls.Add(button1)
                button1.Top = ReportListBox.Bottom + 5
                button1.Left = ReportListBox.Right - button1.Width - 16
                button1.Text = "Refresh"
                AddHandler button1.Click, AddressOf FloatingReportButtons_Click

                'add an evac settings label
                Dim EvacSettingsLabel As Windows.Forms.Label
                ' The evac settings label sits 3 px lower than the buttons, at grid bottom + 8,
                ' and ResizeEnd keeps that offset. Its name has neither "bottombutton" nor
                ' "riskprofile", so the explanation toggle does not move it.
                EvacSettingsLabel = New Windows.Forms.Label
                EvacSettingsLabel.Name = "evacsettingslabel"
                Me.Controls.Add(EvacSettingsLabel)
                EvacSettingsLabel.Top = ReportListBox.Bottom + 8
                EvacSettingsLabel.Left = ReportListBox.Left
                EvacSettingsLabel.AutoSize = True
                PrevFont = Ellaza.TextAndMapTab.Font
                EvacSettingsLabel.Font = New Font(PrevFont.Name, 8, FontStyle.Regular)
                EvacSettingsLabel.ForeColor = System.Drawing.Color.Black

                Dim bottombuttonnewscenario As Windows.Forms.Button
                bottombuttonnewscenario = New Windows.Forms.Button
                bottombuttonnewscenario.Name = "bottombuttonnewscenario"
                Me.Controls.Add(bottombuttonnewscenario)
                bottombuttonnewscenario.AutoSize = True
                bottombuttonnewscenario.Text = "New Scenario"
                bottombuttonnewscenario.Top = ReportListBox.Bottom + 5
                ' New Scenario is placed at a fixed left of 400, and the timeline button follows
                ' it 6 px to the right.
                bottombuttonnewscenario.Left = 400
                AddHandler bottombuttonnewscenario.Click, AddressOf FloatingReportButtons_Click


                Dim bottombuttontimeline As Button
                bottombuttontimeline = New Button
                bottombuttontimeline.Name = "bottombuttontimeline"
                bottombuttontimeline.AutoSize = True
                Me.Controls.Add(bottombuttontimeline)
                If TimeLineOn = False Then
                    bottombuttontimeline.Text = "Timeline (OFF)"
                Else
                    bottombuttontimeline.Text = "Timeline (ON)"
                End If
                bottombuttontimeline.Enabled = CurrentSetupSettings.TimeLines.Length <> 0
                bottombuttontimeline.Top = ReportListBox.Bottom + 5
                bottombuttontimeline.Left = bottombuttonnewscenario.Right + 6
                AddHandler bottombuttontimeline.Click, AddressOf FloatingReportButtons_Click

            Case "Evacuation Timing All Affected Areas", "Evacuation Timing Local Areas"

                'refresh the report
                Dim button1 As Windows.Forms.Button
                Dim button2 As Windows.Forms.Button
                button1 = New Windows.Forms.Button
                button1.Name = "bottombuttonrefresh"
                button1.AccessibleName = CurrentReportName
                Me.Controls.Add(button1)
                button1.Top = ReportListBox.Bottom + 5
                button1.Left = ReportListBox.Right - button1.Width - 16
                button1.Text = "Refresh"
                AddHandler button1.Click, AddressOf FloatingReportButtons_Click

                'add buttons so the user can sort the results in order of arrival, by alphabet, or by proximity to location

                Dim buttonearliest As Windows.Forms.Button
                buttonearliest = New Windows.Forms.Button
                buttonearliest.Name = "bottombuttonsortearliest"
                Me.Controls.Add(buttonearliest)
                buttonearliest.AutoSize = True
                buttonearliest.Top = ReportListBox.Bottom + 5
                buttonearliest.Left = ReportListBox.Left
                buttonearliest.Text = "Earliest"
                AddHandler buttonearliest.Click, AddressOf FloatingReportButtons_Click

                ' button1 is reused for the Closest and In Error Cone buttons after the refresh
                ' button is added. Each New creates a separate control, so the earlier buttons
                ' stay on the form.
                button1 = New Windows.Forms.Button
                button1.Name = "bottombuttonsortclosest"
                Me.Controls.Add(button1)
                button1.AutoSize = True
                button1.Top = ReportListBox.Bottom + 5
                button1.Left = buttonearliest.Right + 6
                button1.Text = "Closest"
                AddHandler button1.Click, AddressOf FloatingReportButtons_Click

                button2 = New Windows.Forms.Button
                button2.Name = "bottombuttonsortalphabetical"
                Me.Controls.Add(button2)
                button2.AutoSize = True
                button2.Top = ReportListBox.Bottom + 5
                button2.Left = button1.Right + 6
                button2.Text = "Alphabetical"
                AddHandler button2.Click, AddressOf FloatingReportButtons_Click

                Dim button3 As Windows.Forms.Button
                button3 = New Windows.Forms.Button
                button3.Name = "bottombuttonallitems"
                Me.Controls.Add(button3)
                button3.AutoSize = True
                button3.Top = ReportListBox.Bottom + 5
                button3.Left = button2.Right + 6
                button3.Text = "All Items"
                ' The local-areas report shows the same reset button with the text "All Locals".
                If CurrentReportName = "Evacuation Timing Local Areas" Then button3.Text = "All Locals"
                AddHandler button3.Click, AddressOf FloatingReportButtons_Click

                'add buttons to be able to select out only those locations known to be in the Error zone
                button1 = New Windows.Forms.Button
                button1.Name = "bottombuttonerrorcone"
                Me.Controls.Add(button1)
                button1.AutoSize = True
                button1.Top = ReportListBox.Bottom + 5
                button1.Left = button3.Right + 6
                button1.Text = "In Error Cone"
                AddHandler button1.Click, AddressOf FloatingReportButtons_Click

            Case "Facility Timing Details"

                'refresh the report
                Dim button1 As Windows.Forms.Button
                button1 = New Windows.Forms.Button
                button1.Name = "bottombuttonrefresh"
                button1.AccessibleName = CurrentReportName
                Me.Controls.Add(button1)
                button1.Top = ReportListBox.Bottom + 5
                button1.Left = ReportListBox.Right - button1.Width - 16
                button1.Text = "Refresh"
                AddHandler button1.Click, AddressOf FloatingReportButtons_Click

                Dim buttonfacilityfilter As Button
                buttonfacilityfilter = New Button
                buttonfacilityfilter.Name = "bottombuttonfacilityfilter"
                Me.Controls.Add(buttonfacilityfilter)
                buttonfacilityfilter.AutoSize = True
                buttonfacilityfilter.Top = ReportListBox.Bottom + 5
                buttonfacilityfilter.Left = ReportListBox.Left
                ' The filter text shows whether FacilityFilter.ListSelectedOnly is set. The
                ' handler rewrites it after the filter dialog closes.
                If FacilityFilter.ListSelectedOnly = True Then
                    buttonfacilityfilter.Text = "Filter (SOME).."
                Else
                    buttonfacilityfilter.Text = "Filter (ALL).."
                End If
                AddHandler buttonfacilityfilter.Click, AddressOf FloatingReportButtons_Click

                'add buttons to set facility options
                Dim buttonfacilityop As Windows.Forms.Button
                buttonfacilityop = New Windows.Forms.Button
                buttonfacilityop.Name = "bottombuttonfacilityoptions"
                Me.Controls.Add(buttonfacilityop)
                buttonfacilityop.AutoSize = True
                buttonfacilityop.Top = ReportListBox.Bottom + 5
                buttonfacilityop.Left = buttonfacilityfilter.Right + 5
                buttonfacilityop.Text = "Set Facility Options..."
                AddHandler buttonfacilityop.Click, AddressOf FloatingReportButtons_Click

                'add a combo box so that different Cat's can be chosen and visualized
                Dim CountyCatString As String = ""

                ' Category combo with five entries, CAT 1 to CAT 5. The entry equal to
                ' MaxForecastCatThisAdvisory is labelled as the forecast and preselected, and
                ' LastRain records its number. If the forecast category is outside 1 to 5,
                ' LastRain stays 0, SelectedIndex becomes -1 and no entry is selected.
                Dim Cat1ComboBox As ComboBox
                Cat1ComboBox = New ComboBox
                Cat1ComboBox.Name = "bottombuttonfacilitycategoryused"
                Me.Controls.Add(Cat1ComboBox)
                Cat1ComboBox.Width = 135
                Cat1ComboBox.Top = ReportListBox.Bottom + 5
                Cat1ComboBox.Left = buttonfacilityop.Right + 5
                For i = 1 To 5
                    CountyCatString = "CAT" & Str(i) & " (user selected)"
                    If i = MaxForecastCatThisAdvisory Then
                        CountyCatString = "CAT" & Str(i) & " (NHC forecast)"
                        LastRain = i
                    End If
                    Cat1ComboBox.Items.Add(CountyCatString)
                Next
                Cat1ComboBox.SelectedIndex = LastRain - 1
                ' The choice takes effect when Refresh or an advisory button reads it back from
                ' this control's text.
                AddHandler Cat1ComboBox.Click, AddressOf FloatingReportButtons_Click

                Dim bottombuttonfacilityexport1 As Windows.Forms.Button
                bottombuttonfacilityexport1 = New Windows.Forms.Button
                bottombuttonfacilityexport1.Name = "bottombuttonfacilityexport1"
                Me.Controls.Add(bottombuttonfacilityexport1)
                bottombuttonfacilityexport1.AutoSize = True
                bottombuttonfacilityexport1.Top = ReportListBox.Bottom + 5
                bottombuttonfacilityexport1.Left = Cat1ComboBox.Right + 5
                bottombuttonfacilityexport1.Text = "Export..."
                AddHandler bottombuttonfacilityexport1.Click, AddressOf FloatingReportButtons_Click

                Dim bottombuttonfacilityforward As Windows.Forms.Button
                bottombuttonfacilityforward = New Windows.Forms.Button
                ' Advisory buttons are fixed at 50 px wide. Their handler branches recompute the
                ' storm data for the new record and reset the category combo before rebuilding.
                bottombuttonfacilityforward.Name = "facilitybottombuttonadvyplus"
                Me.Controls.Add(bottombuttonfacilityforward)
                bottombuttonfacilityforward.Width = 50
                bottombuttonfacilityforward.Text = "Advy + "
                bottombuttonfacilityforward.Top = ReportListBox.Bottom + 5
                bottombuttonfacilityforward.Left = bottombuttonfacilityexport1.Right + 5
                AddHandler bottombuttonfacilityforward.Click, AddressOf FloatingReportButtons_Click

                Dim bottombuttonfacilitybackward As Windows.Forms.Button
                bottombuttonfacilitybackward = New Windows.Forms.Button
                bottombuttonfacilitybackward.Name = "facilitybottombuttonadvyminus"
                Me.Controls.Add(bottombuttonfacilitybackward)
                bottombuttonfacilitybackward.Width = 50
                bottombuttonfacilitybackward.Text = "Advy - "
                bottombuttonfacilitybackward.Top = ReportListBox.Bottom + 5
                bottombuttonfacilitybackward.Left = bottombuttonfacilityforward.Right + 5
                AddHandler bottombuttonfacilitybackward.Click, AddressOf FloatingReportButtons_Click

                ' Facility reports always open with sort type 0, as on a tab.
                AnalysisSortType = 0

            Case "Closest Approach Of Storm Center"

                Dim button1 As Windows.Forms.Button

                'setup refresh button 
                button1 = New Windows.Forms.Button
                button1.Name = "bottombuttonrefresh"
                button1.AccessibleName = CurrentReportName
                Me.Controls.Add(button1)
                button1.Top = ReportListBox.Bottom + 5
                button1.Left = ReportListBox.Right - button1.Width - 16
                button1.Text = "Refresh"
                AddHandler button1.Click, AddressOf FloatingReportButtons_Click

                'add buttons so the user can sort the results in order of arrival, by alphabet, or by proximity to location

                Dim button4 As Windows.Forms.Button
                button4 = New Windows.Forms.Button
                button4.Name = "bottombuttonsortearliest"
                Me.Controls.Add(button4)
                button4.AutoSize = True
                button4.Top = ReportListBox.Bottom + 5
                button4.Left = ReportListBox.Left
                button4.Text = "Earliest"
                AddHandler button4.Click, AddressOf FloatingReportButtons_Click

                Dim button2b As Windows.Forms.Button
                button2b = New Windows.Forms.Button
                button2b.Name = "bottombuttonsortclosest"
                Me.Controls.Add(button2b)
                button2b.AutoSize = True
                button2b.Top = ReportListBox.Bottom + 5
                button2b.Left = button4.Right + 6
                button2b.Text = "Closest"
                AddHandler button2b.Click, AddressOf FloatingReportButtons_Click

                Dim button3 As Windows.Forms.Button
                button3 = New Windows.Forms.Button
                button3.Name = "bottombuttonsortalphabetical"
                Me.Controls.Add(button3)
                button3.AutoSize = True
                button3.Top = ReportListBox.Bottom + 5
                button3.Left = button2b.Right + 6
                button3.Text = "Alphabetical"
                AddHandler button3.Click, AddressOf FloatingReportButtons_Click
        End Select

        ' InStr returns a position and is used as a truth value here: any nonzero position means a
        ' risk profile report. The grid is hidden but kept, and the resource list is still placed
        ' from its bottom edge.
        If InStr(CurrentReportName, "Risk Profile") Then

            Dim RPGraph As Windows.Forms.PictureBox

            ReportListBox.Visible = False

            RPGraph = New Windows.Forms.PictureBox
            RPGraph.Name = "riskprofilegraph"
            Me.Controls.Add(RPGraph)
            RPGraph.Top = 85
            RPGraph.Left = 120
            RPGraph.Width = 545
            RPGraph.Height = Me.Height - RPGraph.Top - ReportBottomButtonHeight - 46
            ' The graph's Resize goes to the shared handler. Its risk profile block re-reads the
            ' state and county each time the graph changes size.
            AddHandler RPGraph.Resize, AddressOf FloatingReportButtons_Click

            Dim RPlogoboxlocal As Windows.Forms.PictureBox
            RPlogoboxlocal = New Windows.Forms.PictureBox
            RPlogoboxlocal.Name = "riskprofileemlogobox"
            Me.Controls.Add(RPlogoboxlocal)
            RPlogoboxlocal.Top = RPGraph.Top
            RPlogoboxlocal.Left = 8
            RPlogoboxlocal.Width = 97
            RPlogoboxlocal.BorderStyle = BorderStyle.FixedSingle
            ' Square logo box, 97 px, in the left column above the county list.
            RPlogoboxlocal.Height = RPlogoboxlocal.Width

            'refresh button 
            Dim Rbutton As Windows.Forms.Button
            Rbutton = New Windows.Forms.Button
            Rbutton.Name = "riskprofilebottombuttonrefresh"
            Rbutton.AccessibleName = CurrentReportName
            Me.Controls.Add(Rbutton)
            Rbutton.Top = RPGraph.Bottom + 5
            ' Aligned here to the graph's right edge. Its name contains "bottombuttonrefresh", so
            ' AdjustFloatingReportWidth later lines it up with the grid's right edge instead.
            Rbutton.Left = RPGraph.Right - Rbutton.Width
            Rbutton.Text = "Refresh"
            AddHandler Rbutton.Click, AddressOf FloatingReportButtons_Click


            'setup the location list menu 
            Dim countylistbox As Windows.Forms.ListBox
            countylistbox = New Windows.Forms.ListBox
            countylistbox.Name = "riskprofileboxcountylist"
            Me.Controls.Add(countylistbox)
            countylistbox.Top = RPlogoboxlocal.Bottom + 5
            countylistbox.Left = 4
            countylistbox.Height = 100
            ' Left column widths come from the graph's left edge: 120 - 8 - 4 = 108 for the list
            ' and 120 - 4 - 4 = 112 for the buttons below.
            countylistbox.Width = RPGraph.Left - RPlogoboxlocal.Left - 4
            countylistbox.Text = "Choose Location"
            ' Selecting a county raises SelectedIndexChanged into the handler, which returns to
            ' group 1 in the detailed view and redraws.
            AddHandler countylistbox.SelectedIndexChanged, AddressOf FloatingReportButtons_Click

            'risk area definition button 
            Dim AreaDefButton As Button
            AreaDefButton = New Windows.Forms.Button
            AreaDefButton.Name = "riskprofilebuttonriskareadefinition"
            Me.Controls.Add(AreaDefButton)
            ' Side buttons stack downward, each 4 px under the one above (5 under the list). The
            ' handler maps each to a group number from 1 to 5.
            AreaDefButton.Top = countylistbox.Bottom + 5
            AreaDefButton.Left = 4
            AreaDefButton.Height = 30
            AreaDefButton.Width = RPGraph.Left - AreaDefButton.Left - 4
            AreaDefButton.Text = "Risk Area Definition"
            AddHandler AreaDefButton.Click, AddressOf FloatingReportButtons_Click

            'Storm Intensity and Evac Scenario button 
            Dim StormIntensityButton As Windows.Forms.Button
            StormIntensityButton = New Windows.Forms.Button
            StormIntensityButton.Name = "riskprofilebuttonstormintensity"
            Me.Controls.Add(StormIntensityButton)
            StormIntensityButton.Top = AreaDefButton.Bottom + 4
            StormIntensityButton.Left = 4
            StormIntensityButton.Height = 45
            StormIntensityButton.Width = RPGraph.Left - AreaDefButton.Left - 4
            StormIntensityButton.Text = "Storm Intensity and Evac Scenario"
            AddHandler StormIntensityButton.Click, AddressOf FloatingReportButtons_Click

            'Evacuation characteristics button 
            Dim EvacTimeButton As Windows.Forms.Button
            EvacTimeButton = New Windows.Forms.Button
            EvacTimeButton.Name = "riskprofilebuttonevaccharacteristics"
            Me.Controls.Add(EvacTimeButton)
            EvacTimeButton.Top = StormIntensityButton.Bottom + 4
            EvacTimeButton.Left = 4
            EvacTimeButton.Height = 45
            EvacTimeButton.Width = RPGraph.Left - AreaDefButton.Left - 4
            EvacTimeButton.Text = "Evacuation Characteristics"
            AddHandler EvacTimeButton.Click, AddressOf FloatingReportButtons_Click

            'other considerations button 
            Dim othercondbutton As Windows.Forms.Button
            othercondbutton = New Windows.Forms.Button
            othercondbutton.Name = "riskprofilebuttonotherconsiderations"
            Me.Controls.Add(othercondbutton)
            othercondbutton.Top = EvacTimeButton.Bottom + 4
            othercondbutton.Left = 4
            othercondbutton.Height = 45
            othercondbutton.Width = RPGraph.Left - AreaDefButton.Left - 4
            othercondbutton.Text = "Other Considerations"
            AddHandler othercondbutton.Click, AddressOf FloatingReportButtons_Click

            'one-way concerns button 
            Dim onewayconcernbutton As Windows.Forms.Button
            onewayconcernbutton = New Windows.Forms.Button
            ' The handler shows or hides this button by the number of state or local groups.
            onewayconcernbutton.Name = "riskprofilebuttononewayconcerns"
            Me.Controls.Add(onewayconcernbutton)
            onewayconcernbutton.Top = othercondbutton.Bottom + 4
            onewayconcernbutton.Left = 4
            onewayconcernbutton.Height = 30
            onewayconcernbutton.Width = RPGraph.Left - AreaDefButton.Left - 4
            onewayconcernbutton.Text = "One-Way Concerns"
            AddHandler onewayconcernbutton.Click, AddressOf FloatingReportButtons_Click

            'setup the resource display list
            Dim localstatebox As Windows.Forms.ComboBox
            localstatebox = New Windows.Forms.ComboBox
            ' The resource list and its GO button sit on the grid's bottom line. Changing the list
            ' only runs the shared risk profile setup, and the lookup happens when GO is clicked.
            localstatebox.Name = "riskprofilebottombuttonreferenceslist"
            Me.Controls.Add(localstatebox)
            localstatebox.Top = ReportListBox.Bottom + 5
            localstatebox.Left = 4
            localstatebox.Height = 20
            localstatebox.Width = 188
            AddHandler localstatebox.SelectedIndexChanged, AddressOf FloatingReportButtons_Click

            Dim buttonresources As Windows.Forms.Button
            buttonresources = New Windows.Forms.Button
            buttonresources.Name = "riskprofilebottombuttonreferenceslistgo"
            Me.Controls.Add(buttonresources)
            buttonresources.AutoSize = True
            buttonresources.Text = "GO"
            buttonresources.Top = ReportListBox.Bottom + 2
            buttonresources.Left = localstatebox.Right + 5
            buttonresources.Width = 15
            AddHandler buttonresources.Click, AddressOf FloatingReportButtons_Click

            'setup a label for the resource listing
            Dim localstatelabel As Windows.Forms.Label
            localstatelabel = New Windows.Forms.Label
            localstatelabel.Name = "riskprofilebottombuttonreferenceslistlabel"
            Me.Controls.Add(localstatelabel)
            ' Placed 15 px above the list here. The toggle and resize code put it 10 px above the
            ' bottom edge instead.
            localstatelabel.Top = localstatebox.Top - 15
            localstatelabel.Left = localstatebox.Left
            localstatelabel.Text = "Resources...."

            'summary qualitative information button 
            Dim buttonsummary As Windows.Forms.Button
            ' Summary, Advy +, Advy - and Evac Options follow GO from left to right on the graph's
            ' bottom line. The first click replaces Summary's padded text with the mode text.
            buttonsummary = New Windows.Forms.Button
            buttonsummary.Name = "riskprofilebottombuttonsummary"
            Me.Controls.Add(buttonsummary)
            buttonsummary.Width = 120
            buttonsummary.Text = "Summary            "
            buttonsummary.Top = RPGraph.Bottom + 5
            buttonsummary.Left = buttonresources.Right + 6
            AddHandler buttonsummary.Click, AddressOf FloatingReportButtons_Click

            'add buttons so the user can move through the advisories
            Dim bottombuttonadvyplus As Windows.Forms.Button
            bottombuttonadvyplus = New Windows.Forms.Button
            bottombuttonadvyplus.Name = "riskprofilebottombuttonadvyplus"
            Me.Controls.Add(bottombuttonadvyplus)
            bottombuttonadvyplus.Width = 50
            bottombuttonadvyplus.Text = "Advy + "
            bottombuttonadvyplus.Top = RPGraph.Bottom + 5
            bottombuttonadvyplus.Left = buttonsummary.Right + 6
            AddHandler bottombuttonadvyplus.Click, AddressOf FloatingReportButtons_Click

            'add buttons so the user can move through the advisories
            Dim bottombuttonadvyminus As Windows.Forms.Button
            bottombuttonadvyminus = New Windows.Forms.Button
            bottombuttonadvyminus.Name = "riskprofilebottombuttonadvyminus"
            Me.Controls.Add(bottombuttonadvyminus)
            bottombuttonadvyminus.Width = 50
            bottombuttonadvyminus.Text = "Advy - "
            bottombuttonadvyminus.Top = RPGraph.Bottom + 5
            bottombuttonadvyminus.Left = bottombuttonadvyplus.Right + 6
            AddHandler bottombuttonadvyminus.Click, AddressOf FloatingReportButtons_Click

            'add buttons so the user can set evac options
            Dim RPEvacOptionsButton As Windows.Forms.Button
            RPEvacOptionsButton = New Windows.Forms.Button
            RPEvacOptionsButton.Name = "riskprofilebottombuttonevacoptions"
            Me.Controls.Add(RPEvacOptionsButton)
            RPEvacOptionsButton.AutoSize = True
            RPEvacOptionsButton.Text = "Evac Options.."
            RPEvacOptionsButton.Top = RPGraph.Bottom + 5
            RPEvacOptionsButton.Left = bottombuttonadvyminus.Right + 6
            AddHandler RPEvacOptionsButton.Click, AddressOf FloatingReportButtons_Click
        End If

    End Sub

    ''' <summary>
    ''' 0 is the hidden value in the report location list given where the click handler sets
    ''' Floating, so after closing, the report is no longer counted as floating.
    ''' </summary>
    Private Sub FloatingReportForm_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        CurrentReportLocation = 0  'not shown
    End Sub


    Private Sub FloatingReportForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' This form is TopMost from the designer. Clearing TopMost on Ellaza leaves only
        ' this report window pinned above the others.
        Ellaza.TopMost = False
    End Sub

    Private Sub FloatingReportForm_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged
    End Sub


    ''' <summary>
    ''' After a user resize, the grid or graph is stretched to the new height, and the button row,
    ''' evac label and resource label move under it. When the grid is present, the form is kept at
    ''' least 233 px tall and the width is refitted. The graphs are redrawn for their new size.
    ''' </summary>
    Private Sub FloatingReportForm_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd

        Dim ctl As Windows.Forms.Control
        Dim SelectedTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv = Nothing
        Dim BottomOfReportList As Integer

        For Each ctl In Me.Controls
            If ctl.Name = "reportlist" Then

                ' Example: with the form at 500, top 85 and ReportBottomButtonHeight 30, the grid
                ' is 347 tall. A form dragged to 200 is first set back to 233.
                If Me.Height < 233 Then Me.Height = 233
                ctl.Height = Me.Height - ctl.Top - 38 - ReportBottomButtonHeight
                BottomOfReportList = ctl.Bottom
                AdjustFloatingReportWidth()
            End If

            If ctl.Name = "reportgraph" Then
                If ctl.Height < 233 Then ctl.Height = 233
                ctl.Height = Me.Height - ctl.Top - 38 - ReportBottomButtonHeight
                BottomOfReportList = ctl.Bottom
                ' The speed graph is redrawn to fit its new height.
                LoadLocationSpeedIntoGraph(ctl)
            End If

            ' The risk profile graph uses a 42 px margin and is held at 233 or more. The current
            ' view, summary or group, is then redrawn with SelectedTabPage still Nothing.
            If ctl.Name = "riskprofilegraph" Then
                If ctl.Height < 233 Then ctl.Height = 233
                ctl.Height = Me.Height - ctl.Top - 42 - ReportBottomButtonHeight
                BottomOfReportList = ctl.Bottom
                If ctl.Height < 233 Then ctl.Height = 233
                If RPSummaryOn = True Then
                    RPGroup = 1
                    RPSummaryResultsDone = False
                    DoRiskProfileSummary(SelectedTabPage)
                Else
                    DoRiskProfile(SelectedTabPage)
                End If

            End If

        Next
        ' Controls are placed by name as in the explanation toggle: the button row 2 px under, the
        ' evac label 8 px under and the resource label 10 px above. BottomOfReportList comes from
        ' the last matching control in the first loop; for a risk profile report that is the
        ' graph, which was added after the grid.
        For Each ctl In Me.Controls
            If InStr(ctl.Name, "bottombutton") > 0 Then
                ctl.Top = BottomOfReportList + 2
            End If

            If ctl.Name = "evacsettingslabel" Then
                ctl.Top = BottomOfReportList + 8
            End If

            If InStr(ctl.Name, "bottombuttonreferenceslistlabel") > 0 Then
                ctl.Top = BottomOfReportList - 10
            End If

        Next


    End Sub

    ''' <summary>
    ''' Widens the grid with the form, keeping 20 px on the right and at least 665 px. Example: a
    ''' form 800 wide gives 800 - 10 - 20 = 770 with the right edge at 780, and any form under 695
    ''' gives 665. Each control whose name contains "bottombuttonrefresh" then goes 16 px inside
    ''' that right edge.
    ''' </summary>
    Sub AdjustFloatingReportWidth()

        Dim ControlRight As Integer

        For Each ctl As Windows.Forms.Control In Me.Controls
            If ctl.Name = "reportlist" Then
                ctl.Width = Me.Width - ctl.Left - 20
                If ctl.Width < 665 Then ctl.Width = 665
                ControlRight = ctl.Right
            End If
        Next

        ' ControlRight is 0 when no grid exists, and a refresh button would then be placed left of
        ' the form's edge.
        For Each ctl As Windows.Forms.Control In Me.Controls
            If InStr(ctl.Name, "bottombuttonrefresh") > 0 Then
                ctl.Left = ControlRight - ctl.Width - 16
            End If
        Next

    End Sub


End Class
