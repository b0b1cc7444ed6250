' Builds an hour-by-hour evacuation timing table, hours 0 through 72, for the scenario at
' EvacScenario(ChosenEvacLocation), assuming a direct hit, and writes it into a DataGridView. The
' report title and DisplayTideNote are set first. The scenario's event hours are then found within
' the 72-hour window. For each hour, user timeline entries whose anchor event plus offset falls on
' that hour are inserted first, and then one hour row is filled across eight cells: date/time,
' phase label, countdown, distances to the 34, 50 and 64 kt wind fields and the eye, and daylight
' or dark. Scenarios flagged as a facility take their phase hours from FacilityData instead of the
' scenario, and rows are coloured by storm phase.
Option Strict Off
Option Explicit On
Partial Module mod_ReportsGraph

    ''' <summary>
    ''' Fills ThisGrid, which needs at least eight columns and a row already at index 0, because the
    ''' first hour writes to Rows(0) without adding one. The routine depends on the module-level
    ''' EvacScenario, ChosenEvacLocation, FacilityData, TimeLineOn and UserSetupSetting.
    ''' </summary>
    Private Sub LoadSingleEvacIntoGrid(ThisGrid As DataGridView)
        Dim CountRow As Short, HourNum As Short
        Dim FacilityIndex As Short
        Dim InDark As Boolean, MobilizeHr As Short, EvacuationHr As Short, CloseHr As Short, SSindex As Short, ArriveHr50Kt As Short, ArriveHr64Kt As Short, FloodStartHr As Short
        Dim ArriveEyeHr As Short, ArriveHr34Kt As Short, DecideHr As Short, ArriveHr64KtHr As Short, ArriveHr50KtHr As Short, ArriveHr34KtHr As Short, IntDistance As Long
        Dim IntA As Short, intB As Short, IntC As Short, IntD As Short, FcstMonth As Short, FcstDay As Short, FcstYear As Short, FcstHour As Short
        Dim TStr As String, ColorIndex As Short, MseqNum As Short, bBeginSunset As Short, bBeginSunrise As Short
        Dim i As Short

        Try
            TStr = ""
            ' DisplayTideNote is cleared on every load so that it follows only the current
            ' scenario's HasTideProblem flag.
            DisplayTideNote = False
            If EvacScenario(ChosenEvacLocation).HasTideProblem = True Then DisplayTideNote = True
            TStr = "Evac Timing (Assume DIRECT HIT) for " & RTrim(EvacScenario(ChosenEvacLocation).StateAbbrev & "  " & EvacScenario(ChosenEvacLocation).CountyName)
            TStr = TStr & "  " & EvacScenario(ChosenEvacLocation).ScenarioAbbrev
            ' Flood scenarios are titled "Surge" in place of their abbreviation; the title is
            ' rebuilt rather than having the suffix appended.
            If EvacScenario(ChosenEvacLocation).ScenarioAbbrev = "Flood" Then
                TStr = "Evac Timing (Assume DIRECT HIT) for " & RTrim(EvacScenario(ChosenEvacLocation).StateAbbrev & "  " & EvacScenario(ChosenEvacLocation).CountyName)
                TStr = TStr & "  Surge"
            End If
            ' ActiveReportTitle holds the text built above so that callers can show it as the
            ' report heading.
            ActiveReportTitle = TStr

            ' -1 means "not inside the 0 to 72 window." The search below leaves a value at -1 when
            ' the scenario hour is negative or above 72, and timeline entries anchored to that
            ' event are then skipped.
            ArriveHr34KtHr = -1
            ArriveHr50KtHr = -1
            ArriveHr64KtHr = -1
            DecideHr = -1
            ArriveEyeHr = -1
            ' Each anchor is copied only when the scenario hour matches a loop hour. For example,
            ' an ArriveHr34Kt of 80 never matches, so ArriveHr34KtHr stays -1.
            For HourNum = 0 To 72
                If DecideHr = -1 Then
                    If HourNum = EvacScenario(ChosenEvacLocation).DecisionHr Then DecideHr = HourNum
                End If
                If ArriveEyeHr = -1 Then
                    If HourNum = EvacScenario(ChosenEvacLocation).ArriveHrEye Then ArriveEyeHr = HourNum
                End If
                If ArriveHr64KtHr = -1 Then
                    If HourNum = EvacScenario(ChosenEvacLocation).ArriveHr64Kt Then ArriveHr64KtHr = HourNum
                End If
                If ArriveHr50KtHr = -1 Then
                    If HourNum = EvacScenario(ChosenEvacLocation).ArriveHr50Kt Then ArriveHr50KtHr = HourNum
                End If
                If ArriveHr34KtHr = -1 Then
                    If HourNum = EvacScenario(ChosenEvacLocation).ArriveHr34Kt Then ArriveHr34KtHr = HourNum
                End If
            Next

            ' CountRow is the grid row index being written. It starts at -1 because it is
            ' incremented before each hour row is used, which makes hour 0 land on row 0 when no
            ' timeline rows precede it.
            CountRow = -1
            For HourNum = 0 To 72
                ' Timeline entries are matched by substring of StormEvent. An entry fires at its
                ' anchor hour plus Offset. For example, with the eye at hour 30 and an offset of
                ' -6, LoadTimeLineIntoGrid gets the current CountRow just before hour 24 is
                ' written, and CountRow is bumped so the hour row lands after the inserted row.
                If TimeLineOn Then
                    For i = 0 To UserSetupSetting.TimeLines.Length - 1
                        If InStr(UserSetupSetting.TimeLines(i).StormEvent, "Eye") > 0 Then
                            If HourNum = (ArriveEyeHr + UserSetupSetting.TimeLines(i).Offset) And ArriveEyeHr <> -1 Then
                                LoadTimeLineIntoGrid(ThisGrid, CountRow, i)
                                CountRow = CountRow + 1
                            End If
                        End If
                        If InStr(UserSetupSetting.TimeLines(i).StormEvent, "Dec") > 0 Then
                            ' For facilities, the "Dec" anchor is replaced by the facility's
                            ' MobilizeHr, which is taken as stored and not searched within 0 to 72
                            ' like the other anchors. Later hours keep using this replaced
                            ' DecideHr.
                            If EvacScenario(ChosenEvacLocation).Facility Then
                                FacilityIndex = EvacScenario(ChosenEvacLocation).FacilityNumber
                                DecideHr = FacilityData(FacilityIndex).MobilizeHr
                                If HourNum = (DecideHr + UserSetupSetting.TimeLines(i).Offset) And DecideHr <> -1 Then
                                    LoadTimeLineIntoGrid(ThisGrid, CountRow, i)
                                    CountRow = CountRow + 1
                                End If
                            Else
                                If HourNum = (DecideHr + UserSetupSetting.TimeLines(i).Offset) And DecideHr <> -1 Then
                                    LoadTimeLineIntoGrid(ThisGrid, CountRow, i)
                                    CountRow = CountRow + 1
                                End If
                            End If
                        End If
                        If InStr(UserSetupSetting.TimeLines(i).StormEvent, "34 kt") > 0 Then
                            If HourNum = (ArriveHr34KtHr + UserSetupSetting.TimeLines(i).Offset) And ArriveHr34KtHr <> -1 Then
                                LoadTimeLineIntoGrid(ThisGrid, CountRow, i)
                                CountRow = CountRow + 1
                            End If
                        End If
                        If InStr(UserSetupSetting.TimeLines(i).StormEvent, "50 kt") > 0 Then
                            If HourNum = (ArriveHr50KtHr + UserSetupSetting.TimeLines(i).Offset) And ArriveHr50KtHr <> -1 Then
                                LoadTimeLineIntoGrid(ThisGrid, CountRow, i)
                                CountRow = CountRow + 1
                            End If
                        End If
                        If InStr(UserSetupSetting.TimeLines(i).StormEvent, "64 kt") > 0 Then
                            If HourNum = (ArriveHr64KtHr + UserSetupSetting.TimeLines(i).Offset) And ArriveHr64KtHr <> -1 Then
                                LoadTimeLineIntoGrid(ThisGrid, CountRow, i)
                                CountRow = CountRow + 1
                            End If
                        End If
                    Next
                End If
                ' Every hour takes one row index. A new grid row is added only when the index is
                ' past 0, because row 0 must already exist.
                CountRow = CountRow + 1
                If CountRow > 0 Then ThisGrid.Rows.Add("")
                ' The colour band is chosen from the most advanced event reached, using the
                ' scenario hours. For example, with decision 10, 34 kt 20, 50 kt 25, 64 kt 28 and
                ' eye 32: hour 15 gives 1 (green), 22 gives 2 (cyan), 26 gives 3 (yellow), 30 and
                ' the eye hour 32 give 4 (red), and 33 gives 5. Before the decision hour no branch
                ' runs, so ColorIndex keeps its default of 0 and the row falls to the Case Else
                ' styling.
                If HourNum > EvacScenario(ChosenEvacLocation).ArriveHrEye Then
                    ColorIndex = 5
                ElseIf HourNum >= EvacScenario(ChosenEvacLocation).ArriveHr64Kt Then
                    ColorIndex = 4
                ElseIf HourNum >= EvacScenario(ChosenEvacLocation).ArriveHr50Kt Then
                    ColorIndex = 3
                ElseIf HourNum >= EvacScenario(ChosenEvacLocation).ArriveHr34Kt Then
                    ColorIndex = 2
                ElseIf HourNum >= EvacScenario(ChosenEvacLocation).DecisionHr Then
                    ColorIndex = 1
                Else
                End If
                ' MseqNum is both the content selector and the target column index. Each pass
                ' leaves its text in TStr, so when no condition in a case matches, the cell
                ' receives the previous column's text.
                For MseqNum = 0 To 7
                    Select Case MseqNum
                        Case 0
                            FcstYear = Year(FcstHourDateTime(HourNum))
                            FcstMonth = Month(FcstHourDateTime(HourNum))
                            FcstDay = DateAndTime.Day(FcstHourDateTime(HourNum))
                            FcstHour = Hour(FcstHourDateTime(HourNum))
                            ' Each field is zero-padded to two digits: Str adds a leading space
                            ' for positives, LTrim removes it, and Right("00" & n, 2) keeps the
                            ' last two characters. For example, month 7 becomes "07", and year
                            ' 2024 becomes "24".
                            TStr = Right("00" & LTrim(Str(FcstMonth)), 2) & "/" & Right("00" & LTrim(Str(FcstDay)), 2) & "/" & Right("00" & LTrim(Str(FcstYear)), 2)
                            TStr = RTrim(TStr) & " " & Right("00" & LTrim(Str(FcstHour)), 2) & FcstHourSuffix(1)
                        Case 1
                            ' The label is picked by a chain of independent Ifs, so a later match
                            ' overwrites an earlier one. At eye+1 "Eye Inland" is replaced by
                            ' "Dissipating". Hours after the eye are also relabelled later by the
                            ' ColorIndex 5 styling.
                            If EvacScenario(ChosenEvacLocation).Facility = False Then
                                If HourNum < EvacScenario(ChosenEvacLocation).DecisionHr Then TStr = "Preparation/Planning"
                                If HourNum = EvacScenario(ChosenEvacLocation).DecisionHr Then TStr = "DECISION TIME"
                                If HourNum > EvacScenario(ChosenEvacLocation).DecisionHr Then
                                    If HourNum < EvacScenario(ChosenEvacLocation).ArriveHr34Kt Then TStr = "Evacuation(if needed)"
                                End If
                                If HourNum = EvacScenario(ChosenEvacLocation).ArriveHr34Kt Then TStr = "EVAC COMPLETED"
                                If HourNum > EvacScenario(ChosenEvacLocation).ArriveHr34Kt Then
                                    If HourNum < EvacScenario(ChosenEvacLocation).ArriveHr50Kt Then TStr = "Winds >34Kt(39mph)"
                                End If
                                If HourNum >= EvacScenario(ChosenEvacLocation).ArriveHr50Kt Then
                                    If HourNum < EvacScenario(ChosenEvacLocation).ArriveHr64Kt Then TStr = "Winds >50Kt(58mph)"
                                End If
                                If HourNum >= EvacScenario(ChosenEvacLocation).ArriveHr64Kt Then
                                    If HourNum < EvacScenario(ChosenEvacLocation).ArriveHrEye Then TStr = "Winds >64Kt(74mph)"
                                End If
                                If HourNum = EvacScenario(ChosenEvacLocation).ArriveHrEye Then TStr = "EYE ARRIVES"
                                If HourNum = EvacScenario(ChosenEvacLocation).ArriveHrEye + 1 Then TStr = "Eye Inland"
                                If HourNum = EvacScenario(ChosenEvacLocation).ArriveHrEye + 1 Then TStr = "Dissipating"
                                If HourNum = EvacScenario(ChosenEvacLocation).ArriveHrEye + 2 Then TStr = "Use Forecast Plot"
                                If HourNum = EvacScenario(ChosenEvacLocation).ArriveHrEye + 3 Then TStr = "To time Recovery"
                                If HourNum > EvacScenario(ChosenEvacLocation).ArriveHrEye + 3 Then TStr = "Dissipating"
                            Else ' Is a Facility
                                ' Facility labels are built from the facility's own mobilize,
                                ' evacuate and close hours. These locals are set here in column 1
                                ' and read again in column 2 of the same hour, so column 1 must
                                ' run before column 2.
                                FacilityIndex = EvacScenario(ChosenEvacLocation).FacilityNumber
                                ' For AffectedType 1, the wind hours are moved earlier by the
                                ' facility's pre-landfall lead for the scenario's category. SSCat
                                ' 1 reads PreLandfallHazards(0). For example, a scenario 50 kt
                                ' hour of 25 with a lead of 3 gives 22.
                                If FacilityData(FacilityIndex).AffectedType = 1 Then
                                    MobilizeHr = FacilityData(FacilityIndex).MobilizeHr
                                    EvacuationHr = FacilityData(FacilityIndex).EvacuationHr
                                    CloseHr = FacilityData(FacilityIndex).CloseHr
                                    SSindex = EvacScenario(ChosenEvacLocation).SSCat - 1
                                    ArriveHr34Kt = CShort(FacilityData(FacilityIndex).ArriveHr34Kt - FacilityData(FacilityIndex).PreLandfallHazards(SSindex))
                                    ArriveHr50Kt = CShort(EvacScenario(ChosenEvacLocation).ArriveHr50Kt - FacilityData(FacilityIndex).PreLandfallHazards(SSindex))
                                    ArriveHr64Kt = CShort(EvacScenario(ChosenEvacLocation).ArriveHr64Kt - FacilityData(FacilityIndex).PreLandfallHazards(SSindex))
                                    ' Overwriting ArriveEyeHr here also moves the "Eye" timeline
                                    ' anchor that the loop above uses on all later hours.
                                    ArriveEyeHr = FacilityData(FacilityIndex).ArriveHrEye
                                    If HourNum < MobilizeHr Then TStr = "Preparation/Planning"
                                    If HourNum = MobilizeHr Then TStr = "BEGIN MOBILIZE"
                                    If HourNum > MobilizeHr Then
                                        If HourNum < EvacuationHr Then TStr = "Mobilize(if needed)"
                                    End If
                                    If HourNum = EvacuationHr Then TStr = "BEGIN EVACUATION"
                                    If HourNum > EvacuationHr Then
                                        If HourNum < CloseHr Then TStr = "Evacuation(if needed)"
                                    End If
                                    If HourNum = CloseHr Then TStr = "BEGIN CLOSE"
                                    If HourNum > CloseHr Then
                                        If HourNum < ArriveHr34Kt Then TStr = "Closure(if needed)"
                                    End If
                                    If HourNum = ArriveHr34Kt Then TStr = "TASKS COMPLETED"
                                    If HourNum > ArriveHr34Kt Then
                                        ' The upper bound for the ">34Kt" label is the scenario's
                                        ' unshifted 50 kt hour, not the shifted ArriveHr50Kt
                                        ' computed above.
                                        If HourNum < EvacScenario(ChosenEvacLocation).ArriveHr50Kt Then TStr = "Winds >34Kt(39mph)"
                                    End If
                                    If HourNum >= ArriveHr50Kt Then
                                        If HourNum < ArriveHr64Kt Then TStr = "Winds >50Kt(58mph)"
                                    End If
                                    If HourNum >= ArriveHr64Kt Then
                                        If HourNum < ArriveEyeHr Then TStr = "Winds >64Kt(74mph)"
                                    End If
                                    If HourNum = ArriveEyeHr Then TStr = "EYE ARRIVES"
                                    If HourNum = ArriveEyeHr + 1 Then TStr = "Eye Inland"
                                    If HourNum = ArriveEyeHr + 1 Then TStr = "Dissipating"
                                    If HourNum = ArriveEyeHr + 2 Then TStr = "Use Forecast Plot"
                                    If HourNum = ArriveEyeHr + 3 Then TStr = "To time Recovery"
                                    If HourNum > ArriveEyeHr + 3 Then TStr = "Dissipating"
                                Else ' From Facilities table affected type = flooding
                                    ' For flood-affected facilities, no pre-landfall shift is
                                    ' applied. After closure the timeline runs to FloodStartHr and
                                    ' then shows flooding until the eye.
                                    MobilizeHr = FacilityData(FacilityIndex).MobilizeHr
                                    EvacuationHr = FacilityData(FacilityIndex).EvacuationHr
                                    CloseHr = FacilityData(FacilityIndex).CloseHr
                                    ArriveEyeHr = FacilityData(FacilityIndex).ArriveHrEye
                                    FloodStartHr = FacilityData(FacilityIndex).FloodHr
                                    ArriveHr34Kt = FacilityData(FacilityIndex).ArriveHr34Kt
                                    ArriveHr50Kt = EvacScenario(ChosenEvacLocation).ArriveHr50Kt
                                    ArriveHr64Kt = EvacScenario(ChosenEvacLocation).ArriveHr64Kt
                                    If HourNum < MobilizeHr Then TStr = "Preparation/Planning"
                                    If HourNum = MobilizeHr Then TStr = "BEGIN MOBILIZE"
                                    If HourNum > MobilizeHr Then
                                        If HourNum < EvacuationHr Then TStr = "Mobilize(if needed)"
                                    End If
                                    If HourNum = EvacuationHr Then TStr = "BEGIN EVACUATION"
                                    If HourNum > EvacuationHr Then
                                        If HourNum < CloseHr Then TStr = "Evacuation(if needed)"
                                    End If
                                    If HourNum = CloseHr Then TStr = "BEGIN CLOSE"
                                    If HourNum > CloseHr Then
                                        If HourNum < FloodStartHr Then TStr = "Closure(if needed)"
                                    End If
                                    If HourNum = FloodStartHr Then TStr = "TASKS COMPLETE"
                                    If HourNum > FloodStartHr Then
                                        If HourNum < ArriveEyeHr Then TStr = "FLOODING..."
                                    End If
                                    If HourNum = ArriveEyeHr Then TStr = "FLOODING..EYE"
                                    If HourNum = ArriveEyeHr + 1 Then TStr = "Eye Inland"
                                    If HourNum = ArriveEyeHr + 1 Then TStr = "Dissipating"
                                    If HourNum = ArriveEyeHr + 2 Then TStr = "Use Forecast Plot"
                                    If HourNum = ArriveEyeHr + 3 Then TStr = "To time Recovery"
                                    If HourNum > ArriveEyeHr + 3 Then TStr = "Dissipating"
                                End If  'From Facilities table affected type
                            End If
                        ' Column 2 counts down the hours to the next milestone. Str keeps a
                        ' leading space, so with the decision at hour 10, hour 4 shows " 6 to
                        ' Decide". A decision hour of 73 or more shows " >72 Hours", and that text
                        ' can be replaced by a later milestone match in the same hour.
                        Case 2
                            If EvacScenario(ChosenEvacLocation).Facility = False Then
                                If EvacScenario(ChosenEvacLocation).DecisionHr < 73 Then
                                    If HourNum < EvacScenario(ChosenEvacLocation).DecisionHr Then TStr = Str(EvacScenario(ChosenEvacLocation).DecisionHr - HourNum) & " to Decide"
                                Else
                                    TStr = " >72 Hours"
                                End If
                                If HourNum >= EvacScenario(ChosenEvacLocation).DecisionHr Then
                                    If HourNum < EvacScenario(ChosenEvacLocation).ArriveHr34Kt Then TStr = Str(EvacScenario(ChosenEvacLocation).ArriveHr34Kt - HourNum) & " to Hazards"
                                End If
                                If HourNum >= EvacScenario(ChosenEvacLocation).ArriveHr34Kt Then
                                    If HourNum < EvacScenario(ChosenEvacLocation).ArriveHr50Kt Then TStr = Str(EvacScenario(ChosenEvacLocation).ArriveHr50Kt - HourNum) & " to 50Kt(58)"
                                End If
                                If HourNum >= EvacScenario(ChosenEvacLocation).ArriveHr50Kt Then
                                    If HourNum < EvacScenario(ChosenEvacLocation).ArriveHr64Kt Then TStr = Str(EvacScenario(ChosenEvacLocation).ArriveHr64Kt - HourNum) & " to 64Kt(74)"
                                End If
                                If HourNum >= EvacScenario(ChosenEvacLocation).ArriveHr64Kt Then
                                    If HourNum <= EvacScenario(ChosenEvacLocation).ArriveHrEye Then TStr = Str(EvacScenario(ChosenEvacLocation).ArriveHrEye - HourNum) & " to Eye"
                                End If
                                ' Past the eye the countdown is blanked and ColorIndex is forced
                                ' to 5, which the phase colouring above also yields for the same
                                ' hours.
                                If HourNum > EvacScenario(ChosenEvacLocation).ArriveHrEye Then
                                    TStr = "   "
                                    ColorIndex = 5
                                End If
                            Else 'From Facilities table affected type
                                ' This branch reads MobilizeHr, EvacuationHr, CloseHr,
                                ' ArriveHr34Kt, FloodStartHr and ArriveEyeHr as column 1 set them
                                ' for this hour. It does not read them from FacilityData again.
                                FacilityIndex = EvacScenario(ChosenEvacLocation).FacilityNumber
                                If FacilityData(FacilityIndex).AffectedType = 1 Then
                                    ' The countdown for a facility goes mobilize, evacuation,
                                    ' closure, 34 kt winds, and then the eye. The shifted 50 and
                                    ' 64 kt hours are not given their own countdown.
                                    If MobilizeHr < 73 Then
                                        If HourNum < MobilizeHr Then TStr = Str(MobilizeHr - HourNum) & " to Decide"
                                    Else
                                        TStr = " >72 Hours"
                                    End If
                                    If HourNum >= MobilizeHr Then
                                        If HourNum < EvacuationHr Then TStr = Str(EvacuationHr - HourNum) & " till Evac."
                                    End If
                                    If HourNum >= EvacuationHr Then
                                        If HourNum < CloseHr Then TStr = Str(CloseHr - HourNum) & " to Closure"
                                    End If
                                    If HourNum >= CloseHr Then
                                        If HourNum < ArriveHr34Kt Then TStr = Str(ArriveHr34Kt - HourNum) & " to 34Kt(39)"
                                    End If
                                    If HourNum >= ArriveHr34Kt Then
                                        If HourNum <= ArriveEyeHr Then TStr = Str(ArriveEyeHr - HourNum) & " to Eye"
                                    End If
                                    If HourNum > ArriveEyeHr Then
                                        TStr = "   "
                                        ColorIndex = 5
                                    End If

                                Else 'flooding
                                    ' The flooding facility countdown replaces the 34 kt milestone
                                    ' with FloodStartHr before counting to the eye.
                                    If MobilizeHr < 73 Then
                                        If HourNum < MobilizeHr Then TStr = Str(MobilizeHr - HourNum) & " to Decide"
                                    Else
                                        TStr = " >72 Hours"
                                    End If
                                    If HourNum >= MobilizeHr Then
                                        If HourNum < EvacuationHr Then TStr = Str(EvacuationHr - HourNum) & " till Evac."
                                    End If
                                    If HourNum >= EvacuationHr Then
                                        If HourNum < CloseHr Then TStr = Str(CloseHr - HourNum) & " to Closure"
                                    End If
                                    If HourNum >= CloseHr Then
                                        If HourNum < FloodStartHr Then TStr = Str(FloodStartHr - HourNum) & " to Flooding"
                                    End If
                                    If HourNum >= FloodStartHr Then
                                        If HourNum <= ArriveEyeHr Then TStr = Str(ArriveEyeHr - HourNum) & " to Eye"
                                    End If
                                    If HourNum > ArriveEyeHr Then
                                        TStr = "   "
                                        ColorIndex = 5
                                    End If
                                End If
                            End If

                        Case 3
                            ' Wind-field distances for the hour come from DirectDistanceTo34Kt and
                            ' its sibling functions. Negative values are shown as 0, and the text
                            ' is padded to 14 characters for alignment.
                            IntDistance = DirectDistanceTo34Kt(HourNum)
                            If IntDistance < 0 Then IntDistance = 0
                            TStr = Str(IntDistance) & " miles"
                            TStr = TStr.PadRight(14)
                        Case 4
                            IntDistance = DirectDistanceTo50Kt(HourNum)
                            If IntDistance < 0 Then IntDistance = 0
                            TStr = Str(IntDistance) & " miles"
                            TStr = TStr.PadRight(14)
                        Case 5
                            IntDistance = DirectDistanceTo64Kt(HourNum)
                            If IntDistance < 0 Then IntDistance = 0
                            TStr = Str(IntDistance) & " miles"
                            TStr = TStr.PadRight(14)
                        Case 6
                            ' The eye distance is not clamped at 0 the way the wind-field
                            ' distances are.
                            IntDistance = DirectDistanceToEye(HourNum)
                            TStr = Str(IntDistance) & " miles"
                            TStr = TStr.PadRight(14)
                        ' Daylight is judged from a fixed per-month table of whole hours, not
                        ' computed for the location. For example, a July hour of 22 is dark, an
                        ' October hour of 18 is daylight, and an October hour of 19 is dark. Month
                        ' always lies between 1 and 12, so one case always sets both bounds.
                        Case 7
                            FcstMonth = Month(FcstHourDateTime(HourNum))
                            FcstHour = Hour(FcstHourDateTime(HourNum))
                            Select Case FcstMonth
                                Case 5, 6, 7, 8
                                    bBeginSunset = 21
                                    bBeginSunrise = 6
                                Case 9
                                    bBeginSunset = 20
                                    bBeginSunrise = 7
                                Case 10
                                    bBeginSunset = 19
                                    bBeginSunrise = 7
                                Case 11, 12, 1, 2, 3, 4
                                    bBeginSunset = 18
                                    bBeginSunrise = 7
                            End Select
                            InDark = False
                            If FcstHour >= bBeginSunset Or FcstHour < bBeginSunrise Then
                                InDark = True
                            Else
                                InDark = False
                            End If
                            If InDark Then
                                TStr = " DARK "
                            Else
                                TStr = " Daylight"
                            End If

                    End Select
                    ' The row style is set on every column pass, and the last pass leaves the same
                    ' result. ColorIndex 5 also rewrites the text of columns 1 to 5, while columns
                    ' 0, 6 and 7 keep their computed values.
                    Select Case ColorIndex
                        Case Is = 2
                            ThisGrid.Rows(CountRow).DefaultCellStyle.ForeColor = System.Drawing.Color.Black
                            ThisGrid.Rows(CountRow).DefaultCellStyle.BackColor = System.Drawing.Color.LightCyan
                        Case Is = 3
                            ThisGrid.Rows(CountRow).DefaultCellStyle.ForeColor = System.Drawing.Color.Black
                            ThisGrid.Rows(CountRow).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
                        Case Is = 4
                            ThisGrid.Rows(CountRow).DefaultCellStyle.ForeColor = System.Drawing.Color.White
                            ThisGrid.Rows(CountRow).DefaultCellStyle.BackColor = System.Drawing.Color.Red
                        Case Is = 1
                            ThisGrid.Rows(CountRow).DefaultCellStyle.ForeColor = System.Drawing.Color.Black
                            ThisGrid.Rows(CountRow).DefaultCellStyle.BackColor = System.Drawing.Color.LightGreen
                        Case Is = 5
                            ThisGrid.Rows(CountRow).DefaultCellStyle.ForeColor = System.Drawing.Color.Black
                            ThisGrid.Rows(CountRow).DefaultCellStyle.BackColor = HurrevacListColor
                            ' At the hour after the scenario's eye hour, column 1 reads "Inland
                            ' dissipating" and columns 2 to 5 are blanked. Later hours spell "Use
                            ' Forecast plot / to time / dissipation / and plan / recovery" across
                            ' columns 1 to 5. The check uses the scenario eye hour even for
                            ' facilities.
                            If HourNum = EvacScenario(ChosenEvacLocation).ArriveHrEye + 1 Then
                                Select Case MseqNum
                                    Case Is = 1
                                        TStr = "Inland dissipating"
                                    Case Is = 2, Is = 3, Is = 4, Is = 5
                                        TStr = " "
                                End Select
                            Else
                                Select Case MseqNum
                                    Case Is = 1
                                        TStr = "Use Forecast plot"
                                    Case Is = 2
                                        TStr = "to time"
                                    Case Is = 3
                                        TStr = "dissipation"
                                    Case Is = 4
                                        TStr = "and plan"
                                    Case Is = 5
                                        TStr = "recovery"
                                End Select
                            End If

                        Case Else
                            ThisGrid.Rows(CountRow).DefaultCellStyle.ForeColor = System.Drawing.Color.Black
                            ThisGrid.Rows(CountRow).DefaultCellStyle.BackColor = HurrevacListColor
                    End Select


                    ' The daylight cell gets its own style after the row style is applied, so the
                    ' cell colour is blue or yellow whatever the row's phase colour is.
                    If MseqNum = 7 Then
                        If InDark Then
                            ThisGrid.Rows(CountRow).Cells(7).Style.ForeColor = System.Drawing.Color.White
                            ThisGrid.Rows(CountRow).Cells(7).Style.BackColor = System.Drawing.Color.Blue
                        Else
                            ThisGrid.Rows(CountRow).Cells(7).Style.ForeColor = System.Drawing.Color.Black
                            ThisGrid.Rows(CountRow).Cells(7).Style.BackColor = System.Drawing.Color.Yellow
                        End If
                    End If

                    ' The text chosen above for this column is written here, after any override
                    ' made by the colouring step.
                    ThisGrid.Rows(CountRow).Cells(MseqNum).Value = TStr
                Next
            Next
        Catch ex As Exception
            ' Any exception stops filling at the row it occurred on, leaving earlier rows in
            ' place, and the message is shown through TimedAlert.
            TimedAlert("There was an error generated in LoadSingleEvacIntoGrid: " & ex.Message)
        End Try
    End Sub


End Module
