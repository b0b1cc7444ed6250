Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module RiskProfile
	
    ''' <summary>
    ''' Decides whether evacuation zones move up one category. One WITHINMPHOFNEXTCAT or
    ''' STATECPAHOURSTOLANDFALL criterion with result 1 or 2 is enough, read from the local or state
    ''' table as RPLocalOrState selects.
    ''' </summary>
    Public Sub EvacZoneUpOneCat()
        Try

            Dim GoUpOneCat As Boolean
            Dim i, j As Short
            Dim SaveRPGroup, SaveRPCriteria As Short

            If RPLocalOrState = "Local" Then
                For i = 1 To NumberLocalGroups
                    For j = 1 To NumLocalCriteria(i)
                        If UCase(LocalCriteriaRoutine(i, j)) = "WITHINMPHOFNEXTCAT" Then
                            ' The routines called below write their answer into the cell
                            ' RPGroup/RPCriteria point at. So the pointers move to the criterion
                            ' being read and are put back afterwards. Without the restore, this
                            ' routine's own answer would land in the wrong cell.
                            SaveRPGroup = RPGroup 'to save group and criteria.  set current to what is being investigated
                            SaveRPCriteria = RPCriteria  'so correct answer is used for the original hours, which is filled in by this routine for the new answer based on the original
                            RPGroup = i
                            RPCriteria = j
                            ' When the Done flag is already True, the routine is not rerun and the
                            ' result stored by its earlier run is read.
                            If WithinMPHOfNextCatDone = False Then
                                WithinMPHOfNextCat()
                            End If
                            If LocalResult(i, j) = 1 Or LocalResult(i, j) = 2 Then GoUpOneCat = True
                            RPGroup = SaveRPGroup 'restore whatever current is now (compiling for county)
                            RPCriteria = SaveRPCriteria
                        End If

                        If UCase(LocalCriteriaRoutine(i, j)) = "STATECPAHOURSTOLANDFALL" Then
                            SaveRPGroup = RPGroup 'to save group and criteria.  set current to what is being investigated
                            SaveRPCriteria = RPCriteria  'so correct answer is used for the original hours, which is filled in by this routine for the new answer based on the original
                            RPGroup = i
                            RPCriteria = j
                            If StateCPAHoursToLandfallDone = False Then
                                StateCPAHoursToLandfall()
                            End If
                            If LocalResult(i, j) = 1 Or LocalResult(i, j) = 2 Then GoUpOneCat = True
                            RPGroup = SaveRPGroup 'restore whatever current is now (compiling for county)
                            RPCriteria = SaveRPCriteria
                        End If
                    Next
                Next
            Else 'State
                For i = 1 To NumberStateGroups
                    For j = 1 To NumStateCriteria(i)
                        If UCase(StateCriteriaRoutine(i, j)) = "WITHINMPHOFNEXTCAT" Then
                            SaveRPGroup = RPGroup 'to save group and criteria.  set current to what is being investigated
                            SaveRPCriteria = RPCriteria  'so correct answer is used for the original hours, which is filled in by this routine for the new answer based on the original
                            RPGroup = i
                            RPCriteria = j
                            If WithinMPHOfNextCatDone = False Then
                                WithinMPHOfNextCat()
                            End If
                            If StateResult(i, j) = 1 Or StateResult(i, j) = 2 Then GoUpOneCat = True
                            RPGroup = SaveRPGroup 'restore whatever current is now (compiling for county)
                            RPCriteria = SaveRPCriteria
                        End If

                        If UCase(StateCriteriaRoutine(i, j)) = "STATECPAHOURSTOLANDFALL" Then
                            SaveRPGroup = RPGroup 'to save group and criteria.  set current to what is being investigated
                            SaveRPCriteria = RPCriteria  'so correct answer is used for the original hours, which is filled in by this routine for the new answer based on the original
                            RPGroup = i
                            RPCriteria = j
                            If StateCPAHoursToLandfallDone = False Then
                                StateCPAHoursToLandfall()
                            End If
                            If StateResult(i, j) = 1 Or StateResult(i, j) = 2 Then GoUpOneCat = True
                            RPGroup = SaveRPGroup 'restore whatever current is now (compiling for county)
                            RPCriteria = SaveRPCriteria
                        End If
                    Next
                Next
            End If


            If GoUpOneCat Then
                RPMaxAdjustedCat = MaxForecastCatThisAdvisory + 1
            Else 'leave same as forecast
                RPMaxAdjustedCat = MaxForecastCatThisAdvisory
            End If
            ' Example: forecast cat 0 with no upgrade still gives 1, and cat 3 with an upgrade
            ' gives 4.
            If RPMaxAdjustedCat < 1 Then RPMaxAdjustedCat = 1 'minimum RPR qualifies as a category 1

            If RPLocalOrState = "Local" Then
                If GoUpOneCat Then
                    ' Result code 1 means move up, 3 means stay.
                    LocalResult(RPGroup, RPCriteria) = 1
                    LocalResultAmount(RPGroup, RPCriteria) = " Yes..Evac Zones Up 1 to   Cat" & Str(MaxForecastCatThisAdvisory + 1)
                    ' Below 64 the forecast is treated as under category 1, so the text names Cat
                    ' 1 or Cat 0 whatever MaxForecastCatThisAdvisory holds.
                    If MaxForecastWindThisAdvisory < 64 Then LocalResultAmount(RPGroup, RPCriteria) = " Yes..Evac Zones Up to Cat 1"
                Else
                    LocalResult(RPGroup, RPCriteria) = 3
                    LocalResultAmount(RPGroup, RPCriteria) = " No..Evac Zones should remain for  Cat" & Str(MaxForecastCatThisAdvisory)
                    If MaxForecastWindThisAdvisory < 64 Then LocalResultAmount(RPGroup, RPCriteria) = " No..Evac Zones should remain for  Cat 0"
                End If
            Else
                If GoUpOneCat Then
                    StateResult(RPGroup, RPCriteria) = 1
                    StateResultAmount(RPGroup, RPCriteria) = " Yes..Evac Zones Up 1 to   Cat" & Str(MaxForecastCatThisAdvisory + 1)
                    If MaxForecastWindThisAdvisory < 64 Then StateResultAmount(RPGroup, RPCriteria) = " Yes..Evac Zones Up to Cat 1"
                Else
                    StateResult(RPGroup, RPCriteria) = 3
                    StateResultAmount(RPGroup, RPCriteria) = " No..Evac Zones should remain for  Cat" & Str(MaxForecastCatThisAdvisory)
                    If MaxForecastWindThisAdvisory < 64 Then StateResultAmount(RPGroup, RPCriteria) = " No..Evac Zones should remain for  Cat 0"
                End If
            End If

            EvacZoneUpOneCatDone = True

        Catch ex As Exception
            ' Each routine here catches all errors, shows a message and returns without setting
            ' its Done flag, so a later caller will run it again.
            MsgBox("error in risk profile routine EvacZoneUpOneCat")
        End Try
    End Sub

    Public Sub CountyGetTouristOccupancy()
        Try
            Dim InxScen, ScenarioIndex As Short
            Dim RPCEvacScenarioOccupancy As Short

            For InxScen = 1 To RPCCounties
                ' InStr tests for a substring, so any abbreviation found anywhere in
                ' StateCriteriaRoutineStatesAllowed passes.
                If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(InxScen))) = 0 Then
                    'state isnt allowed in the scenario
                Else
                    ScenarioIndex = RPCEvacScenarioIndex(InxScen) 'scenario index for the county
                    ' County names also match by substring, and a later match overwrites an
                    ' earlier one. With no match the occupancy stays 0.
                    If InStr(UCase(EvacScenario(ScenarioIndex).CountyName), UCase(RPCounty)) Then
                        RPCEvacScenarioOccupancy = EvacScenario(ScenarioIndex).Occupancy
                    End If
                End If
            Next

            Dim AmountDbl As Single
            AmountDbl = RPCEvacScenarioOccupancy
            GetAmountCategory(AmountDbl)

            ' Only values 1 to 4 write text; any other value leaves LocalResultAmount unchanged.
            ' This routine always writes to the local table.
            Select Case AmountDbl
                Case 1 '0-10% tourist occ
                    LocalResultAmount(RPGroup, RPCriteria) = " Low"
                Case 2 '10-20% tourist occ
                    LocalResultAmount(RPGroup, RPCriteria) = " Medium   "
                Case 3, 4 '20% tourist occ
                    LocalResultAmount(RPGroup, RPCriteria) = " High"
            End Select

            CountyGetTouristOccupancyDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine GetTouristOccupancy")
        End Try
    End Sub

    Public Sub CountyCPATropStormWindHours()
        Try

            Dim ZeroHrs As Boolean
            Dim InsideFlag As Boolean
            Dim TrackLat, TrackLon As Single
            Dim Lat1, Lon1, Lat2 As Single
            Dim BaseHeading As Short
            Dim Heading As Single
            Dim Heading34kt As Single
            Dim LatDiff, LonDiff As Single
            Dim theta As Single
            Dim PDR As Single
            Dim ClosestDistance As Single
            Dim SmallestBoxDistance As Single
            Dim CPATSWindHr As Single
            Dim TSSectorSmallestIndex, TSSector As Short
            Dim EdgeCoordsIndex As Short
            Dim InxEdgec As Short
            Dim InxCounty As Short
            Dim FcstHr As Short
            Dim AmountDbl As Single

            EdgeCoordsIndex = -1 'default
            ' State and county name must match exactly, ignoring case. Without a match the routine
            ' exits before setting its Done flag.
            For InxCounty = 1 To RPCCounties
                If UCase(RPCountyStateAbbrev) = UCase(RPCCountyStateAbbrev(InxCounty)) Then
                    If UCase(RPCCountyName(InxCounty)) = UCase(RPCounty) Then
                        'This is the official current risk profile county index pointer
                        EdgeCoordsIndex = RPCCountyEdgeCoordsIndex(InxCounty)
                        Exit For
                    End If
                End If
            Next InxCounty

            'Since all the counties are going to be done the EdgeCoordsIndex will always get set.
            'I think this should never happen....  But just in case....
            If EdgeCoordsIndex = -1 Then Exit Sub

            CPATSWindHr = 999
            FcstHr = 0

            ' Steps through forecast indexes 0 to 72 inclusive and stops at the first one that
            ' reaches the county.
            Do

                'for every advisory
                ZeroHrs = False
                InsideFlag = False
                TSSectorSmallestIndex = 999
                ClosestDistance = 10000
                SmallestBoxDistance = 10000

                For InxEdgec = 0 To 4

                    TrackLat = EdgeCoordsArray(EdgeCoordsIndex).Lat(InxEdgec)
                    TrackLon = EdgeCoordsArray(EdgeCoordsIndex).Lon(InxEdgec)

                    Lat1 = TrackLat - FcstLat(FcstHr)
                    Lon1 = TrackLon - FcstLon(FcstHr)
                    Lat2 = (TrackLat + FcstLat(FcstHr)) / 2
                    GetLonLatRatio(Lat2)

                    ' Nudging a zero Lon1 to 0.1 avoids division by zero and puts that point in
                    ' the 90 degree half.
                    If Lon1 = 0 Then Lon1 = 0.1 'added to avoid /0 error if edge lon is on forecast center lon
                    If Lon1 < 0 Then BaseHeading = 270 Else BaseHeading = 90 'quads 1,4 90, 2,3 270
                    ' Heading from the forecast centre to the edge point, in degrees. The lines
                    ' below cut it into 10 degree sectors and shift it by 18 with wrap, so the
                    ' index always ends between 1 and 36. Example: Lat1 = 1 and Lon1 = 1 give 135,
                    ' CInt(13.5) = 14, plus 18 = 32.
                    Heading = BaseHeading + System.Math.Atan(Lat1 / Lon1) * 180 / 3.1416F
                    Heading = CInt(Heading / 10)
                    Heading = Heading + 18
                    If Heading > 36 Then Heading = Heading - 36

                    LatDiff = System.Math.Abs(WindEdge34Kt(FcstHr, CInt(Heading)).Lat - FcstLat(FcstHr))
                    LonDiff = System.Math.Abs(WindEdge34Kt(FcstHr, CInt(Heading)).Lon - FcstLon(FcstHr)) * LonToLatRatio
                    If LonDiff = 0 Then LonDiff = 0.0001 'added to avoid / by 0 error

                    theta = System.Math.Atan(LatDiff / LonDiff)
                    Dim CosTheta As Single
                    CosTheta = Math.Cos(theta)
                    'DR Dragging Distance
                    Dim DraggingDistance As Single
                    ' With tan(theta) = LatDiff / LonDiff, LonDiff / cos(theta) is the
                    ' straight-line length sqrt(LatDiff^2 + LonDiff^2). Example: 0.3 and 0.4 give
                    ' 0.5. This is the radius out to the WindEdge34Kt point in that sector.
                    DraggingDistance = LonDiff / CosTheta

                    ' Wind edges under 0.0833 count as no wind field, so PDR < DraggingDistance
                    ' can never be true for that sector.
                    If DraggingDistance < 0.0833 Then DraggingDistance = 0

                    If InxEdgec = 0 Then TSSectorSmallestIndex = Int(Heading)
                    TSSector = Int(Heading)

                    ' Point 0 sets the reference sector. A later point whose sector differs from
                    ' it by 15 to 21 sectors (about 150 to 210 degrees) lies roughly opposite it
                    ' across the forecast centre, and that marks the county as inside.
                    If Math.Abs(TSSectorSmallestIndex - TSSector) >= 15 And Math.Abs(TSSectorSmallestIndex - TSSector) <= 21 Then
                        ZeroHrs = True
                        InsideFlag = True
                        CPATSWindHr = FcstHr
                        SmallestBoxDistance = 0
                        Heading34kt = Heading
                    End If

                    'get perp dist from edge point to forecast
                    LatDiff = Math.Abs(FcstLat(FcstHr) - TrackLat)
                    LonDiff = Math.Abs(FcstLon(FcstHr) - TrackLon) * LonToLatRatio
                    If LonDiff = 0 Then LonDiff = 0.0001
                    theta = Math.Atan(LatDiff / LonDiff)
                    CosTheta = Math.Cos(theta)
                    PDR = LonDiff / CosTheta

                    If PDR < SmallestBoxDistance Then
                        SmallestBoxDistance = PDR
                        Heading34kt = Heading
                    End If

                    Dim CIDR As Single
                    CIDR = PDR - DraggingDistance

                    If CIDR < ClosestDistance Then
                        ClosestDistance = CIDR
                        If ClosestDistance < 0 Then ClosestDistance = 0
                    End If

                    ' The edge point is closer to the centre than the wind edge in its sector. The
                    ' forecast index at which this happens is used directly as the hour count.
                    If PDR < DraggingDistance Then
                        ZeroHrs = True
                        InsideFlag = True
                        CPATSWindHr = FcstHr
                    End If

                Next InxEdgec
                If InsideFlag = True Then Exit Do
                FcstHr = FcstHr + 1

            Loop Until FcstHr > 72

            ' 73 marks no arrival within 72 hours. CountyCPAHoursToDecision tests for values above
            ' 72 against it.
            If CPATSWindHr = 999 Then CPATSWindHr = 73

            ' Stored before GetAmountCategory runs; CountyCPAHoursToDecision reads this value, not
            ' the result text.
            CountyCPATSWindHrs = CPATSWindHr

            GetAmountCategory(CPATSWindHr)

            'for the local/results table
            AmountDbl = CPATSWindHr
            ' A value below 1 matches neither branch, so the text is left as it stands.
            If AmountDbl >= 1 And AmountDbl <= 72 Then
                LocalResultAmount(RPGroup, RPCriteria) = " " & LocalResultAmount(RPGroup, RPCriteria) & " hrs"
            ElseIf AmountDbl > 72 Then
                LocalResultAmount(RPGroup, RPCriteria) = " Not forecast within 72 hrs"
            End If

            CountyCPATropStormWindHoursDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine CountyCPATropStormWindHours")
        End Try
    End Sub

    Public Sub CountyGetClearanceTime()
        Try

            Dim BufferText As String = ""
            Dim CatAdjustedText As String = "" 'extra text at end of results table if user input cat not same as cat used for clrtime
            Dim InxScen As Short
            Dim MaxClearance As Single
            Dim AdjResp, AdjOcc As Short
            Dim MaxZoneXsAffect As Short
            Dim HrsAdded As Boolean
            Dim DataHrs As Single
            Dim MaxClearCatInx, MaxClearCat As Short
            Dim ClrCatSingle As Single
            Dim TempclearanceText As String = ""
            Dim SaveRPGroup, SaveRPCriteria, InxCat, InxCrit As Short

            ' RPMaxAdjustedCat comes from EvacZoneUpOneCat, so these prerequisites must run first.
            ' Each writes its answer into whichever cell RPGroup/RPCriteria currently select, so
            ' each with a criterion of its own runs pointed at that criterion. The pointers then
            ' return to this routine's cell. One with no criterion runs below on this cell, whose
            ' text this routine then replaces.
            SaveRPGroup = RPGroup : SaveRPCriteria = RPCriteria
            For InxCat = 1 To NumberLocalGroups
                For InxCrit = 1 To NumLocalCriteria(InxCat)
                    RPGroup = InxCat : RPCriteria = InxCrit
                    Select Case UCase(LocalCriteriaRoutine(InxCat, InxCrit))
                        Case "WITHINMPHOFNEXTCAT" : If WithinMPHOfNextCatDone = False Then WithinMPHOfNextCat()
                        Case "STATECPAHOURSTOLANDFALL" : If StateCPAHoursToLandfallDone = False Then StateCPAHoursToLandfall()
                        Case "EVACZONEUPONECAT" : If EvacZoneUpOneCatDone = False Then EvacZoneUpOneCat()
                    End Select
                Next
            Next
            RPGroup = SaveRPGroup : RPCriteria = SaveRPCriteria
            If WithinMPHOfNextCatDone = False Then
                WithinMPHOfNextCat()
            End If

            If StateCPAHoursToLandfallDone = False Then
                StateCPAHoursToLandfall()
            End If

            If EvacZoneUpOneCatDone = False Then
                EvacZoneUpOneCat()
            End If

            MaxClearance = 0
            For InxScen = 0 To TotalEvacScenarios - 1
                If EvacScenario(InxScen).StateAbbrev = RPCountyStateAbbrev Then
                    If InStr(UCase(EvacScenario(InxScen).CountyName), UCase(RPCounty)) Then
                        'this is the one
                        MaxZoneXsAffect = RPMaxAdjustedCat - 1 'ajdust for array loc
                        If EvacScenario(InxScen).RPCatChanged Then
                            MaxZoneXsAffect = EvacScenario(InxScen).UserSSCat - 1
                        End If
                        If MaxZoneXsAffect < 0 Then MaxZoneXsAffect = 0

                        ' Response and occupancy are also 1 based codes, shifted to 0 based
                        ' indexes and clamped at 0.
                        AdjResp = EvacScenario(InxScen).Response - 1
                        AdjOcc = EvacScenario(InxScen).Occupancy - 1

                        If AdjResp < 0 Then AdjResp = 0
                        If AdjOcc < 0 Then AdjOcc = 0
                        ' Scenarios whose abbreviation ends in X are skipped and never count
                        ' toward the maximum.
                        If Right(Trim(UCase(EvacScenario(InxScen).ScenarioAbbrev)), 1) = "X" Then
                            'up by 2 scenario, ignore
                        Else

                            If UseEvacBuffer = True Then
                                DataHrs = EvacScenario(InxScen).ClrTime(AdjResp, AdjOcc, MaxZoneXsAffect) + EvacScenario(InxScen).BufferHrs
                            Else
                                DataHrs = EvacScenario(InxScen).ClrTime(AdjResp, AdjOcc, MaxZoneXsAffect)
                            End If

                            ' Strict greater-than keeps the first of equal times. A time of 0 is
                            ' never picked, which leaves MaxClearCat at 0.
                            If DataHrs > MaxClearance Then
                                MaxClearance = DataHrs
                                MaxClearCatInx = InxScen
                                BufferText = ""
                                If UseEvacBuffer = True And EvacScenario(InxScen).BufferHrs > 0 Then BufferText = "(includes" & Str(EvacScenario(InxScen).BufferHrs) & " hrs buffer)"
                                MaxClearCat = MaxZoneXsAffect + 1 'back into scenario indexes from 0 based arrays to 1 based scenarios
                            End If

                        End If
                    End If
                End If
            Next

            ClrCatSingle = MaxClearance

            ' A VA county with no clearance time found gets a fixed 6 hours, flagged so the text
            ' says a standard time was used.
            If RiskStateAbbrev = "VA" And ClrCatSingle = 0 Then
                ClrCatSingle = 6 'VA hard coded clear time
                HrsAdded = True
            End If

            CountyMaxClearanceTimeHrs = ClrCatSingle

            GetAmountCategory(ClrCatSingle)

            ' extra text when the cat used for the clearance time is not the SS cat
            If MaxClearCat = RPMaxAdjustedCat Then
                CatAdjustedText = ""
            Else
                CatAdjustedText = " (Cat adjusted by user)"
            End If

            If MaxClearance > 0 Then TempclearanceText = OccupancyTitle(EvacScenario(MaxClearCatInx).Occupancy) & " Occ. / " & ResponseTitle(EvacScenario(MaxClearCatInx).Response) & " Resp."

            If HrsAdded = True Then
                LocalResultAmount(RPGroup, RPCriteria) = " " & LocalResultAmount(RPGroup, RPCriteria) & " hrs used as standard evac time"
            ElseIf MaxClearance = 0 Then
                LocalResultAmount(RPGroup, RPCriteria) = " No clearance time for county"
            Else
                LocalResultAmount(RPGroup, RPCriteria) = " " & LocalResultAmount(RPGroup, RPCriteria) & " hrs for Cat" & Str(MaxClearCat) & " " & TempclearanceText & " " & CatAdjustedText & " " & BufferText
            End If

            CountyGetClearanceTimeDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine GetCountyClearanceTime")
        End Try
    End Sub

    Public Sub CountyCPAHoursToDecision()
        Try

            Dim CPATSWindHr As Short
            Dim ClrHrs As Single
            Dim CPAHoursToDecision As Single
            Dim InxCat, InxCrit As Short
            Dim SaveRPGroup, SaveRPCriteria As Short
            Dim NewDate As Date
            Dim NewDecisionHour As Short
            Dim CrossedLocation As Boolean
            Dim DecisionText As String = ""
            Dim DecisionHour As String = ""


            ' Each prerequisite runs with RPGroup/RPCriteria pointed at its own criterion, so its
            ' text goes to its own cell. The pointers then return to this routine's cell.
            For InxCat = 1 To NumberLocalGroups
                For InxCrit = 1 To NumLocalCriteria(InxCat)

                    If UCase(LocalCriteriaRoutine(InxCat, InxCrit)) = "COUNTYCPATROPSTORMWINDHOURS" Then
                        SaveRPGroup = RPGroup 'to save group and criteria.  set current to what is being investigated
                        SaveRPCriteria = RPCriteria  'so correct answer is used for the original hours, which is filled in by this routine for the new answer based on the original
                        RPGroup = InxCat
                        RPCriteria = InxCrit
                        If CountyCPATropStormWindHoursDone = False Then
                            CountyCPATropStormWindHours()
                        End If
                        If LocalResult(InxCat, InxCrit) = 1 Or LocalResult(InxCat, InxCrit) = 2 Then CrossedLocation = True
                        RPGroup = SaveRPGroup 'restore whatever current is now (compiling for county)
                        RPCriteria = SaveRPCriteria
                    End If

                Next
            Next

            For InxCat = 1 To NumberLocalGroups
                For InxCrit = 1 To NumLocalCriteria(InxCat)
                    If UCase(LocalCriteriaRoutine(InxCat, InxCrit)) = "COUNTYGETCLEARANCETIME" Then
                        SaveRPGroup = RPGroup 'to save group and criteria.  set current to what is being investigated
                        SaveRPCriteria = RPCriteria  'so correct answer is used for the original hours, which is filled in by this routine for the new answer based on the original
                        RPGroup = InxCat
                        RPCriteria = InxCrit
                        If CountyGetClearanceTimeDone = False Then
                            CountyGetClearanceTime()
                        End If
                        RPGroup = SaveRPGroup 'restore whatever current is now (compiling for county)
                        RPCriteria = SaveRPCriteria
                    End If
                Next
            Next

            CPATSWindHr = CountyCPATSWindHrs
            ClrHrs = CountyMaxClearanceTimeHrs

            ' Example: winds in 30 hrs with 12 hrs clearance leave 18 hrs to decide. 73 keeps the
            ' no-winds case above 72.
            If CPATSWindHr > 72 Then
                CPAHoursToDecision = 73
            Else
                CPAHoursToDecision = CPATSWindHr - ClrHrs
            End If

            GetAmountCategory(CPAHoursToDecision)

            Dim DecHourIndex As Short
            ' Int floors, so 17.6 gives 17 and -2.5 gives -3. The shown time is never later than
            ' the exact decision point.
            DecHourIndex = Int(CPAHoursToDecision)

            'From the original forecast time, add the offset
            GetNewDateFromHrsOffset(FcstHourDateTime(0), DecHourIndex, NewDate)
            DecisionHour = Format(NewDate, "MM/dd/yy")
            ' Hour 0 shows as 12 AM and 12 as noon. Str puts a leading space before positive
            ' numbers.
            NewDecisionHour = Hour(NewDate)

            Select Case NewDecisionHour
                Case 0
                    DecisionText = " 12 AM "
                Case 12
                    DecisionText = " noon "
                Case Is > 12
                    DecisionText = Str(NewDecisionHour - 12) & " PM "
                Case Else
                    DecisionText = Str(NewDecisionHour) & " AM "
            End Select

            DecisionHour = DecisionHour & DecisionText

            'LOCAL RESULTS PORTION
            Select Case CPAHoursToDecision
                Case 1 To 72
                    LocalResultAmount(RPGroup, RPCriteria) = " " & LocalResultAmount(RPGroup, RPCriteria) & " hrs  " & DecisionHour
                ' Zero, negative hours and fractions under 1 all count as past the decision time.
                ' The amount is rounded to one decimal, so -2.46 shows -2.5.
                Case Is < 1
                    LocalResultAmount(RPGroup, RPCriteria) = " PAST DECISION TIME(" & LTrim(Str(Math.Round(CPAHoursToDecision, 1))) & " hrs)"
                Case Is > 72
                    LocalResultAmount(RPGroup, RPCriteria) = " No tropical storm winds forecast"
            End Select

            CountyCPAHoursToDecisionDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine CountyCPAHoursToDecision")
        End Try
    End Sub

    ''' <summary>
    ''' Adds Offset hours to InitialDate, and negative offsets move back. Offset passes through a
    ''' Short, so values outside -32768 to 32767 raise an error, which is caught and leaves NewDate
    ''' as passed in.
    ''' </summary>
    Public Sub GetNewDateFromHrsOffset(ByVal InitialDate As Date, ByVal Offset As Integer, ByRef NewDate As Date)
        Try
            Dim LookUp As Short
            LookUp = Offset
            NewDate = (DateAdd("h", LookUp, InitialDate))
        Catch ex As Exception
            MsgBox("error in risk profile routine GetNewDateFromHrsOffset")
        End Try
    End Sub
End Module
