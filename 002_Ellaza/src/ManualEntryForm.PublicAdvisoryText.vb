' Builds a plain-text public advisory for each of the current storm's records by filling in a line
' template read from PubTemp.txt. WritePub reads the template into an array and opens an output
' file named after the first record's storm. For each record it works out the local issue time and
' the times 3 and 6 hours later. It then replaces every bracketed tag such as [07] in each
' template line with text drawn from Advisory1, wraps long lines and writes them between an "XPUB"
' header and an "NNNN" trailer. Some tags reuse values that earlier tags set on the same record,
' so the order of tags in the template matters.
Partial Public Class ManualEntryForm
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' The template is read once. The same lines are then expanded again for each record, 1 to
    ''' CurrentStormTotalRecords, and all output goes to file number 1.
    ''' </summary>
    Private Sub WritePub()
        Dim LastLine As Short
        Dim J As Short
        Dim M As Short
        Dim CurrStormPointer As Short
        Dim DOT As Single
        Dim UOT As Single
        Dim DNM As Single
        Dim COSNM As Single
        Dim PressChangeIN As Single
        Dim PressRounded As Single
        Dim Wind34, Wind64 As Integer
        Dim ConFlag As Short
        Dim WarnCnt As Short
        Dim WarnCntA As Short
        Dim WarnCntAll As Short
        Dim DispLine As String
        Dim PubLine(100) As String
        Dim Pub$
        Dim Line4 As String
        Dim LatCent1, LonCent1 As Single
        Dim LatCent6, LonCent6 As Single
        Dim LatValue As Single
        Dim LonValue As Single
        Dim DirTo As String
        Dim LTAng As Short
        Dim SpeedKnots As Short
        Dim SpeedMPH As Short
        Dim DOTDigit As Short
        Dim TextLine As String
        Dim AMPM As String
        Dim RawLine As String
        Dim AdvyDtg1 As Date
        Dim AdvyLocalDtg As Date
        Dim FcstDtg As Date
        Dim ZtoLTag As Short
        Dim ZtoLTag1 As Short
        Dim ZOffset1 As Short
        Dim InDaylightSavingTime As Boolean
        Dim InitDtg As Date
        Dim AdvyNum As String
        Dim AdvySuffix As String
        Dim CategoryStr As String = ""
        Dim AMPM1 As String
        Dim AMPM3 As String
        Dim AMPM6 As String
        Dim Fill5 As String = ""
        Dim RemPart As String
        Dim STag As String
        Dim TextAhead As String
        Dim WeekDayNum As Short
        Dim MonAbbrevList As String
        Dim MonNum As Short
        Dim DayNum As Short
        Dim YearNum As Short
        Dim FcstHours As Short
        Dim WindChange As Short
        Dim TextValue As Single
        Dim kt2mph As Short
        Dim WarnCntN As Short
        Dim WarnCntB As Short
        Dim NArraySize As Short
        Dim UseLPIfNoNext As Boolean
        ' Every string starts empty so that concatenation and the Select Case tests on these
        ' variables never see Nothing.
        Pub = ""
        AdvyNum = ""
        Line4 = ""
        DirTo = ""
        AdvySuffix = ""
        AMPM = ""
        AMPM1 = ""
        AMPM6 = ""
        AMPM3 = ""
        RawLine = ""
        RemPart = ""
        STag = ""
        TextLine = ""
        DispLine = ""
        TextAhead = ""
        MonAbbrevList = ""

        Try
            ' File number 1 is used first for reading the template and later for writing. The
            ' template must therefore be closed before the output file is opened.
            Pub = Folders.HurrevacAppDataDirectory & "\PubTemp.txt"

            FileOpen(1, Pub, OpenMode.Input)
            'Read Template into array, one line at a time
            While Not EOF(1)
                ' LastLine starts at 0, so template lines are stored from index 1 and index 0
                ' stays unused. PubLine holds indexes 0 to 100, so a template longer than 100
                ' lines raises an index error, which ends in the Catch.
                LastLine = LastLine + 1
                PubLine(LastLine) = LineInput(1)
            End While
            ' FileClose with no argument closes every file opened through FileOpen, here just the
            ' template.
            FileClose()

            ' Output mode replaces any earlier file. The name always uses record 1's storm name,
            ' even when later records are written to the same file.
            Pub = Folders.TextFileDirectory & "\" & UCase$(RTrim(Advisory1(1).StormName)) & "_PubAdvy.txt"

            FileOpen(1, Pub, OpenMode.Output)
            ' Three lines of blanks come before the first advisory block.
            For M = 1 To 3
                PrintLine(1, "  ")
            Next
            For CurrStormPointer = 1 To CurrentStormTotalRecords
                UseLPIfNoNext = False

                'Set up temp string to hold advy number
                AdvyNum = Strings.Right("00" & LTrim$(Str$(Advisory1(CurrStormPointer).AdvyNumber)), 2)
                ' An AdvyType above 1 marks the advisory with an "A" suffix, both in the XPUB
                ' header and in the [03] text.
                If Advisory1(CurrStormPointer).AdvyType > 1 Then AdvyNum = AdvyNum & "A"
                PrintLine(1, "XPUB" & AdvyNum)

                ' The date is built from its numeric month, day and year, so the current culture's
                ' date order does not apply.
                InitDtg = DateSerial(Advisory1(CurrStormPointer).AdvyYear, Advisory1(CurrStormPointer).AdvyMonth, Advisory1(CurrStormPointer).AdvyDate)

                ' InitDtg is midnight on the advisory date. Adding AdvyTimeZ hours gives the issue
                ' time, and the local offset is added to that.
                ZtoLTag = Advisory1(CurrStormPointer).AdvyTimeZ

                AdvyDtg1 = DateAdd("h", ZtoLTag, InitDtg)
                ' The flag from IsStandardOrDaylight chooses between the daylight and standard
                ' offsets, so the local time follows the season of the issue date.
                IsStandardOrDaylight(AdvyDtg1, InDaylightSavingTime)

                If InDaylightSavingTime Then
                    ZtoLTag1 = ZtoDaylightOffset
                Else
                    ZtoLTag1 = ZtoStandardOffset
                End If
                AdvySuffix = FcstHourSuffix(1)
                ' For example, AdvyTimeZ 15 on a date in daylight time, with ZtoDaylightOffset of
                ' -4, gives a local hour of 11. GetAMPMHour then formats that hour into AMPM1.
                AdvyLocalDtg = DateAdd("h", ZtoLTag1, AdvyDtg1)
                ZOffset1 = Hour(AdvyLocalDtg)
                GetAMPMHour(ZOffset1, AMPM)
                AMPM1 = AMPM
                ' The local times 6 and 3 hours after issue are formatted now for [24], which
                ' gives the next-advisory time.
                FcstDtg = DateAdd("h", 6, AdvyLocalDtg)
                ZOffset1 = Hour(FcstDtg)
                GetAMPMHour(ZOffset1, AMPM)
                AMPM6 = AMPM
                FcstDtg = DateAdd("h", 3, AdvyLocalDtg)
                ZOffset1 = Hour(FcstDtg)
                GetAMPMHour(ZOffset1, AMPM)
                AMPM3 = AMPM

                For J = 1 To LastLine
                    ' ConFlag is cleared for each template line. When it is above 0 after the line
                    ' prints, a blank separator line may follow.
                    ConFlag = 0
                    STag = ""
                    RawLine = PubLine(J)
                    RemPart = RawLine

                    Do
                        ' Each pass finds the first "[" left in the line, replaces the 4-character
                        ' tag there and rescans the rebuilt line. The loop ends when no "["
                        ' remains.
                        DOTDigit = InStr(RemPart, "[")
                        If DOTDigit > 0 Then
                            STag = Mid(RemPart, DOTDigit, 4)
                            TextLine = ""
                            ' TextLine is the text after the tag. For example, in "AT [04] TODAY"
                            ' the tag starts at 4, so the last 13 - 7 = 6 characters, " TODAY",
                            ' are kept.
                            If Len(RemPart) > DOTDigit + 3 Then TextLine = Strings.Right(RemPart, Len(RemPart) - (DOTDigit + 3))
                            Select Case STag
                                Case "[01]"
                                    ' Status values other than 1 to 3 leave TextAhead as it was,
                                    ' which may be the text from an earlier record.
                                    Select Case Advisory1(CurrStormPointer).StatusOfStorm
                                        Case 1 : TextAhead = "DEPRESSION"
                                        Case 2 : TextAhead = "TROPICAL STORM"
                                        Case 3 : TextAhead = "HURRICANE"
                                    End Select
                                    DispLine = TextAhead
                                Case "[02]"
                                    DispLine = UCase$(RTrim(Advisory1(CurrStormPointer).StormName))
                                Case "[03]"
                                    DispLine = "ADVISORY NUMBER " & Strings.Right(Str(Advisory1(CurrStormPointer).AdvyNumber), 2)
                                    If Advisory1(CurrStormPointer).AdvyType > 1 Then DispLine = "INTERMEDIATE ADVISORY NUMBER " & Strings.Right(Str(Advisory1(CurrStormPointer).AdvyNumber), 2) & "A"
                                Case "[04]" : DispLine = AMPM1
                                Case "[05]" : DispLine = AdvySuffix
                                Case "[06]"
                                    ' This gives the first three letters of the local weekday
                                    ' name, in upper case, for example "TUE". WeekdayName follows
                                    ' the current culture's language.
                                    WeekDayNum = Weekday(AdvyLocalDtg, FirstDayOfWeek.Sunday)
                                    DispLine = UCase$(Strings.Left(WeekdayName(WeekDayNum, False, FirstDayOfWeek.Sunday), 3))
                                Case "[07]"
                                    MonNum = Month(AdvyLocalDtg)
                                    MonAbbrevList = "JANFEBMARAPRMAYJUNJULAUGSEPOCTNOVDEC"
                                    ' Each month takes three characters in the list, so the start
                                    ' is month * 3 - 2. For March, 3 * 3 - 2 = 7 gives "MAR".
                                    DispLine = Mid$(MonAbbrevList, (MonNum * 3) - 2, 3)
                                Case "[08]"
                                    DayNum = DateAndTime.Day(AdvyLocalDtg)
                                    ' Str$ adds a leading space for positive numbers, so day 5
                                    ' becomes " 5" and the field stays two characters wide.
                                    DispLine = Strings.Right(Str(DayNum), 2)
                                Case "[09]"
                                    YearNum = Year(AdvyLocalDtg)
                                    DispLine = Strings.Right(Str(YearNum), 4)
                                ' The Z hour becomes a four-character time. AdvyTimeZ 3 gives
                                ' "0300", and 15 gives "01500", which is cut to "1500".
                                Case "[11]" : DispLine = Strings.Right("0" & LTrim$(Str$(Advisory1(CurrStormPointer).AdvyTimeZ)) & "00", 4)
                                Case "[25]"
                                    NArraySize = 1
                                    ' Categories 1 to 4 are read in turn. The text attached to
                                    ' them is hurricane warning, hurricane watch, tropical storm
                                    ' warning and tropical storm watch. Each call fills WarnLine
                                    ' with WarnCntN segments.
                                    GetWarnings(CurrStormPointer, NArraySize, WarnCntN)
                                    DispLine = ""

                                    WarnCntB = 0
                                    If WarnCntN > 0 Then
                                        For M = 1 To WarnCntN
                                            WarnCntB = WarnCntB + 1
                                            If WarnCntB = 1 Then
                                                ' The segments of one category are joined with " AND
                                                ' ". Two hurricane warning segments X and Y give "A
                                                ' HURRICANE WARNING IS IN EFFECT X AND Y.   ".
                                                DispLine = DispLine & "A HURRICANE WARNING IS IN EFFECT " & WarnLine(M)
                                            Else
                                                DispLine = DispLine & " AND " & WarnLine(M)
                                            End If
                                        Next
                                        DispLine = DispLine & ".   "
                                    End If
                                    NArraySize = 2
                                    GetWarnings(CurrStormPointer, NArraySize, WarnCntN)
                                    WarnCntB = 0
                                    If WarnCntN > 0 Then
                                        For M = 1 To WarnCntN
                                            WarnCntB = WarnCntB + 1
                                            If WarnCntB = 1 Then
                                                DispLine = DispLine & "A HURRICANE WATCH IS IN EFFECT " & WarnLine(M)
                                            Else
                                                DispLine = DispLine & " AND " & WarnLine(M)
                                            End If
                                        Next
                                        DispLine = DispLine & ".   "
                                    End If

                                    NArraySize = 3
                                    GetWarnings(CurrStormPointer, NArraySize, WarnCntN)
                                    WarnCntB = 0
                                    If WarnCntN > 0 Then
                                        For M = 1 To WarnCntN
                                            WarnCntB = WarnCntB + 1
                                            If WarnCntB = 1 Then
                                                DispLine = DispLine & "A TROPICAL STORM WARNING IS IN EFFECT " & WarnLine(M)
                                            Else
                                                DispLine = DispLine & " AND " & WarnLine(M)
                                            End If
                                        Next
                                        DispLine = DispLine & ".   "
                                    End If
                                    NArraySize = 4
                                    GetWarnings(CurrStormPointer, NArraySize, WarnCntN)
                                    WarnCntB = 0
                                    If WarnCntN > 0 Then
                                        For M = 1 To WarnCntN
                                            WarnCntB = WarnCntB + 1
                                            If WarnCntB = 1 Then
                                                DispLine = DispLine & "A TROPICAL STORM WATCH IS IN EFFECT " & WarnLine(M)
                                            Else
                                                DispLine = DispLine & " AND " & WarnLine(M)
                                            End If
                                        Next
                                        DispLine = DispLine & ".   "
                                    End If
                                    ' "NONE" marks a line with no watches or warnings. If the
                                    ' template line holds only this tag, the check below skips
                                    ' printing it.
                                    If DispLine = "" Then DispLine = "NONE" Else ConFlag = 1
                                Case "[12]"
                                    LatValue = Advisory1(CurrStormPointer).InitLat
                                    ' Latitude keeps one decimal and is right-aligned in four
                                    ' characters. For example, 5 becomes "5.0", padded to " 5.0".
                                    DispLine = Strings.Right("   " & Format(LatValue, "##.0"), 4)
                                Case "[13]"
                                    LonValue = Advisory1(CurrStormPointer).InitLon
                                    ' Longitude uses a five-character field, so 80.2 becomes "
                                    ' 80.2".
                                    DispLine = Strings.Right("    " & Format(LonValue, "###.0"), 5)
                                Case "[14]"
                                    If CurrStormPointer > 1 Then
                                        LatCent1 = Advisory1(CurrStormPointer - 1).InitLat
                                        LonCent1 = Advisory1(CurrStormPointer - 1).InitLon
                                    Else
                                        Line4 = "   "
                                    End If
                                    ' Motion is the bearing from the previous advisory's center to
                                    ' this one. On the first advisory there is no previous center,
                                    ' so the field stays blank.
                                    If CurrStormPointer > 1 Then ComputeAzimuth(LatCent1, LonCent1, Advisory1(CurrStormPointer).InitLat, Advisory1(CurrStormPointer).InitLon, LTAng, DirTo)
                                    ' ComputeAzimuth's 16-point compass abbreviation is spelled
                                    ' out in full. A DirTo that matches none of them leaves Line4
                                    ' as it was.
                                    Select Case DirTo
                                        Case "N" : Line4 = "NORTH"
                                        Case "NNE" : Line4 = "NORTH-NORTHEAST"
                                        Case "NE" : Line4 = "NORTHEAST"
                                        Case "ENE" : Line4 = "EAST-NORTHEAST"
                                        Case "E" : Line4 = "EAST"
                                        Case "ESE" : Line4 = "EAST-SOUTHEAST"
                                        Case "SE" : Line4 = "SOUTHEAST"
                                        Case "SSE" : Line4 = "SOUTH-SOUTHEAST"
                                        Case "S" : Line4 = "SOUTH"
                                        Case "SSW" : Line4 = "SOUTH-SOUTHWEST"
                                        Case "SW" : Line4 = "SOUTHWEST"
                                        Case "WSW" : Line4 = "WEST-SOUTHWEST"
                                        Case "W" : Line4 = "WEST"
                                        Case "WNW" : Line4 = "WEST-NORTHWEST"
                                        Case "NW" : Line4 = "NORTHWEST"
                                        Case "NNW" : Line4 = "NORTH-NORTHWEST"
                                    End Select
                                    DispLine = Line4
                                Case "[15]"
                                    'Compute LonToLat ratio for subsequent distance calculation
                                    Select Case Advisory1(CurrStormPointer).InitLat
                                        ' The east-west degree difference is scaled by a factor
                                        ' that falls as latitude rises. For example, InitLat 27.5
                                        ' falls in the 25 to 30 band and gives 0.92. Negative
                                        ' latitudes take the Case Else value of 0.99.
                                        ' LonToLatRatio is not declared in this method, so the
                                        ' value stays set after it returns.
                                        Case 0.0F To 15.0F : LonToLatRatio = 0.99
                                        Case 15.0001F To 20.0F : LonToLatRatio = 0.975
                                        Case 20.0001F To 25.0F : LonToLatRatio = 0.95
                                        Case 25.0001F To 30.0F : LonToLatRatio = 0.92
                                        Case 30.0001F To 35.0F : LonToLatRatio = 0.88
                                        Case 35.0001F To 40.0F : LonToLatRatio = 0.83
                                        Case 40.0001F To 45.0F : LonToLatRatio = 0.77
                                        Case 45.0001F To 50.0F : LonToLatRatio = 0.69
                                        Case Is > 50.0F : LonToLatRatio = 0.69
                                        Case Else : LonToLatRatio = 0.99
                                    End Select
                                    LatCent6 = Advisory1(CurrStormPointer).F12HrLat
                                    LonCent6 = Advisory1(CurrStormPointer).F12HrLon
                                    If Advisory1(CurrStormPointer).AdvyType > 1 Then
                                        FcstHours = 6
                                    Else
                                        FcstHours = 9
                                    End If
                                    DOT = System.Math.Abs(LatCent6 - Advisory1(CurrStormPointer).InitLat)
                                    UOT = System.Math.Abs(LonCent6 - Advisory1(CurrStormPointer).InitLon) * LonToLatRatio
                                    ' A zero east-west difference is raised to 0.0001 so that the
                                    ' division in Atan has a nonzero divisor.
                                    If UOT = 0.0 Then UOT = 0.0001
                                    DNM = System.Math.Atan(DOT / UOT)
                                    COSNM = System.Math.Cos(DNM)
                                    If COSNM <> 0.0 Then SpeedKnots = UOT / COSNM * (60 / FcstHours)
                                    ' The speed shown is the record's stored AdvySpeed. [15] shows
                                    ' that value multiplied by 1.1508, and [16] shows the product
                                    ' multiplied by 1.625.
                                    SpeedKnots = Advisory1(CurrStormPointer).AdvySpeed
                                    ' Assigning to Short rounds the result. For example, AdvySpeed
                                    ' 10 gives 11.508, which becomes 12. Then 12 * 1.625 = 19.5,
                                    ' which becomes 20.
                                    SpeedMPH = SpeedKnots * 1.1508
                                    kt2mph = SpeedMPH * 1.625
                                    ' Only the last two characters are kept, so a three-digit
                                    ' value loses its leading digit.
                                    DispLine = Strings.Right(Str$(SpeedMPH), 2)
                                ' kt2mph is set only in [15], so [16] must come after [15] in the
                                ' template. Otherwise it shows the value from an earlier record,
                                ' or 0.
                                Case "[16]" : DispLine = Strings.Right(Str$(kt2mph), 2)
                                Case "[17]"
                                    TextValue = Advisory1(CurrStormPointer).InitMaxWind * 1.1508
                                    ' InitMaxWind times 1.1508 is passed to GetToNearest5, and
                                    ' Wind64 afterwards holds the value shown, right-aligned in
                                    ' three characters.
                                    GetToNearest5(TextValue, Wind64)
                                    DispLine = Strings.Right("   " & Str$(Wind64), 3)
                                Case "[18]"
                                    ' This is built from the Wind64 left by [17], so [18] depends
                                    ' on [17] coming earlier for the same record.
                                    TextValue = CInt(Wind64 * 1.625)
                                    GetToNearest5(TextValue, Wind34)
                                    DispLine = Strings.Right("   " & Str$(Wind34), 3)
                                Case "[19]"
                                    ' The sign of the difference between the F12HrMaxWind and
                                    ' InitMaxWind values picks the phrase. Any rise gives "SOME
                                    ' STRENGTHENING", whatever its size.
                                    WindChange = Advisory1(CurrStormPointer).F12HrMaxWind - Advisory1(CurrStormPointer).InitMaxWind
                                    Select Case WindChange
                                        Case Is > 0 : CategoryStr = "SOME STRENGTHENING"
                                        Case Is < 0 : CategoryStr = "SOME WEAKENING"
                                        Case 0 : CategoryStr = "NO CHANGE IN STRENGTH"
                                    End Select
                                    DispLine = CategoryStr
                                Case "[20]"
                                    DispLine = ""
                                    WarnCnt = 0
                                    ' WarnCnt ends up as the largest of the four quadrant radii,
                                    ' or 0 when none is positive. When it is 0 the line is left
                                    ' empty.
                                    If Advisory1(CurrStormPointer).Init64NE > WarnCnt Then WarnCnt = Advisory1(CurrStormPointer).Init64NE
                                    If Advisory1(CurrStormPointer).Init64SE > WarnCnt Then WarnCnt = Advisory1(CurrStormPointer).Init64SE
                                    If Advisory1(CurrStormPointer).Init64SW > WarnCnt Then WarnCnt = Advisory1(CurrStormPointer).Init64SW
                                    If Advisory1(CurrStormPointer).Init64NW > WarnCnt Then WarnCnt = Advisory1(CurrStormPointer).Init64NW
                                    If WarnCnt > 0 Then
                                        CategoryStr = "HURRICANE FORCE WINDS EXTEND OUTWARD UP TO" & Str(WarnCnt) & " MILES..."
                                        ' For example, radii of 40, 30, 20 and 35 give " 40
                                        ' MILES... 66 KM", since 40 * 1.65 = 66.
                                        CategoryStr = CategoryStr & Str(CInt(WarnCnt * 1.65)) & " KM FROM THE CENTER."
                                        DispLine = CategoryStr
                                        ConFlag = 1
                                    End If
                                Case "[21]"
                                    DispLine = ""
                                    WarnCnt = 0
                                    ' Works the same way as [20], but uses the four 34-named
                                    ' quadrant radii.
                                    If Advisory1(CurrStormPointer).Init34NE > WarnCnt Then WarnCnt = Advisory1(CurrStormPointer).Init34NE
                                    If Advisory1(CurrStormPointer).Init34SE > WarnCnt Then WarnCnt = Advisory1(CurrStormPointer).Init34SE
                                    If Advisory1(CurrStormPointer).Init34SW > WarnCnt Then WarnCnt = Advisory1(CurrStormPointer).Init34SW
                                    If Advisory1(CurrStormPointer).Init34NW > WarnCnt Then WarnCnt = Advisory1(CurrStormPointer).Init34NW
                                    If WarnCnt > 0 Then
                                        CategoryStr = "TROPICAL STORM FORCE WINDS EXTEND OUTWARD UP TO" & Str(WarnCnt) & " MILES..."
                                        CategoryStr = CategoryStr & Str(CInt(WarnCnt * 1.65)) & " KM FROM THE CENTER."
                                        DispLine = CategoryStr
                                        ConFlag = 1
                                    End If
                                ' For example, a pressure of 985 becomes "   985", cut to " 985".
                                Case "[22]" : DispLine = Strings.Right("   " & Str(Advisory1(CurrStormPointer).AdvyPress), 4)
                                Case "[23]"
                                    ' For example, a pressure of 985 gives 30.12 - 35 * 0.0295 =
                                    ' 29.0875. Format turns this into "29.09", which is converted
                                    ' back to a Single, and Str then gives " 29.09", cut to
                                    ' "29.09".
                                    PressChangeIN = 30.12 - (1020 - Advisory1(CurrStormPointer).AdvyPress) * 0.0295
                                    PressRounded = Format(PressChangeIN, "#0.00")
                                    DispLine = Strings.Right("   " & Str(PressRounded), 5)
                                Case "[24]"
                                    ' A full advisory (AdvyType 1) gives the 6-hour time. When
                                    ' UseLPIfNoNext is set, it gives both the 3-hour and the
                                    ' 6-hour times. Any other type gives only the 3-hour time.
                                    If Advisory1(CurrStormPointer).AdvyType = 1 Then
                                        If Not UseLPIfNoNext Then
                                            DispLine = "THE NEXT ADVISORY WILL BE ISSUED BY THE NATIONAL HURRICANE CENTER AT " & AMPM6 & " " & AdvySuffix
                                        Else
                                            DispLine = "AN INTERMEDIATE ADVISORY WILL BE ISSUED BY THE NATIONAL HURRICANE CENTER AT " & AMPM3 & " " & AdvySuffix
                                            DispLine = DispLine & " FOLLOWED BY THE NEXT COMPLETE ADVISORY AT " & AMPM6 & " " & AdvySuffix
                                        End If
                                    Else
                                        DispLine = "THE NEXT ADVISORY WILL BE ISSUED BY THE NATIONAL HURRICANE CENTER AT " & AMPM3 & " " & AdvySuffix
                                    End If
                                Case "[29]"
                                    NArraySize = 1
                                    ' WarnCntAll is the number of hurricane warning segments plus
                                    ' tropical storm warning segments. [30] to [32] also read it,
                                    ' so they must come after [29] in the template.
                                    GetWarnings(CurrStormPointer, NArraySize, WarnCntN)
                                    WarnCntA = WarnCntN
                                    NArraySize = 3
                                    GetWarnings(CurrStormPointer, NArraySize, WarnCntN)
                                    WarnCntAll = WarnCntA + WarnCntN
                                    DispLine = ""
                                    If WarnCntAll > 0 Then
                                        CategoryStr = "STORM SURGE FLOODING OF ___ TO ___ FEET ABOVE NORMAL TIDE LEVELS..."
                                        CategoryStr = CategoryStr & "ALONG WITH EXTREMELY LARGE AND DANGEROUS BATTERING WAVES...IS EXPECTED "
                                        CategoryStr = CategoryStr & "NEAR AND TO THE NORTHEAST OF WHERE THE CENTER CROSSES THE COAST."
                                        DispLine = CategoryStr
                                        ConFlag = 1
                                    End If
                                Case "[30]"
                                    CategoryStr = ""
                                    If WarnCntAll > 0 Then
                                        CategoryStr = "STORM TOTAL RAINFALLS OF __ TO __ INCHES...WITH LOCALLY HIGHER AMOUNTS...ARE "
                                        CategoryStr = CategoryStr & "LIKELY IN ASSOCIATION WITH " & UCase$(RTrim(Advisory1(CurrStormPointer).StormName)) & "."
                                        ConFlag = 1
                                    End If
                                    DispLine = CategoryStr
                                Case "[31]"
                                    CategoryStr = ""
                                    If WarnCntAll > 0 Then
                                        CategoryStr = "THERE IS A THREAT OF ISOLATED TORNADOES OVER _________________."
                                        ConFlag = 1
                                    End If
                                    DispLine = CategoryStr
                                Case "[32]"
                                    CategoryStr = ""
                                    If WarnCntAll > 0 Then
                                        CategoryStr = "THE CENTER OF " & UCase$(RTrim(Advisory1(CurrStormPointer).StormName)) & " IS LIKELY TO MAKE LANDFALL ON THE __________COAST ON __________."
                                        ConFlag = 1
                                    End If
                                    DispLine = CategoryStr
                            End Select
                            ' The tag is swapped for its text, while the text before and after it
                            ' is kept. A tag that no case matches still has its 4 characters
                            ' replaced, using whatever DispLine already holds.
                            RemPart = Strings.Left(RemPart, DOTDigit - 1) & DispLine & TextLine
                        Else
                            Exit Do
                        End If
                    Loop

                    ' STag holds only the last tag replaced on this line, so the checks here and
                    ' below see just that tag.
                    If LTrim$(RTrim(RemPart)) <> "NONE" Then
                        ' A line with warning text gets ConFlag raised, so it is followed by a
                        ' blank line. A "NONE" line is never printed, so it gets no separator.
                        If STag = "[25]" Or STag = "[26]" Or STag = "[27]" Or STag = "[28]" Then ConFlag = ConFlag + 1
                        ' Lines longer than 70 characters are split at the first space at or after
                        ' position 71. The part before that space is printed, and the part after
                        ' it is rescanned. If no space exists from 71 onward, the loop stops and
                        ' the whole rest is printed as one long line.
                        Do While Len(RemPart) > 70
                            For M = 71 To Len(RemPart)
                                Fill5 = Mid$(RemPart, M, 1)
                                If Fill5 = " " Then
                                    ' Each printed piece is upper-cased and has its leading spaces
                                    ' removed, so the space left at a split point does not start
                                    ' the next line.
                                    PrintLine(1, LTrim$(UCase(Strings.Left(RemPart, M - 1))))
                                    RemPart = Strings.Right(RemPart, Len(RemPart) - M)
                                    Continue Do
                                End If
                            Next
                            Exit Do
                        Loop

                        'now print remainder with any excess removed
                        If RemPart <> "" Then PrintLine(1, LTrim(UCase(RemPart)))
                    End If

                    If LTrim$(RTrim(RemPart)) <> "" Then
                        ' Only these tags can add a blank line after their paragraph, and only
                        ' when the line is non-empty and ConFlag is above 0. [09] never raises
                        ' ConFlag by itself.
                        If STag = "[09]" Or STag = "[20]" Or STag = "[25]" Or STag = "[21]" Or STag = "[29]" Or STag = "[30]" Or STag = "[31]" Then
                            If ConFlag > 0 Then
                                PrintLine(1, "  ") : ConFlag = 0
                            End If
                        End If
                    End If
                Next

                ' Each record's block ends with "NNNN" and six blank lines, which separates it
                ' from the next block.
                PrintLine(1, "NNNN")
                For M = 1 To 6
                    PrintLine(1, " ")
                Next
            Next

            ' The output is closed only after all records are written.
            FileClose()

        Catch ex As Exception
            Dim StrX As String
            StrX = "Error in WritePub routine"
            ' On any error, all open files are closed and a message is shown. Lines already
            ' written stay in the output file.
            FileClose()
            MsgBox(StrX)
        End Try
    End Sub

End Class
