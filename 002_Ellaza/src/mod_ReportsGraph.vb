' Loads per-report explanation and caution text from a config file, runs the analysis-report flow,
' builds the headline for a report and marks which counties fall inside the average-error regions.
' DoAnalysisReport works almost entirely through shared globals such as CurrentReportName,
' CurrentReportLocation, JustRefreshTheAnalysis, MsgBoxResponse and Advisory1. It picks a report,
' checks that a storm is loaded, prepares the tab or floating form, and then dispatches on the
' exact report name to a builder. Several builders first need a location or scenario dialog.
' GetReportHeadlineLabel and IsCountyInAvgError read the same advisory and county arrays that the
' builders rely on.
Imports Ellaza.Scheduler
Imports GemBox.Spreadsheet
Imports MapSuite4Desktop
Imports MapSuite4Desktop.Core
Imports MapSuite4Desktop.Native
Imports MapSuite4Desktop.Win32
Imports MapSuite4Desktop.Win32.Layers
Imports MapSuite4Desktop.Win32.Styles
Imports MapSuite4Desktop.Win32.Overlays
Imports Syncfusion.Windows.Forms.Tools

Partial Module mod_ReportsGraph
    Dim tellEm As AnnounceForm

    ''' <summary>
    ''' Fills ReportExplanation from listexplain.cfg. The file starts with a report count, followed
    ''' by sections that each open with "[explain]" and a name line; an optional "[caution]" line
    ''' switches the lines after it into the caution text. For example, the lines "[explain]",
    ''' "Storm Statistics", "line a", "[caution]", "line b" give entry 1 the name "Storm
    ''' Statistics", ReportExplain "line a" &amp; vbLf and ReportCautions "line b" &amp; vbLf. Any
    ''' exception, including a LineInput past the end of the file, goes to TimedAlert instead of
    ''' propagating.
    ''' </summary>
    Public Sub DefaultSetup_ReportExplain()
        Dim Filename, InString As String
        Dim ReadingCaution As Boolean
        Dim ReportInfoPtr, NumReports As Short
        Const FileName2 = "listexplain.cfg"

        Filename = Folders.HurrevacAppDataDirectory & "\" & FileName2

        Try
            InString = ""
            FileOpen(1, Filename, OpenMode.Input)

            ' The leading count sizes the array. Entries run from 0 to NumReports, and sections
            ' fill from index 1, so a file with more sections than its count throws when it
            ' indexes past the end.
            Input(1, NumReports)

            ReDim ReportExplanation(NumReports)


            ' Any text before the first "[explain]" is appended to entry 0, which no section ever
            ' uses.
            ReportInfoPtr = 0

            'Loop through the file, reading it
            Do While Not EOF(1)
                InString = LineInput(1)

                If Trim(InString) = "[explain]" Then
                    ReportInfoPtr = ReportInfoPtr + 1
                    ReadingCaution = False
                    ' Reads the name line first and then the first body line, so that line still
                    ' reaches the checks below. If that line is "[caution]", the next If catches
                    ' it in the same pass.
                    InString = Trim(LineInput(1))
                    ReportExplanation(ReportInfoPtr).ReportName = InString
                    InString = Trim(LineInput(1))
                End If
                If Trim(InString) = "[caution]" Then
                    ReadingCaution = True
                    InString = Trim(LineInput(1))
                End If

                If Not (ReadingCaution) Then
                    ' Every body line gets a trailing vbLf, so each text ends with a line break
                    ' and lines accumulate in file order.
                    ReportExplanation(ReportInfoPtr).ReportExplain = ReportExplanation(ReportInfoPtr).ReportExplain & InString & vbLf
                Else
                    ReportExplanation(ReportInfoPtr).ReportCautions = ReportExplanation(ReportInfoPtr).ReportCautions & InString & vbLf
                End If

            Loop

            ' FileClose with no arguments closes every file opened with FileOpen, including file
            ' number 1.
            FileClose()
        Catch ex As Exception
            TimedAlert("There was an error generated in DefaultSetup_ReportExplain: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs one analysis report from start to finish: selection, storm check, preparing the
    ''' destination, the name-based builder call and grid styling. The Finally block clears
    ''' CalledFromDoAnalysisReport and the wait cursor even on every early Exit Sub, because those
    ''' exits are inside the Try.
    ''' </summary>
    Public Sub DoAnalysisReport(Optional ByVal reportSelected As Boolean = False)
        Dim reply As System.Windows.Forms.DialogResult
        Dim rptTabPage As TabPageAdv

        CalledFromDoAnalysisReport = True
        Ellaza.WaitCursorOn()

        Try

            'Select a storm report from the box
            If JustRefreshTheAnalysis Then
                ' A refresh reuses the current report and destination, so the selection dialog,
                ' the storm check and the loading step are all skipped.
                reply = System.Windows.Forms.DialogResult.OK
            Else
                If Not reportSelected Then
                    reply = ReportsSelectionForm.ShowDialog
                    If reply = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
                End If

                ' The comparison is case-insensitive and ignores surrounding spaces. The four
                ' wind-probability reports skip the storm check, and the Case Else exempts only
                ' the rainfall and flood reports, matched by their exact case.
                Select Case CurrentReportName.Trim.ToLower

                    Case "Wind Probabilities All Affected Areas".ToLower, "Wind Probabilities Single Location".ToLower,
                         "Wind Probabilities Single Location Graph".ToLower, "Wind Probabilities Local Areas".ToLower
                        'Do nothing

                    Case Else
                        If Trim(Advisory1(1).StormName) = "" And Not (CurrentReportName = "Rainfall For All Affected Areas") And Not (CurrentReportName = "Flood Outlook For All Affected Areas") Then
                            MsgBox("Please select a storm from Active or Archived storm")

                            MsgBoxResponse = System.Windows.Forms.DialogResult.Cancel
                            Exit Sub
                        End If
                End Select

                ' Resetting this to OK means that only a Cancel set during the loading step below
                ' can stop the run at the check after the Select.
                MsgBoxResponse = System.Windows.Forms.DialogResult.OK

                Select Case CurrentReportLocation
                    Case ReportLocation.NewTab
                        LoadAnalysisTab()
                    Case ReportLocation.ExistingTab
                        LoadAnalysisTab()
                    Case ReportLocation.Floating

                        ' The floating form is shown and pinned on top only the first time; after
                        ' that it is just reloaded.
                        If Not FloatingReportForm.Visible Then
                            FloatingReportForm.Show()
                            FloatingReportForm.TopMost = True
                        End If
                        FloatingReportForm.LoadAnalysisForm()

                    Case ReportLocation.Summary
                        FloatingReportForm.Visible = False
                        ' Summary is the only destination branch that sets reply. This matters
                        ' when reportSelected skipped the dialog and left reply at its default of
                        ' None, which would otherwise skip the report dispatch below.
                        reply = System.Windows.Forms.DialogResult.OK
                        FloatingReportForm.LoadAnalysisForm()
                End Select

                If MsgBoxResponse = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
            End If

            ' The selected tab is captured even for floating and summary reports, so the grid
            ' styling at the end always acts on the main tab control's current page.
            rptTabPage = Ellaza.TextAndMapTab.SelectedTab
            ' Only locations that compare below Floating record the report name on the tab page.
            If CurrentReportLocation < ReportLocation.Floating Then rptTabPage.AccessibleName = CurrentReportName

            If reply = System.Windows.Forms.DialogResult.OK Then


                ' Matching here is exact and case-sensitive, unlike the storm check above.
                ' Risk-profile names match no Case and are handled after the Select.
                Select Case CurrentReportName

                    Case "Storm Statistics"
                        ReportStormStatsList(rptTabPage)

                    Case "Storm Statistics Graph"
                        ReportStormStatsGraph(rptTabPage)

                    Case "Error Swath Affected Areas"
                        ReportErrorSwathAffectedList(rptTabPage)

                    Case "Wind Decay Affected Areas"
                        ' The same cancel pattern repeats in several cases below. During a refresh
                        ' the dialog is skipped and the earlier choice is reused. If the user
                        ' cancels the dialog, the tab just prepared is removed, or the floating
                        ' form is closed, so no empty report is left behind.
                        reply = System.Windows.Forms.DialogResult.Cancel
                        If Not JustRefreshTheAnalysis Then
                            reply = MEOWChooseForm.ShowDialog()
                            If reply = System.Windows.Forms.DialogResult.Cancel Then
                                If CurrentReportLocation <> ReportLocation.Floating Then
                                    Ellaza.RemoveAnalysisTab(rptTabPage)
                                Else
                                    FloatingReportForm.Close()
                                End If
                                Exit Sub
                            End If
                        End If

                        ReportWindDecayAffectedList(rptTabPage)

                    Case "Rainfall For All Affected Areas"
                        ReportRainfallAffectedList(rptTabPage)

                    Case "Flood Outlook For All Affected Areas"
                        If Not FloodOutlookLoaded Then
                            GetFloodOutlook()
                        End If
                        ReportFloodAffectedList(rptTabPage)

                    Case "Wind Timing for Single Location"

                        SingleLocIsLatLon = False
                        reply = System.Windows.Forms.DialogResult.Cancel
                        If Not (JustRefreshTheAnalysis) Then
                            reply = SelectCountyForm.ShowDialog
                            If reply = System.Windows.Forms.DialogResult.Cancel Then
                                If CurrentReportLocation <> ReportLocation.Floating Then
                                    Ellaza.RemoveAnalysisTab(rptTabPage)
                                Else
                                    FloatingReportForm.Close()
                                End If
                                Exit Sub
                            End If
                        End If

                        ReportWindTimingSingleLocList(rptTabPage)

                    Case "Wind Timing for Single Location-Summary"

                        SingleLocIsLatLon = False
                        ' The summary variant asks for a county only when none is chosen yet, that
                        ' is while SelectedCounty is negative.
                        If SelectedCounty < 0 Then
                            reply = System.Windows.Forms.DialogResult.Cancel
                            If Not (JustRefreshTheAnalysis) Then
                                reply = SelectCountyForm.ShowDialog
                                If reply = System.Windows.Forms.DialogResult.Cancel Then
                                    If CurrentReportLocation <> ReportLocation.Floating Then
                                        Ellaza.RemoveAnalysisTab(rptTabPage)
                                    Else
                                        FloatingReportForm.Close()
                                    End If
                                    Exit Sub
                                End If
                            End If
                        End If

                        ReportWindTimingSingleLocList(rptTabPage)

                    Case "Wind Timing for Single Location LatLon"
                        SingleLocIsLatLon = True
                        ReportWindTimingSingleLocList(rptTabPage)

                    Case "Wind Timing All Affected Areas"

                        ' One builder serves both wind-timing cases; the flag set just before the
                        ' call is all that tells them apart.
                        WindTimingLocalAreas = False
                        ReportWindTimingAllAffectedList(rptTabPage)


                    Case "Wind Timing for Local Areas Only"
                        WindTimingLocalAreas = True
                        ReportWindTimingAllAffectedList(rptTabPage)

                    Case "Wind Probabilities All Affected Areas"

                        ReportWindProbsAllAffected(rptTabPage)


                    Case "Wind Probabilities Local Areas"

                        ReportWindProbsLocals(rptTabPage)

                    Case "Wind Probabilities Single Location Graph"
                        SingleLocIsLatLon = False
                        reply = System.Windows.Forms.DialogResult.Cancel
                        If Not (JustRefreshTheAnalysis) Then
                            reply = SelectCountyForm.ShowDialog
                            If reply = System.Windows.Forms.DialogResult.Cancel Then
                                If CurrentReportLocation <> ReportLocation.Floating Then
                                    Ellaza.RemoveAnalysisTab(rptTabPage)
                                Else
                                    FloatingReportForm.Close()
                                End If
                                Exit Sub
                            End If
                        End If
                        ReportWindProbsSingleLocationGraph(rptTabPage)

                    Case "Wind Probabilities Single Location"
                        SingleLocIsLatLon = False
                        reply = System.Windows.Forms.DialogResult.Cancel
                        If Not (JustRefreshTheAnalysis) Then
                            reply = SelectCountyForm.ShowDialog
                            If reply = System.Windows.Forms.DialogResult.Cancel Then
                                If CurrentReportLocation <> ReportLocation.Floating Then
                                    Ellaza.RemoveAnalysisTab(rptTabPage)
                                Else
                                    FloatingReportForm.Close()
                                End If
                                Exit Sub
                            End If
                        End If
                        ReportWindProbabilitiesSingleLocation(rptTabPage)

                    Case "Evacuation Timing Single Location"
                        ' This case sets MsgBoxResponse rather than reply, and the dispatch does
                        ' not read reply again after this point.
                        MsgBoxResponse = System.Windows.Forms.DialogResult.Cancel
                        If Not (JustRefreshTheAnalysis) Then
                            reply = EvacScenarioSelectForm.ShowDialog
                            If reply = System.Windows.Forms.DialogResult.Cancel Then
                                If CurrentReportLocation <> ReportLocation.Floating Then
                                    Ellaza.RemoveAnalysisTab(rptTabPage)
                                Else
                                    FloatingReportForm.Close()
                                End If
                                Exit Sub
                            End If

                        End If

                        DoSingleEvacLocation = True
                        ReportEvacTimingSingleLocList(rptTabPage)
                        ' The chosen location number is kept on the tab page, or on the floating form when the report is floating.
                        If CurrentReportLocation < ReportLocation.Floating Then rptTabPage.AccessibleDescription = ChosenEvacLocation Else FloatingReportForm.AccessibleDescription = ChosenEvacLocation

                    Case "Evacuation Timing Single Location-Summary"
                        MsgBoxResponse = System.Windows.Forms.DialogResult.Cancel
                        If Not (JustRefreshTheAnalysis) Then
                            ' The summary variant asks for a scenario only when ChosenEvacLocation
                            ' is negative, meaning no location has been picked yet.
                            If ChosenEvacLocation < 0 Then
                                reply = EvacScenarioSelectForm.ShowDialog
                                If reply = System.Windows.Forms.DialogResult.Cancel Then
                                    If CurrentReportLocation <> ReportLocation.Floating Then
                                        Ellaza.RemoveAnalysisTab(rptTabPage)
                                    Else
                                        FloatingReportForm.Close()
                                    End If
                                    Exit Sub
                                End If
                            End If
                        End If

                        DoSingleEvacLocation = True
                        ReportEvacTimingSingleLocList(rptTabPage)

                        ' The summary output is read back from the floating form's "reportlist"
                        ' grid. The whole grid, with its column headers, is placed on the
                        ' clipboard.
                        Dim grd As DataGridView = CType(FloatingReportForm.Controls("reportlist"), DataGridView)
                        grd.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
                        grd.SelectAll()
                        Clipboard.SetDataObject(grd.GetClipboardContent)

                    Case "Evacuation Timing All Affected Areas"
                        DoSingleEvacLocation = False
                        EvacEffectsLocalAreas = False
                        ReportEvacTimingAllAreasList(rptTabPage)

                    Case "Evacuation Timing Local Areas"
                        DoSingleEvacLocation = False
                        EvacEffectsLocalAreas = True
                        ReportEvacTimingAllAreasList(rptTabPage)

                    Case "Facility Timing Details"
                        DoSingleEvacLocation = False
                        EvacEffectsLocalAreas = False
                        ReportFacEvacTimingList(rptTabPage)

                    Case "Closest Approach Of Storm Center"
                        ReportClosestApproachAllAreasList(rptTabPage)
                End Select

                If CurrentReportLocation < ReportLocation.Floating Then rptTabPage.Text = ReportTabText()

                Dim rpProf As String = ""
                If InStr(CurrentReportName, "Risk Profile") > 0 Then
                    If CurrentReportLocation < ReportLocation.Floating Then rptTabPage.Tag = "risk profile"
                    ' The last two characters of the trimmed name, upper-cased, form the profile
                    ' code; for example, "... Risk Profile xy" gives "XY". The same code goes to
                    ' both risk-profile loaders.
                    rpProf = UCase(Right(Trim(CurrentReportName), 2))
                    RiskProfile.LoadRiskProfile(rpProf)
                    RiskProfile2.LoadRPStateSpecificItems(rpProf, rptTabPage)
                End If
            End If   'reply = ok from report selection

            ' This runs even when the dispatch was skipped. It gives every grid on the captured
            ' tab page a light gray selection with black text, and clears any selection made while
            ' the grid was being filled.
            For Each element As Control In rptTabPage.Controls
                If TypeOf element Is DataGridView Then
                    With CType(element, DataGridView)
                        .DefaultCellStyle.SelectionBackColor = Color.LightGray
                        .DefaultCellStyle.SelectionForeColor = Color.Black
                        .ClearSelection()
                    End With
                End If
            Next

        Catch ex As Exception
            TimedAlert("There was an error generated in DoAnalysisReport: " & ex.Message)
        Finally
            CalledFromDoAnalysisReport = False
            Ellaza.WaitCursorOff()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the two-line report heading from the current advisory record. For example, a status
    ''' of 3, the name "ANDREW", advisory 12 with suffix "A" and an older record give "Report for
    ''' Hurricane Andrew " &amp; vbLf &amp; "Based on Advisory 12A Issued &lt;date&gt; (OLD
    ''' Advisory)".
    ''' </summary>
    Public Function GetReportHeadlineLabel() As String
        Dim Sys, Loc, Time As String

        GetReportHeadlineLabel = ""
        Sys = ""

        Loc = ""
        Time = ""

        GetReportHeadlineLabel = ""


        ' Status codes outside 1 to 6 leave Sys empty, and the heading then has no system type.
        Select Case Advisory1(CurrentStormThisRecord).StatusOfStorm
            Case 1
                Sys = "Depression"

            Case 2
                Sys = "Tropical Storm"

            Case 3
                Sys = "Hurricane"

            Case 4
                Sys = "Depression"

            Case 5
                Sys = "Tropical Storm"

            Case 6
                Sys = "Typhoon"

        End Select

        ' The storm name is always read from record 1, while the status, number, suffix and date
        ' come from CurrentStormThisRecord.
        If Trim(Advisory1(1).StormName) = "" Then
            GetReportHeadlineLabel = "No Storm Selected"
        Else
            ' Keeps the first character and lower-cases the rest, so "ANDREW" becomes "Andrew".
            ' The blank check above ensures the length is at least 1.
            Loc = Mid(Advisory1(1).StormName, 1, 1) & LCase(Mid(Advisory1(1).StormName, 2, Len(Advisory1(1).StormName) - 1))


            Time = CStr(Advisory1(CurrentStormThisRecord).AdvyNumber)

            Dim AdvDateTimeUnformatted As String = Advisory1(CurrentStormThisRecord).AdvyDateTimeZString

            Dim DateString As String = " "
            GetDateTimeConversion(AdvDateTimeUnformatted, DateString)

            ' The text placed in the heading comes from FcstHourDateTimeString(0), which replaces
            ' whatever GetDateTimeConversion wrote into DateString.
            DateString = FcstHourDateTimeString(0)

            Dim OLDMessage As String = ""
            ' Any record other than the last loaded one is labelled as an old advisory.
            If CurrentStormThisRecord <> CurrentStormTotalRecords Then
                OLDMessage += " (OLD Advisory)"
            End If

            Dim alt As String = ""
            If AlternateTrackOn Then
                Select Case AlternateTrack
                    Case A_PublicSubs.AlternateTrackType.atDirectHit
                        ' A direct-hit track names the target county, using SelectedCounty as an
                        ' index into EdgeCoordsArray and its state number as an index into State.
                        alt = String.Concat("DirectHit   ", State(EdgeCoordsArray(SelectedCounty).StateNumber).Abbrev, " ", RTrim(EdgeCoordsArray(SelectedCounty).CountyName))
                    Case A_PublicSubs.AlternateTrackType.atErrorLeft
                        alt = "ErrorLEFT"
                    Case A_PublicSubs.AlternateTrackType.atErrorRight
                        alt = "ErrorRIGHT"
                End Select
            End If
            GetReportHeadlineLabel = String.Concat("Report for ", Sys, " ", Loc, " ", alt, vbLf, "Based on Advisory ", Time, Advisory1(CurrentStormThisRecord).AdvySuffix, " Issued ", DateString, OLDMessage)

        End If


    End Function

    ''' <summary>
    ''' Sets InErrorSwath and InErrorPlus34Kt for each county that has computed winds. A county
    ''' counts as inside a region if any of its five sampled points lies within that region.
    ''' Counties at index NumCountiesWithWindsComputed or above are not touched.
    ''' </summary>
    Sub IsCountyInAvgError()
        Dim c, d As Single
        Dim i, k As Short

        ' The caller's DoAvgErrorPlus34Kt value is saved here, because the flag is switched both
        ' ways below. It is restored both after the region builds and in the Finally block, so an
        ' error cannot leave it changed.
        Dim tmpDoAvgErrorPlus34Kt As Boolean = DoAvgErrorPlus34Kt

        Try

            ' CreateAvgErrRegion is called once with the flag on and once with it off, before the
            ' loop tests both AverageErrorRegion and AverageErrorPlus34KtRegion.
            DoAvgErrorPlus34Kt = True
            CreateAvgErrRegion()
            DoAvgErrorPlus34Kt = False
            CreateAvgErrRegion()
            DoAvgErrorPlus34Kt = tmpDoAvgErrorPlus34Kt

            For i = 0 To NumCountiesWithWindsComputed - 1
                EdgeCoordsArray(i).InErrorSwath = False

                For k = 0 To 4
                    ' Region coordinates are tenths of a degree with the longitude sign flipped.
                    ' For example, Lon -80.5 and Lat 25.7 give c = 805 and d = 257.
                    c = -EdgeCoordsArray(i).Lon(k) * 10
                    d = EdgeCoordsArray(i).Lat(k) * 10

                    ' The first point found inside a region marks the county and stops that scan.
                    ' If no point is inside, the last assignment in the loop leaves the value at
                    ' 0.
                    If AverageErrorRegion.IsVisible(c, d) Then
                        EdgeCoordsArray(i).InErrorSwath = 1
                        Exit For
                    Else
                        EdgeCoordsArray(i).InErrorSwath = 0
                    End If
                Next k
                For k = 0 To 4
                    c = -EdgeCoordsArray(i).Lon(k) * 10
                    d = EdgeCoordsArray(i).Lat(k) * 10
                    ' The plus-34-kt flag is cleared before each point test, so only a point found
                    ' inside the region can leave it set to 1.
                    EdgeCoordsArray(i).InErrorPlus34Kt = 0
                    If AverageErrorPlus34KtRegion.IsVisible(c, d) Then
                        EdgeCoordsArray(i).InErrorPlus34Kt = 1
                        Exit For
                    Else
                        EdgeCoordsArray(i).InErrorPlus34Kt = 0
                    End If
                Next k
            Next

        Catch ex As Exception
            TimedAlert("There was an error generated in IsCountyInAvgError: " & ex.Message)
        Finally
            DoAvgErrorPlus34Kt = tmpDoAvgErrorPlus34Kt
        End Try

    End Sub

End Module  'mod_Reports_Graph
