' Scores the current storm against state risk criteria, reading shared module-level tables and
' filtering counties by whether their state abbreviation appears in
' StateCriteriaRoutineStatesAllowed. One routine marks county edge points that fall inside MEOW
' category polygons for the selected approach area. Another counts regions with counties in the
' error cone, after making sure StateInErrorConeHours has run. A third takes the most severe watch
' or warning touching the state's span of locations, and the last blends wind probabilities per
' county and keeps the strongest. The scoring routines write into the result slot picked by the
' global RPGroup and RPCriteria and set their Done flag only at the end; any exception just shows
' a message box.
Partial Module RiskProfile


    ''' <summary>
    ''' For each MEOW category from 1 to 6, the table points matching the current wind and forward
    ''' speeds at that category are joined in table order into a closed polygon. Every
    ''' edge-coordinate entry of an allowed-state county with any of its five points inside gets
    ''' MaxMEOWCat set to that category. Because categories run upward, an entry ends with the
    ''' highest category that reached it, and entries no polygon reaches keep their earlier value.
    ''' </summary>
    Public Sub ComputeRPMEOWEffects()

        'tempLevel1 is max MEOW category reached
        Dim tempLevel1 As Int16
        Dim j As Int16

        Dim tempstring As String = ""
        Dim k As Int16
        Dim FirstItem As Boolean
        Dim NumMEOWPolys As Int16
        Dim CurrentCounty As Int16
        Dim CurrentCoord As Int16
        Dim CurrentLong As Single
        Dim CurrentLat As Single
        Dim TempMEOW As Int16
        Dim TempWindSpeed As Single
        Dim TempFwdSpeed As Single

        Try


            ' Only the three listed areas are handled; any other CurrentMEOWArea value leaves
            ' every MaxMEOWCat untouched.
            Select Case CurrentMEOWArea

                Case AreaOfMEOW.Northeast

                    tempstring = "Northeast US Approach"

                    ' Indexes run from 0 to MaxNEMEOWGroupItems, so more matching points than that
                    ' plus one in a single category raise an index error, which lands in the Catch
                    ' below.
                    Dim myLatLonArray(MaxNEMEOWGroupItems) As A_PublicSubs.LatLon

                    For tempLevel1 = 1 To 6 ' levels
                        j = 0

                        For TempMEOW = 0 To TotalNEMEOWItems - 1
                            ' Speeds are compared for exact equality, so a row is used only when
                            ' both speeds equal the current ones exactly; rows keep their table
                            ' order, which becomes the polygon's vertex order.
                            If NEMEOWArray(TempMEOW).MEOWWindSpeed = CurrentMEOWWindSpeed And NEMEOWArray(TempMEOW).MEOWFwdSpeed = CurrentMEOWFwdSpeed And NEMEOWArray(TempMEOW).MEOWCat = tempLevel1 Then
                                myLatLonArray(j).Lon = NEMEOWArray(TempMEOW).Lon
                                myLatLonArray(j).Lat = NEMEOWArray(TempMEOW).Lat
                                j = j + 1
                            End If
                        Next

                        ' With a single matching point the segment loop does not run, so the path
                        ' stays empty and no county point can fall inside it.
                        If j > 0 Then
                            Dim myGraphicsPath As New System.Drawing.Drawing2D.GraphicsPath
                            Dim myStartPoint As New System.Drawing.PointF
                            Dim myEndPoint As New System.Drawing.PointF
                            ' Each segment joins point k-1 to point k, and CloseFigure then joins
                            ' the last point back to the first. Longitude is negated here and for
                            ' the county points below, so both sit in the same frame.
                            For k = 1 To j - 1
                                myStartPoint.X = -myLatLonArray(k - 1).Lon
                                myStartPoint.Y = myLatLonArray(k - 1).Lat
                                myEndPoint.X = -myLatLonArray(k).Lon
                                myEndPoint.Y = myLatLonArray(k).Lat
                                myGraphicsPath.AddLine(myStartPoint, myEndPoint)
                            Next
                            myGraphicsPath.CloseFigure()
                            ' Each category builds and disposes its own path and region, so
                            ' nothing carries over between levels.
                            Dim myRegion As New System.Drawing.Region(myGraphicsPath)
                            myGraphicsPath.Dispose()
                            For CurrentCounty = 1 To RPCCounties
                                ' InStr returns 0 when the uppercased abbreviation is not in the
                                ' allowed-states string, so the empty Then branch skips those
                                ' counties; the check is a substring search.
                                If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(CurrentCounty))) = 0 Then
                                Else
                                    ' All five edge points of a county share one EdgeCoordsArray
                                    ' entry, so a hit on any one of them sets MaxMEOWCat for the
                                    ' whole entry.
                                    CurrentCoord = RPCCountyEdgeCoordsIndex(CurrentCounty)
                                    For k = 0 To 4
                                        CurrentLat = EdgeCoordsArray(CurrentCoord).Lat(k)
                                        CurrentLong = -EdgeCoordsArray(CurrentCoord).Lon(k)
                                        'Check isVisible here
                                        If myRegion.IsVisible(CurrentLong, CurrentLat) Then EdgeCoordsArray(CurrentCoord).MaxMEOWCat = tempLevel1
                                    Next
                                End If
                            Next
                            myRegion.Dispose()
                        End If


                    Next

                Case AreaOfMEOW.Southeast

                    tempstring = "Southeast US Approach"
                    ' Same steps as the Northeast case, using the Southeast table and its size
                    ' limit.
                    Dim myLatLonArray(MaxSEMEOWGroupItems) As A_PublicSubs.LatLon

                    For tempLevel1 = 1 To 6
                        j = 0

                        For TempMEOW = 0 To TotalSEMEOWItems - 1
                            If SEMEOWArray(TempMEOW).MEOWWindSpeed = CurrentMEOWWindSpeed And SEMEOWArray(TempMEOW).MEOWFwdSpeed = CurrentMEOWFwdSpeed And SEMEOWArray(TempMEOW).MEOWCat = tempLevel1 Then
                                myLatLonArray(j).Lon = SEMEOWArray(TempMEOW).Lon
                                myLatLonArray(j).Lat = SEMEOWArray(TempMEOW).Lat
                                j = j + 1
                            End If
                        Next

                        If j > 0 Then
                            Dim myGraphicsPath As New System.Drawing.Drawing2D.GraphicsPath
                            Dim myStartPoint As New System.Drawing.PointF
                            Dim myEndPoint As New System.Drawing.PointF
                            For k = 1 To j - 1
                                myStartPoint.X = -myLatLonArray(k - 1).Lon
                                myStartPoint.Y = myLatLonArray(k - 1).Lat
                                myEndPoint.X = -myLatLonArray(k).Lon
                                myEndPoint.Y = myLatLonArray(k).Lat
                                myGraphicsPath.AddLine(myStartPoint, myEndPoint)
                            Next
                            myGraphicsPath.CloseFigure()
                            Dim myRegion As New System.Drawing.Region(myGraphicsPath)
                            myGraphicsPath.Dispose()
                            For CurrentCounty = 1 To RPCCounties
                                If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(CurrentCounty))) = 0 Then
                                Else
                                    CurrentCoord = RPCCountyEdgeCoordsIndex(CurrentCounty)
                                    For k = 0 To 4
                                        CurrentLat = EdgeCoordsArray(CurrentCoord).Lat(k)
                                        CurrentLong = -EdgeCoordsArray(CurrentCoord).Lon(k)
                                        'Check isVisible here
                                        If myRegion.IsVisible(CurrentLong, CurrentLat) Then EdgeCoordsArray(CurrentCoord).MaxMEOWCat = tempLevel1
                                    Next
                                End If
                            Next
                            myRegion.Dispose()
                        End If


                    Next

                Case AreaOfMEOW.Gulf

                    tempstring = "Gulf Coast Approach"
                    ' Same steps as the Northeast case, using the Gulf table and its size limit.
                    Dim myLatLonArray(MaxGulfMEOWGroupItems) As A_PublicSubs.LatLon

                    For tempLevel1 = 1 To 6
                        j = 0

                        For TempMEOW = 0 To TotalGulfMEOWItems - 1
                            If GulfMEOWArray(TempMEOW).MEOWWindSpeed = CurrentMEOWWindSpeed And GulfMEOWArray(TempMEOW).MEOWFwdSpeed = CurrentMEOWFwdSpeed And GulfMEOWArray(TempMEOW).MEOWCat = tempLevel1 Then
                                myLatLonArray(j).Lon = GulfMEOWArray(TempMEOW).Lon
                                myLatLonArray(j).Lat = GulfMEOWArray(TempMEOW).Lat
                                j = j + 1
                            End If
                        Next

                        If j > 0 Then
                            Dim myGraphicsPath As New System.Drawing.Drawing2D.GraphicsPath
                            Dim myStartPoint As New System.Drawing.PointF
                            Dim myEndPoint As New System.Drawing.PointF
                            For k = 1 To j - 1
                                myStartPoint.X = -myLatLonArray(k - 1).Lon
                                myStartPoint.Y = myLatLonArray(k - 1).Lat
                                myEndPoint.X = -myLatLonArray(k).Lon
                                myEndPoint.Y = myLatLonArray(k).Lat
                                myGraphicsPath.AddLine(myStartPoint, myEndPoint)
                            Next
                            myGraphicsPath.CloseFigure()
                            Dim myRegion As New System.Drawing.Region(myGraphicsPath)
                            myGraphicsPath.Dispose()
                            For CurrentCounty = 1 To RPCCounties
                                If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(CurrentCounty))) = 0 Then
                                Else
                                    CurrentCoord = RPCCountyEdgeCoordsIndex(CurrentCounty)
                                    For k = 0 To 4
                                        CurrentLat = EdgeCoordsArray(CurrentCoord).Lat(k)
                                        CurrentLong = -EdgeCoordsArray(CurrentCoord).Lon(k)
                                        'Check isVisible here
                                        If myRegion.IsVisible(CurrentLong, CurrentLat) Then EdgeCoordsArray(CurrentCoord).MaxMEOWCat = tempLevel1
                                    Next
                                End If
                            Next
                            myRegion.Dispose()
                        End If


                    Next

            End Select


        Catch ex As Exception
            ' The message box is the only handling; MaxMEOWCat values set before the failure stay
            ' as they are.
            MsgBox("error in risk profile routine ComputeRPMEOWEffects")
        End Try
    End Sub

    ''' <summary>
    ''' Counts regions that have at least one allowed-state county with an error-cone value of at
    ''' most 72 and whose name appears in one of the criterion's range strings. It lists those
    ''' regions with their count and sets the result to the lowest matching range index below 5.
    ''' When nothing matches, the text becomes "None in error cone" and the result 3.
    ''' </summary>
    Public Sub StateRegionsInErrorCone()

        'get the lowest risk region that is in the error cone
        'then assign a level based on length of hurricane hazard
        'for each regions of the same level, assign the level 

        Dim NumRegionsInErrorCone As Int16 = 0
        Dim TempCounty As Int16
        Dim CountyIndex As Int16


        Dim tempstring As String = ""
        Dim i As Int16
        Dim j As Int16
        ' Starts at 5, so only range indexes 1 to 4 can set the result; a match at index 5 or
        ' beyond still counts the region but leaves the result as it was.
        Dim MinCategory As Int16 = 5
        Dim RegionsList As String = ""
        Dim isIncluded As Boolean = False


        Dim ItemInRange As String = ""
        Dim k As Int16
        Dim m As Int16, l As Int16
        Dim temprank As Boolean = False

        Try


            ' Runs StateInErrorConeHours for each criterion that names it, with RPGroup and
            ' RPCriteria pointed at that criterion, then restores them so the output below goes to
            ' the criterion being scored. The call is skipped whenever the Done flag is already
            ' set.
            For i = 1 To NumberStateGroups
                For j = 1 To NumStateCriteria(i)
                    If UCase(StateCriteriaRoutine(i, j)) = "STATEINERRORCONEHOURS" Then
                        l = RPGroup
                        m = RPCriteria
                        RPGroup = i
                        RPCriteria = j
                        If Not StateInErrorConeHoursDone Then StateInErrorConeHours()
                        RPGroup = l
                        RPCriteria = m
                    End If
                Next
            Next


            ' RPLocalOrState picks the result arrays; any value other than "Local" writes the
            ' state arrays.
            If RPLocalOrState = "Local" Then
                LocalResultAmount(RPGroup, RPCriteria) = ""
            Else
                StateResultAmount(RPGroup, RPCriteria) = ""
            End If


            For i = 1 To RPCRegions
                isIncluded = False
                ' Counties are stored region by region, so region i starts after the sum of
                ' NumInRegion(0) to NumInRegion(i-1). With NumInRegion(0)=0, NumInRegion(1)=3 and
                ' NumInRegion(2)=2, region 1 covers counties 1 to 3 and region 2 covers 4 and 5.
                TempCounty = TempCounty + NumInRegion(i - 1)
                For j = 1 To NumInRegion(i)
                    CountyIndex = TempCounty + j

                    If InStr(StateCriteriaRoutineStatesAllowed, UCase(RPCCountyStateAbbrev(CountyIndex))) = 0 Then

                    Else
                        ' The range lookup below depends only on the region's name, so every
                        ' qualifying county of one region gives the same answer.
                        If RPCCountyInErrorCone(CountyIndex) <= 72 Then


                            If RPLocalOrState = "Local" Then
                                'local
                                For k = 1 To LocalCriteriaNumParams(RPGroup, RPCriteria)
                                    ItemInRange = LocalCriteriaRange(RPGroup, RPCriteria, k)
                                    ' InStr is a substring test, so a name contained in a longer
                                    ' name within the range string also matches. The first range
                                    ' index holding the name is taken, and the GoTo leaves both
                                    ' loops so the region is counted once.
                                    If InStr(ItemInRange, RPCRegionName(i)) Then
                                        temprank = True
                                        If (k < MinCategory) Then
                                            MinCategory = k
                                            LocalResult(RPGroup, RPCriteria) = k
                                        End If
                                        isIncluded = True
                                        GoTo World_NextRegion
                                    End If
                                Next
                            Else
                                'state
                                For k = 1 To StateCriteriaNumParams(RPGroup, RPCriteria)
                                    ItemInRange = StateCriteriaRange(RPGroup, RPCriteria, k)
                                    ' Same lookup as the local branch, against the state range
                                    ' strings and StateResult.
                                    If InStr(ItemInRange, RPCRegionName(i)) Then
                                        temprank = True
                                        If (k < MinCategory) Then
                                            MinCategory = k
                                            StateResult(RPGroup, RPCriteria) = k
                                        End If
                                        isIncluded = True
                                        GoTo World_NextRegion
                                    End If
                                Next

                            End If

                        End If


                    End If

                Next
World_NextRegion:
                ' Each counted region adds its abbreviation followed by " / ", so the list ends
                ' with that separator.
                If isIncluded = True Then NumRegionsInErrorCone = NumRegionsInErrorCone + 1 : tempstring = tempstring & RPCRegionAbbrev(i) & " / "

            Next

            If RPLocalOrState = "Local" Then
                ' Str puts a leading space before a non-negative number, so two regions give text
                ' like "( 2)  A / B / ".
                LocalResultAmount(RPGroup, RPCriteria) = "(" & Str(NumRegionsInErrorCone) & ")  " & tempstring
                ' temprank stays false both when no county qualified and when no qualifying
                ' region's name is in any range; either way the text is replaced and the result
                ' set to 3.
                If temprank = False Then
                    LocalResultAmount(RPGroup, RPCriteria) = "None in error cone"
                    LocalResult(RPGroup, RPCriteria) = 3
                End If
            Else
                StateResultAmount(RPGroup, RPCriteria) = "(" & Str(NumRegionsInErrorCone) & ")  " & tempstring
                If temprank = False Then
                    StateResultAmount(RPGroup, RPCriteria) = "None in error cone"
                    StateResult(RPGroup, RPCriteria) = 3
                End If
            End If

            ' Set only when the Try body finishes; after an exception the flag keeps its earlier
            ' value.
            StateRegionsInErrorConeDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine StateRegionsInErrorCone")
        End Try
    End Sub

    ''' <summary>
    ''' Takes the span from the lowest begin to the highest end location of the allowed-state
    ''' watch/warning counties. It then scans the current storm's advisory segments for any location
    ''' inside that span and keeps the smallest type found. Smaller is more severe: 1 is hurricane
    ''' warning, 4 is tropical storm watch and 5 is none.
    ''' </summary>
    Public Sub StateInWatchOrWarn()

        'get the range of windfield
        'for each criteria, find a match
        'assign value based on match
        Dim MinStart As Single = 10000
        Dim MaxEnd As Single = 0
        Dim tempBegin As Single
        Dim tempEnd As Single
        Dim WatchWarn As Int16
        Dim CurrentCounty As Int16
        Dim TempWatchWarnType As Int16

        Dim tempstring As String = ""
        Dim tempMin As Int16 = 5
        Dim i As Int16, j As Int16
        Dim LocalAssessOrientation As Boolean
        Dim CountyStart As Int16
        Dim CountyEnd As Int16

        Try


            For CurrentCounty = 1 To WatchWarnCounties

                If InStr(StateCriteriaRoutineStatesAllowed, UCase(WatchWarnCountyStateAbbrev(CurrentCounty))) = 0 Then

                Else
                    tempBegin = WatchWarnCountyBegin(CurrentCounty)
                    tempEnd = WatchWarnCountyEnd(CurrentCounty)
                    If tempBegin < MinStart Then MinStart = tempBegin
                    If tempEnd > MaxEnd Then MaxEnd = tempEnd
                End If

            Next

            'For each Advisory Get the lowest end time and the latest start time for
            'any watch/warn in the country is a subset of this geographic territory

            TempWatchWarnType = 5
            WatchWarn = 5   ' No Watch/Warn

            ' Up to eleven segments are read from the advisory of CurrentStormThisRecord. A
            ' nonzero Basin skips a segment, while a zero FromLoc or ToLoc ends the scan, so later
            ' segments are never read.
            For i = 0 To 10
                j = CurrentStormThisRecord
                If Advisory1(j).Basin(i) = 0 Then
                    CountyStart = Advisory1(j).FromLoc(i)
                    CountyEnd = Advisory1(j).ToLoc(i)
                    If CountyStart = 0 Or CountyEnd = 0 Then
                        Exit For
                    End If

                    ' Both branches walk from the lower location number to the higher, so either
                    ' direction is handled alike; equal ends take the Else branch and test a
                    ' single location.
                    If CountyStart < CountyEnd Then
                        For CurrentCounty = CountyStart To CountyEnd
                            ' The bounds are inclusive, so a location equal to MinStart or MaxEnd
                            ' counts. If no county passed the state filter, MinStart stays
                            ' 10000 and MaxEnd stays 0, nothing matches, and the result is 5
                            ' (none).
                            If CurrentCounty >= MinStart And CurrentCounty <= MaxEnd Then
                                TempWatchWarnType = Advisory1(j).WatchWarnType(i)
                            End If
                        Next
                    Else
                        For CurrentCounty = CountyEnd To CountyStart
                            If CurrentCounty >= MinStart And CurrentCounty <= MaxEnd Then
                                TempWatchWarnType = Advisory1(j).WatchWarnType(i)
                            End If
                        Next

                    End If

                    ' TempWatchWarnType is not reset between segments, so a segment with no
                    ' location in the span repeats the previous value, which is already folded in
                    ' and leaves the minimum unchanged. Overlapping segments of types 4 and 2 give
                    ' 2, a hurricane watch.
                    If TempWatchWarnType < WatchWarn Then WatchWarn = TempWatchWarnType

                End If
            Next

            TempWatchWarnType = WatchWarn

            tempstring = LTrim(Str(TempWatchWarnType))

            ' Defaults to the last range index, so a type found in no range string falls into the
            ' last category.
            StateResult(RPGroup, RPCriteria) = StateCriteriaNumParams(RPGroup, RPCriteria)

            For i = 1 To StateCriteriaNumParams(RPGroup, RPCriteria)
                ' The first range string containing the type's digit wins; if range 1 held "1 2"
                ' and range 2 held "3 4", type 3 would give result 2.
                If InStr(StateCriteriaRange(RPGroup, RPCriteria, i), tempstring) Then
                    StateResult(RPGroup, RPCriteria) = i
                    Exit For
                End If
            Next
            ' Subtracting 1 maps types 1 to 5 onto cases 0 to 4; any other type leaves
            ' StateResultAmount unchanged.
            Select Case TempWatchWarnType - 1
                Case 4
                    StateResultAmount(RPGroup, RPCriteria) = " None"
                Case 0
                    StateResultAmount(RPGroup, RPCriteria) = " Hurricane Warning"
                Case 1
                    StateResultAmount(RPGroup, RPCriteria) = " Hurricane Watch"
                Case 2
                    StateResultAmount(RPGroup, RPCriteria) = " Tropical Storm Warning"
                Case 3
                    StateResultAmount(RPGroup, RPCriteria) = " Tropical Storm Watch"
            End Select

            StateInWatchOrWarnDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine StateInWatchWarn")
        End Try
    End Sub

    ''' <summary>
    ''' For each allowed-state probability county, blends the current advisory's 64, 50 and 34 kt
    ''' wind probabilities at the county's begin and end locations, then keeps the county with the
    ''' highest 64 kt value. Only that 64 kt value goes to GetAmountCategoryState; the other two
    ''' appear only in the text.
    ''' </summary>
    Public Sub StateStrikeProbAbsolute()
        Dim j As Int16
        Dim tempBegin As Int16
        Dim tempEnd As Int16
        Dim i1 As Int16, i2 As Int16, i3 As Int16, j1 As Int16, j2 As Int16, j3 As Int16

        Dim tempMax64kt As Single
        Dim tempMax50kt As Single
        Dim tempMax34kt As Single
        Dim tempProb64kt As Single
        Dim tempProb50kt As Single
        Dim tempProb34kt As Single

        Dim w1 As Single, w2 As Single


        Dim tempTemp34kt As Single
        Dim tempTemp64kt As Single
        Dim tempTemp50kt As Single


        Dim tempstring As String = ""
        Dim NewMaxProbCounty As Int16


        Try


            tempMax64kt = 0
            tempMax50kt = 0
            tempMax34kt = 0

            For j = 1 To ProbCounties

                If InStr(StateCriteriaRoutineStatesAllowed, UCase(ProbCountyStateAbbrev(j))) = 0 Then

                Else
                    tempBegin = ProbCountyBegin(j)
                    tempEnd = ProbCountyEnd(j)

                    ' ProbCountyPctWeight is the percent share given to the end location. Weight
                    ' 25 with 64 kt values 40 at begin and 20 at end gives 40*0.75 + 20*0.25 = 35.
                    w1 = (100 - ProbCountyPctWeight(j)) / 100.0F
                    w2 = ProbCountyPctWeight(j) / 100.0F

                    i1 = Advisory1(CurrentStormThisRecord).WindProb64kt(tempBegin)
                    j1 = Advisory1(CurrentStormThisRecord).WindProb64kt(tempEnd)

                    i2 = Advisory1(CurrentStormThisRecord).WindProb50kt(tempBegin)
                    j2 = Advisory1(CurrentStormThisRecord).WindProb50kt(tempEnd)

                    i3 = Advisory1(CurrentStormThisRecord).WindProb34kt(tempBegin)
                    j3 = Advisory1(CurrentStormThisRecord).WindProb34kt(tempEnd)

                    ' CInt rounds to the nearest whole number with halves going to the even
                    ' neighbor, so 12.5 becomes 12 and 13.5 becomes 14.
                    tempTemp64kt = CInt(i1 * w1 + j1 * w2)
                    tempTemp50kt = CInt(i2 * w1 + j2 * w2)
                    tempTemp34kt = CInt(i3 * w1 + j3 * w2)

                    ' The highest 64 kt value wins; on a tie the higher 50 kt value wins, and the
                    ' 34 kt value only travels with the winner. A full tie keeps the earlier
                    ' county. Since the maxima start at 0 and comparisons are strict, if every
                    ' county is 0 at both 64 and 50 kt, MaxProbCounty is not assigned and keeps
                    ' its earlier value.
                    If tempTemp64kt > tempMax64kt Then
                        tempMax64kt = tempTemp64kt
                        tempMax50kt = tempTemp50kt
                        tempMax34kt = tempTemp34kt
                        tempstring = ProbCountyName(j)
                        MaxProbCounty = j
                    ElseIf tempTemp64kt = tempMax64kt Then
                        If tempTemp50kt > tempMax50kt Then
                            tempMax64kt = tempTemp64kt
                            tempMax50kt = tempTemp50kt
                            tempMax34kt = tempTemp34kt
                            tempstring = ProbCountyName(j)
                            MaxProbCounty = j
                        End If
                    End If


                End If

            Next

            tempProb64kt = tempMax64kt
            tempProb50kt = tempMax50kt
            tempProb34kt = tempMax34kt

            Call GetAmountCategoryState(tempProb64kt)
            ' Str adds a leading space to each number, giving text such as " 35% for 64kt ( 20%
            ' for 50kt ,  10% for 34kt)".
            StateResultAmount(RPGroup, RPCriteria) = Str(tempProb64kt) & "% for 64kt (" & Str(tempProb50kt) & "% for 50kt , " & Str(tempProb34kt) & "% for 34kt)"
            StateStrikeProbAbsoluteDone = True

        Catch ex As Exception
            MsgBox("error in risk profile routine StateStrikeProbAbsolute")
        End Try
    End Sub

End Module
