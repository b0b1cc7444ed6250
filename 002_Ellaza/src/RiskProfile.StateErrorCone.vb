' Scores hurricane risk criteria from how close a forecast track's error cone comes to counties
' and how long those counties take to clear. StateInErrorConeHours builds an hourly error radius
' and finds, for each eligible county, the first forecast hour whose radius reaches one of its
' edge points. It stores that hour per county and the earliest hour over all counties.
' StateMaxClearanceTimeInErrorCone runs it first if needed, takes the largest clearance time among
' counties reached within 72 hours, and writes text into the slot chosen by RPGroup and
' RPCriteria. Each routine sets its Done flag only after finishing without an exception.
Option Strict Off
Option Explicit On
Partial Module RiskProfile


    ''' <summary>
    ''' Expects RPGroup and RPCriteria to point at the criterion that receives the clearance text,
    ''' since both are restored after each dependent call and read when the text is built.
    ''' </summary>
    Public Sub StateMaxClearanceTimeInErrorCone()

        Dim i As Short
        Dim InxScen As Short
        Dim MaxClrCat As Short
        Dim Number As Single
        Dim MaxClrHours As Single
        Dim MaxSheltOcc As Short
        Dim SheltOcc As Short
        Dim ClrHrs As Single
        Dim InxCounty As Short
        Dim ServResponse, ServOccupancy As Short
        Dim CatAdjustedByUser As String
        Dim cFoundEvacZoneUpOneCat As Boolean
        Dim MaxCat As Short
        CatAdjustedByUser = ""
        Dim ccrit As Short
        Dim ccritHold As Short, cgrpHold As Short
        Try

            ' Each STATEINERRORCONEHOURS criterion has its cone result computed before clearance
            ' times are read, because the per-county cone hours and StateMinErrorEllipseHours used
            ' below come from it.
            For i = 1 To NumberStateGroups
                For ccrit = 1 To NumStateCriteria(i)
                    If UCase(StateCriteriaRoutine(i, ccrit)) = "STATEINERRORCONEHOURS" Then
                        ' StateInErrorConeHours writes to the slot named by RPGroup and
                        ' RPCriteria, so both point at this criterion during the call and are put
                        ' back afterwards; once it succeeds, its Done flag stops later matches
                        ' from recomputing.
                        cgrpHold = RPGroup
                        ccritHold = RPCriteria
                        RPGroup = i
                        RPCriteria = ccrit
                        If Not StateInErrorConeHoursDone Then StateInErrorConeHours()
                        RPGroup = cgrpHold
                        RPCriteria = ccritHold
                    End If
                Next
            Next i

            ' Local EVACZONEUPONECAT criteria are evaluated the same way, with RPGroup and
            ' RPCriteria swapped around the call.
            For i = 1 To NumberLocalGroups
                For ccrit = 1 To NumLocalCriteria(i)
                    If UCase(LocalCriteriaRoutine(i, ccrit)) = "EVACZONEUPONECAT" Then
                        cgrpHold = RPGroup
                        ccritHold = RPCriteria
                        RPGroup = i
                        RPCriteria = ccrit
                        If Not EvacZoneUpOneCatDone Then EvacZoneUpOneCat()
                        If LocalResult(i, ccrit) = 1 Or LocalResult(i, ccrit) = 2 Then cFoundEvacZoneUpOneCat = True
                        RPGroup = cgrpHold
                        RPCriteria = ccritHold
                    End If
                Next
            Next i

            ' For each scenario the category column is RPMaxAdjustedCat, or the user's category
            ' when the scenario marks it changed, turned from 1-based into a 0-based index and
            ' floored at 0.
            For InxScen = 0 To TotalEvacScenarios - 1
                MaxCat = RPMaxAdjustedCat - 1
                If EvacScenario(InxScen).RPCatChanged Then
                    MaxCat = EvacScenario(InxScen).UserSSCat - 1
                End If
                If MaxCat < 0 Then MaxCat = 0
                For InxCounty = 1 To RPCCounties
                    ' Only counties reached before hour 73, within the 72 hour forecast, count;
                    ' 121 marks a county the cone never reached.
                    If RPCCountyInErrorCone(InxCounty) < 73 Then
                        ' The state abbreviation must occur in StateCriteriaRoutineStatesAllowed,
                        ' and the county name must match the scenario's, ignoring case and
                        ' trailing blanks.
                        If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(InxCounty))) > 0 Then
                            If UCase(RPCCountyName(InxCounty)) = UCase(RTrim(EvacScenario(InxScen).CountyName)) Then
                                ' Response and occupancy are 1-based in the scenario and become
                                ' 0-based ClrTime indexes, floored at 0 so a value of 0 still
                                ' reads the first column.
                                ServResponse = EvacScenario(InxScen).Response - 1
                                ServOccupancy = EvacScenario(InxScen).Occupancy - 1
                                If ServResponse < 0 Then ServResponse = 0
                                If ServOccupancy < 0 Then ServOccupancy = 0
                                ClrHrs = EvacScenario(InxScen).ClrTime(ServResponse, ServOccupancy, MaxCat)
                                ' MaxClrHours starts at 0, so only a positive clearance time sets
                                ' the maximum; if none does, MaxClrCat stays 0 and the text
                                ' reports no clearance time. The stored category is 1-based: index
                                ' 2 gives Cat 3.
                                If ClrHrs > MaxClrHours Then
                                    MaxClrHours = ClrHrs
                                    MaxClrCat = MaxCat + 1
                                    MaxClearanceCounty = RPCCountyName(InxCounty)
                                End If
                                ' CountyMaxClearanceHrs keeps each county's own maximum across
                                ' scenarios, apart from the overall one.
                                If ClrHrs > CountyMaxClearanceHrs(InxCounty) Then
                                    CountyMaxClearanceHrs(InxCounty) = ClrHrs
                                End If
                                ' The raw 1-based occupancy of matched scenarios feeds the tourist
                                ' occupancy score at the end.
                                SheltOcc = EvacScenario(InxScen).Occupancy
                                If SheltOcc > MaxSheltOcc Then MaxSheltOcc = SheltOcc
                                ' A scenario names one county, so the county loop stops at the
                                ' first match.
                                Exit For
                            End If

                        End If
                    End If
                Next InxCounty
            Next InxScen

            Number = MaxClrHours
            ' The suffix appears whenever the reported category differs from RPMaxAdjustedCat, as
            ' when a user-changed scenario held the maximum.
            If MaxClrCat = RPMaxAdjustedCat Then CatAdjustedByUser = "" Else CatAdjustedByUser = " (Cat adjusted by user)"
            If RPLocalOrState = "State" Then
                ' After GetAmountCategoryState runs on the hours, the current criterion's amount
                ' is read back and wrapped with the county name before it and the category after
                ' it.
                GetAmountCategoryState(Number)
                StateResultAmount(RPGroup, RPCriteria) = " " & MaxClearanceCounty & " " & StateResultAmount(RPGroup, RPCriteria) & " hrs for Cat" & Str(MaxClrCat) & " " & CatAdjustedByUser
                ' A StateMinErrorEllipseHours of 121 means no county was reached within 120 hours;
                ' it replaces the text and sets the result to 3. Otherwise a MaxClrCat of 0 means
                ' no positive clearance time was found.
                If StateMinErrorEllipseHours = 121 Then
                    StateResultAmount(RPGroup, RPCriteria) = " No counties in error cone"
                    StateResult(RPGroup, RPCriteria) = 3
                ElseIf MaxClrCat = 0 Then
                    StateResultAmount(RPGroup, RPCriteria) = " No clearance time in error cone"
                End If
            Else
                ' Same text for a local criterion, built with GetAmountCategory and the local
                ' arrays.
                GetAmountCategory(Number)
                LocalResultAmount(RPGroup, RPCriteria) = " " & MaxClearanceCounty & " " & LocalResultAmount(RPGroup, RPCriteria) & " hrs for Cat" & Str(MaxClrCat) & " " & CatAdjustedByUser
                If StateMinErrorEllipseHours = 121 Then
                    LocalResultAmount(RPGroup, RPCriteria) = " No counties in error cone"
                    LocalResult(RPGroup, RPCriteria) = 3
                ElseIf MaxClrCat = 0 Then
                    LocalResultAmount(RPGroup, RPCriteria) = " No clearance time in error cone"
                End If
            End If

            ' The first STATEGETTOURISTOCCUPANCY criterion is scored from the highest occupancy: 1
            ' gives 3, 2 gives 2, 3 gives 1; any other value leaves its result unchanged.
            For i = 1 To NumberStateGroups
                For ccrit = 1 To NumStateCriteria(i)
                    If UCase(StateCriteriaRoutine(i, ccrit)) = "STATEGETTOURISTOCCUPANCY" Then
                        Select Case MaxSheltOcc
                            Case 1
                                StateResult(i, ccrit) = 3
                            Case 2
                                StateResult(i, ccrit) = 2
                            Case 3
                                StateResult(i, ccrit) = 1
                        End Select
                        ' Leaves both loops at once, so later matching criteria are not scored.
                        GoTo TouristOccupancyDone
                    End If
                Next
            Next i

TouristOccupancyDone:
            StateMaxClearanceTimeInErrorConeDone = True

        Catch ex As Exception
            Dim emsg As String
            ' Errors are shown in a message box and swallowed; the Done flag stays False and
            ' anything already written is kept.
            emsg = "error in risk profile routine StateMaxClearanceTimeInErrorCone"
            MsgBox(emsg)
        End Try


    End Sub


    ''' <summary>
    ''' For each county in an allowed state, finds the first forecast hour from 0 to 120 at which
    ''' the error radius around the forecast position reaches any of its five edge points, then
    ''' marks counties touched by the average error plus 34 knot wind region.
    ''' </summary>
    Public Sub StateInErrorConeHours()

        Try
            Dim j, n As Short
            Dim Answer As Short
            Dim DistLat, DistLon As Single
            Dim LatDeg, LonDeg As Single
            Dim VectorAngleDeg As Single
            Dim VectorAngleLoc As Short
            Dim DistLonFcst As Single
            Dim ClosestDist As Single
            Dim ClosestDistMiles As Short
            Dim TempClrHours(73) As Long

            Dim ccntycoords As Short
            Dim rCnty As Short
            Dim jj As Single
            Dim MinErrEllipseToCNTYDist As Single
            Dim ErrorConeNum As Short
            Dim VectorAngle As Single
            Dim c As Single
            Dim we, fi As Single
            Dim aindx, cc As Short
            Dim cd As Single
            Dim VectorLat, VectorLon, cx As Single
            Dim NHCR34KTReg As Region
            Dim boundaryarr As Short

            For n = 0 To 72
                TempFcstLat(n) = FcstLat(n)
                TempFcstLon(n) = FcstLon(n)
            Next

            For j = 0 To 72
                TempClrHours(j) = 36
            Next j
            TempClrHours(73) = 4


            'Get error (in miles)
            For j = 0 To 120
                ' Past the hour the storm stops, every later hour copies the last computed error,
                ' already in degrees, and the loop ends; with StormStoppedThisHour = 50, hours 51
                ' to 120 take hour 50's value.
                If j > StormStoppedThisHour Then
                    For n = j To 120
                        NHCHrlyErrorDeg(n) = NHCHrlyErrorDeg(j - 1)
                    Next
                    Exit For
                End If
                ' Errors are interpolated linearly between basin values, each stage reaching its
                ' value 3 hours early: hour 9 equals BasinErrorMiles12, 21 equals 24, 69 equals
                ' 72, 117 equals 120, and 120 equals BasinErrorMiles120Plus3. Hour 5 is
                ' BasinErrorMiles0 plus 5/9 of the gap to BasinErrorMiles12.
                Select Case j
                    Case 0
                        NHCHrlyErrorDeg(j) = BasinErrorMiles0
                    Case 1 To 9
                        NHCHrlyErrorDeg(j) = BasinErrorMiles0 + (BasinErrorMiles12 - BasinErrorMiles0) / 9 * j
                    Case 10 To 21
                        NHCHrlyErrorDeg(j) = BasinErrorMiles12 + (BasinErrorMiles24 - BasinErrorMiles12) / 12 * (j - 9)
                    Case 22 To 33
                        NHCHrlyErrorDeg(j) = BasinErrorMiles24 + (BasinErrorMiles36 - BasinErrorMiles24) / 12 * (j - 21)
                    Case 34 To 45
                        NHCHrlyErrorDeg(j) = BasinErrorMiles36 + (BasinErrorMiles48 - BasinErrorMiles36) / 12 * (j - 33)
                    Case 46 To 69
                        NHCHrlyErrorDeg(j) = BasinErrorMiles48 + (BasinErrorMiles72 - BasinErrorMiles48) / 24 * (j - 45)
                    Case 70 To 93
                        NHCHrlyErrorDeg(j) = BasinErrorMiles72 + (BasinErrorMiles96 - BasinErrorMiles72) / 24 * (j - 69)
                    Case 94 To 117
                        NHCHrlyErrorDeg(j) = BasinErrorMiles96 + (BasinErrorMiles120 - BasinErrorMiles96) / 24 * (j - 93)
                    Case 118 To 120
                        NHCHrlyErrorDeg(j) = BasinErrorMiles120 + (BasinErrorMiles120Plus3 - BasinErrorMiles120) / 3 * (j - 117)
                End Select
                ' Dividing by 60 turns miles into degrees; the comparison below multiplies by 60
                ' again.
                NHCHrlyErrorDeg(j) = NHCHrlyErrorDeg(j) / 60
            Next j

            ' Answer starts at 121, one past the last hour, and stays there when no county is
            ' reached.
            Answer = 121
            For rCnty = 1 To RPCCounties

                ' Skipped counties, in states not allowed or without edge coordinates, keep
                ' whatever RPCCountyInErrorCone they had.
                If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(rCnty))) = 0 Then GoTo loopback

                aindx = rCnty
                'Assign coordinates for this county
                ccntycoords = RPCCountyEdgeCoordsIndex(rCnty)
                If ccntycoords < 0 Then GoTo loopback

                ErrorConeNum = 121
                For n = 0 To 120
                    MinErrEllipseToCNTYDist = 10000
                    For jj = 0 To 4
                        fi = EdgeCoordsArray(ccntycoords).Lat(jj)
                        we = EdgeCoordsArray(ccntycoords).Lon(jj)
                        DistLat = fi - FcstLat(n)
                        DistLon = we - FcstLon(n)
                        LonDeg = (fi + FcstLat(n)) / 2
                        ' Called with the mean latitude of the edge point and the forecast point;
                        ' LonToLatRatio, read below, scales the longitude gap.
                        GetLonLatRatio(LonDeg)
                        If DistLon = 0 Then DistLon = 0.1
                        If DistLon < 0 Then VectorAngleLoc = 270 Else VectorAngleLoc = 90
                        VectorAngleDeg = VectorAngleLoc + Math.Atan(DistLat / DistLon) * 180 / 3.1415998935699463
                        'change angle to sweep clockwise, beginning with 0 degrees at the top and moving right
                        VectorAngleDeg = CInt(VectorAngleDeg / 10)
                        VectorAngleDeg = VectorAngleDeg + 18
                        If VectorAngleDeg > 36 Then VectorAngleDeg = VectorAngleDeg - 36

                        'Get distance (radius) from pt on ellipse to pt on coastline
                        LatDeg = Math.Abs(FcstLat(n) - fi)
                        DistLonFcst = Math.Abs(FcstLon(n) - we) * LonToLatRatio
                        If DistLonFcst = 0 Then DistLonFcst = 0.0001
                        VectorAngle = Math.Atan(LatDeg / DistLonFcst)
                        Dim ra As Single
                        ra = Math.Cos((VectorAngle))
                        ' Dividing the scaled longitude gap by the angle's cosine gives the
                        ' straight-line distance in degrees: a latitude gap of 3 and scaled
                        ' longitude gap of 4 give cosine 0.8 and distance 5, or 300 miles. The
                        ' 0.0001 floor keeps this defined when longitudes match.
                        ClosestDist = DistLonFcst / ra
                        ' The minimum is reset to 10000 each hour, so the first edge point always
                        ' sets ClosestDistMiles and later points replace it only when nearer; the
                        ' miles are rounded into a Short.
                        If ClosestDist < MinErrEllipseToCNTYDist Then
                            MinErrEllipseToCNTYDist = ClosestDist
                            ClosestDistMiles = ClosestDist * 60
                        End If
                    Next
                    ' The first hour whose error radius in miles exceeds the nearest edge point's
                    ' distance becomes the county's cone hour, ending the hour loop.
                    If ClosestDistMiles < NHCHrlyErrorDeg(n) * 60 Then
                        ErrorConeNum = n
                        GoTo NextCounty
                    End If
                Next n
NextCounty:
                ' Answer keeps the earliest cone hour over all counties, while each county's own
                ' hour is what the clearance routine filters below 73.
                If ErrorConeNum < Answer Then Answer = ErrorConeNum

                RPCCountyInErrorCone(rCnty) = ErrorConeNum

loopback:
            Next rCnty

            ' StateMinErrorEllipseHours keeps the earliest hour; 121 tells
            ' StateMaxClearanceTimeInErrorCone that no county is in the cone.
            c = Answer
            StateMinErrorEllipseHours = c
            GetAmountCategoryState(c)

            'Add text to state results
            If c < 121 Then
                ' Wraps whatever GetAmountCategoryState left in the current criterion's amount;
                ' 121 gets fixed text instead.
                StateResultAmount(RPGroup, RPCriteria) = " In " & StateResultAmount(RPGroup, RPCriteria) & " hr error ellipse"
            Else
                StateResultAmount(RPGroup, RPCriteria) = " Not in 120 hr error cone"
            End If

            'determine archWidth of counties to be highlighted
            DoAvgErrorPlus34Kt = True
            ' DoAvgErrorPlus34Kt is True only during CreateAvgErrRegion, and
            ' AverageErrorPlus34KtRegion is then taken as the region to test.
            CreateAvgErrRegion()
            DoAvgErrorPlus34Kt = False
            VectorLat = FcstLat(0)
            ' Longitudes are negated both for this point and for the edge points below, so the
            ' region test uses one sign convention throughout.
            VectorLon = -FcstLon(0)
            NHCR34KTReg = AverageErrorPlus34KtRegion
            Call GetBoundaryPoints(VectorLat, VectorLon, NHCR34KTReg, boundaryarr)
            For rCnty = 1 To RPCCounties
                If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(rCnty))) = 0 Then GoTo NextCnty
                ccntycoords = RPCCountyEdgeCoordsIndex(rCnty)
                If ccntycoords < 0 Then GoTo NextCnty
                For cc = 0 To 4
                    cx = -EdgeCoordsArray(ccntycoords).Lon(cc)
                    cd = EdgeCoordsArray(ccntycoords).Lat(cc)
                    ' An edge point inside the region sets the flag to False when the county's
                    ' cone hour is below 72 and True otherwise, so True marks counties in the wind
                    ' region but not reached by hour 72; counties with no point inside keep their
                    ' previous flag.
                    If NHCR34KTReg.IsVisible(cx, cd) Then
                        If RPCCountyInErrorCone(rCnty) < 72 Then
                            RPCCountyInErrPlusWinds(rCnty) = False
                        Else
                            RPCCountyInErrPlusWinds(rCnty) = True
                        End If
                    End If
                Next
NextCnty:
            Next

            ' Set only after both passes finish without an exception.
            StateInErrorConeHoursDone = True

        Catch ex As Exception
            Dim emsg As String
            emsg = "error in risk profile routine StateInErrorConeHours"
            MsgBox(emsg)
        End Try

    End Sub



End Module
