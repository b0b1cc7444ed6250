' Finds the state risk-profile files, loads one of them into module-wide arrays, and evaluates
' county criteria against the current storm advisory. CheckForRiskProfiles must run first so that
' LoadRiskProfile can pick a state's file; LoadRiskProfile fills the criteria through
' ReadRiskProfileGroups and then calls ClearProceduresDoneSettings. The county routines take the
' county from RPCounty and RPCountyStateAbbrev and the criterion from RPGroup and RPCriteria. They
' write LocalResult and LocalResultAmount, and numeric values are matched to ranges through
' GetAmountCategory. Each routine then sets its own Done flag so the work is not repeated for the
' same profile.
Option Strict Off
Option Explicit On
Partial Module RiskProfile
    ''' <summary>
    ''' Lists every .rsk file in the evacuation data directory into the 1-based RiskProfileFileNames
    ''' and RiskProfileReportNames arrays. The arrays are not resized here, so they must already
    ''' hold as many entries as there are files.
    ''' </summary>
    Sub CheckForRiskProfiles()
        Dim FilePath As String = ""
        Dim RPPath As String = ""
        Dim FileName As String = ""
        Try
            FilePath = Folders.EvacDataDirectory
            RPPath = FilePath & "\*.rsk"

            ' The count is reset before the scan, so a later call replaces the earlier list rather
            ' than adding to it.
            NumberOfRiskProfiles = 0
            ' Dir with a pattern starts the search and returns "" when nothing matches. Each later
            ' Dir() call with no argument returns the next match, and the loop ends when "" comes
            ' back.
            FileName = Dir(RPPath)
            Do Until FileName = ""
                NumberOfRiskProfiles = NumberOfRiskProfiles + 1
                RiskProfileFileNames(NumberOfRiskProfiles) = FileName
                ' The report title uses the first two letters of the file name, so "flrisk.rsk"
                ' becomes "Risk Profile for FL". LoadRiskProfile matches files by the same
                ' two-letter prefix.
                RiskProfileReportNames(NumberOfRiskProfiles) = "Risk Profile for " & Left(UCase(FileName), 2)
                FileName = Dir()
            Loop


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Loads the .rsk file found by CheckForRiskProfiles for the state (flrisk.rsk for "FL"). The
    ''' file is read with Input, one keyword then its section: statename, onewayhours, meowarea,
    ''' state and local (group count, each group's title and criteria count, then per criterion
    ''' question, routine, allowed states, parameter count and per parameter answer, range,
    ''' range2, color and critical level), regions (name, abbreviation, county count), counties,
    ''' watchwarncounties (with begin and end warning locations), probcounties (with begin and end
    ''' probability locations and the end's percent weight), othercounties, substitutions (state,
    ''' county, target group and criterion, source group and criterion) and references (type,
    ''' visible name, action). Counties are listed region by region.
    ''' </summary>
    Sub LoadRiskProfile(ByVal StateAbbrev As String)
        ' FileNumber stays 0 until FreeFile runs, and the Finally block relies on this to skip
        ' closing a file that was never opened.
        Dim FileNumber As Integer
        Dim RPFile As String = ""
        Dim Keyword As String = ""
        Dim i As Short
        Try
            ' The abbreviation is trimmed and uppercased so it compares equal to the uppercased
            ' file-name prefix.
            StateAbbrev = UCase(Trim(StateAbbrev))
            ' The loop has no Exit For, so if two files share a prefix the last one listed wins.
            For i = 1 To NumberOfRiskProfiles
                If Left(UCase(RiskProfileFileNames(i)), 2) = StateAbbrev Then RPFile = Folders.EvacDataDirectory & "\" & RiskProfileFileNames(i)
            Next i
            ' If CheckForRiskProfiles found no match, the name is built by convention, for example
            ' "ga" gives "garisk.rsk" in the data directory. If that file is missing, FileOpen
            ' throws and the error reaches the alert in the Catch block.
            If RPFile = "" Then RPFile = Folders.EvacDataDirectory & "\" & LCase(StateAbbrev) & "risk.rsk"

            FileNumber = FreeFile()
            FileOpen(FileNumber, RPFile, OpenMode.Input)
            RiskStateAbbrev = StateAbbrev
            ' The full name falls back to the abbreviation and is replaced only when the file has
            ' a statename section.
            RiskStateFullName = StateAbbrev
            ' All counts are reset before reading, so a section missing from this file leaves that
            ' table empty instead of keeping data from the previous profile.
            NumberStateGroups = 0
            NumberLocalGroups = 0
            RPCRegions = 0
            RPCCounties = 0
            WatchWarnCounties = 0
            ProbCounties = 0
            NumRPOtherCounties = 0
            NumRPSubstitutions = 0
            NumberOfStateReferencesLoaded = 0
            ReDim NumInRegion(0)
            ' Sections may appear in any order. A field that matches no keyword is read and
            ' dropped, and the scan moves on to the next field.
            Do Until EOF(FileNumber)
                Input(FileNumber, Keyword)
                Select Case Trim(LCase(Keyword))
                    Case "statename"
                        Input(FileNumber, RiskStateFullName)
                    Case "onewayhours"
                        Input(FileNumber, OneWaySetupHrsNeeded)
                    Case "meowarea"
                        Input(FileNumber, RPMEOWArea)
                    Case "state"
                        ' The state and local sections share one reader. The arrays are passed
                        ' ByRef so that the ReDim calls inside replace the module's own arrays.
                        ReadRiskProfileGroups(FileNumber, NumberStateGroups, StateGroupTitle, NumStateCriteria, StateCriteriaQuestion, StateCriteriaRoutine, StateCriteriaRoutineStates, StateCriteriaNumParams, StateCriteriaAnswer, StateCriteriaRange, StateCriteriaRange2, StateCriteriaColor, StateCriteriaCritical, StateResult, StateResultAmount, RPStateSummarySettings, RPStateSummaryAnswers)
                    Case "local"
                        ReadRiskProfileGroups(FileNumber, NumberLocalGroups, LocalGroupTitle, NumLocalCriteria, LocalCriteriaQuestion, LocalCriteriaRoutine, LocalCriteriaRoutineStates, LocalCriteriaNumParams, LocalCriteriaAnswer, LocalCriteriaRange, LocalCriteriaRange2, LocalCriteriaColor, LocalCriteriaCritical, LocalResult, LocalResultAmount, RPLocalSummarySettings, RPLocalSummaryAnswers)
                    Case "regions"
                        Input(FileNumber, RPCRegions)
                        ReDim RPCRegionName(RPCRegions)
                        ReDim RPCRegionAbbrev(RPCRegions)
                        ' NumInRegion(0) stays 0 so that region 1 starts at county 1.
                        ReDim NumInRegion(RPCRegions)
                        For i = 1 To RPCRegions
                            Input(FileNumber, RPCRegionName(i))
                            Input(FileNumber, RPCRegionAbbrev(i))
                            Input(FileNumber, NumInRegion(i))
                        Next i
                    Case "counties"
                        Input(FileNumber, RPCCounties)
                        ' MaxRPCounties follows the county count just read. The edge-index and
                        ' cone arrays below are only sized here and are filled elsewhere.
                        MaxRPCounties = RPCCounties
                        ReDim RPCCountyName(RPCCounties)
                        ReDim RPCCountyStateAbbrev(RPCCounties)
                        ReDim RPCCountyEdgeCoordsIndex(RPCCounties)
                        ReDim RPCCountyInErrorCone(RPCCounties)
                        ReDim RPCCountyInErrPlusWinds(RPCCounties)
                        For i = 1 To RPCCounties
                            Input(FileNumber, RPCCountyStateAbbrev(i))
                            Input(FileNumber, RPCCountyName(i))
                        Next i
                    Case "watchwarncounties"
                        Input(FileNumber, WatchWarnCounties)
                        ReDim WatchWarnCountyStateAbbrev(WatchWarnCounties)
                        ReDim WatchWarnCountyName(WatchWarnCounties)
                        ReDim WatchWarnCountyBegin(WatchWarnCounties)
                        ReDim WatchWarnCountyEnd(WatchWarnCounties)
                        For i = 1 To WatchWarnCounties
                            Input(FileNumber, WatchWarnCountyStateAbbrev(i))
                            ' Abbreviations are stored trimmed and uppercased, because
                            ' CountyInWatchOrWarn compares them by plain equality with the
                            ' uppercased current county's state.
                            WatchWarnCountyStateAbbrev(i) = UCase(Trim(WatchWarnCountyStateAbbrev(i)))
                            Input(FileNumber, WatchWarnCountyName(i))
                            Input(FileNumber, WatchWarnCountyBegin(i))
                            Input(FileNumber, WatchWarnCountyEnd(i))
                        Next i
                    Case "probcounties"
                        Input(FileNumber, ProbCounties)
                        ReDim ProbCountyStateAbbrev(ProbCounties)
                        ReDim ProbCountyName(ProbCounties)
                        ReDim ProbCountyBegin(ProbCounties)
                        ReDim ProbCountyEnd(ProbCounties)
                        ReDim ProbCountyPctWeight(ProbCounties)
                        For i = 1 To ProbCounties
                            Input(FileNumber, ProbCountyStateAbbrev(i))
                            ' These are normalized the same way for the match in
                            ' CountyStrikeProbAbsolute.
                            ProbCountyStateAbbrev(i) = UCase(Trim(ProbCountyStateAbbrev(i)))
                            Input(FileNumber, ProbCountyName(i))
                            Input(FileNumber, ProbCountyBegin(i))
                            Input(FileNumber, ProbCountyEnd(i))
                            Input(FileNumber, ProbCountyPctWeight(i))
                        Next i
                    Case "othercounties"
                        Input(FileNumber, NumRPOtherCounties)
                        ReDim RPCOtherCountyStateAbbrev(NumRPOtherCounties)
                        ReDim RPCOtherCountyName(NumRPOtherCounties)
                        For i = 1 To NumRPOtherCounties
                            Input(FileNumber, RPCOtherCountyStateAbbrev(i))
                            Input(FileNumber, RPCOtherCountyName(i))
                        Next i
                    Case "substitutions"
                        Input(FileNumber, NumRPSubstitutions)
                        ReDim RPCSubstitutions(NumRPSubstitutions)
                        For i = 1 To NumRPSubstitutions
                            Input(FileNumber, RPCSubstitutions(i).State)
                            Input(FileNumber, RPCSubstitutions(i).County)
                            Input(FileNumber, RPCSubstitutions(i).TargetGroup)
                            Input(FileNumber, RPCSubstitutions(i).TargetCriteria)
                            Input(FileNumber, RPCSubstitutions(i).SourceGroup)
                            Input(FileNumber, RPCSubstitutions(i).SourceCriteria)
                        Next i
                    Case "references"
                        Input(FileNumber, NumberOfStateReferencesLoaded)
                        ReDim RiskProfileStateReferences(NumberOfStateReferencesLoaded)
                        For i = 1 To NumberOfStateReferencesLoaded
                            Input(FileNumber, RiskProfileStateReferences(i).TypeOfReference)
                            Input(FileNumber, RiskProfileStateReferences(i).VisibleName)
                            Input(FileNumber, RiskProfileStateReferences(i).ActionString)
                        Next i
                End Select
            Loop
            ' The substitution count is copied so other code can read it under its own name.
            NumberOfLocalSubstituteCriteria = NumRPSubstitutions
            ' Results and the summary cache belong to the profile just replaced.
            ClearProceduresDoneSettings()
            RPSummaryResultsDone = False
        Catch ex As Exception
            TimedAlert("There was an error generated in LoadRiskProfile routine" & vbCrLf & "File was " & RPFile & " : " & ex.Message)
        Finally
            ' The file is closed even when a read fails partway. In that case, the sections read
            ' before the error stay loaded.
            If FileNumber > 0 Then FileClose(FileNumber)
        End Try
    End Sub
    ''' <summary>
    ''' Reads one criteria section of a .rsk file (see LoadRiskProfile) into the group and
    ''' criteria arrays of one level, and sizes its result arrays and its summary cache of up to
    ''' twelve advisories. Criteria have up to four parameters.
    ''' </summary>
    Private Sub ReadRiskProfileGroups(ByVal FileNumber As Integer, ByRef NumberGroups As Integer, ByRef GroupTitle() As String, ByRef NumCriteria() As Integer,
                                      ByRef Question(,) As String, ByRef Routine(,) As String, ByRef RoutineStates(,) As String, ByRef NumParams(,) As Integer,
                                      ByRef Answer(,,) As String, ByRef Range(,,) As String, ByRef Range2(,,) As String, ByRef Color(,,) As String, ByRef Critical(,,) As Integer,
                                      ByRef Result(,) As Integer, ByRef ResultAmount(,) As String, ByRef SummarySettings(,) As Integer, ByRef SummaryAnswers(,) As String)
        ' The four parameter slots used per criterion are indexes 1 to 4 of the last dimension.
        ' Index 0 is allocated but never read into.
        Dim g, c, p As Integer
        Dim MaxCriteria, TotalCriteria As Integer
        ' The group count is read first and is needed before any group data can be stored.
        Input(FileNumber, NumberGroups)
        ' The title array always has at least six slots (indexes 0 to 5), even when the file lists
        ' fewer groups.
        ReDim GroupTitle(Math.Max(NumberGroups, 5))
        ReDim NumCriteria(NumberGroups)
        ' The first pass reads only the titles and criteria counts, which gives the sizes for the
        ' arrays. For example, groups of 3, 5 and 2 criteria give MaxCriteria 5 and TotalCriteria
        ' 10.
        For g = 1 To NumberGroups
            Input(FileNumber, GroupTitle(g))
            Input(FileNumber, NumCriteria(g))
            If NumCriteria(g) > MaxCriteria Then MaxCriteria = NumCriteria(g)
            TotalCriteria = TotalCriteria + NumCriteria(g)
        Next g
        ' Each group gets a row of MaxCriteria slots. Groups with fewer criteria leave their
        ' trailing slots empty, so code must loop only to NumCriteria(g).
        ReDim Question(NumberGroups, MaxCriteria)
        ReDim Routine(NumberGroups, MaxCriteria)
        ReDim RoutineStates(NumberGroups, MaxCriteria)
        ReDim NumParams(NumberGroups, MaxCriteria)
        ReDim Answer(NumberGroups, MaxCriteria, 4)
        ReDim Range(NumberGroups, MaxCriteria, 4)
        ReDim Range2(NumberGroups, MaxCriteria, 4)
        ReDim Color(NumberGroups, MaxCriteria, 4)
        ReDim Critical(NumberGroups, MaxCriteria, 4)
        ' ReDim without Preserve clears the previous profile's results along with resizing the
        ' arrays.
        ReDim Result(NumberGroups, MaxCriteria)
        ReDim ResultAmount(NumberGroups, MaxCriteria)
        ' The summary arrays have one column per criterion across all groups (TotalCriteria) and
        ' rows 0 to 12.
        ReDim SummarySettings(12, TotalCriteria)
        ReDim SummaryAnswers(12, TotalCriteria)
        ' The second pass reads the criteria in the same group order as the titles, so the file
        ' must list them in that order.
        For g = 1 To NumberGroups
            For c = 1 To NumCriteria(g)
                Input(FileNumber, Question(g, c))
                Input(FileNumber, Routine(g, c))
                Input(FileNumber, RoutineStates(g, c))
                ' The allowed-states string is uppercased so later substring tests against
                ' uppercased abbreviations succeed.
                RoutineStates(g, c) = UCase(RoutineStates(g, c))
                Input(FileNumber, NumParams(g, c))
                For p = 1 To NumParams(g, c)
                    Input(FileNumber, Answer(g, c, p))
                    Input(FileNumber, Range(g, c, p))
                    Input(FileNumber, Range2(g, c, p))
                    Input(FileNumber, Color(g, c, p))
                    Input(FileNumber, Critical(g, c, p))
                Next p
            Next c
        Next g
    End Sub
    ''' <summary>
    ''' Resets every routine's Done flag so the next evaluation recomputes each criterion for the
    ''' newly loaded profile. It also sets DontWantResults back to False.
    ''' </summary>
    Sub ClearProceduresDoneSettings()
        CountyInErrorConeHoursDone = False
        CountyInWatchOrWarnDone = False
        CountyStrikeProbAbsoluteDone = False
        CountyStrikeProbRelativeDone = False
        CountyStrikeProbAbsoluteChangeDone = False
        CountyCPAMaxWindMphDone = False
        CountyCPARelativeMovementDone = False
        CurrentCatOfStormDone = False
        CatOfStormChangeFromCurrentDone = False
        WithinMPHOfNextCatDone = False
        EvacZoneUpOneCatDone = False
        CountyGetTouristOccupancyDone = False
        CountyCPATropStormWindHoursDone = False
        CountyGetClearanceTimeDone = False
        CountyCPAHoursToDecisionDone = False
        CountyDTPHoursToDecisionDone = False
        CountyDTPDecisionTimeOfDayDone = False
        StormFwdSpeedChangeDone = False
        StateMaxClearanceTimeInErrorConeDone = False
        StateSpecialEventsHolidaysFLDone = False
        StatePreLandfallDeclarationDone = False
        CountyMaxMEOWForceDone = False
        StateRegionsInErrorConeDone = False
        StateInErrorConeHoursDone = False
        CountiesInWatchOrWarnDone = False
        StateInWatchOrWarnDone = False
        StateStrikeProbAbsoluteDone = False
        StateStrikeProbRelativeDone = False
        StateStrikeProbAbsoluteChangeDone = False
        StateCPAMaxWindMphDone = False
        StateCPARelativeMovementDone = False
        StateCPAHoursToLandfallDone = False
        StateGetTouristOccupancyDone = False
        StateCPATropStormWindHoursDone = False
        StateCPAHoursToDecisionDone = False
        StateDTPHoursToDecisionDone = False
        StateDTPDecisionTimeOfDayDone = False
        StateMaxMEOWForceDone = False
        IsOrWillBeCat4Or5BeforeLandfallDone = False
        StateRegionsInWindSwathDone = False
        StateHrsLeftForOneWayOptionDone = False
        StateHrsDaylightAfterOneWaySetupDone = False
        StateCloseToOneWaySetupDone = False
        AngleToCoastlineDone = False
        TimeOfAdvisoryLocalTimeDone = False
        EvacZoneUpOneCatVADone = False
        StateDTPTropStormWindHoursDone = False
        StateCPADecisionTimeOfDayDone = False
        StateMEOWInlandExtentOf64KtVADone = False
        PressureDifferenceDone = False
        CPAHoursToLandfallVADone = False
        StormForwardSpeedDone = False
        DontWantResults = False
        RadiusOfMaxTropStormWindIncreaseDone = False
        RadiusOfMaxHurricaneWindIncreaseDone = False
        AmountOfRainfallForCountyInchesDone = False
        MaxAmountOfRainfallInStateInchesDone = False
        HighestTide24HoursBeforeClosestApchDone = False
        TideCycleFromHighAtClosestApproachDone = False
        RangeOfLocationsWindProbMaxDone = False
        CategoryOfStormAtClosestApproachDone = False
    End Sub

    ''' <summary>
    ''' Finds the most severe watch or warning on the current advisory that covers the current
    ''' county. It writes the matching range index and a text label to the local result of RPGroup
    ''' and RPCriteria.
    ''' </summary>
    Sub CountyInWatchOrWarn()
        Dim WhichCounty As Short
        Dim CountyFound As Boolean
        Dim TempWWIndex As Short
        Dim CountyBegin As Single
        Dim CurrAdvisory As Short
        Dim CountyEnd As Single
        Dim WatchWarnFrom As Short, i As Short, LowestWWIndex As Short, CritIndex As Short
        Dim CountyName As String = "", CountyStateAbbrev As String = "", tempCountyName As String = ""
        Dim WatchWarnTo As Short
        Dim WWNumberAssigned As String

        Try
            ' A row matches when the state is equal and the listed name is contained in RPCounty,
            ' and the first match in file order wins. For example, a listed "LEE" matches a
            ' current county of "LEE COUNTY".
            For i = 1 To WatchWarnCounties
                CountyName = UCase(WatchWarnCountyName(i))
                tempCountyName = UCase(RPCounty)
                CountyStateAbbrev = UCase(RPCountyStateAbbrev)
                If CountyStateAbbrev = WatchWarnCountyStateAbbrev(i) Then
                    ' InStr returns a position, and under Option Strict Off any nonzero position
                    ' counts as True.
                    If InStr(tempCountyName, CountyName) Then
                        CountyFound = True
                        WhichCounty = i
                        Exit For
                    End If
                End If
            Next i

            ' For a county not in the list, the index is 0 here and the label is later overwritten
            ' with " N/A".
            If CountyFound = False Then
                TempWWIndex = 0
            Else
                ' A value of 5 means no segment has matched yet. It is larger than every type (1
                ' to 4), so any real match replaces it, and lower numbers are the more severe
                ' types.
                LowestWWIndex = 5
                ' Up to eleven segments (0 to 10) are checked, but only those whose Basin is 0.
                For i = 0 To 10
                    CurrAdvisory = CurrentStormThisRecord
                    If Advisory1(CurrAdvisory).Basin(i) = 0 Then
                        WatchWarnFrom = Advisory1(CurrAdvisory).FromLoc(i)
                        WatchWarnTo = Advisory1(CurrAdvisory).ToLoc(i)
                        ' A segment with a zero endpoint ends the list, so no later segment is
                        ' looked at.
                        If WatchWarnFrom = 0 Or WatchWarnTo = 0 Then Exit For
                        CountyBegin = WatchWarnCountyBegin(WhichCounty)
                        CountyEnd = WatchWarnCountyEnd(WhichCounty)
                        ' Segments may run in either direction, so the test is mirrored when From
                        ' is greater than To. A segment counts when it strictly straddles the
                        ' county's begin or end point, or lies wholly between them.
                        If WatchWarnFrom <= WatchWarnTo Then
                            If WatchWarnFrom < CountyBegin And WatchWarnTo > CountyBegin Then TempWWIndex = Advisory1(CurrAdvisory).WatchWarnType(i)
                            If WatchWarnFrom < CountyEnd And WatchWarnTo > CountyEnd Then TempWWIndex = Advisory1(CurrAdvisory).WatchWarnType(i)
                        Else
                            If WatchWarnFrom > CountyBegin And WatchWarnTo < CountyBegin Then TempWWIndex = Advisory1(CurrAdvisory).WatchWarnType(i)
                            If WatchWarnFrom > CountyEnd And WatchWarnTo < CountyEnd Then TempWWIndex = Advisory1(CurrAdvisory).WatchWarnType(i)
                        End If
                        ' The products are at most zero when both ends lie between the county's
                        ' begin and end. For example, with begin 100 and end 110, a segment from
                        ' 102 to 108 gives (2)(-8) and (8)(-2), both negative, so it counts. A
                        ' segment that only touches the begin point at 100 from 95 does not count.
                        If (WatchWarnFrom - CountyBegin) * (WatchWarnFrom - CountyEnd) <= 0 And (WatchWarnTo - CountyBegin) * (WatchWarnTo - CountyEnd) <= 0 Then TempWWIndex = Advisory1(CurrAdvisory).WatchWarnType(i)
                        If TempWWIndex > 0 Then
                            If TempWWIndex < LowestWWIndex Then LowestWWIndex = TempWWIndex
                        End If
                    End If
                Next i
                TempWWIndex = LowestWWIndex
            End If
            ' The sentinel 5 means no segment covered the county, and it becomes 0 ("None").
            If TempWWIndex = 5 Then TempWWIndex = 0

            ' Str puts a leading space before positive numbers, so LTrim is needed for the
            ' substring test below. For example, 2 becomes "2", which is found in a range such as
            ' "1,2".
            WWNumberAssigned = LTrim(Str(TempWWIndex))
            'Put result back into local criteria result arrays
            For CritIndex = 1 To LocalCriteriaNumParams(RPGroup, RPCriteria)
                If InStr(LocalCriteriaRange(RPGroup, RPCriteria, CritIndex), WWNumberAssigned) Then
                    LocalResult(RPGroup, RPCriteria) = CritIndex
                    Exit For
                End If
            Next CritIndex

            Select Case TempWWIndex
                Case 0
                    LocalResultAmount(RPGroup, RPCriteria) = " None"
                Case 1
                    LocalResultAmount(RPGroup, RPCriteria) = " Hurricane Warning"
                Case 2
                    LocalResultAmount(RPGroup, RPCriteria) = " Hurricane Watch"
                Case 3
                    LocalResultAmount(RPGroup, RPCriteria) = " Tropical Storm Warning"
                Case 4
                    LocalResultAmount(RPGroup, RPCriteria) = " Tropical Storm Watch"
            End Select
            ' " N/A" replaces whatever label the Select chose when the county is not in the
            ' watch/warn list.
            If CountyFound = False Then LocalResultAmount(RPGroup, RPCriteria) = " N/A"
            CountyInWatchOrWarnDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine CountyInWatchWarn")
        End Try
    End Sub

    ''' <summary>
    ''' Builds an hourly cone radius for hours 0 to 120, then finds the first forecast hour at which
    ''' any of the county's five edge points lies inside that radius. It reports that hour through
    ''' GetAmountCategory, or 121 when no hour qualifies.
    ''' </summary>
    Sub CountyInErrorConeHours()
        Dim secdis As Short
        Dim tstime As Single, trlatdis As Single, seclat As Single, Angle As Single, stlat As Single, stlon As Single
        Dim NextErrorIndex As Short
        Dim Dist2 As Single
        Dim AngleAdd As Short, FirstHourInCone As Short, count As Short
        Dim stlatdis As Single
        Dim i As Short
        Dim trlondis As Single, stlondis As Single, ConeHours As Single, LengthToStorm As Single, AngleToStorm As Single
        Dim x As Short

        Try
            ' Each hour's radius is interpolated linearly between neighbouring basin-error values.
            ' For example, with a 0-hour error of 10 and a 12-hour error of 28, hour 3 gets 10 +
            ' (18 / 9) × 3 = 16, which becomes 16 / 60 ≈ 0.267 degrees after the division below.
            For count = 0 To 120
                ' After the hour the storm stops, every later hour copies the last computed
                ' radius, so the cone no longer widens.
                If count > StormStoppedThisHour Then
                    For i = count To 120
                        NHCHrlyErrorDeg(i) = NHCHrlyErrorDeg(count - 1)
                    Next i
                    Exit For
                End If
                Select Case count
                    Case 0
                        'from basin error table
                        NHCHrlyErrorDeg(count) = BasinErrorMiles0
                    ' Hours 1 to 9 go up in ninths, so hour 9 already reaches the 12-hour value.
                    ' Each later band starts from the value the previous band ended on.
                    Case 1 To 9
                        'interpolate from basin error table - for hours 1-9
                        NHCHrlyErrorDeg(count) = BasinErrorMiles0 + (((BasinErrorMiles12 - BasinErrorMiles0) / 9) * count)
                    Case 10 To 21
                        'interpolate from basin error table - for hours 10-21
                        NHCHrlyErrorDeg(count) = BasinErrorMiles12 + (((BasinErrorMiles24 - BasinErrorMiles12) / 12) * (count - 9))
                    Case 22 To 33
                        'interpolate from basin error table - for hours 22-33
                        NHCHrlyErrorDeg(count) = BasinErrorMiles24 + (((BasinErrorMiles36 - BasinErrorMiles24) / 12) * (count - 21))
                    Case 34 To 45
                        'interpolate from basin error table - for hours 34-45
                        NHCHrlyErrorDeg(count) = BasinErrorMiles36 + (((BasinErrorMiles48 - BasinErrorMiles36) / 12) * (count - 33))
                    Case 46 To 69
                        'interpolate from basin error table - for hours 46-69
                        NHCHrlyErrorDeg(count) = BasinErrorMiles48 + (((BasinErrorMiles72 - BasinErrorMiles48) / 24) * (count - 45))
                    Case 70 To 72
                        'interpolate from error table - for hours 70 - 72
                        NHCHrlyErrorDeg(count) = BasinErrorMiles72 + (((BasinErrorMiles72Plus3 - BasinErrorMiles72) / 3) * (count - 69))
                    ' Hours 73 to 120 take the state routine's bands.
                    Case 73 To 93
                        ' At count 73 this band is four steps (count - 69) past the 72-hour value,
                        ' and it reaches the 96-hour value exactly at hour 93.
                        NHCHrlyErrorDeg(count) = BasinErrorMiles72 + (((BasinErrorMiles96 - BasinErrorMiles72) / 24) * (count - 69))
                    Case 94 To 117
                        NHCHrlyErrorDeg(count) = BasinErrorMiles96 + (((BasinErrorMiles120 - BasinErrorMiles96) / 24) * (count - 93))
                    Case 118 To 120
                        NHCHrlyErrorDeg(count) = BasinErrorMiles120 + (((BasinErrorMiles120Plus3 - BasinErrorMiles120) / 3) * (count - 117))
                End Select
                ' The radius is stored in degrees at 60 per degree, and the test below multiplies
                ' by 60 again to compare in those units.
                NHCHrlyErrorDeg(count) = NHCHrlyErrorDeg(count) / 60
            Next count

            ' -1 marks that the county was not found. In that case the routine exits without
            ' setting its Done flag or writing a result.
            NextErrorIndex = -1

            'Find current county in csv file
            For count = 1 To RPCCounties
                If UCase(RPCCountyName(count)) = UCase(RPCounty) Then
                    If UCase(RPCCountyStateAbbrev(count)) = UCase(RPCountyStateAbbrev) Then
                        NextErrorIndex = RPCCountyEdgeCoordsIndex(count)
                        ' ThisRPCounty is left in shared state pointing at the matched county row.
                        ThisRPCounty = count
                        Exit For
                    End If
                End If
            Next count

            If NextErrorIndex = -1 Then Exit Sub

            'See if selected county in country for this criteria
            If RPLocalOrState = "Local" Then
                ' If the county's state is not in the criterion's allowed list, the jump skips the
                ' calculation. It marks the routine done but leaves the result arrays untouched.
                If InStr(LocalCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(ThisRPCounty))) = 0 Then GoTo NextCriteriaCountyError
            Else
                If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(ThisRPCounty))) = 0 Then GoTo NextCriteriaCountyError
            End If

            ' 121 is one past the last forecast hour and stands for "never inside the cone".
            FirstHourInCone = 121
            For count = 0 To 120
                ' The closest of the five edge points is kept for each hour, starting from a large
                ' value so the first point always replaces it.
                stlatdis = 10000
                For x = 0 To 4
                    stlat = EdgeCoordsArray(NextErrorIndex).Lat(x)
                    stlon = EdgeCoordsArray(NextErrorIndex).Lon(x)
                    tstime = stlat - FcstLat(count)
                    stlondis = stlon - FcstLon(count)
                    seclat = (stlat + FcstLat(count)) / 2
                    ' GetLonLatRatio is called with the midpoint latitude before LonToLatRatio
                    ' scales the longitude gap below.
                    GetLonLatRatio(seclat)
                    If stlondis = 0 Then stlondis = 0.1
                    If stlondis < 0 Then
                        AngleAdd = 270
                    Else
                        AngleAdd = 90
                    End If
                    Angle = AngleAdd + Math.Atan(tstime / stlondis) * 180 / 3.1416F
                    Angle = CInt(Angle / 10)
                    Angle = Angle + 18
                    If Angle > 36 Then Angle = Angle - 36
                    ' The longitude gap is multiplied by LonToLatRatio so both gaps are measured
                    ' in the same units before the distance is taken.
                    trlatdis = Math.Abs(FcstLat(count) - stlat)
                    trlondis = Math.Abs(FcstLon(count) - stlon) * LonToLatRatio
                    ' The tiny floor prevents a division by zero in the arctangent when the point
                    ' and the storm share a longitude.
                    If trlondis = 0 Then trlondis = 0.0001
                    ' Dividing the longitude gap by the cosine of atan(lat gap / lon gap) gives
                    ' the straight-line distance. For example, gaps of 0.3 and 0.4 give cos = 0.8
                    ' and a distance of 0.5, which is 30 in sixtieths of a degree.
                    LengthToStorm = Math.Atan(trlatdis / trlondis)
                    AngleToStorm = Math.Cos(LengthToStorm)
                    Dist2 = trlondis / AngleToStorm
                    If Dist2 < stlatdis Then
                        stlatdis = Dist2
                        secdis = CInt(Dist2 * 60)
                    End If
                Next x
                ' The county is in the cone at the first hour when its nearest edge point is
                ' closer than that hour's radius, both in sixtieths of a degree.
                If secdis < NHCHrlyErrorDeg(count) * 60 Then
                    FirstHourInCone = count
                    Exit For
                End If
            Next count
            ' GetAmountCategory writes the rounded hour count as the amount, and the line after it
            ' replaces that with the text label.
            ConeHours = FirstHourInCone
            GetAmountCategory(ConeHours)
            LocalResultAmount(RPGroup, RPCriteria) = " " & Str(ConeHours) & " hours"
            ' A result of 121 is still passed through the categories, so it normally lands in the
            ' category for the largest hours.
            If ConeHours = 121 Then LocalResultAmount(RPGroup, RPCriteria) = " Outside error cone"
NextCriteriaCountyError:
            CountyInErrorConeHoursDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine CountyInErrorConeHours")
        End Try
    End Sub

    ''' <summary>
    ''' Finds the first parameter of the current local criterion whose range text accepts Amount and
    ''' stores its index in LocalResult. If none does, the last parameter is used. The rounded
    ''' Amount is stored as LocalResultAmount.
    ''' </summary>
    Sub GetAmountCategory(ByVal Amount As Single)
        Dim TempResult As Short = 0
        Dim mygreaterthan As Boolean, mylessthan As Boolean, myGreaterThanEqual As Boolean, myLessThanEqual As Boolean
        Dim mygreaterthanval As Short, mylessthanval As Short, myGreaterThanEqualVal As Short, myLessThanEqualVal As Short
        Dim lengthii As Short, Areaii As Short
        Dim mygreaterthanequalto As Short, mylessthanequalto As Short
        Dim count As Short, LookFor As String = ""
        Dim InCategory As Boolean

        Try
            'Calculate which of the criteria categories the result falls in to by evaluating the local criteria category strings
            For count = 1 To LocalCriteriaNumParams(RPGroup, RPCriteria)
                LookFor = LocalCriteriaRange(RPGroup, RPCriteria, count)

                ' The value after each operator is read by Val from at most three characters, so
                ' "<12" yields 12 and ">6 <12" yields 6 for the ">" part.
                lengthii = InStr(LookFor, "<", CompareMethod.Binary)
                Areaii = InStr(LookFor, ">", CompareMethod.Binary)
                mygreaterthanequalto = InStr(LookFor, "<=", CompareMethod.Binary)
                mylessthanequalto = InStr(LookFor, ">=", CompareMethod.Binary)

                If lengthii > 0 Then
                    mylessthan = True
                    mygreaterthanval = Val(Mid(LookFor, lengthii + 1, 3))
                Else
                    mylessthan = False
                End If
                If Areaii > 0 Then
                    mygreaterthan = True
                    mylessthanval = Val(Mid(LookFor, Areaii + 1, 3))
                Else
                    mygreaterthan = False
                End If

                ' A "<=" also contains "<", so the plain less-than test is turned off here to stop
                ' it from rejecting the equal value.
                If mygreaterthanequalto > 0 Then
                    myGreaterThanEqual = True
                    myLessThanEqualVal = Val(Mid(LookFor, mygreaterthanequalto + 2, 3))
                    mylessthan = False
                    mygreaterthanval = 0
                Else
                    myGreaterThanEqual = False
                End If

                ' In the same way, ">=" turns off the plain greater-than test. For example, ">=12"
                ' then accepts 12.
                If mylessthanequalto > 0 Then
                    myLessThanEqual = True
                    myGreaterThanEqualVal = Val(Mid(LookFor, mylessthanequalto + 2, 3))
                    mygreaterthan = False
                    mylessthanval = 0
                Else
                    myLessThanEqual = False
                End If

                ' A failed test jumps straight to the check with InCategory False, so the
                ' remaining bounds of that range are skipped.
                If myGreaterThanEqual Then
                    If Amount <= myLessThanEqualVal Then
                        InCategory = True
                    Else
                        InCategory = False
                        GoTo CheckCategory
                    End If
                End If

                If mylessthan Then
                    If Amount < mygreaterthanval Then
                        InCategory = True
                    Else
                        InCategory = False
                        GoTo CheckCategory
                    End If
                End If
                If mygreaterthan Then
                    If Amount > mylessthanval Then
                        InCategory = True
                    Else
                        InCategory = False
                        GoTo CheckCategory
                    End If
                End If

                If myLessThanEqual Then
                    If Amount >= myGreaterThanEqualVal Then
                        InCategory = True
                    Else
                        InCategory = False
                    End If
                End If

CheckCategory:
                If InCategory = True Then
                    TempResult = count
                    Exit For
                End If
            Next count

            ' If nothing matched, the last parameter is taken as the catch-all. For example, with
            ' ranges "<12" and ">=12", an amount of 5 gives 1 and 20 gives 2.
            If InCategory = True Then
                LocalResult(RPGroup, RPCriteria) = TempResult
            Else
                LocalResult(RPGroup, RPCriteria) = LocalCriteriaNumParams(RPGroup, RPCriteria)
            End If

            ' Math.Round rounds halves to even, so 2.5 becomes 2. The number is stored as text
            ' through an implicit conversion.
            LocalResultAmount(RPGroup, RPCriteria) = Math.Round(Amount, 0)

        Catch ex As Exception
            MsgBox("error in risk profile routine GetAmountCategory")
        End Try
    End Sub

    ''' <summary>
    ''' Blends the 64, 50 and 34 knot wind probabilities of the county's begin and end locations,
    ''' using the county's percent weight. It categorizes the 64 knot value and writes all three as
    ''' the result text.
    ''' </summary>
    Sub CountyStrikeProbAbsolute()
        Dim ProbCountyFound As Boolean, WhichProbCounty As Short
        Dim ProbBeginIndex As Short, ProbEndIndex As Short
        Dim CountyPctWeight As Single, ProbCountyPctWeightMinus As Single
        Dim WindProb64BeginLoc As Short, WindProb50BeginLoc As Short, WindProb34BeginLoc As Short
        Dim WindProb64EndLoc As Short, WindProb50EndLoc As Short, WindProb34EndLoc As Short
        Dim Calc64, Calc50, Calc34 As Single
        Dim count As Short
        Dim Calc64Out, Calc50Out, Calc34Out As Single
        Dim CountyStateAbbrev As String = ""
        Dim CountyName As String = "", tempCountyName As String = ""

        Try
            'Find current county in csv probability file
            For count = 1 To ProbCounties
                CountyName = UCase(ProbCountyName(count))
                tempCountyName = UCase(RPCounty)
                CountyStateAbbrev = UCase(RPCountyStateAbbrev)
                If CountyStateAbbrev = ProbCountyStateAbbrev(count) Then
                    If InStr(tempCountyName, CountyName) Then
                        ProbCountyFound = True
                        WhichProbCounty = count
                        Exit For
                    End If
                End If
            Next count

            ' When the county is not listed, all three values stay 0. The category is then taken
            ' for 0, and the text becomes " N/A" below.
            If ProbCountyFound = False Then
                Calc64 = 0
            Else
                'Get county number
                'Get beginning and ending points of county
                'Get lookup index for county begin and end points
                'Get weight factor - pct weight factor for end and 100-pct weight for beginning
                ProbBeginIndex = CShort(ProbCountyBegin(WhichProbCounty))
                ProbEndIndex = CShort(ProbCountyEnd(WhichProbCounty))

                ' The end location gets the weight percentage and the begin location the rest. For
                ' example, with a weight of 25, a begin of 40 and an end of 60, the result is 40 ×
                ' 0.75 + 60 × 0.25 = 45.
                ProbCountyPctWeightMinus = (100 - ProbCountyPctWeight(WhichProbCounty)) / 100
                CountyPctWeight = ProbCountyPctWeight(WhichProbCounty) / 100

                WindProb64BeginLoc = Advisory1(CurrentStormThisRecord).WindProb64kt(ProbBeginIndex)
                WindProb64EndLoc = Advisory1(CurrentStormThisRecord).WindProb64kt(ProbEndIndex)

                WindProb50BeginLoc = Advisory1(CurrentStormThisRecord).WindProb50kt(ProbBeginIndex)
                WindProb50EndLoc = Advisory1(CurrentStormThisRecord).WindProb50kt(ProbEndIndex)

                WindProb34BeginLoc = Advisory1(CurrentStormThisRecord).WindProb34kt(ProbBeginIndex)
                WindProb34EndLoc = Advisory1(CurrentStormThisRecord).WindProb34kt(ProbEndIndex)

                'Calculate windprob at beginning and end
                Calc64 = CInt((WindProb64BeginLoc * ProbCountyPctWeightMinus) + (WindProb64EndLoc * CountyPctWeight))
                Calc50 = CInt((WindProb50BeginLoc * ProbCountyPctWeightMinus) + (WindProb50EndLoc * CountyPctWeight))
                Calc34 = CInt((WindProb34BeginLoc * ProbCountyPctWeightMinus) + (WindProb34EndLoc * CountyPctWeight))
            End If

            'Output the result
            Calc64Out = Calc64
            Calc50Out = Calc50
            Calc34Out = Calc34
            ' GetAmountCategory must run before the next line, because it writes a plain rounded
            ' number that the fuller three-speed text then replaces.
            GetAmountCategory(Calc64Out)
            LocalResultAmount(RPGroup, RPCriteria) = " " & Str(Calc64Out) & "% for 64kt" & " (" & Str(Calc50Out) & "% for 50kt, " & Str(Calc34Out) & "% for 34kt)"
            ' The " N/A" label replaces the text of zeros, but LocalResult keeps the category
            ' chosen for 0.
            If ProbCountyFound = False Then LocalResultAmount(RPGroup, RPCriteria) = " N/A"
            CountyStrikeProbAbsoluteDone = True

        Catch ex As Exception
            MsgBox("There was an error in risk profile routine CountyStrikeProbAbsolute: " & vbNewLine & vbNewLine & ex.Message)
        End Try
    End Sub

End Module
