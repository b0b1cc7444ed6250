' Checks a web server for newer storm-tracking data and downloads only the files that have
' changed, then refreshes the form's trees, map and status bar. GetStatusFilesIfNeeded reads two
' manifests of tagged, comma-separated records from the application data folder. The previous
' manifest, oldfilesizes.txt, fills the Old* values and arrays. The current one, filesizes.txt, is
' compared entry by entry against them and against files on disk to set per-item "needed" flags.
' Form-level flags such as DownloadFilesNeeded, ForceDownloadOfAllItems, ActiveStatusFileNeeded
' and PastYearsArchiveFileNeeded are both read and set along the way. The download phase then acts
' on those flags. IsFileInsideFolder keeps every manifest-supplied file name inside its target
' folder before anything is written.
Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Runs in four phases, and their order matters. First it reads the old manifest, then the new
    ''' manifest, which sets the decision flags. Next comes the download phase, which only reads
    ''' those flags, and last the UI refresh. Counters NumberOfFiles and TotalBytes build up across
    ''' the decision and download phases and drive the final status text.
    ''' </summary>
    Public Sub GetStatusFilesIfNeeded()

        ' The timer's current state is remembered and the timer is stopped, so a tick cannot start
        ' another update while this one runs. The last statement restores the remembered state.
        Dim StartTimer As Boolean = MainTimer.Enabled
        MainTimer.Enabled = False

        ' These hold sizes and names from the previous manifest. An entry missing from that file
        ' leaves size 0 and name " ", so any non-zero new size or different name counts as a
        ' change.
        Dim OldETISSize, OldFloodSize, OldOutlookSize, OldQPFSize, OldDiscussionSize, OldRiverSize, OldTideSize As Integer
        Dim OldActivePlotDate As Integer
        Dim ETISSize, FloodSize, OutlookSize, QPFSize, DiscussionSize, RiverSize, TideSize As Integer
        Dim ActivePlotDate As Integer
        Dim EntrySize As Integer
        Dim DataReceived As Boolean
        Dim StormRefreshed As Boolean
        Dim DownloadedExerciseStorm As Boolean
        Dim ReDoMapLayer As Boolean
        Dim UnzipError As Boolean
        Dim ArchiveUnzipError As Boolean
        Dim TempSettingMenuValues As Boolean
        Dim WebConfigCount As Short
        Dim OldConfigCount As Short

        Dim ActiveStatusZipPath As String = Folders.HurrevacAppDataDirectory & "\GISStatus.zip"
        ' Old and new names both start as a single space. An item absent from both manifests
        ' therefore compares equal and is not flagged by a name change.
        Dim EntryName As String = " "
        Dim OldActivePlotName As String = " "
        Dim ActivePlotName As String = " "
        Dim OldOutlookName As String = " "
        Dim OutlookName As String = " "
        Dim OutlookPath As String = ""
        Dim OutlookAdvyPath As String = ""
        Dim OldQPFName As String = " "
        Dim QPFName As String = " "
        Dim QPFPath As String = ""
        Dim QPFAdvyPath As String = ""
        Dim OldDiscussionName As String = " "
        Dim DiscussionName As String = " "
        Dim DiscussionPath As String = ""
        Dim DiscussionAdvyPath As String = ""
        Dim OldETISName As String = " "
        Dim ETISName As String = " "
        Dim ETISPath As String = ""
        Dim ETISAdvyPath As String = ""
        Dim OldFloodName As String = " "
        Dim FloodName As String = " "
        Dim FloodPath As String = ""
        Dim FloodAdvyPath As String = ""
        Dim OldRiverName As String = " "
        Dim RiverName As String = " "
        Dim RiverGagePath As String = ""
        Dim RiverGageAdvyPath As String = ""
        Dim OldTideName As String = " "
        Dim TideName As String = " "
        Dim TideGagePath As String = ""
        Dim TideGageAdvyPath As String = ""

        ' The per-year and per-storm arrays are used from index 1 to 20 and slot 0 is left empty.
        ' Slot i of the year arrays pairs with ArchivesYears(i), and slot n of the storm arrays
        ' pairs with the nth Storm record of the new manifest.
        Dim ArchivesFiles(20) As String
        Dim ArchivesZips(20) As String
        Dim ArchiveSizes(20) As Integer
        Dim ArchiveNames(20) As String
        Dim OldArchiveNames(20) As String
        Dim ArchiveFilesNeeded(20) As Boolean
        Dim ArchivesListed(20) As Boolean
        Dim StormTrackFile(20) As String
        Dim StormTextFile(20) As String
        Dim StatusFilePath(20) As String
        Dim STMFileSizes(20) As Integer
        Dim TextFileSizes(20) As Integer
        Dim StatusFileSizes(20) As Integer
        Dim OldStormLine(20) As String
        Dim OldSTMDate(20) As String
        Dim OldTextDate(20) As String
        Dim OldStatusDate(20) As String
        Dim STMFilesNeeded(20) As Boolean
        Dim TextFilesNeeded(20) As Boolean
        Dim StatusFilesNeeded(20) As Boolean
        Dim STCount As Short = 0
        Dim OldSTCount As Short = 0
        Dim StormBasinPath(20) As String
        Dim ExerciseBasinPath(20) As String
        Dim StormRegion(20) As String
        Dim TextFileDir(20) As String
        Dim TextRegion(20) As String
        Dim StatusFileDir(20) As String
        Dim StatusRegion(20) As String
        Dim STMHolder As String = ""
        Dim TextHolder As String = ""
        Dim StatusHolder As String = ""
        Dim STStart As Short = 0
        Dim STFinish As Short = 0
        Dim TotalBytes As Long = 0
        Dim NumberOfFiles As Short = 0
        Dim EntryDate As String = " "
        Dim StormLine As String = ""
        Dim StormTitle As String = ""
        Dim ADate As String = ""
        Dim STMFileName As String = ""
        Dim STMFileSize As Integer = 0
        Dim STMDate As String = ""
        Dim TextFileName As String = ""
        Dim TextFileSize As Integer = 0
        Dim TextDate As String = ""
        Dim StatusFileName As String = ""
        Dim StatusFileSize As Integer = 0
        Dim StatusDate As String = ""
        Dim PathAndFile As String = ""
        ' These stay Nothing for slots with nothing received. The refresh loop near the end tests
        ' Trim(LCase(...)) <> "", which is False for Nothing in VB.
        Dim ActiveStormsDownloaded(20) As String
        Dim TextFilesDownloaded(20) As String
        Dim StatusFilesDownloaded(20) As String
        ' Config arrays run from 1 to WebConfigCount or OldConfigCount, in the order the
        ' ConfigFile records appear in each manifest.
        Dim ConfigFilesNeeded(40) As Boolean
        Dim WebConfigNames(40) As String
        Dim OldConfigNames(40) As String
        Dim WebConfigDates(40) As String
        Dim OldConfigDates(40) As String
        Dim ConfigFullPath As String = String.Empty
        Dim ExerciseStormString As String = String.Empty
        Dim StormRegionName As String = String.Empty

        Dim FileStr As String = ""
        Dim FileLine As String = ""
        Dim ArchivesYears(20) As String
        Dim ArchiveCount As Short = 0
        Dim i As Short = 0
        Dim j As Short = 0
        Dim TextStr As String
        Dim WarningString As String
        Dim NewDateString As String
        Dim FilesizesFileName As String
        Dim Oldfilesizes As String
        Dim FolderName As String
        Dim BackupFolderName As String

        ' Clears the red marker that the missing-manifest path below sets, so a later successful
        ' run shows no stale failure colour.
        toolStripMapRefresh.BackColor = Color.Transparent

        'Test for update to ExternalLinks File
        Dim XmlUpdateNeeded As Boolean = IsWebFileNewer(PrimaryWebSiteURL & "/Configs/ExternalLinks.xml", Folders.HurrevacAppDataDirectory & "\ExternalLinks.xml")
        ' The links file is fetched only when the web copy is newer. LoadLinks is then rerun so
        ' the form uses the new contents at once.
        If XmlUpdateNeeded = True Then
            GetLatestFileVersion(PrimaryWebSiteURL & "/Configs/ExternalLinks.xml", Folders.HurrevacAppDataDirectory & "\ExternalLinks.xml")
            LoadLinks()
        End If

        ' Builds the year table, with slot 1 the current year and each later slot one year
        ' earlier. With Year(Now) = Y, slot 1 is Y, slot 2 is Y-1 and slot 20 is Y-19. Str puts a
        ' leading space before positive numbers, and LTrim removes it before the year goes into
        ' file names.
        i = 1
        Do
            ArchivesYears(i) = LTrim(Str(Year(Now) - i + 1))
            ArchivesFiles(i) = Folders.HurrevacAppDataDirectory & "\archive" & ArchivesYears(i) & ".txt"
            ArchivesZips(i) = Folders.HurrevacAppDataDirectory & "\Archive" & ArchivesYears(i) & ".zip"
            i = i + 1
        Loop Until i > 20

        ' filesizes.txt must already be in the application data folder when this runs, because the
        ' code only reads it. oldfilesizes.txt is the baseline it is compared against.
        FilesizesFileName = Folders.HurrevacAppDataDirectory & "\filesizes.txt"
        Oldfilesizes = Folders.HurrevacAppDataDirectory & "\oldfilesizes.txt"

        FolderName = Folders.HurrevacAppDataDirectory
        BackupFolderName = Folders.HurrevacAppDataDirectory & "\AdvyText\"

        'Read the OLD filesizes
        Try
            ' Legacy VB file I/O on file number 1. Input reads one comma-delimited field per call,
            ' so each record's fields must be read in exactly the order written. If the file is
            ' missing or unreadable, the Catch leaves every Old value at its default, which makes
            ' everything look new.
            FileOpen(1, Oldfilesizes, OpenMode.Input)

            Do Until EOF(1)
                Input(1, FileLine)
                ' Each record starts with a tag field followed by a fixed number of fields for
                ' that tag. A field that matches no Case is consumed as a tag and ignored, and the
                ' loop carries on from the next field.
                Select Case FileLine
                    Case "Archive"
                        Input(1, ADate)
                        Input(1, EntrySize)
                        Input(1, EntryName)
                        j = 1
                        Do
                            ' Characters 8 to 11 of the archive date are taken as the year. For a
                            ' date laid out as a two-digit day, dash, three-letter month, dash,
                            ' then a four-digit year, those are exactly the year digits.
                            NewDateString = Mid(ADate, 8, 4)
                            ' Only the archive name is kept from the old manifest. The later
                            ' archive decision compares names, not sizes.
                            If NewDateString = LTrim(ArchivesYears(j)) Then OldArchiveNames(j) = EntryName
                            j = j + 1
                        Loop Until j > 20
                    Case "Outlook"
                        Input(1, EntryDate)
                        Input(1, OldOutlookSize)
                        Input(1, OldOutlookName)
                    Case "QPF"
                        Input(1, EntryDate)
                        Input(1, OldQPFSize)
                        Input(1, OldQPFName)
                    Case "RainDiscuss"
                        Input(1, EntryDate)
                        Input(1, OldDiscussionSize)
                        Input(1, OldDiscussionName)
                    Case "ETIS"
                        Input(1, EntryDate)
                        Input(1, OldETISSize)
                        Input(1, OldETISName)
                    Case "Flood"
                        Input(1, EntryDate)
                        Input(1, OldFloodSize)
                        Input(1, OldFloodName)
                    Case "RiverGage"
                        Input(1, EntryDate)
                        Input(1, OldRiverSize)
                        Input(1, OldRiverName)
                    Case "TideGage"
                        Input(1, EntryDate)
                        Input(1, OldTideSize)
                        Input(1, OldTideName)
                    Case "Storm"
                        ' Storm records are numbered in arrival order. StormLine is the key the
                        ' new manifest uses to find a storm's previous track, text and status
                        ' dates.
                        OldSTCount = OldSTCount + 1
                        If OldSTCount <= 20 Then
                            Input(1, OldStormLine(OldSTCount))
                            Input(1, StormTitle)
                            Input(1, STMFileName)
                            Input(1, STMFileSize)
                            Input(1, OldSTMDate(OldSTCount))
                            Input(1, TextFileName)
                            Input(1, TextFileSize)
                            Input(1, OldTextDate(OldSTCount))
                            Input(1, StatusFileName)
                            Input(1, StatusFileSize)
                            Input(1, OldStatusDate(OldSTCount))
                        End If
                    Case "ActivePlot"
                        Input(1, EntryDate)
                        Input(1, OldActivePlotDate)
                        Input(1, OldActivePlotName)
                    Case "ConfigFile"
                        ' Config entries keep only name and date. The config download step later
                        ' matches on name and compares dates.
                        OldConfigCount = OldConfigCount + 1
                        Input(1, OldConfigNames(OldConfigCount))
                        Input(1, OldConfigDates(OldConfigCount))
                End Select
            Loop
            ' FileClose with no argument closes every file opened with FileOpen, so the Catch path
            ' cannot leave file number 1 open.
            FileClose()
        Catch ex As Exception
            FileClose()
        End Try


        Try

            'Read the NEW filesizes 

            FileOpen(1, FilesizesFileName, OpenMode.Input)  ' Open file.
            ' The first raw line is read to spot an HTML error page saved in place of the
            ' manifest. For the line "<title>404 Not Found</title>", STStart is 1 and STFinish is
            ' 21. Mid(FileLine, 8, 13) then gives "404 Not Found" for the log and error text.
            FileLine = LineInput(1) ' Read line into variable.
            ' UCase makes the tag search case-insensitive here, so "<title>" and "<TITLE>" both
            ' match.
            STStart = InStr(UCase(FileLine), "<TITLE>")
            STFinish = InStr(UCase(FileLine), "</TITLE>")
            If STStart > 0 And STFinish > 0 Then  'within File404 the title is 404 file not found
                If STFinish - STStart + 7 > 0 Then
                    ErrorString = " " & Format(Now, "hh:mm:ss tt") & " Error " & Mid(FileLine, STStart + 7, STFinish - STStart - 7)
                    ' A 401 is reported as a local permissions problem, with a log entry and a
                    ' blocking message box. A 404 gets only a message box. In either case the
                    ' method exits before any manifest fields are parsed.
                    If InStr(FileLine, "401") > 0 Then
                        ErrorString = ErrorString & " (local rights/permissions issue)"
                        LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & ErrorString)
                        MsgBox("There was an error when trying to reach the website" & vbCrLf & "it is most likely a local permissions or rights issue on your PC." & vbCrLf & "Check   http://files.stormupdates.example/filesizes.txt   in your browser" & vbCrLf & "if a file is displayed..give this program same permissions and" & vbCrLf & "rights as your browser.. (your IT person should be consulted first).")
                    End If
                    If InStr(FileLine, "404") > 0 Then MsgBox("File filesizes.txt not found or downloadable")
                End If
                FileClose()
                Exit Sub
            End If
            ' The file is reopened because LineInput has already used up the first line. Parsing
            ' must start again from the first field.
            FileClose()
            FileOpen(1, FilesizesFileName, OpenMode.Input)

            Do Until EOF(1) ' Loop until end of file.
                Input(1, FileLine)
                ' Same tag-then-fields layout as the old manifest, but here each record also sets
                ' download flags and paths.
                Select Case FileLine
                    Case "Archive"
                        Input(1, ADate)
                        Input(1, EntrySize)
                        Input(1, EntryName)
                        j = 1
                        Do
                            ' A year matching a table slot marks it listed and records its size
                            ' and name. Years outside the 20-slot window match nothing and are
                            ' ignored.
                            NewDateString = Mid(ADate, 8, 4)
                            If NewDateString = LTrim(ArchivesYears(j)) Then
                                ArchiveCount = ArchiveCount + 1
                                ArchiveSizes(j) = EntrySize
                                ArchiveNames(j) = EntryName
                                ArchivesListed(j) = True
                            End If
                            j = j + 1
                        Loop Until j > 20
                    ' Eleven fields per storm: the key line, a title, then name, size and date for
                    ' each of the track, text and status files.
                    Case "Storm"
                        Input(1, StormLine)
                        Input(1, StormTitle)
                        Input(1, STMFileName)
                        Input(1, STMFileSize)
                        Input(1, STMDate)
                        Input(1, TextFileName)
                        Input(1, TextFileSize)
                        Input(1, TextDate)
                        Input(1, StatusFileName)
                        Input(1, StatusFileSize)
                        Input(1, StatusDate)

                        ' The new storm's slot number is also the index into StormStats, which is
                        ' used when a default selection is applied below.
                        STCount = STCount + 1
                        STMFileSizes(STCount) = STMFileSize
                        TextFileSizes(STCount) = TextFileSize
                        StatusFileSizes(STCount) = StatusFileSize
                        ' Select Case True runs the first case whose test is True, so the first
                        ' basin code found in StormLine picks the track folder, URL region and
                        ' region name. StormRegionName is one variable shared by all records, so
                        ' it holds the value from the last storm that matched a code.
                        Select Case True
                            Case InStr(UCase(StormLine), "ATL") > 0
                                StormBasinPath(STCount) = Folders.STMFileDirectoryATL
                                ExerciseBasinPath(STCount) = Folders.ExerciseSTMFileDirectoryATL
                                StormRegion(STCount) = "Atlantic/"
                                StormRegionName = "Atlantic"
                            Case InStr(UCase(StormLine), "EPC") > 0
                                StormBasinPath(STCount) = Folders.STMFileDirectoryEPC
                                ExerciseBasinPath(STCount) = Folders.ExerciseSTMFileDirectoryEPC
                                StormRegion(STCount) = "EastPac/"
                                StormRegionName = "East Pacific"
                            Case InStr(UCase(StormLine), "CPC") > 0
                                StormBasinPath(STCount) = Folders.STMFileDirectoryCPC
                                ExerciseBasinPath(STCount) = Folders.ExerciseSTMFileDirectoryCPC
                                StormRegion(STCount) = "CentPac/"
                                StormRegionName = "Central Pacific"
                            Case InStr(UCase(StormLine), "WPC") > 0
                                StormBasinPath(STCount) = Folders.STMFileDirectoryWPC
                                ExerciseBasinPath(STCount) = Folders.ExerciseSTMFileDirectoryWPC
                                StormRegion(STCount) = "WestPac/"
                                StormRegionName = "West Pacific"
                            Case InStr(UCase(StormLine), "SPC") > 0
                                StormBasinPath(STCount) = Folders.STMFileDirectorySPC
                                ExerciseBasinPath(STCount) = Folders.ExerciseSTMFileDirectorySPC
                                StormRegion(STCount) = "SouthPac/"
                                StormRegionName = "South Pacific"
                        End Select

                        STMHolder = STMFileName
                        StormTrackFile(STCount) = StormBasinPath(STCount) & "\" & STMHolder
                        ' A case-insensitive "X" as the file name's second character sends the
                        ' track file to the basin's exercise folder instead of the live one.
                        If UCase(Mid(STMHolder, 2, 1)) = "X" Then StormTrackFile(STCount) = ExerciseBasinPath(STCount) & "\" & STMHolder

                        'test to see if file Exists 
                        If System.IO.File.Exists(StormTrackFile(STCount)) = True Then
                            ' file may Exist but Is it Current
                            For i = 1 To OldSTCount
                                If StormLine = OldStormLine(i) Then
                                    If STMDate <> OldSTMDate(i) Then
                                        ' now check if the datestring is blank
                                        If Trim(STMDate) <> "" Then STMFilesNeeded(STCount) = True
                                    Else
                                        STMFilesNeeded(STCount) = False
                                    End If
                                    Exit For
                                End If
                            Next i
                        Else
                            ' A track file missing on disk is always needed. Its StormStats slot
                            ' is also preselected according to the user's default for that basin,
                            ' so new storms follow the setup settings.
                            STMFilesNeeded(STCount) = True
                            Select Case StormRegionName
                                Case "Atlantic"
                                    StormStats(STCount).StormSelected = CurrentSetupSettings.DefaultAtlantic
                                Case "Central Pacific"
                                    StormStats(STCount).StormSelected = CurrentSetupSettings.DefaultCentralPacific
                                Case "East Pacific"
                                    StormStats(STCount).StormSelected = CurrentSetupSettings.DefaultEastPacific
                                Case "South Pacific"
                                    StormStats(STCount).StormSelected = CurrentSetupSettings.DefaultSouthPacific
                                Case "West Pacific"
                                    StormStats(STCount).StormSelected = CurrentSetupSettings.DefaultWestPacific
                            End Select
                        End If

                        If ForceDownloadOfAllItems = True Then STMFilesNeeded(STCount) = True
                        ' The folder check runs after the force flag and can override it. A name
                        ' that resolves outside the target folder, for example one with a
                        ' parent-folder step, is never downloaded.
                        If Not IsFileInsideFolder(If(UCase(Mid(STMHolder, 2, 1)) = "X", ExerciseBasinPath(STCount), StormBasinPath(STCount)), STMHolder) Then STMFilesNeeded(STCount) = False

                        If STMFilesNeeded(STCount) = True Then
                            ' Exercise tracks set DownloadedExerciseStorm, which suppresses the
                            ' live-storm refresh near the end and triggers the exercise alert.
                            If UCase(Mid(STMHolder, 2, 1)) = "X" Then 'its an exercise storm
                                ' set the filepath to the exercise folder location
                                StormTrackFile(STCount) = ExerciseBasinPath(STCount) & "\" & STMHolder
                                DownloadedExerciseStorm = True
                                ' The alert text is built only when the text file name has ".mar",
                                ' or failing that ".pub", after at least one character. That is
                                ' why STStart must be greater than 1.
                                STStart = InStr(LCase(TextFileName), ".mar")
                                If STStart = 0 Then STStart = InStr(LCase(TextFileName), ".pub")
                                If STStart > 1 Then ExerciseStormString = StormRegionName & " storm " & StormTitle
                            End If
                        End If

                        'Now do the same for the TXT file 
                        If InStr(UCase(StormLine), "ATL") > 0 Then
                            TextFileDir(STCount) = Folders.TextFileDirectoryATL & "\" & ThisYearString
                            TextRegion(STCount) = "Atlantic/" & ThisYearString & "/"
                        End If
                        If InStr(UCase(StormLine), "EPC") > 0 Then
                            TextFileDir(STCount) = Folders.TextFileDirectoryEPC & "\" & ThisYearString
                            TextRegion(STCount) = "EastPac/" & ThisYearString & "/"
                        End If
                        If InStr(UCase(StormLine), "CPC") > 0 Then
                            TextFileDir(STCount) = Folders.TextFileDirectoryCPC & "\" & ThisYearString
                            TextRegion(STCount) = "CentPac/" & ThisYearString & "/"
                        End If
                        If InStr(UCase(StormLine), "WPC") > 0 Then
                            TextFileDir(STCount) = Folders.TextFileDirectoryWPC & "\" & ThisYearString
                            TextRegion(STCount) = "WestPac/" & ThisYearString & "/"
                        End If
                        If InStr(UCase(StormLine), "SPC") > 0 Then
                            TextFileDir(STCount) = Folders.TextFileDirectorySPC & "\" & ThisYearString
                            TextRegion(STCount) = "SouthPac/" & ThisYearString & "/"
                        End If

                        TextHolder = TextFileName
                        StormTextFile(STCount) = TextFileDir(STCount) & "\" & TextHolder

                        ' Unlike track files, a text file that is not already on disk is left not
                        ' needed. Only existing text files are refreshed, and only when their
                        ' manifest date changed to a non-blank value.
                        If System.IO.File.Exists(StormTextFile(STCount)) = True Then
                            For i = 1 To OldSTCount
                                If StormLine = OldStormLine(i) Then
                                    If TextDate <> OldTextDate(i) Then
                                        ' now check if the datestring is blank
                                        If Trim(TextDate) <> "" Then TextFilesNeeded(STCount) = True
                                    Else
                                        TextFilesNeeded(STCount) = False
                                    End If
                                    Exit For
                                End If
                            Next i
                        Else
                            TextFilesNeeded(STCount) = False
                        End If

                        ' Forcing makes the text file needed even if it is missing locally. The
                        ' folder check that follows still has the final say.
                        If ForceDownloadOfAllItems = True Then TextFilesNeeded(STCount) = True
                        If Not IsFileInsideFolder(TextFileDir(STCount), TextHolder) Then TextFilesNeeded(STCount) = False

                        ' Status files share the basin text directory and year subfolder with the
                        ' text files. Only the file name differs.
                        If InStr(UCase(StormLine), "ATL") > 0 Then
                            StatusFileDir(STCount) = Folders.TextFileDirectoryATL & "\" & ThisYearString
                            StatusRegion(STCount) = "Atlantic/" & ThisYearString & "/"
                        End If
                        If InStr(UCase(StormLine), "EPC") > 0 Then
                            StatusFileDir(STCount) = Folders.TextFileDirectoryEPC & "\" & ThisYearString
                            StatusRegion(STCount) = "EastPac/" & ThisYearString & "/"
                        End If
                        If InStr(UCase(StormLine), "CPC") > 0 Then
                            StatusFileDir(STCount) = Folders.TextFileDirectoryCPC & "\" & ThisYearString
                            StatusRegion(STCount) = "CentPac/" & ThisYearString & "/"
                        End If
                        If InStr(UCase(StormLine), "WPC") > 0 Then
                            StatusFileDir(STCount) = Folders.TextFileDirectoryWPC & "\" & ThisYearString
                            StatusRegion(STCount) = "WestPac/" & ThisYearString & "/"
                        End If
                        If InStr(UCase(StormLine), "SPC") > 0 Then
                            StatusFileDir(STCount) = Folders.TextFileDirectorySPC & "\" & ThisYearString
                            StatusRegion(STCount) = "SouthPac/" & ThisYearString & "/"
                        End If

                        StatusHolder = StatusFileName
                        StatusFilePath(STCount) = StatusFileDir(STCount) & "\" & StatusHolder
                        ' A blank status file name means the storm has no status file. The force
                        ' flag and folder check sit inside the Else, so a blank name is never
                        ' downloaded.
                        If Trim(StatusHolder) = "" Then
                            StatusFilesNeeded(STCount) = False
                        Else
                            ' Same rule as the track file: an existing file is re-fetched only on
                            ' a changed, non-blank date for the matching StormLine, and a missing
                            ' file is needed.
                            If System.IO.File.Exists(StatusFilePath(STCount)) = True Then
                                ' file may Exist but Is it Current
                                For i = 1 To OldSTCount
                                    If StormLine = OldStormLine(i) Then
                                        If StatusDate <> OldStatusDate(i) Then
                                            ' now check if the datestring is blank
                                            If Trim(StatusDate) <> "" Then StatusFilesNeeded(STCount) = True
                                        Else
                                            StatusFilesNeeded(STCount) = False
                                        End If
                                        Exit For
                                    End If
                                Next i
                            Else
                                If Trim(StatusHolder) = "" Then
                                    StatusFilesNeeded(STCount) = False
                                Else
                                    StatusFilesNeeded(STCount) = True
                                End If
                            End If
                            If ForceDownloadOfAllItems = True Then StatusFilesNeeded(STCount) = True
                            If Not IsFileInsideFolder(StatusFileDir(STCount), StatusHolder) Then StatusFilesNeeded(STCount) = False
                        End If

                    ' In this record the middle field is used as the active plot's date value, not
                    ' as a size. A change in either that value or the name marks the active plot
                    ' for download.
                    Case "ActivePlot"
                        Input(1, EntryDate)
                        Input(1, EntrySize)
                        Input(1, EntryName)
                        ActivePlotDate = EntrySize
                        ActivePlotName = EntryName

                        If ActivePlotDate <> OldActivePlotDate Then
                            DownloadFilesNeeded.ActivePlot = True
                        Else
                            If ActivePlotName <> OldActivePlotName Then
                                DownloadFilesNeeded.ActivePlot = True
                            Else
                                DownloadFilesNeeded.ActivePlot = False
                            End If
                        End If
                        ' Forcing also sets ActiveStatusFileNeeded, the second condition the
                        ' active status download requires.
                        If ForceDownloadOfAllItems = True Then
                            DownloadFilesNeeded.ActivePlot = True
                            ActiveStatusFileNeeded = True
                        End If

                    ' Outlook is flagged when its size or its name differs from the old manifest.
                    ' The path and URL folder are stored here for the download phase.
                    Case "Outlook"
                        Input(1, EntryDate)
                        Input(1, EntrySize)
                        Input(1, EntryName)
                        OutlookSize = EntrySize
                        OutlookName = EntryName
                        OutlookPath = Folders.TextFileDirectory
                        OutlookAdvyPath = "AdvyText/"
                        If OutlookSize <> OldOutlookSize Then
                            DownloadFilesNeeded.Outlook = True
                        Else
                            If OutlookName <> OldOutlookName Then
                                DownloadFilesNeeded.Outlook = True
                            Else
                                DownloadFilesNeeded.Outlook = False
                            End If
                        End If

                        If ForceDownloadOfAllItems = True Then DownloadFilesNeeded.Outlook = True

                    ' QPF uses the same size-or-name test and the rain folder shared with the rain
                    ' discussion.
                    Case "QPF"
                        Input(1, EntryDate)
                        Input(1, EntrySize)
                        Input(1, EntryName)
                        QPFSize = EntrySize
                        QPFName = EntryName
                        QPFPath = Folders.RainDirectory
                        QPFAdvyPath = "Rain/"
                        If QPFSize <> OldQPFSize Then
                            DownloadFilesNeeded.QPF = True
                        Else
                            If QPFName <> OldQPFName Then
                                DownloadFilesNeeded.QPF = True
                            Else
                                DownloadFilesNeeded.QPF = False
                            End If
                        End If

                    Case "RainDiscuss"
                        Input(1, EntryDate)
                        Input(1, EntrySize)
                        Input(1, EntryName)
                        DiscussionSize = EntrySize
                        DiscussionName = EntryName
                        DiscussionPath = Folders.RainDirectory
                        DiscussionAdvyPath = "Rain/"
                        If DiscussionSize <> OldDiscussionSize Then
                            DownloadFilesNeeded.RainDiscuss = True
                        Else
                            If DiscussionName <> OldDiscussionName Then
                                DownloadFilesNeeded.RainDiscuss = True
                            Else
                                DownloadFilesNeeded.RainDiscuss = False
                            End If
                        End If

                        If ForceDownloadOfAllItems = True Then DownloadFilesNeeded.RainDiscuss = True

                    Case "ETIS"
                        Input(1, EntryDate)
                        Input(1, EntrySize)
                        Input(1, EntryName)
                        ETISSize = EntrySize
                        ETISName = EntryName
                        ETISPath = Folders.ETISDirectory
                        ETISAdvyPath = "ETIS/"
                        If ETISSize <> OldETISSize Then
                            DownloadFilesNeeded.ETIS = True
                        Else
                            If ETISName <> OldETISName Then
                                DownloadFilesNeeded.ETIS = True
                            Else
                                DownloadFilesNeeded.ETIS = False
                            End If
                        End If

                    ' Flood uses the same size-or-name change test as Outlook, with its own
                    ' folder.
                    Case "Flood"
                        Input(1, EntryDate)
                        Input(1, EntrySize)
                        Input(1, EntryName)
                        FloodSize = EntrySize
                        FloodName = EntryName
                        FloodPath = Folders.FloodDirectory
                        FloodAdvyPath = "Flood/"
                        If FloodSize <> OldFloodSize Then
                            DownloadFilesNeeded.Flood = True
                        Else
                            If FloodName <> OldFloodName Then
                                DownloadFilesNeeded.Flood = True
                            Else
                                DownloadFilesNeeded.Flood = False
                            End If
                        End If

                        If ForceDownloadOfAllItems = True Then DownloadFilesNeeded.Flood = True

                    ' River and tide gauge files are downloaded only when all items are forced.
                    ' The size is still recorded so a forced download adds it to TotalBytes.
                    Case "RiverGage"
                        Input(1, EntryDate)
                        Input(1, EntrySize)
                        Input(1, EntryName)
                        RiverSize = EntrySize
                        RiverName = EntryName
                        RiverGagePath = Folders.RiversDirectory
                        RiverGageAdvyPath = "Rivers/"
                        If ForceDownloadOfAllItems = True Then
                            DownloadFilesNeeded.RiverGage = True
                        Else
                            DownloadFilesNeeded.RiverGage = False
                        End If

                    Case "TideGage"
                        Input(1, EntryDate)
                        Input(1, EntrySize)
                        Input(1, EntryName)
                        TideSize = EntrySize
                        TideName = EntryName
                        TideGagePath = Folders.TidesDirectory
                        TideGageAdvyPath = "Tides/"
                        If ForceDownloadOfAllItems = True Then
                            DownloadFilesNeeded.TideGage = True
                        Else
                            DownloadFilesNeeded.TideGage = False
                        End If

                    ' Config entries are only collected here. Whether each one is needed is
                    ' decided against the old list during the download phase.
                    Case "ConfigFile"
                        'see if a newer version is applicable
                        WebConfigCount = WebConfigCount + 1
                        Input(1, WebConfigNames(WebConfigCount))
                        Input(1, WebConfigDates(WebConfigCount))
                    ' Compares the dotted latest version to the running assembly one part at a
                    ' time, stopping at the first part that differs. If the running version is
                    ' M.m.b, then "M.(m+1).0" alerts, "M.m.(b+1)" alerts and "M.(m-1).9" does not.
                    ' A non-numeric part ends the comparison with no alert. The flag is only ever
                    ' set True here.
                    Case "Version#"
                        Input(1, LatestVersionString)

                        Dim NewVersionString As String() = LatestVersionString.Split(New Char() {"."c})
                        If NewVersionString.Length > 0 Then
                            If IsNumeric(NewVersionString(0)) Then
                                Select Case True
                                    Case CInt(NewVersionString(0)) > My.Application.Info.Version.Major
                                        AlertForLaterVersion = True
                                    Case CInt(NewVersionString(0)) = My.Application.Info.Version.Major
                                        If NewVersionString.Length > 1 Then
                                            If IsNumeric(NewVersionString(1)) Then
                                                Select Case True
                                                    Case CInt(NewVersionString(1)) > My.Application.Info.Version.Minor
                                                        AlertForLaterVersion = True
                                                    Case CInt(NewVersionString(1)) = My.Application.Info.Version.Minor
                                                        If NewVersionString.Length > 2 Then
                                                            If IsNumeric(NewVersionString(2)) Then
                                                                If CInt(NewVersionString(2)) > My.Application.Info.Version.Build Then AlertForLaterVersion = True
                                                            End If
                                                        End If
                                                    Case CInt(NewVersionString(1)) < My.Application.Info.Version.Minor
                                                End Select
                                            End If
                                        End If
                                    Case CInt(NewVersionString(0)) < My.Application.Info.Version.Major
                                End Select
                            End If
                        End If
                End Select
            Loop
            FileClose(1)

            ' Decides archive downloads for listed years only. A year with no local archive text
            ' file (Dir returns "") is needed, and so is one whose name changed from the old
            ' manifest. Its bytes and file count are added now, at decision time, not after a
            ' download.
            i = 1
            Do
                If ArchivesListed(i) = True Then
                    FileLine = Dir(ArchivesFiles(i))
                    If FileLine <> "" Then
                        If OldArchiveNames(i) <> ArchiveNames(i) Then
                            ArchiveFilesNeeded(i) = True
                            'get the addition to the archive files total
                            TotalBytes = TotalBytes + ArchiveSizes(i)
                            NumberOfFiles = NumberOfFiles + 1
                        Else
                            ArchiveFilesNeeded(i) = False
                        End If
                    Else
                        ArchiveFilesNeeded(i) = True
                        'get the addition to the archive files total
                        TotalBytes = TotalBytes + ArchiveSizes(i)
                        NumberOfFiles = NumberOfFiles + 1
                    End If
                End If
                i = i + 1
            Loop Until i > 20

            ' Forcing marks only the current-year slot, and also sets PastYearsArchiveFileNeeded.
            ' The download loop needs both that flag and the slot's flag.
            If ForceDownloadOfAllItems = True Then
                ArchiveFilesNeeded(1) = True
                PastYearsArchiveFileNeeded = True
            End If

        Catch
            FileClose()

            'test for existence of filesizes file
            If System.IO.File.Exists(FilesizesFileName) = False Then
                lblStatusBar.Text = "Unable to download updates"
                toolStripMapRefresh.BackColor = Color.Red
                MsgBox("An error occurred while attempting to update Hurrevac files.  " & _
                       "Please ensure that your computer can access files from the stormupdates.example web site.", _
                       MsgBoxStyle.OkOnly, "Error Updating Hurrevac Data")
                Exit Sub
            End If
            FileOpen(1, FilesizesFileName, OpenMode.Input)  ' Open file.
            Do Until EOF(1) ' Loop until end of file.
                FileLine = LineInput(1) ' Read line into variable.
                ' Unlike the first check, this search is case-sensitive, so only an upper-case
                ' "<TITLE>" tag is recognised here.
                STStart = InStr(FileLine, "<TITLE>")
                STFinish = InStr(FileLine, "</TITLE>")
                If STStart > 0 And STFinish > 0 Then  'within File404 the title is 404 file not found
                    If STFinish - STStart + 7 > 0 Then
                        ErrorString = " " & Format(Now, "hh:mm:ss tt") & " Error " & Mid(FileLine, STStart + 7, STFinish - STStart - 7)
                        If InStr(FileLine, "401") > 0 Then
                            ErrorString = ErrorString & " (username or password)"
                            LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & ErrorString)
                            TimedAlert("There was an error with either UserName or Password" & vbCrLf & _
                                       "if you are registered..check those items in Setup")
                        End If
                        If InStr(FileLine, "404") > 0 Then TimedAlert("File filesizes.txt not found or downloadable")
                    End If
                    FileClose()
                    Exit Sub
                End If
            Loop
            Exit Sub
        End Try

        'download the actively monitored storm if there is a newer version
        Try
            ' The active status zip needs both a changed active plot and ActiveStatusFileNeeded.
            ' It is saved as GISStatus.zip in the application data folder and unzipped there only
            ' when HttpError is empty after the check call.
            If DownloadFilesNeeded.ActivePlot And ActiveStatusFileNeeded Then
                TextStr = PrimaryWebSiteURL & "/ActiveStatus.zip"
                FileStr = FileStringFromPath(TextStr, "/")
                LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Retrieving " & FileStr)
                DownloadFile(TextStr, ActiveStatusZipPath)
                CheckDownloadedFileForHTTP(ActiveStatusZipPath)
                LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Downloaded  " & FileStr)
                If HttpError = "" Then
                    If InStr(FileStr, ".zip") <> 0 Then 'it may be a zip file
                        UnzipThisFile(ActiveStatusZipPath, FolderName, UnzipError)

                        ' A failed unzip raises a timed alert, because the code treats this file
                        ' as critical. A success only adds a log entry.
                        If UnzipError = True Then
                            WarningString = " Unzip " & FileStr & " failed" & vbCrLf & " this is a critical file..download again"
                            TimedAlert(WarningString)
                        Else
                            LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Unzipped " & FileStr)
                        End If
                    End If
                End If
                ' UnzipError stays False when nothing was unzipped because of an HTTP error, so
                ' the active tree is still marked for refresh in that case.
                If UnzipError = False Then ActivesTreeViewRefreshNeeded = True
            End If

            '-------- OUTLOOK ------------------
            If DownloadFilesNeeded.Outlook = True Then
                FileStr = "OUTLOOK.txt"
                PathAndFile = OutlookPath & "\" & FileStr
                TextStr = PrimaryWebSiteURL & "/" & OutlookAdvyPath & FileStr
                GetWebFile(TextStr, PathAndFile, DataReceived)
                If DataReceived = True Then
                    NumberOfFiles = NumberOfFiles + 1
                    TotalBytes = TotalBytes + OutlookSize
                End If
            End If

            '---------------QPF-------------------
            If DownloadFilesNeeded.QPF = True Then
                FileStr = "LATEST.qpf"
                PathAndFile = QPFPath & "\" & FileStr
                TextStr = PrimaryWebSiteURL & "/" & QPFAdvyPath & FileStr
                GetWebFile(TextStr, PathAndFile, DataReceived)
                If DataReceived = True Then
                    NumberOfFiles = NumberOfFiles + 1
                    TotalBytes = TotalBytes + QPFSize
                End If
            End If

            '------- RAIN DISCUSSION-----------
            If DownloadFilesNeeded.RainDiscuss = True Then
                FileStr = "qpfdisc.txt"
                PathAndFile = DiscussionPath & "\" & FileStr
                TextStr = PrimaryWebSiteURL & "/" & DiscussionAdvyPath & FileStr
                GetWebFile(TextStr, PathAndFile, DataReceived)
                If DataReceived = True Then
                    NumberOfFiles = NumberOfFiles + 1
                    TotalBytes = TotalBytes + DiscussionSize
                End If
            End If
            ' The outlook text is reloaded whenever either the outlook or the rain discussion was
            ' flagged, whether or not data actually arrived.
            If DownloadFilesNeeded.Outlook Or DownloadFilesNeeded.RainDiscuss Then LoadTropicalOutlookText()

            '---------------- FLOOD-----------
            If DownloadFilesNeeded.Flood = True Then
                FileStr = "LATEST.rfo"
                PathAndFile = FloodPath & "\" & FileStr
                TextStr = PrimaryWebSiteURL & "/" & FloodAdvyPath & FileStr
                GetWebFile(TextStr, PathAndFile, DataReceived)
                If DataReceived = True Then
                    NumberOfFiles = NumberOfFiles + 1
                    TotalBytes = TotalBytes + FloodSize
                End If
            End If

            '---------------RIVERS------------
            If DownloadFilesNeeded.RiverGage = True Then
                ' River and tide files use fixed upper-case names on the site and are saved
                ' locally under lower-case names.
                TextStr = PrimaryWebSiteURL & "/Rivers/LATEST.riv"
                PathAndFile = Folders.RiversDirectory & "\latest.riv"
                GetWebFile(TextStr, PathAndFile, DataReceived)
                If DataReceived = True Then
                    NumberOfFiles = NumberOfFiles + 1
                    TotalBytes = TotalBytes + RiverSize
                End If
            End If

            '------------- TIDES-----------
            If DownloadFilesNeeded.TideGage = True Then
                TextStr = PrimaryWebSiteURL & "/Tides/LATEST.tid"
                PathAndFile = Folders.TidesDirectory & "\latest.tid"
                GetWebFile(TextStr, PathAndFile, DataReceived)
                If DataReceived = True Then
                    NumberOfFiles = NumberOfFiles + 1
                    TotalBytes = TotalBytes + TideSize
                End If
            End If

            '------------- get the actual Archive files ---------
            i = 1
            Do
                ' An archive is downloaded only when its year slot is needed and past-year
                ' archives are wanted. The zip is unzipped into the application data folder, and
                ' the archive tree is marked for refresh even if the download or unzip failed.
                If ArchiveFilesNeeded(i) And PastYearsArchiveFileNeeded Then

                    FileStr = FileStringFromPath(ArchivesZips(i), "\")
                    TextStr = PrimaryWebSiteURL & "/ArchiveTracks/" & FileStr
                    LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Retrieving " & FileStr)
                    DownloadFile(TextStr, ArchivesZips(i))
                    CheckDownloadedFileForHTTP(ArchivesZips(i))
                    LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Downloaded " & FileStr)

                    If HttpError = "" Then
                        If InStr(FileStr, ".zip") <> 0 Then
                            UnzipThisFile(ArchivesZips(i), FolderName, ArchiveUnzipError)
                            If ArchiveUnzipError = False Then
                                LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Unzipped " & FileStr)
                            Else
                                lblStatusBar.Text = " " & Format(Now, "hh:mm:ss tt") & " Unzip failed for " & FileStr
                                LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Unzip failed for " & FileStr)
                            End If
                        End If
                    End If
                    ArchivesTreeViewRefreshNeeded = True
                End If

                i = i + 1
            Loop Until i > 20

            ' now go get the Configfiles
            Dim CheckStr As String = ""
            Dim ConfigFolder As String = String.Empty
            ' A config file counts as changed only when its name is in the old list with a
            ' different date. Names absent from the old list, or unchanged ones, go to the Else,
            ' which downloads them only if no copy exists in the application data folder.
            For i = 1 To WebConfigCount
                ConfigFilesNeeded(i) = False
                For j = 1 To OldConfigCount
                    If WebConfigNames(i) = OldConfigNames(j) Then
                        ConfigFilesNeeded(i) = WebConfigDates(i) <> OldConfigDates(j)
                        Exit For
                    End If
                Next j
                If ConfigFilesNeeded(i) = True Then
                    FileStr = WebConfigNames(i)
                    TextStr = PrimaryWebSiteURL & "/Configs/" & FileStr
                    ConfigFolder = Folders.HurrevacAppDataDirectory
                    ' Names containing ".rvr" go to the rivers folder and ".hgt" to the tides
                    ' folder. Every other config file lands in the application data folder, and
                    ' the containment check guards each destination.
                    If InStr(LCase(ConfigFolder & "\" & FileStr), ".rvr") > 0 Then ConfigFolder = Folders.RiversDirectory
                    If InStr(LCase(ConfigFolder & "\" & FileStr), ".hgt") > 0 Then ConfigFolder = Folders.TidesDirectory
                    ConfigFullPath = ConfigFolder & "\" & FileStr
                    If IsFileInsideFolder(ConfigFolder, FileStr) Then
                        LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Retrieving " & FileStr)
                        DownloadFile(TextStr, ConfigFullPath)
                        CheckDownloadedFileForHTTP(ConfigFullPath)
                        LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Downloaded " & FileStr)
                        ' A new plugins.cfg resets the plugin setup and then checks for plugin
                        ' updates, in that order.
                        If FileStr.Contains("plugins.cfg") Then
                            DefaultSetup_PlugIns()
                            CheckForPluginUpdates()
                        End If
                    End If
                Else
                    FileStr = WebConfigNames(i)
                    ConfigFullPath = Folders.HurrevacAppDataDirectory & "\" & FileStr
                    CheckStr = Dir(ConfigFullPath)
                    If CheckStr = "" Then
                        TextStr = PrimaryWebSiteURL & "/Configs/" & FileStr
                        ConfigFolder = Folders.HurrevacAppDataDirectory
                        If InStr(LCase(ConfigFolder & "\" & FileStr), ".rvr") > 0 Then ConfigFolder = Folders.RiversDirectory
                        If InStr(LCase(ConfigFolder & "\" & FileStr), ".hgt") > 0 Then ConfigFolder = Folders.TidesDirectory
                        ConfigFullPath = ConfigFolder & "\" & FileStr
                        If IsFileInsideFolder(ConfigFolder, FileStr) Then
                            LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Retrieving " & FileStr)
                            DownloadFile(TextStr, ConfigFullPath)
                            CheckDownloadedFileForHTTP(ConfigFullPath)
                            LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Downloaded " & FileStr)
                            If FileStr.Contains("plugins.cfg") Then
                                DefaultSetup_PlugIns()
                                CheckForPluginUpdates()
                            End If
                        End If
                    End If
                End If
            Next i

            '--------------- get all the needed storm files NOW
            For i = 1 To STCount
                ' if the stormtrack file is new or different
                If STMFilesNeeded(i) = True Then
                    ' The track URL is built from the storm's region folder plus the local file
                    ' name. The tree and map-layer refresh are flagged once the file was needed,
                    ' even if no data came back.
                    FileStr = FileStringFromPath(StormTrackFile(i), "\")
                    TextStr = PrimaryWebSiteURL & "/STMFiles/" & StormRegion(i) & FileStr
                    GetWebFile(TextStr, StormTrackFile(i), DataReceived)
                    If DataReceived = True Then
                        NumberOfFiles = NumberOfFiles + 1
                        TotalBytes = TotalBytes + STMFileSizes(i)
                        ActiveStormsDownloaded(i) = StormTrackFile(i)
                    End If

                    ActivesTreeViewRefreshNeeded = True
                    ReDoMapLayer = True
                End If

                ' Text and status files share the AdvyText site folder and the region-plus-year
                ' path. Each successful download is recorded per slot, though only track files
                ' feed the later storm refresh.
                If TextFilesNeeded(i) = True Then
                    FileStr = FileStringFromPath(StormTextFile(i), "\")
                    TextStr = PrimaryWebSiteURL & "/AdvyText/" & TextRegion(i) & FileStr
                    GetWebFile(TextStr, StormTextFile(i), DataReceived)
                    If DataReceived = True Then
                        NumberOfFiles = NumberOfFiles + 1
                        TotalBytes = TotalBytes + TextFileSizes(i)
                        TextFilesDownloaded(i) = StormTextFile(i)
                    End If
                End If

                If StatusFilesNeeded(i) = True Then
                    FileStr = FileStringFromPath(StatusFilePath(i), "\")
                    TextStr = PrimaryWebSiteURL & "/AdvyText/" & StatusRegion(i) & FileStr
                    GetWebFile(TextStr, StatusFilePath(i), DataReceived)
                    If DataReceived = True Then
                        NumberOfFiles = NumberOfFiles + 1
                        TotalBytes = TotalBytes + StatusFileSizes(i)
                        StatusFilesDownloaded(i) = StatusFilePath(i)
                    End If
                End If
            Next i

        Catch ex As Exception
            ' One exception stops every remaining download in this block. FileStr still holds the
            ' name of the last item started, which is the one reported.
            WarningString = "There was an error downloading the file " & FileStr & vbCr & Err.Description
            TimedAlert(WarningString)
        End Try

        ' NumberOfFiles includes archive years counted at decision time. The "up to date" message
        ' appears only when nothing at all was counted.
        If NumberOfFiles = 0 Then
            lblStatusBar.Text = Format(Now, "hh:mm:ss tt") & " All data is up to date"
        Else
            lblStatusBar.Text = Format(Now, "hh:mm:ss tt") & " Downloaded " & NumberOfFiles.ToString("##,##0") & " file(s)"
            Me.Refresh()
            ' The "###,000" format pads to at least three digits with grouping, so 45 bytes shows
            ' as "045" and 1234 as "1,234".
            LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Downloaded " & TotalBytes.ToString("###,000") & " bytes in " & Str(NumberOfFiles) & " files")
            NewFilesBlinkerOn = True
            PlaySystemSound("finished")
        End If

        ' When any track was fetched, the first non-empty downloaded slot whose refresh succeeds
        ' updates the storm on screen, and the loop stops there. The whole step is skipped when an
        ' exercise storm came in. SettingMenuValues is saved and restored around the call so the
        ' refresh cannot leave it changed.
        If ReDoMapLayer Then
            ActivesTreeViewRefreshNeeded = True
            ArchivesTreeViewRefreshNeeded = True

            i = 1
            Do
                If Trim(LCase(ActiveStormsDownloaded(i))) <> "" And Not DownloadedExerciseStorm Then
                    lblStatusBar.Text = "New Storm Plot data has been downloaded"
                    NewFilesBlinkerIsRed = True
                    NewFilesBlinkerOn = True
                    TempSettingMenuValues = SettingMenuValues
                    Call RefreshCurrentlyViewedStorm(ActiveStormsDownloaded(i), StormRefreshed)
                    SettingMenuValues = TempSettingMenuValues
                    If StormRefreshed = True Then Exit Do
                End If

                i = i + 1
            Loop Until i > 20
        End If

        ' The flag is cleared before alerting. ExerciseStormString may be empty when the text file
        ' name lacked the expected extension, and the alert is still shown.
        If DownloadedExerciseStorm = True Then
            DownloadedExerciseStorm = False
            WarningString = "Exercise Storm File for "
            WarningString = WarningString & ExerciseStormString
            WarningString = WarningString & " has been received." & CRLF(1) & "You may select and display it in Archives | Exercise"
            TimedAlert(WarningString)
        End If
        ' Only one of the two version buttons is visible at a time, chosen by whether any manifest
        ' version part was found to be higher.
        If AlertForLaterVersion = True Then
            VersionToolStripButton.Visible = True
            VersionOKToolStripButton.Visible = False
        Else
            VersionToolStripButton.Visible = False
            VersionOKToolStripButton.Visible = True
        End If
        ' The tree views are rebuilt only after something active changed. Map history is reset to
        ' just the current extent first, so earlier views are dropped.
        If ActivesTreeViewRefreshNeeded = True Then
            MapHistory.ClearHistory()
            MapHistory.AddMapState(StormMap.CurrentExtent)
            Call InitializeTreeViews(False)
        End If
        ' The map is finalized on every path that reaches this point, whether or not anything was
        ' downloaded.
        FinalizeMap(False)
        MainTimer.Enabled = StartTimer
    End Sub

    ''' <summary>
    ''' Normalizes both the folder and the folder-plus-name with Path.GetFullPath, so "." and ".."
    ''' steps are resolved before comparing. For folder "C:\A", the name "x.txt" gives "C:\A\x.txt"
    ''' and returns True, while "..\x.txt" gives "C:\x.txt" and returns False. Any exception from an
    ''' invalid path also returns False.
    ''' </summary>
    Private Shared Function IsFileInsideFolder(ByVal folderPath As String, ByVal fileName As String) As Boolean
        Try
            Dim basePath As String = System.IO.Path.GetFullPath(folderPath & "\")
            Dim fullPath As String = System.IO.Path.GetFullPath(folderPath & "\" & fileName)
            ' The full path must be strictly longer than the base as well as starting with it,
            ' ignoring case. An empty name resolves to the folder itself and is rejected, and a
            ' sibling folder such as "C:\AB" fails because the base ends with a backslash.
            Return fullPath.Length > basePath.Length AndAlso fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function

End Class
