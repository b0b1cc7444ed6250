' Validates one hand-entered storm advisory and, if every check passes, stores it in the
' AdvisoryTemp record list and writes the storm file to disk. CheckInputData reads the form's box
' arrays into shared Test* fields. It then runs the checks in order: advisory number, positions,
' movement through CheckMovement, wind radii against max wind, and consistency with existing
' records. CheckMovement reads the TestLat and TestLon values that CheckInputData has just filled,
' and reports back through the shared SpeedOK flag. A record is saved by setting NewRecord and
' calling DoNewRecord, and the file is written afterwards.
Partial Public Class ManualEntryForm
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Each failed check shows a message and leaves through Exit Sub before any record or file is
    ''' touched, so a rejected entry changes nothing except the box edits made by the radius
    ''' fill-in. DataIsOk is set to True only at the very end and is never set to False here.
    ''' </summary>
    Private Sub CheckInputData()
        Dim DidTimeChange As Boolean
        Dim warningText As String
        Dim newFilename As String
        Dim TestMonthString As String
        Dim MonthCheckString As String
        Dim placer As Short
        Dim rows As Short
        Dim firstWarning As String
        Dim secondWarning As String
        Dim messageWarning As String
        Dim filenameLookupString As String
        Dim folderFileString As String
        Dim TestValues(4, 8) As Integer
        Dim TestValues50kt(4, 8) As Integer
        Dim TestValues64kt(4, 8) As Integer
        Dim windProbRatio(4) As Single
        Dim windProbRatioReverse(4) As Single
        Dim DidWeChange As Boolean
        Dim RangesOutOfOrder As Boolean
        Dim NewAdvisory As Boolean
        Dim FileExists As String
        Dim Max50kt As Short
        Dim Max34kt As Short
        Dim Max64kt As Short
        Dim EditResponse As MsgBoxResult
        Dim FcstNumbers As Short
        Dim srOld As Single
        Dim srNew As Single
        Dim tn As Long
        Dim tt As Long
        Dim badRow As Short

        warningText = ""
        newFilename = ""
        TestMonthString = ""
        MonthCheckString = ""
        firstWarning = ""
        secondWarning = ""
        messageWarning = ""
        filenameLookupString = ""
        folderFileString = ""

        ' This runs before any of the LatBox, LonBox, range and MaxWindBox values below are read.
        InputBoxesToArray()

        warningText = ""
        ' SpeedOK is reset here because CheckMovement only assigns it when it asks the user a
        ' question, so a False left from an earlier attempt would otherwise block this one.
        SpeedOK = True
        RangesOutOfOrder = False
        NewAdvisory = True

        ' Val reads only the leading digits, so "12B" gives number 12. Letters map to type 3, 4 or
        ' 5, and plain numbers map to type 1. The checks run in order, so with two letters the
        ' later one wins: "12AB" gives type 4.
        If AdvisoryNumberCombo.Enabled = True Then
            TestAdvyNum = Val(AdvisoryNumberCombo.Text)
            newFilename = UCase$(AdvisoryNumberCombo.Text)
            TestAdvyType = 1
            If InStr(newFilename, "A") Then TestAdvyType = 3
            If InStr(newFilename, "B") Then TestAdvyType = 4
            If InStr(newFilename, "C") Then TestAdvyType = 5
        Else
            ' With the combo disabled, the number comes from the first stored record and the type
            ' is taken as plain.
            TestAdvyNum = AdvisoryTemp(1).AdvyNumber
            TestAdvyType = 1
        End If
        TestYear = Val(AdvyYearCombo.Items(AdvyYearCombo.SelectedIndex))

        MonthCheckString = "JANFEBMARAPRMAYJUNJULAUGSEPOCTNOVDEC"

        TestMonthString = Trim$(AdvyMonthCombo.Text)
        ' The month is found from the position of its three-letter name in the string, which is
        ' upper case only. For example, "MAR" is found at position 7, so (7 - 1) / 3 + 1 = 3.
        TestMonth = CType(((InStr(MonthCheckString, TestMonthString) - 1) / 3 + 1), Integer)

        TestDate = Val(AdvyDateCombo.Text)
        ' Only the first two characters after trimming are used, so "18Z" gives 18 and "6Z" gives
        ' 6.
        TestTime = Val(Microsoft.VisualBasic.Left(LTrim$(AdvyTimeCombo.Text), 2))

        If AdvisoryNumberCombo.Enabled = True Then

            If (Val(AdvisoryNumberCombo.Text) = 0) Then
                MsgBox("You haven't entered an Advisory Number!")
                Exit Sub
            End If
        End If

        ' From 2003 on, 8 positions (boxes 0 to 7) must be filled; before that, 6 positions.
        If TestYear >= 2003 Then
            FcstNumbers = 7
        Else
            FcstNumbers = 5
        End If
        For placer = 0 To FcstNumbers
            ' A latitude or longitude of exactly zero counts as missing.
            If Val(LatBox(placer)) = 0 Or Val(LonBox(placer)) = 0 Then
                secondWarning = "There are some missing storm positions...you must fill out remaining positions"
                secondWarning = secondWarning + " even if not available to you (just fill in same as last available)"
                MsgBox(secondWarning)
                Exit Sub
            End If
        Next placer

        ' TestLat and TestLon are one-based, while the boxes are zero-based. In the three Pacific
        ' basins, an east longitude is turned into 360 minus its value: 170E becomes 190. This
        ' keeps positions on one continuous scale across the date line for the movement check.
        For placer = 1 To FcstNumbers + 1
            TestLat(placer) = Val(LatBox(placer - 1))
            TestLon(placer) = Val(LonBox(placer - 1))
            If DefaultBasin = StormBasin.WestPac Or DefaultBasin = StormBasin.SouthPac Or DefaultBasin = StormBasin.CentPac Then
                If EWText(placer - 1) = "E" Then TestLon(placer) = 360.0! - TestLon(placer)
            End If
        Next placer

        ' CheckMovement is given the last zero-based box index and compares positions 1 through
        ' FcstNumbers + 1.
        CheckMovement(FcstNumbers)
        If SpeedOK = False Then
            Exit Sub
        End If

        ' Each radius array is stored as 4 quadrant rows of 6 forecast columns, at index (rows -
        ' 1) * 6 + (placer - 1). For example, quadrant 3 of forecast 2 is index 13. The four
        ' quadrants are summed so that any non-zero radius needs a max wind at least that large.
        ' Exactly 34 passes the first test. Only 6 forecast columns are checked, whatever
        ' FcstNumbers is.
        For placer = 1 To 6
            Max34kt = 0
            Max50kt = 0
            Max64kt = 0
            For rows = 1 To 4
                TestValues(rows, placer) = Val(Range34Box((rows - 1) * 6 + (placer - 1)))
                TestValues50kt(rows, placer) = Val(Range50Box((rows - 1) * 6 + (placer - 1)))
                TestValues64kt(rows, placer) = Val(Range64Box((rows - 1) * 6 + (placer - 1)))
                Max34kt = Max34kt + TestValues(rows, placer)
                Max50kt = Max50kt + TestValues50kt(rows, placer)
                Max64kt = Max64kt + TestValues64kt(rows, placer)
            Next rows

            If Max34kt > 0 And Val(MaxWindBox(placer - 1)) < 34 Then
                secondWarning = " Your Max Wind in Row " + Str$(placer) + " is less than 34Kt, but you have some 34Kt Wind Ranges"
                MsgBox(secondWarning)
                Exit Sub

            End If

            If Max50kt > 0 And Val(MaxWindBox(placer - 1)) < 50 Then
                secondWarning = " Your Max Wind in Row " + Str$(placer) + " is less than 50Kt, but you have some 50Kt Wind Ranges"
                MsgBox(secondWarning)
                Exit Sub

            End If

            If Max64kt > 0 And Val(MaxWindBox(placer - 1)) < 64 Then
                secondWarning = " Your Max Wind in Row " + Str$(placer) + " is less than 64Kt, but you have some 64Kt Wind Ranges"
                MsgBox(secondWarning)
                Exit Sub

            End If
        Next placer

        ' This second pass fills gaps in the lower thresholds. windProbRatio and
        ' windProbRatioReverse are indexed by quadrant only and are never reset, so a ratio found
        ' in an earlier column carries into later columns. For example, 34 kt radius 100 with 50
        ' kt radius 50 stores ratio 2, and a later column with 50 kt radius 40 and 34 kt radius 0
        ' gets 80.
        RangesOutOfOrder = False
        DidWeChange = False
        For placer = 1 To 6
            For rows = 1 To 4
                TestValues(rows, placer) = Val(Range34Box((rows - 1) * 6 + (placer - 1)))
                TestValues50kt(rows, placer) = Val(Range50Box((rows - 1) * 6 + (placer - 1)))
                TestValues64kt(rows, placer) = Val(Range64Box((rows - 1) * 6 + (placer - 1)))

                If TestValues50kt(rows, placer) > 0 And TestValues(rows, placer) > TestValues50kt(rows, placer) Then windProbRatio(rows) = TestValues(rows, placer) / TestValues50kt(rows, placer)
                If TestValues64kt(rows, placer) > 0 And TestValues50kt(rows, placer) > TestValues64kt(rows, placer) Then windProbRatioReverse(rows) = TestValues50kt(rows, placer) / TestValues64kt(rows, placer)

                ' The 50 kt fill comes before the 34 kt fill. A quadrant that has only a 64 kt
                ' radius can therefore get a 50 kt radius and then, from it, a 34 kt radius in the
                ' same step.
                If TestValues64kt(rows, placer) > 0 And TestValues50kt(rows, placer) = 0 And windProbRatioReverse(rows) > 0 Then
                    TestValues50kt(rows, placer) = TestValues64kt(rows, placer) * windProbRatioReverse(rows)
                    Range50Box((rows - 1) * 6 + (placer - 1)) = LTrim$(Str(CType(TestValues50kt(rows, placer), Integer)))
                    DidWeChange = True
                End If

                If TestValues50kt(rows, placer) > 0 And TestValues(rows, placer) = 0 And windProbRatio(rows) > 0 Then
                    TestValues(rows, placer) = TestValues50kt(rows, placer) * windProbRatio(rows)
                    ' The rounded product is written back to the box but cut to its last three
                    ' characters.
                    Range34Box((rows - 1) * 6 + (placer - 1)) = Microsoft.VisualBasic.Right(LTrim$(Str(CType(TestValues(rows, placer), Integer))), 3)
                    DidWeChange = True
                End If

                ' DidWeChange is never cleared inside the loops, so after the first fill this call
                ' repeats for every remaining cell.
                If DidWeChange = True Then ArrayToInputBoxes()

                ' Equal radii pass. badRow keeps the first forecast column that failed, and that
                ' column number is what the message reports as the row.
                If TestValues50kt(rows, placer) > TestValues(rows, placer) Then RangesOutOfOrder = True
                If TestValues64kt(rows, placer) > TestValues50kt(rows, placer) Then RangesOutOfOrder = True
                If RangesOutOfOrder = True And badRow = 0 Then badRow = placer

            Next rows
        Next placer

        ' The user can still decline the filled-in values here. If they accept but the radii are
        ' out of order, the save is still refused below.
        If DidWeChange = True Then
            secondWarning = "If some wind ranges (such as 34Kt) were not available, and higher wind ranges were, the "
            secondWarning = secondWarning + " the program has filled in those wind ranges based on the last available ratio "
            secondWarning = secondWarning + "between the two ranges.  Would you like to CONTINUE and save the data?"
            EditResponse = MsgBox(secondWarning, MsgBoxStyle.YesNo)
            If EditResponse = MsgBoxResult.No Then Exit Sub
        End If
        If RangesOutOfOrder = True Then
            MsgBox("In Row " + Str(badRow) + " RANGES for 34kt winds must be larger than RANGES for 50kt (in the same quadrant). Also 50kt ranges must be larger than 64kt ranges")
        Else
            ' The values are reloaded from the boxes so that any filled-in radii count. A max wind
            ' above 34 or 50 then requires radii for that threshold. There is no such test for 64
            ' kt.
            For placer = 1 To 6
                Max34kt = 0
                Max50kt = 0
                Max64kt = 0
                For rows = 1 To 4
                    TestValues(rows, placer) = Val(Range34Box((rows - 1) * 6 + (placer - 1)))
                    TestValues50kt(rows, placer) = Val(Range50Box((rows - 1) * 6 + (placer - 1)))
                    TestValues64kt(rows, placer) = Val(Range64Box((rows - 1) * 6 + (placer - 1)))
                    Max34kt = Max34kt + TestValues(rows, placer)
                    Max50kt = Max50kt + TestValues50kt(rows, placer)
                    Max64kt = Max64kt + TestValues64kt(rows, placer)
                Next rows

                If Max34kt = 0 And Val(MaxWindBox(placer - 1)) > 34 Then
                    secondWarning = " Your Max Wind in Row " + Str$(placer) + " is more than 34Kt, but you dont have 34Kt Wind Ranges"
                    MsgBox(secondWarning)
                    Exit Sub

                End If

                If Max50kt = 0 And Val(MaxWindBox(placer - 1)) > 50 Then
                    secondWarning = " Your Max Wind in Row " + Str$(placer) + " is more than 50Kt, but you dont have 50Kt Wind Ranges"
                    MsgBox(secondWarning)
                    Exit Sub

                End If

                'If we get here, it means that min/max wind is OK..check test advy number

            Next placer

            ' If an existing record has the same number and type, that record is edited in place
            ' (NewAdvisory False). Otherwise a new record is inserted (NewAdvisory True).
            For placer = 1 To CurrentStormTotalRecords
                If TestAdvyNum = AdvisoryTemp(placer).AdvyNumber Then
                    If TestAdvyType = AdvisoryTemp(placer).AdvyType Then
                        TestRecordNumber = placer
                        NewAdvisory = False
                        Exit For
                    Else
                        ' A number match with a different type leaves NewAdvisory True, and the
                        ' search goes on for a later record with the same type.
                        NewAdvisory = True
                    End If
                End If
            Next placer


            ' When editing, any change to year, month, day or hour against the stored record needs
            ' a Yes to continue. DidTimeChange starts False.
            If NewAdvisory = False Then
                For placer = 1 To CurrentStormTotalRecords
                    If TestAdvyNum = AdvisoryTemp(placer).AdvyNumber Then
                        If TestAdvyType = AdvisoryTemp(placer).AdvyType Then
                            If TestYear <> AdvisoryTemp(placer).AdvyYear Then DidTimeChange = True
                            If TestMonth <> AdvisoryTemp(placer).AdvyMonth Then DidTimeChange = True
                            If TestDate <> AdvisoryTemp(placer).AdvyDate Then DidTimeChange = True
                            If TestTime <> AdvisoryTemp(placer).AdvyTimeZ Then DidTimeChange = True
                            If DidTimeChange = True Then
                                warningText = " The time of existing Advisory #"
                                warningText = warningText + Str(AdvisoryTemp(placer).AdvyNumber)
                                warningText = warningText + " has been edited.  Is this new time correct?"
                                EditResponse = MsgBox(warningText, MsgBoxStyle.YesNo)
                                If EditResponse = MsgBoxResult.No Then Exit Sub
                            End If
                        End If
                    End If
                Next placer

            Else
                ' A new advisory may not share year, month, day and hour with any stored record,
                ' whatever that record's number.
                For placer = 1 To CurrentStormTotalRecords
                    If TestYear = AdvisoryTemp(placer).AdvyYear Then
                        If TestMonth = AdvisoryTemp(placer).AdvyMonth Then
                            If TestDate = AdvisoryTemp(placer).AdvyDate Then
                                If TestTime = AdvisoryTemp(placer).AdvyTimeZ Then
                                    firstWarning = ""
                                    secondWarning = ""
                                    ' The type is turned back into its letter for the message: 3
                                    ' gives "A", 4 gives "B" and 5 gives "C".
                                    If TestAdvyType > 1 Then firstWarning = Mid$("ABC", TestAdvyType - 2, 1)
                                    If AdvisoryTemp(placer).AdvyType > 1 Then secondWarning = Mid$("ABC", AdvisoryTemp(placer).AdvyType - 2, 1)
                                    messageWarning = "The date/time group for advisory " + Str$(TestAdvyNum) + firstWarning
                                    messageWarning = messageWarning + " is the same as " + Str$(AdvisoryTemp(placer).AdvyNumber) + secondWarning
                                    MsgBox(messageWarning)
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                Next placer
            End If

            ' Month, day and hour are packed into one number of the form MMDDHH. For example,
            ' March 5 at 18Z gives "030518", which is 30518. The year is not part of the value.
            tn = Val(Microsoft.VisualBasic.Right("00" + LTrim$(Str(TestMonth)), 2) + Microsoft.VisualBasic.Right("00" + LTrim$(Str(TestDate)), 2) + Microsoft.VisualBasic.Right("00" + LTrim$(Str(TestTime)), 2))

            For placer = 1 To CurrentStormTotalRecords
                tt = Val(Microsoft.VisualBasic.Right("00" + LTrim$(Str(AdvisoryTemp(placer).AdvyMonth)), 2) + Microsoft.VisualBasic.Right("00" + LTrim$(Str(AdvisoryTemp(placer).AdvyDate)), 2) + Microsoft.VisualBasic.Right("00" + LTrim$(Str(AdvisoryTemp(placer).AdvyTimeZ)), 2))


                ' A higher advisory number must not have an earlier time, and a lower number must
                ' not have a later one. Equal numbers, such as the record being edited or the same
                ' number with another type, skip both tests. Equal times are allowed.
                If (TestAdvyNum > AdvisoryTemp(placer).AdvyNumber) Then
                    If (tn < tt) Then
                        warningText = "Advisory " + Str(TestAdvyNum) + " has an earlier date/time than " + Str(AdvisoryTemp(placer).AdvyNumber)

                        MsgBox(warningText)
                        Exit Sub
                    End If

                End If

                If (TestAdvyNum < AdvisoryTemp(placer).AdvyNumber) Then

                    If (tn > tt) Then

                        warningText = "Advisory " + Str(TestAdvyNum) + " has a later date/time than " + Str(AdvisoryTemp(placer).AdvyNumber)

                        MsgBox(warningText)
                        Exit Sub
                    End If
                End If

            Next placer

            ' The target path is the current data directory joined with the file name shown in the
            ' label.
            filenameLookupString = Trim$(FilenameLabel.Text)
            folderFileString = CurrentDataDir + "\" + filenameLookupString
            FileExists = Dir(folderFileString)

            If NewAdvisory = True Then

                ' The count grows first and the new last slot's arrays are sized, so that the
                ' shift below has a slot to move records into.
                CurrentStormTotalRecords = CurrentStormTotalRecords + 1
                ReDim AdvisoryTemp(CurrentStormTotalRecords).Probability(0 To 63)
                ReDim AdvisoryTemp(CurrentStormTotalRecords).WatchWarnType(0 To 10)
                ReDim AdvisoryTemp(CurrentStormTotalRecords).FromLoc(0 To 10)
                ReDim AdvisoryTemp(CurrentStormTotalRecords).ToLoc(0 To 10)
                ReDim AdvisoryTemp(CurrentStormTotalRecords).Basin(0 To 10)
                ReDim AdvisoryTemp(CurrentStormTotalRecords).EastOrWestLon(0 To 7)
                ReDim AdvisoryTemp(CurrentStormTotalRecords).WindProb34kt(0 To 252)
                ReDim AdvisoryTemp(CurrentStormTotalRecords).WindProb50kt(0 To 252)
                ReDim AdvisoryTemp(CurrentStormTotalRecords).WindProb64kt(0 To 252)
                ReDim AdvisoryTemp(CurrentStormTotalRecords).FcstPoint(0 To 7)


                ' This is one step of an insertion sort on the key number + type / 10, so 12 gives
                ' 12.1 and 12A gives 12.3, putting 12 before 12A before 13. The loop walks down
                ' from the old last record and shifts each larger record up one slot. The new
                ' record goes right after the first smaller key, or into slot 1 if none is
                ' smaller.
                For placer = CurrentStormTotalRecords - 1 To 1 Step -1
                    srNew = TestAdvyNum + (TestAdvyType / 10.0)
                    srOld = AdvisoryTemp(placer).AdvyNumber + (AdvisoryTemp(placer).AdvyType / 10.0)

                    If srNew > srOld Then
                        ' DoNewRecord takes no arguments, so NewRecord has to be set before each
                        ' call to tell it the slot.
                        NewRecord = placer + 1

                        DoNewRecord()
                        Exit For
                    End If

                    AdvisoryTemp(placer + 1) = AdvisoryTemp(placer)
                    If placer = 1 Then
                        NewRecord = 1
                        DoNewRecord()
                    End If
                Next placer
            Else

                ' An edit overwrites the matched record in place, at the index found by the
                ' search.
                NewRecord = TestRecordNumber
                DoNewRecord()

            End If


            newFilename = CurrentDataDir + "\" + Trim$(FilenameLabel.Text)

            ' KillFile is cleared when it equals the path about to be written.
            If newFilename = KillFile Then KillFile = ""

            WriteCurrentDataToDisk(newFilename)

            DataIsOk = True
        End If


    End Sub

    ''' <summary>
    ''' Flags doubtful steps between consecutive positions and asks the user to confirm each one. A
    ''' No sets SpeedOK False and stops the checks. If nothing is flagged, SpeedOK keeps the value
    ''' the caller set.
    ''' </summary>
    Private Sub CheckMovement(ByVal fcsts As Short)
        Dim CanYouGoFasterMessage As String
        Dim SpeedTest As Short
        Dim speed As Short
        Dim latDist As Single
        Dim lonDist As Single
        Dim placer As Short
        CanYouGoFasterMessage = ""
        For placer = 2 To fcsts + 1
            SpeedTest = 0
            ' Degrees times 60 give nautical miles, so this divisor acts as the hours between
            ' positions: 8 for the first step, 24 for positions 6 to 8 and 12 otherwise. For
            ' example, a 3 degree latitude change at position 3 gives 3 * 60 / 12 = 15 kt.
            Select Case placer
                Case 2
                    speed = 8
                Case 6 To 8
                    speed = 24
                Case Else
                    speed = 12
            End Select

            latDist = Math.Abs(TestLat(placer) - TestLat(placer - 1)) * 60.0! / speed
            ' Longitude degrees are not scaled by latitude, and each axis is tested on its own
            ' rather than as a combined speed.
            lonDist = Math.Abs(TestLon(placer) - TestLon(placer - 1)) * 60.0! / speed

            If DefaultBasin <> StormBasin.SouthPac Then

                ' Outside the South Pacific, a drop of more than one degree of latitude in one
                ' step is questioned. A speed flag in the same step replaces this message.
                If TestLat(placer) - TestLat(placer - 1) < -1 Then
                    CanYouGoFasterMessage = "In Row " + Str(placer) + " Movement has an unusual southerly component"
                    SpeedTest = 2
                End If

            End If

            ' The speed limit is 30 kt below latitude 35 and 40 kt at or above it. Southern
            ' latitudes are negative, so they always fall in the first case.
            Select Case TestLat(placer)
                Case Is < 35
                    If latDist > 30 Or lonDist > 30 Then
                        CanYouGoFasterMessage = " Movement Greater than 30 Kts /Row " + Str(placer)
                        SpeedTest = 1
                    End If
                Case Is >= 35
                    If latDist > 40 Or lonDist > 40 Then
                        CanYouGoFasterMessage = " Movement Greater than 40 Kts /Row " + Str(placer)
                        SpeedTest = 1
                    End If
            End Select


            If SpeedTest > 0 Then

                Dim EditResponse As MsgBoxResult
                EditResponse = MsgBox(CanYouGoFasterMessage + " ..is data right?", MsgBoxStyle.YesNo)

                ' Yes accepts this step and checking goes on to the next one. No makes the caller
                ' stop without saving.
                If EditResponse = MsgBoxResult.Yes Then
                    SpeedOK = True
                Else
                    SpeedOK = False
                    Exit For
                End If

            End If
        Next placer


    End Sub



End Class
