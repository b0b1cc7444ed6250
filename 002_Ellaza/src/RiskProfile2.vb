Partial Module RiskProfile2

    Private EndHere As Boolean
    Private TitleFont As Font
    Private textfont As Font
    Private textfontbold As Font
    Private smalltextfont As Font
    Private smalltextfontbold As Font
    Dim RiskGraphic As New PictureBox
    Dim AdvySuf As String = ""
    Dim WkDay As String = ""
    Dim CurrentDateTimeStr As String = ""
    Dim Mo As Short
    Dim Da As Short
    Dim Yr As Short
    Dim Hr As Short
    Dim WkDy As Short
    Dim p As Short
    Dim B As Short

    Dim TextLocX As Single
    Dim TextLocY As Single
    Dim UprLeftX As Single
    Dim UprLeftY As Single
    Dim LwrRightX As Single
    Dim LwrRightY As Single
    Dim PlotUprLeftX As Single
    Dim PlotUprLeftY As Single
    Dim PlotLwrRightX As Single
    Dim PlotLwrRightY As Single
    Dim LeftMargin As Single
    Dim TopMargin As Single
    Dim RightMargin As Single
    Dim BottomMargin As Single
    Dim DisplayWidth As Single
    Dim DisplayHeight As Single
    Dim PlotHeight As Single
    Dim PlotWidth As Single
    Dim DontPrint As Boolean
    Dim CILocationX As Single
    Dim CILocationY As Single
    Dim PixPerUnitX As Single
    Dim PixPerUnitY As Single
    Dim UnitsPerPixelX As Single
    Dim UnitsPerPixelY As Single
    Dim BoxTop As Short
    Dim BoxLeft As Short

    Dim BoxRight As Short
    Dim BoxBottom As Short
    Dim ThisResult As Short

    Dim NumberXLoc As Single
    Dim CriteriaXLoc As Single
    Dim ConditionsXLoc As Single
    Dim ResultAmountLocX As Single
    Dim ResultAmountLocY As Single
    Dim ResultBoxTop As Single
    Dim ResultBoxBottom As Single
    Dim MidX As Single
    Dim MidY As Single

    Dim blackpen As New Pen(Color.Black, 1)
    Dim bluepen As New Pen(Color.Blue, 1)
    Dim redpen As New Pen(Color.Red, 1)
    Dim greypen As New Pen(Color.LightGray, 1)


    Dim YLines As Short
    Dim MaxLinesThisCell As Short
    Dim PreviousSpace As Short
    Dim RPBold As Boolean
    Dim RPColored As Boolean
    Dim ProfileType As String = ""
    Dim ThisText As String = ""
    Dim ThisAmount As String = ""
    Dim c As String = ""
    Dim Tx As String = ""
    Dim SCA As String = ""
    Dim StringSize As New SizeF
    Dim thisfont As Font
    Dim BoxLength As Single
    Dim StartLoc As Single
    Dim Rpx As Single
    Dim IndicatorBoxesWidth As Single
    Dim IndicatorBoxWidth As Single
    Dim BoxBot As Single
    Dim BoxLocX1 As Single
    Dim BoxLocX2 As Single
    Dim BoxLocY1 As Single
    Dim BoxLocY2 As Single
    Dim NumIndicators As Short
    Dim y As Short
    Dim g As Short
    Dim n As Short
    Dim Tweak As Short
    Dim TotalInc As Short
    Dim EarliestAdvyShown As Short
    Dim LatestAdvyShown As Short
    Dim numadvys As Short
    Dim numdone As Short
    Dim TotalRed As Short
    Dim TotalYellow As Short
    Dim TotalGreen As Short
    Dim TotalCritical As Short
    Dim TotalOfConcern As Short
    Dim BoxColor As Short
    Dim IndicatorBoxTop As Single
    Dim IndicatorBoxBottom As Single
    Dim IndicatorRightEdge As Single
    Dim IndicatorBoxHeight As Single

    Dim GroupWid As Single
    Dim ThisLength As Single
    Dim RiskSummaryAdvyNumLoc As Single

    Dim RiskProfCritResultBoxLoc As Single
    Dim RiskProfOfConcernResultBoxLoc As Single

    Dim GroupWidth(5) As Single
    Dim RiskSummaryCriteriaLoc(5) As Single
    Dim RiskSummaryCritName(5) As String
    Dim VertLines(12) As Single


    Public Sub StateCloseToOneWaySetup()

        '**************************************************************************
        'Time until the one-way setup decision point.
        ' Results amount format "xx hrs to OneWay Decision at mm/dd/yy hh PM"
        ' or "xx hrs past OneWay Decision time at mm/dd/yy hh PM";
        ' more than 72 hours returns " greater than 72 hours to OneWay Decision".
        '**************************************************************************
        Dim DTGThisAdvy As Date
        Dim xx2 As Single
        Dim xxx2 As Single
        Dim z2 As Short
        Dim t As Single
        Dim r As Short
        Dim s As Short
        Dim SaveRPGroup2 As Short
        Dim SaveRPCriteria2 As Short
        Dim NewTime As String = ""
        Dim NewDate As String = ""
        Dim NewHr As String = ""

        Try

            For r = 1 To NumberStateGroups

                For s = 1 To NumStateCriteria(r)

                    If UCase(StateCriteriaRoutine(r, s)) = "STATEHRSDAYLIGHTAFTERONEWAYSETUP" Then
                        SaveRPGroup2 = RPGroup
                        SaveRPCriteria2 = RPCriteria
                        RPGroup = r
                        RPCriteria = s

                        ' If sorting for RiskSummary or manually running this one compute it now for use later
                        If StateHrsDaylightAfterOneWaySetupDone = False Then
                            ' This sets OneWaySetupHoursToDecision, which is read below. RPGroup
                            ' and RPCriteria point at the daylight criterion during the call so
                            ' its result lands in its own slot. They are restored before this
                            ' routine writes its own result.
                            StateHrsDaylightAfterOneWaySetup()
                        End If

                        'get time partway's result
                        RPGroup = SaveRPGroup2
                        RPCriteria = SaveRPCriteria2
                    End If
                Next
            Next


            t = OneWaySetupHoursToDecision

            ' Values of 73 and over mean beyond the window and are not shifted. Inside the window
            ' the age of a live advisory is subtracted, so 30 hours on a 4-hour-old advisory
            ' becomes 26.
            If t < 73 Then t = t - RPRealTimeDiff
            ' The category is taken from the magnitude, so hours past the decision rank the same
            ' as hours before it.
            xxx2 = Math.Abs(t)
            GetAmountCategoryState(xxx2)

            ' The date uses the unadjusted offset from forecast hour 0, so the decision clock time
            ' does not move with advisory age.
            GetNewDateFromHrsOffset(FcstHourDateTime(0), OneWaySetupHoursToDecision, DTGThisAdvy)

            NewDate = Format(DTGThisAdvy, "MM/dd/yy")

            z2 = Hour(DTGThisAdvy)
            ' Hour 0 prints " 12 AM ", 12 prints " noon " and 15 prints " 3 PM ". Str adds a
            ' leading space for positive numbers.
            Select Case z2
                Case 0
                    NewHr = " 12 AM "
                Case 12
                    NewHr = " noon "
                Case Is > 12
                    NewHr = Str(z2 - 12) & " PM "
                Case Else
                    NewHr = Str(z2) & " AM "
            End Select

            NewTime = NewDate & NewHr
            NewTime = " at " & NewTime

            xx2 = t

            ' A negative value means the decision time has already passed at the adjusted current
            ' time.
            If xx2 < 0 Then  'if advy after setup time
                StateResultAmount(RPGroup, RPCriteria) = Str(Math.Abs(t)) & " hrs past OneWay Decision time " & NewTime
            ElseIf xx2 >= 1 And xx2 <= 72 Then  'if between 1 and 72 hrs before decision time
                StateResultAmount(RPGroup, RPCriteria) = Str(t) & " hrs to OneWay Decision " & NewTime
            ElseIf xx2 > 72 Then  'if more than 72 hrs before decision time
                StateResultAmount(RPGroup, RPCriteria) = " greater than 72 hours to OneWay Decision"
            End If

            StateCloseToOneWaySetupDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine StateCloseToOneWaySetup")
        End Try

    End Sub
    Public Sub StateHrsDaylightAfterOneWaySetup()
        'Amount of daylight available after hurricane force time-mission set up needed?
        'based on computed time of tropical storm winds, less setup hours + 12, to get daylight diff
        'name of criteria - Weather Change and Time Avail for Preparations
        Dim xx As Short
        Dim xxx As Single
        Dim y As Short
        Dim SaveRPGroup As Short
        Dim SaveRPCriteria As Short
        Dim t As Short
        Dim k As Short
        Dim u As Short
        Dim v As Short
        Dim w2 As Short
        Dim r As Short
        Dim s As Short
        Try

            For r = 1 To NumberStateGroups

                For s = 1 To NumStateCriteria(r)


                    If UCase(StateCriteriaRoutine(r, s)) = "STATECPATROPSTORMWINDHOURS" Then
                        SaveRPGroup = RPGroup
                        SaveRPCriteria = RPCriteria
                        RPGroup = r
                        RPCriteria = s

                        ' If sorting for RiskSummary or manually running this one compute it now for use later
                        If StateCPATropStormWindHoursDone = False Then
                            StateCPATropStormWindHours()
                        End If

                        'get time partway's result
                        RPGroup = SaveRPGroup
                        RPCriteria = SaveRPCriteria
                    End If

                Next
            Next

            ' StateCPATSWindHrs is filled by StateCPATropStormWindHours, which the loop above runs
            ' if it has not run yet. Group and criteria are saved and restored around it for the
            ' same reason as in the other one-way routines.
            v = StateCPATSWindHrs
            t = 0
            w2 = 0
            u = OneWaySetupHrsNeeded + 12

            If v > 72 Then

            Else

                ' FcstHourDateTime is indexed by forecast hour, so k is the clock hour when
                ' tropical-storm winds arrive. This branch only runs for v of 72 or less.
                k = Hour(FcstHourDateTime(v))
                '** 6pm = 18
                Select Case k
                    Case 18 To 21
                        xx = u
                    Case 22, 23
                        xx = u + (k - 21)
                    Case 0 To 17
                        xx = u + 3 + k

                End Select

            End If

            ' When v is over 72, xx stays 0 and the decision time equals v.
            ' StateCloseToOneWaySetup then sees 73 or more and reports "greater than 72 hours"
            ' with no real-time adjustment.
            OneWaySetupHoursToDecision = v - xx

            ' Daylight after setup is 12 plus the decision hours, kept within 0 to 15. A decision
            ' 20 hours out still reads 15.
            y = 12 + OneWaySetupHoursToDecision
            If y < 0 Then y = 0
            If y > 15 Then y = 15
            xxx = y

            GetAmountCategoryState(xxx)

            StateResultAmount(RPGroup, RPCriteria) = Str(y) & " daylight hours after Setup"

            ' These run after the amount text is built, so they replace it. They force result 3
            ' when winds arrive no later than setup completes.
            If v <= OneWaySetupHrsNeeded Then
                StateResult(RPGroup, RPCriteria) = 3
                If StateCPATSWindHrs = OneWaySetupHrsNeeded Then
                    StateResultAmount(RPGroup, RPCriteria) = " No time left after Setup"
                ElseIf StateCPATSWindHrs < OneWaySetupHrsNeeded Then
                    StateResultAmount(RPGroup, RPCriteria) = " not enough time for Setup"
                End If
            End If

            ' This check comes last, so the beyond-72-hours case overrides both the daylight text
            ' and the setup checks above.
            If v > 72 Then
                StateResult(RPGroup, RPCriteria) = 3
                StateResultAmount(RPGroup, RPCriteria) = " Not computed..more than 72 hrs to 34kt"
            End If


            StateHrsDaylightAfterOneWaySetupDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine StateHrsDaylightAfterOneWaySetup")
        End Try

    End Sub

    Public Sub StateHrsLeftForOneWayOption()

        '**************************************************************************
        'Time remaining for DALMELIA jet one-way option (ending at 72 hours).
        ' amount format "xx hrs left till TS Winds at mm/dd/yy hh PM"
        '
        ' This variable can read "72 hrs or more left"
        '
        '**************************************************************************
        Dim k As Single
        Dim z As Short
        Dim NewDate As String = ""
        Dim NewHr As String = ""
        Dim MaxHrsLeft As Single
        Dim SaveRPGroup As Short
        Dim SaveRPCriteria As Short
        Dim r As Short
        Dim s As Short
        Dim NewTime As String = ""
        Dim MaxDateTime As Date

        Try

            For r = 1 To NumberStateGroups

                For s = 1 To NumStateCriteria(r)

                    If UCase(StateCriteriaRoutine(r, s)) = "STATECPATROPSTORMWINDHOURS" Then
                        SaveRPGroup = RPGroup
                        SaveRPCriteria = RPCriteria
                        RPGroup = r
                        RPCriteria = s

                        ' If sorting for RiskSummary or manually running this one compute it now for use later
                        If StateCPATropStormWindHoursDone = False Then
                            StateCPATropStormWindHours()
                        End If

                        'get time partway's result
                        RPGroup = SaveRPGroup
                        RPCriteria = SaveRPCriteria
                    End If

                Next
            Next


            MaxHrsLeft = StateCPATSWindHrs

            ' capped at 73 hours, one more than the 72-hour range
            If MaxHrsLeft > 73 Then MaxHrsLeft = 73

            ' The date uses the uncapped hours, so it shows the real arrival time even when the
            ' count reads 72 or more.
            GetNewDateFromHrsOffset(FcstHourDateTime(0), StateCPATSWindHrs, MaxDateTime)
            NewDate = Format(MaxDateTime, "MM/dd/yy")
            z = Hour(MaxDateTime)


            Select Case z
                Case 0
                    NewHr = " 12 AM "
                Case 12
                    NewHr = " noon "
                Case Is > 12
                    NewHr = Str(z - 12) & " PM "
                Case Else
                    NewHr = Str(z) & " AM "

            End Select

            NewTime = NewDate & NewHr
            NewTime = "TS Winds at " & NewTime


            ' Only counts inside the window are reduced by the live advisory age. For example, 40
            ' hours on a 3-hour-old advisory reads " 37 hrs left".
            If MaxHrsLeft < 73 Then

                k = MaxHrsLeft - RPRealTimeDiff
            Else
                k = 73


            End If

            ' The category uses the hours before the age correction, so advisory age changes the
            ' text but not the category.
            GetAmountCategoryState(MaxHrsLeft)

            Select Case k
                Case Is < 1 'normally down to decision...Full Day Early maybe less

                    StateResultAmount(RPGroup, RPCriteria) = NewTime & " - No hours available"

                Case 1 To 72 'if between 1 and 72 hrs before decision time
                    StateResultAmount(RPGroup, RPCriteria) = Str(k) & " hrs left till " & NewTime
                Case Is > 72  ' greater than 72 hrs
                    StateResultAmount(RPGroup, RPCriteria) = " 72 hrs or more left"

            End Select


            StateHrsLeftForOneWayOptionDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine StateHoursLeftForOneWayOption")
        End Try

    End Sub

    Public Sub StateGetTouristOccupancy()

        'Highest tourist occupancy among the counties in the error cone
        Dim f As Short
        Dim Occ As Short
        Dim TouristOccup As Short
        Dim ThisCounty As String = ""
        Dim CountyNum As Short
        Dim x As Single
        Dim y As Single
        Try
            For f = 1 To RPCCounties

                ' InStr is a substring test, so the county is admitted if its abbreviation appears
                ' anywhere in the allowed-states string.
                If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(f))) <> 0 Then

                    CountyNum = RPCEvacScenarioIndex(f)
                    ' Occupancy is read before the cone test, so every admitted county needs a
                    ' valid scenario index even when it is outside the cone.
                    Occ = EvacScenario(CountyNum).Occupancy

                    If RPCCountyInErrorCone(f) < 73 Then 'is county in error cone?
                        ' The search starts from 0 with a strict comparison, so zero occupancy
                        ' never counts and ties keep the first county found.
                        If Occ > TouristOccup Then
                            TouristOccup = Occ
                            ThisCounty = RPCCountyName(f)
                        End If
                    End If
                End If

            Next

            x = TouristOccup
            GetAmountCategoryState(x)
            ' y is read after the call, so the labels below rely on GetAmountCategoryState leaving
            ' a category from 0 to 4 in x.
            y = x
            'Low, medium and high not in base code, we do it here . . .

            If y = 0 Then StateResultAmount(RPGroup, RPCriteria) = " N/A (no counties in error cone)"
            If y = 1 Then StateResultAmount(RPGroup, RPCriteria) = " Low"
            If y = 2 Then StateResultAmount(RPGroup, RPCriteria) = " Medium "
            If y = 3 Or y = 4 Then StateResultAmount(RPGroup, RPCriteria) = " High"

            StateGetTouristOccupancyDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine StateGetTouristOccupancy")
        End Try

    End Sub

    Public Sub FigureIfLiveOrOld()
        '************************************************************************************************************
        'Should be run first.  Computes difference in time between current computer time (Now) and advisory time
        '  for current Active storm.  If between 1 and 6 hours, it is a "live" storm.  Otherwise it is treated
        ' as an archive and the "difference in time" variable is set to 0.
        '************************************************************************************************************

        Dim CurrentActiveStormIndex As Short
        Dim AdvyDTG As Date
        Dim TestValue As Long
        Dim IsStandardDate As Boolean
        Dim CurrDTG As Date
        Dim AdvyZ As Short
        Dim CurrentTime As Date
        Dim UtcOffset As Short
        Try

            CurrentActiveStormIndex = CurrentStormThisRecord

            ' Seems like it would be easier to se this to current archived storm, or compute from advy time and Now time.

            ' If user runs this for two different storms with same name, and they are in different years, this big program
            '    won't know for some operations which advisory file to use.  This variable, ActiveStormYear, just keeps the name
            '    of the year from whatever advy file were read in and processed last.
            ActiveStormYear = LTrim(Str(Advisory1(1).AdvyYear))
            ' GetUtcOffset is given a summer day here and a winter day below, so the two values
            ' hold the local zone's daylight and standard offsets from UTC.
            ZtoDaylightOffset = LocalTimeZone.GetUtcOffset(New Date(2009, 6, 1)).Hours
            ZtoStandardOffset = LocalTimeZone.GetUtcOffset(New Date(2009, 1, 1)).Hours
            AdvyDTG = DateSerial(CInt(ActiveStormYear), Advisory1(CurrentActiveStormIndex).AdvyMonth, Advisory1(CurrentActiveStormIndex).AdvyDate)
            AdvyZ = Advisory1(CurrentActiveStormIndex).AdvyTimeZ
            ' Adding the advisory hour in Z to midnight of the advisory date gives the advisory
            ' time in UTC.
            CurrDTG = DateAdd("h", AdvyZ, AdvyDTG)

            ' At this point check standard or daylight time and set UtcOffset
            mod_TextFunctions.IsStandardOrDaylight(CurrDTG, IsStandardDate)
            If IsStandardDate Then
                ' It is standard time currently
                UtcOffset = ZtoDaylightOffset
            Else
                ' It is daylight savings 
                UtcOffset = ZtoStandardOffset
            End If
            ' Compute localtime(+ or - Utcoffset) and convert Advydtg to current computer local time
            CurrentTime = DateAdd("h", UtcOffset, CurrDTG)

            ' Subtract hours between current time and advy time
            TestValue = DateDiff("h", CurrentTime, Now)

            ' Only advisories 1 to 6 whole hours old count as live. Older, future or same-hour
            ' advisories get a difference of 0, so the one-way routines apply no age correction.
            If TestValue > 0 And TestValue < 7 Then
                'it is a live advy
                RPRealTimeDiff = TestValue
            Else
                RPRealTimeDiff = 0
            End If

        Catch ex As Exception
            MsgBox("Error found in risk profile routine FigureIfLiveOrOld")
        End Try

    End Sub

    Public Sub AngleToCoastline()
        '**************************************************************************************
        'In following format: "xx.x degrees / x o'clock"
        'Compute the angle of the crossing as it would appear on the radar scope.
        'this is an important part of my algorithm for radar.  Bottom of scope 0 degrees.
        ' On map clock, midnight would be at 180/0.  A storm movig due east is crossing a dateline at 90
        'degrees--on clock, 3 o'clock.  Notice that storms moving Northeast correspond to between 1 and 2 o'clock
        'Storms moving straight North would be 6 o'clock.
        'name of criteria-Angle to Dominant Reflectivity Fence
        'required parm? - landfall loc
        '
        '**************************************************************************************
        Dim Azimuth As Short
        Dim v As Short
        Dim MinAz As Short
        Dim Lat1 As Single
        Dim Lon1 As Single
        Dim Lat2 As Single
        Dim Lon2 As Single
        Dim EndLat As Single
        Dim EndLon As Single
        Dim PrevLat As Single
        Dim PrevLon As Single
        Dim PosNum As Short
        Dim DistText As String = ""
        Dim CrossesCoastline As Boolean
        Dim oclock As Short
        Dim zz As Single
        Dim State As String = ""
        Try

            If RPLocalOrState = "Local" Then
                State = RPCountyStateAbbrev
            Else
                State = RiskStateAbbrev
            End If

            ' Longitudes are compared as positive west values. Any other state leaves all bounds
            ' at 0, so no point can fall inside and the result reads "Does not cross".
            Select Case State

                Case "VA"
                    Lat1 = 36.5
                    Lat2 = 39
                    Lon1 = 74.5
                    Lon2 = 78.5
                Case "NC"
                    Lat1 = 33.5
                    Lat2 = 37
                    Lon1 = 75
                    Lon2 = 78.7
                Case "NY"
                    Lat1 = 39.6
                    Lat2 = 41
                    Lon1 = 71.8
                    Lon2 = 75
                    ' The label changes after the bounds are set, and the new label only feeds the
                    ' "Does not cross" text.
                    State = "NY / Northern NJ"

            End Select


            PosNum = -1
            MinAz = -1

            ' Only indices 0 to 120 of FcstLat and FcstLon are searched, and the first point
            ' inside the box wins.
            For v = 0 To 120
                EndLat = FcstLat(v)
                EndLon = FcstLon(v)

                ' Throws away everything but the first time inside the band, can be confus if there two crossings
                If (EndLat >= Lat1) And (EndLat < Lat2) Then
                    If (EndLon > Lon1) And (EndLon < Lon2) Then
                        ' Exit For leaves EndLat and EndLon at this first point inside the box,
                        ' and the azimuth call below uses them.
                        MinAz = v
                        Exit For
                    End If
                End If
            Next

            If MinAz <> -1 Then

                '** the coastline crossing point is somewhat west of the last lon/lat inside the crossing band
                PosNum = MinAz - 12

                '** make sure not computing past storm origin
                If PosNum < 0 Then PosNum = 0
                ' The heading is measured from 12 entries earlier. A first point inside the box at
                ' index 30 is measured against index 18, and one at index 5 against index 0.
                PrevLat = FcstLat(PosNum)
                PrevLon = FcstLon(PosNum)
                ComputeAzimuth(EndLat, EndLon, PrevLat, PrevLon, Azimuth, DistText)
                CrossesCoastline = True
                ' zz stays 0 when no crossing is found, and the zz > 0 tests below read that as
                ' "Does not cross".
                zz = Azimuth

                ' The buckets are about 30 degrees wide. For example, 60 degrees reads 2 o'clock,
                ' and everything from 256 up reads 9.
                Select Case Azimuth

                    Case 0 To 15
                        oclock = 12
                    Case 16 To 45
                        oclock = 1
                    Case 46 To 75
                        oclock = 2
                    Case 76 To 105
                        oclock = 3
                    Case 106 To 140
                        oclock = 4
                    Case 141 To 165
                        oclock = 5
                    Case 166 To 195
                        oclock = 6
                    Case 196 To 225
                        oclock = 7
                    Case 226 To 255
                        oclock = 8
                    Case 256 To 359
                        oclock = 9

                End Select

            Else

                CrossesCoastline = False

            End If

            If RPLocalOrState = "Local" Then

                GetAmountCategory(zz)

                If zz > 0 Then

                    ' The existing amount text in the slot, expected to hold the angle, gets a
                    ' leading space and the degrees and clock suffix.
                    LocalResultAmount(RPGroup, RPCriteria) = " " & LocalResultAmount(RPGroup, RPCriteria) & " degrees /" & Str(oclock) & " o'clock"
                Else
                    LocalResultAmount(RPGroup, RPCriteria) = " Does not cross " & State & " coastline"
                End If

            Else
                GetAmountCategoryState(zz)
                If zz > 0 Then

                    StateResultAmount(RPGroup, RPCriteria) = " " & StateResultAmount(RPGroup, RPCriteria) & " degrees /" & Str(oclock) & " o'clock"
                Else
                    StateResultAmount(RPGroup, RPCriteria) = " Does not cross " & State & " coastline"
                End If

            End If

            AngleToCoastlineDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine AngleToCoastline")
        End Try

    End Sub

End Module
