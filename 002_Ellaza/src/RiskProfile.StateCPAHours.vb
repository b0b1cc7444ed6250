' Computes two state-level storm risk figures from per-county data. The first is the earliest
' forecast hour at which any county in the allowed states falls inside the 34-kt wind field. The
' second is the least time left before an evacuation decision is due. StateCPATropStormWindHours
' fills CountyCPAWindHours by testing each county's edge points against the forecast 34-kt radii,
' hour by hour. StateCPAHoursToDecision reads those hours with CountyMaxClearanceHrs and the
' evacuation scenario clearance tables to build decision and arrival times in RPCountyStats. Both
' routines write their text into the StateResultAmount slot at RPGroup/RPCriteria and set a Done
' flag, and the decision routine first runs the routines it depends on when their flags are unset.
Partial Module RiskProfile
    ''' <summary>
    ''' For each eligible county, scans forecast hours 0 to 72 upward and stops at the first hour
    ''' where an edge point lies within the 34-kt radius for its direction from the storm center. A
    ''' county with no such hour keeps 73, and the state result is the smallest hour found, along
    ''' with its county name.
    ''' </summary>
    Public Sub StateCPATropStormWindHours()

        'routine only calculates 34 kt windes
        Dim wlon, shlon As Single
        Dim wlat, shlat As Single
        Dim slat, slon, avglat As Single
        Dim movebin As Single
        Dim ldistx As Single
        Dim hrstoldist As Single
        Dim tdist, segmin As Single
        Dim fcstcomp As Single
        Dim mintrackdist As Single
        Dim fcstdiff As Single
        Dim fcsthr As Short
        Dim azimuth As Short
        Dim r1bin, r2bin As Short
        Dim mm As Short
        Dim zerohrs As Short
        Dim insideflag As Short
        Dim ii As Short
        Dim p As Short
        Dim minhours As Single
        Dim shcity As String = ""
        Dim cpatswindhrs As Single
        Dim shbin As Single
        Dim errStr As String

        'need to calcualte wind speed before able to do rest of risk profile
        'threatend county may not be exposed to wind if in path of storm but lots over water

        If StateCPAMaxWindMphDone = False Then
            Call StateCPAMaxWindMph()
        End If

        Try
            ' This sentinel sits above any real hour, so the first eligible county always sets
            ' minhours (even to 73) and names shcity.
            minhours = 10000
            For ii = 1 To RPCCounties
                p = RPCCountyEdgeCoordsIndex(ii)
                ' Every county starts at 73, including those skipped below, and later code reads
                ' 73 as no tropical storm wind within 72 hours.
                CountyCPAWindHours(ii) = 73

                ' InStr returns 0 when the uppercased state abbreviation does not occur in the
                ' allowed-states string.
                If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(ii))) = 0 Then
                    GoTo NextCounty
                End If

                'no need to assign wind hours if not at risk
                If CountyMaxWindMPH(ii) < 39 Then
                    GoTo NextCounty
                End If

                cpatswindhrs = 73
                For fcsthr = 0 To 72

                    'find closest edge point
                    zerohrs = 0
                    insideflag = 0
                    r1bin = 999
                    fcstcomp = 10000
                    mintrackdist = 10000

                    ' Five edge points per county, indexes 0 to 4, are each tested against the
                    ' wind field.
                    For mm = 0 To 4
                        wlat = EdgeCoordsArray(p).Lat(mm)
                        wlon = EdgeCoordsArray(p).Lon(mm)

                        'get azimuth of storm movement
                        slat = wlat - FcstLat(fcsthr)
                        slon = wlon - FcstLon(fcsthr)
                        avglat = (wlat + FcstLat(fcsthr)) / 2
                        Call GetLonLatRatio(avglat)
                        ' A zero longitude offset would divide by zero in the arctangent below, so
                        ' it is nudged to 0.1.
                        If slon = 0 Then
                            slon = 0.1
                        End If
                        If slon < 0 Then
                            azimuth = 270
                        Else : azimuth = 90
                        End If
                        'cordinates are flipped up and down for some reason
                        movebin = azimuth + System.Math.Atan(slat / slon) * 180 / 3.1416F
                        ' CInt rounds to the nearest integer with ties to even, so 94 degrees
                        ' gives bin 9 and 95 gives 10.
                        movebin = CInt(movebin / 10)
                        movebin = movebin + 18 'all bands are flipped up down also
                        If movebin > 36 Then
                            movebin -= 36
                        End If

                        'get 34 kt wind radius at this point
                        shlat = Math.Abs(WindEdge34Kt(fcsthr, movebin).Lat - FcstLat(fcsthr))
                        ' The longitude offset is scaled by LonToLatRatio, so both offsets are
                        ' compared in like units.
                        shlon = Math.Abs(WindEdge34Kt(fcsthr, movebin).Lon - FcstLon(fcsthr)) * LonToLatRatio
                        If shlon = 0 Then
                            shlon = 0.0001
                        End If

                        ' shlon divided by cos(atan(shlat/shlon)) equals the hypotenuse of the two
                        ' offsets. For example, shlat 3 and shlon 4 give a cosine of 0.8 and a
                        ' radius of 5.
                        tdist = System.Math.Atan(shlat / shlon)
                        segmin = System.Math.Cos(tdist)
                        fcstdiff = shlon / segmin

                        ' Radii below 0.0833 are zeroed, so no edge point can fall inside such a
                        ' wind field.
                        If fcstdiff < 0.0833 Then
                            fcstdiff = 0
                        End If
                        ' r1bin keeps the bin of the first edge point and is compared with each
                        ' later point's bin.
                        If mm = 0 Then
                            r1bin = Int(movebin)
                        End If
                        r2bin = Int(movebin)
                        ' When the first and current edge points fall about half a circle of bins
                        ' apart (15 to 21 bins), the center lies between them. The county is then
                        ' taken as inside the wind field from this hour, and the hour search ends
                        ' after this hour.
                        If Math.Abs(r1bin - r2bin) >= 15 And Math.Abs(r1bin - r2bin) <= 21 Then
                            zerohrs = -1
                            insideflag = -1
                            cpatswindhrs = fcsthr
                            CountyCPAWindHours(ii) = fcsthr
                            mintrackdist = 0
                            shbin = movebin
                        End If

                        'get distance from this point to forecast track
                        shlat = System.Math.Abs(FcstLat(fcsthr) - wlat)
                        shlon = System.Math.Abs(FcstLon(fcsthr) - wlon) * LonToLatRatio
                        If shlon = 0 Then
                            shlon = 0.0001
                        End If
                        tdist = System.Math.Atan(shlat / shlon)
                        segmin = System.Math.Cos(tdist)
                        hrstoldist = shlon / segmin
                        If hrstoldist < mintrackdist Then
                            mintrackdist = hrstoldist
                            shbin = movebin
                        End If

                        'look for min diff to edge
                        ldistx = hrstoldist - fcstdiff
                        If ldistx < fcstcomp Then
                            fcstcomp = ldistx
                            If fcstcomp < 0 Then
                                fcstcomp = 0
                            End If
                        End If

                        ' When the edge point is closer to the center than the 34-kt radius in its
                        ' direction, the county is inside at this hour. This is its earliest such
                        ' hour, because hours rise and the scan stops after this one. For example,
                        ' distance 1.2 and radius 1.5 at hour 18 store 18.
                        If hrstoldist < fcstdiff Then
                            zerohrs = -1
                            insideflag = -1
                            cpatswindhrs = fcsthr
                            CountyCPAWindHours(ii) = fcsthr
                        End If

                    Next mm
'finished with angles and edge points
                    If cpatswindhrs < minhours Then
                        minhours = cpatswindhrs
                        shcity = RPCCountyName(ii)
                    End If

                    If insideflag = -1 Then
                        Exit For
                    End If
                Next fcsthr
                'finished with fcsthours for a given county
NextCounty:
            Next ii
            ' StateCPATSWindHrs keeps the raw minimum before clamping and real-time adjustment,
            ' and it stays 10000 when no county passes both filters.
            cpatswindhrs = minhours
            StateCPATSWindHrs = cpatswindhrs
            If cpatswindhrs > 72 Then
                cpatswindhrs = 73
            End If
            ' Only real arrival hours are shifted by RPRealTimeDiff, so 73 remains the no-wind
            ' marker.
            If cpatswindhrs < 73 Then
                cpatswindhrs = cpatswindhrs - RPRealTimeDiff
            End If
            Call GetAmountCategoryState(cpatswindhrs)
            ' The flag is set only when no exception occurs, so a failed run is retried on the
            ' next call.
            StateCPATropStormWindHoursDone = True
            If cpatswindhrs < 73 Then
                ' Wraps the text already held in the StateResultAmount slot for the current group
                ' and criterion, adding the county name.
                StateResultAmount(RPGroup, RPCriteria) = " " + StateResultAmount(RPGroup, RPCriteria) + " hrs in " + shcity
            Else
                StateResultAmount(RPGroup, RPCriteria) = " No tropical storm winds in 72 hrs"
            End If

        Catch ex As Exception
            ' Errors are shown in a message box and not rethrown, so callers carry on.
            errStr = "error in risk profile routine StateCPATropStormWindHours"
            MsgBox(errStr)
        End Try

    End Sub
    ''' <summary>
    ''' For each county in the error cone, computes the hours left before evacuation must start:
    ''' wind arrival hour minus clearance hours. It records per-scenario decision and arrival times
    ''' and reports the smallest value with its county.
    ''' </summary>
    Public Sub StateCPAHoursToDecision()

        Dim minutes As Single
        Dim i, j As Short
        Dim cityname As String = ""
        Dim countyname As String = ""
        Dim decisionhr As Single
        Dim decisionamt As Single
        Dim todechrs As Single
        Dim dectimestring, wtstring As String
        Dim evachrs As Single
        Dim hr1, hr2, cpathour As Short
        Dim fcstdt, oldcdt As DateTime
        Dim evactydiff As Single
        Dim tableindex As Short
        Dim bmax, bmin As Single
        Dim HWRF_Index As Short
        Dim errStr As String
        Dim ss As Single
        Dim q As Single
        Dim mpc As Single
        Dim k As Single
        Dim i1, i2 As Short
        Dim RPcriokay As Boolean

        Try
            'get 72 hr total hours
            For i = 1 To NumberStateGroups
                For j = 1 To NumStateCriteria(i)
                    ' A criterion is found by its routine name. RPGroup/RPCriteria are saved in
                    ' bmax/bmin and pointed at it, so the called routine writes into its own
                    ' result slot, and then they are restored. The routine is not called here if
                    ' no criterion has that name.
                    If UCase(StateCriteriaRoutine(i, j)) = "STATECPATROPSTORMWINDHOURS" Then
                        bmax = RPGroup
                        bmin = RPCriteria
                        RPGroup = i
                        RPCriteria = j
                        If StateCPATropStormWindHoursDone = False Then
                            Call StateCPATropStormWindHours()
                        End If
                        RPGroup = bmax
                        RPCriteria = bmin
                    End If
                Next j
            Next i
            For i = 1 To NumberStateGroups
                For j = 1 To NumStateCriteria(i)
                    ' Follows the same save, point and restore pattern for the clearance-time
                    ' criterion.
                    If UCase(StateCriteriaRoutine(i, j)) = "STATEMAXCLEARANCETIMEINERRORCONE" Then
                        bmax = RPGroup
                        bmin = RPCriteria
                        RPGroup = i
                        RPCriteria = j
                        If StateMaxClearanceTimeInErrorConeDone = False Then
                            Call StateMaxClearanceTimeInErrorCone()
                        End If
                        RPGroup = bmax
                        RPCriteria = bmin
                    End If
                Next j
            Next i

            ' 73 means no decision, and only counties with a smaller value replace it.
            decisionhr = 73
            For j = 1 To RPCCounties
                'do only for counties under evac threat and not bump into threat in 72 hr error cone
                If RPCCountyInErrorCone(j) < 73 Then
                    cpathour = CountyCPAWindHours(j)
                    ' minutes holds clearance hours, which are subtracted from the wind arrival
                    ' hour below.
                    minutes = CountyMaxClearanceHrs(j)
                    If RPDecisionTimePanelActive = False Then 'need for reruns after threat status may change due to new advisory
                        'calculate time to decision for all evac scenarios
                        For q = 0 To TotalEvacScenarios - 1
                            'find departure time that corresponds to category selected for state
                            cpathour = CountyCPAWindHours(j)
                            ' The one-based category becomes a zero-based index for ClrTime. A
                            ' scenario whose category the user changed uses its own category
                            ' instead, and the index is clamped at 0.
                            mpc = RPMaxAdjustedCat - 1 '4 index
                            If EvacScenario(q).RPCatChanged Then
                                mpc = EvacScenario(q).UserSSCat - 1
                            End If
                            If mpc < 0 Then
                                mpc = 0
                            End If

                            If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(j))) > 0 Then
                                If RPCCountyInErrorCone(j) < 73 Or RPCCountyInErrPlusWinds(j) = True Then
                                    ' A scenario matches a county by case-insensitive name, with
                                    ' the scenario name right-trimmed.
                                    If UCase(RPCCountyName(j)) = UCase(RTrim(EvacScenario(q).CountyName)) Then
                                        'save hrs to evac threat
                                        If InStr(StateCriteriaRoutineStatesAllowed, UCase(Trim(EvacScenario(q).StateAbbrev))) > 0 Then
                                            RPcriokay = True
                                        Else
                                            RPcriokay = False
                                        End If
                                        If RPcriokay Then

                                            countyname = RPCCountyName(j)
                                            tableindex = q
                                            ' k starts at 0 on each call, so RPCountyStats fills
                                            ' from index 1, one row per matching county and
                                            ' scenario pair.
                                            k = k + 1
                                            RPCountyStats(k).CountyName = countyname
                                            RPCountyStats(k).RPIndex = j
                                            RPCountyStats(k).EvacType = EvacScenario(q).ScenarioAbbrev
                                            ' Response and Occupancy are one-based and become
                                            ' zero-based indexes into ClrTime, clamped at 0.
                                            hr2 = EvacScenario(q).Response - 1
                                            hr1 = EvacScenario(q).Occupancy - 1
                                            If hr2 < 0 Then hr2 = 0
                                            If hr1 < 0 Then hr1 = 0
                                            evachrs = EvacScenario(q).ClrTime(hr2, hr1, mpc)
                                            RPCountyStats(k).EvacHrs = evachrs
                                            'hrs to arrival
                                            If cpathour > 72 Then
                                                RPCountyStats(k).CPA34KtArrive = "None forecast"
                                                RPCountyStats(k).CPADecisionTime = "N/A"
                                            Else
                                                evactydiff = cpathour - evachrs
                                                ' Assigning the Single to a Short rounds to the
                                                ' nearest hour with ties to even. For example,
                                                ' arrival 30 and clearance 18.5 give 11.5, stored as
                                                ' 12. A negative result puts the decision before
                                                ' FcstHourDateTime(0).
                                                i1 = evactydiff

                                                GetNewDateFromHrsOffset(FcstHourDateTime(0), i1, fcstdt)
                                                dectimestring = Format(fcstdt, "MM/dd/yy")
                                                i2 = Hour(fcstdt)
                                                ' Str puts a space before positive numbers, which
                                                ' LTrim removes, and Right pads to two digits, so
                                                ' hour 7 becomes "07". The first character of
                                                ' FcstHourSuffix(1) follows.
                                                dectimestring = dectimestring + " " + Right("00" + LTrim(Str(i2)), 2) + Left(FcstHourSuffix(1), 1)

                                                'save results to temp array
                                                RPCountyStats(k).CPADecisionTime = dectimestring

                                                'find date/time of cpa
                                                evactydiff = cpathour
                                                i1 = evactydiff
                                                GetNewDateFromHrsOffset(FcstHourDateTime(0), i1, fcstdt)
                                                dectimestring = Format(fcstdt, "MM/dd/yy")
                                                i2 = Hour(fcstdt)
                                                dectimestring = dectimestring + " " + Right("00" + LTrim(Str(i2)), 2) + Left(FcstHourSuffix(1), 1)
                                                'save results to temp array
                                                RPCountyStats(k).CPA34KtArrive = dectimestring

                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next q
                    End If
                    ' Counties with no tropical storm wind in 72 hours get 73, so they never
                    ' become the minimum.
                    If cpathour > 72 Then
                        decisionamt = 73
                    Else
                        ' For example, wind at hour 30 with 12 clearance hours gives 18 hours to
                        ' decision.
                        decisionamt = cpathour - minutes
                    End If
                    'save min hrs to decision for all counties
                    If decisionamt < decisionhr Then
                        decisionhr = decisionamt
                        cityname = RPCCountyName(j)
                    End If
                End If
            Next j
            todechrs = decisionhr
            StateCPAHrsToDec = todechrs
            ' Int floors, so 18.7 gives 18 and -2.5 gives -3. The date below uses this floored raw
            ' offset, not the real-time-adjusted value.
            minutes = Int(todechrs)
            If todechrs < 73 Then
                todechrs = todechrs - RPRealTimeDiff
            End If
            GetAmountCategoryState(todechrs)
            Call GetNewDateFromHrsOffset(FcstHourDateTime(0), minutes, oldcdt)
            dectimestring = Format(oldcdt, "MM/dd/yy")
            HWRF_Index = Hour(oldcdt)
            ' The hour becomes a 12-hour label: 0 gives " 12 AM ", 12 gives " noon ", 15 gives "
            ' 3" plus " PM ", and 9 gives " 9 AM ".
            Select Case HWRF_Index
                Case 0
                    wtstring = " 12 AM "
                Case 12
                    wtstring = " noon "
                Case Is > 12
                    wtstring = Str(HWRF_Index - 12) + " PM "
                Case Else
                    wtstring = Str(HWRF_Index) + " AM "
            End Select
            dectimestring = dectimestring + wtstring
            ss = todechrs
            ' Values from 1 to 72 report hours, county and date. Values below 1 report a past
            ' decision time rounded to one decision place, and values above 72 report none, which
            ' covers 73 when no county qualified.
            If ss >= 1 And ss <= 72 Then
                StateResultAmount(RPGroup, RPCriteria) = " " + StateResultAmount(RPGroup, RPCriteria) + " hrs " + cityname + " " + dectimestring
            Else
                If ss < 1 Then
                    StateResultAmount(RPGroup, RPCriteria) = " PAST DECISION TIME(" + LTrim(Str(Math.Round(todechrs, 1))) + " hrs) " + cityname
                ElseIf ss > 72 Then
                    StateResultAmount(RPGroup, RPCriteria) = " None in 72 hr error cone"
                End If
            End If
            StateCPAHoursToDecisionDone = True

        Catch ex As Exception
            errStr = "error in risk profile routine CountyCPAHoursToDecision"
            MsgBox(errStr)
        End Try

    End Sub


End Module
