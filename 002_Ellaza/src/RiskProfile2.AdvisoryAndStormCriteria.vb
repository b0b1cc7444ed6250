''' <summary>
''' Scores risk-profile criteria about advisory time, evacuation category, pressure trend, forward
''' speed and decision time. Each routine writes a result code and a display string into the Local
''' or State result arrays, chosen by RPLocalOrState, at the cell named by RPGroup and RPCriteria. A
''' routine that depends on another criterion finds it by routine name in the criteria tables. It
''' points RPGroup and RPCriteria at that cell, runs the routine only if its Done flag is false,
''' reads the result, then restores the pointers. On an exception each routine shows a message box
''' and exits without setting its Done flag.
''' </summary>
Module RiskProfile2
    ''' <summary>
    ''' Rates the hour of the hour-0 forecast time and records it with an hour and weekday label for
    ''' the current criterion cell.
    ''' </summary>
    Public Sub TimeOfAdvisoryLocalTime()

        Dim TimeLocal As Short
        Dim TimeStr As String = ""
        Dim WeekDayStr As String = ""
        Try

            Dim DateTimeOfFcst As DateTime = FcstHourDateTime(0) ' this is time of 0 forecast


            TimeLocal = Hour(DateTimeOfFcst)
            ' With Sunday as first day, Weekday returns 1 to 7, which match the FirstDayOfWeek
            ' values tested below, so every day gets a label.
            Dim dayOfWeek As FirstDayOfWeek = Weekday(DateTimeOfFcst, FirstDayOfWeek.Sunday)


            ' Builds a 12-hour label; Str puts a leading space before non-negative numbers, so
            ' hour 14 gives " 2 PM ", hour 9 gives " 9 AM ", and hour 0 is special-cased to "12 AM
            ' ".
            Select Case TimeLocal
                Case 0
                    TimeStr = "12 AM "
                Case 12
                    TimeStr = "noon "
                Case Is > 12
                    TimeStr = Str(TimeLocal - 12) & " PM "
                Case Else
                    TimeStr = Str(TimeLocal) & " AM "
            End Select

            Select Case dayOfWeek
                Case FirstDayOfWeek.Sunday
                    WeekDayStr = "Sun"
                Case FirstDayOfWeek.Monday
                    WeekDayStr = "Mon"
                Case FirstDayOfWeek.Tuesday
                    WeekDayStr = "Tue"
                Case FirstDayOfWeek.Wednesday
                    WeekDayStr = "Wed"
                Case FirstDayOfWeek.Thursday
                    WeekDayStr = "Thu"
                Case FirstDayOfWeek.Friday
                    WeekDayStr = "Fri"
                Case FirstDayOfWeek.Saturday
                    WeekDayStr = "Sat"
            End Select

            ' Hours 5 to 9 score 1, hours 17 to 23 score 2, and hours 10 to 16 and 0 to 4 both
            ' score 3; for example a 7 AM forecast scores 1.
            If TimeLocal > 4 And TimeLocal < 10 Then
                If (RPLocalOrState = "Local") Then
                    LocalResult(RPGroup, RPCriteria) = 1
                Else
                    StateResult(RPGroup, RPCriteria) = 1
                End If
            ElseIf TimeLocal > 16 And TimeLocal <= 23 Then
                If (RPLocalOrState = "Local") Then
                    LocalResult(RPGroup, RPCriteria) = 2
                Else
                    StateResult(RPGroup, RPCriteria) = 2
                End If
            ElseIf TimeLocal > 9 And TimeLocal < 17 Then
                If (RPLocalOrState = "Local") Then
                    LocalResult(RPGroup, RPCriteria) = 3
                Else
                    StateResult(RPGroup, RPCriteria) = 3
                End If
            Else
                If (RPLocalOrState = "Local") Then
                    LocalResult(RPGroup, RPCriteria) = 3
                Else
                    StateResult(RPGroup, RPCriteria) = 3
                End If
            End If
            ' For 2 PM on a Wednesday the stored text is " 2 PM   Wed", the label plus two
            ' separating spaces.
            If (RPLocalOrState = "Local") Then
                LocalResultAmount(RPGroup, RPCriteria) = TimeStr & "  " & WeekDayStr
            Else
                StateResultAmount(RPGroup, RPCriteria) = TimeStr & "  " & WeekDayStr
            End If

            TimeOfAdvisoryLocalTimeDone = True
        Catch ex As Exception
            Dim msg As String
            msg = "error in risk profile routine TimeOfAdvisoryLocalTime"
            MsgBox(msg)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Decides whether the evacuation category should rise by checking the results of the
    ''' storm-category-change, landfall-hours and pressure-difference criteria wherever they appear
    ''' in the active group table.
    ''' </summary>
    Public Sub EvacZoneUpOneCatVA()
        Dim CatHasChanged, EvacUp1Cat As Boolean
        Dim i, j As Short
        Dim SaveRPGroup, SaveRPCriteria As Short
        Try
            ' EvacUp1Cat starts False as a VB default, so it is set only when a category-change
            ' criterion scores 1.
            CatHasChanged = False

            If RPLocalOrState = "Local" Then
                For i = 1 To NumberLocalGroups
                    For j = 1 To NumLocalCriteria(i)
                        ' UCase makes the routine-name match case-insensitive, and every matching
                        ' criterion in every group is checked, not just the first.
                        If UCase(LocalCriteriaRoutine(i, j)) = "CATOFSTORMCHANGEFROMCURRENT" Then
                            ' The pointers are saved and restored because the called routine
                            ' writes to whatever cell RPGroup and RPCriteria name, and this
                            ' routine must later write its own result to its original cell.
                            SaveRPGroup = RPGroup : SaveRPCriteria = RPCriteria
                            RPGroup = i : RPCriteria = j
                            ' If the Done flag is already set, the stored result from the earlier
                            ' run is read without recomputing.
                            If CatOfStormChangeFromCurrentDone = False Then CatOfStormChangeFromCurrent()
                            If LocalResult(i, j) = 1 Then
                                EvacUp1Cat = True : CatHasChanged = True
                            End If
                            RPGroup = SaveRPGroup : RPCriteria = SaveRPCriteria
                        End If
                        ' A score of 1 from the landfall-hours or pressure criteria marks a change
                        ' but, unlike the category-change criterion, does not switch to the
                        ' forecast category.
                        If UCase(LocalCriteriaRoutine(i, j)) = "CPAHOURSTOLANDFALLVA" Then
                            SaveRPGroup = RPGroup : SaveRPCriteria = RPCriteria
                            RPGroup = i : RPCriteria = j
                            If CPAHoursToLandfallVADone = False Then CPAHoursToLandfallVA()
                            If LocalResult(i, j) = 1 Then CatHasChanged = True
                            RPGroup = SaveRPGroup : RPCriteria = SaveRPCriteria
                        End If
                        If UCase(LocalCriteriaRoutine(i, j)) = "PRESSUREDIFFERENCE" Then
                            SaveRPGroup = RPGroup : SaveRPCriteria = RPCriteria
                            RPGroup = i : RPCriteria = j
                            If PressureDifferenceDone = False Then PressureDifference()
                            If LocalResult(i, j) = 1 Then CatHasChanged = True
                            RPGroup = SaveRPGroup : RPCriteria = SaveRPCriteria
                        End If

                    Next j
                Next i
            Else
                For i = 1 To NumberStateGroups
                    For j = 1 To NumStateCriteria(i)
                        If UCase(StateCriteriaRoutine(i, j)) = "CATOFSTORMCHANGEFROMCURRENT" Then
                            SaveRPGroup = RPGroup : SaveRPCriteria = RPCriteria
                            RPGroup = i : RPCriteria = j
                            If CatOfStormChangeFromCurrentDone = False Then CatOfStormChangeFromCurrent()
                            If StateResult(i, j) = 1 Then
                                EvacUp1Cat = True : CatHasChanged = True
                            End If
                            RPGroup = SaveRPGroup : RPCriteria = SaveRPCriteria
                        End If
                        If UCase(StateCriteriaRoutine(i, j)) = "CPAHOURSTOLANDFALLVA" Then
                            SaveRPGroup = RPGroup : SaveRPCriteria = RPCriteria
                            RPGroup = i : RPCriteria = j
                            If CPAHoursToLandfallVADone = False Then CPAHoursToLandfallVA()
                            If StateResult(i, j) = 1 Then CatHasChanged = True
                            RPGroup = SaveRPGroup : RPCriteria = SaveRPCriteria
                        End If
                        If UCase(StateCriteriaRoutine(i, j)) = "PRESSUREDIFFERENCE" Then
                            SaveRPGroup = RPGroup : SaveRPCriteria = RPCriteria
                            RPGroup = i : RPCriteria = j
                            If PressureDifferenceDone = False Then PressureDifference()
                            If StateResult(i, j) = 1 Then CatHasChanged = True
                            RPGroup = SaveRPGroup : RPCriteria = SaveRPCriteria
                        End If

                    Next j
                Next i
            End If
            ' With a current category of 2 and only the pressure criterion scoring 1, the result
            ' is 3. If the category-change criterion scored 1, the forecast maximum category is
            ' used instead.
            If CatHasChanged Then
                RPMaxAdjustedCat = StormCat(MaxWind(0)) + 1
                If EvacUp1Cat Then
                    RPMaxAdjustedCat = MaxForecastCatThisAdvisory
                End If
            Else
                RPMaxAdjustedCat = StormCat(MaxWind(0))
            End If
            ' Clamps to 1 through 5, so a current category of 5 plus one stays 5 and a category 0
            ' storm becomes 1.
            If RPMaxAdjustedCat < 1 Then RPMaxAdjustedCat = 1
            If RPMaxAdjustedCat > 5 Then RPMaxAdjustedCat = 5

            If RPLocalOrState = "Local" Then
                If CatHasChanged = True Then
                    LocalResult(RPGroup, RPCriteria) = 1
                    If EvacUp1Cat Then
                        ' The local text shows MaxForecastCatThisAdvisory as is, while the state
                        ' branch shows the clamped RPMaxAdjustedCat.
                        LocalResultAmount(RPGroup, RPCriteria) = " Yes..Evac Category Up to Forecast Cat" & Str(MaxForecastCatThisAdvisory)
                    Else
                        LocalResultAmount(RPGroup, RPCriteria) = " Yes..Evac Category Up 1 to   Cat" & Str(RPMaxAdjustedCat)
                        ' When the forecast maximum wind is below 64, the text is replaced with
                        ' fixed category wording, but the result code stays as set above.
                        If MaxForecastWindThisAdvisory < 64 Then
                            LocalResultAmount(RPGroup, RPCriteria) = " Yes..Evac Category Up to Cat 1"
                        End If
                    End If

                Else
                    ' No contributing criterion scored 1, so the result is 3 and the text names
                    ' the current category after clamping.
                    LocalResult(RPGroup, RPCriteria) = 3
                    LocalResultAmount(RPGroup, RPCriteria) = " No..Evac Category should remain for  Cat" & Str(RPMaxAdjustedCat)
                    If MaxForecastWindThisAdvisory < 64 Then
                        LocalResultAmount(RPGroup, RPCriteria) = " No..Evac Category should remain for  Cat 0"
                    End If
                End If
            Else
                If CatHasChanged Then
                    StateResult(RPGroup, RPCriteria) = 1
                    If EvacUp1Cat Then
                        StateResultAmount(RPGroup, RPCriteria) = " Yes..Evac Category Up to Forecast Cat" & Str(RPMaxAdjustedCat)
                    Else
                        StateResultAmount(RPGroup, RPCriteria) = " Yes..Evac Category Up 1 to   Cat" & Str(RPMaxAdjustedCat)
                        If MaxForecastWindThisAdvisory < 64 Then
                            StateResultAmount(RPGroup, RPCriteria) = " Yes..Evac Category Up to Cat 1"
                        End If
                    End If
                Else
                    StateResult(RPGroup, RPCriteria) = 3
                    StateResultAmount(RPGroup, RPCriteria) = " No..Evac Category should remain for  Cat" & Str(RPMaxAdjustedCat)
                    If MaxForecastWindThisAdvisory < 64 Then
                        StateResultAmount(RPGroup, RPCriteria) = " No..Evac Category should remain for  Cat 0"
                    End If
                End If
            End If
            ' Marks the routine done so other criteria can reuse its result.
            EvacZoneUpOneCatVADone = True
        Catch ex As Exception
            Dim msg As String
            msg = "error in risk profile routine EvacZoneUpOneCatVA"
            MsgBox(msg)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Compares the current advisory pressure with the previous record's and stores the signed
    ''' change plus a text describing it.
    ''' </summary>
    Public Sub PressureDifference()
        Dim PressureNow As Short
        Dim PressureLast As Short
        Dim i As Short
        Dim Velocity As Single
        Dim ChangeText As String = ""
        Try
            ' The previous index is floored at 1, so on the first record the advisory is compared
            ' with itself and reports no change.
            i = CurrentStormThisRecord - 1
            If i < 1 Then i = 1
            PressureLast = Advisory1(i).AdvyPress
            PressureNow = Advisory1(CurrentStormThisRecord).AdvyPress

            ' For a previous pressure of 990 and a current one of 984, Velocity is -6. The text
            ' reads " Decrease of 6 millibars (mb) ( 990 to 984 mb)".
            Velocity = PressureNow - PressureLast
            If Velocity = 0 Then ChangeText = " No change"
            If Velocity > 0 Then ChangeText = " Increase of"
            If Velocity < 0 Then ChangeText = " Decrease of"

            If RPLocalOrState = "Local" Then
                ' The signed change, not its absolute value, is passed on for categorising, while
                ' the text shows the absolute value.
                GetAmountCategory(Velocity)
                LocalResultAmount(RPGroup, RPCriteria) = ChangeText & Str(System.Math.Abs(Velocity)) & " millibars (mb) (" & Str(PressureLast) & " to" & Str(PressureNow) & " mb)"
            Else
                GetAmountCategoryState(Velocity)
                StateResultAmount(RPGroup, RPCriteria) = ChangeText & Str(System.Math.Abs(Velocity)) & " millibars (mb) (" & Str(PressureLast) & " to" & Str(PressureNow) & " mb)"
            End If
        Catch ex As Exception
            Dim msg As String
            msg = "error in risk profile routine PressureDifference"
            MsgBox(msg)
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Averages the hourly storm speeds up to landfall, capped at 72 hours, and stores the average
    ''' as a speed in mph with a categorised result.
    ''' </summary>
    Public Sub StormForwardSpeed()
        Dim HrsToLandfall As Short
        Dim a, i, j As Short
        Dim phs As String = ""
        Dim Speed As Single
        Dim Velocity As Short
        Dim VTLocal As Short

        ' This call sits outside the Try, so an exception raised inside it is not caught by this
        ' routine's handler.
        If Not StateCPAHoursToLandfallDone Then StateCPAHoursToLandfall()
        Try
            If RPLocalOrState = "Local" Then
                For i = 1 To NumberLocalGroups
                    For a = 1 To NumLocalCriteria(i)
                        If UCase(LocalCriteriaRoutine(i, a)) = "CPAHOURSTOLANDFALLVA" Then
                            ' j and VTLocal serve here only as slots for the saved RPGroup and
                            ' RPCriteria.
                            j = RPGroup : VTLocal = RPCriteria
                            RPGroup = i : RPCriteria = a
                            If CPAHoursToLandfallVADone = False Then CPAHoursToLandfallVA()
                            RPGroup = j : RPCriteria = VTLocal
                        End If
                    Next a
                Next i
                ' The hours come from the module-level CPAHoursToLandfall, whether or not a
                ' matching criterion was found in the loop.
                HrsToLandfall = CPAHoursToLandfall
            Else
                For i = 1 To NumberStateGroups
                    For a = 1 To NumStateCriteria(i)
                        If UCase(StateCriteriaRoutine(i, a)) = "CPAHOURSTOLANDFALLVA" Then
                            j = RPGroup : VTLocal = RPCriteria
                            RPGroup = i : RPCriteria = a
                            If CPAHoursToLandfallVADone = False Then CPAHoursToLandfallVA()
                            RPGroup = j : RPCriteria = VTLocal
                        End If
                    Next a
                Next i
                HrsToLandfall = CPAHoursToLandfall
            End If
            ' Clamping keeps the divisor at least 1 and limits the sum to StormSpeed(1) through
            ' StormSpeed(72).
            If HrsToLandfall < 1 Then HrsToLandfall = 1
            If HrsToLandfall > 72 Then HrsToLandfall = 72
            For i = 1 To HrsToLandfall
                Speed = Speed + StormSpeed(i)
            Next i
            ' CInt rounds the average before scaling, and assigning to a Short rounds again. An
            ' average of 10.4 becomes 10, then 11.508, then 12.
            Velocity = CInt(Speed / HrsToLandfall) * 1.1508
            Dim SaveVelocity As Single = Velocity

            ' The "To Landfall" wording is dropped when the window hit the 72-hour cap, leaving a
            ' double space before the number.
            If HrsToLandfall < 72 Then
                phs = "To Landfall"
            Else
                phs = ""
            End If

            If RPLocalOrState = "Local" Then
                ' The categoriser gets the rounded mph value as a Single, the same number shown in
                ' the text.
                GetAmountCategory(SaveVelocity)
                LocalResultAmount(RPGroup, RPCriteria) = " Average forward speed " & phs & Str(Velocity) & " mph"
            Else
                GetAmountCategoryState(SaveVelocity)
                StateResultAmount(RPGroup, RPCriteria) = " Average forward speed " & phs & Str(Velocity) & " mph"
            End If

            StormForwardSpeedDone = True
        Catch ex As Exception
            Dim msg As String
            msg = "error in risk profile routine StormFwdSpeed"
            MsgBox(msg)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Only marks the criterion done; it writes no result or text for its cell.
    ''' </summary>
    Public Sub StateDTPTropStormWindHours()
        StateDTPTropStormWindHoursDone = True
    End Sub

    ''' <summary>
    ''' Finds the state decision point, then rates the hour and weekday it falls on by adding its
    ''' whole-hour offset to the hour-0 forecast time. The routine always writes into the State
    ''' arrays.
    ''' </summary>
    Public Sub StateCPADecisionTimeOfDay()
        Dim TimeLocal As Short
        Dim TimeStr As String = ""
        Dim DtpHour As Short
        Dim DtpDateTime As DateTime = Nothing
        Dim WeekDayStr As String = ""
        Dim j As Short
        Dim SavRPGroup, SaveRPCriteria As Short
        Try
            ' Runs every StateCPAHoursToDecision criterion in the state table if not already done,
            ' which supplies StateCPAHrsToDec.
            For i As Short = 1 To NumberStateGroups
                For j = 1 To NumStateCriteria(i)
                    If UCase(StateCriteriaRoutine(i, j)) = "STATECPAHOURSTODECISION" Then
                        SavRPGroup = RPGroup : SaveRPCriteria = RPCriteria
                        RPGroup = i : RPCriteria = j
                        If StateCPAHoursToDecisionDone = False Then StateCPAHoursToDecision()
                        RPGroup = SavRPGroup : RPCriteria = SaveRPCriteria
                    End If
                Next j
            Next i
            ' Int floors the hours, so 30.7 becomes 30 and -2.5 becomes -3.
            DtpHour = Int(StateCPAHrsToDec)

            GetNewDateFromHrsOffset(FcstHourDateTime(0), DtpHour, DtpDateTime)

            TimeLocal = Hour(DtpDateTime)
            Dim dayOfWeek As FirstDayOfWeek = Weekday(DtpDateTime, FirstDayOfWeek.Sunday)


            Select Case TimeLocal
                Case 0
                    TimeStr = "12 AM "
                Case 12
                    TimeStr = "noon "
                Case Is > 12
                    TimeStr = Str(TimeLocal - 12) & " PM "
                Case Else
                    TimeStr = Str(TimeLocal) & " AM "
            End Select

            Select Case dayOfWeek
                Case FirstDayOfWeek.Sunday
                    WeekDayStr = "Sun"
                Case FirstDayOfWeek.Monday
                    WeekDayStr = "Mon"
                Case FirstDayOfWeek.Tuesday
                    WeekDayStr = "Tue"
                Case FirstDayOfWeek.Wednesday
                    WeekDayStr = "Wed"
                Case FirstDayOfWeek.Thursday
                    WeekDayStr = "Thu"
                Case FirstDayOfWeek.Friday
                    WeekDayStr = "Fri"
                Case FirstDayOfWeek.Saturday
                    WeekDayStr = "Sat"
            End Select

            ' Hour is 0 to 23, so the first branch in effect catches hours 0 to 6 and scores 1.
            ' Hours 9 to 16 score 1 on weekdays and 3 on weekends, hours 17 to 23 score 2, and
            ' hours 7 and 8 score 3.
            If TimeLocal > 23 Or TimeLocal < 7 Then
                StateResult(RPGroup, RPCriteria) = 1
            ElseIf TimeLocal > 8 And TimeLocal < 17 Then
                ' Weekday values 2 to 6 are Monday to Friday; 10 AM Tuesday scores 1, while 10 AM
                ' Saturday scores 3.
                If dayOfWeek > 1 And dayOfWeek < 7 Then
                    StateResult(RPGroup, RPCriteria) = 1
                Else
                    StateResult(RPGroup, RPCriteria) = 3
                End If
            ElseIf TimeLocal > 15 And TimeLocal < 24 Then
                StateResult(RPGroup, RPCriteria) = 2
            ElseIf TimeLocal > 5 And TimeLocal < 10 Then
                StateResult(RPGroup, RPCriteria) = 3
            Else
                StateResult(RPGroup, RPCriteria) = 3
            End If

            ' The text uses the same hour and weekday format as TimeOfAdvisoryLocalTime, for
            ' example " 8 PM   Fri".
            StateResultAmount(RPGroup, RPCriteria) = TimeStr & "  " & WeekDayStr

            StateCPADecisionTimeOfDayDone = True
        Catch ex As Exception
            Dim msg As String
            msg = "error in risk profile routine StateCPADecisionTimeOfDay"
            MsgBox(msg)
            Exit Sub
        End Try
    End Sub

End Module
