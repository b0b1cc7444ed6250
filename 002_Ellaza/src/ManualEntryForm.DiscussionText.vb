' Fills a line template read from DiscTemp.txt with values from each discussion-type advisory in
' Advisory1 and writes the result to a per-storm text file. WriteDiscuss reads the whole template
' once, then repeats it for every advisory whose AdvyType is 1, replacing four-character codes
' from [01] to [41] with storm status, name, number, local time and date, and the initial and
' forecast positions and winds. It reads the shared advisory array, CurrentStormTotalRecords, the
' folder paths and the Z offsets. It also sets ActiveStormYear. GetAMPMHour turns a 24-hour local
' hour into the 12-hour text used for the [04] code.
Partial Public Class ManualEntryForm
    Inherits HurrevacBaseForm

    Private Sub WriteDiscuss()

        '*******************************************************************************
        '* Subroutine to print the text version misc. data to a TCA Text File          *
        '*******************************************************************************
        Dim DiscussTemp(100) As String
        Dim NumDTempLine As Short, TimePart As String = "", IsStandardTime As Boolean
        Dim AdvyIntervalOffset As Short, ZtoCurrentOffset As Short
        Dim CurAdvyNo As Short, BuildString As String = "", WhileLine As String = "", Advisory As String = ""
        Dim LoopCnt As Short, NumWhiles As Short, TempString As String = ""
        Dim TempInt As Short, TCAIndex As Short, CurrentHour As Short, MonthDay As Short
        Dim WeekDayNum As Short, MonthNum As Short, YearNum As Short
        Dim AMPMHour As String = "", AMPMHourCurrent As String = ""
        Dim CurHourSuffix As String = "", TCAField As String = "", BTStormType As String = ""
        Dim MonthString As String = "", CharString As String = ""
        Dim CurrentDate As Date, AdvyIntervalDate As Date, CurrentIntervalDate As Date
        Dim T12HrAdvyDate As Date, T24HrAdvyDate As Date, T36HrAdvyDate As Date, T48HrAdvyDate As Date
        Dim T72HrAdvyDate As Date, T96HrAdvyDate As Date, T120HrAdvyDate As Date
        Dim AdvyLat As Single, AdvyLon As Single

        Try
            '******************************************************************************************
            '* Consolidate all lines of the Discussion Template file into a string array for processsing
            '*  array through loop and place into BuildString as it loops                             **
            '* NOTE: I know that a string builder is preferable to concatenating strings, but in the
            '*       interest of time and practicality, and very small files, we'll just concatenate
            '******************************************************************************************
            TimePart = Folders.HurrevacAppDataDirectory & "\DiscTemp.txt"
            'Open Template file for input
            FileOpen(1, TimePart, OpenMode.Input)
            'If we are not at the end of the file
            While Not EOF(1)
                '   Increment Line array index
                NumDTempLine += 1
                '   Load next line from Template file
                DiscussTemp(NumDTempLine) = LineInput(1)
            End While
            'Close the input file
            FileClose()
            '*****************************
            '* Open a file for the output
            '*****************************
            TimePart = Folders.TextFileDirectory & "\" & UCase(RTrim(Advisory1(1).StormName)) & "_Discuss.txt"
            ' File number 1 can be reused here because FileClose above closed every open file. The
            ' name comes from the first advisory's storm name, in upper case and with trailing
            ' spaces removed.
            FileOpen(1, TimePart, OpenMode.Output)
            '*******************************************************************
            '* Print three blank lines to the TCA Text File (newline characters)
            '*******************************************************************
            For TempInt = 1 To 3
                PrintLine(1, "  ")
            Next
            '*******************************
            '* Scroll through the advisories  -- load correct index parts into following variables
            '******************************
            For CurAdvyNo = 1 To CurrentStormTotalRecords
                '* Determine if the current advisory is the correct time format (1 = Discussion) --
                '  i.e. Program always uses discussion per update form (modified TCA) discussion
                If Advisory1(CurAdvyNo).AdvyType <> 1 Then
                    GoTo NextAdvy
                End If
                ' Writes a header with a two-digit advisory number. For example, number 7 gives
                ' "007", whose right two characters make XDISCUSS07, and number 123 becomes
                ' XDISCUSS23.
                PrintLine(1, "XDISCUSS" & Strings.Right("00" & LTrim(Str$(Advisory1(CurAdvyNo).AdvyNumber)), 2))
                '* Build Initial CurrentDate
                ' ActiveStormYear is not local, so the last discussion advisory's year stays set
                ' after this routine.
                ActiveStormYear = LTrim(Str$(Advisory1(CurAdvyNo).AdvyYear))
                ' The advisory's date at midnight plus AdvyTimeZ hours gives the Z time of the
                ' advisory. Every code below that is based on a date works from this
                ' AdvyIntervalDate.
                CurrentDate = DateSerial(Advisory1(CurAdvyNo).AdvyYear, Advisory1(CurAdvyNo).AdvyMonth, Advisory1(CurAdvyNo).AdvyDate)
                AdvyIntervalOffset = Advisory1(CurAdvyNo).AdvyTimeZ
                AdvyIntervalDate = DateAdd("h", AdvyIntervalOffset, CurrentDate)

                ' The flag set here picks which of the two Z offsets moves the Z time to local
                ' clock time in CurrentIntervalDate. Codes [04] and [06] to [09] come from that
                ' local time, while [10] and the forecast codes stay in Z.
                Call mod_TextFunctions.IsStandardOrDaylight(AdvyIntervalDate, IsStandardTime)
                If IsStandardTime Then
                    ZtoCurrentOffset = ZtoDaylightOffset
                Else
                    ZtoCurrentOffset = ZtoStandardOffset
                End If
                CurHourSuffix = FcstHourSuffix(1)

                CurrentIntervalDate = DateAdd("h", ZtoCurrentOffset, AdvyIntervalDate)
                CurrentHour = Hour(CurrentIntervalDate)
                Call GetAMPMHour(CurrentHour, AMPMHour)
                ' The AM/PM text is saved in its own variable here because CurrentHour is
                ' overwritten later by the forecast time codes.
                AMPMHourCurrent = AMPMHour
                ' Each forecast time is three hours short of the hour in its name. For example, an
                ' advisory at 15Z on the 10th gives T12 = 11th 00Z and T24 = 11th 12Z.
                T12HrAdvyDate = DateAdd("h", 9, AdvyIntervalDate)
                T24HrAdvyDate = DateAdd("h", 21, AdvyIntervalDate)
                T36HrAdvyDate = DateAdd("h", 33, AdvyIntervalDate)
                T48HrAdvyDate = DateAdd("h", 45, AdvyIntervalDate)
                T72HrAdvyDate = DateAdd("h", 69, AdvyIntervalDate)
                T96HrAdvyDate = DateAdd("h", 93, AdvyIntervalDate)
                T120HrAdvyDate = DateAdd("h", 117, AdvyIntervalDate)

                For TCAIndex = 1 To NumDTempLine

                    NumWhiles = 0
                    ' The same template line is rebuilt from scratch for each advisory, so
                    ' substitutions never carry over between advisories.
                    BuildString = DiscussTemp(TCAIndex)
                    WhileLine = BuildString
                    Do
                        ' Each pass handles the first "[" left in the line. The loop ends only
                        ' when no "[" remains, so every bracket in the line gets replaced,
                        ' including one that starts no known code.
                        LoopCnt = InStr(WhileLine, "[", CompareMethod.Binary)
                        If Not (LoopCnt > 0) Then
                            Exit Do
                        End If
                        ' The code is taken as the four characters that start at the bracket, and
                        ' TempString keeps everything after those four characters. A bracket with
                        ' fewer than four characters left yields an unmatched code and an empty
                        ' tail.
                        Advisory = Mid(WhileLine, LoopCnt, 4)
                        TempString = ""
                        If Len(WhileLine) > LoopCnt + 3 Then
                            TempString = Strings.Right(WhileLine, Len(WhileLine) - (LoopCnt + 3))
                        End If
                        With Advisory1(CurAdvyNo)
                            Select Case Advisory
                                Case "[01]"
                                    ' A status other than 1, 2 or 3 leaves BTStormType as it was,
                                    ' which is the text from an earlier advisory in this run, or
                                    ' empty.
                                    Select Case .StatusOfStorm
                                        Case 1
                                            BTStormType = "DEPRESSION"
                                        Case 2
                                            BTStormType = "TROPICAL STORM"
                                        Case 3
                                            BTStormType = "HURRICANE"
                                    End Select
                                    TCAField = BTStormType 'TCAStormStatus
                                Case "[02]"
                                    TCAField = UCase(RTrim(.StormName))
                                Case "[03]"
                                    ' Str$ puts a space before positive numbers, so advisory 5
                                    ' gives " 5" and advisory 12 gives "12".
                                    TCAField = Strings.Right(Str$(.AdvyNumber), 2)
                                Case "[04]"
                                    TCAField = AMPMHourCurrent
                                Case "[05]"
                                    TCAField = CurHourSuffix
                                Case "[06]"
                                    WeekDayNum = Weekday(CurrentIntervalDate)
                                    ' Gives the local day as three upper-case letters, such as
                                    ' "MON".
                                    TCAField = UCase(Strings.Left(WeekdayName(WeekDayNum, False, FirstDayOfWeek.Sunday), 3))
                                Case "[07]"
                                    MonthNum = Month(CurrentIntervalDate)
                                    MonthString = "JANFEBMARAPRMAYJUNJULAUGSEPOCTNOVDEC"
                                    ' Each month takes three characters in MonthString, so month 9
                                    ' starts at position 25 and gives "SEP".
                                    TCAField = Mid(MonthString, (((MonthNum * 3) - 2)), 3)
                                Case "[08]"
                                    MonthDay = DateAndTime.Day(CurrentIntervalDate)
                                    TCAField = Strings.Right(Str$(MonthDay), 2)
                                Case "[09]"
                                    YearNum = Year(CurrentIntervalDate)
                                    TCAField = Strings.Right(Str$(YearNum), 4)
                                Case "[10]"
                                    MonthDay = DateAndTime.Day(AdvyIntervalDate)
                                    CurrentHour = Hour(AdvyIntervalDate)
                                    ' Gives the Z day and hour as "DD/HH00" with the hour padded
                                    ' to two digits. For example, the 5th at 3Z becomes " 5/0300".
                                    TCAField = Strings.Right(Str$(MonthDay), 2) & "/" & Strings.Right("0" & LTrim(Str$(CurrentHour)), 2) & "00"
                                    '* Line 11
                                Case "[11]"
                                    AdvyLat = .InitLat
                                    ' The latitude is right-aligned in four characters. For
                                    ' example, 25.4 stays "25.4" and 9.2 becomes " 9.2".
                                    TCAField = Strings.Right("   " & Format$(AdvyLat, "##.0"), 4)
                                Case "[12]"
                                    AdvyLon = .InitLon
                                    ' The longitude is right-aligned in five characters. For
                                    ' example, 80.5 becomes " 80.5" and -80.5 stays "-80.5".
                                    TCAField = Strings.Right("    " & Format$(AdvyLon, "###.0"), 5)
                                Case "[13]"
                                    ' Max wind should be in Knots
                                    TCAField = Strings.Right("   " & Str$(.InitMaxWind), 3)
                                Case "[14]"
                                    ' Codes [14] to [41] repeat the time, latitude, longitude and
                                    ' wind formats of [10] to [13] for the 12, 24, 36, 48, 72, 96
                                    ' and 120 hour forecast fields.
                                    MonthDay = DateAndTime.Day(T12HrAdvyDate)
                                    CurrentHour = Hour(T12HrAdvyDate)
                                    TCAField = Strings.Right(Str$(MonthDay), 2) & "/" & Strings.Right("0" & LTrim(Str$(CurrentHour)), 2) & "00"
                                Case "[15]"
                                    AdvyLat = .F12HrLat
                                    TCAField = Strings.Right("   " & Format$(AdvyLat, "##.0"), 4)
                                Case "[16]"
                                    AdvyLon = .F12HrLon
                                    TCAField = Strings.Right("    " & Format$(AdvyLon, "###.0"), 5)
                                Case "[17]"
                                    ' Max wind should be in Knots
                                    TCAField = Strings.Right("   " & Str$(.F12HrMaxWind), 3)
                                Case "[18]"
                                    MonthDay = DateAndTime.Day(T24HrAdvyDate)
                                    CurrentHour = Hour(T24HrAdvyDate)
                                    TCAField = Strings.Right(Str$(MonthDay), 2) & "/" & Strings.Right("0" & LTrim(Str$(CurrentHour)), 2) & "00"
                                Case "[19]"
                                    AdvyLat = .F24HrLat
                                    TCAField = Strings.Right("   " & Format$(AdvyLat, "##.0"), 4)
                                Case "[20]"
                                    AdvyLon = .F24HrLon
                                    TCAField = Strings.Right("    " & Format$(AdvyLon, "###.0"), 5)
                                Case "[21]"
                                    ' Max wind should be in Knots
                                    TCAField = Strings.Right("   " & Str$(.F24HrMaxWind), 3)
                                Case "[22]"
                                    MonthDay = DateAndTime.Day(T36HrAdvyDate)
                                    CurrentHour = Hour(T36HrAdvyDate)
                                    TCAField = Strings.Right(Str$(MonthDay), 2) & "/" & Strings.Right("0" & LTrim(Str$(CurrentHour)), 2) & "00"
                                Case "[23]"
                                    AdvyLat = .F36HrLat
                                    TCAField = Strings.Right("   " & Format$(AdvyLat, "##.0"), 4)
                                Case "[24]"
                                    AdvyLon = .F36HrLon
                                    TCAField = Strings.Right("    " & Format$(AdvyLon, "###.0"), 5)
                                Case "[25]"
                                    ' Max wind should be in Knots
                                    TCAField = Strings.Right("   " & Str$(.F36HrMaxWind), 3)
                                Case "[26]"
                                    MonthDay = DateAndTime.Day(T48HrAdvyDate)
                                    CurrentHour = Hour(T48HrAdvyDate)
                                    TCAField = Strings.Right(Str$(MonthDay), 2) & "/" & Strings.Right("0" & LTrim(Str$(CurrentHour)), 2) & "00"
                                Case "[27]"
                                    AdvyLat = .F48HrLat
                                    TCAField = Strings.Right("   " & Format$(AdvyLat, "##.0"), 4)
                                Case "[28]"
                                    AdvyLon = .F48HrLon
                                    TCAField = Strings.Right("    " & Format$(AdvyLon, "###.0"), 5)
                                Case "[29]"
                                    ' Max wind should be in Knots
                                    TCAField = Strings.Right("   " & Str$(.F48HrMaxWind), 3)
                                Case "[30]"
                                    MonthDay = DateAndTime.Day(T72HrAdvyDate)
                                    CurrentHour = Hour(T72HrAdvyDate)
                                    TCAField = Strings.Right(Str$(MonthDay), 2) & "/" & Strings.Right("0" & LTrim(Str$(CurrentHour)), 2) & "00"
                                Case "[31]"
                                    AdvyLat = .F72HrLat
                                    TCAField = Strings.Right("   " & Format$(AdvyLat, "##.0"), 4)
                                Case "[32]"
                                    AdvyLon = .F72HrLon
                                    TCAField = Strings.Right("    " & Format$(AdvyLon, "###.0"), 5)
                                Case "[33]"
                                    ' Max wind should be in Knots
                                    TCAField = Strings.Right("   " & Str$(.F72HrMaxWind), 3)
                                Case "[34]"
                                    MonthDay = DateAndTime.Day(T96HrAdvyDate)
                                    CurrentHour = Hour(T96HrAdvyDate)
                                    TCAField = Strings.Right(Str$(MonthDay), 2) & "/" & Strings.Right("0" & LTrim(Str$(CurrentHour)), 2) & "00"
                                Case "[35]"
                                    AdvyLat = .F96HrLat
                                    TCAField = Strings.Right("   " & Format$(AdvyLat, "##.0"), 4)
                                Case "[36]"
                                    AdvyLon = .F96HrLon
                                    TCAField = Strings.Right("    " & Format$(AdvyLon, "###.0"), 5)
                                Case "[37]"
                                    ' Max wind should be in Knots
                                    TCAField = Strings.Right("   " & Str$(.F96HrMaxWind), 3)
                                Case "[38]"
                                    MonthDay = DateAndTime.Day(T120HrAdvyDate)
                                    CurrentHour = Hour(T120HrAdvyDate)
                                    TCAField = Strings.Right(Str$(MonthDay), 2) & "/" & Strings.Right("0" & LTrim(Str$(CurrentHour)), 2) & "00"
                                Case "[39]"
                                    AdvyLat = .F120HrLat
                                    TCAField = Strings.Right("   " & Format$(AdvyLat, "##.0"), 4)
                                Case "[40]"
                                    AdvyLon = .F120HrLon
                                    TCAField = Strings.Right("    " & Format$(AdvyLon, "###.0"), 5)
                                Case "[41]"
                                    ' Max wind should be in Knots
                                    TCAField = Strings.Right("   " & Str$(.F120HrMaxWind), 3)
                            End Select
                        End With
                        ' A code that matches no Case leaves TCAField holding the previous value,
                        ' so the bracket is replaced by that earlier text, or by nothing if no
                        ' code has been filled yet.
                        WhileLine = Strings.Left(WhileLine, LoopCnt - 1) & TCAField & TempString
                    Loop
                    '*****************
                    '* Print the line 
                    '*****************
                    If Not (LTrim(RTrim(WhileLine)) = "NONE") Then
                        If (Advisory = "[25]" Or Advisory = "[26]" Or Advisory = "[27]" Or Advisory = "[28]") Then
                            NumWhiles = NumWhiles + 1
                        End If
                        ' Long lines are broken at the first space at or after column 71, so a
                        ' printed piece can be longer than 70 characters. For example, an
                        ' 85-character line with its first such space at 74 prints 73 characters
                        ' and keeps the last 11.
                        Do While Len(WhileLine) > 70
                            For TempInt = 71 To Len(WhileLine)
                                CharString = Mid(WhileLine, TempInt, 1)
                                If CharString = " " Then
                                    ' The piece before the space is printed with leading spaces
                                    ' removed and in upper case. The space itself is dropped by
                                    ' the next line.
                                    PrintLine(1, LTrim(UCase(Strings.Left(WhileLine, TempInt - 1))))

                                    WhileLine = Strings.Right(WhileLine, Len(WhileLine) - TempInt)
                                    ' Continue Do leaves the For and checks the length of the
                                    ' shortened remainder again.
                                    Continue Do
                                End If
                            Next
                            ' Reached only when no space follows column 70, and then the whole
                            ' remaining line is printed unbroken below.
                            Exit Do
                        Loop
                        If WhileLine <> "" Then
                            PrintLine(1, UCase(WhileLine))
                        End If
                    End If
                Next
                ' Each advisory's block ends with NNNN and six blank lines. Advisories skipped by
                ' the GoTo above write neither the header nor this trailer.
                PrintLine(1, "NNNN")
                For TempInt = 1 To 6
                    PrintLine(1, " ")
                Next
NextAdvy:
            Next
            ' With no arguments, FileClose closes every file opened through the Visual Basic file
            ' functions.
            FileClose()
        Catch Ex As Exception
            ' Any failure, such as a missing template, a bad path or an overfull template array,
            ' ends the routine with only this message.
            MsgBox("Error in the WriteDiscuss routine")
        End Try
    End Sub
    ''' <summary>
    ''' Converts an hour from 0 to 23 into 12-hour text, such as 0 to "12 AM", 12 to "12 PM" and 13
    ''' to "1 PM". An hour outside that range leaves AMPMHour unchanged.
    ''' </summary>
    Private Sub GetAMPMHour(Hr As Short, ByRef AMPMHour As String)

        Select Case Hr
            Case 0
                AMPMHour = "12 AM"
            Case 1 To 11
                AMPMHour = LTrim(Str$(Hr)) & " AM"
            Case 12
                AMPMHour = "12 PM"
            Case 13 To 23
                AMPMHour = LTrim(Str$(Hr - 12)) & " PM"
        End Select

    End Sub
End Class
