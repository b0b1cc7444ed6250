' Scores one profile county for the current criterion and writes a category number to LocalResult
' and a text to LocalResultAmount, both indexed by RPGroup and RPCriteria.
' CountyStrikeProbRelative scales each of 63 probabilities by a radius that shrinks with forecast
' travel time, then grades the county's begin and end elements against the largest scaled value.
' CountyStrikeProbAbsoluteChange blends 64-kt probabilities at those two elements by the county
' weight and compares this advisory with the previous one through GetDifferenceCategory.
' CountyCPAMaxWindMph tests the county's edge points against the 34, 50 and 64 kt wind edges at
' each forecast step and reports the highest wind found in mph. Each routine sets its Done flag
' only when its Try block reaches the end.
Option Strict Off
Option Explicit On

Partial Module RiskProfile

    ''' <summary>
    ''' Grades the profile county as Very High, High, Medium or Low by comparing its begin and end
    ''' probability elements with PctMax, the largest radius-scaled probability. It writes N/A when
    ''' the county is not in the probability county list.
    ''' </summary>
    Sub CountyStrikeProbRelative()

        'adapted from probrel both of them creates from probability contours product
        'a criteria of greatest values (low, medium, high, very high) and associated risk values

        Dim PctOfMax(63) As Short ' MODEL PROBABILITIES STORED IN ADVISORY1
        ' Starts at 0. If every scaled value is 0 it stays 0, and the county ratio below is
        ' skipped.
        Dim PctMax As Short ' current absolute max at allllll county centers
        Dim NumProb As Short  ' GENERAL COUNTER
        Dim RPCountyElement As Short
        Dim RPCountyBeginElement As Short ' RPCounty array element number
        Dim RPCountyEndElement As Short  ' small value big value when contours cross like TS watch/warnings
        Dim BeginPctWeight As Short
        Dim EndPctWeight As Short
        Dim MaxWindRadiusNM As Single
        Dim ProbMinutes As Short
        Dim myTest As Short
        Dim FcstLatDifference As Single
        Dim FcstLonDifference As Single
        Dim FcstLatCtr As Single
        Dim ProbTimeToCPA As Short
        Dim FcstProbMinutes As Short
        Dim ProbHour As Short
        Dim PeakPctMax1 As Short ' PeakPctMax as of second element
        Dim PeakPctMaxnum1 As Short
        Dim PeakPctMaxnumBegin1 As Short
        Dim PeakPctMaxnumEnd As Short
        ' True only when the county weight is exactly 50, so the begin and end weights are equal.
        Dim OrderFirstLast As Boolean ' to determine which dominates value or begin/end
        ' CountyPctMaxValue would be greatest of, value, begin, end
        Dim AngleInRadians As Single
        Dim AngleCosine As Single
        Dim MyProbRoundUp As Short
        Dim MyPeakPCTMaxNum As Single
        Dim FoundRPCounty As Boolean
        Dim OneHundredPercentIncluded As Boolean
        Dim SelectedCountyName As String = ""
        Dim OneCounty As String = ""

        Try

            mod_MapRoutines.GetLonLatRatio(FcstLat(0))
            PctMax = 0

            For NumProb = 1 To 63
                If NumProb = 1 Then
                    If Advisory1(CurrentStormThisRecord).Probability(NumProb) = 101 Then
                        OneHundredPercentIncluded = True
                    End If
                End If

                ' find lat and lon difference bewteen current and pct max
                FcstLatDifference = Math.Abs(FcstLat(0) - ProbLoc(NumProb).Lat)
                ' GetLonLatRatio gets the mean latitude of the two points before LonToLatRatio is
                ' applied to the longitude gap.
                FcstLatCtr = (FcstLat(0) + ProbLoc(NumProb).Lat) / 2
                mod_MapRoutines.GetLonLatRatio(FcstLatCtr)
                FcstLonDifference = Math.Abs(FcstLon(0) - ProbLoc(NumProb).Lon) * LonToLatRatio
                ' lat/lon to minutes conversion
                If FcstLonDifference = 0 Then ' tangent divide by zero
                    ' Without this guard the Atan below would divide by zero. When both gaps are
                    ' zero the distance rounds to 0 minutes.
                    FcstLonDifference = 0.0001 ' approximate
                End If

                ' Dividing the longitude gap by the cosine of this angle gives the straight-line
                ' hypotenuse. For example, gaps of 3 and 4 give a cosine of 0.8 and 4/0.8 = 5
                ' degrees, which is 300 minutes.
                AngleInRadians = System.Math.Atan(FcstLatDifference / FcstLonDifference)
                AngleCosine = System.Math.Cos(AngleInRadians)
                ' The distance is converted to minutes and then rounded:
                ' 5.4 degrees becomes 5.4 * 60 = 324 minutes.
                FcstProbMinutes = CInt(FcstLonDifference / AngleCosine * 60)

                ProbMinutes = 0
                ProbTimeToCPA = 0
                ' Adds the StormSpeed steps until the running sum reaches the distance.
                ' ProbTimeToCPA becomes the 1-based step where it first does.
                For ProbHour = 1 To 72
                    ProbMinutes = ProbMinutes + StormSpeed(ProbHour)
                    If ProbMinutes >= FcstProbMinutes Then
                        ProbTimeToCPA = ProbHour
                        Exit For
                    End If
                Next ProbHour
                ' Without this, a distance not reached within 72 steps would leave ProbTimeToCPA
                ' at 0 and pick the widest radius of 100 instead of the narrowest of 10.
                If ProbMinutes < FcstProbMinutes Then
                    ProbTimeToCPA = 72
                End If

                ' next choose wind diameter for probability forecast
                Select Case ProbTimeToCPA
                    ' The radius falls from 100 toward 10 and is linear within each 12-step band,
                    ' reaching the band's base value at its last step. For example, step 18 gives
                    ' 35 + 6*25/12 = 47.5, and step 12 gives 60.
                    Case Is <= 0
                        MaxWindRadiusNM = 100
                    Case 1 To 12
                        MaxWindRadiusNM = 60 + (12 - ProbTimeToCPA) * (40 / 12)
                    Case 13 To 24
                        MaxWindRadiusNM = 35 + (24 - ProbTimeToCPA) * (25 / 12)
                    Case 25 To 36
                        MaxWindRadiusNM = 20 + (36 - ProbTimeToCPA) * (15 / 12)
                    Case 37 To 48
                        MaxWindRadiusNM = 13 + (48 - ProbTimeToCPA) * (7 / 12)
                    Case 49 To 60
                        MaxWindRadiusNM = 11 + (60 - ProbTimeToCPA) * (2 / 12)
                    Case Is > 60
                        MaxWindRadiusNM = 10
                End Select

                ' compute the distance from edge ie maxwindradiusnm-fcstprobctrdistancenm
                ' divide
                ' compute value as 100 - (distanceratio)*100
                PctOfMax(NumProb) = Advisory1(CurrentStormThisRecord).Probability(NumProb) / MaxWindRadiusNM * 100
                ' The probability over the radius, in percent, is rounded into a Short. For
                ' example, 30 with radius 47.5 gives 63, while 60 with radius 10 gives 600, which
                ' is capped to 100 here.
                If PctOfMax(NumProb) > 100 Then
                    PctOfMax(NumProb) = 100
                End If
                ' find PctOfMax
                If PctOfMax(NumProb) > PctMax Then
                    ' After the loop PctMax is the largest capped value over all 63 elements and
                    ' is the denominator for the county grades.
                    PctMax = PctOfMax(NumProb)
                End If
            Next NumProb

            ' to keep from asking for county data not initialized for prob forecasts

            'adapted from  MyProbRelativeRank
            ' use RPCountyPctBoundriesValues - get the contour crossing values
            ' find least contour for begin/end covers or crosses
            ' delete crossings to outer contours
            ' be sure vars begin vars are filled with real numbers
            ' be sure you use RPCountyNameTemp

            ' same thing is use RPCpatype as the index basis

            ' make sure that dos probability data is associated with selected county
            For NumProb = 1 To ProbCounties
                ' Both sides are upper-cased here, so neither the name nor the state test depends
                ' on stored case.
                SelectedCountyName = UCase(ProbCountyName(NumProb))
                OneCounty = UCase(RPCounty)
                ' The match succeeds when the states agree and the profile county contains the
                ' probability county name, ignoring case. The first listed name found as a substring wins.
                If UCase(RPCountyStateAbbrev) = UCase(ProbCountyStateAbbrev(NumProb)) And InStr(OneCounty, SelectedCountyName) <> 0 Then
                    FoundRPCounty = True
                    RPCountyElement = NumProb
                    Exit For
                End If
            Next
            ' The value 999 falls outside 1 to 4, so it is reset to 0 below and first graded Low,
            ' then the text is replaced with N/A.
            If FoundRPCounty = False Then
                PeakPctMaxnum1 = 999
            Else
                RPCountyBeginElement = CShort(ProbCountyBegin(RPCountyElement))  ' element number of west most county
                RPCountyEndElement = CShort(ProbCountyEnd(RPCountyElement))      ' element number of east most county

                ' The weight is the end element's share in percent and begin gets the rest. Weight
                ' 30 gives begin 70 and end 30, so begin dominates.
                BeginPctWeight = 100 - ProbCountyPctWeight(RPCountyElement)
                EndPctWeight = ProbCountyPctWeight(RPCountyElement)
                If BeginPctWeight >= EndPctWeight Then
                    ' PeakPctMax1 holds the element number of the heavier side, not a percent. A
                    ' tie picks the begin element.
                    PeakPctMax1 = RPCountyBeginElement
                Else
                    PeakPctMax1 = RPCountyEndElement
                End If
                If BeginPctWeight = EndPctWeight Then
                    OrderFirstLast = True
                End If

                ' find the max(capped at 100) probability at each contour
                ' first find highest probabilty at west county and east county and save each
                For NumProb = 1 To 63 Step 1
                    ' Only the county's begin and end elements are graded. When they are the same
                    ' element, both assignments below receive the same grade.
                    If NumProb = RPCountyBeginElement Or NumProb = RPCountyEndElement Then
                        If PctMax > 0 Then
                            ' If PctMax is 0, MyProbRoundUp keeps its earlier value, 0 on the
                            ' first pass, and the grade is 4. For example, 45 over a max of 60
                            ' gives 75, which is grade 2.
                            MyProbRoundUp = PctOfMax(NumProb) / PctMax * 100
                        End If
                        MyTest = MyProbRoundUp
                        ' Bands: 80 and up gives 1, 60 to 79 gives 2, 40 to 59 gives 3, and below
                        ' 40 gives 4. A lower number means a higher grade.
                        If MyTest >= 80 Then
                            PeakPctMaxNum1 = 1
                        ElseIf MyTest >= 60 And MyProbRoundUp < 80 Then
                            PeakPctMaxNum1 = 2
                        ElseIf MyTest >= 40 And MyProbRoundUp < 60 Then
                            PeakPctMaxNum1 = 3
                        ElseIf MyTest < 40 Then
                            PeakPctMaxNum1 = 4
                        End If

                        If NumProb = RPCountyBeginElement Then
                            PeakPctMaxNumBegin1 = PeakPctMaxNum1
                        End If
                        If NumProb = RPCountyEndElement Then
                            PeakPctMaxNumEnd = PeakPctMaxNum1
                        End If
                    End If
                Next NumProb

                ' now do output: the random sub will give answer asked for:
                ' random number sub needs to know PeakPctMaxNumBegin1 and PeakPctMaxNumEnd
                If OrderFirstLast = True Then
                    ' On equal weights the larger grade number is kept, which is the lower
                    ' category. The begin grade wins when both are equal.
                    If PeakPctMaxNumBegin1 >= PeakPctMaxNumEnd Then
                        PeakPctMaxNum1 = PeakPctMaxNumBegin1
                    Else
                        PeakPctMaxNum1 = PeakPctMaxNumEnd
                    End If
                Else
                    ' Otherwise the grade of the heavier-weighted side is used.
                    If RPCountyBeginElement = PeakPctMax1 Then
                        PeakPctMaxNum1 = PeakPctMaxNumBegin1
                    Else
                        PeakPctMaxNum1 = PeakPctMaxNumEnd
                    End If
                End If
            End If

            ' find maxvalue that could possibly be assigned
            ' put that value in maxpossiblemphnum
            MyPeakPCTMaxNum = PeakPctMaxNum1
            ' Any value outside 1 to 4, such as 999, becomes 0, which the Select treats the same
            ' as 4.
            If MyPeakPCTMaxNum > 4 Then
                MyPeakPCTMaxNum = 0
            End If

            Select Case MyPeakPCTMaxNum
                Case Is = 1
                    LocalResultAmount(RPGroup, RPCriteria) = " Red =Very High"
                    LocalResult(RPGroup, RPCriteria) = 1
                Case Is = 2
                    LocalResultAmount(RPGroup, RPCriteria) = " Yellow =High"
                    LocalResult(RPGroup, RPCriteria) = 2
                Case Is = 3
                    LocalResultAmount(RPGroup, RPCriteria) = " Blue =Medium"
                    LocalResult(RPGroup, RPCriteria) = 3
                ' Grades 4 and 0 store LocalResult 3, the same number used for Medium.
                Case 4, 0
                    LocalResultAmount(RPGroup, RPCriteria) = " White =Low"
                    LocalResult(RPGroup, RPCriteria) = 3
            End Select

            ' out of counties
            If FoundRPCounty = False Then
                ' Only the text is replaced. LocalResult keeps the 3 set by the Low branch.
                LocalResultAmount(RPGroup, RPCriteria) = " N/A"
            End If

            CountyStrikeProbRelativeDone = True

        Catch ex As Exception
            ' The message box is the only handling. The Done flag stays unset, and results written
            ' before the error remain.
            Dim Msg As String
            Msg = "error in risk profile routine CountyStrikeProbRelative"
            MsgBox(Msg)
        End Try

    End Sub

    ''' <summary>
    ''' Reports how the county's weighted 64-kt wind probability changed since the previous
    ''' advisory. It ranks the change through GetDifferenceCategory and writes an Increased,
    ''' Decreased or Remained same text.
    ''' </summary>
    Sub CountyStrikeProbAbsoluteChange()

        'adapted from probrel
        Dim FoundRPCounty As Boolean
        Dim RPCountyElement As Short
        Dim LatestProb64, PreviousProb64 As Single
        Dim CountyProbAbsoluteRel64 As Single
        Dim RPCountyBeginElement, RPCountyEndElement, BeginProb64, EndProb64 As Short
        Dim EndWeight, BeginWeight As Single
        Dim NumProb As Short
        Dim LocalRankRel64kt As String = ""
        Dim StateOne As String = ""
        Dim SelectedCountyName As String = ""
        Dim OneCounty As String = ""

        Try

            For NumProb = 1 To ProbCounties ' of counties according to wfo sent probabilities from sparc
                SelectedCountyName = UCase(ProbCountyName(NumProb))
                OneCounty = UCase(RPCounty)
                StateOne = UCase(RPCountyStateAbbrev)

                ' Only the profile state is upper-cased here, so a match needs
                ' ProbCountyStateAbbrev stored in upper case.
                If StateOne = ProbCountyStateAbbrev(NumProb) Then
                    If InStr(OneCounty, SelectedCountyName) <> 0 Then
                        FoundRPCounty = True
                        RPCountyElement = NumProb
                        Exit For
                    End If
                End If
            Next

            If FoundRPCounty = False Then
                ' CountyProbAbsoluteRel64 stays 0 in this case and LatestProb64 stays 0, so the
                ' text becomes N/A and the rank stays 3.
                LocalResult(RPGroup, RPCriteria) = 3 ' use the least instead of the greatest criteria settings 
            Else
                RPCountyBeginElement = CShort(ProbCountyBegin(RPCountyElement))
                RPCountyEndElement = CShort(ProbCountyEnd(RPCountyElement))
                ' The weights are fractions of 1. Weight 25 gives 0.75 and 0.25, so begin 40 and
                ' end 80 blend to 30 + 20 = 50.
                BeginWeight = (100 - ProbCountyPctWeight(RPCountyElement)) / 100
                EndWeight = ProbCountyPctWeight(RPCountyElement) / 100

                BeginProb64 = Advisory1(CurrentStormThisRecord).WindProb64kt(RPCountyBeginElement)
                EndProb64 = Advisory1(CurrentStormThisRecord).WindProb64kt(RPCountyEndElement)
                ' CInt rounds the blend to a whole percent before it is stored.
                LatestProb64 = CInt(BeginProb64 * BeginWeight + EndProb64 * EndWeight) 'least latest adv

                If CurrentStormThisRecord > 1 Then
                    BeginProb64 = Advisory1(CurrentStormThisRecord - 1).WindProb64kt(RPCountyBeginElement)
                    EndProb64 = Advisory1(CurrentStormThisRecord - 1).WindProb64kt(RPCountyEndElement)
                Else
                    ' The first record has no previous advisory. The jump leaves both the previous
                    ' value and the difference at 0, so the text reads Remained same.
                    LocalResult(RPGroup, RPCriteria) = 3
                    GoTo TN340
                End If

                PreviousProb64 = CInt(BeginProb64 * BeginWeight + EndProb64 * EndWeight)

                ' A positive value means the probability rose since the previous advisory.
                CountyProbAbsoluteRel64 = LatestProb64 - PreviousProb64

                ' Only the rank it stores in LocalResult survives. Its text is overwritten below,
                ' and the rank is forced to 3 when LatestProb64 is under 3.
                GetDifferenceCategory(CountyProbAbsoluteRel64)
            End If
TN340:
            If CountyProbAbsoluteRel64 > 0 Then
                ' Str adds a leading space to non-negative numbers, so 20 to 35 reads " Increased
                ' 20% to 35%".
                LocalRankRel64kt = " Increased" & Str(PreviousProb64) & "% to" & Str(LatestProb64) & "%"
            ElseIf CountyProbAbsoluteRel64 < 0 Then
                LocalRankRel64kt = " Decreased" & Str(PreviousProb64) & "% to" & Str(LatestProb64) & "%"
            ElseIf CountyProbAbsoluteRel64 = 0 Then
                LocalRankRel64kt = " Remained same"
            End If

            If FoundRPCounty = False Then
                LocalRankRel64kt = " N/A"
            End If

            LocalResultAmount(RPGroup, RPCriteria) = LocalRankRel64kt

            ' A latest blended probability under 3 percent forces the lowest rank whatever the
            ' change was.
            If LatestProb64 < 3 Then
                LocalResult(RPGroup, RPCriteria) = 3
            End If

            CountyStrikeProbAbsoluteChangeDone = True

        Catch ex As Exception
            Dim Msg As String
            Msg = "error in risk profile routine CountyStrikeProbAbsoluteChange"
            MsgBox(Msg)
        End Try

    End Sub

    ''' <summary>
    ''' Picks the first criteria parameter whose symbol matches the sign of Amount: "&lt;" for
    ''' negative, "&gt;" for positive, "=" for zero. Its 1-based position is stored as LocalResult.
    ''' With parameters "&lt;0", "=0" and "&gt;0", an Amount of 5 gives 3.
    ''' </summary>
    Sub GetDifferenceCategory(ByVal Amount As Single)

        'this routine designed to decide if amount difference of probabilities are * , = , or -
        'adapted from MyMaxMinuteRangeRank

        Dim CriteriaElementFound As Short
        Dim NumRank As Short
        Dim RankElementFound As Boolean
        Dim RankLeftBracketInd As Boolean
        Dim RankRightBracketInd As Boolean
        Dim RankEqualsSignInd As Boolean
        Dim LeftBracket As Short
        Dim RightBracket As Short
        Dim EqualsSign As Short

        Dim CriteriaRange As String ' single param or multiple like <x,=x,>x

        Try

            CriteriaRange = ""

            ' With zero parameters the loop does not run, and LocalResult becomes that count of 0.
            For NumRank = 1 To LocalCriteriaNumParams(RPGroup, RPCriteria)
                CriteriaRange = LocalCriteriaRange(RPGroup, RPCriteria, NumRank)
                LeftBracket = InStr(CriteriaRange, "<")
                RightBracket = InStr(CriteriaRange, ">")
                EqualsSign = InStr(CriteriaRange, "=")

                If LeftBracket > 0 Then
                    RankLeftBracketInd = True
                Else
                    RankLeftBracketInd = False
                End If

                If RightBracket > 0 Then
                    RankRightBracketInd = True
                Else
                    RankRightBracketInd = False
                End If
                If EqualsSign > 0 Then
                    RankEqualsSignInd = True
                Else
                    RankEqualsSignInd = False
                End If

                ' A parameter may hold several symbols and is tested "<", then ">", then "=". A
                ' "<=" parameter therefore matches both negative and zero amounts.
                If RankLeftBracketInd = True Then
                    If Amount < 0 Then
                        RankElementFound = True
                        CriteriaElementFound = NumRank
                        Exit For
                    End If
                End If

                If RankRightBracketInd = True Then
                    If Amount > 0 Then
                        RankElementFound = True
                        CriteriaElementFound = NumRank
                        Exit For
                    End If
                End If

                If RankEqualsSignInd = True Then
                    If Amount = 0 Then
                        RankElementFound = True
                        CriteriaElementFound = NumRank
                        Exit For
                    End If
                End If
            Next NumRank

            If RankElementFound = True Then
                LocalResult(RPGroup, RPCriteria) = CriteriaElementFound
            Else
                ' When nothing matches, the last parameter's position is used.
                LocalResult(RPGroup, RPCriteria) = LocalCriteriaNumParams(RPGroup, RPCriteria)
            End If

            ' This text only remains when the caller does not overwrite LocalResultAmount
            ' afterward.
            Select Case Amount
                Case Is > 0
                    LocalResultAmount(RPGroup, RPCriteria) = "Increase"
                Case Is = 0
                    LocalResultAmount(RPGroup, RPCriteria) = "No change"
                Case Is < 0
                    LocalResultAmount(RPGroup, RPCriteria) = "Decrease "
            End Select

        Catch ex As Exception
            Dim Msg As String
            Msg = "error in risk profile routine GetDifferenceCategory"
            MsgBox(Msg)
        End Try

    End Sub

    ''' <summary>
    ''' For each forecast step 0 to 72 and each wind threshold, flags the county when one of its
    ''' five edge points lies inside the wind edge in that point's direction. It then asks
    ''' WindHereFromAZRAN for the wind at the nearest point, keeps the largest value in knots and
    ''' reports it in mph.
    ''' </summary>
    Sub CountyCPAMaxWindMph()

        Dim EdgeDistance As Single
        Dim LocalMaxWind As Short
        Dim MyMaxWind As Short
        Dim MaxWindKts As Short
        Dim MaxWind As Single
        Dim Dif1 As Single
        Dim Diftemp As Short
        Dim MinDistanceToStormCounty As Single
        Dim LocalMaxWindMPH As Short
        Dim MinDirThree As Single
        Dim MyEdge As Single
        Dim MyProbCounty As Short
        Dim EdgeDir As Short
        Dim EdgeLat As Single
        Dim EdgeLon As Single
        Dim EdgePt As Short
        Dim EdgeLatCtr As Single
        Dim EdgeLatDifference As Single
        Dim EdgeLonDifference As Single
        Dim EdgeAngleInRadians As Single
        Dim EdgeAngleCosine As Single
        Dim EdgeProbCounty As Single
        Dim FcstAdv As Short
        Dim FoundPos As Short
        Dim DistRangeToEdge As Short
        Dim EastMostPerEdgePt As Short
        Dim WestMostPerEdgePt As Short
        Dim ProbPct As Short
        Dim LatDirectionDegrees As Single
        Dim LonDirectionDegrees As Short

        Try

            ' The value -1 marks no match. The sub then exits without writing a result or setting
            ' the Done flag.
            FoundPos = -1
            For EdgeDir = 1 To RPCCounties
                If UCase(RPCCountyStateAbbrev(EdgeDir)) = UCase(RPCountyStateAbbrev) Then
                    If UCase(RPCCountyName(EdgeDir)) = UCase(RPCounty) Then
                        FoundPos = RPCCountyEdgeCoordsIndex(EdgeDir)
                        Exit For
                    End If
                End If
            Next
            If FoundPos = -1 Then
                Exit Sub
            End If

            For FcstAdv = 0 To 72

                For Diftemp = 1 To 3

                    Select Case Diftemp
                        Case 1
                            ' The search boxes of 8, 5 and 3 degrees go with the 34, 50 and 64 kt
                            ' edges in turn.
                            DistRangeToEdge = 8
                        Case 2
                            DistRangeToEdge = 5
                        Case 3
                            DistRangeToEdge = 3
                    End Select

                    MyProbCounty = 0
                    ProbPct = 0
                    ' The value 999 is a marker that point 0 replaces with its direction index on
                    ' each threshold pass.
                    EastMostPerEdgePt = 999
                    ' Because the boxes shrink, an edge point 1 outside one box is outside the
                    ' later ones too. Leaving the threshold loop skips only tests that would fail.
                    If Math.Abs(EdgeCoordsArray(FoundPos).Lat(1) - FcstLat(FcstAdv)) > DistRangeToEdge Then Exit For
                    If Math.Abs(EdgeCoordsArray(FoundPos).Lon(1) - FcstLon(FcstAdv)) > DistRangeToEdge Then Exit For

                    ' cycle thru the edge points around the perimeter of a given county
                    MinDistanceToStormCounty = 10000  'NM
                    For EdgePt = 0 To 4  'edge coord array
                        ' coords around the edge of a specific county
                        EdgeLat = EdgeCoordsArray(FoundPos).Lat(EdgePt)
                        EdgeLon = EdgeCoordsArray(FoundPos).Lon(EdgePt)
                        ' begin locally derived pct max
                        EdgeLatDifference = EdgeLat - FcstLat(FcstAdv)
                        EdgeLonDifference = EdgeLon - FcstLon(FcstAdv)
                        ' lat/lon to minutes conversion
                        EdgeLatCtr = (FcstLat(FcstAdv) + EdgeLat) / 2
                        mod_MapRoutines.GetLonLatRatio(EdgeLatCtr)
                        If EdgeLonDifference = 0 Then
                            ' The guard keeps the bearing's Atan from dividing by zero.
                            EdgeLonDifference = 0.1
                        End If
                        If EdgeLonDifference < 0 Then
                            LonDirectionDegrees = 270
                        Else
                            LonDirectionDegrees = 90
                        End If

                        ' The bearing is 90 for points east and 270 for points west, plus the Atan
                        ' angle in degrees. A point 2 north and 1 east gives 90 + 63.4 = 153.4.
                        LatDirectionDegrees = LonDirectionDegrees + System.Math.Atan(EdgeLatDifference / EdgeLonDifference) * 180 / 3.1416F

                        LatDirectionDegrees = CInt(LatDirectionDegrees / 10)
                        ' Tens of degrees plus 18, wrapped past 36, always yields an index from 1
                        ' to 36. The 153.4 example becomes 15 and then 33.
                        LatDirectionDegrees = LatDirectionDegrees + 18

                        If LatDirectionDegrees > 36 Then
                            LatDirectionDegrees = LatDirectionDegrees - 36
                        End If
                        ' This finds the distance from the forecast centre to the current
                        ' threshold's wind edge at this direction index.
                        Select Case Diftemp
                            Case 1
                                Dif1 = Math.Abs(WindEdge34Kt(FcstAdv, CInt(LatDirectionDegrees)).Lat - FcstLat(FcstAdv))    ' NM
                                EdgeDistance = Math.Abs(WindEdge34Kt(FcstAdv, CInt(LatDirectionDegrees)).Lon - FcstLon(FcstAdv)) * LonToLatRatio
                            Case 2
                                Dif1 = Math.Abs(WindEdge50Kt(FcstAdv, CInt(LatDirectionDegrees)).Lat - FcstLat(FcstAdv))    ' NM
                                EdgeDistance = Math.Abs(WindEdge50Kt(FcstAdv, CInt(LatDirectionDegrees)).Lon - FcstLon(FcstAdv)) * LonToLatRatio
                            Case 3
                                Dif1 = Math.Abs(WindEdge64Kt(FcstAdv, CInt(LatDirectionDegrees)).Lat - FcstLat(FcstAdv))    ' NM
                                EdgeDistance = Math.Abs(WindEdge64Kt(FcstAdv, CInt(LatDirectionDegrees)).Lon - FcstLon(FcstAdv)) * LonToLatRatio
                        End Select

                        If EdgeDistance = 0 Then
                            EdgeDistance = 0.0001
                        End If
                        EdgeAngleInRadians = System.Math.Atan(Dif1 / EdgeDistance)
                        EdgeAngleCosine = System.Math.Cos(EdgeAngleInRadians)
                        MyEdge = EdgeDistance / EdgeAngleCosine
                        ' A wind edge nearer the centre than 0.0833 ends the point scan for this
                        ' threshold, keeping any flag set by earlier points.
                        If MyEdge < 0.0833 Then
                            Exit For
                        End If

                        If EdgePt = 0 Then EastMostPerEdgePt = Int(LatDirectionDegrees)
                        WestMostPerEdgePt = Int(LatDirectionDegrees)
                        ' Points 15 to 21 index steps apart, which is 150 to 210 degrees, lie on
                        ' roughly opposite bearings from the centre. The county is then flagged
                        ' with a distance of 0, which no later point can undercut.
                        If Math.Abs(EastMostPerEdgePt - WestMostPerEdgePt) >= 15 And Math.Abs(EastMostPerEdgePt - WestMostPerEdgePt) <= 21 Then
                            MyProbCounty = -1
                            ProbPct = -1
                            MinDistanceToStormCounty = 0
                            MinDirThree = LatDirectionDegrees
                        End If

                        ' This distance runs to the edge point itself, not to the wind edge. The
                        ' hypotenuse steps below are the same as those above.
                        Dif1 = Math.Abs(FcstLat(FcstAdv) - EdgeLat)    ' NM
                        EdgeDistance = Math.Abs(FcstLon(FcstAdv) - EdgeLon) * LonToLatRatio    ' NM

                        If EdgeDistance = 0 Then
                            EdgeDistance = 0.0001
                        End If
                        EdgeAngleInRadians = System.Math.Atan(Dif1 / EdgeDistance)
                        EdgeAngleCosine = System.Math.Cos(EdgeAngleInRadians)
                        EdgeProbCounty = EdgeDistance / EdgeAngleCosine

                        ' Tracks the nearest edge point and its direction index for the wind
                        ' lookup.
                        If EdgeProbCounty < MinDistanceToStormCounty Then
                            MinDistanceToStormCounty = EdgeProbCounty
                            MinDirThree = LatDirectionDegrees
                        End If

                        ' An edge point closer than the wind edge in its direction lies inside
                        ' that wind field.
                        If EdgeProbCounty < MyEdge Then
                            MyProbCounty = -1
                            ProbPct = -1
                        End If
                    Next EdgePt

                    If ProbPct <> 0 Then
                        ' The lookup is made only for flagged thresholds. MaxWindKts starts at 0
                        ' and keeps the largest MyMaxWind over all steps and thresholds.
                        WindHereFromAZRAN(MinDirThree, MinDistanceToStormCounty, FcstAdv, MyMaxWind, LocalMaxWind)

                        If MyMaxWind > MaxWindKts Then
                            MaxWindKts = MyMaxWind
                        End If
                    End If
                Next Diftemp
            Next FcstAdv

            ' This converts knots to mph and rounds into a Short, so 64 kt becomes 73.65 and then
            ' 74 mph.
            LocalMaxWindMPH = CShort(MaxWindKts * 1.1508)
            If MaxWindKts < 34 Then '34 is minimum number for hur test
                ' Any maximum under 34 kt is graded with 38 mph so that it falls in the under-39
                ' category.
                MaxWind = 38 ' value equl to <39 mph which is in minimum answer for ans.txt for hurtest
            Else
                MaxWind = LocalMaxWindMPH
            End If

            GetAmountCategory(MaxWind) 'level is an index like 1 = red, 2 = yelllow etc as defined in PublicSubs.bas

            If MaxWind < 39 Then
                LocalResultAmount(RPGroup, RPCriteria) = " <39 mph (34kt)"
            Else
                ' Str adds a leading space, so 64 kt reads "  74 mph ( 64kt)".
                LocalResultAmount(RPGroup, RPCriteria) = " " & Str(LocalMaxWindMPH) & " mph (" & Str(MaxWindKts) & "kt)"
            End If

            CountyCPAMaxWindMphDone = True

        Catch ex As Exception
            Dim Msg As String
            Msg = "error in risk profile routine CountyCPAMaxWindMph"
            ' On error the Done flag stays unset, and MaxWindKts gathered so far is not reported.
            MsgBox(Msg)
        End Try

    End Sub

End Module
