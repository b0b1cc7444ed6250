' Computes three storm risk-profile criteria from shared advisory, county and criteria tables.
' StateRegionsInWindSwath first runs StateCPAMaxWindMph for each criterion that names it, then
' reports which regions hold a county with wind above 73 mph. It writes a category and text into
' the result arrays at the globally selected RPGroup and RPCriteria. CountiesInWatchOrWarn tallies
' the current state's counties covered by US watch or warning segments in the current advisory.
' RangeOfLocationsWindProbMax reads a location range from StateCriteriaRoutineStatesAllowed and
' reports the strongest wind probabilities within it. Each routine reads the current storm record
' and selected criterion, so these must be set before the call, and on success it sets its own
' Done flag.
Partial Module RiskProfile

    Public Sub StateRegionsInWindSwath()
        Dim MaxPrts, CountyIndex, CountyNum, CountyName, RC, Crit, NumSSes As Short
        Dim Name, CriteriaList As String
        Dim TempBoolean As Boolean
        Dim Area, LocalCR, StateCR, ArrivalHour, PrevStateAbbrev As Short

        CriteriaList = ""
        Name = ""

        Try
            MaxPrts = 0


            For RC = 1 To NumberStateGroups


StateCrit:  For Crit = 1 To NumStateCriteria(RC)

                If UCase(StateCriteriaRoutine(RC, Crit)) = "STATECPAMAXWINDMPH" Then

                    ' PrevStateAbbrev and ArrivalHour only hold the caller's RPGroup and
                    ' RPCriteria so they can be restored after StateCPAMaxWindMph runs with the
                    ' selection pointed at this criterion; once its Done flag is set, later
                    ' matches skip the call.
                    PrevStateAbbrev = RPGroup
                    ArrivalHour = RPCriteria
                    RPGroup = RC : RPCriteria = Crit
                    If StateCPAMaxWindMphDone = False Then StateCPAMaxWindMph()
                    RPGroup = PrevStateAbbrev : RPCriteria = ArrivalHour

                End If

            Next Crit
            Next RC


            '*****Do for states that do not list all counties
            If RPLocalOrState = "Local" Then
                LocalResultAmount(RPGroup, RPCriteria) = ""
            Else
                StateResultAmount(RPGroup, RPCriteria) = ""
            End If
            ' NumSSes holds the lowest parameter index matched so far; starting at 5 means only
            ' indexes 1 to 4 can be recorded.
            NumSSes = 5

            For Area = 1 To RPCRegions

                TempBoolean = False
                ' CountyIndex starts at zero and adds the previous region's count, so counties are
                ' numbered consecutively across regions: with NumInRegion(0)=0, (1)=3, (2)=4,
                ' region 1 uses counties 1 to 3 and region 2 uses 4 to 7. The offset is added at
                ' the top of each area, so jumping to NextArea from inside the county loop does
                ' not upset it.
                CountyIndex = CountyIndex + NumInRegion(Area - 1)
                For CountyNum = 1 To NumInRegion(Area)

                    CountyName = CountyIndex + CountyNum

                    ' A county is ignored unless its upper-cased state abbreviation appears
                    ' somewhere in StateCriteriaRoutineStatesAllowed, which is a plain substring
                    ' test.
                    If InStr(StateCriteriaRoutineStatesAllowed, UCase(ProbCountyStateAbbrev(CountyName))) = 0 Then GoTo Skip1

                    ' Only speeds of 74 mph or more qualify, since the test is strictly above 73.
                    If CountyMaxWindMPH(CountyName) > 73 Then

                        If RPLocalOrState = "Local" Then

                            For LocalCR = 1 To LocalCriteriaNumParams(RPGroup, RPCriteria)


                                CriteriaList = LocalCriteriaRange(RPGroup, RPCriteria, LocalCR)

                                ' An area passes when its name appears as a substring of any
                                ' parameter's range list. The first match ends the search for the
                                ' whole area, so one qualifying county is enough and the area's
                                ' later counties are not examined.
                                If InStr(CriteriaList, RPCRegionName(Area)) Then
                                    TempBoolean = True
                                    If LocalCR < NumSSes Then NumSSes = LocalCR : LocalResult(RPGroup, RPCriteria) = LocalCR
                                    GoTo NextArea '*****Area has passed criteria so go to next area
                                End If

                            Next LocalCR

                        Else '*****Deal with state criteria

                            ' State criteria follow the same first-match rule, using the state
                            ' parameter lists and StateResult.
                            For StateCR = 1 To StateCriteriaNumParams(RPGroup, RPCriteria)

                                CriteriaList = StateCriteriaRange(RPGroup, RPCriteria, StateCR)

                                If InStr(CriteriaList, RPCRegionName(Area)) Then
                                    TempBoolean = True
                                    If StateCR < NumSSes Then NumSSes = StateCR : StateResult(RPGroup, RPCriteria) = StateCR
                                    GoTo NextArea '*****Area has passed criteria so go to next area
                                End If

                            Next StateCR

                        End If

                    End If

Skip1:          Next CountyNum

' Qualifying area names build up with a trailing separator, for example "North / South / ".
NextArea:   If TempBoolean Then
                    MaxPrts = MaxPrts + 1
                    Name = Name & RPCRegionName(Area) & " / "
                End If

            Next Area

            ' The number of qualifying areas sets the final category in StateResult and
            ' StateResultAmount, replacing whatever the loop stored: none gives 3, exactly one
            ' gives 2 with " (partial)" appended, and two or more give 1.
            Select Case MaxPrts
                Case 0
                    StateResultAmount(RPGroup, RPCriteria) = "None in hurricane swath"
                    StateResult(RPGroup, RPCriteria) = 3
                Case 1
                    StateResultAmount(RPGroup, RPCriteria) = Name & " (partial)"
                    StateResult(RPGroup, RPCriteria) = 2
                Case Is > 1
                    StateResultAmount(RPGroup, RPCriteria) = Name
                    StateResult(RPGroup, RPCriteria) = 1
            End Select

            ' The flag is set only when no exception occurred; on error a message box is shown and
            ' the flag keeps its earlier value.
            StateRegionsInWindSwathDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine StateRegionsInWindSwath")
        End Try
    End Sub

    ''' <summary>
    ''' i.e., watches above warnings
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CountiesInWatchOrWarn()
        Dim CountyIndex As Short
        Dim Name As String
        Dim CountyFound As Boolean
        Dim TempCountyNum As Short
        Dim UpperName, UpperState As String
        Dim WW As Short
        Dim FromLoc, ToLoc As Short
        Dim AscFromTime, AscToTime As Single
        Dim MinWatchWarn As Short
        Dim f As Short
        Dim THour As Short

        UpperName = "" : UpperState = "" : Name = ""

        Dim CurrentStateAbbrev As String

        CurrentStateAbbrev = RiskStateAbbrev

        ' Both tallies restart at zero on every call, so the counts reflect only this run.
        RPCountiesWithHurWarns = 0
        RPCountiesWithHurWatches = 0

        Try

            For CountyIndex = 1 To WatchWarnCounties
                UpperName = UCase(WatchWarnCountyName(CountyIndex))


                UpperState = UCase(CurrentStateAbbrev)
                ' Only counties whose stored abbreviation equals the upper-cased RiskStateAbbrev
                ' are examined; the stored value is compared as is, so it must already be upper
                ' case to match.
                If UpperState = WatchWarnCountyStateAbbrev(CountyIndex) Then
                    CountyFound = True
                    TempCountyNum = CountyIndex
                Else
                    CountyFound = False
                    GoTo Next_CountyIndex
                End If


                If CountyFound = False Then '*****Can find no county of this name in any states
                    MinWatchWarn = 0
                Else
                    MinWatchWarn = 0
                    WW = 5 '*****Watches then Warnings then no watches or warnings
                    ' Scans up to eleven segment slots of the current advisory. Slots with a
                    ' non-USA basin are passed over, and the first USA slot with a zero FromLoc or
                    ' ToLoc ends the scan.
                    For f = 0 To 10

                        THour = CurrentStormThisRecord

                        If Advisory1(THour).Basin(f) = WatchWarning.WatchWarningBasinTypes.USA Then

                            FromLoc = Advisory1(THour).FromLoc(f)
                            ToLoc = Advisory1(THour).ToLoc(f)

                            If FromLoc = 0 Or ToLoc = 0 Then Exit For

                            AscFromTime = WatchWarnCountyBegin(TempCountyNum)
                            AscToTime = WatchWarnCountyEnd(TempCountyNum)

                            ' Segments may run in either direction. A county counts when its begin
                            ' or end point lies strictly inside one, or when one lies wholly within
                            ' the county. For example, 100 to 120 covers 110, but not 100 or 120.
                            If FromLoc <= ToLoc Then
                                If FromLoc < AscFromTime And ToLoc > AscFromTime Then MinWatchWarn = Advisory1(THour).WatchWarnType(f) '*****1=watch 2=warning
                                If FromLoc < AscToTime And ToLoc > AscToTime Then MinWatchWarn = Advisory1(THour).WatchWarnType(f) '*****1=watch 2=warning
                            Else
                                If FromLoc > AscFromTime And ToLoc < AscFromTime Then MinWatchWarn = Advisory1(THour).WatchWarnType(f) '*****1=watch 2=warning
                                If FromLoc > AscToTime And ToLoc < AscToTime Then MinWatchWarn = Advisory1(THour).WatchWarnType(f) '*****1=watch 2=warning
                            End If
                            ' A segment lying wholly inside the county span, endpoints included,
                            ' also counts. A product of two differences is zero or negative only
                            ' when the point sits between the county's begin and end: for county
                            ' 100 to 120 and segment 105 to 110, (105-100)*(105-120)=-75 and
                            ' (110-100)*(110-120)=-100.
                            If (FromLoc - AscFromTime) * (FromLoc - AscToTime) <= 0 And (ToLoc - AscFromTime) * (ToLoc - AscToTime) <= 0 Then MinWatchWarn = Advisory1(THour).WatchWarnType(f)

                            '*****Below represents watches above warnings
                            If MinWatchWarn > 0 Then
                                ' WW keeps the smallest positive type seen across segments; it
                                ' starts at 5, so a county with no covering segment ends at 5 and
                                ' is counted in neither tally.
                                If MinWatchWarn < WW Then WW = MinWatchWarn
                            End If

                        End If

                    Next f

                    MinWatchWarn = WW

Fix_Code:
                    ' A final type of 1 increments RPCountiesWithHurWarns and 2 increments
                    ' RPCountiesWithHurWatches; other values add to neither.
                    Select Case MinWatchWarn
                        Case 1
                            RPCountiesWithHurWarns = RPCountiesWithHurWarns + 1
                        Case 2
                            RPCountiesWithHurWatches = RPCountiesWithHurWatches + 1
                        Case 3
                            '*****neither watch or warn
                        Case 4

                    End Select

                End If

Next_CountyIndex:

            Next CountyIndex

            CountiesInWatchOrWarnDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine CountiesInWatchOrWarn")
        End Try
    End Sub

    Public Sub RangeOfLocationsWindProbMax()
        Dim f As Short
        Dim NumToLoc As Short
        Dim ToLoc, NumFromLoc As Short
        Dim MaxWindProbValue64, MaxWindProbValue50, MaxWindProbValue34 As Single
        Dim MaxWindProbThisPossMax As Single
        Dim MaxWindProbValueThis64, MaxWindProbValueThis50, MaxWindProbValueThis34 As Single
        Dim Name As String = ""

        ' The flag is cleared first, so every early exit or caught exception leaves it False.
        RangeOfLocationsWindProbMaxDone = False

        Try


            MaxWindProbValue64 = 0 : MaxWindProbValue50 = 0 : MaxWindProbValue34 = 0


            If InStr(StateCriteriaRoutineStatesAllowed, ">") = 0 Then Exit Sub

            ' The text is read as "start>end". For "12>30", ">" is at position 3, Val("12") gives
            ' the start 12, and Val of the two characters after it gives the end 30. A missing
            ' ">", a ">" in the first position, or nothing after it exits without writing a
            ' result.
            NumToLoc = InStr(StateCriteriaRoutineStatesAllowed, ">")
            If NumToLoc <= 1 Then Exit Sub

            ToLoc = Val(Left(StateCriteriaRoutineStatesAllowed, NumToLoc - 1))

            If Len(StateCriteriaRoutineStatesAllowed) - NumToLoc > 0 Then
                NumFromLoc = Val(Right(StateCriteriaRoutineStatesAllowed, Len(StateCriteriaRoutineStatesAllowed) - NumToLoc))
            Else
                Exit Sub
            End If


            ' If the start exceeds the end the loop does not run, and all maxima stay 0 with an
            ' empty name.
            For f = ToLoc To NumFromLoc
                ' Locations whose name contains "GFMX" are left out.
                If InStr(WindProbLoc(f).Name, "GFMX") > 0 Then GoTo Skip1

                MaxWindProbValueThis64 = Advisory1(CurrentStormThisRecord).WindProb64kt(f)
                MaxWindProbValueThis50 = Advisory1(CurrentStormThisRecord).WindProb50kt(f)
                MaxWindProbValueThis34 = Advisory1(CurrentStormThisRecord).WindProb34kt(f)

                ' The location with the highest 64 kt probability wins, and ties go to the higher
                ' 50 kt value. A full tie keeps the earlier location because both comparisons are
                ' strict. The 34 kt value is carried with the winner but never compared.
                If MaxWindProbValueThis64 > MaxWindProbValue64 Then
                    MaxWindProbValue64 = MaxWindProbValueThis64
                    MaxWindProbValue50 = MaxWindProbValueThis50
                    MaxWindProbValue34 = MaxWindProbValueThis34
                    Name = WindProbLoc(f).Name
                ElseIf MaxWindProbValueThis64 = MaxWindProbValue64 Then
                    If MaxWindProbValueThis50 > MaxWindProbValue50 Then
                        MaxWindProbValue64 = MaxWindProbValueThis64
                        MaxWindProbValue50 = MaxWindProbValueThis50
                        MaxWindProbValue34 = MaxWindProbValueThis34
                        Name = WindProbLoc(f).Name
                    End If
                End If
Skip1:      Next

            MaxWindProbThisPossMax = MaxWindProbValue64
            Dim MaxWindProbThisPossMax50 As Single = MaxWindProbValue50
            Dim MaxWindProbThisPossMax34 As Single = MaxWindProbValue34

            ' Only the 64 kt maximum is passed to GetAmountCategoryState.
            GetAmountCategoryState(MaxWindProbThisPossMax)

            ' Str puts a leading space before non-negative numbers, so the text reads like " 40% (
            ' 55% for 50kt ,  70% for 34kt) " followed by the location name.
            StateResultAmount(RPGroup, RPCriteria) = Str(MaxWindProbThisPossMax) & "% (" & Str(MaxWindProbThisPossMax50) & "% for 50kt , " & Str(MaxWindProbThisPossMax34) & "% for 34kt) " & Name

            RangeOfLocationsWindProbMaxDone = True

        Catch

        End Try
    End Sub
End Module
