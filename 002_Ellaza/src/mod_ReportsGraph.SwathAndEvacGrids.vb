' Builds two report grids from shared module state: counties inside the forecast error swath, and
' evacuation scenarios with their timing. Both routines read shared arrays (EdgeCoordsArray,
' EvacScenario, FcstHourDateTime) and display flags. They write cells through PutErrorSwathOnGrid
' or PutEvacOnGrid, then set GridItems and ActiveReportTitle, and finally sort the grid by a
' column chosen from AnalysisSortType. The first qualifying item is written into row 0 without
' adding a row, so the grid must already hold that row and all the columns these routines address.
Imports System.ComponentModel

Partial Module mod_ReportsGraph
    ''' <summary>
    ''' Walks counties 0 to NumCountiesWithWindsComputed - 1. It keeps those in the error swath, or
    ''' in the 34 kt fringe when DoAvgErrorPlus34Kt is set. Column 0 gets state and county, columns
    ''' 1 to 3 get the closest, earliest and latest hour as dates, and column 4 gets a wind
    ''' description.
    ''' </summary>
    Private Sub LoadErrorSwathIntoGrid(ByVal ThisGrid As DataGridView)
        'DetErrSwathStormItems
        Dim RowItem As Short, HourNum As Short, SortDir As ListSortDirection
        Dim ColNum As Integer, ColSpan As Short, DoIt As Boolean
        Dim Month As Short, Day As Short, Hour As Short
        Dim CurrentGridRow As Integer
        Dim CountyNum As Short, GridItem As Short, TestSort As DataGridViewColumn
        Dim TimeUntilString As String = ""
        Dim Params() As Object
        Try

            ' Starts at -1 so the first kept county increments it to row 0, the row that already
            ' exists.
            CurrentGridRow = -1
            For CountyNum = 0 To NumCountiesWithWindsComputed - 1
                DoIt = False
                If EdgeCoordsArray(CountyNum).InErrorSwath Then
                    DoIt = True
                ElseIf EdgeCoordsArray(CountyNum).InErrorPlus34Kt Then
                    If DoAvgErrorPlus34Kt Then
                        DoIt = True
                    End If
                End If
                ' Counties whose FIPS code ends in 500 or more are dropped even when inside the
                ' swath, for example "12501" gives Val("501") = 501.
                If Val(Right(EdgeCoordsArray(CountyNum).CountyFIPS, 3)) >= 500 Then
                    DoIt = False
                End If

                If DoIt = True Then
                    ' In local-areas mode only DefaultCounty entries stay; the jump passes the row
                    ' increment, so skipped counties leave no gap in row numbers.
                    If ErrorSwathLocalAreas Then
                        If EdgeCoordsArray(CountyNum).DefaultCounty = False Then
                            GoTo NextCounty
                        End If
                    End If
                    CurrentGridRow = CurrentGridRow + 1
                    If CurrentGridRow > 0 Then
                        ThisGrid.Rows.Add("")
                    End If
                    ColNum = 0
                    ' TimeUntilString is reused as the text holder for every cell, starting with
                    ' the "ST County" label.
                    TimeUntilString = State(EdgeCoordsArray(CountyNum).StateNumber).Abbrev
                    TimeUntilString = TimeUntilString & " " & EdgeCoordsArray(CountyNum).CountyName
                    PutErrorSwathOnGrid(ThisGrid, CurrentGridRow, ColNum, TimeUntilString, CountyNum)
                    'Now Fill The Time Columns
                    For ColNum = 1 To 4
                        Select Case ColNum
                            Case 1 : HourNum = EdgeCoordsArray(CountyNum).ClosestHr
                            Case 2 : HourNum = EdgeCoordsArray(CountyNum).ErrorEarliestHr
                            Case 3 : HourNum = EdgeCoordsArray(CountyNum).ErrorLatestHr
                            ' For column 4, HourNum takes the category value. Each branch below
                            ' writes its own text and jumps straight to the next column, so the
                            ' hour formatting is bypassed.
                            Case 4 : HourNum = EdgeCoordsArray(CountyNum).MaxMEOWCat
                                If DisplayMode.ErrorPlusMEOWON Then
                                    ' Categories are shifted down by one, so MaxMEOWCat 1 selects
                                    ' case 0 and shows ">035kt(39) <50kt(58)".
                                    Select Case EdgeCoordsArray(CountyNum).MaxMEOWCat - 1
                                        Case 0 : TimeUntilString = ">035kt(39) <50kt(58)"
                                        Case 1 : TimeUntilString = ">050kt(58) <65kt(75)"
                                        Case 2 : TimeUntilString = ">065kt(75) <80kt(92)"
                                        Case 3 : TimeUntilString = ">080kt(92) <95kt(109)"
                                        Case 4 : TimeUntilString = ">095kt(109) <110kt(127)"
                                        Case 5 : TimeUntilString = ">110kt(127)......"
                                    End Select
                                    PutErrorSwathOnGrid(ThisGrid, CurrentGridRow, ColNum, TimeUntilString, CountyNum)
                                    GoTo SkipDetermHour
                                End If
                                ' The fringe label is tested before the swath label and applies
                                ' only to counties in the 34 kt band that are not also in the
                                ' swath.
                                If EdgeCoordsArray(CountyNum).InErrorPlus34Kt Then
                                    If Not EdgeCoordsArray(CountyNum).InErrorSwath Then
                                        TimeUntilString = " Fringe Winds > 34kt(39)"
                                        PutErrorSwathOnGrid(ThisGrid, CurrentGridRow, ColNum, TimeUntilString, CountyNum)
                                        GoTo SkipDetermHour
                                    End If
                                End If
                                If EdgeCoordsArray(CountyNum).InErrorSwath Then
                                    TimeUntilString = " Max Winds (near Eye)"
                                    PutErrorSwathOnGrid(ThisGrid, CurrentGridRow, ColNum, TimeUntilString, CountyNum)
                                    GoTo SkipDetermHour
                                End If
                        End Select
                        ' Negative hours are clamped to 0 and shown as "  Existing" in the time
                        ' columns, or "    N/A" in column 4.
                        If HourNum < 0 Then HourNum = 0
                        If HourNum = 0 Then
                            TimeUntilString = "  Existing"
                            If ColNum = 4 Then
                                TimeUntilString = "    N/A"
                            End If
                            PutErrorSwathOnGrid(ThisGrid, CurrentGridRow, ColNum, TimeUntilString, CountyNum)
                        Else
                            Month = FcstHourDateTime(HourNum).Month
                            Day = FcstHourDateTime(HourNum).Day
                            Hour = FcstHourDateTime(HourNum).Hour

                            ' Str adds a leading space that LTrim removes, and Right("00" & x, 2)
                            ' zero-pads the result. For example, month 7, day 4 and hour 6 give
                            ' "07/04 06" followed by the first character of FcstHourSuffix(1).
                            TimeUntilString = Right("00" & LTrim(Str(Month)), 2) & "/" & Right("00" & LTrim(Str(Day)), 2)
                            TimeUntilString = RTrim(TimeUntilString) & " " & Right("00" & LTrim(Str(Hour)), 2) & Left(FcstHourSuffix(1), 1)
                            TimeUntilString = TimeUntilString & "   "
                            ' Only the closest-approach column carries the "Around" prefix.
                            If ColNum = 1 Then TimeUntilString = "   Around  " & TimeUntilString
                            PutErrorSwathOnGrid(ThisGrid, CurrentGridRow, ColNum, TimeUntilString, CountyNum)
                        End If
SkipDetermHour:
                    Next
                End If
NextCounty:
            Next
            ' GridItems stores the last row index and ColSpan the item count. When no county
            ' qualifies they are -1 and 0.
            GridItems = CurrentGridRow
            ColSpan = CurrentGridRow + 1
        Catch ex As Exception
            TimedAlert("There was an error generated in LoadErrorSwathIntoGrid: " & ex.Message)
        End Try

        ActiveReportTitle = CurrentReportName & " (" & Str(ColSpan) & " Items)"
        If DoAvgErrorPlus34Kt = True Then
            ActiveReportTitle = CurrentReportName & " + Winds (" & Str(ColSpan) & " Items)"
        End If
        ' Column 1 is the default sort key. SortDir defaults to Ascending, so any sort type other
        ' than 3 sorts column 1 ascending.
        TestSort = New DataGridViewColumn
        TestSort = ThisGrid.Columns(1)

        ' A zero sort type is written back as 1, which also changes the shared setting for later
        ' reports.
        If AnalysisSortType = 0 Then AnalysisSortType = 1
        Select Case AnalysisSortType
            Case 1
                TestSort = ThisGrid.Columns(1)
                SortDir = ListSortDirection.Ascending
            Case 3
                TestSort = ThisGrid.Columns(0)
                SortDir = ListSortDirection.Ascending
        End Select
        ' Sorting is skipped if the chosen column is not attached to the grid.
        If TestSort.Index > -1 Then
            ThisGrid.Sort(TestSort, SortDir)
        End If

    End Sub
    ''' <summary>
    ''' Lists evacuation scenarios that pass the local-area, facility and cone or wind filters. Each
    ''' scenario fills columns 0 to 9: location, scenario, decision time, clearance hours, dark
    ''' hours, category/occupancy/response, arrival times and closest distance.
    ''' </summary>
    Private Sub LoadEvacEffectsIntoGrid(ByVal ThisGrid As DataGridView)
        Dim CurrentTimeMinus1 As Short

        'DetEvacsTimes
        Dim GridItemNum As Short, LookedUp As Short, GridRow As Short, EvacNum As Short, ItemCount As Short
        Dim Response As Short, Occupancy As Short, SsCat As Short, ClearTime As Short
        Dim MinDist As Integer, TextLine As String = ""
        Dim Month As Short, Day As Short, Hour As Short, SortDir As ListSortDirection
        Dim TestSort As DataGridViewColumn, CurrEdgeCoordsNumber As Short
        Dim Params() As Object
        Dim HourNum As Short, ReturnLetter As Short

        Try
            ' Reset first so the tide footnote appears only if a scenario in this pass sets it.
            DisplayTideNote = False
            GridItemNum = -1

            ' Called once before the loop, ahead of the InErrorPlus34Kt checks made below.
            IsCountyInAvgError()
            For EvacNum = 0 To TotalEvacScenarios - 1
                If EvacEffectsLocalAreas Then
                    If EdgeCoordsArray(EvacScenario(EvacNum).EdgeCoordsNumber).DefaultCounty = False Then
                        GoTo NextEvac
                    End If
                End If
                If EvacScenario(EvacNum).Facility Then GoTo NextEvac

                ' In cone or local mode, ComputeCountyInErrorCone fills ReturnLetter. A negative
                ' result excludes the scenario only when the error-cone option is on, so
                ' local-only mode keeps it. Otherwise the county must be in the 34 kt area.
                If (EvacEffectsErrorCone OrElse EvacEffectsLocalAreas) Then
                    CurrEdgeCoordsNumber = EvacScenario(EvacNum).EdgeCoordsNumber
                    ComputeCountyInErrorCone(1.0!, ReturnLetter, CurrEdgeCoordsNumber)
                    If EvacEffectsErrorCone AndAlso ReturnLetter < 0 Then GoTo NextEvac
                ElseIf Not EdgeCoordsArray(EvacScenario(EvacNum).EdgeCoordsNumber).InErrorPlus34Kt Then
                    GoTo NextEvac
                End If

                GridItemNum = GridItemNum + 1
                If GridItemNum > 0 Then
                    ThisGrid.Rows.Add("")
                End If
                GridRow = 0
                TextLine = EvacScenario(EvacNum).StateAbbrev
                TextLine = TextLine & " " & EvacScenario(EvacNum).CountyName
                If EvacScenario(EvacNum).HasTideProblem Then
                    TextLine = RTrim(TextLine) & " (tide*)"
                    DisplayTideNote = True
                End If
                PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)

                GridRow = 1
                TextLine = EvacScenario(EvacNum).ScenarioAbbrev
                PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)

                GridRow = 3
                ' Response, Occupancy and SsCat are 1-based and are converted to 0-based ClrTime
                ' indexes, floored at 0. For example, SsCat 3 becomes index 2.
                Response = EvacScenario(EvacNum).Response - 1
                If Response < 0 Then Response = 0
                Occupancy = EvacScenario(EvacNum).Occupancy - 1
                If Occupancy < 0 Then Occupancy = 0
                SsCat = EvacScenario(EvacNum).SsCat - 1
                If SsCat < 0 Then SsCat = 0
                ' CInt rounds half to even, so adding 0.01 turns 2.5 into 3 rather than 2.
                ClearTime = CInt(EvacScenario(EvacNum).ClrTime(Response, Occupancy, SsCat) + 0.01)
                If UseEvacBuffer Then
                    ' With the buffer option, the scenario's BufferHrs are added to the rounded
                    ' clearance time.
                    ClearTime = CInt(EvacScenario(EvacNum).ClrTime(Response, Occupancy, SsCat) + 0.01) + EvacScenario(EvacNum).BufferHrs
                End If
                TextLine = Str(ClearTime)
                PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)
                GridRow = 4
                TextLine = Str(EvacScenario(EvacNum).DarkHrsDurgEvac)
                PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)

                GridRow = 5
                ' Shows the raw 1-based category plus the first letter of the occupancy and
                ' response titles, indexed by the unshifted values.
                TextLine = Str(EvacScenario(EvacNum).SsCat) & " / " & Left(OccupancyTitle(EvacScenario(EvacNum).Occupancy), 1)
                TextLine = TextLine & " / " & Left(ResponseTitle(EvacScenario(EvacNum).Response), 1)
                PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)

                If FacilityIncluded Then
                    GridRow = 7
                    If EvacScenario(EvacNum).Facility Then
                        If FacilityData(EvacScenario(EvacNum).FacilityNumber).AffectedType = 1 Then
                            TextLine = ">34Kt."
                            PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)
                        Else
                            TextLine = "Flood"
                            PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)
                        End If
                    Else
                        TextLine = ">34Kt."
                        PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)
                    End If
                End If

                GridRow = 9
                ' Converts nautical miles to statute miles, for example 50 nm gives 57.54 and
                ' rounds to 58.
                MinDist = Math.Round(EvacScenario(EvacNum).MinDistance * 1.1508!) ' miles
                ' Right-aligns the number to four characters, so 58 becomes "  58 mi.".
                TextLine = Right("   " & MinDist.ToString, 4) & " mi."
                PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)
                ' Columns 3 to 5 were filled above and are skipped. Column 2 handles past decision
                ' hours itself, and columns 6 to 8 share the formatting after the Select.
                For GridRow = 2 To 8
                    Select Case GridRow
                        Case 2 : HourNum = EvacScenario(EvacNum).DecisionHr
                            ' Decision hours 1 to 72 map to forecast times. Hours 0 down to -71
                            ' use PrevHoursDateTime at the absolute hour, tagged "[Past]". Hour 73
                            ' means beyond 72 hours. Any other value falls through to the shared
                            ' formatting below.
                            If HourNum > 0 And HourNum < 73 Then
                                Month = FcstHourDateTime(HourNum).Month
                                Day = FcstHourDateTime(HourNum).Day
                                Hour = FcstHourDateTime(HourNum).Hour
                                TextLine = " " & Right("00" & LTrim(Str(Month)), 2) & "/" & Right("00" & LTrim(Str(Day)), 2)
                                TextLine = RTrim(TextLine) & " " & Right("00" & LTrim(Str(Hour)), 2) & Left(FcstHourSuffix(1), 1)
                                PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)
                                GoTo SkipTimeColumn
                            ElseIf HourNum < 1 And HourNum > -72 Then
                                Month = PrevHoursDateTime(Math.Abs(HourNum)).Month
                                Day = PrevHoursDateTime(Math.Abs(HourNum)).Day
                                Hour = PrevHoursDateTime(Math.Abs(HourNum)).Hour
                                TextLine = " " & Right("00" & LTrim(Str(Month)), 2) & "/" & Right("00" & LTrim(Str(Day)), 2)
                                TextLine = RTrim(TextLine) & " " & Right("00" & LTrim(Str(Hour)), 2) & Left(PrevHoursSuffix(1), 1) & "[Past]"
                                PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)
                                GoTo SkipTimeColumn
                            ElseIf HourNum = 73 Then
                                TextLine = ">72 hrs "
                                PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)
                                GoTo SkipTimeColumn
                            End If
                        Case 3, 4, 5 : GoTo SkipTimeColumn
                        Case 6 : HourNum = EvacScenario(EvacNum).ArriveHr34Kt
                        Case 7 : HourNum = EvacScenario(EvacNum).ArriveHr64Kt
                        Case 8 : HourNum = EvacScenario(EvacNum).ArriveHrEye
                    End Select
                    ' Shared time rules: 73 shows ">72 hrs", 999 shows " None", and zero or
                    ' negative shows "  Past". Anything above 73 is clamped to 73 before the
                    ' lookup, so 120 displays hour 73's date.
                    If HourNum < 0 Then HourNum = 0
                    If HourNum = 73 Then
                        TextLine = ">72 hrs "
                        PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)
                    ElseIf HourNum = 999 Then
                        TextLine = " None "
                        PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)
                    ElseIf HourNum = 0 Then
                        TextLine = "  Past"
                        PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)
                    Else
                        If HourNum > 73 Then HourNum = 73
                        Month = FcstHourDateTime(HourNum).Month
                        Day = FcstHourDateTime(HourNum).Day
                        Hour = FcstHourDateTime(HourNum).Hour
                        TextLine = " " & Right("00" & LTrim(Str(Month)), 2) & "/" & Right("00" & LTrim(Str(Day)), 2)
                        TextLine = RTrim(TextLine) & " " & Right("00" & LTrim(Str(Hour)), 2) & Left(FcstHourSuffix(1), 1)
                        PutEvacOnGrid(ThisGrid, GridItemNum, GridRow, TextLine)
                    End If
SkipTimeColumn:
                Next
NextEvac:
            Next
            ' When nothing qualified, row 0 gets a "No Local Evac Times" placeholder across
            ' columns 0 and 1.
            If GridItemNum = -1 Then
                GridRow = 0
                ItemCount = 0
                TextLine = "No Local "
                PutEvacOnGrid(ThisGrid, ItemCount, GridRow, TextLine)
                GridRow = 1
                TextLine = "Evac Times"
                PutEvacOnGrid(ThisGrid, ItemCount, GridRow, TextLine)
                ItemCount = 0
                GridItems = ItemCount
            End If
            GridItems = ItemCount

        Catch ex As Exception
            TimedAlert("There was an error generated in LoadEvacEffectsIntoGrid: " & ex.Message)
        End Try

        If EvacEffectsLocalAreas Then
            ActiveReportTitle = "Evacuation Timing for Local Areas Only "
        Else
            ActiveReportTitle = "Evacuation Timing All Affected Areas "
        End If
        If EvacEffectsErrorCone Then
            ' The item count is GridItemNum + 1, which is 0 when only the placeholder row was
            ' written.
            ActiveReportTitle = ActiveReportTitle & "In Error Cone (" & (GridItemNum + 1).ToString & " Items)"

        Else

            ActiveReportTitle = ActiveReportTitle & "(" & (GridItemNum + 1).ToString & " Items)"
        End If

        TestSort = New DataGridViewColumn
        ' A zero sort type is written back as 1. Type 1 and unknown types sort by decision time
        ' (column 2), type 2 by distance (column 9) and type 3 by location (column 0), all
        ' ascending.
        If AnalysisSortType = 0 Then AnalysisSortType = 1
        Select Case AnalysisSortType
            Case 1
                TestSort = ThisGrid.Columns(2)
                SortDir = ListSortDirection.Ascending
            Case 2
                TestSort = ThisGrid.Columns(9)
                SortDir = ListSortDirection.Ascending
            Case 3
                TestSort = ThisGrid.Columns(0)
                SortDir = ListSortDirection.Ascending
            Case Else
                TestSort = ThisGrid.Columns(2)
                SortDir = ListSortDirection.Ascending
        End Select
        ' As in the swath report, the sort runs only when the chosen column belongs to the grid.
        If TestSort.Index > -1 Then
            ThisGrid.Sort(TestSort, SortDir)
        End If

    End Sub


End Module
