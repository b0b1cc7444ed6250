' Builds three risk-profile results for the selected county or state: the hours left before a
' decision must be made, the hour and weekday of that decision, and how the storm's forward speed
' changes before its closest approach. The routines share module-level state: RPGroup and
' RPCriteria pick the row of the result arrays being written, and the *Done flags keep each
' routine from running twice. A routine that needs another's output points RPGroup and RPCriteria
' at that routine's own row, calls it if its flag is still False, then restores them.
' CountyDTPDecisionTimeOfDay therefore depends on CountyDTPHrsToDec, which
' CountyDTPHoursToDecision fills in.
Imports MapSuiteCore
Imports Geodatabase_NTS
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System
Partial Module RiskProfile

    ''' <summary>
    ''' Finds the county's edge point nearest forecast position 0 and its direction bin. It then
    ''' finds the first forecast hour at which the storm's summed hourly speed plus that hour's
    ''' Fcst34Kt value reaches the distance. It subtracts the clearance time and writes a labelled
    ''' result into the current RPGroup/RPCriteria row.
    ''' </summary>
    Public Sub CountyDTPHoursToDecision()

        Try

            Dim xx As String = ""
            Dim s As String = ""
            Dim x As Short = -1

            Dim i As Short
            ' Matches on both state abbreviation and county name, ignoring case, and takes the
            ' first match in the 1-based county list.
            For i = 1 To RPCCounties
                If UCase(RPCCountyStateAbbrev(i)) = UCase(RPCountyStateAbbrev) Then
                    If UCase(RPCCountyName(i)) = UCase(RPCounty) Then
                        x = RPCCountyEdgeCoordsIndex(i)
                        Exit For
                    End If
                End If
            Next
            ' With no matching county the routine leaves before any result is written, and
            ' CountyDTPHoursToDecisionDone stays False.
            If x = -1 Then Exit Sub

            Dim distcirc As Single
            Dim distcirchrs As Short
            ' The 10000 start ensures the first edge point checked always becomes the current
            ' nearest.
            Dim mindistcircclr As Single = 10000
            Dim ang As Single
            Dim baseang As Short
            Dim angidx As Short
            Dim lat3 As Single
            Dim lon3 As Single
            Dim minlat As Single
            Dim minlon As Single

            ' calculate how long is the gradiant center-forecast point
            ' compare to each edgecoords. 
            Dim k As Short
            ' Checks the five stored edge points and keeps only the one nearest forecast position
            ' 0.
            For k = 0 To 4
                lat3 = EdgeCoordsArray(x).Lat(k)
                lon3 = EdgeCoordsArray(x).Lon(k)
                Dim delLat2 As Single = lat3 - FcstLat(0)
                Dim delLon2 As Single = lon3 - FcstLon(0)
                Dim rat As Single = (lat3 + FcstLat(0)) / 2
                ' Called with the mean latitude of the two points before LonToLatRatio is used to
                ' scale the longitude difference below.
                Call GetLonLatRatio(rat)
                ' Prevents a divide-by-zero in the Atan below; the sign still picks the 90 or 270
                ' base.
                If delLon2 = 0 Then delLon2 = 0.1
                If delLon2 < 0 Then
                    baseang = 270
                Else
                    baseang = 90
                End If
                ' if delLat2=0 then ang is either 90 or 270( -180..180) 
                ' if delLon 2 <0 ang is 270( -180..180) 
                ang = baseang + System.Math.Atan(delLat2 / delLon2) * 180 / PI
                ang = CInt(ang / 10)
                ang += 18
                ' The rounded bin runs 0..36, and the shift plus wrap maps it into 1..36 for
                ' indexing Fcst34Kt.
                If ang > 36 Then ang -= 36
                Dim DeltaHt As Single = Math.Abs(FcstLat(0) - lat3)
                Dim DeltaWid As Single = (Math.Abs(FcstLon(0) - lon3) * LonToLatRatio)
                If DeltaWid = 0 Then DeltaWid = 0.0001
                Dim angle As Single = Math.Atan(DeltaHt / DeltaWid)
                Dim cosangle As Single = Cos(angle)
                ' DeltaWid / cos(atan(DeltaHt / DeltaWid)) is the straight-line length. For
                ' example, DeltaHt 0.3 and DeltaWid 0.4 give 0.4 / 0.8 = 0.5, and times 60 that is
                ' 30.
                distcirc = DeltaWid / cosangle
                ' A strict less-than keeps the earlier point on ties, so distcirchrs and angidx
                ' always come from the same nearest point.
                If distcirc < mindistcircclr Then
                    mindistcircclr = distcirc
                    minlat = EdgeCoordsArray(x).Lat(k)
                    minlon = EdgeCoordsArray(x).Lon(k)
                    distcirchrs = CInt(distcirc * 60) ' OK here we have distance in hours.Of course,need to
                    ' need to be divided by 60 to see in minutes/for instance 218 minutes,or 3 hours 38 minutes
                    ' real speed will be determined inside the circle but
                    '  from the center of the circle to closest point of CNTY
                    angidx = CInt(ang)
                End If
            Next

            Dim delhrs As Short = 0
            Dim totalhrs As Short = 0
            Dim hrstodec As Short = -1
            Dim kthr As Short
            ' Hour 0 is checked on its own. If the Fcst34Kt value already reaches the nearest
            ' edge, the decision hour is 0 and the loop is skipped.
            kthr = Fcst34Kt(0, angidx)
            If kthr >= distcirchrs Then
                hrstodec = 0
                GoTo Jump
            End If
            Dim j As Short
            ' The loop exits at the first hour whose cumulative speed plus that hour's radius
            ' covers the distance. If no hour up to 72 does, hrstodec keeps its default of -1.
            For j = 1 To 72
                delhrs = delhrs + StormSpeed(j)
                kthr = Fcst34Kt(j, angidx)
                totalhrs = delhrs + kthr

                If totalhrs >= distcirchrs Then
                    hrstodec = j
                    GoTo Jump
                End If
            Next
Jump:


            Dim MaxClear As Single = CountyMaxClearanceTimeHrs
            Dim realdtp As Single

            ' A -1 is reported as 73, which lands in the "greater than 72" branches. Otherwise, for
            ' example, arrival at hour 40 with 12.5 hrs clearance gives 27.5.
            If hrstodec = -1 Then realdtp = 73 Else realdtp = hrstodec - MaxClear

            ' Int rounds down, so 27.5 becomes 27 and -2.5 becomes -3; CountyDTPDecisionTimeOfDay
            ' reads this shared value.
            CountyDTPHrsToDec = Int(realdtp)

            Dim t As Short = Int(realdtp)
            Dim fcstdatetime As New Date
            ' Turns the whole-hour offset from the first forecast time into a calendar date and
            ' time for the label.
            Call GetNewDateFromHrsOffset(FcstHourDateTime(0), t, fcstdatetime)
            xx = Format(fcstdatetime, "MM/dd/yy")
            j = Hour(fcstdatetime)
            ' Builds a 12-hour label, for example hour 0 gives " 12 AM ", hour 12 gives " noon ",
            ' and hour 15 gives " 3 PM " because Str adds a leading space.
            Select Case j

                Case 0
                    s = " 12 AM "
                Case 12
                    s = " noon "
                Case Is > 12
                    s = Str(j - 12) & " PM "
                Case Else
                    s = Str(j) & " AM "

            End Select
            xx = xx & s

            Dim Realtime As Single
            ' The 73 marker is left as is so it still lands in the "Greater than 72" case; other
            ' values are shifted by RPRealTimeDiff.
            If realdtp > 72 Then
                Realtime = realdtp
            Else
                Realtime = (realdtp - RPRealTimeDiff)
            End If
            Call GetAmountCategory(Realtime)

            Select Case Realtime

                ' Values from 1 through 72 hours keep whatever text LocalResultAmount holds after
                ' GetAmountCategory and add the hours and date label.
                Case 1 To 72

                    LocalResultAmount(RPGroup, RPCriteria) = " " & LocalResultAmount(RPGroup, RPCriteria) & " hrs  " & xx

                Case Is < 1
                    ' The hours shown come from realdtp, which is before the RPRealTimeDiff shift,
                    ' rounded to one decimal.
                    LocalResultAmount(RPGroup, RPCriteria) = " PAST DECISION TIME(" & LTrim(Str(Math.Round(realdtp, 1))) & " hrs)"

                Case Is > 72
                    LocalResultAmount(RPGroup, RPCriteria) = " Greater than 72 hrs"

            End Select

            ' Set only when the routine reaches its end; the early exit and the error path leave
            ' the flag False.
            CountyDTPHoursToDecisionDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine CountyDirectHitHoursToDecision")
        End Try

    End Sub

    ''' <summary>
    ''' Turns the decision hour into a priority value in LocalResult and a text label made of the
    ''' hour and weekday. It makes sure CountyDTPHoursToDecision has run first.
    ''' </summary>
    Public Sub CountyDTPDecisionTimeOfDay()

        Try

            '   BECAUSE THIS DOES NOT USE CLEARANCE ROUTINE IT IS THE SAME AS THE ACTUAL DTP DTO

            Dim DecTOD As String = ""
            Dim DecDay As String = ""
            Dim milstime As Short
            Dim k As Short
            Dim h As Short
            Dim n As Short
            Dim dtd As Short
            Dim SaveRpGroup As Short
            Dim SaveRPCriteria As Short


            ' Each row whose routine is COUNTYDTPHOURSTODECISION is made current so that routine
            ' writes into its own row. The caller's row is restored afterwards.
            For k = 1 To NumberLocalGroups
                For h = 1 To NumLocalCriteria(k)
                    If UCase(LocalCriteriaRoutine(k, h)) = "COUNTYDTPHOURSTODECISION" Then
                        SaveRpGroup = RPGroup
                        SaveRPCriteria = RPCriteria
                        RPGroup = k
                        RPCriteria = h
                        'are we ready to do the work?
                        If Not CountyDTPHoursToDecisionDone Then
                            Call CountyDTPHoursToDecision()
                        End If
                        RPGroup = SaveRpGroup
                        RPCriteria = SaveRPCriteria
                    End If
                Next
            Next
            ' A value of 73 means no decision hour was found within 72 hours.
            dtd = CountyDTPHrsToDec

            If dtd > 72 Then
                LocalResult(RPGroup, RPCriteria) = 3 ' within coming shift
                LocalResultAmount(RPGroup, RPCriteria) = "Not within 72 hrs"
                GoTo Badexit
            End If

            ' A non-negative offset indexes the hourly forecast times directly; a negative one is
            ' counted back from the first forecast time.
            If dtd >= 0 Then
                n = Hour(FcstHourDateTime(dtd))
                h = Weekday(FcstHourDateTime(dtd), FirstDayOfWeek.Sunday)


            Else
                Dim dt As Date
                dt = DateAdd("h", dtd, FcstHourDateTime(0))
                n = Hour(dt)
                h = Weekday(dt, FirstDayOfWeek.Sunday)
            End If

            ' Hours 23 and 0–6 give 1. Hours 9–16 give 1 on Monday through Friday and 3 on
            ' weekends. Hours 17–22 give 2, and hours 7–8 give 3.
            If n > 22 Or n < 7 Then
                LocalResult(RPGroup, RPCriteria) = 1 ' within coming shift
            ElseIf n > 8 And n < 17 Then

                ' With Sunday as the first day, Weekday returns 2 through 6 for Monday to Friday.
                If h > 1 And h < 7 Then
                    LocalResult(RPGroup, RPCriteria) = 1 ' Do first,

                Else
                    LocalResult(RPGroup, RPCriteria) = 3
                End If
            ElseIf n > 15 And n < 24 Then
                LocalResult(RPGroup, RPCriteria) = 2 ' Do second,


            ElseIf n > 5 And n < 10 Then
                LocalResult(RPGroup, RPCriteria) = 3 ' during coming night

            Else
                LocalResult(RPGroup, RPCriteria) = 3 ' within coming shift
            End If

            ' Converts the 24-hour value to a 12-hour value; 15 becomes 3, which is shown as " 3
            ' PM".
            If n > 12 Then
                milstime = n - 12
            Else
                milstime = n
            End If

            Select Case n

                Case 1 To 11
                    DecTOD = Str(milstime) & " AM"
                Case 13 To 23
                    DecTOD = Str(milstime) & " PM"
                Case 0
                    DecTOD = "12 AM"

                Case 24
                    DecTOD = "12 Mid"
                Case 12
                    DecTOD = "Noon"

            End Select

            ' Here h holds the weekday, 1 for Sunday through 7 for Saturday, and no longer the
            ' loop counter.
            Select Case h

                Case 1

                    DecDay = "Sun"

                Case 2

                    DecDay = "Mon"

                Case 3

                    DecDay = "Tue"

                Case 4

                    DecDay = "Wed"

                Case 5

                    DecDay = "Thu"

                Case 6

                    DecDay = "Fri"

                Case 7

                    DecDay = "Sat"

            End Select

            ' For example, hour 15 on a Wednesday gives " 3 PM Wed".
            LocalResultAmount(RPGroup, RPCriteria) = DecTOD & " " & DecDay

Badexit:

            ' The flag is also set on the "Not within 72 hrs" path because the jump lands just
            ' above this line.
            CountyDTPDecisionTimeOfDayDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine CountyDTPDecisionTimeOfDay")
        End Try

    End Sub


    ''' <summary>
    ''' Compares the storm's average speed up to the closest-approach hour with its speed at hour 1.
    ''' It writes the difference into either the local or the state result row, depending on
    ''' RPLocalOrState.
    ''' </summary>
    Public Sub StormFwdSpeedChange()
        Try

            Dim fwdspeedbefore As Short = 0
            Dim kthr As Short
            Dim t As Short
            Dim k As Short
            Dim h As Short
            Dim SaveRpGroup As Short
            Dim SaveRPCriteria As Short
            ' Local mode gets the hour from the county routine and state mode gets it from the
            ' state landfall routine, with the same row save and restore as above.
            If RPLocalOrState = "Local" Then
                For k = 1 To NumberLocalGroups
                    For h = 1 To NumLocalCriteria(k)
                        If UCase(LocalCriteriaRoutine(k, h)) = "COUNTYCPARELATIVEMOVEMENT" Then
                            SaveRpGroup = RPGroup
                            SaveRPCriteria = RPCriteria
                            RPGroup = k
                            RPCriteria = h
                            If Not CountyCPARelativeMovementDone Then
                                Call CountyCPARelativeMovement()
                            End If
                            RPGroup = SaveRpGroup
                            RPCriteria = SaveRPCriteria
                        End If
                    Next
                Next
                kthr = CountyCPAHour
            Else
                For k = 1 To NumberStateGroups
                    For h = 1 To NumStateCriteria(k)
                        If UCase(StateCriteriaRoutine(k, h)) = "STATECPAHOURSTOLANDFALL" Then
                            SaveRpGroup = RPGroup
                            SaveRPCriteria = RPCriteria
                            RPGroup = k
                            RPCriteria = h
                            If Not StateCPAHoursToLandfallDone Then
                                Call StateCPAHoursToLandfall()
                            End If
                            RPGroup = SaveRpGroup
                            RPCriteria = SaveRPCriteria
                        End If
                    Next
                Next
                kthr = CPAHoursToLandfall
            End If

            ' The hour is clamped to 1..72 so the average divides by at least 1 and stays within
            ' the hourly speed data.
            If kthr < 1 Then kthr = 1
            If kthr > 72 Then kthr = 72

            For t = 1 To kthr
                fwdspeedbefore = fwdspeedbefore + StormSpeed(t)
            Next

            ' Each average is rounded before it is scaled by 1.1508 and again when stored as
            ' Short. For example, speeds summing to 150 over 10 hours give 15, then 17.262, then
            ' 17.
            Dim AvgFwdSpeedBefore As Short = CInt(fwdspeedbefore / kthr) * 1.1508
            Dim AvgCurrentSpeed As Short = CInt(StormSpeed(1)) * 1.1508

            ' A positive value means the average before closest approach is higher than the hour-1
            ' speed. For example, 17 - 14 gives " Increase 3 to average 17 mph before CPA".
            Dim TotalChange As Single = AvgFwdSpeedBefore - AvgCurrentSpeed

            If RPLocalOrState = "Local" Then
                Call GetDifferenceCategory(TotalChange)

                Select Case TotalChange

                    Case Is > 0
                        LocalResultAmount(RPGroup, RPCriteria) = " Increase" & Str(TotalChange) _
                        & " to average" & Str(AvgFwdSpeedBefore) & " mph before CPA"
                    Case Is < 0
                        LocalResultAmount(RPGroup, RPCriteria) = " Decrease" & Str(TotalChange) _
                        & " to average" & Str(AvgFwdSpeedBefore) & " mph before CPA"
                    Case Is = 0
                        LocalResultAmount(RPGroup, RPCriteria) = " Remain generally same before CPA"

                End Select
            Else
                Call GetDifferenceCategoryState(TotalChange)

                Select Case TotalChange

                    Case Is > 0
                        StateResultAmount(RPGroup, RPCriteria) = " Increase" & Str(TotalChange) _
                        & " to average" & Str(AvgFwdSpeedBefore) & " mph before CPA"
                    Case Is < 0
                        StateResultAmount(RPGroup, RPCriteria) = " Decrease" & Str(TotalChange) _
                        & " to average" & Str(AvgFwdSpeedBefore) & " mph before CPA"
                    Case Is = 0
                        StateResultAmount(RPGroup, RPCriteria) = " Remain generally same before CPA"
                End Select
            End If

            ' Set only after a result row is written; an exception shows the message box and
            ' leaves the flag False.
            StormFwdSpeedChangeDone = True


        Catch ex As Exception
            MsgBox("error in risk profile routine StormFwdSpeedChange")
        End Try

    End Sub


End Module
