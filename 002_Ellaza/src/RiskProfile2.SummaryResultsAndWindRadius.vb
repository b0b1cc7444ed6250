' Routes each risk-profile criterion to the routine that computes its summary result. It also
' computes one of those results: the trend in the storm's 34-knot wind radius. DoSummaryResults
' reads the criterion text for the current RPGroup and RPCriteria from the local or the state
' criteria table, then calls the matching routine only while that routine's Done flag is still
' False. RadiusOfMaxTropStormWindIncrease walks back through Advisory1 from the current record and
' compares the widest quadrant radius of up to three type-1 advisories. It writes a text label
' into the local or state result table at the same group and criterion. Both rely on the shared
' RPLocalOrState, RPGroup and RPCriteria values being set before they are called.
Partial Module RiskProfile2

    ''' <summary>
    ''' Dispatches on the criterion text for the current group and criterion. Text that matches no
    ''' Case falls through the Select and nothing is computed or stored.
    ''' </summary>
    Public Sub DoSummaryResults()

        Dim Work1 As String = "", Work2 As String = "", Work4 As String = "", pos As Short

        ' Only the exact, case-sensitive value "Local" takes the local branch; any other value
        ' uses the state tables and refreshes the state allowed-states list instead of the local
        ' one.
        If RPLocalOrState = "Local" Then
            Work2 = LocalCriteriaRoutine(RPGroup, RPCriteria)
            LocalCriteriaRoutineStatesAllowed = LocalCriteriaRoutineStates(RPGroup, RPCriteria)
        Else
            Work2 = StateCriteriaRoutine(RPGroup, RPCriteria)
            StateCriteriaRoutineStatesAllowed = StateCriteriaRoutineStates(RPGroup, RPCriteria)
        End If


        ' Trimming and upper-casing let the criterion text match the upper-case Case labels
        ' whatever its case or surrounding spaces.
        Work1 = UCase(LTrim(RTrim(Work2)))
        pos = InStr(Work1, "/")
        ' Text after the first slash becomes an argument in Work4, also upper-cased; e.g.
        ' "categoryOfStormAtClosestApproach/abc" gives Work1 "CATEGORYOFSTORMATCLOSESTAPPROACH"
        ' and Work4 "ABC". A slash in the first position is not split, so the whole text, slash
        ' included, matches no Case.
        If pos > 1 Then
            Work4 = Right(Work1, Len(Work1) - pos)
            Work1 = Left(Work1, pos - 1)
        End If


        Select Case Work1

            '----COUNTY SPECIFIC SIMULATION RESULT SECTION --------------------------------------------------

            Case "RADIUSOFMAXTROPSTORMWINDINCREASE"
                ' Each Case runs its routine only while that routine's Done flag is False, so a
                ' result is computed again only if the flag has not been set since the last call.
                If RadiusOfMaxTropStormWindIncreaseDone = False Then
                    RadiusOfMaxTropStormWindIncrease()
                End If

            Case "RADIUSOFMAXHURRICANEWINDINCREASE"
                If RadiusOfMaxHurricaneWindIncreaseDone = False Then
                    RadiusOfMaxHurricaneWindIncrease()
                End If

            Case "AMOUNTOFRAINFALLFORCOUNTYINCHES"
                If AmountOfRainfallForCountyInchesDone = False Then
                    AmountOfRainfallForCountyInches()
                End If

                '------STATE Specific Results -----------------------------------------------------------

            Case "MAXAMOUNTOFRAINFALLINSTATEINCHES"
                If MaxAmountOfRainfallInStateInchesDone = False Then
                    MaxAmountOfRainfallInStateInches()
                End If

            Case "HIGHESTTIDE24HOURSBEFORECLOSESTAPCH"
                If HighestTide24HoursBeforeClosestApchDone = False Then
                    ' This and the next two routines are the only ones given the text after the
                    ' slash; it is an empty string when the criterion had no slash.
                    HighestTide24HoursBeforeClosestApch(Work4)
                End If

            Case "TIDECYCLEFROMHIGHATCLOSESTAPPROACH"
                If TideCycleFromHighAtClosestApproachDone = False Then
                    TideCycleFromHighAtClosestApproach(Work4)
                End If

            Case "CATEGORYOFSTORMATCLOSESTAPPROACH"
                If CategoryOfStormAtClosestApproachDone = False Then
                    CategoryOfStormAtClosestApproach(Work4)
                End If

            Case "STORMFORWARDSPEED"
                If StormForwardSpeedDone = False Then
                    StormForwardSpeed()
                End If

            Case "CPAHOURSTOLANDFALLVA"
                If CPAHoursToLandfallVADone = False Then
                    CPAHoursToLandfallVA()
                End If

            Case "PRESSUREDIFFERENCE"
                If PressureDifferenceDone = False Then
                    PressureDifference()
                End If

            Case "ANGLETOCOASTLINE"
                If AngleToCoastlineDone = False Then
                    AngleToCoastline()
                End If

            Case "TIMEOFADVISORYLOCALTIME"
                If TimeOfAdvisoryLocalTimeDone = False Then
                    TimeOfAdvisoryLocalTime()
                End If

            Case "EVACZONEUPONECATVA"
                If EvacZoneUpOneCatVADone = False Then
                    EvacZoneUpOneCatVA()
                End If

            Case "STATEDTPTROPSTORMWINDHOURS"
                If StateDTPTropStormWindHoursDone = False Then
                    StateDTPTropStormWindHours()
                End If

            Case "STATECPADECISIONTIMEOFDAY"
                If StateCPADecisionTimeOfDayDone = False Then
                    StateCPADecisionTimeOfDay()
                End If

            Case "STATEDTPHOURSTODECISION"
                If StateDTPHoursToDecisionDone = False Then
                    StateDTPHoursToDecision()
                End If

            Case "STATEMEOWINLANDEXTENTOF64KTVA"
                If StateMEOWInlandExtentOf64KtVADone = False Then
                    StateMEOWInlandExtentOf64KtVA()
                End If
                '------------------------------------

            Case "COUNTYINERRORCONEHOURS"
                If CountyInErrorConeHoursDone = False Then
                    CountyInErrorConeHours()
                End If

            Case "COUNTYINWATCHORWARN"
                If CountyInWatchOrWarnDone = False Then
                    CountyInWatchOrWarn()
                End If

            Case "COUNTYSTRIKEPROBABSOLUTE"
                If CountyStrikeProbAbsoluteDone = False Then
                    CountyStrikeProbAbsolute()
                End If

            Case "COUNTYSTRIKEPROBRELATIVE"
                If CountyStrikeProbRelativeDone = False Then
                    CountyStrikeProbRelative()
                End If

            Case "COUNTYSTRIKEPROBABSOLUTECHANGE"
                If CountyStrikeProbAbsoluteChangeDone = False Then
                    CountyStrikeProbAbsoluteChange()
                End If

            Case "COUNTYCPAMAXWINDMPH"
                If CountyCPAMaxWindMphDone = False Then
                    CountyCPAMaxWindMph()
                End If

            Case "COUNTYCPARELATIVEMOVEMENT"
                If CountyCPARelativeMovementDone = False Then
                    CountyCPARelativeMovement()
                End If

            Case "CURRENTCATOFSTORM"
                If CurrentCatOfStormDone = False Then
                    CurrentCatOfStorm()
                End If
            Case "CATOFSTORMCHANGEFROMCURRENT"
                If CatOfStormChangeFromCurrentDone = False Then
                    CatOfStormChangeFromCurrent()
                End If

            Case "WITHINMPHOFNEXTCAT"
                If WithinMPHOfNextCatDone = False Then
                    WithinMPHOfNextCat()
                End If

            Case "EVACZONEUPONECAT"
                If EvacZoneUpOneCatDone = False Then
                    EvacZoneUpOneCat()
                End If

            Case "COUNTYGETTOURISTOCCUPANCY"
                If CountyGetTouristOccupancyDone = False Then
                    CountyGetTouristOccupancy()
                End If

            Case "COUNTYCPATROPSTORMWINDHOURS"
                If CountyCPATropStormWindHoursDone = False Then
                    CountyCPATropStormWindHours()
                End If

            Case "COUNTYGETCLEARANCETIME"
                If CountyGetClearanceTimeDone = False Then
                    CountyGetClearanceTime()
                End If

            Case "COUNTYCPAHOURSTODECISION"
                If CountyCPAHoursToDecisionDone = False Then
                    CountyCPAHoursToDecision()
                End If

            Case "COUNTYDTPHOURSTODECISION"
                If CountyDTPHoursToDecisionDone = False Then
                    CountyDTPHoursToDecision()
                End If

            Case "COUNTYDTPDECISIONTIMEOFDAY"
                If CountyDTPDecisionTimeOfDayDone = False Then
                    CountyDTPDecisionTimeOfDay()
                End If

            Case "STORMFWDSPEEDCHANGE"
                If StormFwdSpeedChangeDone = False Then
                    StormFwdSpeedChange()
                End If

            Case "STATEMAXCLEARANCETIMEINERRORCONE"
                If StateMaxClearanceTimeInErrorConeDone = False Then
                    StateMaxClearanceTimeInErrorCone()
                End If

            Case "STATESPECIALEVENTSHOLIDAYSFL"
                If StateSpecialEventsHolidaysFLDone = False Then
                    StateSpecialEventsHolidaysFL()
                End If

            Case "STATEPRELANDFALLDECLARATION"
                If StatePreLandfallDeclarationDone = False Then
                    StatePreLandfallDeclaration()
                End If

            Case "COUNTYMAXMEOWFORCE"
                If CountyMaxMEOWForceDone = False Then
                    CountyMaxMEOWForce()
                End If

                '----  State Section

            Case "STATEREGIONSINERRORCONE"
                If StateRegionsInErrorConeDone = False Then
                    StateRegionsInErrorCone()
                End If

            Case "STATEINERRORCONEHOURS"
                If StateInErrorConeHoursDone = False Then
                    StateInErrorConeHours()
                End If

            Case "STATEINWATCHORWARN"
                If StateInWatchOrWarnDone = False Then
                    StateInWatchOrWarn()
                End If

            Case "STATESTRIKEPROBABSOLUTE"
                If StateStrikeProbAbsoluteDone = False Then
                    StateStrikeProbAbsolute()
                End If

            Case "RANGEOFLOCATIONSWINDPROBMAX"
                If RangeOfLocationsWindProbMaxDone = False Then
                    RangeOfLocationsWindProbMax()
                End If

            Case "STATESTRIKEPROBRELATIVE"
                If StateStrikeProbRelativeDone = False Then
                    StateStrikeProbRelative()
                End If

            Case "STATESTRIKEPROBABSOLUTECHANGE"
                If StateStrikeProbAbsoluteChangeDone = False Then
                    StateStrikeProbAbsoluteChange()
                End If


            Case "STATECPAMAXWINDMPH"
                If StateCPAMaxWindMphDone = False Then
                    StateCPAMaxWindMph()
                End If

            Case "STATECPARELATIVEMOVEMENT"
                If StateCPARelativeMovementDone = False Then
                    StateCPARelativeMovement()
                End If

            Case "STATECPAHOURSTOLANDFALL"
                If StateCPAHoursToLandfallDone = False Then
                    StateCPAHoursToLandfall()
                End If


            Case "STATEGETTOURISTOCCUPANCY"
                If StateGetTouristOccupancyDone = False Then
                    StateGetTouristOccupancy()
                End If

            Case "STATECPATROPSTORMWINDHOURS"
                If StateCPATropStormWindHoursDone = False Then
                    StateCPATropStormWindHours()
                End If

            Case "STATECPAHOURSTODECISION"
                If StateCPAHoursToDecisionDone = False Then
                    StateCPAHoursToDecision()
                End If

            Case "STATEDTPHOURSTODECISION"
                If StateDTPHoursToDecisionDone = False Then
                    StateDTPHoursToDecision()
                End If


            Case "STATEDTPDECISIONTIMEOFDAY"
                If StateDTPDecisionTimeOfDayDone = False Then
                    StateDTPDecisionTimeOfDay()
                End If

            Case "STATEMEOWINLANDEXTENTOF64KT"
                If StateMaxMEOWForceDone = False Then
                    StateMaxMEOWForceFL()
                End If

            Case "ISORWILLBECAT4OR5BEFORELANDFALL"
                If IsOrWillBeCat4Or5BeforeLandfallDone = False Then
                    IsOrWillBeCat4Or5BeforeLandfall()
                End If

            Case "STATEREGIONSINWINDSWATH"
                If StateRegionsInWindSwathDone = False Then
                    StateRegionsInWindSwath()
                End If

            Case "STATEHRSLEFTFORONEWAYOPTION"
                If StateHrsLeftForOneWayOptionDone = False Then
                    StateHrsLeftForOneWayOption()
                End If

            Case "STATEHRSDAYLIGHTAFTERONEWAYSETUP"
                If StateHrsDaylightAfterOneWaySetupDone = False Then
                    StateHrsDaylightAfterOneWaySetup()
                End If

            Case "STATECLOSETOONEWAYSETUP"
                If StateCloseToOneWaySetupDone = False Then
                    StateCloseToOneWaySetup()
                End If
                ' EndHere is set every time this criterion is reached, even when the routine is
                ' skipped because its Done flag is already True.
                EndHere = True

        End Select

    End Sub

    ''' <summary>
    ''' Classifies the change in the 34-knot wind radius over the most recent type-1 advisories at
    ''' or before CurrentStormThisRecord. It passes the class pj to the category routine and stores
    ''' a text label for the current group and criterion.
    ''' </summary>
    Public Sub RadiusOfMaxTropStormWindIncrease()

        ' StormAdv(1) holds the most recent qualifying advisory, (2) the one before it and (3) the
        ' one before that; index 0 is not used, and slots not reached stay 0.
        Dim StormAdv(0 To 3) As Short, advnum As Short, count As Short = 0, ResultString As String = "", tags As Short
        Dim pj As Short

        Try

            ' tags is the index under examination; starting it at the current record lets the
            ' current advisory count when its AdvyType is 1.
            advnum = CurrentStormThisRecord
            tags = advnum

' Steps back from tags to the nearest advisory whose AdvyType is 1, including the one at tags
' itself. If index 1 is passed without a match, scanning ends with whatever has been collected, so
' Advisory1(0) is never read when the scan starts at 1 or above.
xxxx:       Do Until Advisory1(tags).AdvyType = 1
                tags = tags - 1
                If tags < 1 Then
                    tags = 1
                    GoTo xxx
                End If
            Loop

            ' count numbers the qualifying advisories found; a fourth one ends the scan before
            ' anything is stored, so at most three slots are filled.
            count = count + 1
            If count > 3 Then GoTo xxx

            ' The stored value is the largest of the four quadrant radii, never below 0; e.g. NE
            ' 90, SE 120, SW 60, NW 80 gives 120.
            StormAdv(count) = 0
            If Advisory1(tags).Init34NE > StormAdv(count) Then StormAdv(count) = Advisory1(tags).Init34NE
            If Advisory1(tags).Init34SE > StormAdv(count) Then StormAdv(count) = Advisory1(tags).Init34SE
            If Advisory1(tags).Init34SW > StormAdv(count) Then StormAdv(count) = Advisory1(tags).Init34SW
            If Advisory1(tags).Init34NW > StormAdv(count) Then StormAdv(count) = Advisory1(tags).Init34NW
            ' Moving one index back before the next search is required because the Do loop stops
            ' at once on a type-1 record; without it the same advisory would be recorded again
            ' until count passed 3.
            tags = tags - 1
            If tags < 1 Then
                tags = 1
                GoTo xxx
            End If
            GoTo xxxx

xxx:

            pj = 0

            ' The three tests are mutually exclusive and together cover every case, so exactly one
            ' sets pj and the label. Radii 120, 100, 80 give pj 2; 120, 100, 110 give pj 1; 100,
            ' 120 or 100, 100 give pj 0. With only one advisory found, slots 2 and 3 are 0, so a
            ' positive radius yields pj 1.
            If StormAdv(1) > StormAdv(2) And StormAdv(2) > StormAdv(3) Then
                pj = 2
                ResultString = " Expanding last 2 advisories"
            End If
            If StormAdv(1) > StormAdv(2) And StormAdv(2) <= StormAdv(3) Then
                pj = 1
                ResultString = " Expanding last advisory"
            End If
            If StormAdv(1) <= StormAdv(2) Then
                pj = 0
                ResultString = " No expansion or decrease"
            End If

            ' The result goes to the local or the state tables, following the same RPLocalOrState
            ' test that DoSummaryResults used. It is stored at the RPGroup and RPCriteria position
            ' that selected this routine.
            If RPLocalOrState = "Local" Then
                GetAmountCategory(pj)
                LocalResultAmount(RPGroup, RPCriteria) = ResultString
            Else
                GetAmountCategoryState(pj)
                StateResultAmount(RPGroup, RPCriteria) = ResultString
            End If

        Catch ex As Exception
            ' On any exception only the message is shown, and the result string is not stored for
            ' this criterion.
            MsgBox("error in RadiusOfMaxTropStormWindIncrease")
        End Try
    End Sub


End Module
