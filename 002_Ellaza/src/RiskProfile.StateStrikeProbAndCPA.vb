Imports Microsoft.VisualBasic.ControlChars
Imports System.Math
Imports GemBox
Partial Module RiskProfile

#Region "State Profile Routines"
    Sub StateStrikeProbRelative()
        '# Find maximum probability value for criteria for each county
        '#  a. Hourly when less than 3 days (72 hrs)
        '#  b. Every 6 hours from 3 days to 5 days, then every 12 hours
        'This equals exactly NWS 43/39 etc. table
        'Interpolation isn't explicit but probably in NWS table
        'Its not exact but makes more sense to use
        Dim MaxProbCategory As Short
        Dim RPGsave, RPCsave As Short
        Dim HaveAlreadyChecked As Boolean
        Try

            ' Every slot using the absolute routine is run once first, with RPGroup and RPCriteria
            ' switched to that slot so the call sees it as current. They are restored afterwards
            ' for this routine's own result.
            For RPG1 As Short = 1 To NumberStateGroups
                For RPC1 As Short = 1 To NumStateCriteria(RPG1)
                    If UCase(StateCriteriaRoutine(RPG1, RPC1)) = "STATESTRIKEPROBABSOLUTE" Then
                        RPGsave = RPGroup
                        RPCsave = RPCriteria
                        RPGroup = RPG1
                        RPCriteria = RPC1
                        If StateStrikeProbAbsoluteDone = False Then StateStrikeProbAbsolute()
                        RPGroup = RPGsave
                        RPCriteria = RPCsave
                    End If
                Next
            Next

            Dim MaxProbToUse As Short = 0
            Dim Prob(0 To 63) As Integer
            Dim MaxProbPossible, ProbTimeToCPA As Short
            Dim DistToCPA As Short

            '#  a. Find the probability value associated with a time from 0 hours to 5 days
            'BELOW Times are in intervals
            For FDP As Short = 1 To 63
                'True relative says +40 should be based on mph not probab
                If FDP = 1 Then
                    If Advisory1(CurrentStormThisRecord).Probability(FDP) = 101 Then HaveAlreadyChecked = True
                End If
                ' The longitude difference is scaled by LonToLatRatio at the mean latitude so both
                ' legs are in latitude units.
                Dim DeltaLat As Single = Abs(FcstLat(0) - ProbLoc(FDP).Lat)
                Dim MeanLat As Single = (FcstLat(0) + ProbLoc(FDP).Lat) / 2
                GetLonLatRatio(MeanLat)
                Dim DeltaLonConverted As Single = Abs(FcstLon(0) - ProbLoc(FDP).Lon) * LonToLatRatio
                ' A zero longitude leg is nudged so the Atan division never divides by zero.
                If DeltaLonConverted = 0 Then DeltaLonConverted = 0.0001
                Dim AngletoProbLoc As Single
                '#      *  1. Compute distance to landfall from advisory in hours
                AngletoProbLoc = Atan(DeltaLat / DeltaLonConverted)    'angle in radians
                ' Dividing the longitude leg by the cosine of the angle gives the straight line
                ' distance.
                Dim CosAngleToProbLoc As Single = Cos(AngletoProbLoc)
                ' The distance in degrees is turned into minutes, so 2.3 degrees gives 138
                ' minutes.
                Dim MinutesToProbLoc As Short = CShort(DeltaLonConverted / CosAngleToProbLoc * 60)
                '#      *  2. Step through the advisory times until reach CPA
                DistToCPA = 0
                ProbTimeToCPA = 0
                ' Hourly storm speed is added until the running total covers the distance, and
                ' that hour is the time to CPA. If 72 hours never cover it, the time is 72.
                ' StormSpeed must hold hours 1 to 72.
                For Hour As Short = 1 To 72
                    DistToCPA = DistToCPA + StormSpeed(Hour)
                    '#         + Find the forecast number in which the CPA occurs (time to CPA)
                    If DistToCPA >= MinutesToProbLoc Then
                        ProbTimeToCPA = Hour
                        Exit For
                    End If
                Next
                If DistToCPA < MinutesToProbLoc Then ProbTimeToCPA = 72
                '#
                '#      *  6. Save the probability number from the time of the CPA
                Select Case ProbTimeToCPA
                    Case Is <= 0 : MaxProbPossible = 100
                    Case 1 To 12 : MaxProbPossible = CShort(60 + (12 - ProbTimeToCPA) * (10 / 3))
                    Case 13 To 24 : MaxProbPossible = CShort(35 + (24 - ProbTimeToCPA) * (25 / 12))
                    Case 25 To 36 : MaxProbPossible = CShort(20 + (36 - ProbTimeToCPA) * (15 / 12))
                    Case 37 To 48 : MaxProbPossible = CShort(13 + (48 - ProbTimeToCPA) * (7 / 12))
                    Case 49 To 60 : MaxProbPossible = CShort(11 + (60 - ProbTimeToCPA) * (2 / 12))
                    Case Is > 60 : MaxProbPossible = 10
                End Select
                ' The probability is expressed as a percent of that ceiling, so 30 against a
                ' ceiling of 35 gives 86. Values above the ceiling clamp to 100.
                Prob(FDP) = CInt(Advisory1(CurrentStormThisRecord).Probability(FDP) / MaxProbPossible * 100)
                If Prob(FDP) > 100 Then Prob(FDP) = 100
                If Prob(FDP) > MaxProbToUse Then MaxProbToUse = CShort(Prob(FDP))
            Next
            '#
            '#  c. Compute the pct weighted average probability value (fcst) for the county
            '#
            Dim ProbCountyTimeState As Short
            Dim ProbCounty1Time As Short
            Dim ProbCounty2Time As Short
            Dim Pct1, Pct2 As Single
            Dim WorstCatTime1, WorstCat As Short
            Dim WorstCatTime2 As Short
            Dim WeightedTime As Short
            Dim ProbPct As Short
            Dim EqualWeights As Boolean
            ProbCountyTimeState = MaxProbCounty
            ProbCounty1Time = ProbCountyBegin(ProbCountyTimeState)
            ProbCounty2Time = ProbCountyEnd(ProbCountyTimeState)
            Pct1 = 100 - ProbCountyPctWeight(ProbCountyTimeState)
            Pct2 = ProbCountyPctWeight(ProbCountyTimeState)
            ' The time with the larger weight decides the category. Pct1 belongs to the begin time
            ' and Pct2 to the end time.
            If Pct1 >= Pct2 Then WeightedTime = ProbCounty1Time Else WeightedTime = ProbCounty2Time
            If Pct1 = Pct2 Then EqualWeights = True
            For FDP As Short = 1 To 63
                If FDP = ProbCounty1Time Or FDP = ProbCounty2Time Then
                    ' With MaxProbToUse at 0, ProbPct is not recomputed and keeps its earlier
                    ' value, which is 0 on first use and falls in category 4.
                    If MaxProbToUse > 0 Then ProbPct = CShort(Prob(FDP) / MaxProbToUse * 100)
                    'lets try insert translated value from table here
                    Select Case ProbPct
                        Case Is >= 80 : MaxProbCategory = 1
                        Case Is >= 60 : MaxProbCategory = 2
                        Case Is >= 40 : MaxProbCategory = 3
                        Case Is < 40 : MaxProbCategory = 4
                    End Select
                    If FDP = ProbCounty1Time Then WorstCatTime1 = MaxProbCategory
                    If FDP = ProbCounty2Time Then WorstCatTime2 = MaxProbCategory
                End If
            Next
            If EqualWeights Then
                ' With equal weights the larger category number wins, which is the lower band (4
                ' is Low).
                If WorstCatTime1 >= WorstCatTime2 Then MaxProbCategory = WorstCatTime1 Else MaxProbCategory = WorstCatTime2
            Else
                If ProbCounty1Time = WeightedTime Then
                    MaxProbCategory = WorstCatTime1
                Else
                    MaxProbCategory = WorstCatTime2
                End If
            End If
            If WorstCat < MaxProbCategory Then WorstCat = MaxProbCategory
            Select Case CSng(WorstCat)
                Case 1
                    StateResultAmount(RPGroup, RPCriteria) = " Red =Very High"
                    StateResult(RPGroup, RPCriteria) = 1
                Case 2
                    StateResultAmount(RPGroup, RPCriteria) = " Yellow =High"
                    StateResult(RPGroup, RPCriteria) = 2
                Case 3
                    StateResultAmount(RPGroup, RPCriteria) = " Blue =Medium"
                    StateResult(RPGroup, RPCriteria) = 3
                ' Category 0, never set, reads as Low. Low shares result code 3 with Medium.
                Case 4, 0
                    StateResultAmount(RPGroup, RPCriteria) = " White =Low"
                    StateResult(RPGroup, RPCriteria) = 3
            End Select
            StateStrikeProbRelativeDone = True
        Catch ex As Exception
            Dim errstring As String
            errstring = "error in risk profile routine StateStrikeProbRelative"
            MsgBox(errstring)
        End Try
    End Sub

    ''' <summary>
    ''' Compares the highest 64 kt wind probability over allowed state counties between the latest
    ''' advisory of type below 3 and the record just before it.
    ''' </summary>
    Sub StateStrikeProbAbsoluteChange()
        '# Find maximum Prob for Each county maxcountymaxprobat 1,31,61
        '#      'maxcountymaxprobat 1 if  maxcountymaxprobat 1 < maxcountymaxprobat 31 then put maxcountymaxprobat 1=maxcountymaxprobat 31
        '#      'maxcountymaxprobat 1 if  maxcountymaxprobat 1 < maxcountymaxprobat 61 then put maxcountymaxprobat 1=maxcountymaxprobat 61
        '#      'maxcountymaxprobat 31 if  maxcountymaxprobat 31 < maxcountymaxprobat 61 then put maxcountymaxprobat 31=maxcountymaxprobat 61

        Try
            Dim AdvisoryIsRecord, PrevAdvisoryIsRecord, Prob1, Prob2, ProbTime1, ProbTime2 As Short
            Dim AmountLatest, Amount, BeginWeight, EndWeight, ProbLatest, ProbPrev As Single
            AmountLatest = 0
            For SRX As Short = CurrentStormThisRecord To 1 Step -1
                'adv type 1 prob =11 page
                If Advisory1(SRX).AdvyType < 3 Then
                    AdvisoryIsRecord = SRX
                    ' Record 1 is its own predecessor, so the change comes out 0.
                    If SRX > 1 Then
                        PrevAdvisoryIsRecord = SRX - 1
                    Else
                        PrevAdvisoryIsRecord = 1
                    End If
                    Exit For
                End If
            Next
            '#   Step 1.  Find maximum probability for all counties
            For LPC As Short = 1 To ProbCounties
                ' InStr matches the abbreviation anywhere in the allowed list, and a county whose
                ' state is absent is skipped.
                If InStr(StateCriteriaRoutineStatesAllowed, UCase(ProbCountyStateAbbrev(LPC))) = 0 Then Continue For
                ProbTime1 = ProbCountyBegin(LPC)
                ProbTime2 = ProbCountyEnd(LPC)
                ' Begin and end times blend by the county weight. A weight of 25 with 40 and 60
                ' gives 0.75 * 40 + 0.25 * 60 = 45.
                BeginWeight = (100 - ProbCountyPctWeight(LPC)) / 100
                EndWeight = ProbCountyPctWeight(LPC) / 100
                Prob1 = Advisory1(AdvisoryIsRecord).WindProb64kt(ProbTime1)
                Prob2 = Advisory1(AdvisoryIsRecord).WindProb64kt(ProbTime2)
                ProbLatest = CInt((Prob1 * BeginWeight) + (Prob2 * EndWeight))
                If ProbLatest > AmountLatest Then AmountLatest = ProbLatest
            Next
            '   Now only compute for counties with max probability >= VALUE 
            'their pct has to be >= VALUE lets try  if at least 5 pct
            'but also need pct of that county weighted probability
            'could be a county with probability like 93 but only 3 percent so not >5 Pct
            '#   Step 2. Find maximum probability for previous advisory for counties that
            '#    lat 10 and lon 269 are where I grab the values from 1st map record array
            Amount = 0
            For LPC As Short = 1 To ProbCounties
                If InStr(StateCriteriaRoutineStatesAllowed, UCase(ProbCountyStateAbbrev(LPC))) = 0 Then Continue For
                ProbTime1 = ProbCountyBegin(LPC)
                ProbTime2 = ProbCountyEnd(LPC)
                BeginWeight = (100 - ProbCountyPctWeight(LPC)) / 100
                EndWeight = ProbCountyPctWeight(LPC) / 100
                Prob1 = Advisory1(PrevAdvisoryIsRecord).WindProb64kt(ProbTime1)
                Prob2 = Advisory1(PrevAdvisoryIsRecord).WindProb64kt(ProbTime2)
                ProbPrev = CInt((Prob1 * BeginWeight) + (Prob2 * EndWeight))
                If ProbPrev > Amount Then Amount = ProbPrev
            Next
            '#   Step 3. Find maximum % change between the two.  Ouput the change category.
            Dim AmountPctChange As Single = AmountLatest - Amount   'Latest - Prev
            GetDifferenceCategoryState(AmountPctChange)
            ' Str puts a leading space before non-negative numbers, giving for example " Increased
            ' 40% to 55%".
            Select Case AmountPctChange
                Case Is > 0
                    StateResultAmount(RPGroup, RPCriteria) = " Increased" & _
                    Str(CSng(Amount)) & "% to" & Str(CSng(AmountLatest)) & "%"
                Case Is < 0
                    StateResultAmount(RPGroup, RPCriteria) = " Decreased" & _
                      Str(CSng(Amount)) & "% to" & Str(CSng(AmountLatest)) & "%"
                Case 0
                    StateResultAmount(RPGroup, RPCriteria) = " Remained same"
            End Select
            StateStrikeProbAbsoluteChangeDone = True
        Catch ex As Exception
            Dim errstring As String
            errstring = "error in risk profile routine StateStrikeProbAbsoluteChange"
            MsgBox(errstring)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the highest expected wind in mph over every county of the allowed states, across hours
    ''' 0 to 72 and the 34, 50 and 64 kt rings, and names the county that has it.
    ''' </summary>
    Sub StateCPAMaxWindMph()
        'look for worst wind of all counties
        Dim AzimuthAtMin As Single
        Dim WindAtPoint, Quadrant As Short
        Dim MaxCountyName As String = ""
        Try
            Dim CountyMaxWind As Single = 0       'find max max wind for all counties in mph
            Dim EdgeCoordsIndex As Short = -1
            For LPC As Short = 1 To RPCCounties
                If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(LPC))) = 0 Then Continue For
                EdgeCoordsIndex = RPCCountyEdgeCoordsIndex(LPC)
                Dim MaxWind As Short = 0          'find max wind for each county in raw knots
                For FDP As Short = 0 To 72
                    'for each county need to loop to check the lat lon of the edge point
                    Dim XMLatDist, FMLatDist As Single      'fixed moving
                    Dim YMLonDist, FMLonDist As Single
                    Dim GridLat As Single
                    Dim DefLatDist, DefLonDist As Single
                    Dim BaseAzimuth, WithinFlag, FirstAzimuth, FallsWithin As Short
                    Dim Azimuth, DistToCPA, DistFromFcstToEdgeLatLonConv As Single
                    'threshold used because if exactly on circle edge math calc not same as angle
                    Dim Threshold As Short
                    ' Each tighter ring gets a smaller window (8, 5 and 3 degrees) around the
                    ' county's first edge point.
                    For LoopTime As Short = 1 To 3
                        Select Case LoopTime
                            Case 1 : Threshold = 8
                            Case 2 : Threshold = 5
                            Case 3 : Threshold = 3
                        End Select
                        WithinFlag = 0 : FallsWithin = 0 : FirstAzimuth = 999
                        ' Exit For leaves the threshold loop, so a county outside the 8 degree
                        ' window never reaches the 50 or 64 kt rings, and one 6 degrees away is
                        ' tested against the 34 kt ring only.
                        If Abs(EdgeCoordsArray(EdgeCoordsIndex).Lat(1) - FcstLat(FDP)) > Threshold Then Exit For
                        If Abs(EdgeCoordsArray(EdgeCoordsIndex).Lon(1) - FcstLon(FDP)) > Threshold Then Exit For
                        'this value isnt exact but use as an indicator to gage where to start window 
                        Dim MinDistFromEdgeToFcst As Single = 10000
                        'New way that might be better
                        For LPT As Short = 0 To 4
                            XMLatDist = EdgeCoordsArray(EdgeCoordsIndex).Lat(LPT)
                            YMLonDist = EdgeCoordsArray(EdgeCoordsIndex).Lon(LPT)
                            FMLatDist = XMLatDist - FcstLat(FDP)
                            FMLonDist = YMLonDist - FcstLon(FDP)      'Should go negative and positive
                            GridLat = (FcstLat(FDP) + XMLatDist) / 2   'Grid mean
                            GetLonLatRatio(GridLat)
                            If FMLonDist = 0 Then FMLonDist = 0.1
                            If FMLonDist < 0 Then BaseAzimuth = 270 Else BaseAzimuth = 90
                            ' Atan gives -90 to 90 degrees. With the 90 or 270 offset the bearing
                            ' spans 0 to 360, and it is then cut to tens of degrees, turned half a
                            ' circle and wrapped, so the index always lands in 1 to 36. For
                            ' example, offsets of 1 and 1 give 135, then 14 (CInt rounds 13.5 to
                            ' even), then 32.
                            Azimuth = BaseAzimuth + Atan(FMLatDist / FMLonDist) * 180 / 3.1416F
                            Azimuth = CInt(Azimuth / 10)
                            Azimuth = Azimuth + 18
                            If Azimuth > 36 Then Azimuth -= 36
                            'the circle coordinates begin with North Decade 35 and continue clockwise with decade 1 being 
                            'East the window edge lat / lon grid coordinates are established by drawing from the ForecastPosition
                            'through the county edge position grid coordinates.
                            'Exactly 4 lat lon points are determined along the line.  The closest point on the grid to each decade 
                            'is chosen as the edge of the window for that decade.  Each decade edge is represented by a grid coordinate,
                            'having an associated decade number and its appropriate lat / lon grid coordinate.
                            Select Case LoopTime
                                Case 1
                                    DefLatDist = Abs(WindEdge34Kt(FDP, CInt(Azimuth)).Lat - FcstLat(FDP))
                                    DefLonDist = Abs(WindEdge34Kt(FDP, CInt(Azimuth)).Lon - FcstLon(FDP)) * LonToLatRatio
                                Case 2
                                    DefLatDist = Abs(WindEdge50Kt(FDP, CInt(Azimuth)).Lat - FcstLat(FDP))
                                    DefLonDist = Abs(WindEdge50Kt(FDP, CInt(Azimuth)).Lon - FcstLon(FDP)) * LonToLatRatio
                                Case 3
                                    DefLatDist = Abs(WindEdge64Kt(FDP, CInt(Azimuth)).Lat - FcstLat(FDP))
                                    DefLonDist = Abs(WindEdge64Kt(FDP, CInt(Azimuth)).Lon - FcstLon(FDP)) * LonToLatRatio
                            End Select
                            If DefLonDist = 0 Then DefLonDist = 0.0001
                            Dim DefAngle As Single = Atan(DefLatDist / DefLonDist)    'angle in radians
                            Dim CosDefAngle As Single = Cos(DefAngle)
                            DistFromFcstToEdgeLatLonConv = DefLonDist / CosDefAngle   'distance in minutes
                            '#
                            'lets use 5 nmi as the minimum for now 
                            'if county dist < this value use another method.  Probably it might mean distance
                            'west for example not going right through county.  Use shortest distance to county???
                            If DistFromFcstToEdgeLatLonConv < 0.0833 Then Exit For
                            ' Sector indexes 15 to 21 apart put two edge points on roughly
                            ' opposite sides of the center (150 to 210 degrees), so the county
                            ' straddles the forecast position and is counted inside the ring with
                            ' distance 0.
                            If LPT = 0 Then FirstAzimuth = CShort(Int(Azimuth))
                            Dim LocalAzimuth As Short = CShort(Int(Azimuth))
                            If Abs(FirstAzimuth - LocalAzimuth) >= 15 And Abs(FirstAzimuth - LocalAzimuth) <= 21 Then
                                WithinFlag = -1
                                FallsWithin = -1
                                MinDistFromEdgeToFcst = 0
                                AzimuthAtMin = Azimuth
                            End If
                            DefLatDist = Abs(FcstLat(FDP) - XMLatDist)
                            DefLonDist = Abs(FcstLon(FDP) - YMLonDist) * LonToLatRatio
                            If DefLonDist = 0 Then DefLonDist = 0.0001
                            Dim FmAngle As Single = Atan(DefLatDist / DefLonDist)    'angle in radians
                            Dim CosAngle As Single = Cos(FmAngle)
                            DistToCPA = DefLonDist / CosAngle   'distance in minutes
                            ' The nearest edge point and its sector are what WindHereFromAZRAN is
                            ' given.
                            If DistToCPA < MinDistFromEdgeToFcst Then
                                MinDistFromEdgeToFcst = DistToCPA
                                AzimuthAtMin = Azimuth
                            End If
                            ' An edge point nearer the center than the ring radius in its sector
                            ' lies inside that ring.
                            If DistToCPA < DistFromFcstToEdgeLatLonConv Then
                                WithinFlag = -1
                                FallsWithin = -1
                            End If
                        Next    'Edge point counter lpt Loop

                        ' FallsWithin is -1 when set, which VB treats as True.
                        If FallsWithin Then
                            WindHereFromAZRAN(AzimuthAtMin, MinDistFromEdgeToFcst, FDP, WindAtPoint, Quadrant)
                            If WindAtPoint > MaxWind Then MaxWind = WindAtPoint
                        End If
                    Next    'wind threshold loop
                Next    'forecast period as in current hour loop
                ' Converts knots to mph, so 64 kt becomes 73.65 and is stored as 74.
                MaxWind = CShort(MaxWind * 1.1508)
                CountyMaxWindMPH(LPC) = MaxWind
                If MaxWind > CountyMaxWind Then
                    CountyMaxWind = MaxWind
                    MaxCountyName = RPCCountyName(LPC)
                End If
            Next    'for list of counties

            GetAmountCategoryState(CountyMaxWind)
            ' 39 mph is the 34 kt threshold.
            If CountyMaxWind >= 39 Then
                StateResultAmount(RPGroup, RPCriteria) = " " & StateResultAmount(RPGroup, RPCriteria) & " mph in " & MaxCountyName
            Else
                StateResultAmount(RPGroup, RPCriteria) = " Less than 34kt (39mph)"
            End If
            StateCPAMaxWindMphDone = True
        Catch ex As Exception
            Dim errstring As String
            errstring = "error in risk profile routine StateCPAMaxWindMph"
            MsgBox(errstring)
        End Try
    End Sub

    ''' <summary>
    ''' Measures the closest approach to the risk state for the latest advisory and the three before
    ''' it, and rates whether it is getting nearer.
    ''' </summary>
    Sub StateCPARelativeMovement()
        Dim Counter As Short
        Dim DefLatDist, DefLonDist As Single
        Dim WQ(4), RateOfCPAArrival(4) As Single
        Dim PositiveChange As Boolean
        Dim CIF As Short
        Dim ReturnString As String = ""
        Dim DefAngle, CosAngleFromFcstToEdge As Single
        Dim CPADist As Short
        Dim RPGsave, RPCsave As Short
        Dim SaveCurrentStormThisRecord As Short = CurrentStormThisRecord
        Try
            Do
                ' Clearing the done flag forces StateCPAHoursToLandfall to rerun for each
                ' advisory.
                Counter += 1 : StateCPAHoursToLandfallDone = False
                Select Case Counter
                    Case 4, 3, 2
                        ' Passes 2 to 4 step back one record each but stop at record 1, so a short
                        ' history repeats the oldest advisory. CurrentStormThisRecord is shared
                        ' and is put back at the end.
                        If CurrentStormThisRecord > 1 Then CurrentStormThisRecord -= 1
                End Select
                'Counts are in 4 different directions
                'Distance is in minutes
                ComputeHrlyPosits() 'Recompute latest stuff change
                For RPG1 As Short = 1 To NumberStateGroups
                    For RPC1 As Short = 1 To NumStateCriteria(RPG1)
                        If UCase(StateCriteriaRoutine(RPG1, RPC1)) = "STATECPAHOURSTOLANDFALL" Then
                            RPGsave = RPGroup
                            RPCsave = RPCriteria
                            RPGroup = RPG1
                            RPCriteria = RPC1
                            If StateCPAHoursToLandfallDone = False Then StateCPAHoursToLandfall()
                            RPGroup = RPGsave
                            RPCriteria = RPCsave
                        End If
                    Next
                Next
                ' A landfall within 72 hours counts as distance 0.
                If CPAHoursToLandfall < 73 Then
                    WQ(Counter - 1) = 0
                    If Counter >= 4 Then Exit Do Else Continue Do
                Else
                    WQ(Counter - 1) = 10000
                    'changed 11/09 for count of minutes as measure
                    For LPC As Short = 0 To (NumCountiesWithWindsComputed - 1)
                        If State(EdgeCoordsArray(LPC).StateNumber).Abbrev = RiskStateAbbrev Then
                            CIF = LPC
                            For FcstPeriodCount As Short = 0 To 72
                                GetLonLatRatio(FcstLat(FcstPeriodCount))
                                For LoopTime As Short = 0 To 4
                                    DefLatDist = Abs(FcstLat(FcstPeriodCount) - EdgeCoordsArray(CIF).Lat(LoopTime))
                                    DefLonDist = Abs(FcstLon(FcstPeriodCount) - EdgeCoordsArray(CIF).Lon(LoopTime)) * LonToLatRatio
                                    If DefLonDist = 0 Then DefLonDist = 0.0001
                                    DefAngle = Atan(DefLatDist / DefLonDist)    'angle in radians
                                    CosAngleFromFcstToEdge = Cos(DefAngle)
                                    If DefLonDist / CosAngleFromFcstToEdge < WQ(Counter - 1) Then WQ(Counter - 1) = CSng(DefLonDist / CosAngleFromFcstToEdge)
                                Next
                            Next
                        End If
                    Next
                    If Counter < 4 Then Continue Do Else Exit Do
                End If
            Loop

            'top of loop and end of loop
            PositiveChange = True
            Dim TotalTime As Single = 0
            For IX As Short = 3 To 0 Step -1   '#Computes hours rather than miles and speed
                CPADist += 1
                ' Multiplying by 60 gives minutes, shown as n.m. below. Any value over 50 clears
                ' PositiveChange.
                WQ(IX) = WQ(IX) * 60
                TotalTime = TotalTime + WQ(IX)
                RateOfCPAArrival(IX) = TotalTime / CPADist
                If WQ(IX) > 50 Then PositiveChange = False
            Next
            ' Distances that do not shrink from latest to oldest mean the storm is closing in and
            ' give 1. The reverse gives 3 and a mix gives 2. All equal values take this first
            ' branch.
            If WQ(0) <= WQ(1) Then
                If WQ(1) <= WQ(2) Then
                    If WQ(2) <= WQ(3) Then
                        StateResult(RPGroup, RPCriteria) = 1
                        GoTo 200 'SAME
                    End If
                End If
            End If
            If WQ(0) >= WQ(1) Then
                If WQ(1) >= WQ(2) Then
                    If WQ(2) >= WQ(3) Then
                        StateResult(RPGroup, RPCriteria) = 3
                        GoTo 200
                    End If
                End If
            End If
            StateResult(RPGroup, RPCriteria) = 2
200:        If PositiveChange Then StateResult(RPGroup, RPCriteria) = 1
            ' Reads oldest to latest, for example " 120n.m.--> 90--> 60--> 0".
            ReturnString = Str(CInt(WQ(3))) & "n.m.-->" & Str(CInt(WQ(2))) & "-->"
            ReturnString &= Str(CInt(WQ(1))) & "-->" & Str(CInt(WQ(0)))
            StateResultAmount(RPGroup, RPCriteria) = ReturnString
            ' Restoring the record and rebuilding hourly positions last leaves later routines
            ' looking at the latest advisory again.
            CurrentStormThisRecord = SaveCurrentStormThisRecord
            ComputeHrlyPosits() 'Recompute latest stuff change
            StateCPARelativeMovementDone = True
        Catch ex As Exception
            Dim errstring As String
            errstring = "error in risk profile routine StateCPARelativeMovement"
            If CurrentStormThisRecord <> SaveCurrentStormThisRecord Then
                CurrentStormThisRecord = SaveCurrentStormThisRecord
                ComputeHrlyPosits()
            End If
            MsgBox(errstring)
        End Try
    End Sub
#End Region

End Module
