' Scores two risk-profile criteria into shared result arrays indexed by RPGroup and RPCriteria.
' The first grades the first forecast date as 1, 2 or 3 by how near it is to July 4th, Labor Day
' or late October. The second picks wind and forward-speed bins, runs ComputeRPMEOWEffects, then
' grades the county by the maximum category stored for it in EdgeCoordsArray. The calendar routine
' writes Local or State arrays according to RPLocalOrState, while the county routine writes only
' the Local arrays. Callers must set RPGroup and RPCriteria before each call, and each routine
' sets its Done flag only on a full successful run.
Imports MapSuiteCore

Partial Module RiskProfile

    ''' <summary>
    ''' Starts every criterion at 3 (green), then runs a cascade of date windows in which the first
    ''' match wins, and finally applies any colour the user forced. The result text always describes
    ''' the date window, with a note appended when the colour was forced.
    ''' </summary>
    Public Sub StateSpecialEventsHolidaysFL()
        Dim JulyFourth, LaborDay As String
        Dim FcstDay, FcstMonth As Short
        Dim SpecialEventCountInDays As Long
        Dim LDCandidateDate As String
        Dim SpecialEventCandidateDayOfWeek, SeptDay As Short
        Dim TextToAdd As String
        Dim ActualResult, ActualResult2 As Boolean
        LaborDay = ""

        Try
            ' Writes LocalResult even in State mode, before the mode-specific default below is
            ' applied.
            LocalResult(RPGroup, RPCriteria) = 3

            FcstMonth = Month(FcstHourDateTime(0))
            FcstDay = DateAndTime.Day(FcstHourDateTime(0))


            If RPLocalOrState = "Local" Then
                LocalResult(RPGroup, RPCriteria) = 3
                LocalResultAmount(RPGroup, RPCriteria) = " not in special calendar periods"
            Else
                StateResult(RPGroup, RPCriteria) = 3
                StateResultAmount(RPGroup, RPCriteria) = " not in special calendar periods"
            End If

            ' Values 1, 2 and 3 match result codes red, yellow and green. The note is appended to
            ' whichever window text is chosen, but the colour itself is only overridden at the
            ' end.
            Select Case RiskProfSpecialEventForced

                Case 1
                    TextToAdd = "   (Indicator forced RED by user)"

                Case 2
                    TextToAdd = "   (Indicator forced YELLOW by user)"

                Case 3
                    TextToAdd = "   (Indicator forced GREEN by user)"
                Case Else
                    TextToAdd = ""

            End Select

            ' The holiday date is converted to a string here and parsed back by DateDiff. The Abs
            ' makes the window symmetric and inclusive, so July 11 (7 days after) still scores 1
            ' but July 12 does not.
            JulyFourth = CStr(DateSerial(CInt(ActiveStormYear), 7, 4))
            SpecialEventCountInDays = Math.Abs(DateDiff("d", JulyFourth, FcstHourDateTime(0)))
            If SpecialEventCountInDays <= 7 Then
                If RPLocalOrState = "Local" Then
                    LocalResult(RPGroup, RPCriteria) = 1
                    LocalResultAmount(RPGroup, RPCriteria) = "+/-week of July 4th" & TextToAdd
                Else
                    StateResult(RPGroup, RPCriteria) = 1
                    StateResultAmount(RPGroup, RPCriteria) = "+/-week of July 4th" & TextToAdd
                End If
            Else ' Find Labor Day in the first week of September
                ' The first Monday of September must fall within days 1 to 7. Weekday with
                ' vbSunday numbers Monday as 2, so exactly one pass hits and LaborDay is always
                ' set.
                For SeptDay = 1 To 7
                    LDCandidateDate = CStr(DateSerial(CInt(ActiveStormYear), 9, SeptDay))
                    SpecialEventCandidateDayOfWeek = Weekday(CDate(LDCandidateDate), vbSunday)
                    If SpecialEventCandidateDayOfWeek = 2 Then 'Candidate is Monday
                        LaborDay = LDCandidateDate
                        Exit For
                    End If
                Next
                SpecialEventCountInDays = Math.Abs(DateDiff("d", LaborDay, FcstHourDateTime(0)))
                If SpecialEventCountInDays <= 7 Then
                    If RPLocalOrState = "Local" Then
                        LocalResult(RPGroup, RPCriteria) = 1
                        LocalResultAmount(RPGroup, RPCriteria) = "+/- 1 week of Labor Day" & TextToAdd
                    Else
                        StateResult(RPGroup, RPCriteria) = 1
                        StateResultAmount(RPGroup, RPCriteria) = "+/- 1 week of Labor Day" & TextToAdd
                    End If
                Else
                    ' From October 20 through the end of the year counts only when RiskStateAbbrev
                    ' is FL. In any other state these months fall to the Else branch, whose Select
                    ' has no October or later case, so they stay at 3.
                    If FcstMonth = 10 And FcstDay >= 20 Then
                        ActualResult = True
                    End If
                    If FcstMonth > 10 Then
                        ActualResult = True
                    End If
                    If ActualResult And RiskStateAbbrev = "FL" Then
                        If RPLocalOrState = "Local" Then
                            LocalResult(RPGroup, RPCriteria) = 1
                            LocalResultAmount(RPGroup, RPCriteria) = "after Oct20 high occupancy S/SW FL" & TextToAdd
                        Else
                            StateResult(RPGroup, RPCriteria) = 1
                            StateResultAmount(RPGroup, RPCriteria) = "after Oct20 high occupancy S/SW FL" & TextToAdd
                        End If

                    Else 'Check for the period between July 4th week and Labor Day week
                        Select Case FcstMonth

                            ' Day 12 is the first July day outside the 7-day July 4th window, so
                            ' days 12 to 31 score yellow.
                            Case 7  'After July 4th week
                                If FcstDay > 11 Then
                                    ActualResult2 = True
                                End If


                            Case 8  'August, before Labor Day week
                                ' The difference is signed here, with no Abs, so it is positive
                                ' only before Labor Day. For example, if Labor Day is September 2,
                                ' then August 25 gives 8 and scores yellow. August 26 gives 7, but
                                ' that date was already caught by the Labor Day window.
                                SpecialEventCountInDays = DateDiff("d", FcstHourDateTime(0), LaborDay)
                                If SpecialEventCountInDays > 7 Then
                                    ActualResult2 = True
                                End If


                        End Select
                        If ActualResult2 Then
                            If RPLocalOrState = "Local" Then
                                LocalResult(RPGroup, RPCriteria) = 2
                                LocalResultAmount(RPGroup, RPCriteria) = "after July4th week to Labor Day week" & TextToAdd
                            Else
                                StateResult(RPGroup, RPCriteria) = 2
                                StateResultAmount(RPGroup, RPCriteria) = "after July4th week to Labor Day week" & TextToAdd
                            End If

                        End If
                    End If
                End If

            End If

            ' The forced colour replaces whatever the date windows chose. Any other forced value
            ' leaves the computed colour as it is.
            If RPLocalOrState = "Local" Then
                Select Case RiskProfSpecialEventForced
                    Case 1
                        LocalResult(RPGroup, RPCriteria) = 1
                    Case 2
                        LocalResult(RPGroup, RPCriteria) = 2
                    Case 3
                        LocalResult(RPGroup, RPCriteria) = 3
                End Select
                StateSpecialEventsHolidaysFLDone = True
            Else
                Select Case RiskProfSpecialEventForced
                    Case 1
                        StateResult(RPGroup, RPCriteria) = 1
                    Case 2
                        StateResult(RPGroup, RPCriteria) = 2
                    Case 3
                        StateResult(RPGroup, RPCriteria) = 3
                End Select
                StateSpecialEventsHolidaysFLDone = True
            End If

        Catch ex As Exception
            Dim message As String
            message = "error in risk profile routine SpecialEventsHolidays"
            MsgBox(message)

        End Try

    End Sub

#Region "CountyResults"


    ''' <summary>
    ''' First runs any pending evacuation-zone criteria, then checks that the county is inside the
    ''' error cone. It sets the area and bins for ComputeRPMEOWEffects and finally grades the county
    ''' from its edge record's MaxMEOWCat. Results go only to the Local arrays at the caller's
    ''' RPGroup and RPCriteria.
    ''' </summary>
    Public Sub CountyMaxMEOWForce()

        Dim StateMEOWAreaAbbrev As String = ""
        Dim MEOWAdj As Short
        Dim MEOWAdjustment As Single
        Dim RiskMEOWForce As Short
        Dim RiskMEOWWindAdj As Short
        Dim RiskMEOWFwdSpeedAdj As Short
        Dim RiskMEOWFwdSpeed As Short


        Dim i, CountyEdgeCoordsIndexNumber As Short
        Dim TempIndex, j, k As Short
        Dim CCountyEdgeMaxMEOWCat As Short

        Try
            'local

            'first compute risk profile results for any upgrades due to evacuation zone increases
            For i = 1 To NumberLocalGroups
                For j = 1 To NumLocalCriteria(i)
                    ' The current RPGroup and RPCriteria are saved in k and TempIndex, pointed at
                    ' this criterion for EvacZoneUpOneCat, and then restored. Without the restore,
                    ' the results below would be written to the wrong slot.
                    If UCase(LocalCriteriaRoutine(i, j)) = "EVACZONEUPONECAT" Then
                        k = RPGroup
                        TempIndex = RPCriteria
                        RPGroup = i
                        RPCriteria = j
                        ' The Done flag ensures the routine runs at most once, even if several
                        ' criteria name it.
                        If EvacZoneUpOneCatDone = False Then
                            EvacZoneUpOneCat()
                        End If
                        RPGroup = k
                        RPCriteria = TempIndex

                    End If
                    ' The VA-named criterion runs the same routine under the same shared Done
                    ' flag.
                    If UCase(LocalCriteriaRoutine(i, j)) = "EVACZONEUPONECATVA" Then
                        k = RPGroup
                        TempIndex = RPCriteria
                        RPGroup = i
                        RPCriteria = j
                        If EvacZoneUpOneCatDone = False Then
                            EvacZoneUpOneCat()
                        End If
                        RPGroup = k
                        RPCriteria = TempIndex

                    End If
                Next
            Next

            For i = 1 To RPCCounties
                If UCase(RPCountyStateAbbrev) = UCase(RPCCountyStateAbbrev(i)) Then
                    If UCase(RPCounty) = UCase(RPCCountyName(i)) Then
                        ' The county proceeds only when its error-cone value is below 73.
                        ' Otherwise it scores green and exits early, which leaves
                        ' CountyMaxMEOWForceDone unset. A county with no match at all runs off the
                        ' end of the loop and also reaches CountyFound.
                        If RPCCountyInErrorCone(i) < 73 Then
                            GoTo CountyFound
                        Else
                            LocalResult(RPGroup, RPCriteria) = 3
                            LocalResultAmount(RPGroup, RPCriteria) = " Not in error cone"
                            Exit Sub
                        End If
                    End If
                End If
            Next
CountyFound:

            Select Case RPCountyStateAbbrev

                Case "FL"
                    MEOWAdj = 1
                    CurrentMEOWArea = AreaOfMEOW.Southeast
                    ' In Florida, a forecast longitude of 81 or more switches from the Southeast
                    ' area with adjustment 1 to the Gulf area with adjustment 0.
                    If FcstLon(0) >= 81 Then
                        MEOWAdj = 0
                        CurrentMEOWArea = AreaOfMEOW.Gulf
                    End If

                Case "VA"
                    MEOWAdj = 2
                    CurrentMEOWArea = AreaOfMEOW.Northeast

                Case "NC"
                    MEOWAdj = 1
                    CurrentMEOWArea = AreaOfMEOW.Southeast

                Case Else
                    ' For any other state, RPMEOWArea chooses the bin set. Values other than 0, 1
                    ' or 2 match no case below, so CurrentMEOWWindSpeed and CurrentMEOWFwdSpeed
                    ' keep whatever they held before.
                    MEOWAdj = RPMEOWArea

            End Select

            MEOWAdjustment = 0.86896074

            ' Each category's base value is scaled by the factor and rounded by CShort. For
            ' example, category 3 gives 120 × 0.86896074 ≈ 104.3, which becomes 104, and category
            ' 5 gives 139. A category outside 0 to 5 leaves the value at 0.
            Select Case RPMaxAdjustedCat

                Case 0
                    RiskMEOWForce = CShort(70 * MEOWAdjustment)
                Case 1
                    RiskMEOWForce = CShort(85 * MEOWAdjustment)
                Case 2
                    RiskMEOWForce = CShort(103 * MEOWAdjustment)
                Case 3
                    RiskMEOWForce = CShort(120 * MEOWAdjustment)
                Case 4
                    RiskMEOWForce = CShort(143 * MEOWAdjustment)
                Case 5
                    RiskMEOWForce = CShort(160 * MEOWAdjustment)

            End Select

            '36-hr average fcst speed
            RiskMEOWFwdSpeed = FwdSpeedNext36Hrs

            RiskMEOWWindAdj = 0
            RiskMEOWFwdSpeedAdj = 2

            ' Each threshold test overwrites the previous one, so the last threshold met picks the
            ' bin. With an adjustment of 0, a value of 104 lands in the 85 bin and 124 lands in
            ' the 105 bin.
            Select Case MEOWAdj

                Case 0, 1

                    If RiskMEOWForce < 85 - RiskMEOWWindAdj Then
                        CurrentMEOWWindSpeed = 65
                    End If
                    If RiskMEOWForce >= 85 - RiskMEOWWindAdj Then
                        CurrentMEOWWindSpeed = 85
                    End If
                    If RiskMEOWForce >= 105 - RiskMEOWWindAdj Then
                        CurrentMEOWWindSpeed = 105
                    End If
                    If RiskMEOWForce >= 125 - RiskMEOWWindAdj Then
                        CurrentMEOWWindSpeed = 125
                    End If

                    ' The forward-speed adjustment of 2 lowers each cut-off. The result is 8 below
                    ' 10, 12 from 10, 17 from 15 and 22 from 20, so an average speed of 16 selects
                    ' 17.
                    If RiskMEOWFwdSpeed < 12 - RiskMEOWFwdSpeedAdj Then
                        CurrentMEOWFwdSpeed = 8
                    End If
                    If RiskMEOWFwdSpeed >= 12 - RiskMEOWFwdSpeedAdj Then
                        CurrentMEOWFwdSpeed = 12
                    End If
                    If RiskMEOWFwdSpeed >= 17 - RiskMEOWFwdSpeedAdj Then
                        CurrentMEOWFwdSpeed = 17
                    End If
                    If RiskMEOWFwdSpeed >= 22 - RiskMEOWFwdSpeedAdj Then
                        CurrentMEOWFwdSpeed = 22
                    End If

                Case 2

                    StateMEOWAreaAbbrev = "NEUS"

                    ' Here category 3 (value 104) gives 95, and both categories 4 and 5 give 110.
                    ' The speed cut-offs shift to 18, 28, 38 and 48.
                    If RiskMEOWForce < 80 - RiskMEOWWindAdj Then
                        CurrentMEOWWindSpeed = 65
                    End If
                    If RiskMEOWForce >= 80 - RiskMEOWWindAdj Then
                        CurrentMEOWWindSpeed = 80
                    End If
                    If RiskMEOWForce >= 95 - RiskMEOWWindAdj Then
                        CurrentMEOWWindSpeed = 95
                    End If
                    If RiskMEOWForce >= 110 - RiskMEOWWindAdj Then
                        CurrentMEOWWindSpeed = 110
                    End If

                    If RiskMEOWFwdSpeed < 20 - RiskMEOWFwdSpeedAdj Then
                        CurrentMEOWFwdSpeed = 10
                    End If
                    If RiskMEOWFwdSpeed >= 20 - RiskMEOWFwdSpeedAdj Then
                        CurrentMEOWFwdSpeed = 20
                    End If
                    If RiskMEOWFwdSpeed >= 30 - RiskMEOWFwdSpeedAdj Then
                        CurrentMEOWFwdSpeed = 30
                    End If
                    If RiskMEOWFwdSpeed >= 40 - RiskMEOWFwdSpeedAdj Then
                        CurrentMEOWFwdSpeed = 40
                    End If
                    If RiskMEOWFwdSpeed >= 50 - RiskMEOWFwdSpeedAdj Then
                        CurrentMEOWFwdSpeed = 50
                    End If

            End Select

            ' This call depends on CurrentMEOWArea and both Current bins having been set above.
            ComputeRPMEOWEffects()

            'NHC Max MEOW category for each county
            For i = 1 To RPCCounties
                If UCase(RPCountyStateAbbrev) = UCase(RPCCountyStateAbbrev(i)) Then
                    If UCase(RPCCountyName(i)) = UCase(RPCounty) Then
                        CountyEdgeCoordsIndexNumber = RPCCountyEdgeCoordsIndex(i)
                        CCountyEdgeMaxMEOWCat = EdgeCoordsArray(CountyEdgeCoordsIndexNumber).MaxMEOWCat
                        Exit For
                    End If
                End If
            Next

            Select Case CCountyEdgeMaxMEOWCat

                ' Categories 3 and above score red, 2 scores yellow, and 1 or 0 score green,
                ' differing only in the result text. A negative value matches no case and leaves
                ' the earlier result unchanged.
                Case Is >= 3
                    LocalResult(RPGroup, RPCriteria) = 1
                    LocalResultAmount(RPGroup, RPCriteria) = " Hurricane force"
                Case 2
                    LocalResult(RPGroup, RPCriteria) = 2
                    LocalResultAmount(RPGroup, RPCriteria) = " 50kt (58 mph)"
                Case 1
                    LocalResult(RPGroup, RPCriteria) = 3
                    LocalResultAmount(RPGroup, RPCriteria) = " 34kt (39 mph)"
                Case 0
                    LocalResult(RPGroup, RPCriteria) = 3
                    LocalResultAmount(RPGroup, RPCriteria) = " Not in MEOW (<34kt)"

            End Select

            CountyMaxMEOWForceDone = True

        Catch ex As Exception
            Dim message As String
            message = "error in risk profile routine CountyMaxMEOWForce"
            MsgBox(message)

        End Try

    End Sub

#End Region


End Module
