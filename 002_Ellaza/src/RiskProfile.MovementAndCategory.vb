' Scores the current storm against a handful of risk-profile criteria: its movement relative to a
' county, its current category, how far its category may rise before it reaches a state, how many
' hours until it does, and how close its winds are to the next category. Each routine works out a
' raw number, passes it to a category routine that writes a result index and amount text into
' arrays indexed by RPGroup and RPCriteria, then adds wording to that text and sets its own Done
' flag. The caller must set RPGroup, RPCriteria and RPLocalOrState before each call, because
' "Local" sends results to the Local arrays and any other value to the State arrays.
' CatOfStormChangeFromCurrent needs CPAHoursToLandfall, so it runs StateCPAHoursToLandfall itself
' when that has not completed. Each routine catches its own errors and shows a message box, and
' its Done flag stays unset.
Imports GemBox.Spreadsheet
Imports EO.Pdf
Imports Syncfusion.Windows.Forms.Tools
Imports System.Windows.Forms.DataVisualization.Charting
Imports Briderix.CalriTo.Zip

Module RiskProfile


    ''' <summary>
    ''' Rates whether the storm's closest approach to the configured county has been shrinking or
    ''' growing over the current record and the three before it, then restores the current record.
    ''' If no county matches RPCountyStateAbbrev and RPCounty, it returns without a result and
    ''' without setting CountyCPARelativeMovementDone.
    ''' </summary>
    Sub CountyCPARelativeMovement()
        ' Slot 0 holds the current record's closest approach and slots 1 to 3 hold the records
        ' one, two and three back; slot 4 is never written.
        Dim Fcst12n18n24(4), DifferenceRollingAvg(4) As Single
        ' Saved so the current record can be restored both on success and in the Catch block.
        Dim ThisRecord As Short = CurrentStormthisrecord
        Try
            'This first part is to find the county of interest
            'then find the lat lon of the center of the the county
            Dim EdgeIndex, ThisEdge, ThisIndex As Short
            Dim ThisLat As Short
            Dim ThisCoord As LatLon
            Dim CountyCenterLat, CountyCenterLon As Single
            EdgeIndex = -1
            ' Matches state and county names without regard to case and stops at the first match,
            ' so duplicate entries after it are never used.
            For ThisIndex = 1 To RPCCounties
                If (UCase(RPCCountyStateAbbrev(ThisIndex)) = UCase(RPCountyStateAbbrev)) Then
                    If UCase(RPCCountyName(ThisIndex)) = UCase(RPCounty) Then
                        EdgeIndex = RPCCountyEdgeCoordsIndex(ThisIndex)
                        Exit For
                    End If
                End If
            Next

            If EdgeIndex = -1 Then
                Exit Sub
            End If

            ' Averages the five stored edge points to get the county center; a closed ring whose
            ' last point repeats its first counts that corner twice.
            For ThisEdge = 0 To 4
                CountyCenterLat = CountyCenterLat + EdgeCoordsArray(EdgeIndex).Lat(ThisEdge)
                CountyCenterLon = CountyCenterLon + EdgeCoordsArray(EdgeIndex).Lon(ThisEdge)
            Next

            ThisCoord.Lat = CountyCenterLat / 5
            ThisCoord.Lon = CountyCenterLon / 5

            Dim ThisFcst As Short

' ThisLat serves only as a pass counter from 1 to 4, and the GoTo below repeats this block once
' per pass.
GetNextRec:
            ThisLat = ThisLat + 1
            Select Case ThisLat
                Case 2, 3, 4
                    ' Each of passes 2 to 4 steps back one record, but never below record 1, so a
                    ' storm with few records repeats its first record in the remaining slots.
                    If CurrentStormthisrecord > 1 Then
                        CurrentStormthisrecord = CurrentStormthisrecord - 1
                    End If
            End Select
            ' Runs before each pass reads FcstLat and FcstLon, so the distances are measured on
            ' that record's forecast track.
            ComputeHrlyPosits()

            ' Starting at 10000 degrees ensures the first forecast hour always becomes the
            ' minimum.
            Fcst12n18n24(ThisLat - 1) = 10000
            For ThisFcst = 0 To 72
                ' Sets LonToLatRatio for this latitude, so longitude differences are scaled to
                ' latitude degrees before distances are compared.
                GetLonLatRatio(FcstLat(ThisFcst))
                Dim dx, dy, ThetaRad, caInDegrees As Single
                dy = Math.Abs(FcstLat(ThisFcst) - ThisCoord.Lat)
                dx = (Math.Abs(FcstLon(ThisFcst) - ThisCoord.Lon)) * LonToLatRatio
                ' A zero east-west offset would divide by zero in the Atan call, so it is replaced
                ' with a tiny value.
                If dx = 0 Then
                    dx = 0.0001
                End If
                ' dx divided by the cosine of the angle is the straight-line distance. For
                ' example, dx 3 and dy 4 give Atan(4/3) = 0.927 and a cosine of 0.6, and 3 / 0.6 =
                ' 5. Despite its name, caInDegrees holds a cosine.
                ThetaRad = Math.Atan(dy / dx)
                caInDegrees = Math.Cos(ThetaRad)
                If dx / caInDegrees < Fcst12n18n24(ThisLat - 1) Then
                    Fcst12n18n24(ThisLat - 1) = dx / caInDegrees
                    ' Only the first pass records CountyCPAHour, so it is the forecast hour of
                    ' closest approach for the current record, not for an earlier one.
                    If ThisLat = 1 Then
                        CountyCPAHour = ThisFcst
                    End If
                End If
            Next
            If ThisLat < 4 Then
                GoTo GetNextRec
            End If
            Dim SumDifferences As Integer
            Dim Points As Short
            Dim Alltowardrisk, allawayfromrisk As Boolean
            Alltowardrisk = True
            allawayfromrisk = True
            ' Walks from the oldest record to the newest, turning degrees into nautical miles
            ' (times 60) and keeping a running average. Slot 3 is the oldest distance alone, and
            ' slot 0 is the mean of all four.
            For ThisIndex = 3 To 0 Step -1
                Points = Points + 1
                Fcst12n18n24(ThisIndex) = Fcst12n18n24(ThisIndex) * 60
                ' SumDifferences is an Integer, so each distance is rounded to whole nautical
                ' miles as it is added.
                SumDifferences = SumDifferences + Fcst12n18n24(ThisIndex)
                DifferenceRollingAvg(ThisIndex) = SumDifferences / Points
                ' allawayfromrisk stays True only if every running average is 50 n.m. or less, and
                ' Alltowardrisk only if every one is 300 n.m. or more.
                If DifferenceRollingAvg(ThisIndex) > 50 Then
                    allawayfromrisk = False
                End If
                If DifferenceRollingAvg(ThisIndex) < 300 Then
                    Alltowardrisk = False
                End If
            Next
            ' Averages that fall strictly from oldest to newest give 1, averages that rise
            ' strictly give 3, and anything else, including ties, gives 2. Example: distances of
            ' 200, 150, 100 and 50 n.m. from oldest to newest give averages of 200, 175, 150 and
            ' 125, so the result is 1.
            If DifferenceRollingAvg(0) < DifferenceRollingAvg(1) Then
                If DifferenceRollingAvg(1) < DifferenceRollingAvg(2) Then
                    If DifferenceRollingAvg(2) < DifferenceRollingAvg(3) Then
                        LocalResult(RPGroup, RPCriteria) = 1
                    Else
                        LocalResult(RPGroup, RPCriteria) = 2
                    End If
                Else
                    LocalResult(RPGroup, RPCriteria) = 2
                End If
            ElseIf DifferenceRollingAvg(0) > DifferenceRollingAvg(1) Then
                If DifferenceRollingAvg(1) > DifferenceRollingAvg(2) Then
                    If DifferenceRollingAvg(2) > DifferenceRollingAvg(3) Then
                        LocalResult(RPGroup, RPCriteria) = 3
                    Else
                        LocalResult(RPGroup, RPCriteria) = 2
                    End If
                Else
                    LocalResult(RPGroup, RPCriteria) = 2
                End If
            Else
                LocalResult(RPGroup, RPCriteria) = 2
            End If
            ' These two overrides come last and win over the trend result, and they cannot both
            ' apply because no average can be at most 50 and at least 300.
            If allawayfromrisk = True Then
                LocalResult(RPGroup, RPCriteria) = 1
            End If
            If Alltowardrisk = True Then
                LocalResult(RPGroup, RPCriteria) = 3
            End If
            Dim DifferenceData As String = ""
            ' The amount text lists the averages from oldest to newest, for example " 200n.m.-->
            ' 175--> 150--> 125".
            DifferenceData = Str(CInt(DifferenceRollingAvg(3))) & "n.m.-->" & Str(CInt(DifferenceRollingAvg(2))) & "-->"
            DifferenceData = DifferenceData & Str(CInt(DifferenceRollingAvg(1))) & "-->" & Str(CInt(DifferenceRollingAvg(0)))
            LocalResultAmount(RPGroup, RPCriteria) = " " & DifferenceData
            ' Restores the saved record and recomputes hourly positions, so later routines see the
            ' current record's track again.
            CurrentStormthisrecord = ThisRecord
            ComputeHrlyPosits()
            CountyCPARelativeMovementDone = True

        Catch myerror As Exception
            Dim Msg As String
            Msg = "error in risk profile routine CountyCPARelativeMovement"
            ' Puts the current record back if an error happened after the record was stepped back.
            If CurrentStormthisrecord <> ThisRecord Then
                CurrentStormthisrecord = ThisRecord
                ComputeHrlyPosits()
            End If
            MsgBox(Msg)
        End Try

    End Sub

    ''' <summary>
    ''' Scores the storm category at the initial advisory wind of the current record and labels the
    ''' amount text by category: above 2 is "major hurricane", 0 is "tropical storm", and any other
    ''' value is "hurricane".
    ''' </summary>
    Sub CurrentCatOfStorm()
        Try
            Dim Advisory1Cat As Single
            Dim AddOnString As String = ""
            Advisory1Cat = mod_TextFunctions.StormCat(Advisory1(CurrentStormthisrecord).InitMaxWind)
            If Advisory1Cat > 2 Then
                AddOnString = " major hurricane"
            Else
                AddOnString = " hurricane"
                If Advisory1Cat = 0 Then
                    AddOnString = " tropical storm"
                End If
            End If
            If RPLocalOrState = "Local" Then
                GetAmountCategory(Advisory1Cat)
                ' The category routine has already put the amount in the result text, so this only
                ' wraps it. On the State path, category 3 becomes " Cat 3 major hurricane".
                LocalResultAmount(RPGroup, RPCriteria) = " Cat " & LocalResultAmount(RPGroup, RPCriteria) _
                          & AddOnString
            Else
                GetAmountCategoryState(Advisory1Cat)
                StateResultAmount(RPGroup, RPCriteria) = " Cat " & StateResultAmount(RPGroup, RPCriteria) _
                   & AddOnString
            End If
            CurrentCatOfStormDone = True

        Catch myerror As Exception
            Dim Msg As String
            Msg = "error in risk profile routine CurrentCatOfStorm"
            MsgBox(Msg)
        End Try

    End Sub

    ''' <summary>
    ''' Picks the first criterion whose range text accepts Amount and stores its index in
    ''' StateResult, or stores StateCriteriaNumParams when none matches. Bounds inside a criterion
    ''' are combined with AND.
    ''' </summary>
    Sub GetAmountCategoryState(ByVal Amount As Single)
        'this routine needs:
        'RPGroup
        'RPCriteria
        'StateCriteriaNumParams
        'StateCriteriaRange
        'sets:
        'StateResult
        'StateResultAmount
        Try
            'okay what we want to do in this routine
            'is to figure out if the current amount
            'falls in one of the ranges in the criteria
            'inrangeofcriteria will be set to true if it does
            'and the result will be in ThisCriteriaResult
            'if the current amount is in range
            'if not, then the result will always be:
            'StateCriteriaNumParams(RPGroup, RPCriteria)
            'this is normally "no impact" if this happens
            Dim NumberOfLocalCriteria, ThisLocalCriteria As Short
            Dim ThisCriteriaResult As Short
            Dim LocalCriteriaRange As String = ""
            Dim LessThanPosition, GreaterThanPosition, LessThanOrEqualPosition, GreaterThanOrEqualPosition As Short
            Dim LessThan, GreaterThan, LessThanOrEqual, GreaterThanOrEqual As Short
            Dim HasLessThan, HasGreaterThan, HasLessThanOrEqual, HasGreaterThanOrEqual, InRangeOfCriteria As Boolean
            NumberOfLocalCriteria = StateCriteriaNumParams(RPGroup, RPCriteria)
            For ThisLocalCriteria = 1 To NumberOfLocalCriteria
                LocalCriteriaRange = StateCriteriaRange(RPGroup, RPCriteria, ThisLocalCriteria)
                ' The "<" and ">" searches also find the first character of "<=" and ">=", which
                ' is why the strict flags are cleared below when the two-character form is
                ' present.
                LessThanPosition = InStr(LocalCriteriaRange, "<")
                GreaterThanPosition = InStr(LocalCriteriaRange, ">")
                LessThanOrEqualPosition = InStr(LocalCriteriaRange, "<=")
                GreaterThanOrEqualPosition = InStr(LocalCriteriaRange, ">=")
                If LessThanPosition > 0 Then
                    HasLessThan = True
                    ' Val reads the leading number from the three characters after the operator,
                    ' so a bound can be at most three characters long and is converted to a Short.
                    ' For example, ">=3<5" gives a lower bound of 3 and an upper bound of 5.
                    LessThan = CShort(Val(Mid(LocalCriteriaRange, LessThanPosition + 1, 3)))
                Else
                    HasLessThan = False
                End If
                If GreaterThanPosition > 0 Then
                    HasGreaterThan = True
                    GreaterThan = CShort(Val(Mid(LocalCriteriaRange, GreaterThanPosition + 1, 3)))
                Else
                    HasGreaterThan = False
                End If
                If LessThanOrEqualPosition > 0 Then
                    HasLessThanOrEqual = True
                    LessThanOrEqual = CShort(Val(Mid(LocalCriteriaRange, LessThanOrEqualPosition + 2, 3)))
                    HasLessThan = False
                    LessThan = 0
                Else
                    HasLessThanOrEqual = False
                End If
                If GreaterThanOrEqualPosition > 0 Then
                    HasGreaterThanOrEqual = True
                    GreaterThanOrEqual = CShort(Val(Mid(LocalCriteriaRange, GreaterThanOrEqualPosition + 2, 3)))
                    HasGreaterThan = False
                    GreaterThan = 0
                Else
                    HasGreaterThanOrEqual = False
                End If
                ' The first failed bound jumps to NotInRange with InRangeOfCriteria False, so a
                ' criterion matches only when every bound it contains holds.
                If HasLessThanOrEqual Then
                    If Amount <= LessThanOrEqual Then
                        InRangeOfCriteria = True
                    Else
                        InRangeOfCriteria = False
                        GoTo NotInRange
                    End If
                End If
                If HasLessThan Then
                    If Amount < LessThan Then
                        InRangeOfCriteria = True
                    Else
                        InRangeOfCriteria = False
                        GoTo NotInRange
                    End If
                End If
                If HasGreaterThan Then
                    If Amount > GreaterThan Then
                        InRangeOfCriteria = True
                    Else
                        InRangeOfCriteria = False
                        GoTo NotInRange
                    End If
                End If
                If HasGreaterThanOrEqual Then
                    If Amount >= GreaterThanOrEqual Then
                        InRangeOfCriteria = True
                    Else
                        InRangeOfCriteria = False
                    End If
                Else
                End If
' A range text with no operator leaves InRangeOfCriteria False, because the flag is False both on
' entry and after every earlier miss, so such a criterion never matches.
NotInRange:
                If InRangeOfCriteria Then
                    ThisCriteriaResult = ThisLocalCriteria
                    GoTo GoodCriteriaFound
                End If
            Next
' Example: Amount 3 with the ranges "<=1", ">1<4" and ">=4" fails the first and passes both bounds
' of the second, so StateResult becomes 2. With zero criteria the loop is skipped and the result
' is 0.
GoodCriteriaFound:
            If InRangeOfCriteria Then
                StateResult(RPGroup, RPCriteria) = ThisCriteriaResult
            Else
                StateResult(RPGroup, RPCriteria) = StateCriteriaNumParams(RPGroup, RPCriteria) 'assume return is not impacted value (normally "no impact")
            End If
            ' The raw amount is stored even when no range matched, and callers add units or words
            ' around it.
            StateResultAmount(RPGroup, RPCriteria) = CStr(Amount)
        Catch myerror As Exception
            Dim Msg As String
            Msg = "error in risk profile routine GetAmountCategoryState"
            MsgBox(Msg)
        End Try

    End Sub

    ''' <summary>
    ''' Measures how much the storm's category could rise between now and the first hour it is
    ''' inside the risk state, then scores the rise with the difference category routines.
    ''' </summary>
    Sub CatOfStormChangeFromCurrent()
        Try
            Dim ThisGroup, ThisCriteria, SaveRPGroup, SaveRPCriteria, FcstCat, Advisory1Cat, AdvisoryCat As Short

            'first, see if state cpa to landfall has been done. If not, need to do it first
            For ThisGroup = 1 To NumberLocalGroups
                ' In Local mode, any criterion that uses the landfall routine is run in its own
                ' group and criterion slot, so its result lands where it is configured. RPGroup
                ' and RPCriteria are then restored for this criterion.
                For ThisCriteria = 1 To NumLocalCriteria(ThisGroup)
                    If RPLocalOrState = "Local" AndAlso UCase(LocalCriteriaRoutine(ThisGroup, ThisCriteria)) = "STATECPAHOURSTOLANDFALL" Then
                        SaveRPGroup = RPGroup
                        SaveRPCriteria = RPCriteria
                        RPGroup = ThisGroup
                        RPCriteria = ThisCriteria
                        If Not StateCPAHoursToLandfallDone Then
                            StateCPAHoursToLandfall()
                        End If
                        RPGroup = SaveRPGroup
                        RPCriteria = SaveRPCriteria
                    End If
                Next
            Next

            ' If the hours are still not known, the routine is run only for CPAHoursToLandfall.
            ' The DontWantResults flag makes it stop before writing results or setting its Done
            ' flag, so it runs again on a later call.
            If Not StateCPAHoursToLandfallDone Then
                DontWantResults = True
                StateCPAHoursToLandfall()
                DontWantResults = False
            End If

            AdvisoryCat = mod_TextFunctions.StormCat(Advisory1(CurrentStormthisrecord).InitMaxWind)
            Advisory1Cat = AdvisoryCat
            ' A value of 0 or 73 (no landfall) or anything above 72 searches the full 72 forecast
            ' hours. A negative value skips the search and leaves the change at 0.
            Dim HoursCpaToLandfall As Short = CPAHoursToLandfall
            If HoursCpaToLandfall = 0 Then
                HoursCpaToLandfall = 72 'obviouly not in state within 72 hours
            End If
            If HoursCpaToLandfall > 72 Then
                HoursCpaToLandfall = 72
            End If
            ' ThisGroup is reused as the forecast hour, and Advisory1Cat becomes the highest
            ' category from hour 1 through the landfall hour.
            For ThisGroup = 1 To HoursCpaToLandfall
                FcstCat = mod_TextFunctions.StormCat(MaxWind(ThisGroup))
                If FcstCat > Advisory1Cat Then
                    Advisory1Cat = FcstCat
                End If
            Next
            Dim DifferenceCat As Single
            ' The difference is never negative because the highest category starts at the current
            ' one. Example: current category 1 and a forecast peak of 3 before landfall give 2,
            ' and the State path then shows " Increase to 3".
            DifferenceCat = Advisory1Cat - AdvisoryCat
            If RPLocalOrState = "Local" Then
                GetDifferenceCategory(DifferenceCat)
                If DifferenceCat > 0 Then
                    LocalResultAmount(RPGroup, RPCriteria) = " " & LocalResultAmount(RPGroup, RPCriteria) _
                              & " to" & Str(Advisory1Cat)
                End If
            Else
                GetDifferenceCategoryState(DifferenceCat)
                If DifferenceCat > 0 Then
                    StateResultAmount(RPGroup, RPCriteria) = " " & StateResultAmount(RPGroup, RPCriteria) _
                       & " to" & Str(Advisory1Cat)
                End If
            End If
            CatOfStormChangeFromCurrentDone = True

        Catch myerror As Exception
            Dim Msg As String
            Msg = "error in risk profile routine CatOfStormChangeFromCurrent"
            MsgBox(Msg)
        End Try

    End Sub

    ''' <summary>
    ''' Finds the first forecast hour from 0 to 72 whose position falls inside the union of all
    ''' counties in the allowed states. It stores that hour, less RPRealTimeDiff, in
    ''' CPAHoursToLandfall and then scores it unless DontWantResults is set.
    ''' </summary>
    Sub StateCPAHoursToLandfall()
        Dim NoLandfall As Boolean
        Dim m As Short = 10
        ' All shapes and test points use minus longitude and latitude, both times m, so the county
        ' outlines and track points are in the same plane. The region starts as a 0.1-unit square
        ' built from the hour-0 position.
        Dim _rect As New RectangleF(FcstLon(0) * m, TempFcstLat(0) * m, 0.1, 0.1)
        Dim _reg As New Region(_rect)
        Try
            Dim LandfallHour, x, y As Single
            Dim ThatCounty, EdgeIndex, ThisEdge As Short
            Dim pth As Drawing2D.GraphicsPath
            Dim pnt1, pnt2 As PointF
            Dim InValidPoint As Boolean
            For ThatCounty = 1 To RPCCounties
                pth = New Drawing2D.GraphicsPath()
                pnt1 = New PointF()
                pnt2 = New PointF
                ' A county counts only if its uppercased state abbreviation appears anywhere in
                ' StateCriteriaRoutineStatesAllowed, because this is a substring search.
                InValidPoint = InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(ThatCounty))) = 0
                If InValidPoint Then
                    GoTo NextCounty
                End If

                EdgeIndex = RPCCountyEdgeCoordsIndex(ThatCounty)
                ' Four segments join edge points 0 through 4, and CloseFigure then links the last
                ' point back to the first before the outline is unioned into the region.
                For ThisEdge = 0 To 3
                    pnt1.X = -EdgeCoordsArray(EdgeIndex).Lon(ThisEdge) * m
                    pnt1.Y = EdgeCoordsArray(EdgeIndex).Lat(ThisEdge) * m
                    pnt2.X = -EdgeCoordsArray(EdgeIndex).Lon(ThisEdge + 1) * m
                    pnt2.Y = EdgeCoordsArray(EdgeIndex).Lat(ThisEdge + 1) * m
                    If pnt1.X < 200 Or pnt1.Y < 200 Or _
                    pnt2.Y < 200 Or pnt2.X < 200 Then
                        x = 1
                    End If
                    pth.AddLine(pnt1, pnt2)
                Next
                pth.CloseFigure()
                _reg.Union(pth)
NextCounty:
                pth.Dispose()
            Next

            ' 73 marks "no hour found yet" and lets the test below keep only the first hour inside
            ' the region.
            LandfallHour = 73

            For ThatCounty = 0 To 72
                x = (-FcstLon(ThatCounty)) * m
                y = FcstLat(ThatCounty) * m
                ' Only the first hit is kept, so LandfallHour ends up holding the first forecast hour
                ' from 0 to 72 whose point lies inside the state region.
                If LandfallHour > 72 AndAlso _reg.IsVisible(x, y) Then
                    LandfallHour = ThatCounty
                End If
            Next
            If LandfallHour > 72 Then
                NoLandfall = True
                LandfallHour = 73
            Else
                ' Example: a first inside hour of 30 with an RPRealTimeDiff of 3 gives 27.
                LandfallHour = LandfallHour - RPRealTimeDiff
            End If
            ' With no landfall, 73 is stored and later scored, but the amount text is replaced
            ' with the ">72 hrs" wording.
            CPAHoursToLandfall = CInt(LandfallHour)
            ' The early exit skips result writing and the Done flag, but Finally still disposes
            ' the region.
            If DontWantResults Then
                Exit Sub
            End If
            If RPLocalOrState = "Local" Then
                GetAmountCategory(LandfallHour)
                If NoLandfall Then
                    LocalResultAmount(RPGroup, RPCriteria) = " >72 hrs or not in " & RiskStateAbbrev
                Else
                    LocalResultAmount(RPGroup, RPCriteria) = " " & LocalResultAmount(RPGroup, RPCriteria) & " hrs"
                End If
            Else
                GetAmountCategoryState(LandfallHour)
                If NoLandfall Then
                    StateResultAmount(RPGroup, RPCriteria) = " >72 hrs or not in " & RiskStateAbbrev
                Else
                    StateResultAmount(RPGroup, RPCriteria) = " " & StateResultAmount(RPGroup, RPCriteria) & " hrs"
                End If
            End If
            StateCPAHoursToLandfallDone = True
        Catch myerror As Exception
            Dim Msg As String
            Msg = "error in risk profile routine StateCPAHoursToLandfall"
            MsgBox(Msg)
        Finally
            _reg.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Scores only the sign of Amount. The numbers in the range text are ignored, and a criterion
    ''' matches by containing "&lt;" for a fall, "&gt;" for a rise or "=" for no change.
    ''' </summary>
    Sub GetDifferenceCategoryState(ByVal Amount As Single)
        'this routine needs:
        'RPGroup
        'RPCriteria
        'StateCriteriaNumParams
        'StateCriteriaRange
        'sets:
        'StateResult
        'StateResultAmount
        Try
            'okay what we want to do in this routine
            'is to figure out if the current amount
            'falls in one of the ranges in the criteria
            'inrangeofcriteria will be set to true if it does
            'and the result will be in ThisCriteriaResult
            'if the current amount is in range
            'if not, then the result will always be:
            'StateCriteriaNumParams(RPGroup, RPCriteria)
            'this is normally "no impact" if this happens
            Dim NumberOfLocalCriteria, ThisLocalCriteria As Short
            Dim ThisCriteriaResult As Short
            Dim LocalCriteriaRange As String = ""
            Dim LessThanPosition, GreaterThanPosition, EqualPosition As Short
            Dim HasLessThan, HasGreaterThan, HasEqual, InRangeOfCriteria As Boolean
            NumberOfLocalCriteria = StateCriteriaNumParams(RPGroup, RPCriteria)
            For ThisLocalCriteria = 1 To NumberOfLocalCriteria
                LocalCriteriaRange = StateCriteriaRange(RPGroup, RPCriteria, ThisLocalCriteria)
                LessThanPosition = InStr(LocalCriteriaRange, "<")
                GreaterThanPosition = InStr(LocalCriteriaRange, ">")
                EqualPosition = InStr(LocalCriteriaRange, "=")
                If LessThanPosition > 0 Then
                    HasLessThan = True
                Else
                    HasLessThan = False
                End If
                If GreaterThanPosition > 0 Then
                    HasGreaterThan = True
                Else
                    HasGreaterThan = False
                End If
                If EqualPosition > 0 Then
                    HasEqual = True
                Else
                    HasEqual = False
                End If
                ' The tests run in the order "<", ">", "=", and the first criterion that fits
                ' wins. A range such as "<=" contains both "<" and "=", so it matches a fall or no
                ' change.
                If HasLessThan Then
                    If Amount < 0 Then
                        InRangeOfCriteria = True
                        ThisCriteriaResult = ThisLocalCriteria
                        Exit For
                    End If
                End If
                If HasGreaterThan Then
                    If Amount > 0 Then
                        InRangeOfCriteria = True
                        ThisCriteriaResult = ThisLocalCriteria
                        Exit For
                    End If
                End If
                If HasEqual Then
                    If Amount = 0 Then
                        InRangeOfCriteria = True
                        ThisCriteriaResult = ThisLocalCriteria
                        Exit For
                    End If
                End If
            Next
            ' Example: the ranges "<", "=" and ">" with Amount 2 give StateResult 3. An Amount
            ' that matches no criterion gets StateCriteriaNumParams.
            If InRangeOfCriteria Then
                StateResult(RPGroup, RPCriteria) = ThisCriteriaResult
            Else
                StateResult(RPGroup, RPCriteria) = StateCriteriaNumParams(RPGroup, RPCriteria) 'assume return is not impacted value (normally "no impact")
            End If
            ' The amount text is only a word for the sign, and callers may add the new category
            ' after it.
            Select Case Amount
                Case Is > 0
                    StateResultAmount(RPGroup, RPCriteria) = "Increase"
                Case 0
                    StateResultAmount(RPGroup, RPCriteria) = "No change"
                Case Is < 0
                    StateResultAmount(RPGroup, RPCriteria) = "Decrease"
            End Select

        Catch myerror As Exception
            Dim Msg As String
            Msg = "error in risk profile routine GetDifferenceCategory"
            MsgBox(Msg)
        End Try


    End Sub
    ''' <summary>
    ''' Measures how many mph the highest forecast wind of this advisory must still rise to reach
    ''' the category above the highest forecast category, with the target capped at 5.
    ''' </summary>
    Sub WithinMPHOfNextCat()
        Try
            Dim Advisory1Cat As Short = MaxForecastCatThisAdvisory + 1
            If Advisory1Cat > 5 Then
                Advisory1Cat = 5
            End If

            Dim WindAvisory1, WindForNextCat As Short
            ' The factor 1.1508 converts knots to mph and the result is rounded to a whole number.
            ' For example, 85 kt becomes 98 mph.
            WindAvisory1 = CInt(MaxForecastWindThisAdvisory * 1.1508)
            ' Winds under 75 mph always aim at category 1, whatever category the forecast
            ' reported.
            If WindAvisory1 < 75 Then
                Advisory1Cat = 1
            End If
            ' A target outside 1 to 5 leaves WindForNextCat at 0, so the difference below becomes
            ' negative and is set to 0.
            Select Case Advisory1Cat
                Case 1
                    WindForNextCat = 75
                Case 2
                    WindForNextCat = 96
                Case 3
                    WindForNextCat = 111
                Case 4
                    WindForNextCat = 131
                Case 5
                    WindForNextCat = 155
            End Select
            Dim DifferenceWind As Single
            ' Example: 98 mph with a highest forecast category of 2 aims at category 3, giving 111
            ' - 98 = 13 and the text "13 mph from Cat 3". A storm already above the threshold is
            ' given 0.
            DifferenceWind = WindForNextCat - WindAvisory1
            If DifferenceWind < 0 Then
                DifferenceWind = 0
            End If

            If RPLocalOrState = "Local" Then
                GetAmountCategory(DifferenceWind)
                LocalResultAmount(RPGroup, RPCriteria) = " " & LocalResultAmount(RPGroup, RPCriteria) _
                          & " mph from Cat" & Str(Advisory1Cat)
            Else
                GetAmountCategoryState(DifferenceWind)
                StateResultAmount(RPGroup, RPCriteria) = " " & StateResultAmount(RPGroup, RPCriteria) _
                   & " mph from Cat" & Str(Advisory1Cat)
            End If
            WithinMPHOfNextCatDone = True

        Catch myerror As Exception
            Dim Msg As String
            Msg = "error in risk profile routine CatOfStormChangeFromCurrent"
            MsgBox(Msg)
        End Try

    End Sub


End Module
