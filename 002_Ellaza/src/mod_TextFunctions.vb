Imports Syncfusion
Imports System.ComponentModel


''' <summary>
''' Holds shared helpers for the storm-tracking program: file-name and text clean-up, hurricane
''' category from wind speed, a fixed-rule daylight-time test, zip extraction that reports HTML
''' error pages, conversion of an advisory time into a table of local forecast-hour times, password
''' decryption, sound playback and a timed alert with an error log. Several routines use VB file
''' number 1 and call FileClose() first, which closes every open VB file handle. UnzipThisFile and
''' TimedAlert drive timers on the main form. GetDateTimeConversion writes module-level forecast
''' arrays and Advisory1 records rather than returning them.
''' </summary>
Module mod_TextFunctions

    '*************** get the filename (no path) from the passed file parameter ****************
    Function FileStringFromPath(ByVal FullPath As String, ByVal SlashType As String) As String

        Dim TempPointer As Short
        Dim SlashPointer As Short
        Dim EndOfArray As Short = 0
        TempPointer = 0
        FileStringFromPath = " "

        ' With no SlashType in the path the result is a single space, not an empty string.
        If InStr(FullPath, SlashType) > 0 Then
            TempPointer = Len(FullPath)

            ' Scans backwards so the last separator wins, e.g. "C:\data\storm.zip" with "\" gives
            ' "storm.zip". A path ending in the separator yields "".
            While TempPointer >= 1
                If Mid(FullPath, TempPointer, 1) = SlashType Then
                    SlashPointer = TempPointer
                    FileStringFromPath = Right(FullPath, Len(FullPath) - SlashPointer)
                    Exit While
                End If
                TempPointer = TempPointer - 1
            End While
        Else
            FileStringFromPath = " "
        End If


    End Function


    '***********************************************
    ' IsStandardOrDaylight - determine if time is Standard or Daylight
    '***********************************************

    Public Sub IsStandardOrDaylight(ByVal ISODValue As Date, ByRef IsDaylightTime As Boolean)

        ' Start daylight saving time on the first Sunday of April.
        ' End daylight saving time on the last Sunday of October.
        Dim isodDaylightSaving As Date
        Dim MonIsodPtr As Short = 0
        Dim iMonth As Short = Month(ISODValue)
        Dim iYear As Short = Year(ISODValue)
        ' Uses fixed rules rather than the system's time zone data: months 5 to 9 are always
        ' daylight, 11 to 3 always standard, and only April and October need a date test.
        Select Case iMonth
            Case 1, 2, 3, 11, 12
                IsDaylightTime = False
            Case 5 To 9
                IsDaylightTime = True
            Case 4

                ' Determine whether to use daylight or standard time.
                Dim DTStart As Date = DateSerial(iYear, 3, 31)
                ' Starts from 31 March and steps forward a day at a time, so the first Sunday
                ' reached is the first Sunday of April. Eight tries are enough because a Sunday
                ' turns up within seven days.
                MonIsodPtr = 0                        ' find first Sunday in April
                While MonIsodPtr <= 7
                    DTStart = DateAdd("d", 1, DTStart) ' add a day to the date
                    If Weekday(DTStart) = vbSunday Then
                        ' The switch is taken as 06:00 on that Sunday. Times before it stay
                        ' standard.
                        isodDaylightSaving = DateAdd("h", 6, DTStart)
                        Exit While
                    End If
                    MonIsodPtr = MonIsodPtr + 1
                End While
                If ISODValue >= isodDaylightSaving Then
                    IsDaylightTime = True
                Else
                    IsDaylightTime = False
                End If


            Case 10

                ' Determine whether to use daylight or standard time.
                Dim DTStart As Date = DateSerial(iYear, 11, 1)
                ' Starts from 1 November and steps back, so the first Sunday found is the last
                ' Sunday of October. From 06:00 that day the result is standard time.
                MonIsodPtr = 0
                While MonIsodPtr <= 7
                    DTStart = DateAdd("d", -1, DTStart) ' subtract one day from the Nov date
                    If Weekday(DTStart) = vbSunday Then
                        isodDaylightSaving = DateAdd("h", 6, DTStart)
                        Exit While
                    End If
                    MonIsodPtr = MonIsodPtr + 1
                End While
                If ISODValue >= isodDaylightSaving Then
                    IsDaylightTime = False
                Else
                    IsDaylightTime = True
                End If

        End Select
    End Sub


    Function StormCat(ByVal WindKts As Short) As Short
        ' This function will calculate the Storm category based on Wind Speed (WindKts parameter).
        Dim WindMph As Short = CShort(WindKts * 1.1508) ' convert from KTS to MPH
        StormCat = 0
        Select Case WindMph
            Case Is < 74              ' tropical storm (no cat)
                StormCat = 0
            Case 74 To 95         ' Cat 1
                StormCat = 1
            Case 96 To 110        ' Cat 2
                StormCat = 2
            Case 111 To 129       ' Cat 3
                StormCat = 3
            Case 130 To 156       ' Cat 4
                StormCat = 4
            ' The ranges cover every Short value, so the 0 set before the Select is only a
            ' default.
            Case Is >= 157        ' Cat 5
                StormCat = 5
        End Select

        Return StormCat
    End Function


    '*************** UnZip files if necessary ****************
    Public Sub UnzipThisFile(ByVal FilePath As String, ByVal UnzipFolder As String, Optional ByRef ZipErr As Boolean = False)

        Dim SaveMainTimerState As Boolean
        ' Extraction into any folder under the GIS root, compared without regard to case or outer
        ' spaces, is skipped when the command line asked not to unzip.
        If InStr(LCase(Trim(UnzipFolder)), LCase(Trim(RootGISFilePath))) > 0 Then
            If CmdLineArgs.DontUnzipFiles = True Then Exit Sub
        End If

        ' Remembers whether the main timer was running and stops it during extraction. The final
        ' line restores that state.
        If Ellaza.MainTimer.Enabled = True Then
            SaveMainTimerState = True
        Else
            SaveMainTimerState = False
        End If
        Ellaza.MainTimer.Enabled = False

        Dim TempZipFound As String = " "
        Dim TempZipString As String = " "
        Dim TempHTMString As String = " "
        ZipErr = False

        ' Frees file number 1, which the error-page reader below opens.
        FileClose()
        Try
            Ellaza.Archive1.Overwrite = Briderix.CalriTo.Zip.Overwrite.Always
            Ellaza.Archive1.PreservePath = True
            ' Existing files are overwritten and folder paths stored in the archive are kept. Any
            ' failure only sets ZipErr.
            Ellaza.Archive1.QuickUnzip(FilePath, UnzipFolder)
        Catch ex As Exception
            ZipErr = True
        End Try

        If ZipErr = True Then
            Dim FileCopySourceFile As String
            '-------------------------------------------------
            ' this reads the file...IF it was not properly downloaded, the probability is that it is now an HTML file
            ' this will extract the HTML error, and properly display it for the user
            '-------------------------------------------------
            Try
                TempZipFound = Dir(FilePath)
                If TempZipFound <> "" Then

                    Dim FilePositionPointer As Short
                    Dim FileEndPositionPointer As Short

                    ' Copies to a .txt name by replacing the last four characters, e.g.
                    ' "storm.zip" becomes "storm.txt". The copy is what gets read, and it is
                    ' deleted afterwards.
                    FileCopySourceFile = Left(FilePath, Len(FilePath) - 4) & ".txt"

                    FileCopy(FilePath, FileCopySourceFile)
                    FileOpen(1, FileCopySourceFile, OpenMode.Input)
                    Do Until EOF(1)
                        TempHTMString = LineInput(1)
                        FilePositionPointer = InStr(TempHTMString, "<TITLE>")
                        FileEndPositionPointer = InStr(TempHTMString, "</TITLE>")
                        If FilePositionPointer > 0 And FileEndPositionPointer > 0 Then
                            If (FileEndPositionPointer - FilePositionPointer) + 7 > 0 Then
                                ' The offset of 7 skips "<TITLE>". With "<TITLE>404 Not
                                ' Found</TITLE>" the start is 1 and the end is 21, so the code
                                ' takes 13 characters from position 8, giving "404 Not Found".
                                ErrorString = " " & Format(Now, "hh:mm:ss tt") & " Error " & Mid(TempHTMString, FilePositionPointer + 7, (FileEndPositionPointer - FilePositionPointer) - 7)

                                ' Looks for the status codes anywhere on the title line. 401 is
                                ' also written to the log list and tells the user to check the
                                ' credentials.
                                If InStr(TempHTMString, "401") > 0 Then
                                    ErrorString = ErrorString & " (username or password)"
                                    LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & ErrorString)
                                    MsgBox("There was an error with either UserName or Password" & vbCrLf & _
                                           "if you are registered..check those items in Setup")
                                End If
                                If InStr(TempHTMString, "404") > 0 Then
                                    MsgBox("File does not appear to be a valid .zip file")
                                End If
                                ' Only the first line holding both title tags is used.
                                Exit Do
                            End If
                        End If
                    Loop
                    ' The handle must be closed before the copy can be deleted. If the delete
                    ' fails, the error is ignored.
                    FileClose()
                    Try
                        Kill(FileCopySourceFile)      ' remove the copy file if it has reached this point
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception
                MsgBox("There was a problem unzipping the file " & vbCrLf & FilePath)
            End Try
        End If

        If SaveMainTimerState = True Then Ellaza.MainTimer.Enabled = True Else Ellaza.MainTimer.Enabled = False
    End Sub


    ''' <summary>
    ''' Returns the first line of the file only when it contains "&lt;!DOCTYPE", and in that case
    ''' also shows the whole file in a modal dialog. Otherwise, and when the file is missing or
    ''' unreadable, the result is Nothing.
    ''' </summary>
    Function CheckDownloadedFileForHTTP(ByVal FileToCheck As String) As String

        Dim TempZipFound As String = ""
        Dim TempHTMString As String = ""
        Dim TempZipString As String = ""

        FileClose()
        Try
            TempZipFound = Dir(FileToCheck)
            If TempZipFound <> "" Then
                ' Only the first line is examined, so an HTML page whose doctype appears later is
                ' not detected.
                FileOpen(1, FileToCheck, OpenMode.Input)
                TempHTMString = LineInput(1)
                FileClose()

                If InStr(TempHTMString, "<!DOCTYPE") > 0 Then
                    CheckDownloadedFileForHTTP = TempHTMString
                    DownloadErrorForm.Label2.Text = "Downloaded File is at: " & FileToCheck
                    DownloadErrorForm.ErrorTextBox.LoadFile(FileToCheck, RichTextBoxStreamType.PlainText)
                    DownloadErrorForm.ShowDialog()
                End If
            End If
        Catch ex As Exception
            FileClose()
        End Try

    End Function


    Function CapFirstLetter(ByVal InpStr As String) As String

        Dim LocStr As String = ""

        ' In VB, Nothing and "" both match vbNullString here, and both return a single space.
        If InpStr = vbNullString Then
            CapFirstLetter = " "
        Else
            ' Lower-cases the whole string before raising the first letter, e.g. "  hURRICANE "
            ' becomes "Hurricane".
            LocStr = LCase(LTrim(RTrim(InpStr)))
            CapFirstLetter = UCase(Mid(LocStr, 1, 1)) & Mid(LocStr, 2, Len(LocStr) - 1)
        End If

    End Function


    Sub GetDateTimeConversion(ByVal ThisAdvyDateTime As String, ByRef ThisAdvyLocalDateTime As String)
        ' Does nothing, including leaving the forecast arrays untouched, until a time zone has
        ' been chosen.
        If UserSelectedTimeZone Is Nothing Then Exit Sub


        Dim FcstHourPtr As Short
        Dim HeaderLogTimePtr As Short
        Dim TestDTStr As String = " "
        Dim ModAdvyDateTime As String = " "
        Dim DateString As String = " "
        Dim LocLocalHours As String = " "

        Dim LocStdName As String = UserSelectedTimeZone.StandardName
        Dim LocDaylightName As String = UserSelectedTimeZone.DaylightName
        Dim TestString As String = " "

        Try
            ' Both inputs must be non-empty. The ByRef output is also treated as a precondition.
            If ThisAdvyDateTime = vbNullString Or ThisAdvyLocalDateTime = "" Then
                Exit Sub
            End If

            ' Expects "MM/dd/yy HH..." input: the two-digit year at positions 7 and 8 and the hour
            ' at 10 and 11. Years below 50 map to 20xx and the rest to 19xx, so "08/24/92 09"
            ' becomes 24 August 1992 at 09Z.
            ModAdvyDateTime = Mid(ThisAdvyDateTime, 7, 2)
            If Val(ModAdvyDateTime) < 50 Then
                ModAdvyDateTime = "20" & ModAdvyDateTime
            Else
                ModAdvyDateTime = "19" & ModAdvyDateTime
            End If
            DateString = Mid(ThisAdvyDateTime, 1, 6) & ModAdvyDateTime

            Dim AdvyDayDateTime As Date = Date.Parse(DateString, System.Globalization.CultureInfo.InvariantCulture)           ' uses Date String to make true date

            Dim LocAdvyHour As Short = CShort(Val(Mid(ThisAdvyDateTime, 10, 2)))
            Dim LocalHours As Short = 0

            Dim ThisAdvyDayDateTime As Date = DateAdd("h", LocAdvyHour, AdvyDayDateTime)  ' Get the current advisory date/time
            AdvyDayDateTime = ThisAdvyDayDateTime                                       ' reset the Advisory Date/Time

            ' Builds 121 hourly slots, advisory hour plus 0 to 120 hours, holding the UTC time,
            ' the local time, a zone suffix and a display string.
            For FcstHourPtr = 0 To 120           ' now loop thru and calc offset from zulu
                FcstHourDateTimeZ(FcstHourPtr) = DateAdd("h", FcstHourPtr, AdvyDayDateTime)

                Dim UseDST As Boolean = UserSelectedTimeZone.IsDaylightSavingTime(FcstHourDateTimeZ(FcstHourPtr))
                Dim UtcOffsset As TimeSpan = UserSelectedTimeZone.GetUtcOffset(FcstHourDateTimeZ(FcstHourPtr))
                ' Only the whole-hour part of the zone's UTC offset for that hour is applied.
                LocalHours = UtcOffsset.Hours
                If UseDST = True Then
                    FcstHourSuffix(FcstHourPtr) = TimeZoneAbbreviation(FcstHourDateTime(FcstHourPtr))
                    If LocalHours = -10 Then
                        FcstHourSuffix(FcstHourPtr) = TimeZoneAbbreviation(FcstHourDateTime(FcstHourPtr))
                    End If
                Else
                    FcstHourSuffix(FcstHourPtr) = TimeZoneAbbreviation(FcstHourDateTime(FcstHourPtr))
                End If

                ' Adding the offset to slot 0 plus the hour count gives the same result as
                ' applying it to this slot's UTC time. Each hour still uses its own offset, so a
                ' daylight change inside the five days shifts the later slots.
                FcstHourDateTime(FcstHourPtr) = DateAdd("h", FcstHourPtr + LocalHours, FcstHourDateTimeZ(0))   'the text date is now the local time for that zone

                If FcstHourPtr = 0 Then
                    ' Slot 0 carries the full date and zone suffix, and later slots only the
                    ' weekday and hour. Slot 0's string is also handed back through
                    ' ThisAdvyLocalDateTime.
                    FcstHourDateTimeString(FcstHourPtr) = FcstHourDateTime(FcstHourPtr).ToString("MM/dd/yy  htt") & " " & FcstHourSuffix(FcstHourPtr)
                Else
                    FcstHourDateTimeString(FcstHourPtr) = FcstHourDateTime(FcstHourPtr).ToString("ddd htt")
                End If

                If FcstHourPtr = 0 Then
                    ThisAdvyLocalDateTime = FcstHourDateTimeString(FcstHourPtr)
                End If
            Next


            '---- Set the Header Log date time strings that are display on the screen
            HeaderLogTimePtr = CurrentStormTotalRecords

            ' Fills the local times for advisory records 1 to CurrentStormTotalRecords minus 1.
            ' Records with month 0 are treated as empty and skipped.
            For HeaderLogTimePtr = 1 To CurrentStormTotalRecords - 1
                If Advisory1(HeaderLogTimePtr).AdvyMonth = 0 Then
                    ' do nothing
                Else
                    ' Str puts a leading space before positive numbers, giving e.g. " 8/ 24/1992".
                    ' Date.Parse with the invariant culture accepts this form. The year comes from
                    ' the last four characters of ActiveStormYear.
                    TestDTStr = Str(Advisory1(HeaderLogTimePtr).AdvyMonth) & "/"
                    TestDTStr = TestDTStr & Str(Advisory1(HeaderLogTimePtr).AdvyDate) & "/"
                    TestDTStr = TestDTStr & Right(ActiveStormYear, 4)

                    ' use forecast data to get the daylight saving time stuff
                    Dim myTimeZoneInfo As TimeZoneInfo = UserSelectedTimeZone
                    Dim LocAdvyDateTimeZ As Date

                    Dim hr As Short = Advisory1(HeaderLogTimePtr).AdvyTimeZ
                    LocAdvyDateTimeZ = DateAdd("h", hr, Date.Parse(TestDTStr, System.Globalization.CultureInfo.InvariantCulture))

                    Dim UseDST As Boolean = myTimeZoneInfo.IsDaylightSavingTime(LocAdvyDateTimeZ)
                    Dim UtcOffsset As TimeSpan = myTimeZoneInfo.GetUtcOffset(LocAdvyDateTimeZ)
                    LocalHours = UtcOffsset.Hours
                    Advisory1(HeaderLogTimePtr).AdvyDateTimeZ = LocAdvyDateTimeZ
                    ' Stores both the UTC advisory time and its local equivalent, shifted by the
                    ' whole-hour offset in force at that instant.
                    Advisory1(HeaderLogTimePtr).AdvyDateTimeL = DateAdd("h", LocalHours, LocAdvyDateTimeZ)

                    Advisory1(HeaderLogTimePtr).AdvyDTLocalSuffix = SelectedTimeZoneAbbrv
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub


    Sub DecodeText(ByRef DecodedPasswd As String, ByVal PasswordPath As String)

        Dim protectedConfigSettings As String = ""
        Dim ProtectedPwdText As String
        Try
            ' The whole file is the ciphertext. If it cannot be read, DecodedPasswd keeps its
            ' incoming value and no message is shown.
            protectedConfigSettings = My.Computer.FileSystem.ReadAllText(PasswordPath)
        Catch ex As Exception
            Exit Sub
        End Try

        Dim HurrKey As String = "<ENCRYPTION_KEY>"
        Dim simple3DES As Simple3Des = New Simple3Des(HurrKey)

        Try
            ' Simple3Des does the decryption. On failure the user is asked to redo the connection
            ' setup, and DecodedPasswd is left unchanged.
            ProtectedPwdText = simple3DES.DecryptData(protectedConfigSettings)
            DecodedPasswd = ProtectedPwdText
            FileClose()
        Catch ex As Exception
            MsgBox("One of the Passwords could not be restored, please redo Setup (connections)")
            FileClose()
        End Try

    End Sub

    Sub PlaySystemSound(ByVal TypeSound As String)
        Dim SoundPath As String = String.Empty

        ' Only the five listed names map to a .wav file in the program directory. Any other name
        ' leaves the path empty and nothing plays.
        Select Case TypeSound
            Case "finished" : SoundPath = (Folders.HurrevacProgramDirectory & "\" & "finished.wav")
            Case "ding" : SoundPath = (Folders.HurrevacProgramDirectory & "\" & "ding.wav")
            Case "notify" : SoundPath = (Folders.HurrevacProgramDirectory & "\" & "notify.wav")
            Case "change" : SoundPath = (Folders.HurrevacProgramDirectory & "\" & "change.wav")
            Case "click" : SoundPath = (Folders.HurrevacProgramDirectory & "\" & "click.wav")
        End Select


        If SoundPath.Trim().Length > 0 AndAlso _
          System.IO.File.Exists(SoundPath) Then
            ' WaitToComplete blocks the caller until the sound finishes.
            My.Computer.Audio.Play(SoundPath, AudioPlayMode.WaitToComplete)
        End If
    End Sub

#Region "MsgBox with TimeOut"
    Sub TimedAlert(ByVal message As String)
        Dim DataSubFolder As String
        Dim ErrorLogPath As String
        Dim AdvyTextFolderPosition As Short

        FileClose()
        AnnounceForm.TextBox1.Text = message
        AnnounceForm.TopMost = True
        ' Shows the announcement form topmost without blocking, then starts the form's timeout
        ' timer.
        AnnounceForm.Show()
        AnnounceForm.Refresh()

        Ellaza.TimeoutTimer.Enabled = True
        LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & message)

        Try
            Dim strRoamProgDataPath As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
            DataSubFolder = ""
            ' Forward slashes are converted only for the search. The original path's positions are
            ' the same, so Left keeps everything up to the end of "\Ellaza" (its position plus 6).
            ' If that text is absent, InStr gives 0 and only the first six characters are kept.
            AdvyTextFolderPosition = InStr(Replace(strRoamProgDataPath, "/", "\"), "\Ellaza", CompareMethod.Binary) + 6
            DataSubFolder = Left(strRoamProgDataPath, AdvyTextFolderPosition) & "\" & "AdvyText"
            ErrorLogPath = DataSubFolder & "\" & "errlog.txt"

            FileOpen(1, ErrorLogPath, OpenMode.Append)
            PrintLine(1, vbCrLf & " " & Format(Now, "MM dd yyyy hh:mm:ss tt") & " " & message)
            FileClose()
            ' The size check runs after writing, so the log is deleted once it passes 40000 bytes
            ' and starts again on the next alert.
            If FileLen(ErrorLogPath) > 40000 Then
                Kill(ErrorLogPath)
            End If
        Catch ex As Exception
            ' Write failures are ignored apart from releasing the file handle.
            FileClose()
        End Try
    End Sub
#End Region
End Module
