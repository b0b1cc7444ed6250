' Fills DataGridViews with three storm reports: the storm's track with position, motion, wind and
' pressure for each record, the counties reaching each MEOW wind category, and each county's
' rainfall over three days with a total. Each routine writes into row 0 first and adds a row for
' every later record, so the grid must already hold one empty row. Cells go through PutOnGrid,
' PutMEOWOnGrid or PutRainfallOnGrid together with a thickness value taken from the record. The
' routines read shared arrays (Stats, Advisory1, EdgeCoordsArray, State), set ActiveReportTitle,
' and the last two sort by AnalysisSortType.
Option Strict Off
Option Explicit On

Imports MapSuite
Imports MapSuiteView
Imports DaldeTor.frms
Imports GemBox.Spreadsheet

Imports Briderix.CalriTo.Zip
Imports Briderix.CalriTo.Zip.Zip64
Imports System.ComponentModel


Partial Module mod_ReportsGraph

    ''' <summary>
    ''' ThisList is late-bound under Option Strict Off and only needs a rows.add method. It gets one
    ''' row per Stats entry from 1 to LastLine, with seven cells in each row.
    ''' </summary>
    Private Sub LoadLocationSpeedIntoGrid(ByVal ThisList)
        Try
            Dim TotalLines, mythickness As Short
            Dim MonthString, DateString, TimeString As String
            Dim i, FirstLine, LastLine, ThisItem, x As Short
            Dim a As String = ""
            Dim LetterCode As String
            Dim AdvyNum As String

            ' The forecast span is added after the current record. For example,
            ' CurrentStormThisRecord = 10 without a five-day forecast gives LastLine = 82.
            If Has5DayFcst = False Then
                TotalLines = 72
            Else
                TotalLines = 120
            End If
            LastLine = CurrentStormThisRecord + TotalLines
            FirstLine = CurrentStormThisRecord
            ' Starting at -1 makes the first pass write into the existing row 0. Every later pass
            ' adds a row before it writes.
            ThisItem = -1

            For i = 1 To LastLine
                ThisItem += 1
                If ThisItem > 0 Then ThisList.rows.add("")
                ' MaxWind is in mph, since column 5 divides it by 1.1508 to get knots. A value of
                ' 60 gives thickness 50, and anything under 39 gives 0.
                If (Stats(i).MaxWind > 73) Then
                    mythickness = 64
                ElseIf (Stats(i).MaxWind > 57) Then
                    mythickness = 50
                ElseIf (Stats(i).MaxWind > 38) Then
                    mythickness = 34
                ElseIf (Stats(i).MaxWind < 39) Then
                    mythickness = 0
                End If

                For x = 0 To 6
                    Select Case x
                        Case 0
                            AdvyNum = Stats(i).Year
                            MonthString = Stats(i).Month
                            DateString = Stats(i).ThisDate
                            TimeString = Stats(i).Time
                            ' Each part is padded to two digits and cut to two, so month 7, day 4,
                            ' year 2023 becomes "07/04/23", followed by the first three characters
                            ' of Time.
                            a = Right("00" & LTrim(MonthString), 2) & "/" & Right("00" & LTrim(DateString), 2) & "/" & Right("00" & LTrim(AdvyNum), 2)
                            a = RTrim(a) & " " & Left(TimeString, 3)

                        Case 1
                            ' Advisory1 is indexed by the same i as Stats. AdvyType values 3, 4
                            ' and 5 append a, b or c, and Str adds a leading space, as in
                            ' "Advisory # 12a".
                            If i < FirstLine Then 'Stat is part of Advisory1
                                Select Case Advisory1(i).AdvyType
                                    Case 3
                                        LetterCode = "a"
                                    Case 4
                                        LetterCode = "b"
                                    Case 5
                                        LetterCode = "c"
                                    Case Else
                                        LetterCode = ""
                                End Select
                                a = "Advisory #" & Str(Advisory1(i).AdvyNumber) & LetterCode
                            Else
                                ' The hour offset counts from FirstLine, so i = FirstLine + 12
                                ' reads " 12 hr fcst" after the center name, and FirstLine itself
                                ' reads " 0 hr fcst".
                                a = HurCntrName & Str(i - FirstLine) & " hr fcst"
                            End If

                        Case 2
                            a = Strings.Format(Stats(i).Lat, "#0.0") & " N"
                            If Stats(i).Lat < 0.0 Then   'Southern Humisphere
                                a = Strings.Format(Stats(i).Lat, "#0.0") & " S"
                            End If

                        Case 3
                            a = Strings.Format(Stats(i).Lon, "##0.0") & " W"
                            ' Longitudes are in degrees west. Values above 180 are shown as east,
                            ' so 190 becomes "170.0 E".
                            If Stats(i).Lon > 180.0 Then    'Eastern Humisphere
                                a = Strings.Format(360.0 - Stats(i).Lon, "##0.0") & " E"
                            End If

                        Case 4
                            ' Movement is in knots and 1.1508 converts it to mph. For example, 10
                            ' kt gives "10.0 kt  (11.5 mph)".
                            a = Strings.Format(Stats(i).Movement, "00.0") & " kt  ("
                            a = a & Strings.Format(Stats(i).Movement * 1.1508, "00.0") & " mph)"

                        Case 5
                            ' For 100 mph, CInt(86.9) = 87, which is right-aligned in four
                            ' characters, and the mph part is cut to three characters, giving "
                            ' 87 kt (100 mph)".
                            a = Right("    " & Str(CInt(Stats(i).MaxWind / 1.1508)), 4) & " kt ("
                            a = a & Right("   " & Str(CInt(Stats(i).MaxWind)), 3) & " mph)"

                        Case 6
                            ' Pressure is shown up to and including FirstLine. Rows after it show
                            ' "Not Forecast".
                            a = Right("    " & Str(Stats(i).Press), 5) & " mb."
                            If i > FirstLine Then
                                a = "Not Forecast"
                            End If

                    End Select
                    PutOnGrid(ThisList, mythickness, ThisItem, x, a)
                Next
            Next
            ' The title is set only after every row is written. An exception skips it and shows a
            ' timed alert instead.
            ActiveReportTitle = CurrentReportName
        Catch e As Exception
            TimedAlert("There was an error generated in LoadLocationSpeedIntoGrid: " & e.Message)
        End Try
    End Sub

    'Puts MEOW Effects Report into a Data Grid
    Private Sub LoadMEOWEffectsIntoGrid(ByVal ThisGrid As DataGridView)

        Dim TotalToShow, i, this, thickness As Short
        Dim a As String
        Dim InConeHrs As Short
        Dim TypeDesc As String
        Dim mcolumn As DataGridViewColumn
        Dim mdirection As ListSortDirection

        Dim sLine As String = ""

        'Fill in columns for each record. First Column is county name
        Dim ThisItem As Short = -1
        For i = 0 To NumCountiesWithWindsComputed - 1
            If Val(Right(EdgeCoordsArray(i).CountyFIPS, 3)) >= 500.0# Then GoTo Skip2End 'It's a Puerto Rico, Guam, etc. county
            If (EdgeCoordsArray(i).MaxMEOWCat <= 0) Then GoTo Skip2End 'No need to log county unless it gets exposure to wind
            ' Non-default counties are dropped only when the local-areas option is on.
            If (MEOWEffectsLocalAreas) Then If (EdgeCoordsArray(i).DefaultCounty = False) Then GoTo Skip2End

            If (WindEffectsErrorCone) Then
                ' The error-cone test runs only when that option is set, and InConeHrs is read
                ' after the call.
                ComputeCountyInErrorCone(1.0, InConeHrs, i) 'See if this county is in the error cone
                ' A negative InConeHrs means the county lies outside the error cone.
                If InConeHrs < 0 Then GoTo Skip2End
            End If

            ' This follows the same row pattern: row 0 is reused, and later counties add a row
            ' first.
            ThisItem += 1
            If ThisItem > 0 Then ThisGrid.Rows.Add("")

            this = 0
            sLine = State(EdgeCoordsArray(i).StateNumber).Abbrev
            sLine = sLine & " " & EdgeCoordsArray(i).CountyName
            ' The county's category, 1 to 6, is the thickness for both of its cells.
            thickness = EdgeCoordsArray(i).MaxMEOWCat
            PutMEOWOnGrid(ThisGrid, thickness, ThisItem, this, sLine)

            this = 1 'Put MEOW class into the field set aside for it.
            ' Any category outside 1 to 6 leaves sLine holding the state and county text, which
            ' then goes into column 1.
            Select Case EdgeCoordsArray(i).MaxMEOWCat
                Case 1
                    sLine = ">=035 knots (39mph) and <50 knots (58mph)"
                Case 2
                    sLine = ">=050 knots (58mph) and <65 knots (75mph)"
                Case 3
                    sLine = ">=065 knots (75mph) and <80 knots (92mph)"
                Case 4
                    sLine = ">=080 knots (92mph) and <95 knots (109mph)"
                Case 5
                    sLine = ">=095 knots (109mph) and <110 knots (127mph)"
                Case 6
                    sLine = ">=110 knots (127mph)......"
            End Select
            PutMEOWOnGrid(ThisGrid, thickness, ThisItem, this, sLine)

Skip2End:
        Next

        ' ThisItem ends as the last row index, or -1 when no county qualified; the title shows the
        ' row count.
        AffectedThisMEOW = ThisItem + 1
        ' ThisItem cannot go below -1, so this guard only pins the count at zero.
        If AffectedThisMEOW < 0 Then AffectedThisMEOW = 0

        TypeDesc = ""
        ' Areas other than these three leave TypeDesc empty.
        Select Case CurrentMEOWArea
            Case AreaOfMEOW.Gulf
                TypeDesc = "GULF"
            Case AreaOfMEOW.Southeast
                TypeDesc = "SE US"
            Case AreaOfMEOW.Northeast
                TypeDesc = "NE US"
        End Select
        sLine = " " & TypeDesc
        ' Both speeds are knots converted to mph. For example, a wind of 100 kt gives CInt(115.08)
        ' and " Wind 115mph".
        sLine = sLine & " Wind " & Str(CInt(CurrentMEOWWindSpeed * 1.1508)) & "mph"
        sLine = sLine & " Motion" & Str(CInt(CurrentMEOWFwdSpeed * 1.1508)) & "mph"
        ActiveReportTitle = CurrentReportName & sLine & " (" & Str(AffectedThisMEOW) & " Items)"

        ' The new column is replaced at once. Sort types other than 3 and 6 keep column 1 with
        ' mdirection's default, Ascending.
        mcolumn = New DataGridViewColumn
        mcolumn = ThisGrid.Columns(1)
        ' Zero is written back to the shared AnalysisSortType, so later reports also see 6.
        If AnalysisSortType = 0 Then AnalysisSortType = 6
        Select Case AnalysisSortType
            Case 6
                mcolumn = ThisGrid.Columns(1)
                mdirection = ListSortDirection.Descending
            Case 3
                mcolumn = ThisGrid.Columns(0)
                mdirection = ListSortDirection.Ascending
        End Select
        ' This uses the grid's built-in sort on the chosen column.
        If mcolumn.Index > -1 Then
            ThisGrid.Sort(mcolumn, mdirection)
        End If

    End Sub

    ''' <summary>
    ''' Each county gets day 1 to 3 rain in columns 1 to 3, a total in column 4, and its name in
    ''' column 0.
    ''' </summary>
    Private Sub LoadQPFIntoGrid(ByVal ThisGrid As DataGridView)
        Dim i As Short
        Dim CountInches As Short
        Dim Qpf2Use As Short
        Dim RainfallDesc As String = ""
        Dim FieldInfo(3) As String
        Dim wantedRow As Short
        Dim thickness As Short
        Dim AnyRainFound As Boolean
        Dim Day As Short
        Dim Dayz As Long

        RainfallDesc = ""
        Dim CountyDesc As String = ""
        Dim StringVal As String = ""
        Dim UpperRange As String = ""
        Dim CountyState As String = ""

        wantedRow = -1
        'You would go through each Qpf  day and display it/them on the grid.

        For i = 0 To NumCountiesWithWindsComputed - 1
            AnyRainFound = False
            ' A county is kept when any of days 1 to 3 has rain above zero.
            For Day = 1 To 3
                If EdgeCoordsArray(i).QPFAmountDay(Day) > 0 Then AnyRainFound = True
            Next
            If Not AnyRainFound Then GoTo GotoSkip

            If QPFLocalAreas Then If Not EdgeCoordsArray(i).DefaultCounty Then GoTo GotoSkip 'County is unwanted.

            wantedRow = wantedRow + 1
            If wantedRow > 0 Then ThisGrid.Rows.Add("")

            Qpf2Use = 0
            Dim TotalQpfthisCounty As Short = 0
            For Dayz = 1 To 4
                Select Case Dayz
                    Case 1, 2, 3
                        ' Amounts are in hundredths of an inch. A value of 150 gives "1.50 to 2.00
                        ' Inches ", and any unlisted value adds one inch, so 275 gives "2.75 to
                        ' 3.75".
                        Qpf2Use = EdgeCoordsArray(i).QPFAmountDay(Dayz) 'Use this as an order by parameter
                        Select Case Qpf2Use
                            Case 0
                                UpperRange = ""
                            Case 1 'Skip 00 and 00.25  ----------------------------------
                                UpperRange = " to 0.25"
                            Case 25 'Skip 25 and 00.50  --------------------------------
                                UpperRange = " to 0.50"
                            Case 50 'Skip 50 and 00.75  --------------------------------
                                UpperRange = " to 1.00"
                            Case 100
                                UpperRange = " to 1.50"
                            Case 150
                                UpperRange = " to 2.00"
                            Case Else
                                UpperRange = " to " & Strings.Format((Qpf2Use + 100) / 100, "##0.00")
                        End Select
                        CountyState = Strings.Format(Qpf2Use / 100, "##0.00")
                        CountyDesc = CountyState & UpperRange & " Inches "
                        ' The running total is passed as thickness, so day cells carry cumulative
                        ' values. Days of 25, 50 and 0 pass 25, 75 and 75. The sum is a Short and
                        ' would throw past 32767, with no handler here.
                        TotalQpfthisCounty = TotalQpfthisCounty + EdgeCoordsArray(i).QPFAmountDay(Dayz)
                        PutRainfallOnGrid(ThisGrid, TotalQpfthisCounty, wantedRow, Dayz, CountyDesc)
                    Case 4
                        CountyState = Strings.Format(TotalQpfthisCounty / 100, "##0.00")
                        ' Column 4 shows the three-day sum. For the example above it reads "0.75
                        ' Inches or more".
                        CountyDesc = CountyState & " Inches or more"
                        Qpf2Use = TotalQpfthisCounty
                        PutRainfallOnGrid(ThisGrid, TotalQpfthisCounty, wantedRow, Dayz, CountyDesc)
                End Select
            Next

            ' Setting Dayz to 0 writes the name cell, which carries the full total as its
            ' thickness.
            Dayz = 0
            CountyDesc = State(EdgeCoordsArray(i).StateNumber).Abbrev
            CountyDesc = CountyDesc & " " & EdgeCoordsArray(i).CountyName
            PutRainfallOnGrid(ThisGrid, TotalQpfthisCounty, wantedRow, Dayz, CountyDesc)

GotoSkip:
        Next

        'Sort the list box agreeably.
        Dim mcolumn As New DataGridViewColumn
        Dim mdirection As ListSortDirection

        ' Any sort type but Alphabetical (3), such as another report's, takes the default, Most Rain
        ' (the total, with mdirection's default Ascending, largest first through the comparer).
        mcolumn = ThisGrid.Columns(4)
        ' As in the MEOW report, zero is stored back as 6 in the shared setting.
        If AnalysisSortType = 0 Then AnalysisSortType = 6
        Select Case AnalysisSortType
            Case 6
                mcolumn = ThisGrid.Columns(4)
                mdirection = ListSortDirection.Ascending
            Case 3
                mcolumn = ThisGrid.Columns(0)
                mdirection = ListSortDirection.Ascending
        End Select
        ' Unlike the MEOW report, there is no index check here, so columns 0 and 4 must exist.
        ThisGrid.Sort(New GridSortComparer(mcolumn, mdirection))

    End Sub


End Module
