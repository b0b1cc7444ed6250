' Builds label text for storm advisories and forecast points, and walks the selected archive or
' active storms to fill per-storm label tables and wind colors. The two loaders,
' LoadMultipleArchiveStormShapes and LoadMultipleStormShapes, each call LoadOtherItemShapes first
' for the QPF and gage overlays. Then, for each selected storm, they either hand it to
' DoAnalysisPlot or build a table from GetArchiveStormLabeling or GetActiveStormLabeling. Both
' loaders switch the main timer off and show the wait cursor while they run, then put the timer
' back to its earlier state. GetInitAdvyStats fills the shared AdvisoryLabelComponents and joins
' the fields chosen in AdvisoryLabelsWanted. GetInitDayDateThisAdvy and GetShortDayDate turn a
' date into short day, date and 12-hour time strings.
Option Strict Off
Option Explicit On

Partial Module mod_MapDrawingRoutines

    '------------------------------------------------------------------------------------------------
    'Purpose: Get stats for archive forecast start
    '------------------------------------------------------------------------------------------------
    Private Sub GetArchiveStormLabeling(ByVal StormNum As Integer, ByVal AdvyIndex As Integer, ByRef SmallLabel As String, ByRef LargeLabel As String)
        Dim StrmType As String = ""
        Dim ArcStormName As String = "blank"
        Dim AdvyNum As String = "0"
        Dim AdvyTime As String = "0/0/0"
        Dim AdvyLat As String
        Dim AdvyLon As String
        Dim DateTimeLabel As String
        Dim ThisMaxWnd As Integer = 0
        Dim ThisMaxKt As String = "0"
        Dim ThisMaxMph As String = "0"
        Dim ThisMaxSS As Integer
        Dim ThisMinPress As String = "0"
        AdvyLat = "0.0N"
        AdvyLon = "0.0W"

        StrmType = ArchiveStormStats(StormNum).StormType
        ' Keeps the first letter as stored and lowercases the rest, so "ANDREW" becomes "Andrew";
        ' an empty StormName gives Mid a length of -1, which makes it throw an ArgumentException.
        ArcStormName = Mid(ArchiveStormStats(StormNum).StormName, 1, 1) & LCase(Mid(ArchiveStormStats(StormNum).StormName, 2, Len(ArchiveStormStats(StormNum).StormName) - 1))
        SmallLabel = ArcStormName
        AdvyNum = ArchiveAdvisoryStats(StormNum, AdvyIndex).AdvisoryNumber
        AdvyTime = ArchiveAdvisoryStats(StormNum, AdvyIndex).DateTimeZ
        'Format into local time
        DateTimeLabel = " "
        GetDateTimeConversion(AdvyTime, DateTimeLabel)
        ThisMaxWnd = ArchiveAdvisoryStats(StormNum, AdvyIndex).MaxWindKts
        ' Str puts a leading space before a positive number, so 65 knots reads " 65kt".
        ThisMaxKt = Str(ThisMaxWnd) & "kt"
        ' Knots times 1.1508 gives mph, rounded by CInt: 100 kt gives 115.08, shown as " 115mph".
        ThisMaxMph = Str(CInt(ThisMaxWnd * 1.1508)) & "mph"
        ThisMaxSS = StormCat(CShort(ThisMaxWnd))
        ' Negative latitudes are negated and tagged S instead of N, so -12.5 becomes " 12.5S".
        AdvyLat = Str(ArchiveAdvisoryStats(StormNum, AdvyIndex).PastPoints.Lat) & "N"
        If (ArchiveAdvisoryStats(StormNum, AdvyIndex).PastPoints.Lat < 0.0!) Then
            AdvyLat = Str(-ArchiveAdvisoryStats(StormNum, AdvyIndex).PastPoints.Lat) & "S"
        End If
        AdvyLon = Str(ArchiveAdvisoryStats(StormNum, AdvyIndex).PastPoints.Lon) & "W"
        ' Longitudes above 180 are turned into east degrees as 360 minus the value, so 190 becomes
        ' " 170E"; anything up to 180 is labeled W as stored.
        If (ArchiveAdvisoryStats(StormNum, AdvyIndex).PastPoints.Lon > 180.0!) Then
            AdvyLon = Str(360.0! - ArchiveAdvisoryStats(StormNum, AdvyIndex).PastPoints.Lon) & "E"
        End If
        ' LargeLabel has four lines: type, name and advisory number; the converted date; "Lat"
        ' with latitude and longitude; and the mph wind with the category from StormCat.
        LargeLabel = StrmType & " " & ArcStormName & " Advy " & AdvyNum & vbCrLf & DateTimeLabel
        LargeLabel = LargeLabel & vbCrLf & "Lat" & AdvyLat & " " & AdvyLon & vbCrLf
        LargeLabel = LargeLabel & "Wind " & ThisMaxMph & " Cat" & Str(ThisMaxSS)
    End Sub

    '------------------------------------------------------------------------------------------------
    'Purpose: Get initial advisory label
    '         Several strings are constructed for possible use in labeling the storm
    '--------------------------------------------------------------------------------------------------
    Private Sub GetInitAdvyStats(ByVal ThisAdvy As Short, ByRef FinalLabel As String)
        Dim KK As Short
        Dim ThisAdvy1 As String = ""

        ' Advisory types 3, 4 and 5 add a letter suffix A, B or C to the advisory number; any
        ' other type leaves the suffix empty.
        Select Case Advisory1(ThisAdvy).AdvyType

            Case 3
                ThisAdvy1 = "A"
            Case 4
                ThisAdvy1 = "B"
            Case 5
                ThisAdvy1 = "C"
        End Select

        Dim ThisDate As String
        Dim ThisTime As String
        Dim DayOfWk As String = ""
        ThisDate = ""
        ThisTime = ""
        GetInitDayDateThisAdvy(ThisAdvy, DayOfWk, ThisDate, ThisTime)
        ' Pads to at least two digits and keeps only the last two, so 7 gives "Advy# 07" and 123
        ' gives "Advy# 23". Every component ends in a space so that the joined fields stay apart.
        AdvisoryLabelComponents.AdvyNum = "Advy# " & Right$("00" & LTrim$(Str$(Advisory1(ThisAdvy).AdvyNumber)), 2) & ThisAdvy1 & " "
        AdvisoryLabelComponents.DayOfWk = DayOfWk & " "
        AdvisoryLabelComponents.ThisDate = ThisDate & " "
        AdvisoryLabelComponents.ThisTime = ThisTime & " "
        If (AdvisoryLabelsWanted.SpeedsInMPH) Then
            AdvisoryLabelComponents.MaxWnd = LTrim$(Str$(MaxPublicWindMPH(Advisory1(ThisAdvy).InitMaxWind))) & "mph "
        Else
            AdvisoryLabelComponents.MaxWnd = LTrim$(Str$(Advisory1(ThisAdvy).InitMaxWind)) & "kt "
        End If

        ' The category and the pressure are not trimmed, so Str$ leaves a leading space, as in
        ' "SSCat 3 " and " 985mb ".
        AdvisoryLabelComponents.SSCat = "SSCat" & Str$(StormCat(Advisory1(ThisAdvy).InitMaxWind)) & " "
        AdvisoryLabelComponents.Press = Str$(Advisory1(ThisAdvy).AdvyPress) & "mb "
        If (AdvisoryLabelsWanted.SpeedsInMPH) Then
            ' A forward speed of 10 kt becomes 11.508 and rounds to "12mph". With the "##" format
            ' a zero speed prints no digits, giving "movg mph ".
            AdvisoryLabelComponents.FwdSpd = "movg " & Format$(CInt(Advisory1(ThisAdvy).AdvySpeed * 1.1508), "##") & "mph "
        Else
            AdvisoryLabelComponents.FwdSpd = "movg " & Format$(CInt(Advisory1(ThisAdvy).AdvySpeed), "##") & "kt "
        End If

        ' Fields are always appended in this fixed order, whatever order they were chosen in; if
        ' no flag is set, FinalLabel stays empty.
        FinalLabel = ""
        'Here check to see which of the strings are to be displayed and form the final label.
        '   checking to see if the user selected Yes to have for himself
        '   one display the advisory number
        '   two display the day of the week
        '   three display the date
        '   four display the time
        If (AdvisoryLabelsWanted.TextAdvisoryNumber) Then
            FinalLabel = FinalLabel & AdvisoryLabelComponents.AdvyNum
        End If
        If (AdvisoryLabelsWanted.TextDayOfWeek) Then
            FinalLabel = FinalLabel & AdvisoryLabelComponents.DayOfWk
        End If
        If (AdvisoryLabelsWanted.TextDate) Then
            FinalLabel = FinalLabel & AdvisoryLabelComponents.ThisDate
        End If
        If (AdvisoryLabelsWanted.TextTime) Then
            FinalLabel = FinalLabel & AdvisoryLabelComponents.ThisTime
        End If
        If (AdvisoryLabelsWanted.TextMaxWind) Then
            FinalLabel = FinalLabel & AdvisoryLabelComponents.MaxWnd
        End If
        If (AdvisoryLabelsWanted.TextSSCat) Then
            FinalLabel = FinalLabel & AdvisoryLabelComponents.SSCat
        End If
        If (AdvisoryLabelsWanted.TextPressure) Then
            FinalLabel = FinalLabel & AdvisoryLabelComponents.Press
        End If
        If (AdvisoryLabelsWanted.TextFwdSpeed) Then
            FinalLabel = FinalLabel & AdvisoryLabelComponents.FwdSpd
        End If
    End Sub

    '-------------------------------------------------------------------------------------------
    'Purpose: Set strings for advisory label given advisory.
    '-------------------------------------------------------------------------------------------
    Private Sub GetInitDayDateThisAdvy(ByVal Advy As Short, ByRef DayOfWk As String, ByRef ShortDate As String, ByRef ShortTime As String)

        Dim AdvyHour As Short
        Dim ThisAdvyTime As String
        Dim NewMonthString As String
        Dim Hour As Short
        Dim NewMonth As Short
        Dim NewDay As Short
        Dim NewYear As Short
        Dim NewDayOfWk As Short
        Dim TmpSTr As String

        ' Every value comes from the advisory's AdvyDateTimeL; Weekday uses its default, in which
        ' Sunday is 1 and Saturday is 7.
        With Advisory1(Advy)
            NewMonth = Month(.AdvyDateTimeL)
            NewDay = Microsoft.VisualBasic.DateAndTime.Day(.AdvyDateTimeL)
            NewYear = Year(.AdvyDateTimeL)
            Hour = Microsoft.VisualBasic.DateAndTime.Hour(.AdvyDateTimeL)
            NewDayOfWk = Microsoft.VisualBasic.DateAndTime.Weekday(.AdvyDateTimeL)
        End With
        NewMonthString = ""
        ThisAdvyTime = ""
        Select Case NewMonth
            Case 1
                NewMonthString = "Jan"
            Case 2
                NewMonthString = "Feb"
            Case 3
                NewMonthString = "Mar"
            Case 4
                NewMonthString = "Apr"
            Case 5
                NewMonthString = "May"
            Case 6
                NewMonthString = "Jun"
            Case 7
                NewMonthString = "Jul"
            Case 8
                NewMonthString = "Aug"
            Case 9
                NewMonthString = "Sep"
            Case 10
                NewMonthString = "Oct"
            Case 11
                NewMonthString = "Nov"
            Case 12
                NewMonthString = "Dec"
        End Select
        Select Case NewDayOfWk
            Case 1
                DayOfWk = "Sun"
            Case 2
                DayOfWk = "Mon"
            Case 3
                DayOfWk = "Tue"
            Case 4
                DayOfWk = "Wed"
            Case 5
                DayOfWk = "Thu"
            Case 6
                DayOfWk = "Fri"
            Case 7
                DayOfWk = "Sat"
        End Select
        ' Turns the 24-hour clock into a 12-hour label. Hour 0 gives " 12AM", hour 12 gives "12
        ' Noon", hour 15 gives "3 PM" and hour 9 gives "9 AM".
        AdvyHour = Hour  'Figure out of if this is PM or AM
        Select Case Hour
            Case 0
                ThisAdvyTime = "12AM"
            Case 12
                ThisAdvyTime = "Noon"
            Case Is > 12
                AdvyHour = Hour - 12
                ThisAdvyTime = "PM"
            Case Else
                ThisAdvyTime = "AM"
        End Select
        TmpSTr = ""
        TmpSTr = LTrim$(Str$(AdvyHour))
        ' Only midnight leaves AdvyHour at 0. Blanking it keeps a "0" from appearing before
        ' "12AM".
        If (AdvyHour = 0) Then
            TmpSTr = ""
        End If
        ' Str$ adds the leading space, so the 14th of September reads "Sep 14".
        ShortDate = NewMonthString & Str$(NewDay)
        ShortTime = TmpSTr & " " & ThisAdvyTime

    End Sub
    '-------------------------------------------------------------------------------------------
    'Purpose: Set strings for forecast points given Forecast Hour index.
    '-------------------------------------------------------------------------------------------
    Private Sub GetShortDayDate(ByVal FHr As Short, ByRef DayOfWk As String, ByRef ShortDate As String, ByRef ShortTime As String)

        Dim AdvyHour As Short
        Dim ThisAdvyTime As String
        Dim NewMonthString As String
        Dim Hour As Short
        Dim NewMonth As Short
        Dim NewDay As Short
        Dim NewYear As Short
        Dim NewDayOfWk As Short
        Dim TmpSTr As String

        ' Uses the same formatting as GetInitDayDateThisAdvy, but takes the date from
        ' FcstHourDateTime at the forecast hour index FHr instead of from an advisory.
        NewMonth = Month(FcstHourDateTime(FHr))
        NewDay = Microsoft.VisualBasic.DateAndTime.Day(FcstHourDateTime(FHr))
        NewYear = Year(FcstHourDateTime(FHr))
        Hour = Microsoft.VisualBasic.DateAndTime.Hour(FcstHourDateTime(FHr))
        NewDayOfWk = Microsoft.VisualBasic.DateAndTime.Weekday(FcstHourDateTime(FHr))
        NewMonthString = ""
        ThisAdvyTime = ""
        Select Case NewMonth
            Case 1
                NewMonthString = "Jan"
            Case 2
                NewMonthString = "Feb"
            Case 3
                NewMonthString = "Mar"
            Case 4
                NewMonthString = "Apr"
            Case 5
                NewMonthString = "May"
            Case 6
                NewMonthString = "Jun"
            Case 7
                NewMonthString = "Jul"
            Case 8
                NewMonthString = "Aug"
            Case 9
                NewMonthString = "Sep"
            Case 10
                NewMonthString = "Oct"
            Case 11
                NewMonthString = "Nov"
            Case 12
                NewMonthString = "Dec"
        End Select
        Select Case NewDayOfWk
            Case 1
                DayOfWk = "Sun"
            Case 2
                DayOfWk = "Mon"
            Case 3
                DayOfWk = "Tue"
            Case 4
                DayOfWk = "Wed"
            Case 5
                DayOfWk = "Thu"
            Case 6
                DayOfWk = "Fri"
            Case 7
                DayOfWk = "Sat"
        End Select
        AdvyHour = Hour  'Figure out of if this is PM or AM
        Select Case Hour
            Case 0
                ThisAdvyTime = "12AM"
            Case 12
                ThisAdvyTime = "Noon"
            Case Is > 12
                AdvyHour = Hour - 12
                ThisAdvyTime = "PM"
            Case Else
                ThisAdvyTime = "AM"
        End Select
        TmpSTr = ""
        TmpSTr = LTrim$(Str$(AdvyHour))
        If (AdvyHour = 0) Then
            TmpSTr = ""
        End If
        ShortDate = NewMonthString & Str$(NewDay)
        ShortTime = TmpSTr & " " & ThisAdvyTime

    End Sub

    ''' <summary>
    ''' The purpose of this function is to load all storm shapes.
    ''' </summary>
    ''' <remarks>
    ''' They are color coded by wind speed.
    ''' The routine runs through the advisories of all the selected archive storms.
    ''' </remarks>
    Private Sub LoadMultipleArchiveStormShapes()
        Dim NewColumn As DataColumn
        Dim NewTable As DataTable
        Dim NewRow As DataRow
        Dim BoxOffsettmp As Single
        Dim AdmCatColor As Color
        Dim YY As Single
        Dim WkgCatOffset As Single
        Dim i As Integer
        Dim J As Integer
        Dim ICurrentAdvNum As Short
        Dim WkgCat As Integer
        Dim SmallLabel As String
        Dim LargeLabel As String
        Dim ThisYear As String
        Dim MainTimerEnabled As Boolean

        ' The timer's current state is saved and the timer is kept off while storms load; the
        ' saved state is put back at the end.
        MainTimerEnabled = My.Forms.Ellaza.MainTimer.Enabled
        My.Forms.Ellaza.MainTimer.Enabled = False
        My.Forms.Ellaza.WaitCursorOn()

        i = 0
        J = 0
        ICurrentAdvNum = 0
        ' Overlays such as QPF and the gages are drawn before any storm is processed.
        LoadOtherItemShapes()
        BoxOffsettmp = CInt(100.0! / ScreenWidth)
        ' Cleared before the loop and read after it, where it decides whether the archive year
        ' label is called a second time with False.
        AnalysisDisplayIsOn = False

        For i = 1 To NumberArchiveStorms
            ' An unselected storm jumps to NextStormIndex, which sits just before Next i, so it
            ' gets no table and its StormDisplayed flag is left unchanged.
            If Not ArchiveStormStats(i).StormSelected Then GoTo NextStormIndex

            ' Defaults to the last advisory, which is used for the labels unless an earlier
            ' selected advisory is found below.
            ICurrentAdvNum = ArchiveStormStats(i).NumberOfAdvisories
            ' Storms marked for analysis go to DoAnalysisPlot and the analysis buttons instead of
            ' getting a label table.
            If ArchiveStormStats(i).ArchiveStormToAnalyze Then
                If ArchiveStormStats(i).StormSelected Then
                    DoAnalysisPlot()
                    Call My.Forms.Ellaza.ActivateAnalysisButtons()
                End If
                GoTo NextStormIndex
            End If

            ArchiveStormStats(i).AdvisoryHighlightDisplayed = False
            For J = 1 To ArchiveStormStats(i).NumberOfAdvisories
                ' The selection is held as "#" followed by the advisory number. A match that is
                ' not the last advisory becomes the labeled advisory and sets the highlight flag.
                ' If several match, the last one wins.
                If ArchiveStormStats(i).AdvisorySelected = "#" & ArchiveAdvisoryStats(i, J).AdvisoryNumber Then
                    If J <> ArchiveStormStats(i).NumberOfAdvisories Then
                        ICurrentAdvNum = J
                        ArchiveStormStats(i).AdvisoryHighlightDisplayed = True
                        YY = 0.05!
                    End If
                End If
            Next J
            If ArchiveStormStats(i).NumberOfAdvisories > 1 Then
                For J = 2 To ArchiveStormStats(i).NumberOfAdvisories
                Next J
            End If
            For J = 1 To ArchiveStormStats(i).NumberOfAdvisories
                ' Winds of 64 kt and up give red, 50 to 63 give yellow and 34 to 49 give blue.
                ' Below 34 kt AdmCatColor keeps the color from the previous advisory, because
                ' there is no Else here.
                WkgCat = ArchiveAdvisoryStats(i, J).MaxWindKts
                If WkgCat >= 64 Then
                    AdmCatColor = Color.Red
                ElseIf WkgCat >= 50 Then
                    AdmCatColor = Color.Yellow
                ElseIf WkgCat >= 34 Then
                    AdmCatColor = Color.Blue
                End If
                WkgCatOffset = 0.05!
            Next J


            ' A new two-column string table, Name and Stats, is built for each storm. It holds one
            ' row with the small and large labels.
            NewTable = New DataTable
            NewColumn = New DataColumn("Name")
            Dim NewColumn1 As DataColumn = New DataColumn("Stats")
            NewColumn.DataType = System.Type.GetType("System.String")
            NewColumn1.DataType = System.Type.GetType("System.String")
            NewTable.Columns.Add(NewColumn)
            NewTable.Columns.Add(NewColumn1)
            NewRow = NewTable.NewRow()

            SmallLabel = " "
            LargeLabel = " "
            J = ICurrentAdvNum
            GetArchiveStormLabeling(i, J, SmallLabel, LargeLabel)
            ThisYear = ""
            ' Only when YearOfThisArchiveFile is one of these two values is a year taken from
            ' characters 7 and 8 of the last advisory's DateTimeZ. Values above 80 get "19", so
            ' "92" becomes "1992", while "05" and "80" become "2005" and "2080".
            If (YearOfThisArchiveFile = "9999") Or (YearOfThisArchiveFile = "9998") Then
                ThisYear = Mid$(ArchiveAdvisoryStats(i, ArchiveStormStats(i).NumberOfAdvisories).DateTimeZ, 7, 2)
                If Val(ThisYear) > 80 Then
                    ThisYear = "19" & ThisYear
                Else
                    ThisYear = "20" & ThisYear
                End If
            End If

            NewRow.Item("Name") = SmallLabel
            NewRow.Item("Stats") = LargeLabel
            NewTable.Rows.Add(NewRow)
            ' Set only for storms that reach the table step; storms sent to analysis skip it.
            ArchiveStormStats(i).StormDisplayed = True
NextStormIndex:

        Next i

        ' The year label is always called with True, then called again with False if the analysis
        ' display came on during the loop.
        My.Forms.Ellaza.DoArchiveYearLabel(True)

        ActiveStormShapesAreLoaded = False
        ArchiveStormShapesAreLoaded = True

        If AnalysisDisplayIsOn = True Then
            My.Forms.Ellaza.DoArchiveYearLabel(False)
        End If

        If MainTimerEnabled Then
            My.Forms.Ellaza.MainTimer.Enabled = True
        Else
            My.Forms.Ellaza.MainTimer.Enabled = False
        End If
        My.Forms.Ellaza.WaitCursorOff()

    End Sub

    ''' <summary>
    ''' The purpose of this function is to load all storm shapes.
    ''' </summary>
    ''' <remarks>
    ''' They are color coded by wind speed.
    ''' The routine runs through the advisories of all the selected active storms.
    ''' </remarks>
    Private Sub LoadMultipleStormShapes()
        Dim HrNow As Short
        Dim AdmCatColor As Color
        Dim BoxOffsettmp As Single
        Dim YY As Single
        Dim i As Integer
        Dim J As Integer
        Dim WkgCat As Integer
        Dim SmallLabel As String
        Dim LargeLabel As String
        Dim MainTimerEnabled As Boolean

        MainTimerEnabled = My.Forms.Ellaza.MainTimer.Enabled
        My.Forms.Ellaza.MainTimer.Enabled = False
        My.Forms.Ellaza.WaitCursorOn()

        J = 0
        i = 0
        ' LoadOtherItemShapes reads PlotIsForActives, which this routine sets only later inside
        ' the loop for analysis storms, so the overlays use whatever value that flag held before
        ' the call.
        BoxOffsettmp = CInt(100.0! / ScreenWidth)
        LoadOtherItemShapes()
        For i = 1 To NumberActiveStorms
            If Not StormStats(i).StormSelected Then GoTo NextStormCheck

            ' Active analysis storms set PlotIsForActives and ACurrentStormHasBeenLoaded, then
            ' skip the label and forecast tables.
            If StormStats(i).ActiveStormToAnalyze Then
                If StormStats(i).StormSelected Then
                    PlotIsForActives = True
                    DoAnalysisPlot()
                    ACurrentStormHasBeenLoaded = True
                End If
                GoTo NextStormCheck
            End If
            J = 1
            Do
                HrNow = 1
                Do
                    HrNow = HrNow + 1
                Loop While HrNow <= 36
                J = J + 1
            Loop While J <= 7
            If StormStats(i).NumberOfAdvisories > 1 Then
                For J = 2 To StormStats(i).NumberOfAdvisories
                Next J
            End If
            For J = 1 To StormStats(i).NumberOfAdvisories
                ' Uses the same wind bands as the archive loader, but winds below 34 kt get white
                ' here.
                WkgCat = AdvisoryStats(i, J).MaxWindKts
                If WkgCat >= 64 Then
                    AdmCatColor = Color.Red
                ElseIf WkgCat >= 50 Then
                    AdmCatColor = Color.Yellow
                ElseIf WkgCat >= 34 Then
                    AdmCatColor = Color.Blue
                Else
                    AdmCatColor = Color.White
                End If

                YY = 0.05!
            Next J

            J = 1

            Do
                J = J + 1
            Loop While J <= 7

            J = 1

            Do
                AdmCatColor = Color.Transparent
                J = J + 1
            Loop While J <= 7


            Dim NewTable As New DataTable
            Dim NewColumn As DataColumn = New DataColumn("Name")
            Dim NewColumn1 As DataColumn = New DataColumn("Stats")
            NewColumn.DataType = System.Type.GetType("System.String")
            NewColumn1.DataType = System.Type.GetType("System.String")
            NewTable.Columns.Add(NewColumn)
            NewTable.Columns.Add(NewColumn1)
            Dim NewRow As DataRow = NewTable.NewRow()

            SmallLabel = " "
            LargeLabel = " "
            ' Active storms are always labeled from their latest advisory; there is no
            ' advisory-selection search as in the archive loader.
            J = StormStats(i).NumberOfAdvisories
            GetActiveStormLabeling(i, J, SmallLabel, LargeLabel)
            NewRow.Item("Name") = SmallLabel
            NewRow.Item("Stats") = LargeLabel
            NewTable.Rows.Add(NewRow)

            Dim CatLabel As String = " "
            'Pull out the hour of the latest advisory.
            Dim Hour As Short = 0
            Dim FcstHourOffsets As String = " "
            Dim FcstHourOffset As Short = 0
            Dim CurrentAdvyII As Short = 0
            Dim LabelStr As String = " "


            ' The hour is the last two characters of the latest advisory's DateTimeZ; for example
            ' "…15" gives hour 15, and through the lookup below, an offset of 0.
            Hour = CShort(Val(Right$(AdvisoryStats(i, StormStats(i).NumberOfAdvisories).DateTimeZ, 2)))
            FcstHourOffsets = "030405000102030405000102030405000102030405000102"
            ' Each hour reads one two-digit entry from FcstHourOffsets: hour 0 reads characters 1
            ' and 2 ("03"), and hour 21 reads characters 43 and 44 ("00"). Hours from 24 up read
            ' past the end, so Mid returns "" and the offset becomes 0.
            FcstHourOffset = CShort(Val(Mid$(FcstHourOffsets, (Hour * 2) + 1, 2)))
            ' Forecast point labels are built only when both advisory labels and forecast point
            ' labels are switched on.
            If (AdvisoryLabelsWanted.AdvisoryLabelsOn = True) And _
                (AdvisoryLabelsWanted.LabelForecastPoints = True) Then
                ' Steps down by 24 through five forecast hours. With an offset of 3 these are 114,
                ' 90, 66, 42 and 18. Each one matches the Case with the same offset, so CatLabel
                ' is always set, and the hours map to FcstPoints columns 7, 6, 5, 4 and 2.
                For J = (117 - FcstHourOffset) To (21 - FcstHourOffset) Step -24

                    Select Case J
                        Case (21 - FcstHourOffset)
                            CurrentAdvyII = 2
                            CatLabel = " cat " & Str$(StormCat(CShort(FcstPoints(i, CurrentAdvyII).MaxWnd)))
                        Case (45 - FcstHourOffset)
                            CurrentAdvyII = 4
                            CatLabel = " cat " & Str$(StormCat(CShort(FcstPoints(i, CurrentAdvyII).MaxWnd)))
                        Case (69 - FcstHourOffset)
                            CurrentAdvyII = 5
                            CatLabel = " cat " & Str$(StormCat(CShort(FcstPoints(i, CurrentAdvyII).MaxWnd)))
                        Case (93 - FcstHourOffset)
                            CurrentAdvyII = 6
                            CatLabel = " cat " & Str$(StormCat(CShort(FcstPoints(i, CurrentAdvyII).MaxWnd)))
                        Case (117 - FcstHourOffset)
                            CurrentAdvyII = 7
                            CatLabel = " cat " & Str$(StormCat(CShort(FcstPoints(i, CurrentAdvyII).MaxWnd)))

                    End Select
                    LabelStr = FcstHourDateTimeString(J) & CatLabel

                    ' Each forecast point gets its own one-row table with a single Fcst column.
                    Dim NewTable1 As New DataTable
                    Dim NewColumn2 As DataColumn = New DataColumn("Fcst")
                    NewColumn2.DataType = System.Type.GetType("System.String")
                    NewTable1.Columns.Add(NewColumn2)
                    Dim NewRow1 As DataRow = NewTable1.NewRow()
                    NewRow1.Item("Fcst") = LabelStr
                    NewTable1.Rows.Add(NewRow1)

                    ' Set only inside this loop, so a storm processed while forecast labels are
                    ' off is not marked as displayed here.
                    StormStats(i).StormDisplayed = True
                Next J

            End If
NextStormCheck:
        Next i

        ActiveStormShapesAreLoaded = True
        ArchiveStormShapesAreLoaded = False
        ' The saved timer state is put back by direct assignment before the map is redrawn.
        My.Forms.Ellaza.MainTimer.Enabled = MainTimerEnabled
        My.Forms.Ellaza.StormMap.Refresh()
        My.Forms.Ellaza.WaitCursorOff()

    End Sub
    ''' <summary>
    ''' Draws the QPF when either the active or the archive day is nonzero, picking the side by
    ''' PlotIsForActives. Each side's data is loaded once. Loading one side clears the other side's
    ''' loaded flag and chosen day, so switching sides forces a reload. PlotQPF runs on every call
    ''' once a day is chosen.
    ''' </summary>
    Private Sub LoadOtherItemShapes()
        If ((ActiveQPFDayChosen <> 0) Or (ArcQPFDayChosen <> 0)) Then
            If PlotIsForActives Then
                QPFDayChosen = ActiveQPFDayChosen
                If Not ActiveQPFDataLoaded Then
                    ' ChooseQPFFile is cleared before each GetQPFData load, on both branches.
                    ChooseQPFFile = False
                    GetQPFData()
                    ActiveQPFDataLoaded = True
                    ArcQPFDataLoaded = False
                    ArcQPFDayChosen = 0
                End If
            Else
                QPFDayChosen = ArcQPFDayChosen
                If Not ArcQPFDataLoaded Then
                    ChooseQPFFile = False
                    GetQPFData()
                    ArcQPFDataLoaded = True
                    ActiveQPFDataLoaded = False
                    ActiveQPFDayChosen = 0
                End If
            End If
            PlotQPF()
        End If

        ' River gages, tide gages and the flood outlook are drawn only when the plot is for active
        ' storms.
        If RiverGagesOn AndAlso PlotIsForActives Then
            DrawRiverGages()
        End If
        If DALMELIATideGagesOn AndAlso PlotIsForActives Then
            DrawDALMELIATideGages()
        End If
        If FloodOutlookOn AndAlso PlotIsForActives Then
            DrawFloodOutlook()
        End If
    End Sub

End Module
