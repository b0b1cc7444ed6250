' Draws one criterion row of the risk profile onto a Graphics surface, in local or state mode. It
' first looks up the criterion's routine string, splits off an optional parameter after "/", and
' runs the matching computation routine unless that routine's Done flag is already set. It then
' prints the criterion number, each "name=value" condition, the question text and the colored,
' underlined result amount. Positions and text reach PrintProfile and PrintChunkInBox through
' module-level fields (ThisText, YLines, BoxLength, StartLoc, RPColored) set just before each
' call. Unless the amount is "N/A", it draws red/yellow/green result boxes, fills the chosen box,
' and can add a critical or concern marker below it. Except after the last criterion, it moves
' RiskProfDividerInc down and draws a divider, so rows have to be drawn in criterion order.
Partial Module RiskProfile2

    ''' <summary>
    ''' Reads RPLocalOrState, RPGroup and RPCriteria to choose the row, draws below
    ''' RiskProfBoxInnerTop + RiskProfDividerInc, and leaves RiskProfDividerInc ready for the next
    ''' row.
    ''' </summary>
    Public Sub DoResultsOnScreen(ByRef gra As System.Drawing.Graphics)

        Try

            Dim CriteriaRoutines As String = ""
            Dim CriteriaRoutine As String = ""
            Dim CriteriaRoutineParm As String = ""
            Dim CriteriaRoutineParms As String = ""
            Dim CR As Short
            Dim RiskLoc As Single
            Dim EqNum As Short
            Dim Underline As Boolean
            Dim LocLeft As Single
            Dim LocRight As Single
            Dim MidY As Single

            ' Only the exact text "Local" picks the local tables; any other value is handled as
            ' state here. The allowed-states list for the criterion is stored in a module field as
            ' a side effect.
            If RPLocalOrState = "Local" Then
                CriteriaRoutines = LocalCriteriaRoutine(RPGroup, RPCriteria)
                LocalCriteriaRoutineStatesAllowed = LocalCriteriaRoutineStates(RPGroup, RPCriteria)
            Else
                CriteriaRoutines = StateCriteriaRoutine(RPGroup, RPCriteria)
                StateCriteriaRoutineStatesAllowed = StateCriteriaRoutineStates(RPGroup, RPCriteria)
            End If

            ' Example: a routine string "TideCycleFromHighAtClosestApproach/X" is uppercased, so
            ' CR points at the "/". CriteriaRoutineParm becomes "X" and CriteriaRoutine becomes
            ' the name before the slash. With no slash, or a slash in first position (CR <= 1),
            ' the whole string stays the name and the parameter stays empty. The parameter is
            ' uppercased along with the name.
            CriteriaRoutine = UCase(Trim(CriteriaRoutines))
            CR = InStr(CriteriaRoutine, "/")
            If CR > 1 Then
                CriteriaRoutineParm = Right(CriteriaRoutine, Len(CriteriaRoutine) - CR)
                CriteriaRoutine = Left(CriteriaRoutine, CR - 1)
            End If

            ' Each recognised name calls its routine only while that routine's Done flag is false,
            ' so a routine that has already run is not repeated on later redraws. An unmatched
            ' name runs nothing, and drawing continues with whatever results are already stored.
            Select Case CriteriaRoutine

                Case "RADIUSOFMAXTROPSTORMWINDINCREASE" : If Not RadiusOfMaxTropStormWindIncreaseDone Then Call RadiusOfMaxTropStormWindIncrease()
                Case "RADIUSOFMAXHURRICANEWINDINCREASE" : If Not RadiusOfMaxHurricaneWindIncreaseDone Then Call RadiusOfMaxHurricaneWindIncrease()
                Case "AMOUNTOFRAINFALLFORCOUNTYINCHES" : If Not AmountOfRainfallForCountyInchesDone Then Call AmountOfRainfallForCountyInches()
                Case "MAXAMOUNTOFRAINFALLINSTATEINCHES" : If Not MaxAmountOfRainfallInStateInchesDone Then Call MaxAmountOfRainfallInStateInches()


                ' Only the tide and storm-category routines receive the text parsed after the "/";
                ' all other routines take no argument.
                Case "HIGHESTTIDE24HOURSBEFORECLOSESTAPCH" : If Not HighestTide24HoursBeforeClosestApchDone Then Call HighestTide24HoursBeforeClosestApch(CriteriaRoutineParm)

                Case "TIDECYCLEFROMHIGHATCLOSESTAPPROACH" : If Not TideCycleFromHighAtClosestApproachDone Then Call TideCycleFromHighAtClosestApproach(CriteriaRoutineParm)
                Case "CATEGORYOFSTORMATCLOSESTAPPROACH" : If Not CategoryOfStormAtClosestApproachDone Then Call CategoryOfStormAtClosestApproach(CriteriaRoutineParm)

                Case "STORMFORWARDSPEED" : If Not StormForwardSpeedDone Then Call StormForwardSpeed()

                Case "CPAHOURSTOLANDFALLVA" : If Not CPAHoursToLandfallVADone Then Call CPAHoursToLandfallVA()
                Case "PRESSUREDIFFERENCE" : If Not PressureDifferenceDone Then Call PressureDifference()

                Case "ANGLETOCOASTLINE" : If Not AngleToCoastlineDone Then Call AngleToCoastline()

                Case "TIMEOFADVISORYLOCALTIME" : If Not TimeOfAdvisoryLocalTimeDone Then Call TimeOfAdvisoryLocalTime()
                Case "EVACZONEUPONECATVA" : If Not EvacZoneUpOneCatVADone Then Call EvacZoneUpOneCatVA()

                Case "STATEDTPTROPSTORMWINDHOURS" : If Not StateDTPTropStormWindHoursDone Then Call StateDTPTropStormWindHours()
                Case "STATECPADECISIONTIMEOFDAY" : If Not StateCPADecisionTimeOfDayDone Then Call StateCPADecisionTimeOfDay()
                Case "STATEDTPHOURSTODECISION" : If Not StateDTPHoursToDecisionDone Then Call StateDTPHoursToDecision()
                Case "STATEMEOWINLANDEXTENTOF64KTVA" : If Not StateMEOWInlandExtentOf64KtVADone Then Call StateMEOWInlandExtentOf64KtVA()

                Case "COUNTYINERRORCONEHOURS" : If Not CountyInErrorConeHoursDone Then Call CountyInErrorConeHours()
                Case "COUNTYINWATCHORWARN" : If Not CountyInWatchOrWarnDone Then Call CountyInWatchOrWarn()
                Case "COUNTYSTRIKEPROBABSOLUTE" : If Not CountyStrikeProbAbsoluteDone Then Call CountyStrikeProbAbsolute()
                Case "COUNTYSTRIKEPROBRELATIVE" : If Not CountyStrikeProbRelativeDone Then Call CountyStrikeProbRelative()
                Case "COUNTYSTRIKEPROBABSOLUTECHANGE" : If Not CountyStrikeProbAbsoluteChangeDone Then Call CountyStrikeProbAbsoluteChange()
                Case "COUNTYCPAMAXWINDMPH" : If Not CountyCPAMaxWindMphDone Then Call CountyCPAMaxWindMph()
                Case "COUNTYCPARELATIVEMOVEMENT" : If Not CountyCPARelativeMovementDone Then Call CountyCPARelativeMovement()
                Case "CURRENTCATOFSTORM" : If Not CurrentCatOfStormDone Then Call CurrentCatOfStorm()
                Case "CATOFSTORMCHANGEFROMCURRENT" : If Not CatOfStormChangeFromCurrentDone Then Call CatOfStormChangeFromCurrent()
                Case "WITHINMPHOFNEXTCAT" : If Not WithinMPHOfNextCatDone Then Call WithinMPHOfNextCat()
                Case "EVACZONEUPONECAT" : If Not EvacZoneUpOneCatDone Then Call EvacZoneUpOneCat()
                Case "COUNTYGETTOURISTOCCUPANCY" : If Not CountyGetTouristOccupancyDone Then Call CountyGetTouristOccupancy()
                Case "COUNTYCPATROPSTORMWINDHOURS" : If Not CountyCPATropStormWindHoursDone Then Call CountyCPATropStormWindHours()
                Case "COUNTYGETCLEARANCETIME" : If Not CountyGetClearanceTimeDone Then Call CountyGetClearanceTime()

                Case "COUNTYCPAHOURSTODECISION" : If Not CountyCPAHoursToDecisionDone Then Call CountyCPAHoursToDecision()
                Case "COUNTYDTPHOURSTODECISION" : If Not CountyDTPHoursToDecisionDone Then Call CountyDTPHoursToDecision()
                Case "COUNTYDTPDECISIONTIMEOFDAY" : If Not CountyDTPDecisionTimeOfDayDone Then Call CountyDTPDecisionTimeOfDay()
                Case "STORMFWDSPEEDCHANGE" : If Not StormFwdSpeedChangeDone Then Call StormFwdSpeedChange()
                Case "STATEMAXCLEARANCETIMEINERRORCONE" : If Not StateMaxClearanceTimeInErrorConeDone Then Call StateMaxClearanceTimeInErrorCone()
                Case "STATESPECIALEVENTSHOLIDAYSFL" : If Not StateSpecialEventsHolidaysFLDone Then Call StateSpecialEventsHolidaysFL()
                Case "STATEPRELANDFALLDECLARATION" : If Not StatePreLandfallDeclarationDone Then Call StatePreLandfallDeclaration()
                Case "COUNTYMAXMEOWFORCE" : If Not CountyMaxMEOWForceDone Then Call CountyMaxMEOWForce()
                Case "STATEREGIONSINERRORCONE" : If Not StateRegionsInErrorConeDone Then Call StateRegionsInErrorCone()
                Case "STATEINERRORCONEHOURS" : If Not StateInErrorConeHoursDone Then Call StateInErrorConeHours()
                Case "STATEINWATCHORWARN" : If Not StateInWatchOrWarnDone Then Call StateInWatchOrWarn()
                Case "STATESTRIKEPROBABSOLUTE" : If Not StateStrikeProbAbsoluteDone Then Call StateStrikeProbAbsolute()
                Case "RANGEOFLOCATIONSWINDPROBMAX" : If Not RangeOfLocationsWindProbMaxDone Then Call RangeOfLocationsWindProbMax()
                Case "STATESTRIKEPROBRELATIVE" : If Not StateStrikeProbRelativeDone Then Call StateStrikeProbRelative()
                Case "STATESTRIKEPROBABSOLUTECHANGE" : If Not StateStrikeProbAbsoluteChangeDone Then Call StateStrikeProbAbsoluteChange()
                Case "STATECPAMAXWINDMPH" : If Not StateCPAMaxWindMphDone Then Call StateCPAMaxWindMph()
                Case "STATECPARELATIVEMOVEMENT" : If Not StateCPARelativeMovementDone Then Call StateCPARelativeMovement()
                Case "STATECPAHOURSTOLANDFALL" : If Not StateCPAHoursToLandfallDone Then Call StateCPAHoursToLandfall()
                Case "STATEGETTOURISTOCCUPANCY" : If Not StateGetTouristOccupancyDone Then Call StateGetTouristOccupancy()
                Case "STATECPATROPSTORMWINDHOURS" : If Not StateCPATropStormWindHoursDone Then Call StateCPATropStormWindHours()
                Case "STATECPAHOURSTODECISION" : If Not StateCPAHoursToDecisionDone Then Call StateCPAHoursToDecision()
                Case "STATEDTPHOURSTODECISION" : If Not StateDTPHoursToDecisionDone Then Call StateDTPHoursToDecision()
                Case "STATEDTPDECISIONTIMEOFDAY" : If Not StateDTPDecisionTimeOfDayDone Then Call StateDTPDecisionTimeOfDay()
                Case "STATEMEOWINLANDEXTENTOF64KT" : If Not StateMaxMEOWForceDone Then Call StateMaxMEOWForceFL()
                Case "ISORWILLBECAT4OR5BEFORELANDFALL" : If Not IsOrWillBeCat4Or5BeforeLandfallDone Then Call IsOrWillBeCat4Or5BeforeLandfall()
                Case "STATEREGIONSINWINDSWATH" : If Not StateRegionsInWindSwathDone Then Call StateRegionsInWindSwath()
                Case "STATEHRSLEFTFORONEWAYOPTION" : If Not StateHrsLeftForOneWayOptionDone Then Call StateHrsLeftForOneWayOption()
                Case "STATEHRSDAYLIGHTAFTERONEWAYSETUP" : If Not StateHrsDaylightAfterOneWaySetupDone Then Call StateHrsDaylightAfterOneWaySetup()
                Case "STATECLOSETOONEWAYSETUP" : If Not StateCloseToOneWaySetupDone Then Call StateCloseToOneWaySetup()
                    EndHere = True


            End Select

            ' Cleared here and read at the end to size this row. It is not set anywhere else in
            ' this method, so the value read at the end comes from the print calls in between.
            MaxLinesThisCell = 0
            Dim NumCriteria As Short
            Select Case RPLocalOrState
                Case "Local"
                    NumCriteria = NumLocalCriteria(RPGroup)
                    ThisText = LTrim(Str(RPCriteria))
                    RiskLoc = RiskProfNumLoc
                    YLines = 2
                    Call PrintProfile(gra, RiskLoc, ThisText)
                    YLines = 0

                    ' Each answer has the form "Name=Value" with a space appended. The part up to
                    ' and including "=" is printed at RiskProfCondsLoc, and the rest is wrapped in
                    ' the box from RiskProfCondsLoc2 to RiskProfCondsEnd. Example: "Wind=74 "
                    ' gives EqNum 5, so "Wind=" and then "74 " are printed. If there is no "=",
                    ' EqNum is 0, the label is empty and the whole text goes into the box.
                    For I As Short = 1 To LocalCriteriaNumParams(RPGroup, RPCriteria)
                        CriteriaRoutineParms = LocalCriteriaAnswer(RPGroup, RPCriteria, I) & " "
                        EqNum = InStr(CriteriaRoutineParms, "=")
                        ThisText = Left(CriteriaRoutineParms, EqNum)
                        RiskLoc = RiskProfCondsLoc
                        YLines = YLines + 1
                        Call PrintProfile(gra, RiskLoc, ThisText)
                        ThisText = Right(CriteriaRoutineParms, Len(CriteriaRoutineParms) - EqNum)
                        BoxLength = RiskProfCondsEnd - RiskProfCondsLoc2
                        StartLoc = RiskProfCondsLoc2
                        Call PrintChunkInBox(gra)
                    Next I

                    'One criterion at a time output

                    ThisText = LocalCriteriaQuestion(RPGroup, RPCriteria) & " "
                    YLines = 1
                    BoxLength = RiskProfCondsLoc - RiskProfCriteriaLoc
                    StartLoc = RiskProfCriteriaLoc
                    Call PrintChunkInBox(gra)

                    ThisAmount = LocalResultAmount(RPGroup, RPCriteria)
                    ' The amount is indented 4 units into the criteria column. It goes one line
                    ' below wherever YLines was left after the question was printed.
                    ResultAmountLocX = RiskProfCriteriaLoc + 4 * PixPerUnitX
                    ResultAmountLocY = YLines + 1
                    ThisText = ThisAmount
                    RiskLoc = ResultAmountLocX
                    YLines = ResultAmountLocY
                    Underline = True
                    ' RPColored is on only for this one call, so later text is printed in the
                    ' normal color.
                    RPColored = True
                    Call PrintChunkInBox(gra)
                    Underline = False
                    RPColored = False
                    ' The result code 1, 2 or 3 later selects the red, yellow or green box.
                    ThisResult = LocalResult(RPGroup, RPCriteria)

                Case "State"

                    ' Same layout as the local branch, using the state tables; each answer passes
                    ' through the module field SCA.
                    NumCriteria = NumStateCriteria(RPGroup)
                    ThisText = LTrim(Str(RPCriteria))
                    RiskLoc = RiskProfNumLoc
                    YLines = 2
                    Call PrintProfile(gra, RiskLoc, ThisText)
                    YLines = 0

                    For I As Short = 1 To StateCriteriaNumParams(RPGroup, RPCriteria)
                        SCA = StateCriteriaAnswer(RPGroup, RPCriteria, I) & " "
                        EqNum = InStr(SCA, "=")
                        ThisText = Left(SCA, EqNum)
                        RiskLoc = RiskProfCondsLoc
                        YLines = YLines + 1
                        Call PrintProfile(gra, RiskLoc, ThisText)
                        ThisText = Right(SCA, Len(SCA) - EqNum)
                        BoxLength = RiskProfCondsEnd - RiskProfCondsLoc2
                        StartLoc = RiskProfCondsLoc2
                        Call PrintChunkInBox(gra)
                    Next I


                    ' The question text has a space appended, as in the local branch.
                    ThisText = StateCriteriaQuestion(RPGroup, RPCriteria) & " "

                    YLines = 1
                    BoxLength = RiskProfCondsLoc - RiskProfCriteriaLoc
                    StartLoc = RiskProfCriteriaLoc
                    Call PrintChunkInBox(gra)

                    ' The amount is placed one line below the question's last line, indented 4
                    ' units, with coloring on for this call only.
                    ThisAmount = StateResultAmount(RPGroup, RPCriteria)
                    ResultAmountLocX = RiskProfCriteriaLoc + 4 * PixPerUnitX
                    ResultAmountLocY = YLines + 1
                    ThisText = ThisAmount
                    RiskLoc = ResultAmountLocX
                    YLines = ResultAmountLocY
                    Underline = True
                    RPColored = True

                    Call PrintChunkInBox(gra)
                    Underline = False
                    RPColored = False
                    ThisResult = StateResult(RPGroup, RPCriteria)

            End Select

            ' For "N/A" no boxes or markers are drawn, but the divider below is still handled.
            If ThisAmount <> "N/A" Then

                ' The result boxes start at the top of the current row and are 1.5 line increments
                ' tall.
                ResultBoxTop = RiskProfBoxInnerTop + RiskProfDividerInc
                ResultBoxBottom = ResultBoxTop + 1.5 * LineIncrement
                Dim CategoryBrush As System.Drawing.Brush = Brushes.White

                ' Box 1 spans Red to Yellow, box 2 Yellow to Green, and box 3 Green to the right
                ' edge. Every box is outlined, but only the one equal to ThisResult is filled.
                ' Example: ThisResult = 2 fills the box between RiskProfYellowResultBoxLoc and
                ' RiskProfGreenResultBoxLoc with yellow and sets MidX to its center.
                For B = 1 To 3

                    Select Case B
                        Case 1
                            LocLeft = RiskProfRedResultBoxLoc
                            LocRight = RiskProfYellowResultBoxLoc
                        Case 2
                            LocLeft = RiskProfYellowResultBoxLoc
                            LocRight = RiskProfGreenResultBoxLoc
                        Case 3
                            LocLeft = RiskProfGreenResultBoxLoc
                            LocRight = RiskProfBoxRight
                    End Select

                    CategoryBrush = Brushes.Transparent
                    If ThisResult = B Then
                        MidX = (LocLeft + LocRight) / 2
                        Select Case ThisResult
                            Case 1 : CategoryBrush = Brushes.Red
                            Case 2 : CategoryBrush = Brushes.Yellow
                            Case 3 : CategoryBrush = Brushes.Green
                            Case Else : CategoryBrush = Brushes.Transparent
                        End Select
                    End If

                    ' The Single positions become integer pixel values for the Rectangle.
                    Dim backrect_res As New Rectangle(LocLeft, ResultBoxTop, LocRight - LocLeft, ResultBoxBottom - ResultBoxTop)
                    gra.FillRectangle(CategoryBrush, backrect_res)
                    gra.DrawRectangle(blackpen, backrect_res)


                Next B

                Select Case RPLocalOrState
                    Case "Local"
                        ' The critical level stored for the chosen result decides the marker.
                        ' Level 2 draws the critical marker half a unit below the boxes, level 1
                        ' draws the concern marker 0.3 units below, and level 0 draws nothing.
                        ' Both markers are centered on MidX from the chosen box.
                        Select Case LocalCriteriaCritical(RPGroup, RPCriteria, ThisResult)

                            Case 2 : MidY = ResultBoxBottom + PixPerUnitY * 0.5 : Call DoCriticalIndicator(MidX, MidY, gra)
                            Case 1 : MidY = ResultBoxBottom + PixPerUnitY * 0.3 : Call DoConcernIndicator(MidX, MidY, gra)
                            Case 0 'nothing

                        End Select
                    Case "State"
                        ' Same marker rule as local, using the state critical table.
                        Select Case StateCriteriaCritical(RPGroup, RPCriteria, ThisResult)

                            Case 2 : MidY = ResultBoxBottom + PixPerUnitY * 0.5 : Call DoCriticalIndicator(MidX, MidY, gra)
                            Case 1 : MidY = ResultBoxBottom + PixPerUnitY * 0.3 : Call DoConcernIndicator(MidX, MidY, gra)
                            Case 0 'nothing
                        End Select
                End Select



                Select Case RPLocalOrState

                    Case "Local"

                        If RiskStateAbbrev = "FL" Then

                        End If

                        If RiskStateAbbrev = "VA" Then

                        End If

                    Case "State"

                        If RiskStateAbbrev = "VA" Then

                        End If

                End Select

            End If

            ' The divider goes under every criterion except the last. The step equals the lines
            ' used times LineIncrement plus 5 times RPAdjustY. Example: 3 lines, LineIncrement 14
            ' and RPAdjustY 2 give 42 + 10 = 52.
            If RPCriteria <> NumCriteria Then
                RiskProfDividerInc = RiskProfDividerInc + MaxLinesThisCell * LineIncrement + RPAdjustY * 5
                gra.DrawLine(blackpen, RiskProfBoxLeft, RiskProfBoxInnerTop + RiskProfDividerInc, RiskProfBoxRight, RiskProfBoxInnerTop + RiskProfDividerInc)

            End If

        Catch ex As Exception
            ' Any exception stops drawing this row after a fixed message with no exception
            ' details. RiskProfDividerInc may then not have moved for this row.
            MsgBox("error in risk profile routine DoResultsOnScreen")
        End Try

    End Sub

End Module
