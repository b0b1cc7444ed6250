Partial Module RiskProfile
  Public Sub StateDTPHoursToDecision()
    '   determine the earliest time by which storm will arrive in ANY county represented by each edge coords object in the group
    '   can't use error cone and error plus winds since these are a statistical  longer term time estimate
    '   need to use edge coords object in the group
    '   need to use scenarios for the group
    '   need to use the edge coords only for edge coords objects in the allowed (checkbox selected ) states
    '   there are TotalEvacScenarios(varies by member of group but only for member counties)
    '   RPScenarios needs to be a filtered list of evac scenarios, unique to just the member counties
    '   this is used to calculate arrival times independently of and in addition to arrival times for those counties
    '   again needs to be filtered for just the counties in the allowed checked states
    '   must be a constructed list FROM the group member counties EvacScenarios. Need to find unique counties and test
    '   if that county is in the allowed list.A county abbreviation will load, there will be dups, this eliminates dups and is faster
    '   there are TotalEvacScenarios for the constructed list, RPScenarios()
    '   RPCounties would be number of unique countynames in the constructed list
    Try

      Dim MaxArrivalHours As Short
      Dim LatDiff As Single
      Dim LonDiff As Single
      Dim AverageLat As Single
      Dim DistBearing As Single
      Dim NewLat As Single
      Dim NewLon As Single
      Dim NewDegrees As Short
      Dim NewLatDiff As Single
      Dim NewLonDiff As Single
      Dim NewBearing As Single
      Dim NewBearingDiff As Single
      Dim NewcloseDist As Single
      Dim ArrivalHrs As Short
      Dim ArrivalIndex As Short
      Dim VerifyIndex As Short
      '******************************************************************
      Dim RPRiskCounty As Short
      Dim TempEdgeCoordsPoint As Short
      Dim ClosestEdgeWind As Single
      Dim ClosestEdgeLat As Single
      Dim ClosestEdgeLon As Single
      Dim ClosestEdgeWindPoint As Short
      Dim ClosestEdgeBearing As Short
      '--------------------------------------------------------------------------
      Dim EdgeCoordsGroupIndex As Short
      Dim RPEdgeCoordsGroupPointer As Short
      Dim CumulativeSpeed As Short
      Const TotalFcstHours As Short = 72
      Dim fcstHrloop As Short
      Dim ClearanceTime As Single
      Dim ClearanceTimeBorLater As Single
      Dim OccupancyIndex As Short
      Dim ResponseIndex As Short
      Dim i As Short
      Dim RPCatToUse As Short
      Dim ArrivalHrsFromEvacStart As Single
      Dim EvacStartHrs As Single
      Dim DateOffset As Short
      Dim MinDTP As Single
      Dim DTPLoc As String = ""
      Dim DTPText As String = ""

      Dim NewDate As Date
      Dim AMPM As String = ""
      Dim DateHrs As Short
      Dim MinDTPHrs As Single
      Dim HSS As Single
      Dim RPCountyScenarios As Short

      RPEdgeCoordsGroupPointer = -1
      ' If no county lies in an allowed state, MinDTP stays 73 and the text becomes the no-winds
      ' message.
      MinDTP = 73
      RiskProfCountyScenarios = 0
      For RPRiskCounty = 1 To RPCCounties
        '   only want edge coords and scenarios for member counties in the allowed checked states
        If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(RPRiskCounty))) = 0 Then
          '   do nothing
        Else
          '*****************************************************************
          '   Now find the closest error cone point for each county to the forecast position
          '   This loop applies only to each point in the group
          EdgeCoordsGroupIndex = RPCCountyEdgeCoordsIndex(RPRiskCounty)
          RPEdgeCoordsGroupPointer = EdgeCoordsGroupIndex
          ' 73 is one past the 72 forecast hours and means no arrival. It stays 73 when the
          ' forecast loop never reaches the distance.
          MaxArrivalHours = 73 'arbitrary large value
          ClosestEdgeWind = 10000
          For TempEdgeCoordsPoint = 0 To 4
            NewLat = EdgeCoordsArray(RPEdgeCoordsGroupPointer).Lat(TempEdgeCoordsPoint)
            NewLon = EdgeCoordsArray(RPEdgeCoordsGroupPointer).Lon(TempEdgeCoordsPoint)
            LatDiff = NewLat - FcstLat(0)
            LonDiff = NewLon - FcstLon(0)
            AverageLat = (NewLat + FcstLat(0)) / 2
            GetLonLatRatio(AverageLat)
            ' A zero longitude difference would divide by zero in Atan, so it is nudged to 0.1
            ' before the bearing is taken.
            If LonDiff = 0 Then LonDiff = 0.1
            'Now get bearing in 10 degree intervals
            If LonDiff < 0 Then
              NewDegrees = 270
            Else
              NewDegrees = 90
            End If
            ' The bearing adds 180 degrees to the direction from the forecast position to the edge
            ' point and is kept as a 10 degree slot from 0 to 36; e.g. LatDiff 0 with a positive
            ' LonDiff gives 90, then slot 9, then 27.
            DistBearing = NewDegrees + Math.Atan(LatDiff / LonDiff) * 180 / 3.1416F
            DistBearing = CInt(DistBearing / 10)
            DistBearing += 18
            If DistBearing > 36 Then DistBearing -= 36

            NewLatDiff = Math.Abs(FcstLat(0) - NewLat)
            ' LonToLatRatio is read right after GetLonLatRatio(AverageLat), so that call has to
            ' stay ahead of this line.
            NewLonDiff = Math.Abs(FcstLon(0) - NewLon) * LonToLatRatio
            If NewLonDiff = 0 Then NewLonDiff = 0.0001
            NewBearing = Math.Atan(NewLatDiff / NewLonDiff)
            NewBearingDiff = Math.Cos(NewBearing)
            ' Dividing the scaled longitude difference by the cosine of its angle gives the
            ' straight-line distance in degrees; e.g. a lat diff of 3 and a lon diff of 4 give
            ' Atan(0.75), cosine 0.8, distance 5.
            NewcloseDist = NewLonDiff / NewBearingDiff
            ' The 10000 starting value makes sure the first of the five edge points is always
            ' taken.
            If NewcloseDist < ClosestEdgeWind Then 'this should be the DistToEdge
              '   initialize these variables every time for each point
              ClosestEdgeWind = NewcloseDist
              ClosestEdgeLat = EdgeCoordsArray(RPEdgeCoordsGroupPointer).Lat(TempEdgeCoordsPoint)
              ClosestEdgeLon = EdgeCoordsArray(RPEdgeCoordsGroupPointer).Lon(TempEdgeCoordsPoint)
              ' This is stored as a Short in minutes of arc, so 5 degrees becomes 300. It is
              ' compared against Fcst34Kt and the summed StormSpeed in the same units.
              ClosestEdgeWindPoint = NewcloseDist * 60 ' minutes
              ClosestEdgeBearing = DistBearing
            End If
          Next TempEdgeCoordsPoint
          '**************
          ArrivalIndex = 0
          VerifyIndex = 0
          ' If the 34 kt radius at hour 0 already reaches the closest point, arrival is hour 0 and
          ' the forecast loop is skipped.
          ArrivalHrs = Fcst34Kt(0, ClosestEdgeBearing) 'this says IF the storm is already within the arrival distance at fcst 0
          If ArrivalHrs >= ClosestEdgeWindPoint Then
            MaxArrivalHours = 0
          Else
            '   now loop thru the forecasts until forecast value equals or exceeds arrival hours
            '   at the same index reference as the closest point
            '   index is ClosestEdgeWindPoint
            For fcstHrloop = 1 To TotalFcstHours
              VerifyIndex += StormSpeed(fcstHrloop) 'this is the storm's expected forward progress
              ArrivalHrs = Fcst34Kt(fcstHrloop, ClosestEdgeBearing)
              CumulativeSpeed = VerifyIndex + ArrivalHrs
              ' The arrival hour is the first forecast hour where forward movement plus the 34 kt
              ' radius on the closest bearing reaches the edge distance; e.g. distance 300,
              ' movement 200 and radius 100 at hour 20 give 20.
              If CumulativeSpeed >= ClosestEdgeWindPoint Then
                '   so MaxArrivalHours is when fcst hours arrival exceeds ClosestEdgeWindPoint
                MaxArrivalHours = fcstHrloop
                Exit For
              End If
            Next fcstHrloop
          End If
          ClearanceTime = CountyMaxClearanceHrs(RPRiskCounty)
          ' Per-scenario rows are built only when the decision time panel is not active. The state
          ' minimum below is computed either way.
          If RPDecisionTimePanelActive = False Then
            '   find the max RP category in the state and subtract 1 to get cat to use for clear time calc
            For i = 0 To (TotalEvacScenarios - 1)
              ' The category subscript is the category minus 1, clamped at 0. A scenario with
              ' RPCatChanged uses its own UserSSCat instead.
              RPCatToUse = RPMaxAdjustedCat - 1 'controls which subscripts the RP storm is EvacScenario(TotalEvacScenarios)
              '   to find where this risk profiler storm is
              '   NonLocalSSCat is set at ProcessRiskProfile
              '   this assignment should occur when ok_exclude is set by a completely different routine than this one
              If EvacScenario(i).RPCatChanged Then RPCatToUse = EvacScenario(i).UserSSCat - 1
              If RPCatToUse < 0 Then RPCatToUse = 0
              If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(RPRiskCounty))) > 0 Then
                '    now select the scenarios to use
                If RPCCountyInErrorCone(RPRiskCounty) < 73 Or RPCCountyInErrPlusWinds(RPRiskCounty) = True Then
                  '   if at this point the county is still a candidate
                  If UCase(RPCCountyName(RPRiskCounty)) = UCase(RTrim(EvacScenario(i).CountyName)) Then
                    If InStr(StateCriteriaRoutineStatesAllowed, UCase(Trim(EvacScenario(i).StateAbbrev))) > 0 Then 'this might be redundant
                      ' RPCountyStats is filled from subscript 1, and RiskProfCountyScenarios is
                      ' kept equal to the count after each entry.
                      RPCountyScenarios += 1
                      RiskProfCountyScenarios = RPCountyScenarios
                      '  This is the assignment of the contents of the rp scenarios
                      RPCountyStats(RPCountyScenarios).CountyName = RPCCountyName(RPRiskCounty)
                      RPCountyStats(RPCountyScenarios).RPIndex = RPRiskCounty
                      RPCountyStats(RPCountyScenarios).EvacType = EvacScenario(i).ScenarioAbbrev
                      ' Response and Occupancy are 1-based, so both are shifted to 0-based and
                      ' clamped at 0 before indexing ClrTime.
                      ResponseIndex = EvacScenario(i).Response - 1
                      OccupancyIndex = EvacScenario(i).Occupancy - 1
                      If ResponseIndex < 0 Then ResponseIndex = 0
                      If OccupancyIndex < 0 Then OccupancyIndex = 0
                      ClearanceTimeBorLater = EvacScenario(i).ClrTime(ResponseIndex, OccupancyIndex, RPCatToUse)
                      RPCountyStats(RPCountyScenarios).EvacHrs = ClearanceTimeBorLater
                      If RPCCountyInErrPlusWinds(RPRiskCounty) Then
                        RPCountyStats(RPCountyScenarios).InErrPlusWinds = True
                      Else
                        RPCountyStats(RPCountyScenarios).InErrPlusWinds = False
                      End If
                      ' An arrival past 72 hours writes None for both times instead of a date.
                      If MaxArrivalHours > 72 Then
                        RPCountyStats(RPCountyScenarios).DTP34KtArrive = "None"
                        RPCountyStats(RPCountyScenarios).DTPDecisionTime = "None"
                      Else
                        '   Subtract off the clearance time
                        EvacStartHrs = MaxArrivalHours - ClearanceTimeBorLater
                        DateOffset = EvacStartHrs
                        GetNewDateFromHrsOffset(FcstHourDateTime(0), DateOffset, NewDate)
                        DTPLoc = Format(NewDate, "MM/dd/yy")
                        DateHrs = NewDate.Hour         'advisory hour 
                        ' Str puts a space before a positive number; LTrim removes it before the
                        ' hour is padded to two digits, so 7 becomes 07.
                        DTPLoc &= " " & Right("00" & LTrim(Str(DateHrs)), 2) & Left(FcstHourSuffix(1), 1)
                        RPCountyStats(RPCountyScenarios).DTPDecisionTime = DTPLoc
                        '   Now use the arrival hours alone for the actual 34Kt arrival time
                        EvacStartHrs = MaxArrivalHours
                        DateOffset = EvacStartHrs
                        GetNewDateFromHrsOffset(FcstHourDateTime(0), DateOffset, NewDate)
                        DTPLoc = Format(NewDate, "MM/dd/yy")
                        DateHrs = NewDate.Hour         'advisory hour 
                        DTPLoc &= " " & Right("00" & LTrim(Str(DateHrs)), 2) & Left(FcstHourSuffix(1), 1)
                        RPCountyStats(RPCountyScenarios).DTP34KtArrive = DTPLoc
                      End If
                    End If  'of the if checking if in the allowed states
                  End If  '   of county name matching
                End If
              End If
            Next i
          End If
          If MaxArrivalHours > 72 Then
            ArrivalHrsFromEvacStart = 73
          Else
            ' This county-level time uses CountyMaxClearanceHrs, not the scenario ClrTime. It goes
            ' negative once the decision time has passed.
            ArrivalHrsFromEvacStart = MaxArrivalHours - ClearanceTime
          End If
          '****************************************************************
          If ArrivalHrsFromEvacStart < MinDTP Then
            MinDTP = ArrivalHrsFromEvacStart
            DTPText = RPCCountyName(RPRiskCounty)
          End If
        End If   'checks if in allowed checked states
      Next RPRiskCounty
      '   now have the smallest value and the county it occurred in
      MinDTPHrs = MinDTP 'save separate values
      ' Int rounds down, so -2.5 becomes -3. The date is built from MinDTP before RPRealTimeDiff
      ' is taken off.
      DateOffset = CShort(Int(MinDTPHrs))

      ' StateDTPHrsToDec is saved before the RPRealTimeDiff adjustment, and
      ' StateDTPDecisionTimeOfDay reads this unadjusted value.
      StateDTPHrsToDec = MinDTPHrs
      ' The 73 sentinel is left unadjusted so that it still lands in the over-72 branch below.
      If MinDTPHrs < 73 Then MinDTPHrs -= RPRealTimeDiff
      GetAmountCategoryState(MinDTPHrs)

      GetNewDateFromHrsOffset(FcstHourDateTime(0), DateOffset, NewDate)
      DTPLoc = Format(NewDate, "MM/dd/yy")
      DateHrs = NewDate.Hour         'advisory hour 
      ' Str leaves a leading space, so hour 15 gives " 3 PM ".
      Select Case DateHrs
        Case 0
          AMPM = " 12 AM "
        Case 12
          AMPM = " noon "
        Case Is > 12
          AMPM = Str(DateHrs - 12) & " PM "
        Case Else
          AMPM = Str(DateHrs) & " AM "
      End Select
      DTPLoc = DTPLoc & AMPM
      HSS = MinDTPHrs
      ' Values between 72 and 73 also fall through to the no-winds text.
      If HSS >= 1 And HSS <= 72 Then
        ' This appends to StateResultAmount as it stands after GetAmountCategoryState.
        StateResultAmount(RPGroup, RPCriteria) = " " & StateResultAmount(RPGroup, _
            RPCriteria) & " hrs " & DTPText & " " & DTPLoc
      ElseIf HSS < 1 Then
        StateResultAmount(RPGroup, RPCriteria) = " PAST DECISION TIME(" & _
            LTrim(Str(Math.Round(MinDTPHrs, 1))) & " hrs) " & DTPText
      ElseIf HSS > 72 Then
        StateResultAmount(RPGroup, RPCriteria) = " No tropical storm winds by 72 hrs"
      End If
      ' This flag lets StateDTPDecisionTimeOfDay skip a rerun. After an exception it is not set.
      StateDTPHoursToDecisionDone = True
    Catch ex As Exception
      MsgBox("error in risk profile routine StateDTPHoursToDecision")
    End Try
  End Sub
	
  ''' <summary>
  ''' Rates the hour and weekday of the state decision time. Hours 23 and 0 to 6 give 1; 9 to 16
  ''' give 1 Monday to Friday and 3 on weekends; 17 to 22 give 2; 7 and 8 give 3.
  ''' </summary>
  Public Sub StateDTPDecisionTimeOfDay()
    '   must make Allclear the default condition result
    '   this becomes the lowest condition result through all counties
    Dim MaxArrivalHrs As Short
    Dim NewDate As Date
    Dim DateHrs As Short
    Dim StateAMPM As String = ""
    Dim StateDayOfWeek As String = ""
    Dim DayOfWeekNum As Short
    Dim RPCriteriaTemp As Short
    Dim RPGroupTemp As Short
    Dim RPCriteriaIndex As Short
    Dim RPGroupIndex As Short
    Try
      For RPGroupIndex = 1 To NumberStateGroups
        For RPCriteriaIndex = 1 To NumStateCriteria(RPGroupIndex)
          ' StateDTPHoursToDecision writes to StateResultAmount(RPGroup, RPCriteria), so the
          ' globals are pointed at its own group and criteria for the call and restored
          ' afterwards.
          If UCase(StateCriteriaRoutine(RPGroupIndex, RPCriteriaIndex)) = "STATEDTPHOURSTODECISION" Then
            '   temporarily set the global object index to the values of the StateDTPHoursToDecision group
            RPGroupTemp = RPGroup
            RPCriteriaTemp = RPCriteria
            RPGroup = RPGroupIndex
            RPCriteria = RPCriteriaIndex
            If Not StateDTPHoursToDecisionDone Then StateDTPHoursToDecision()
            RPGroup = RPGroupTemp
            RPCriteria = RPCriteriaTemp
          End If
        Next RPCriteriaIndex
      Next RPGroupIndex
      ' CShort rounds the unadjusted hours. With no arrival, the date is 73 hours past
      ' FcstHourDateTime(0).
      MaxArrivalHrs = CShort(StateDTPHrsToDec)
      GetNewDateFromHrsOffset(FcstHourDateTime(0), MaxArrivalHrs, NewDate)
      DateHrs = NewDate.Hour                    'advisory hour 
      ' Sunday is 1 and Saturday is 7, so values 2 to 6 are weekdays.
      DayOfWeekNum = Weekday(NewDate, FirstDayOfWeek.Sunday)      'sunday is 1, saturday is 7
      Select Case DateHrs
        Case 0
          StateAMPM = "12 AM "
        Case 12
          StateAMPM = "noon "
        Case Is > 12
          StateAMPM = Str(DateHrs - 12) & " PM "
        Case Else
          StateAMPM = Str(DateHrs) & " AM "
      End Select
      Select Case DayOfWeekNum
        Case 1
          StateDayOfWeek = "Sun"
        Case 2
          StateDayOfWeek = "Mon"
        Case 3
          StateDayOfWeek = "Tue"
        Case 4
          StateDayOfWeek = "Wed"
        Case 5
          StateDayOfWeek = "Thu"
        Case 6
          StateDayOfWeek = "Fri"
        Case 7
          StateDayOfWeek = "Sat"
      End Select
      If DateHrs > 22 Or DateHrs < 7 Then
        StateResult(RPGroup, RPCriteria) = 1
      ElseIf DateHrs > 8 And DateHrs < 17 Then            '9AM to 4pm
        If DayOfWeekNum > 1 And DayOfWeekNum < 7 Then   'Mon to Fri
          StateResult(RPGroup, RPCriteria) = 1
        Else
          StateResult(RPGroup, RPCriteria) = 3
        End If
      ElseIf DateHrs > 15 And DateHrs < 24 Then           'high occ dtp between 4 pm and midnight
        StateResult(RPGroup, RPCriteria) = 2
      ElseIf DateHrs > 5 And DateHrs < 10 Then
        StateResult(RPGroup, RPCriteria) = 3
      Else
        StateResult(RPGroup, RPCriteria) = 3 'highest is default
      End If
      StateResultAmount(RPGroup, RPCriteria) = StateAMPM & "  " & StateDayOfWeek
      StateDTPDecisionTimeOfDayDone = True
    Catch ex As Exception
      MsgBox("error in risk profile routine StateDTPDecisionTimeOfDay")
    End Try

  End Sub

  Public Sub StateMaxMEOWForceFL()
    '   must make AllClear the default condition result
    '   this becomes the lowest condition result through all counties
    '   MAX MEOW in State is cat1 or less to implement;cat2 or less with a 48-72hour arrival;
    '   cat 3 - cat 5 with 72 hour arrival.
    Dim RiskBuffer As Short
    Dim CatNo As Short
    Dim RPCriteriaTemp As Short
    Dim RPGroupTemp As Short
    Dim RPCriteriaIndex As Short
    Dim CoastalLocal As String = ""
    Dim CoastalandLocal As String = ""
    Dim StormExtinct As String = ""
    Dim FourDayNight3Hr As Short
    Dim RPGroupIndex As Short
    Try
      For RPGroupIndex = 1 To NumberLocalGroups
        For RPCriteriaIndex = 1 To NumLocalCriteria(RPGroupIndex)
          ' Runs EvacZoneUpOneCat at most once, under its own local group and criteria, and
          ' restores the globals afterwards.
          If UCase(LocalCriteriaRoutine(RPGroupIndex, RPCriteriaIndex)) = "EVACZONEUPONECAT" Then
            '   temporarily set the global object index to the values of the  EvacZoneUpOneCat group
            RPGroupTemp = RPGroup
            RPCriteriaTemp = RPCriteria
            RPGroup = RPGroupIndex
            RPCriteria = RPCriteriaIndex
            If Not EvacZoneUpOneCatDone Then EvacZoneUpOneCat()
            RPGroup = RPGroupTemp
            RPCriteria = RPCriteriaTemp
          End If
        Next RPCriteriaIndex
      Next RPGroupIndex


      RiskBuffer = 2 'may need to vary this value in region3 and others
      '   It is OK to use Cat by County if storm is not exiting, but if it is, then the state category could exit
      '   and come back in again(do not use for this reason). Therefore, state max cat has to be used.
      '   But not the state evac zone up by cat because each group has to be checked by county by cat
      If FcstLon(0) >= 81 Then RiskBuffer = 3 'give additional after landfall warning in coastal counties
      StormExtinct = " Coastal counties only"
      CoastalLocal = " Extend to Inland Counties"
      CoastalandLocal = " Storm Exits above hurricane strength"
      '   must base on state max category for state risk profile
      CatNo = 2
      FourDayNight3Hr = FwdSpeedNext36Hrs
      ' A category outside 0 to 5 leaves the result and its text unchanged.
      Select Case RPMaxAdjustedCat
        Case 0, 1
          StateResult(RPGroup, RPCriteria) = 3
          StateResultAmount(RPGroup, RPCriteria) = StormExtinct
        Case 2
          StateResult(RPGroup, RPCriteria) = 2
          StateResultAmount(RPGroup, RPCriteria) = CoastalLocal
        Case 3
          ' With CatNo at 2 the cat 3 cut is 15, so a FwdSpeedNext36Hrs of 14 gives 2 and 15 gives
          ' 1.
          If FourDayNight3Hr < 17 - CatNo Then    'meow less 17 based on  nautical miles moved 48 hours from now
            StateResult(RPGroup, RPCriteria) = 2
            StateResultAmount(RPGroup, RPCriteria) = CoastalLocal
          Else
            StateResult(RPGroup, RPCriteria) = 1
            StateResultAmount(RPGroup, RPCriteria) = CoastalandLocal
          End If
        Case 4, 5
          ' With CatNo at 2 the cut for cat 4 and 5 is 10.
          If FourDayNight3Hr < 12 - CatNo Then    'meow less 12 based on  nautical miles moved 72 hours from now
            StateResult(RPGroup, RPCriteria) = 2
            StateResultAmount(RPGroup, RPCriteria) = CoastalLocal
          Else
            StateResult(RPGroup, RPCriteria) = 1
            StateResultAmount(RPGroup, RPCriteria) = CoastalandLocal
          End If
      End Select
      StateMaxMEOWForceDone = True
    Catch ex As Exception
      MsgBox("error in risk profile routine CountyMaxMEOWForce")
    End Try
  End Sub

  Public Sub IsOrWillBeCat4Or5BeforeLandfall()
    '   result is true or false
    Dim InitialCat As Short
    Dim FcstCat As Short
    Try
      InitialCat = StormCat(Advisory1(CurrentStormThisRecord).InitMaxWind)
      FcstCat = MaxForecastCatThisAdvisory

      ' DontWantResults makes CPAHoursToLandfallVA stop once CPAHoursToLandfall is set, before any
      ' results are written. It is cleared again so later direct calls do write them.
      If RiskStateAbbrev = "VA" Then
        DontWantResults = True
        CPAHoursToLandfallVA()
        DontWantResults = False
      Else
        DontWantResults = True
        StateCPAHoursToLandfall()
        DontWantResults = False
      End If
      ' Forecast cat 4 or 5 gives 1. Cat 3 gives 2 at 48 hours or more from landfall and 3 when
      ' nearer. Anything lower gives 3.
      If FcstCat > 3 Then
        StateResult(RPGroup, RPCriteria) = 1
        StateResultAmount(RPGroup, RPCriteria) = " Now Cat" & Str(InitialCat) & " forecast" & Str(FcstCat)
      ElseIf FcstCat = 3 Then
        '   now how close to landfall?
        If CPAHoursToLandfall >= 48 Then
          '   don't care because implementation as a compare routine not needed 48 hrs or more away
          StateResult(RPGroup, RPCriteria) = 2
          StateResultAmount(RPGroup, RPCriteria) = " Forecast Cat" & Str(FcstCat) & " greater than 48hrs away"
        Else
          StateResult(RPGroup, RPCriteria) = 3
          StateResultAmount(RPGroup, RPCriteria) = " Forecast Cat" & Str(FcstCat) & " " & Str(CPAHoursToLandfall) & "hrs away"
        End If
      Else
        StateResult(RPGroup, RPCriteria) = 3
        StateResultAmount(RPGroup, RPCriteria) = " Forecast Cat" & Str(FcstCat)
        ' Only category 1 gets the "or less" text; category 0 shows as Forecast Cat 0.
        If FcstCat = 1 Then StateResultAmount(RPGroup, RPCriteria) = " Forecast Cat 1 or less"
      End If
      IsOrWillBeCat4Or5BeforeLandfallDone = True
    Catch ex As Exception
      MsgBox("error in risk profile routine IsOrWillBeCat4Or5BeforeLandfall")
    End Try
  End Sub
  Public Sub CPAHoursToLandfallVA()
    Try
      Dim total As Single
      Dim intX As Short
      Dim Lon2 As Single
      Dim Lat2 As Single
      Dim R As Region
      Dim CoastLat() As Single
      Dim CoastLon() As Single
      Dim NoLandfall As Boolean
      Dim TotalPoints As Short
      TotalPoints = 13
      ' ReDim sets the upper bound to 13, giving 14 slots, but only 0 to 12 are filled and read.
      ReDim CoastLat(TotalPoints), CoastLon(TotalPoints)
      Dim OldArrayVA(TotalPoints) As LatLon
      CoastLat(0) = 39.4
      CoastLon(0) = 78.3
      CoastLat(1) = 38.9
      CoastLon(1) = 77
      CoastLat(2) = 37.95
      CoastLon(2) = 75.4
      CoastLat(3) = 36.57
      CoastLon(3) = 75.9
      CoastLat(4) = 35.7
      CoastLon(4) = 75.5
      CoastLat(5) = 35.2
      CoastLon(5) = 75.5
      CoastLat(6) = 34.6
      CoastLon(6) = 76.5
      CoastLat(7) = 34.5
      CoastLon(7) = 77.45
      CoastLat(8) = 33.92 'cape fear
      CoastLon(8) = 77.95
      CoastLat(9) = 33.86
      CoastLon(9) = 78.53
      CoastLat(10) = 34.76
      CoastLon(10) = 79.66
      CoastLat(11) = 35.03
      CoastLon(11) = 84.26
      CoastLat(12) = 36.55
      CoastLon(12) = 83.66
      '**************************************
      For intX = 0 To TotalPoints - 1
        OldArrayVA(intX).Lon = CoastLon(intX)
        OldArrayVA(intX).Lat = CoastLat(intX)
      Next
      Dim GP As New System.Drawing.Drawing2D.GraphicsPath
      Dim OldPoint As PointF
      Dim NewPoint As PointF
      For intX = 1 To TotalPoints - 1
        ' Longitudes are stored as positive degrees west and negated here, so X grows eastward.
        OldPoint.X = -OldArrayVA(intX - 1).Lon
        OldPoint.Y = OldArrayVA(intX - 1).Lat
        NewPoint.X = -OldArrayVA(intX).Lon
        NewPoint.Y = OldArrayVA(intX).Lat
        GP.AddLine(OldPoint, NewPoint)
      Next
      ' CloseFigure joins the last point back to the first, so the Region is a closed polygon.
      GP.CloseFigure()
      R = New Region(GP)
      GP.Dispose()
      Using R
      ' FcstLat and FcstLon must hold hours 0 to 72. The first hour whose position lies inside the
      ' polygon is the landfall hour.
      For intX = 0 To 72
        Lon2 = -FcstLon(intX)
        Lat2 = FcstLat(intX)
        If R.IsVisible(Lon2, Lat2) Then 'returns true or false
          total = intX
          Exit For
        End If
      Next
      End Using
      ' A loop that never exits early leaves intX at 73, so this means no forecast position fell
      ' inside.
      If intX > 72 Then
        NoLandfall = True
        ' 73 is the no-landfall sentinel and is not reduced by RPRealTimeDiff.
        total = 73
      Else
        total -= RPRealTimeDiff
      End If
      CPAHoursToLandfall = total
      ' Exiting here also skips setting the Done flag.
      If DontWantResults Then
        Exit Sub
      End If
      If RPLocalOrState = "Local" Then
        GetAmountCategory(total)
        If NoLandfall Then
          LocalResultAmount(RPGroup, RPCriteria) = " Greater than 72 hours "
        Else
          LocalResultAmount(RPGroup, RPCriteria) = " " & LocalResultAmount(RPGroup, RPCriteria) & " hrs"
        End If
      Else
        GetAmountCategoryState(total)
        If NoLandfall Then
          StateResultAmount(RPGroup, RPCriteria) = " Greater than 72 hours "
        Else
          StateResultAmount(RPGroup, RPCriteria) = " " & StateResultAmount(RPGroup, RPCriteria) & " hrs"
        End If
      End If
      CPAHoursToLandfallVADone = True
    Catch ex As Exception
      MsgBox("error in risk profile routine CPAHoursToLandfallVA")
    End Try
  End Sub
End Module
