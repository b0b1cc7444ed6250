''' <summary>
''' Lets the user pick an advisory text file and an optional probabilities text file, then packs
''' their contents into one fixed-layout encoded record that is inserted into, or replaces a record
''' in, a per-storm archive file. DecodeBtn_Click copies each chosen file to a temporary copy with
''' CR LF line endings, refreshes the wind probability location table through GetWindProbLocations,
''' and passes both copies to NHCDecode. NHCDecode merges the texts into one work file and scans its
''' lines twice to extract name, number, issue time, positions, winds, pressure, motion, radii and
''' probabilities. It then writes them as characters offset by 32. It relies on shared state outside
''' this form (the WindProb table and its counts, folder settings, the current data directory), and
''' after saving it closes the form and loads the written archive.
''' </summary>
Public Class DecodeForm

    ''' <summary>
    ''' FileName is cleared before the dialog opens, so a cancelled dialog leaves it empty and the
    ''' box keeps its previous path; ShowDialog's result is not checked.
    ''' </summary>
    Private Sub BrowseFABtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseFABtn.Click
        OpenFileDialog1.Title = "Open a Forecast/Advisory Text file"
        OpenFileDialog1.InitialDirectory = Folders.TextFileDirectory
        OpenFileDialog1.Filter = "Text Files (*.txt)|*.txt|All files (*.*)|*.*"
        OpenFileDialog1.FileName = ""
        Call OpenFileDialog1.ShowDialog()
        Dim WindProbStmFile As String = OpenFileDialog1.FileName
        If WindProbStmFile = "" Then Exit Sub
        FAText.Text = WindProbStmFile
    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Both path boxes start blank, so pressing Decode does nothing until an advisory file has been
    ''' chosen.
    ''' </summary>
    Private Sub DecodeForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FAText.Text = ""
        ProbText.Text = ""
    End Sub

    ''' <summary>
    ''' Same dialog handling as the advisory browse button, but fills the probabilities box;
    ''' decoding still runs when this box is left empty.
    ''' </summary>
    Private Sub BrowseProbBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseProbBtn.Click
        OpenFileDialog1.Title = "Open a Wind Probabilities Text file"
        OpenFileDialog1.InitialDirectory = Folders.TextFileDirectory
        OpenFileDialog1.Filter = "Text Files (*.txt)|*.txt|All files (*.*)|*.*"
        OpenFileDialog1.FileName = ""
        Call OpenFileDialog1.ShowDialog()
        Dim WindProbStmFile As String = OpenFileDialog1.FileName
        If WindProbStmFile = "" Then Exit Sub
        ProbText.Text = WindProbStmFile
    End Sub

    ''' <summary>
    ''' Checks the chosen paths, writes line-ending-normalized copies to TempFA.txt and TempProb.txt
    ''' in the text file folder, and hands those copies to NHCDecode instead of the user's own
    ''' files.
    ''' </summary>
    Private Sub DecodeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecodeBtn.Click
        Dim FFileData As String = ""
        Dim FAFilePath As String
        Dim ProbFilePath As String
        Dim FFileInfo As String = ""
        Dim ProbFileInfo As String = ""
        Dim ProbFileData As String = ""
        Dim ErrMsg As String = ""
        FAFilePath = Trim(FAText.Text)
        ProbFilePath = Trim(ProbText.Text)
        Dim MergedFAFilePath As Object = Folders.TextFileDirectory & "\TempFA.txt"
        Dim MergedProbFilePath As Object = Folders.TextFileDirectory & "\TempProb.txt"
        ' Leftover temp copies are deleted first because OpenMode.Binary below writes into an
        ' existing file without truncating it, so a longer earlier copy would leave stale bytes at
        ' the end of the new one.
        FFileData = Dir(MergedFAFilePath)
        If FFileData <> "" Then Call Kill(MergedFAFilePath)
        ProbFileData = Dir(MergedProbFilePath)
        If ProbFileData <> "" Then Call Kill(MergedProbFilePath)

        ' A blank advisory path returns silently, after the old temp copies have already been
        ' removed.
        If Trim(FAFilePath) = "" Then Exit Sub

        ' Dir returns an empty string when nothing matches the path, which serves as the existence
        ' test here.
        FFileInfo = Dir(FAFilePath)
        If FFileInfo = "" Then
            ErrMsg = "The file " & FAFilePath & " cannot be found or loaded."
            Call MsgBox(ErrMsg)
            Exit Sub
        End If

        Dim Num As Integer
        Dim LastChar As Byte
        ' Copies the advisory byte by byte, inserting a CR before each LF that does not already
        ' follow a CR, so LF-only text becomes CR LF before NHCDecode reads it line by line. For
        ' the bytes A, LF, B the copy holds A, CR, LF, B, while A, CR, LF, B is copied unchanged.
        FileOpen(1, FAFilePath, OpenMode.Binary)
        FileOpen(2, MergedFAFilePath, OpenMode.Binary)
        Dim HoldChar As Byte = 32
        Do While Not EOF(1)
            Num = Num + 1
            FileGet(1, HoldChar)

            ' LastChar is a Byte that starts at 0, so an LF as the very first byte also gets a CR
            ' in front of it.
            If LastChar <> CByte(13) And HoldChar = CByte(10) Then
                FilePut(2, CByte(13))
            End If
            LastChar = HoldChar
            FilePut(2, HoldChar)
        Loop
        ' FileClose with no argument closes both file numbers at once.
        FileClose()

        ' With no probabilities path, or one that does not exist, an empty string is passed on as
        ' the probabilities path instead of a temp copy.
        If Trim(ProbFilePath) = "" Then
            MergedProbFilePath = ""
        Else
            ProbFileInfo = Dir(ProbFilePath)
            If ProbFileInfo <> "" Then
                ' Same CR LF normalization as the advisory copy, written to TempProb.txt.
                FileOpen(1, ProbFilePath, OpenMode.Binary)
                FileOpen(2, MergedProbFilePath, OpenMode.Binary)
                Dim ProbHoldChar As Byte = 32
                Do While Not EOF(1)
                    FileGet(1, ProbHoldChar)

                    If LastChar <> CByte(13) And ProbHoldChar = CByte(10) Then
                        FilePut(2, CByte(13))
                    End If
                    LastChar = ProbHoldChar
                    FilePut(2, ProbHoldChar)
                Loop
                FileClose()
            Else : MergedProbFilePath = ""
            End If
        End If

        'get prob locations
        Call mod_Miscellaneous.GetWindProbLocations()
        ' CStr turns the Object-typed temp paths back into strings; the probabilities path may be
        ' empty at this point.
        Call NHCDecode(CStr(MergedFAFilePath), CStr(MergedProbFilePath))
        ' Runs after NHCDecode returns on every path, including its error messages and the user
        ' answering No, so the tree reflects whatever archive files exist by then.
        Call My.Forms.Ellaza.InitializeArchiveTreeView()
    End Sub

    ''' <summary>
    ''' This method merges both files into TempFile.nhc, decodes them in two passes, encodes one
    ''' record into AdvisoryLine and merges it into the storm's archive file. A missing field reports
    ''' which item failed; any exception shows a generic message. WindProb must already hold
    ''' TotalWindProbLocs entries.
    ''' </summary>
    Private Sub NHCDecode(ByVal FAFilePath As String, ByVal ProbFilePath As String) 'takes in two file paths
        Dim ForecastFix As Short
        Dim AdvyName As String
        Dim NumberTemp As String
        Dim AdvisoryNumNeeded As String
        Dim FFileInfo As String
        Dim HoldData As String
        ' Holds the forecast valid times such as 24/00Z in slots 1 to 7; slot 0 is not used.
        Dim AdvyAliasTime(7) As String
        ' Lines of the merged work file, 1-based; the read loop below fills at most slots 1 to
        ' 999.
        Dim FAHold(1000) As String
        Dim NHCFileName As String
        Dim MaxHoldFFA As Short
        Dim WarningStormNameFound As Boolean
        Dim I As Short, J As Short
        Dim MaxFFA As Short
        Dim hrPos As Short
        Dim Position As Short
        Dim NumPos As Short
        Dim ErrMsg As String
        Dim HoldFileInfo As String
        Dim HoldProbLine As String
        Dim ProbFileAdvyNum As String
        Dim OutArchive As Short
        Dim TempLine As String
        Dim HoldStormName As String
        Dim SpecialIssued As Boolean
        Dim InfoFound As Boolean

        ' Search keys for the lines the second pass extracts. MAX SUSTAINED is a prefix of MAX
        ' SUSTAINED WINDS, so a current-wind line matches both tests.
        Dim WarningString As String = "WARNING", WatchString As String = "WATCH"
        Dim InfoStartString As String = "NUMBER"
        Dim NWSTCString As String = "NWS", LatLonString As String = "LOCATED NEAR"
        Dim MovingNum As String = "PRESENT MOVEMENT"
        Dim VersionString As String = "MAX SUSTAINED"
        Dim PressureString As String = "CENTRAL PRESSURE"
        Dim ValidString As String = "VALID", ExtraTCString As String = "DISSIPATED"
        Dim WindNumberString As String = "MAX SUSTAINED WINDS"
        Dim MaximumWindString As String = "MAX WIND"
        ' Radius lines are recognized only when one of these keys begins the line, since InStr is
        ' compared with 1 below.
        Dim T34KtString As String = "34 KT..", T50KtString As String = "50 KT..", T64KtString As String = "64 KT.."
        Dim PercentString As String = "PROBABILITIES ARE GIVEN"
        AdvisoryNumNeeded = ""

        'coastal locations listed in the probabilities text
        Dim NWSLocations(63) As String
        ' Slots 1 to 63 line up with NWSHazardWindSpeed and with the 63-character hazard block of
        ' the encoded record. Matching is by substring, so the trailing blanks of an entry such as
        ' slot 23 must also be present in the text line.
        NWSLocations(1) = "BROWNSVILLE TX"
        NWSLocations(2) = "CORPUSCHRISTI TX"
        NWSLocations(3) = "PORT O CONNOR TX"
        NWSLocations(4) = "FREEPORT TX"
        NWSLocations(5) = "GALVESTON TX"
        NWSLocations(6) = "PORT ARTHUR TX"
        NWSLocations(7) = "NEW IBERIA LA"
        NWSLocations(8) = "NEW ORLEANS LA"
        NWSLocations(9) = "BURAS LA"
        NWSLocations(10) = "GULFPORT MS"
        NWSLocations(11) = "MOBILE AL"
        NWSLocations(12) = "PENSACOLA FL"
        NWSLocations(13) = "PANAMA CITY FL"
        NWSLocations(14) = "APALACHICOLA FL"
        NWSLocations(15) = "ST MARKS FL"
        NWSLocations(16) = "CEDAR KEY FL"
        NWSLocations(17) = "TAMPA FL"
        NWSLocations(18) = "VENICE FL"
        NWSLocations(19) = "FT MYERS FL"
        NWSLocations(20) = "MARCO ISLAND FL"
        NWSLocations(21) = "KEY WEST FL"
        NWSLocations(22) = "MARATHON FL"
        NWSLocations(23) = "MIAMI FL     "
        NWSLocations(24) = "W PALM BEACH FL"
        NWSLocations(25) = "FT PIERCE FL"
        NWSLocations(26) = "COCOA BEACH FL"
        NWSLocations(27) = "DAYTONA BEACH FL"
        NWSLocations(28) = "JACKSONVILLE FL"
        NWSLocations(29) = "SAVANNAH GA"
        NWSLocations(30) = "CHARLESTON SC"
        NWSLocations(31) = "MYRTLE BEACH SC"
        NWSLocations(32) = "WILMINGTON NC"
        NWSLocations(33) = "MOREHEAD CITY NC"
        NWSLocations(34) = "CAPE HATTERAS NC"
        NWSLocations(35) = "NORFOLK VA"
        NWSLocations(36) = "OCEAN CITY MD"
        NWSLocations(37) = "ATLANTIC CITY NJ"
        NWSLocations(38) = "NEW YORK CITY NY"
        NWSLocations(39) = "MONTAUK POINT NY"
        NWSLocations(40) = "PROVIDENCE RI"
        NWSLocations(41) = "NANTUCKET MA"
        NWSLocations(42) = "HYANNIS MA"
        NWSLocations(43) = "BOSTON MA"
        NWSLocations(44) = "PORTLAND ME"
        NWSLocations(45) = "BAR HARBOR ME"
        NWSLocations(46) = "EASTPORT ME"
        NWSLocations(47) = "ST JOHN NB"
        NWSLocations(48) = "MONCTON NB"
        NWSLocations(49) = "YARMOUTH NS"
        NWSLocations(50) = "HALIFAX NS"
        NWSLocations(51) = "SABLE ISLAND NS"
        NWSLocations(52) = "SYDNEY NS"
        NWSLocations(53) = "EDDY POINT NS"
        NWSLocations(54) = "PTX BASQUES NFLD"
        NWSLocations(55) = "BURGEO NFLD"
        NWSLocations(56) = "ILE ST PIERRE"
        NWSLocations(57) = "CAPE RACE NFLD"
        NWSLocations(58) = "HIBERNIA OILFLD"
        NWSLocations(59) = "SAN JUAN PR"
        NWSLocations(60) = "PONCE PR"
        NWSLocations(61) = "ST CROIX VI"
        NWSLocations(62) = "ST THOMAS VI"
        NWSLocations(63) = "BERMUDA"

        FFileInfo = ""
        HoldFileInfo = ""
        ErrMsg = ""
        HoldData = ""
        ProbFileAdvyNum = ""
        HoldProbLine = ""
        Dim StormIntensity As String = ""
        NHCFileName = ""
        Dim HoldFFA(1000) As String
        Dim HoldArray(10) As String
        TempLine = ""
        HoldStormName = ""
        NumberTemp = ""
        AdvyName = ""

        Dim TempHolder As Short
        Dim StormyDay As Short, TwoHrYRDate As Short, YRDate As Short
        Dim StormMonth As Short, TwoHrMonth As Short, HoldMonth As Short
        Dim AdvyHour As Short, TwoHrHour As Short, StormHour As Short, StormYear As Short
        Dim YearString As String
        Dim StateInfo As Short
        Dim StateAdder As Short
        Dim StormNameBasin As String, StormNameBasinPath As String
        Dim BasinNumber As Integer
        Dim DepressionNum As String
        Dim StormDirection As Short
        Dim ProbsDropped As Boolean
        Dim FirstCenterFound As Boolean
        Dim CheckOutFile As String
        Dim FirstSpecialFound As Boolean
        Dim Count50Kt As Short
        Dim CurrentOutFAN As String
        Dim AdvisoryLine As String
        Dim Count34Kt As Short, NEQFound As Short, Count64Kt As Short
        Dim ForecastLat As Single, ForecastLon As Single
        Dim SpecialFixFound As Boolean
        Dim NewVersionNumber As Short
        Dim NewHoldName As String
        Dim CharCount As Short
        Dim OutFileMax As Short
        Dim SWPos As Short, NWPos As Short
        Dim DecodeStep As String
        Dim MaxNE As Short, MaxNW As Short, MaxSE As Short, MaxSW As Short
        Dim NEValue As Short, NWValue As Short, SEValue As Short, SWValue As Short
        Dim Tempi As Short
        Dim HighWindNumber As Short
        Dim StormIndx As Short
        Dim PressureEntry As Short
        Dim DALMELIABinFile As String, HoldName2 As String, HoldWindProbFile1 As String, HoldAdvNumLet As String
        Dim DaysInMonth As Short
        Dim NHCTimes As Short
        Dim StormP As Short
        Dim TotalProbLocsAdded As Short
        Dim OutFileString As String, FullFileMessage As String
        Dim MinPressureNumber As Short
        Dim TotalProbFound As Boolean
        Dim ProbLocCount As Short
        Dim MsgBoxAnswer As MsgBoxResult
        Dim FoundProb As Boolean
        Dim TempLine2 As String, MonthNames As String, ProbYRDate As String, DALMELIAFile As String
        Dim FoundSubTrop As Boolean
        Dim OutFileData As String, HoldName4 As String, HoldValidTime As String, HoldName As String
        Dim StormSpeed As Short

        Try
            ' Clears the shared WindProb percentages so locations missing from this text encode as
            ' zero instead of keeping values from an earlier decode. WindProb and
            ' TotalWindProbLocs must already be filled, which DecodeBtn_Click arranges through
            ' GetWindProbLocations.
            For J = 1 To TotalWindProbLocs
                WindProb(J).Prob34Kt = 0
                WindProb(J).Prob50kt = 0
                WindProb(J).Prob64kt = 0
            Next

            ' Both inputs are checked before anything is written; a missing one reports its path
            ' and returns.
            FFileInfo = Dir(FAFilePath, vbNormal)
            If FFileInfo = "" Then
                ErrMsg = "The file " & FAFilePath & " cannot be found or loaded."
                MsgBox(ErrMsg)
                Exit Sub
            End If

            HoldFileInfo = Dir(ProbFilePath, vbNormal)
            If HoldFileInfo = "" Then
                ErrMsg = "The file " & ProbFilePath & " cannot be found or loaded."
                MsgBox(ErrMsg)
                Exit Sub
            End If

            '-----------------------------------------------------
            'merge the advisory and probabilities text into one work file
            FileOpen(1, FAFilePath, OpenMode.Input)
            ' The merged text goes to Tempfile.nhc in the current directory, recreated on each run
            ' because OpenMode.Output truncates it.
            FileOpen(2, "Tempfile.nhc", OpenMode.Output)
            Do Until EOF(1)
                ' LineInput returns the line without its ending and PrintLine writes it back with
                ' a CR LF, so the work file has one ending style.
                HoldData = LineInput(1)
                ' Lines holding any of the marker strings tested here, or starting with ISSUED BY
                ' after leading blanks, are dropped; all other lines are copied in order.
                If InStr(HoldData, "KNHC") > 0 Then
                    'do nothing
                Else
                    ' When the advisory text already contains a probabilities section, the
                    ' separate probabilities file is skipped by clearing its path, and that
                    ' section's advisory number is the last three characters of the line, trimmed.
                    ' A line ending in NUMBER  12 gives 12.
                    If InStr(HoldData, "PROBABILITIES NUMBER") > 0 Then
                        ProbFilePath = ""
                        ProbFileAdvyNum = RTrim(HoldData)
                        ProbFileAdvyNum = LTrim(Strings.Right(ProbFileAdvyNum, 3))
                    End If
                    If InStr(HoldData, "ZCZC") > 0 Then
                        'do nothing
                    ElseIf InStr(HoldData, "NNNN") > 0 Then
                        'do nothing
                    ElseIf InStr(HoldData, "TTAA00") > 0 Then
                        'do nothing
                    ElseIf Strings.Left(LTrim(HoldData), 9) = "ISSUED BY" Then
                        'do nothing
                    Else
                        PrintLine(2, HoldData)
                    End If
                End If
            Loop
            'close file counter 1
            FileClose(1)
            ' Appends the separate probabilities text after the advisory in the same work file
            ' with the same marker filtering; its advisory number is read before the marker tests,
            ' so even a dropped line can supply it.
            If ProbFilePath = "" Then

            Else
                FileOpen(1, ProbFilePath, OpenMode.Input)
                Do Until EOF(1)
                    HoldProbLine = LineInput(1)
                    If InStr(HoldProbLine, "PROBABILITIES NUMBER") > 0 Then
                        ProbFileAdvyNum = RTrim(HoldProbLine)
                        ProbFileAdvyNum = LTrim(Strings.Right(ProbFileAdvyNum, 3))
                    End If
                    If InStr(HoldProbLine, "KNHC") > 0 Then
                        'do nothing
                    ElseIf InStr(HoldProbLine, "ZCZC") > 0 Then
                        'do nothing
                    ElseIf InStr(HoldProbLine, "NNNN") > 0 Then
                        'do nothing
                    ElseIf InStr(HoldProbLine, "TTAA00") > 0 Then
                        'do nothing
                    ElseIf Strings.Left(LTrim(HoldProbLine), 9) = "ISSUED BY" Then
                        'do nothing
                    Else
                        PrintLine(2, HoldProbLine)
                    End If

                Loop
            End If
            ' The work file is closed only after the optional probabilities text has been
            ' appended, so the reader below sees the complete text.
            FileClose(1)
            FileClose(2)
            '-----------------------------------------------------

            StormIntensity = ""
            ' Same file as the one just written; the names differ only in letter case, which
            ' Windows file names ignore.
            NHCFileName = "TempFile.nhc"

            'Pull Out trop storm name, number
            MaxFFA = 0
            ' The count check stops reading once MaxFFA reaches 1000, so at most 999 lines are
            ' loaded and the rest of a longer file is ignored.
            FileOpen(1, NHCFileName, OpenMode.Input)
            Do Until EOF(1)
                MaxFFA = MaxFFA + 1
                If MaxFFA > 999 Then Exit Do
                FAHold(MaxFFA) = LineInput(1)
            Loop
            FileClose()
            ' First pass: finds the headline and its intensity word and notes special and SPFAT
            ' advisories. StormIntensity and SpecialIssued from this pass are kept, while the name
            ' and number are cleared and parsed again in the second pass.
            If MaxFFA > 0 Then
                MaxHoldFFA = 0
                InfoFound = False
                InfoStartString = "NUMBER"
                For I = 1 To MaxFFA

                    If InStr(FAHold(I), WarningString) > 0 Then WarningStormNameFound = True
                    If InStr(FAHold(I), WatchString) > 0 Then WarningStormNameFound = True
                    'check to see if watch was issued, or warning.
                    If InStr(FAHold(I), "ZCZC") > 0 Then
                        'do nothing
                    ElseIf InStr(FAHold(I), "NNNN") > 0 Then
                        'do nothing
                    ElseIf InStr(FAHold(I), "TTAA00") > 0 Then
                        'do nothing
                    ElseIf InStr(FAHold(I), "TCMAT") > 0 Then
                        'do nothing
                    ElseIf InStr(FAHold(I), "SPFAT") > 0 Then
                        ' OutArchive is a Short, so True is stored as -1; once it is nonzero the
                        ' MISSING/ and BAD VERSION tests below no longer fire for the rest of the
                        ' scan.
                        OutArchive = True
                    ElseIf InStr(FAHold(I), "##") > 0 Then 'if newer data
                    ElseIf InStr(FAHold(I), "MISSING/") > 0 And OutArchive = 0 Then
                        ' A MISSING/ or BAD VERSION line before any SPFAT line ends the scan with
                        ' MaxFFA 0, which skips the whole decode. If the headline had already been
                        ' found, NHCDecode then ends with no message; otherwise the decoding error
                        ' below is shown.
                        MaxFFA = 0
                        GoTo EndHeaderScan
                    ElseIf InStr(FAHold(I), "BAD VERSION") > 0 And OutArchive = 0 Then
                        MaxFFA = 0
                        GoTo EndHeaderScan
                    Else
                        ' The headline is the first line containing NUMBER. hrPos marks where the
                        ' storm name ends: at FORECAST/ADVISORY normally, or at SPECIAL for a
                        ' special advisory.
                        If InStr(FAHold(I), InfoStartString) > 0 And InfoFound = False Then
                            hrPos = InStr(FAHold(I), "FORECAST/ADVISORY")
                            If InStr(FAHold(I), "SPECIAL") > 0 Then
                                SpecialIssued = True
                                hrPos = InStr(FAHold(I), "SPECIAL")
                            End If
                            ' The name is the last word before hrPos. For HURRICANE CHARLEY
                            ' FORECAST/ADVISORY NUMBER 12, TempLine is HURRICANE CHARLEY, the last
                            ' blank is at 10, and the name is CHARLEY.
                            TempLine = RTrim(Strings.Left(FAHold(I), hrPos - 1))
                            For J = 1 To Len(TempLine)
                                If Mid(TempLine, J, 1) = " " Then Position = J
                            Next
                            HoldStormName = Strings.Right(TempLine, Len(TempLine) - Position)
                            HoldStormName = LTrim(HoldStormName)

                            NumberTemp = RTrim(FAHold(I))
                            NumberTemp = LTrim(NumberTemp)
                            ' NUMBER is six characters long, so Len - NumPos - 5 counts the
                            ' characters after it. In the 45-character headline above, NUMBER
                            ' starts at 37 and 45 - 37 - 5 = 3 characters remain, " 12", which Val
                            ' turns into 12.
                            NumPos = InStr(NumberTemp, "NUMBER")
                            NumPos = Len(NumberTemp) - NumPos - 5
                            NumberTemp = Strings.Right(NumberTemp, NumPos)
                            ' Passing through Val and Str drops leading zeros and blanks; numbers
                            ' below 10 then get one leading zero, so 5 becomes 05 while 12 stays
                            ' 12.
                            ForecastFix = Val(LTrim(NumberTemp))
                            NumberTemp = LTrim(Str(ForecastFix))

                            If Val(NumberTemp) < 10 Then
                                If Strings.Left(NumberTemp, 1) <> "0" Then
                                    NumberTemp = "0" & NumberTemp
                                End If
                            End If

                            ' AdvyName joins at most five letters of the name with the number,
                            ' e.g. CHARL12.
                            If Len(HoldStormName) > 5 Then
                                AdvyName = Strings.Left(HoldStormName, 5) & LTrim(NumberTemp)
                            Else
                                AdvyName = HoldStormName & LTrim(NumberTemp)
                            End If
                            ' The three tests run in order and a later match overrides an earlier
                            ' one, so a headline with both STORM and HURRICANE counts as
                            ' Hurricane. With none of the words StormIntensity stays empty and is
                            ' encoded the same as a tropical storm.
                            If InStr(FAHold(I), "DEPRESSION") > 0 Then StormIntensity = "Depression"
                            If InStr(FAHold(I), "STORM") > 0 Then StormIntensity = "Trop.Storm"
                            If InStr(FAHold(I), "HURRICANE") > 0 Then StormIntensity = "Hurricane"

                            InfoFound = True
                        End If
                        MaxHoldFFA = MaxHoldFFA + 1
                        HoldFFA(MaxHoldFFA) = FAHold(I)
                    End If
                Next
                ' After a complete scan that found no headline the sub returns here without a
                ' message; the error message below is reached only through the jump to
                ' EndHeaderScan.
                If InfoFound = False Then Exit Sub
EndHeaderScan:
            End If

            If InfoFound = False Then
                ErrMsg = "There was error in decoding " & NHCFileName
                MsgBox(ErrMsg)
                Exit Sub
            End If

            ' Second pass over the same lines: the record's values are reset and then extracted
            ' line by line, with each test below looking at the same line independently, so one
            ' line can feed several values.
            If MaxFFA > 0 Then
                ' OutFile holds the archive lines being rebuilt, in slots 1 to 150. The radius
                ' arrays are indexed by quadrant 1 to 4 (NE, SE, SW, NW) and time column 1 to 8,
                ' where column 1 is the current position and column k + 1 the k-th forecast.
                Dim OutFile(150) As String
                Dim NWSHazardWindSpeed(63) As Integer
                Dim LatitudeArray(7) As Single
                Dim LongitudeArray(7) As Single
                Dim WindNumbers(8) As Integer
                Dim Radii34(4, 8) As Integer
                Dim Radii50(4, 8) As Integer
                Dim Radii64(4, 8) As Integer
                ' Adder and Adder2 keep, per quadrant, the latest 34-to-50 and 50-to-64 radius
                ' ratios used to fill gaps later.
                Dim Adder2(6) As Single
                Dim Adder(6) As Single

                StormMonth = 0
                StormYear = 0
                HoldMonth = 0
                TwoHrMonth = 0
                StormyDay = 0
                TwoHrYRDate = 0
                YRDate = 0
                AdvyHour = 0
                StormHour = 0
                TwoHrHour = 0
                NHCTimes = 0
                HighWindNumber = 0
                MaxNE = 0
                MaxSE = 0
                MaxSW = 0
                MaxNW = 0
                DecodeStep = ""
                TempLine2 = ""
                MonthNames = ""
                HoldValidTime = ""
                HoldName = ""
                HoldName4 = ""
                NewHoldName = ""
                AdvisoryLine = ""
                YearString = ""
                DALMELIAFile = ""
                DALMELIABinFile = ""
                For I = 1 To 4
                    For J = 1 To 8
                        Radii34(I, J) = 0
                        Radii50(I, J) = 0
                        Radii64(I, J) = 0
                    Next
                Next
                HoldStormName = ""
                NumberTemp = ""
                AdvyName = ""
                StormMonth = 0
                StormYear = 0
                HoldMonth = 0
                TwoHrMonth = 0
                StormyDay = 0
                TwoHrYRDate = 0
                YRDate = 0
                AdvyHour = 0
                StormHour = 0
                TwoHrHour = 0
                ForecastLat = 0
                ForecastLon = 0
                For I = 1 To 7
                    LatitudeArray(I) = 0
                    LongitudeArray(I) = 0
                Next
                For I = 1 To 63
                    NWSHazardWindSpeed(I) = 0
                Next
                NHCTimes = 0
                HighWindNumber = 0
                MaxNE = 0
                MaxSE = 0
                MaxSW = 0
                MaxNW = 0
                TotalProbFound = False
                InfoFound = False
                For I = 1 To MaxFFA
                    DecodeStep = "Headline"
                    ' Same headline parse as the first pass, with two fallbacks: the text FORE
                    ' when neither FORECAST/ADVISORY nor SPECIAL appears, and a silent return when
                    ' even that is missing.
                    If InStr(FAHold(I), InfoStartString) > 0 And InfoFound = False Then
                        If InStr(FAHold(I), "SUBTROPICAL") <> 0 Then FoundSubTrop = True
                        hrPos = InStr(FAHold(I), "FORECAST/ADVISORY")
                        If InStr(FAHold(I), "SPECIAL") > 0 Then hrPos = InStr(FAHold(I), "SPECIAL")
                        If hrPos = 0 Then hrPos = InStr(FAHold(I), "FORE")
                        If hrPos = 0 Then Exit Sub
                        TempLine = RTrim(Strings.Left(FAHold(I), hrPos - 1))
                        For J = 1 To Len(TempLine)
                            If Mid(TempLine, J, 1) = " " Then Position = J
                        Next
                        HoldStormName = Strings.Right(TempLine, Len(TempLine) - Position)
                        HoldStormName = LTrim(HoldStormName)

                        NumberTemp = RTrim(FAHold(I))
                        NumberTemp = LTrim(NumberTemp)
                        NumPos = InStr(NumberTemp, "NUMBER")
                        NumPos = Len(NumberTemp) - NumPos - 5
                        NumberTemp = Strings.Right(NumberTemp, NumPos)
                        ForecastFix = Val(LTrim(NumberTemp))
                        NumberTemp = LTrim(Str(ForecastFix))

                        If Val(NumberTemp) < 10 Then
                            If Strings.Left(NumberTemp, 1) <> "0" Then
                                NumberTemp = "0" & NumberTemp
                            End If
                        End If

                        If Len(HoldStormName) > 5 Then
                            AdvyName = Strings.Left(HoldStormName, 5) & LTrim(NumberTemp)
                        Else
                            AdvyName = HoldStormName & LTrim(NumberTemp)
                        End If
                        InfoFound = True
                    End If

                    'identify the center issuing advisory here
                    'NWS   TROPICAL DEPRESSION ONE
                    If InStr(Strings.Left(FAHold(I), 9), NWSTCString) > 0 And FirstCenterFound = False Then
                        FirstCenterFound = True
                        TempLine = Trim(FAHold(I + 1))
                        CharCount = Len(TempLine)
                        AdvyHour = Val(Strings.Left(TempLine, 2))
                        TempLine2 = Mid(TempLine, CharCount - 10, 3)
                        MonthNames = "JANFEBMARAPRMAYJUNJULAUGSEPOCTNOVDEC"
                        ' InStr finds the three-letter month in the packed list and (position + 2)
                        ' / 3 turns it into 1 to 12, e.g. AUG at 22 gives 8. An unknown month
                        ' gives 2 / 3, which rounds to 1 when stored in the Short.
                        StormMonth = (InStr(MonthNames, TempLine2) + 2) / 3
                        StormyDay = Val(Mid(TempLine, CharCount - 6, 2))
                        StormYear = Val(Strings.Right(RTrim(TempLine), 2))
                        YearString = Strings.Right(RTrim(TempLine), 4)
                        'days in the month before the advisory month
                        Select Case StormMonth
                            Case 1, 2, 4, 6, 8, 9, 11, 13
                                DaysInMonth = 31
                            Case 5, 7, 10, 12
                                DaysInMonth = 30
                            Case 3
                                DaysInMonth = 28
                        End Select

                        'Time Tweaking code for ESRI time format
                        StormHour = AdvyHour - 4
                        YRDate = StormyDay
                        HoldMonth = StormMonth

                        If StormHour < 0 Then
                            StormHour = 24 + StormHour
                            YRDate = StormyDay - 1
                            'check to see if date goes back too
                            If YRDate < 1 Then
                                YRDate = DaysInMonth
                                HoldMonth = StormMonth - 1
                                If HoldMonth < 1 Then HoldMonth = 12
                            End If
                        End If
                        '-----end Time Tweaking

                        'TwoHr Time Tweaking code for ESRI time format
                        TwoHrHour = AdvyHour - 5
                        TwoHrYRDate = StormyDay
                        TwoHrMonth = StormMonth
                        If TwoHrHour < 0 Then
                            TwoHrHour = 24 + TwoHrHour
                            TwoHrYRDate = StormyDay - 1
                            'check to see if date goes back too
                            If TwoHrYRDate < 1 Then
                                TwoHrYRDate = DaysInMonth
                                TwoHrMonth = StormMonth - 1
                                If TwoHrMonth < 1 Then TwoHrMonth = 12
                            End If
                        End If
                        '-----end TwoHr Time Tweaking

                    End If

                    DecodeStep = "Init Posit Line"
                    ' Only the first LOCATED NEAR line is used because SpecialFixFound blocks
                    ' later ones. The 14 characters from just after NEAR hold latitude and
                    ' longitude; when N falls at position 5, as for a one-digit latitude, a blank
                    ' is prepended so the latitude fills six characters like a two-digit one.
                    If SpecialFixFound = False Then
                        If InStr(FAHold(I), LatLonString) > 0 Then
                            hrPos = InStr(FAHold(I), "NEAR") + 4 'get past near in latlon #
                            TempLine = Mid(FAHold(I), hrPos, 14)

                            Position = InStr(TempLine, "N")
                            If Position = 5 Then TempLine = " " & Strings.Left(TempLine, 13)
                            ' Val stops at the first non-numeric character, so latitude comes from
                            ' the first six characters and longitude from the last seven. A
                            ' longitude containing E is stored as 360 minus its value, e.g. 10.0E
                            ' becomes 350.
                            ForecastLat = Val(Strings.Left(TempLine, 6))
                            ForecastLon = Val(Strings.Right(TempLine, 7))
                            If InStr(TempLine, "E") > 0 Then ForecastLon = 360 - (Val(Strings.Right(TempLine, 7)))
                            SpecialFixFound = True
                        End If
                    End If

                    'get max Sustained Wind Speed
                    If InStr(FAHold(I), VersionString) > 0 Then
                        TempLine = FAHold(I)
                        NewVersionNumber = Val(Mid(TempLine, 20, 4))
                    End If

                    ' The pressure is read from the last seven characters of the trimmed line: "
                    ' 985 MB" gives 985 and "1002 MB" gives 1002.
                    If InStr(FAHold(I), PressureString) > 0 Then
                        TempLine = FAHold(I)
                        MinPressureNumber = Val(Strings.Right(RTrim(TempLine), 7))
                    End If

                    'get antecedent direction & Speed
                    If InStr(FAHold(I), MovingNum) > 0 Then
                        If InStr(FAHold(I), "DEGREES") > 0 Then
                            hrPos = InStr(FAHold(I), "DEGREES")
                            TempLine = Mid(FAHold(I), hrPos - 5, 4)
                            TempLine2 = Mid(FAHold(I), Len(FAHold(I)) - 5, 3)
                            StormDirection = Val(TempLine)
                            StormSpeed = Val(TempLine2)
                        Else
                            StormDirection = 0
                            StormSpeed = 0
                        End If
                    End If

                    ' A VALID line without DISSIPATED counts as a forecast time only when a
                    ' nonzero number follows just past the first Z, i.e. when a position is
                    ' present. For VALID 24/0000Z 26.5N  77.0W, hrPos points one past the Z and
                    ' the alias becomes 24/00Z.
                    If InStr(FAHold(I), ValidString) > 0 Then
                        If InStr(FAHold(I), ExtraTCString) > 0 Then
                            'do nothing
                        Else
                            hrPos = (InStr(FAHold(I), "Z") + 1)
                            HoldValidTime = Strings.Right(FAHold(I), Len(FAHold(I)) - hrPos)

                            If Val(HoldValidTime) <> 0 Then
                                NHCTimes = NHCTimes + 1
                                AdvyAliasTime(NHCTimes) = Mid(FAHold(I), hrPos - 8, 5) & "Z"

                                ' For a special advisory, FirstSpecialFound is set when the first
                                ' forecast time contains the hour paired with the advisory's hour
                                ' band: 6 to 8 with 18Z, 12 to 14 with 00Z, 18 to 20 with 06Z, 0
                                ' to 2 with 12Z. It later turns the last hazard character into !.
                                If NHCTimes = 1 Then
                                    If SpecialIssued = True Then
                                        Select Case AdvyHour
                                            Case 6, 7, 8
                                                If InStr(AdvyAliasTime(1), "18Z") > 0 Then FirstSpecialFound = True
                                            Case 12, 13, 14
                                                If InStr(AdvyAliasTime(1), "00Z") > 0 Then FirstSpecialFound = True
                                            Case 18, 19, 20
                                                If InStr(AdvyAliasTime(1), "06Z") > 0 Then FirstSpecialFound = True
                                            Case 0, 1, 2
                                                If InStr(AdvyAliasTime(1), "12Z") > 0 Then FirstSpecialFound = True
                                        End Select
                                    End If
                                End If

                                'Vertex Lat and Lon
                                TempLine = Mid(FAHold(I), hrPos, 13)
                                LatitudeArray(NHCTimes) = Val(Strings.Left(TempLine, 6))
                                LongitudeArray(NHCTimes) = Val(Strings.Right(TempLine, 6))
                                If InStr(TempLine, "E") > 0 Then LongitudeArray(NHCTimes) = 360 - (Val(Strings.Right(TempLine, 6)))
                            End If
                        End If
                    End If

                    'MaxSustained Wind Speed
                    If InStr(FAHold(I), WindNumberString) > 0 Then
                        TempLine = LTrim(FAHold(I))
                        Tempi = Val(Mid(TempLine, 20, 6))
                        StormP = StormP + 1
                        If StormP > 0 And StormP < 9 Then
                            WindNumbers(StormP) = Tempi
                            If Tempi > HighWindNumber Then HighWindNumber = Tempi
                        End If
                    End If
                    'MaxSustained wind speed on forecast lines
                    If InStr(FAHold(I), MaximumWindString) > 0 And TotalProbFound = False Then
                        TempLine = LTrim(FAHold(I))
                        Tempi = Val(Mid(TempLine, 9, 6))
                        If StormP > 0 And StormP < 9 Then
                            StormP = StormP + 1
                            WindNumbers(StormP) = Tempi
                        End If
                        If Tempi > HighWindNumber Then HighWindNumber = Tempi
                    End If

                    'extract radii
                    'A. 34 KT...
                    'NEQ 150    60    0   60  SEQ 150   90   90  120  SWQ   0    0    0    0  NWQ  60   30    0   30
                    Count34Kt = 0
                    If InStr(FAHold(I), T34KtString) = 1 Then
                        Count34Kt = Count34Kt + 1
                        hrPos = InStr(FAHold(I), "NE ") - 3
                        Position = InStr(FAHold(I), "SE ") - 3
                        SWPos = InStr(FAHold(I), "SW ") - 3
                        ' NW is matched without a following blank, so the label is still found at
                        ' the very end of the line.
                        NWPos = InStr(FAHold(I), "NW") - 3
                        ' The dot skip is applied only to the NE start, the value nearest the
                        ' dotted key: in "..60NE" the start lands on a dot and moves one place to
                        ' 60.
                        If hrPos > 0 Then
                            If Mid(FAHold(I), hrPos, 1) = "." Then
                                hrPos = hrPos + 1
                            End If

                            If Mid(FAHold(I), hrPos + 1, 1) = "." Then
                                hrPos = hrPos + 2
                            End If
                        End If

                        If hrPos > 0 Then
                            NEValue = Val(Mid(FAHold(I), hrPos, 3))
                            ' NHCTimes + 1 puts a radius line read before any forecast VALID line
                            ' into column 1, the current position, and one read after the k-th
                            ' forecast line into column k + 1.
                            Radii34(1, NHCTimes + 1) = NEValue
                        End If
                        If Position > 0 Then
                            SEValue = Val(Mid(FAHold(I), Position, 3))
                            Radii34(2, NHCTimes + 1) = SEValue
                        End If
                        If SWPos > 0 Then
                            SWValue = Val(Mid(FAHold(I), SWPos, 3))
                            Radii34(3, NHCTimes + 1) = SWValue
                        End If
                        If NWPos > 0 Then
                            NWValue = Val(Mid(FAHold(I), NWPos, 3))
                            Radii34(4, NHCTimes + 1) = NWValue
                        End If

                        ' Running maxima per quadrant, kept for the 34 KT radii only.
                        If NEValue > MaxNE Then MaxNE = NEValue
                        If SEValue > MaxSE Then MaxSE = SEValue
                        If SWValue > MaxSW Then MaxSW = SWValue
                        If NWValue > MaxNW Then MaxNW = NWValue
                    End If

                    'B. 50 KT...
                    'NEQ  90    0    0    0
                    Count50Kt = 0
                    ' The 50 KT and 64 KT lines use the same label search and dot skip, writing
                    ' straight into Radii50 and Radii64 for the current time column.
                    If InStr(FAHold(I), T50KtString) = 1 Then
                        Count50Kt = Count50Kt + 1
                        hrPos = InStr(FAHold(I), "NE ") - 3
                        Position = InStr(FAHold(I), "SE ") - 3
                        SWPos = InStr(FAHold(I), "SW ") - 3
                        NWPos = InStr(FAHold(I), "NW") - 3

                        If hrPos > 0 Then
                            If Mid(FAHold(I), hrPos, 1) = "." Then
                                hrPos = hrPos + 1
                            End If

                            If Mid(FAHold(I), hrPos + 1, 1) = "." Then
                                hrPos = hrPos + 2
                            End If
                        End If

                        If hrPos > 0 Then Radii50(1, NHCTimes + 1) = Val(Mid(FAHold(I), hrPos, 3))
                        If Position > 0 Then Radii50(2, NHCTimes + 1) = Val(Mid(FAHold(I), Position, 3))
                        If SWPos > 0 Then Radii50(3, NHCTimes + 1) = Val(Mid(FAHold(I), SWPos, 3))
                        If NWPos > 0 Then Radii50(4, NHCTimes + 1) = Val(Mid(FAHold(I), NWPos, 3))
                    End If

                    'C. 64 KT...
                    'NEQ  25    0    0    0
                    If InStr(FAHold(I), T64KtString) = 1 Then
                        Count64Kt = Count64Kt + 1
                        hrPos = InStr(FAHold(I), "NE ") - 3
                        Position = InStr(FAHold(I), "SE ") - 3
                        SWPos = InStr(FAHold(I), "SW ") - 3
                        NWPos = InStr(FAHold(I), "NW") - 3

                        If hrPos > 0 Then
                            If Mid(FAHold(I), hrPos, 1) = "." Then
                                hrPos = hrPos + 1
                            End If

                            If Mid(FAHold(I), hrPos + 1, 1) = "." Then
                                hrPos = hrPos + 2
                            End If
                        End If

                        If hrPos > 0 Then Radii64(1, NHCTimes + 1) = Val(Mid(FAHold(I), hrPos, 3))
                        If Position > 0 Then Radii64(2, NHCTimes + 1) = Val(Mid(FAHold(I), Position, 3))
                        If SWPos > 0 Then Radii64(3, NHCTimes + 1) = Val(Mid(FAHold(I), SWPos, 3))
                        If NWPos > 0 Then Radii64(4, NHCTimes + 1) = Val(Mid(FAHold(I), NWPos, 3))

                    End If

                    'Now Prob if available for BASIN
                    If InStr(FAHold(I), PercentString) > 0 And TotalProbFound = False Then
                        TotalProbFound = True
                    End If
                    If TotalProbFound = False Then

                    Else
                        ' A location name longer than 14 characters is matched without its last
                        ' two characters, and a blank is appended in both cases, so the name must
                        ' be followed by a space in the text line.
                        For J = 1 To TotalWindProbLocs
                            HoldName = Trim(WindProb(J).Name)
                            If Len(HoldName) > 14 Then
                                HoldName = Trim(Strings.Left(HoldName, Len(HoldName) - 2)) & " "
                            Else
                                HoldName = HoldName & " "
                            End If

                            If InStr(FAHold(I), HoldName) > 0 Then
                                ' The percentage is the two characters ending one before the last
                                ' character of the trimmed line, e.g. a line ending in 45) gives
                                ' 45; the column is chosen by a 34, 50 or 64 with blanks on both
                                ' sides.
                                If InStr(FAHold(I), " 34 ") > 0 Then
                                    HoldName4 = RTrim(FAHold(I))
                                    WindProb(J).Prob34Kt = Val(Mid(HoldName4, Len(HoldName4) - 2, 2))
                                End If
                                If InStr(FAHold(I), " 50 ") > 0 Then
                                    HoldName4 = RTrim(FAHold(I))
                                    WindProb(J).Prob50kt = Val(Mid(HoldName4, Len(HoldName4) - 2, 2))
                                End If
                                If InStr(FAHold(I), " 64 ") > 0 Then
                                    HoldName4 = RTrim(FAHold(I))
                                    WindProb(J).Prob64kt = Val(Mid(HoldName4, Len(HoldName4) - 2, 2))
                                End If

                                ' TotalProbLocsAdded counts each run of consecutive matches with
                                ' the same name once, and StateInfo keeps the basin of the last
                                ' matched location. Basin 9 is mapped to 1, or to 2 or 3 when
                                ' CurrentDataDir equals HurrEPacDataDir or HurrCPacDataDir.
                                If HoldName <> NewHoldName Then TotalProbLocsAdded = TotalProbLocsAdded + 1
                                StateInfo = WindProb(J).Basin
                                NewHoldName = HoldName
                                If StateInfo = 9 Then 'fix for conus data
                                    StateInfo = 1
                                    If CurrentDataDir = HurrEPacDataDir Then StateInfo = 2
                                    If CurrentDataDir = HurrCPacDataDir Then StateInfo = 3 'CPac code
                                End If
                            End If
                        Next
                        'hurricane force probabilities for the listed coastal locations
                        For J = 1 To 63
                            If InStr(FAHold(I), NWSLocations(J)) > 0 Then
                                If InStr(FAHold(I), " 64 ") > 0 Then
                                    HoldName4 = RTrim(FAHold(I))
                                    NWSHazardWindSpeed(J) = Val(Mid(HoldName4, Len(HoldName4) - 2, 2))
                                End If
                            End If
                        Next
                    End If
                Next
                'fill missing forecast positions from the previous position
                For I = 1 To 7
                    If LatitudeArray(I) = 0 Then LatitudeArray(I) = LatitudeArray(I - 1)
                    If LongitudeArray(I) = 0 Then LongitudeArray(I) = LongitudeArray(I - 1)
                Next
                ' Checks run in a fixed order and the first missing value is named in the message
                ' at ExitNHCDecode, e.g. There was an error InitLat in decoding.
                If HoldStormName = "" Then
                    AdvisoryNumNeeded = "StormName"
                    GoTo ExitNHCDecode
                ElseIf NumberTemp = "" Then
                    AdvisoryNumNeeded = "AdvyNumber"
                    GoTo ExitNHCDecode
                ElseIf AdvyName = "" Then
                    AdvisoryNumNeeded = "AdvyName"
                    GoTo ExitNHCDecode
                ElseIf StormMonth = 0 Then
                    AdvisoryNumNeeded = "AdvyMonth"
                    GoTo ExitNHCDecode
                ElseIf HoldMonth = 0 Then
                    AdvisoryNumNeeded = "AdvyMonthEDT"
                    GoTo ExitNHCDecode
                ElseIf TwoHrMonth = 0 Then
                    AdvisoryNumNeeded = "AdvyMonthCDT"
                    GoTo ExitNHCDecode
                ElseIf StormyDay = 0 Then 'Default date
                    AdvisoryNumNeeded = "AdvyDate"
                    GoTo ExitNHCDecode
                ElseIf TwoHrYRDate = 0 Then
                    AdvisoryNumNeeded = "AdvyDateCDT"
                    GoTo ExitNHCDecode
                ElseIf YRDate = 0 Then
                    AdvisoryNumNeeded = "AdvyDateEDT"
                    GoTo ExitNHCDecode
                ElseIf ForecastLat = 0 Then 'InitLat
                    AdvisoryNumNeeded = "InitLat"
                    GoTo ExitNHCDecode
                ElseIf ForecastLon = 0 Then 'InitLon
                    AdvisoryNumNeeded = "InitLon"
                    GoTo ExitNHCDecode
                Else 'check remaining
                    'need to check forecast fixes
                    For I = 1 To 7
                        If LatitudeArray(I) = 0 Then
                            ' Str puts a leading blank before a positive number, so the item reads
                            ' FcstLat 1 for the first forecast.
                            AdvisoryNumNeeded = "FcstLat" & Str(I)
                            GoTo ExitNHCDecode
                        ElseIf LongitudeArray(I) = 0 Then
                            AdvisoryNumNeeded = "FcstLon" & Str(I)
                            GoTo ExitNHCDecode
                        End If
                    Next

                    ' HighWindNumber covers both current and forecast wind lines, so this fails
                    ' only when none of them gave a positive speed.
                    If HighWindNumber = 0 Then
                        AdvisoryNumNeeded = "MaxWind"
                        GoTo ExitNHCDecode
                    End If

                    If MaxNE = 0 Then MaxNE = 5 : NEQFound = 1 'force no zeros out if possible
                    If MaxSE = 0 Then MaxSE = 5 : NEQFound = 1 'force no zeros out if possible
                    If MaxSW = 0 Then MaxSW = 5 : NEQFound = 1 'force no zeros out if possible
                    If MaxNW = 0 Then MaxNW = 5 : NEQFound = 1 'force no zeros out if possible
                    ' Fills radius gaps per quadrant, walking times 1 to 8 so a ratio found at an
                    ' earlier time is reused later. A missing 50 is estimated from 64 before a
                    ' missing 34 is estimated from 50, so a freshly estimated 50 can feed the 34.
                    ' Example: NE at time 1 has 34 = 150 and 50 = 75, so Adder is 2; at time 2 NE
                    ' has 34 = 0 and 50 = 60, so 34 becomes 120.
                    TempHolder = 0
                    For I = 1 To 8
                        For J = 1 To 4
                            If Radii50(J, I) > 0 And Radii34(J, I) > Radii50(J, I) Then Adder(J) = Radii34(J, I) / Radii50(J, I)
                            If Radii64(J, I) > 0 And Radii50(J, I) > Radii64(J, I) Then Adder2(J) = Radii50(J, I) / Radii64(J, I)
                            If Radii64(J, I) > 0 And Radii50(J, I) = 0 And Adder2(J) > 0 Then
                                Radii50(J, I) = Radii64(J, I) * Adder2(J)
                                TempHolder = TempHolder + 1
                            End If
                            If Radii50(J, I) > 0 And Radii34(J, I) = 0 And Adder(J) > 0 Then
                                Radii34(J, I) = Radii50(J, I) * Adder(J)
                                TempHolder = TempHolder + 1
                            End If
                            ' Radii are then forced to nest by doubling: 50 = 80 with 34 = 60 sets
                            ' 34 to 160, and a 64 radius larger than the 50 radius sets the 50
                            ' radius to twice the 64 value.
                            If Radii50(J, I) > Radii34(J, I) Then
                                Radii34(J, I) = Radii50(J, I) * 2
                            End If
                            If Radii64(J, I) > Radii50(J, I) Then
                                Radii50(J, I) = Radii64(J, I) * 2
                            End If
                        Next
                    Next

                    'encode advisory number, intensity, date and time
                    AdvisoryLine = "!"
                    AdvisoryLine = AdvisoryLine & Chr(Val(NumberTemp) + 32)
                    'storm intensity
                    Select Case StormIntensity
                        Case "Depression"
                            StormIndx = 1
                        Case "Trop.Storm"
                            StormIndx = 2
                        Case "Hurricane"
                            StormIndx = 3
                        ' An empty or unexpected intensity is encoded as 2, the same as a tropical
                        ' storm.
                        Case Else
                            StormIndx = 2

                    End Select
                    AdvisoryLine = AdvisoryLine & Chr(StormIndx + 32) 'storm intensity 1 = depression to 3 = hurricane
                    ' Month, day and hour are the issue-time values as read, before any hour
                    ' shift; hour 9 gives code 41.
                    AdvisoryLine = AdvisoryLine & Chr(StormMonth + 32)
                    AdvisoryLine = AdvisoryLine & Chr(StormyDay + 32)
                    AdvisoryLine = AdvisoryLine & Chr(AdvyHour + 32)

                    'central pressure
                    Select Case MinPressureNumber
                        ' Pressure is split into a hundreds band and a remainder: 985 gives 9 and
                        ' 85, 1002 gives 10 and 2. Below 800 neither is set, so the band keeps the
                        ' intensity index just written and the remainder stays 0.
                        Case 800 To 899
                            StormIndx = 8
                            PressureEntry = MinPressureNumber - 800
                        Case 900 To 999
                            StormIndx = 9
                            PressureEntry = MinPressureNumber - 900
                        Case Is >= 1000
                            StormIndx = 10
                            PressureEntry = MinPressureNumber - 1000
                    End Select
                    AdvisoryLine = AdvisoryLine & Chr(StormIndx + 32)
                    AdvisoryLine = AdvisoryLine & Chr(PressureEntry + 32)
                    ' Six 17-character groups bring the record to 110 characters: the wind for
                    ' slot I, a position as whole degrees plus hundredths, then twelve radii.
                    ' Group 1 uses the initial position, group I > 1 the forecast in
                    ' LatitudeArray(I - 1). Latitude 25.3 gives codes 57 and 62, because its
                    ' hundredths come out near 29.9999 in Single arithmetic and round to 30 on
                    ' conversion.
                    For I = 1 To 6
                        AdvisoryLine = AdvisoryLine & Chr(WindNumbers(I) + 32)
                        If I = 1 Then
                            AdvisoryLine = AdvisoryLine & Chr(Int(ForecastLat) + 32)
                            AdvisoryLine = AdvisoryLine & Chr(((ForecastLat - Int(ForecastLat)) * 100) + 32) 'put in initial location
                            AdvisoryLine = AdvisoryLine & Chr(Int(ForecastLon) + 32)
                            AdvisoryLine = AdvisoryLine & Chr(((ForecastLon - Int(ForecastLon)) * 100) + 32)

                        Else
                            AdvisoryLine = AdvisoryLine & Chr(Int(LatitudeArray(I - 1)) + 32)
                            AdvisoryLine = AdvisoryLine & Chr(((LatitudeArray(I - 1) - Int(LatitudeArray(I - 1))) * 100) + 32) 'put in forecast location
                            AdvisoryLine = AdvisoryLine & Chr(Int(LongitudeArray(I - 1)) + 32)
                            AdvisoryLine = AdvisoryLine & Chr(((LongitudeArray(I - 1) - Int(LongitudeArray(I - 1))) * 100) + 32)

                        End If


                        ' Radii are written in units of 5 by integer division, 64 KT then 50 KT
                        ' then 34 KT, each in NE, SE, SW, NW order: 150 gives 30, code 62, and 72
                        ' gives 14.
                        AdvisoryLine = AdvisoryLine & Chr(Radii64(1, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii64(2, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii64(3, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii64(4, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii50(1, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii50(2, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii50(3, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii50(4, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii34(1, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii34(2, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii34(3, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii34(4, I) \ 5 + 32)
                    Next
                    ' The 63-character hazard block fills positions 111 to 173. Without a
                    ' probabilities section it is Chr(133) followed by slots 2 to 62, all zero and
                    ' so blanks; with one it holds the 64 KT values of slots 1 to 62. Position 173
                    ' is ! for a matched special advisory and slot 63 otherwise.
                    If TotalProbFound = False Then
                        AdvisoryLine = AdvisoryLine & Chr(133)
                        For J = 2 To 62
                            AdvisoryLine = AdvisoryLine & Chr(NWSHazardWindSpeed(J) + 32)
                        Next
                        If FirstSpecialFound = True Then
                            AdvisoryLine = AdvisoryLine & "!"
                        Else
                            AdvisoryLine = AdvisoryLine & Chr(NWSHazardWindSpeed(63) + 32)
                        End If
                    Else
                        For J = 1 To 62
                            AdvisoryLine = AdvisoryLine & Chr(NWSHazardWindSpeed(J) + 32)
                        Next
                        If FirstSpecialFound = True Then
                            AdvisoryLine = AdvisoryLine & "!"
                        Else
                            AdvisoryLine = AdvisoryLine & Chr(NWSHazardWindSpeed(63) + 32)
                        End If
                    End If

                    'add blanks here to pad out header
                    For J = 1 To 33
                        AdvisoryLine = AdvisoryLine & " "
                    Next
                    For J = 1 To 11
                        AdvisoryLine = AdvisoryLine & " "
                    Next
                    'add the last forecast points here
                    For I = 7 To 8
                        AdvisoryLine = AdvisoryLine & Chr(WindNumbers(I) + 32)
                        If I = 1 Then
                            AdvisoryLine = AdvisoryLine & Chr(Int(ForecastLat) + 32)
                            AdvisoryLine = AdvisoryLine & Chr(((ForecastLat - Int(ForecastLat)) * 100) + 32)
                            AdvisoryLine = AdvisoryLine & Chr(Int(ForecastLon) + 32)
                            AdvisoryLine = AdvisoryLine & Chr(((ForecastLon - Int(ForecastLon)) * 100) + 32)
                        Else
                            AdvisoryLine = AdvisoryLine & Chr(Int(LatitudeArray(I - 1)) + 32)
                            AdvisoryLine = AdvisoryLine & Chr(((LatitudeArray(I - 1) - Int(LatitudeArray(I - 1))) * 100) + 32)
                            AdvisoryLine = AdvisoryLine & Chr(Int(LongitudeArray(I - 1)) + 32)
                            AdvisoryLine = AdvisoryLine & Chr(((LongitudeArray(I - 1) - Int(LongitudeArray(I - 1))) * 100) + 32)
                        End If

                        AdvisoryLine = AdvisoryLine & Chr(Radii64(1, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii64(2, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii64(3, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii64(4, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii50(1, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii50(2, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii50(3, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii50(4, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii34(1, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii34(2, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii34(3, I) \ 5 + 32)
                        AdvisoryLine = AdvisoryLine & Chr(Radii34(4, I) \ 5 + 32)

                    Next
                    'put in storm movement here
                    AdvisoryLine = AdvisoryLine & Chr(StormDirection \ 10 + 32)
                    AdvisoryLine = AdvisoryLine & Chr(StormSpeed + 32)
                    AdvisoryLine = AdvisoryLine & Chr(TotalProbLocsAdded + 32)
                    AdvisoryLine = AdvisoryLine & Chr(StateInfo + 32)

                    'state info

                    For I = 1 To TotalWindProbLocs
                        If WindProb(I).Basin <> 9 Then

                            If WindProb(I).Prob34Kt > 0 Or WindProb(I).Prob50kt > 0 Or WindProb(I).Prob64kt > 0 Then
                                If StateInfo = WindProb(I).Basin Then
                                    Select Case WindProb(I).Basin
                                        Case 1
                                            StateAdder = I
                                        Case 2
                                            StateAdder = I - NumWindProbsAtlanticBasin
                                        Case 3
                                            StateAdder = I - NumWindProbsEastPacBasin - NumWindProbsAtlanticBasin
                                    End Select
                                    If StateAdder < 0 Then StateAdder = 0

                                    'check probabilities for errors
                                    If WindProb(I).Prob34Kt < 0 Then WindProb(I).Prob34Kt = 0
                                    If WindProb(I).Prob50kt < 0 Then WindProb(I).Prob50kt = 0
                                    If WindProb(I).Prob64kt < 0 Then WindProb(I).Prob64kt = 0

                                    AdvisoryLine = AdvisoryLine & Chr(StateAdder + 32)
                                    AdvisoryLine = AdvisoryLine & Chr(WindProb(I).Prob34Kt + 32)
                                    AdvisoryLine = AdvisoryLine & Chr(WindProb(I).Prob50kt + 32)
                                    AdvisoryLine = AdvisoryLine & Chr(WindProb(I).Prob64kt + 32)
                                    ProbLocCount = ProbLocCount + 1
                                End If
                            End If

                        End If

                    Next

                    'output conus locations
                    For I = 1 To TotalWindProbLocs
                        ' Each basin 9 location is then written, matched or not, as a blank
                        ' followed by its three percentages in table order.
                        If WindProb(I).Basin = 9 Then
                            If WindProb(I).Prob34Kt < 0 Then WindProb(I).Prob34Kt = 0
                            If WindProb(I).Prob50kt < 0 Then WindProb(I).Prob50kt = 0
                            If WindProb(I).Prob64kt < 0 Then WindProb(I).Prob64kt = 0
                            AdvisoryLine = AdvisoryLine & " "
                            AdvisoryLine = AdvisoryLine & Chr(WindProb(I).Prob34Kt + 32)
                            AdvisoryLine = AdvisoryLine & Chr(WindProb(I).Prob50kt + 32)
                            AdvisoryLine = AdvisoryLine & Chr(WindProb(I).Prob64kt + 32)
                        End If
                    Next

                    HoldAdvNumLet = ""
                    HoldWindProbFile1 = ""
                    CurrentOutFAN = ""
                    HoldName2 = ""
                    DepressionNum = ""
                    HoldAdvNumLet = "." & Strings.Right("0" & LTrim(Str(Val(NumberTemp) * 10)), 3)
                    ' The archive name is the storm name's first letter, an underscore, the
                    ' four-character year string and .STM, so CHARLEY files under C_ plus the
                    ' year.
                    CurrentOutFAN = Strings.Left(LTrim(HoldStormName), 1) & "_" & YearString & ".STM"
                    HoldWindProbFile1 = Strings.Left(LTrim(HoldStormName), 1) & "_" & YearString & HoldAdvNumLet
                    ' A depression named by a spelled-out number, with or without -E or -C, is
                    ' filed as Z plus that two-digit number instead, e.g. SEVEN-E gives Z07 plus
                    ' the year and .stm. Any other depression name keeps the letter-based name.
                    Select Case StormIntensity
                        Case "Depression"
                            HoldName2 = UCase(HoldStormName)
                            Select Case HoldName2
                                Case "ONE"
                                    DepressionNum = "01"
                                Case "TWO"
                                    DepressionNum = "02"
                                Case "THREE"
                                    DepressionNum = "03"
                                Case "FOUR"
                                    DepressionNum = "04"
                                Case "FIVE"
                                    DepressionNum = "05"
                                Case "SIX"
                                    DepressionNum = "06"
                                Case "SEVEN"
                                    DepressionNum = "07"
                                Case "EIGHT"
                                    DepressionNum = "08"
                                Case "NINE"
                                    DepressionNum = "09"
                                Case "TEN"
                                    DepressionNum = "10"
                                Case "ELEVEN"
                                    DepressionNum = "11"
                                Case "TWELVE"
                                    DepressionNum = "12"
                                Case "THIRTEEN"
                                    DepressionNum = "13"
                                Case "FOURTEEN"
                                    DepressionNum = "14"
                                Case "FIFTEEN"
                                    DepressionNum = "15"
                                Case "SIXTEEN"
                                    DepressionNum = "16"
                                Case "SEVENTEEN"
                                    DepressionNum = "17"
                                Case "EIGHTEEN"
                                    DepressionNum = "18"
                                Case "NINETEEN"
                                    DepressionNum = "19"
                                Case "TWENTY"
                                    DepressionNum = "20"
                                Case "TWENTY-ONE"
                                    DepressionNum = "21"
                                Case "TWENTY-TWO"
                                    DepressionNum = "22"
                                Case "TWENTY-THREE"
                                    DepressionNum = "23"
                                Case "TWENTY-FOUR"
                                    DepressionNum = "24"
                                Case "TWENTY-FIVE"
                                    DepressionNum = "25"
                                Case "TWENTY-SIX"
                                    DepressionNum = "26"
                                Case "TWENTY-SEVEN"
                                    DepressionNum = "27"
                                Case "TWENTY-EIGHT"
                                    DepressionNum = "28"
                                Case "TWENTY-NINE"
                                    DepressionNum = "29"
                                Case "THIRTY"
                                    DepressionNum = "30"

                                Case "ONE-E"
                                    DepressionNum = "01"
                                Case "TWO-E"
                                    DepressionNum = "02"
                                Case "THREE-E"
                                    DepressionNum = "03"
                                Case "FOUR-E"
                                    DepressionNum = "04"
                                Case "FIVE-E"
                                    DepressionNum = "05"
                                Case "SIX-E"
                                    DepressionNum = "06"
                                Case "SEVEN-E"
                                    DepressionNum = "07"
                                Case "EIGHT-E"
                                    DepressionNum = "08"
                                Case "NINE-E"
                                    DepressionNum = "09"
                                Case "TEN-E"
                                    DepressionNum = "10"
                                Case "ELEVEN-E"
                                    DepressionNum = "11"
                                Case "TWELVE-E"
                                    DepressionNum = "12"
                                Case "THIRTEEN-E"
                                    DepressionNum = "13"
                                Case "FOURTEEN-E"
                                    DepressionNum = "14"
                                Case "FIFTEEN-E"
                                    DepressionNum = "15"
                                Case "SIXTEEN-E"
                                    DepressionNum = "16"
                                Case "SEVENTEEN-E"
                                    DepressionNum = "17"
                                Case "EIGHTEEN-E"
                                    DepressionNum = "18"
                                Case "NINETEEN-E"
                                    DepressionNum = "19"
                                Case "TWENTY-E"
                                    DepressionNum = "20"
                                Case "TWENTY-ONE-E"
                                    DepressionNum = "21"
                                Case "TWENTY-TWO-E"
                                    DepressionNum = "22"
                                Case "TWENTY-THREE-E"
                                    DepressionNum = "23"
                                Case "TWENTY-FOUR-E"
                                    DepressionNum = "24"
                                Case "TWENTY-FIVE-E"
                                    DepressionNum = "25"
                                Case "TWENTY-SIX-E"
                                    DepressionNum = "26"
                                Case "TWENTY-SEVEN-E"
                                    DepressionNum = "27"
                                Case "TWENTY-EIGHT-E"
                                    DepressionNum = "28"
                                Case "TWENTY-NINE-E"
                                    DepressionNum = "29"
                                Case "THIRTY-E"
                                    DepressionNum = "30"

                                Case "ONE-C"
                                    DepressionNum = "01"
                                Case "TWO-C"
                                    DepressionNum = "02"
                                Case "THREE-C"
                                    DepressionNum = "03"
                                Case "FOUR-C"
                                    DepressionNum = "04"
                                Case "FIVE-C"
                                    DepressionNum = "05"
                                Case "SIX-C"
                                    DepressionNum = "06"
                                Case "SEVEN-C"
                                    DepressionNum = "07"
                                Case "EIGHT-C"
                                    DepressionNum = "08"
                                Case "NINE-C"
                                    DepressionNum = "09"
                                Case "TEN-C"
                                    DepressionNum = "10"
                                Case "ELEVEN-C"
                                    DepressionNum = "11"
                                Case "TWELVE-C"
                                    DepressionNum = "12"
                                Case "THIRTEEN-C"
                                    DepressionNum = "13"
                                Case "FOURTEEN-C"
                                    DepressionNum = "14"
                                Case "FIFTEEN-C"
                                    DepressionNum = "15"
                                Case "SIXTEEN-C"
                                    DepressionNum = "16"
                                Case "SEVENTEEN-C"
                                    DepressionNum = "17"
                                Case "EIGHTEEN-C"
                                    DepressionNum = "18"
                                Case "NINETEEN-C"
                                    DepressionNum = "19"
                                Case "TWENTY-C"
                                    DepressionNum = "20"
                                Case "TWENTY-ONE-C"
                                    DepressionNum = "21"
                                Case "TWENTY-TWO-C"
                                    DepressionNum = "22"
                                Case "TWENTY-THREE-C"
                                    DepressionNum = "23"
                                Case "TWENTY-FOUR-C"
                                    DepressionNum = "24"
                                Case "TWENTY-FIVE-C"
                                    DepressionNum = "25"
                                Case "TWENTY-SIX-C"
                                    DepressionNum = "26"
                                Case "TWENTY-SEVEN-C"
                                    DepressionNum = "27"
                                Case "TWENTY-EIGHT-C"
                                    DepressionNum = "28"
                                Case "TWENTY-NINE-C"
                                    DepressionNum = "29"
                                Case "THIRTY-C"
                                    DepressionNum = "30"
                                Case Else
                                    GoTo ExitNHCOut1
                            End Select

                            CurrentOutFAN = "Z" & DepressionNum & "_" & YearString & ".stm"
                            HoldWindProbFile1 = "Z" & DepressionNum & "_" & YearString & HoldAdvNumLet

                    End Select
ExitNHCOut1:
                    DALMELIAFile = CurrentOutFAN

                    ' When the probabilities advisory number, compared by value, differs from the
                    ' advisory's, the user may stop or continue without them. Continuing rewrites
                    ' positions 111 to 173 as Chr(133) followed by blanks, the same hazard block
                    ' as when no probabilities were found.
                    If TotalProbFound = True Then
                        If Val(ProbFileAdvyNum) <> Val(NumberTemp) Then

                            ErrMsg = "Advisory is # " & NumberTemp & " and Probabilities are for Advisory # " & ProbFileAdvyNum & "...."
                            ErrMsg = ErrMsg & "Continue without the official probabilities..?"
                            MsgBoxAnswer = MsgBox(ErrMsg, MsgBoxStyle.YesNo)
                            If MsgBoxAnswer = MsgBoxResult.No Then Exit Sub
                            Mid(AdvisoryLine, 111, 1) = Chr(133)
                            For J = 2 To 63
                                Mid(AdvisoryLine, 110 + J, 1) = " "
                            Next
                            ProbsDropped = True
                        End If
                    End If
                    'dump everything in a file here

                    DALMELIABinFile = CurrentOutFAN
                    StormNameBasin = ""
                    StormNameBasinPath = ""
                    FullFileMessage = ""

                    ' GetFileBasin receives the initial position and supplies the basin name,
                    ' folder and number used next: the folder is prefixed to the archive name and
                    ' the number becomes DefaultBasin.
                    GetFileBasin(ForecastLat, ForecastLon, StormNameBasin, StormNameBasinPath, BasinNumber)

                    '1-3 basins
                    CurrentOutFAN = StormNameBasinPath & "\" & CurrentOutFAN
                    ErrMsg = "Decoded as " & StormNameBasin & " Basin storm file...if basin NOT correct then DON'T CONTINUE!!" & vbCr
                    ErrMsg = ErrMsg & "File " & CurrentOutFAN & " for " & HoldStormName & " Advisory # " & NumberTemp & vbCr
                    ErrMsg = ErrMsg & " will be written to disk."
                    If TotalProbFound = False Then
                        FullFileMessage = "WITHOUT Probabilities..."
                    Else
                        FullFileMessage = ""
                    End If
                    ErrMsg = ErrMsg & FullFileMessage & "....Continue? "
                    ' Answering No leaves the archive untouched; Yes sets DefaultBasin and calls
                    ' SetBasinDataPath before the file is opened.
                    MsgBoxAnswer = MsgBox(ErrMsg, MsgBoxStyle.YesNo)
                    If MsgBoxAnswer = MsgBoxResult.No Then Exit Sub
                    DefaultBasin = BasinNumber
                    Call SetBasinDataPath(DefaultBasin)

                    CheckOutFile = ""
                    ProbYRDate = ""
                    OutFileString = ""
                    OutFileData = ""
                    ' A new archive gets one header line: the storm name padded or cut to 12
                    ' characters.
                    CheckOutFile = Dir(CurrentOutFAN, vbNormal)
                    If CheckOutFile <> "" Then

                    Else
                        FileOpen(1, CurrentOutFAN, OpenMode.Append)
                        ProbYRDate = Strings.Left(HoldStormName & "             ", 12)
                        PrintLine(1, ProbYRDate)
                        FileClose(1)
                    End If

                    ' Rebuilds the archive in memory, keeping the header line apart and comparing
                    ' each existing record with the new one on its first two characters. A record
                    ' with the same key is replaced by the new one and later duplicates are
                    ' dropped, the new record goes before the first record with a larger number
                    ' code, blank lines are discarded and the rest is kept. With codes at value +
                    ' 32, code order is advisory order: 12, code 44, sorts before 13, code 45.
                    OutFileMax = 0
                    FoundProb = False
                    FileOpen(1, CurrentOutFAN, OpenMode.Input)
                    OutFileString = LineInput(1)
                    Do Until EOF(1)
                        OutFileData = LineInput(1)
                        If Mid(OutFileData, 1, 1) = Mid(AdvisoryLine, 1, 1) Then
                            If Mid(OutFileData, 2, 1) = Mid(AdvisoryLine, 2, 1) Then
                                If FoundProb = False Then
                                    OutFileMax = OutFileMax + 1
                                    OutFile(OutFileMax) = AdvisoryLine
                                    FoundProb = True
                                End If
                                GoTo ExitOutFileDecode
                            End If
                        End If
                        If Mid(OutFileData, 1, 1) = Mid(AdvisoryLine, 1, 1) Then
                            If Mid(OutFileData, 2, 1) > Mid(AdvisoryLine, 2, 1) Then
                                If FoundProb = False Then
                                    OutFileMax = OutFileMax + 1
                                    OutFile(OutFileMax) = AdvisoryLine
                                    OutFileMax = OutFileMax + 1
                                    OutFile(OutFileMax) = OutFileData
                                    FoundProb = True
                                    GoTo ExitOutFileDecode
                                End If
                            End If
                        End If
                        If Trim(OutFileData) = "" Then GoTo ExitOutFileDecode
                        OutFileMax = OutFileMax + 1
                        OutFile(OutFileMax) = OutFileData
ExitOutFileDecode:
                    Loop
                    FileClose(1)

                    ' OpenMode.Output truncates the file, so the header and all kept records are
                    ' written back in full.
                    FileOpen(1, CurrentOutFAN, OpenMode.Output)
                    PrintLine(1, OutFileString)
                    For I = 1 To OutFileMax
                        PrintLine(1, OutFile(I))
                    Next
                    FileClose(1)
                    ' When no existing record matched or followed the new one, it is appended at
                    ' the end: all but its last character with Print, and the last with PrintLine,
                    ' which ends the line.
                    If FoundProb = False Then
                        'lastly output probability in last string here
                        FileOpen(1, CurrentOutFAN, OpenMode.Append)
                        For I = 1 To Len(AdvisoryLine) - 1
                            Print(1, Mid(AdvisoryLine, I, 1))
                        Next
                        PrintLine(1, Mid(AdvisoryLine, Len(AdvisoryLine)))
                        FileClose(1)
                    End If
                    ErrMsg = "The file " & FileStringFromPath(CurrentOutFAN, "\") & "was saved in the Archive/ Exercises folder"
                    MsgBox(ErrMsg)
                    ' The form closes before GetAdvisoryData loads the saved archive, and
                    ' DecodeBtn_Click still refreshes the tree view once NHCDecode returns.
                    Me.Close()
                    Call GetAdvisoryData(CurrentOutFAN)
                    PreviousAdvyRecord = 0
                End If
            End If
            ' Normal end; the lines after ExitNHCDecode run only when a check above jumps there.
            Exit Sub

ExitNHCDecode:
            ErrMsg = "There was an error " & AdvisoryNumNeeded & " in decoding"
            MsgBox(ErrMsg)
        Catch ex As Exception
            ' Any exception lands here; FileClose with no argument closes whichever files were
            ' still open before the generic message is shown.
            FileClose()
            ErrMsg = "There was an undetermined error in decoding"
            MsgBox(ErrMsg)
        End Try

    End Sub

End Class
