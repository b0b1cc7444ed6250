' Works out risk-profile criteria for the current storm: the trend of the largest Init64 quadrant
' radius over recent advisories, three-day QPF totals for one county or a whole state, and tide
' conditions at a gauge around the storm's closest approach. Each routine reduces its input to one
' number and passes it to RiskProfile.GetAmountCategory, or to GetAmountCategoryState when
' RPLocalOrState is not "Local". It then writes a display string into LocalResultAmount or
' StateResultAmount at the shared RPGroup, RPCriteria slot. Callers must set those globals and
' CurrentStormThisRecord first. On an exception a message box appears and the result slot is left
' unwritten.
Partial Module RiskProfile2

    ''' <summary>
    ''' Walks backward from the current advisory record, collecting the largest of the four Init64
    ''' quadrant radii for up to three advisories whose AdvyType is 1. Slot 1 is the newest and slot
    ''' 3 the oldest. It then classifies how many consecutive steps the radius has grown.
    ''' </summary>
    Public Sub RadiusOfMaxHurricaneWindIncrease()
        Dim ThisStormRecNum As Short
        Dim MaxHurWindRadius(3) As Short
        Dim StrID As Short, IncreaseDecreaseNoChange As Short
        Dim ResultString As String
        Dim ErrMessage As String
        Dim i As Short
        ResultString = ""
        Try

            ThisStormRecNum = CurrentStormThisRecord
            i = ThisStormRecNum
            ' Records with any other AdvyType are stepped over without using a slot. StrID starts
            ' at zero, so the first qualifying record fills slot 1.
            Do
                If Advisory1(i).AdvyType = 1 Then
                    StrID = StrID + 1
                    ' A fourth qualifying record ends the scan before it can write past the
                    ' three-slot array.
                    If StrID > 3 Then Exit Do
                    ' Each slot is reset before taking the maximum of NE, SE, SW and NW. A
                    ' negative radius therefore still yields zero.
                    MaxHurWindRadius(StrID) = 0
                    If Advisory1(i).Init64NE > MaxHurWindRadius(StrID) Then MaxHurWindRadius(StrID) = Advisory1(i).Init64NE
                    If Advisory1(i).Init64SE > MaxHurWindRadius(StrID) Then MaxHurWindRadius(StrID) = Advisory1(i).Init64SE
                    If Advisory1(i).Init64SW > MaxHurWindRadius(StrID) Then MaxHurWindRadius(StrID) = Advisory1(i).Init64SW
                    If Advisory1(i).Init64NW > MaxHurWindRadius(StrID) Then MaxHurWindRadius(StrID) = Advisory1(i).Init64NW
                    i = i - 1
                    ' Record 1 is the oldest that can be read. The scan stops there, and any slots
                    ' not filled stay zero.
                    If i < 1 Then i = 1 : Exit Do
                Else
                    i = i - 1
                    If i < 1 Then i = 1 : Exit Do
                End If
            Loop
            IncreaseDecreaseNoChange = 0
            ' The three tests are mutually exclusive. Radii 60, 50, 40 give 2; radii 60, 50, 55
            ' give 1; radii 50, 60, 40 give 0. The last test overrides nothing the first two set.
            If (MaxHurWindRadius(1) > MaxHurWindRadius(2) And MaxHurWindRadius(2) > MaxHurWindRadius(3)) Then IncreaseDecreaseNoChange = 2 : ResultString = " Expanding last 2 advisories"
            If (MaxHurWindRadius(1) > MaxHurWindRadius(2) And MaxHurWindRadius(2) <= MaxHurWindRadius(3)) Then IncreaseDecreaseNoChange = 1 : ResultString = " Expanding last advisory"
            If (MaxHurWindRadius(1) <= MaxHurWindRadius(2)) Then IncreaseDecreaseNoChange = 0 : ResultString = " No expansion or decrease"
            ' The category routine receives the step count of 0, 1 or 2, and the matching text
            ' goes into the result table for the chosen scope.
            If (RPLocalOrState = "Local") Then
                Call RiskProfile.GetAmountCategory(IncreaseDecreaseNoChange)
                LocalResultAmount(RPGroup, RPCriteria) = ResultString
            Else
                Call RiskProfile.GetAmountCategoryState(IncreaseDecreaseNoChange)
                StateResultAmount(RPGroup, RPCriteria) = ResultString
            End If
        Catch ex As Exception
            ErrMessage = "error in RadiusOfMaxHurricaneWindIncrease"
            MsgBox(ErrMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the profile county's entry in EdgeCoordsArray and sums its three daily QPF amounts.
    ''' These are held in hundredths, so 125, 50 and 0 display as "1.75". A total of zero becomes
    ''' "None in 72 hours".
    ''' </summary>
    Public Sub AmountOfRainfallForCountyInches()
        Dim ResultString As String = ""
        Dim FIdx, ct_ss As Short
        Dim QPFAccumInches As Single
        Dim NumHrsFromNow As Long
        Dim ErrMessage As String
        Try

            ' An empty QPFIssuedDTG is the signal that QPF data has not been loaded yet. It must
            ' be loaded before EdgeCoordsArray amounts are read.
            If QPFIssuedDTG = "" Then Call GetQPFData()
            Call IsInQPFPolygon()
            ' The sentinel is -1 rather than 0 because EdgeCoordsArray index 0 holds a real
            ' county, as the state-wide routine's zero-based loop shows.
            ct_ss = -1
            For FIdx = 1 To RPCCounties
                ' Both state abbreviation and county name must match, case-insensitively, so
                ' same-named counties in different states stay apart.
                If UCase(RPCCountyStateAbbrev(FIdx)) = UCase(RPCountyStateAbbrev) Then
                    If UCase(RPCCountyName(FIdx)) = UCase(RPCounty) Then ct_ss = RPCCountyEdgeCoordsIndex(FIdx) : Exit For
                End If
            Next
            ' An unmatched county leaves the result slot untouched.
            If ct_ss = -1 Then Exit Sub
            QPFAccumInches = 0
            For FIdx = 1 To 3
                QPFAccumInches = QPFAccumInches + EdgeCoordsArray(ct_ss).QPFAmountDay(FIdx)
            Next
            ' Stored values are hundredths of an inch, so dividing by 100 gives the displayed
            ' figure. The category routine still receives the undivided total.
            ResultString = Format(QPFAccumInches / 100, "##0.00")
            If QPFAccumInches = 0 Then ResultString = "None in 72 hours"
            ' The forecast is treated as stale when the first forecast hour is more than 24 hours
            ' from now in either direction. The text is replaced, and a zero amount is passed on
            ' for categorising.
            NumHrsFromNow = DateDiff(DateInterval.Hour, FcstHourDateTime(0), Now)
            If Math.Abs(NumHrsFromNow) > 24 Then
                ResultString = "Data not available for advisory >24 hours old"
                QPFAccumInches = 0
            End If

            If (RPLocalOrState = "Local") Then
                Call RiskProfile.GetAmountCategory(QPFAccumInches)
                LocalResultAmount(RPGroup, RPCriteria) = ResultString
            Else
                Call RiskProfile.GetAmountCategoryState(QPFAccumInches)
                StateResultAmount(RPGroup, RPCriteria) = ResultString
            End If

        Catch ex As Exception
            ErrMessage = "error in AmountOfRainfallForCountyInches"
            MsgBox(ErrMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the largest three-day QPF total over the risk state's counties and the separately
    ''' listed other counties. The result is labelled with that county, e.g. a maximum of 240
    ''' displays as "2.40 in " followed by the state and county name.
    ''' </summary>
    Public Sub MaxAmountOfRainfallInStateInches()
        ' QPFAccumInches has no type of its own, so it shares the Short type of QMaxIn. Sums are
        ' whole hundredths, and a sum past the Short range raises an exception that the Catch
        ' handles.
        Dim FIdx As Short, QPFAccumInches, QMaxIn As Short
        Dim NumHrsFromNow As Long
        Dim StNm As String = ""
        Dim QStr As String = ""
        Dim ErrMessage As String
        Try

            QMaxIn = 0
            ' The label is preset so that the text still reads sensibly if no county exceeds zero.
            StNm = "None in 72 hours"
            For FIdx = 0 To NumCountiesWithWindsComputed - 1
                ' Only the first NumCountiesWithWindsComputed entries are searched. A county
                ' belongs to the state when the first two characters of its CountyFIPS equal
                ' RiskStateAbbrev.
                If UCase(RiskStateAbbrev) = UCase(Left(EdgeCoordsArray(FIdx).CountyFIPS, 2)) Then
                    QPFAccumInches = 0
                    For y = 1 To 3
                        QPFAccumInches = QPFAccumInches + EdgeCoordsArray(FIdx).QPFAmountDay(y)
                    Next
                    ' Because the comparison is strict, the first county reaching a given maximum
                    ' keeps the label when later counties tie it.
                    If QPFAccumInches > QMaxIn Then QMaxIn = QPFAccumInches : StNm = UCase(RiskStateAbbrev) + " " + EdgeCoordsArray(FIdx).CountyName
                End If
            Next

            ' Other counties are matched into EdgeCoordsArray by state and trimmed name. QMaxIn
            ' carries over from the state pass, so the result is the maximum across both sets.
            For FIdx = 1 To NumRPOtherCounties
                For p = 0 To NumCountiesWithWindsComputed - 1
                    If UCase(RPCOtherCountyStateAbbrev(FIdx)) = UCase(Left(EdgeCoordsArray(p).CountyFIPS, 2)) Then
                        If UCase(RPCOtherCountyName(FIdx)) = UCase(Trim(EdgeCoordsArray(p).CountyName)) Then
                            QPFAccumInches = 0
                            For y = 1 To 3
                                QPFAccumInches = QPFAccumInches + EdgeCoordsArray(p).QPFAmountDay(y)
                            Next
                            If QPFAccumInches > QMaxIn Then QMaxIn = QPFAccumInches : StNm = UCase(RPCOtherCountyStateAbbrev(FIdx)) + " " + RPCOtherCountyName(FIdx)
                        End If
                    End If
                Next
            Next
            QStr = Format(QMaxIn / 100, "##0.00") + " in " + StNm
            If QMaxIn = 0 Then QStr = "None in 72 hours"
            ' Uses the same 24-hour staleness rule as the county routine. A zero is passed to the
            ' category so stale data never ranks high.
            NumHrsFromNow = DateDiff(DateInterval.Hour, FcstHourDateTime(0), Now)
            If Math.Abs(NumHrsFromNow) > 24 Then
                QStr = "Data not available for advisory >24 hours old"
                QMaxIn = 0
            End If
            If (RPLocalOrState = "Local") Then
                Call RiskProfile.GetAmountCategory(QMaxIn)
                LocalResultAmount(RPGroup, RPCriteria) = QStr
            Else
                Call RiskProfile.GetAmountCategoryState(QMaxIn)
                StateResultAmount(RPGroup, RPCriteria) = QStr
            End If

        Catch ex As Exception
            ErrMessage = "error in MaxAmountOfRainfallInStateInches"
            MsgBox(ErrMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the tide gauge whose GageID equals the trimmed Param and computes its tide series from
    ''' the current advisory's date and hour. It then takes the highest total tide over the 25
    ''' entries ending at the storm's closest approach to that gauge.
    ''' </summary>
    Public Sub HighestTide24HoursBeforeClosestApch(ByVal Param As String)
        Dim ThisMon, ThisYr, QStr As String
        Dim Lat, Lon As Single
        Dim RecNum As Short
        Dim CAForTides As String
        Dim MaxTotalTide As Single
        Dim StNum As Short
        Dim DtForTides As Date
        Dim ThisTStr, ThisDStr As String
        Dim TideIn As String
        Dim TideCyclePosition As Short
        Dim ClosestApchPt As Short
        Dim ErrMessage As String
        Dim i_sub As Short
        Dim TideGageId As String

        TideGageId = Trim(Param)
        TideIn = ""
        ThisMon = ""
        ThisDStr = ""
        ThisYr = ""
        ThisTStr = ""
        CAForTides = ""
        QStr = ""
        Try

            ' Both flags are set before loading so that GetDALMELIATidesConfig reads the older
            ' file and the full gauge configuration.
            If DALMELIATidesLoaded = False Then
                LoadOldDALMELIATideFile = True
                GetFullDALMELIATideConfig = True
                Call GetDALMELIATidesConfig()
            End If
            ' The loop does not exit early, so if IDs repeat, the last matching record is used. A
            ' StNum of zero means no gauge matched.
            For RecNum = 1 To NumberDALMELIATideRecords
                If (TideGageId = DALMELIATidalConfig(RecNum).GageID) Then StNum = RecNum
            Next
            If StNum = 0 Then Exit Sub

            ' Month, day and hour are zero-padded to two digits through Right("0" + ..., 2). The
            ' year keeps the leading space that Str gives positive numbers.
            ThisMon = Microsoft.VisualBasic.Right("0" + LTrim(Str(Advisory1(CurrentStormThisRecord).AdvyMonth)), 2)
            ThisDStr = Microsoft.VisualBasic.Right("0" + LTrim(Str(Advisory1(CurrentStormThisRecord).AdvyDate)), 2)
            ThisYr = Str(Advisory1(CurrentStormThisRecord).AdvyYear)
            ThisTStr = Microsoft.VisualBasic.Right("0" + LTrim(Str(Advisory1(CurrentStormThisRecord).AdvyTimeZ)), 2)
            TideIn = ThisMon + "/" + ThisDStr + "/" + ThisYr + " " + ThisTStr
            TideGageForm.ComputeDALMELIATides(StNum, TideIn)
            Lat = DALMELIATidalConfig(StNum).Lat : Lon = DALMELIATidalConfig(StNum).Lon

            ' ClosestApchPt comes back as a position in the computed tide series. It is accepted
            ' only from 1 through 120.
            Call ComputeClosestApchPoint(Lat, Lon, TideCyclePosition, ClosestApchPt, CAForTides, DtForTides)
            If ClosestApchPt > 0 And ClosestApchPt < 121 Then
                ' Tide values are stored 48 entries ahead of the position. A closest approach at
                ' 30 scans TotalDALMELIATideValue(78) down to (54).
                For RecNum = ClosestApchPt To ClosestApchPt - 24 Step -1
                    i_sub = RecNum + 48
                    ' MaxTotalTide starts at zero, so if every value in the window is negative the
                    ' result stays 0.
                    If TotalDALMELIATideValue(i_sub) > MaxTotalTide Then MaxTotalTide = TotalDALMELIATideValue(i_sub)
                Next RecNum
            End If

            If (RPLocalOrState = "Local") Then
                ' The maximum is scaled by 10 before categorising. The text is then chosen from
                ' the category code that the call leaves in LocalResult, and a code outside 1 to 3
                ' leaves the text empty.
                Call RiskProfile.GetAmountCategory(MaxTotalTide * 10)
                Select Case LocalResult(RPGroup, RPCriteria)
                    Case 1
                        QStr = "Higher than average"
                    Case 2
                        QStr = "Near average"
                    Case 3
                        QStr = "Lower than average"
                End Select
                LocalResultAmount(RPGroup, RPCriteria) = QStr
            Else
                Call RiskProfile.GetAmountCategoryState(MaxTotalTide * 10)
                Select Case StateResult(RPGroup, RPCriteria)
                    Case 1
                        QStr = "Higher than average"
                    Case 2
                        QStr = "Near average"
                    Case 3
                        QStr = "Lower than average"
                End Select
                StateResultAmount(RPGroup, RPCriteria) = QStr
            End If

        Catch ex As Exception
            ErrMessage = "error in HighestTide24HoursBeforeClosestApch"
            MsgBox(ErrMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Param may list several gauge IDs. Each configured gauge whose ID occurs anywhere in Param is
    ''' tried, and the one with the smallest TideCyclePosition is kept. The routine then reports
    ''' where that gauge's tide sits at closest approach and how many hours away the nearest high
    ''' and low are.
    ''' </summary>
    Public Sub TideCycleFromHighAtClosestApproach(ByVal Param As String)
        Dim tName As String
        Dim ThisMon, ThisYr, QStr As String
        Dim Lat, Lon As Single
        Dim RecNum As Short
        Dim CAForTides As String
        Dim StNum As Short, MaxTotalTide As Single, MaxTideChangePc As Short
        Dim GageToUse, i_sub As Short
        Dim DtForTides As Date
        Dim ThisTStr, ThisDStr As String
        Dim TideIn As String
        Dim TideCyclePosition As Short, TideCycleHrsFromHighToCurrAdvy As Short, MinTideCyclePosition As Short
        Dim ClosestApchPt As Short
        Dim ErrMessage As String
        Dim PrevPlus6HigherThanLastHr, PrevPlus6LowerThanLastHr As Short
        Dim ht_slope_hr As String
        Dim lo_slope_hr As String
        Dim MinPrevPlus6Value As Single, MaxPrevPlus6Value As Single, MLLWConvert As Single
        Dim TideGageId As String

        TideGageId = Trim(Param)
        TideIn = "" : ThisMon = "" : ThisDStr = "" : ThisYr = "" : ThisTStr = ""
        CAForTides = "" : QStr = "" : tName = ""
        Try
            If DALMELIATidesLoaded = False Then
                LoadOldDALMELIATideFile = True
                GetFullDALMELIATideConfig = True
                Call GetDALMELIATidesConfig()
            End If
            ' Starting above any expected position ensures the first matching gauge is always
            ' taken. Because the comparison is strict, ties keep the earlier gauge.
            MinTideCyclePosition = 20000
            For RecNum = 1 To NumberDALMELIATideRecords
                If (InStr(Param, DALMELIATidalConfig(RecNum).GageID) > 0) Then
                    StNum = RecNum
                    Lat = DALMELIATidalConfig(StNum).Lat : Lon = DALMELIATidalConfig(StNum).Lon
                    Call ComputeClosestApchPoint(Lat, Lon, TideCyclePosition, ClosestApchPt, CAForTides, DtForTides)
                    If TideCyclePosition < MinTideCyclePosition Then
                        MinTideCyclePosition = TideCyclePosition
                        GageToUse = StNum
                        TideCycleHrsFromHighToCurrAdvy = ClosestApchPt
                        tName = DALMELIATidalConfig(RecNum).Name
                        MLLWConvert = DALMELIATidalConfig(RecNum).MLLWConversion
                    End If
                End If
            Next
            ' StNum records any match, while GageToUse records the chosen gauge. Both must be
            ' nonzero to continue.
            If StNum = 0 Then Exit Sub
            If GageToUse = 0 Then Exit Sub

            ThisMon = Microsoft.VisualBasic.Right("0" & LTrim(Str(Advisory1(CurrentStormThisRecord).AdvyMonth)), 2)
            ThisDStr = Microsoft.VisualBasic.Right("0" + LTrim(Str(Advisory1(CurrentStormThisRecord).AdvyDate)), 2)
            ThisYr = Str(Advisory1(CurrentStormThisRecord).AdvyYear)
            ThisTStr = Microsoft.VisualBasic.Right("0" + LTrim(Str(Advisory1(CurrentStormThisRecord).AdvyTimeZ)), 2)
            TideIn = ThisMon + "/" + ThisDStr + "/" + ThisYr + " " + ThisTStr
            TideGageForm.ComputeDALMELIATides(GageToUse, TideIn)
            If TideCycleHrsFromHighToCurrAdvy > 0 And TideCycleHrsFromHighToCurrAdvy < 121 Then
                ' Despite its name, MaxTotalTide here is the tide at closest approach, read with
                ' the same 48-entry offset as the other tide routine.
                MaxTotalTide = TotalDALMELIATideValue(TideCycleHrsFromHighToCurrAdvy + 48)
                MaxPrevPlus6Value = -500 : MinPrevPlus6Value = 10000
                ' The range is taken over the 13 values from 12 entries before closest approach up
                ' to it. Indices of 168 or more are skipped.
                For RecNum = TideCycleHrsFromHighToCurrAdvy - 12 To TideCycleHrsFromHighToCurrAdvy
                    i_sub = RecNum + 48
                    If i_sub < 168 Then
                        If TotalDALMELIATideValue(i_sub) > MaxPrevPlus6Value Then MaxPrevPlus6Value = TotalDALMELIATideValue(i_sub)
                        If TotalDALMELIATideValue(i_sub) < MinPrevPlus6Value Then MinPrevPlus6Value = TotalDALMELIATideValue(i_sub)
                    End If
                Next
            End If
            ' Gives where the closest-approach tide sits within that range, from 0 at the low to
            ' 100 at the high. A low of 1.0, a high of 3.0 and a value of 2.5 give 75. A flat
            ' range leaves it at 0.
            If (MaxPrevPlus6Value - MinPrevPlus6Value) <> 0 Then MaxTideChangePc = ((MaxTotalTide - MinPrevPlus6Value) / (MaxPrevPlus6Value - MinPrevPlus6Value)) * 100
            If TideCycleHrsFromHighToCurrAdvy > 0 And TideCycleHrsFromHighToCurrAdvy < 116 Then
                MaxPrevPlus6Value = -500 : MinPrevPlus6Value = 10000
                ' A second window of six entries either side finds the extreme values and their
                ' signed offsets from closest approach. Negative offsets fall before closest
                ' approach, and for ties the earliest entry wins.
                For RecNum = TideCycleHrsFromHighToCurrAdvy - 6 To TideCycleHrsFromHighToCurrAdvy + 6
                    i_sub = RecNum + 48
                    If i_sub < 168 Then
                        If TotalDALMELIATideValue(i_sub) > MaxPrevPlus6Value Then MaxPrevPlus6Value = TotalDALMELIATideValue(i_sub) : PrevPlus6HigherThanLastHr = RecNum - TideCycleHrsFromHighToCurrAdvy
                        If TotalDALMELIATideValue(i_sub) < MinPrevPlus6Value Then MinPrevPlus6Value = TotalDALMELIATideValue(i_sub) : PrevPlus6LowerThanLastHr = RecNum - TideCycleHrsFromHighToCurrAdvy
                    End If
                Next
            End If
            ht_slope_hr = ""
            lo_slope_hr = ""
            ' The gauge's MLLWConversion is added only to the displayed heights. The percentage
            ' above was already computed from unshifted values.
            MaxPrevPlus6Value = MaxPrevPlus6Value + MLLWConvert
            MinPrevPlus6Value = MinPrevPlus6Value + MLLWConvert

            If (RPLocalOrState = "Local") Then
                Call RiskProfile.GetAmountCategory(MaxTideChangePc)
                Select Case LocalResult(RPGroup, RPCriteria)
                    Case 1
                        QStr = "Near High Tide"
                    Case 2
                        QStr = "Near Mid Tide"
                    Case 3
                        QStr = "Near Low Tide"
                End Select
                ' Str puts a leading space on non-negative numbers and a minus sign on negatives.
                ' An offset of 3 becomes " + 3", and an offset of -4 becomes "-4".
                If PrevPlus6HigherThanLastHr > 0 Then
                    ht_slope_hr = " +" + Str(PrevPlus6HigherThanLastHr)
                Else
                    ht_slope_hr = Str(PrevPlus6HigherThanLastHr)
                End If
                If PrevPlus6LowerThanLastHr > 0 Then
                    lo_slope_hr = " +" + Str(PrevPlus6LowerThanLastHr)
                Else
                    lo_slope_hr = Str(PrevPlus6LowerThanLastHr)
                End If

                ' Whichever extreme comes first in time is listed first. A low at -4 and a high at
                ' +2 read as the low, then the high.
                If PrevPlus6LowerThanLastHr < PrevPlus6HigherThanLastHr Then
                    QStr = tName + ":" + lo_slope_hr + " hrs to low tide of" + Str(Math.Round(MinPrevPlus6Value, 2)) + " ft, "
                    QStr = QStr + ht_slope_hr + " hrs to high tide of" + Str(Math.Round(MaxPrevPlus6Value, 2)) + " ft"
                    LocalResultAmount(RPGroup, RPCriteria) = QStr
                Else
                    QStr = tName + ":" + ht_slope_hr + " hrs to high tide of" + Str(Math.Round(MaxPrevPlus6Value, 2)) + " ft, "
                    QStr = QStr + lo_slope_hr + " hrs to low tide of" + Str(Math.Round(MinPrevPlus6Value, 2)) + " ft"
                    LocalResultAmount(RPGroup, RPCriteria) = QStr
                End If
            Else
                ' The state branch builds the same text as the local branch but categorises
                ' through GetAmountCategoryState and stores the text in StateResultAmount.
                Call RiskProfile.GetAmountCategoryState(MaxTideChangePc)
                Select Case StateResult(RPGroup, RPCriteria)
                    Case 1
                        QStr = "Near High Tide"
                    Case 2
                        QStr = "Near Mid Tide"
                    Case 3
                        QStr = "Near Low Tide"
                End Select
                If PrevPlus6HigherThanLastHr > 0 Then
                    ht_slope_hr = " +" + Str(PrevPlus6HigherThanLastHr)
                Else
                    ht_slope_hr = Str(PrevPlus6HigherThanLastHr)
                End If
                If PrevPlus6LowerThanLastHr > 0 Then
                    lo_slope_hr = " +" + Str(PrevPlus6LowerThanLastHr)
                Else
                    lo_slope_hr = Str(PrevPlus6LowerThanLastHr)
                End If

                If PrevPlus6LowerThanLastHr < PrevPlus6HigherThanLastHr Then
                    QStr = tName + ":" + lo_slope_hr + " hrs to low tide of" + Str(Math.Round(MinPrevPlus6Value, 2)) + " ft, "
                    QStr = QStr + ht_slope_hr + " hrs to high tide of" + Str(Math.Round(MaxPrevPlus6Value, 2)) + " ft"
                    StateResultAmount(RPGroup, RPCriteria) = QStr
                Else
                    QStr = tName + ":" + ht_slope_hr + " hrs to high tide of" + Str(Math.Round(MaxPrevPlus6Value, 2)) + " ft, "
                    QStr = QStr + lo_slope_hr + " hrs to low tide of" + Str(Math.Round(MinPrevPlus6Value, 2)) + " ft"
                    StateResultAmount(RPGroup, RPCriteria) = QStr
                End If
            End If

        Catch ex As Exception
            ErrMessage = "error in TideCycleFromHighAtClosestApproach"
            MsgBox(ErrMessage)
        End Try
    End Sub
End Module
