' Handles five jobs on the shared A_PublicSubs state: rereading the storm status and sending
' alerts for new advisories, pinning the storm info box to the last map click, opening a web page
' in a new tab, recording the newest wind probability file, and refreshing or removing storms.
' LoadStatusFile snapshots each storm's basin, name and advisory count before
' GetStatusFromFilesizesFile runs, then compares that snapshot with the stats after the call. Most
' paths end in FinalizeMap(False) so the map is redrawn from the updated globals. The archive
' removal rewrites archive9999.txt through a temporary .bak copy and then rebuilds the archive
' tree from it.
Imports System.IO
Imports Syncfusion.Windows.Forms.Tools
Imports System.Drawing.Printing
Imports System.Threading.Thread


Partial Public Class Ellaza
    Inherits HurrevacBaseForm

#Region "Private Form Variables"

#End Region
#Region "Form Events Section"
    ''' <summary>
    ''' Must be called in FRMSTARTUPSCREEN_Viewchanged
    ''' </summary>
    ''' <remarks></remarks>

    Private Sub LoadStatusFile()

        Dim FilNum As Integer
        Dim ErrFileName As String
        Dim InRetryLoops As Boolean
        Dim RetryFileName As String
        Dim origTimerEnabled As Boolean
        Dim previousStormAdvisories As String()
        Dim currentStormAdvisories As String()
        Dim previousStormname As String
        Dim currentStormname As String
        Dim i As Short
        Dim stname As String
        Dim adnum As String
        Dim adv As String
        Dim stbasin As String
        Dim IMMessage As String = ""
        Dim IMSenderaddress As String
        Dim j As Short = 0
        Dim algy As String = ""
        ErrFileName = ""
        Dim advisorycounter As Integer = Nothing
        Dim localErrCount As Integer = Nothing
        InRetryLoops = False
        ' The saved state is restored on both exits, the normal end and the second failure, so
        ' refresh resumes only if it was running on entry.
        origTimerEnabled = MainTimer.Enabled

        'Turn refresh off
        MainTimer.Enabled = False

        A_PublicSubs.NumberActiveATLStorms = 0
        A_PublicSubs.NumberActiveEPCStorms = 0
        A_PublicSubs.NumberActiveCPCStorms = 0
        A_PublicSubs.NumberActiveWPCStorms = 0
        A_PublicSubs.NumberActiveSPCStorms = 0

        ' Slots 1–20 are used and index 0 stays empty. Each key joins basin, storm name and
        ' advisory count, so basin "ATL", name "ALPHA" and 5 advisories give "ATLALPHA5".
        ReDim previousStormAdvisories(20)
        ReDim currentStormAdvisories(20)
        currentStormname = ""

        ' This snapshot is taken before GetStatusFromFilesizesFile runs, so it reflects the
        ' StormStats held before that call.
        Dim previousNumberOfActiveStorms As Short
        previousNumberOfActiveStorms = A_PublicSubs.NumberActiveStorms
        For advisorycounter = 1 To previousNumberOfActiveStorms
            stbasin = A_PublicSubs.StormStats(advisorycounter).Basin
            stname = A_PublicSubs.StormStats(advisorycounter).StormName
            adnum = CStr(A_PublicSubs.StormStats(advisorycounter).NumberOfAdvisories)
            previousStormAdvisories(advisorycounter) = stbasin & stname & adnum
        Next advisorycounter

        ' ErrFileName is both the name shown in the error alert and the source of the backup copy
        ' below.
        ErrFileName = A_PublicSubs.Folders.HurrevacAppDataDirectory & "\GISStatus.txt"

        GetStatusFromFilesizesFile()

' Retry jumps back into the Try only. GetStatusFromFilesizesFile is not called again, and the
' switched ErrFileName affects only the FileCopy below. A second failure closes all open files,
' puts the timer back and returns.
Retry:
        Try

            ' The current keys are built the same way as the snapshot so the two can be compared
            ' as plain strings.
            For advisorycounter = 1 To A_PublicSubs.NumberActiveStorms
                stbasin = A_PublicSubs.StormStats(advisorycounter).Basin
                stname = A_PublicSubs.StormStats(advisorycounter).StormName
                adnum = CStr(A_PublicSubs.StormStats(advisorycounter).NumberOfAdvisories)
                currentStormAdvisories(advisorycounter) = stbasin & stname & adnum
            Next advisorycounter

            ' Every successful pass refreshes GISStatus.bak, which the Catch branch falls back to
            ' on a later failure.
            FileCopy(ErrFileName, A_PublicSubs.Folders.HurrevacAppDataDirectory & "\GISStatus.bak")
            ' No alerts are sent during initial loading, when the snapshot was taken before any
            ' status was read.
            If Not A_PublicSubs.DoingInitialLoading Then

                IMMessage = " "
                For advisorycounter = 1 To A_PublicSubs.NumberActiveStorms

                    Dim newAdvisoryAvailable As Boolean
                    newAdvisoryAvailable = True
                    ' A storm counts as new only if its key equals none of the previous keys. If
                    ' "ATLALPHA5" becomes "ATLALPHA6" there is no match, so the next advisory
                    ' triggers an alert. A storm absent from the snapshot also counts as new.
                    For localErrCount = 1 To previousNumberOfActiveStorms
                        If currentStormAdvisories(advisorycounter) = previousStormAdvisories(localErrCount) Then
                            newAdvisoryAvailable = False
                            Exit For
                        End If
                    Next localErrCount

                    ' An alert needs both the master switch and the switch for the storm's basin
                    ' checked below.
                    If newAdvisoryAvailable And A_PublicSubs.AlertMessage.AlertMessagingOn Then

                        If InStr(currentStormAdvisories(advisorycounter), "ATL") > 0 Then
                            If A_PublicSubs.AlertMessage.ATLAlertsOn Then
                                ' The advisory reported is the AdvisoryStats entry at index
                                ' NumberOfAdvisories, the storm's last advisory.
                                adv = A_PublicSubs.AdvisoryStats(advisorycounter, A_PublicSubs.StormStats(advisorycounter).NumberOfAdvisories).AdvisoryNumber
                                IMMessage = " Atlantic Storm " & A_PublicSubs.StormStats(advisorycounter).StormName & " Advisory " & adv & " available (Hurricane Mapping)"
                                SendInstantMessage("New Data", IMMessage, A_PublicSubs.AlertMessage.RecipientEmailAddress)
                            End If
                        End If
                        If InStr(currentStormAdvisories(advisorycounter), "EPC") > 0 Then
                            If A_PublicSubs.AlertMessage.EPACAlertsOn Then
                                adv = A_PublicSubs.AdvisoryStats(advisorycounter, A_PublicSubs.StormStats(advisorycounter).NumberOfAdvisories).AdvisoryNumber
                                IMMessage = " EastPacific Storm " & A_PublicSubs.StormStats(advisorycounter).StormName & " Advisory " & adv & " available (Hurricane Mapping)"
                                SendInstantMessage("New Data", IMMessage, A_PublicSubs.AlertMessage.RecipientEmailAddress)
                            End If
                        End If
                        If InStr(currentStormAdvisories(advisorycounter), "CPC") > 0 Then
                            If A_PublicSubs.AlertMessage.CPACAlertsOn Then
                                adv = A_PublicSubs.AdvisoryStats(advisorycounter, A_PublicSubs.StormStats(advisorycounter).NumberOfAdvisories).AdvisoryNumber
                                IMMessage = " Central Pacific Storm " & A_PublicSubs.StormStats(advisorycounter).StormName & " Advisory " & adv & " available (Hurricane Mapping)"
                                SendInstantMessage("New Data", IMMessage, A_PublicSubs.AlertMessage.RecipientEmailAddress)
                            End If
                        End If
                        If InStr(currentStormAdvisories(advisorycounter), "WPC") > 0 Then
                            If A_PublicSubs.AlertMessage.WPACAlertsOn Then
                                adv = A_PublicSubs.AdvisoryStats(advisorycounter, A_PublicSubs.StormStats(advisorycounter).NumberOfAdvisories).AdvisoryNumber
                                IMMessage = " WestPacific Storm " & A_PublicSubs.StormStats(advisorycounter).StormName & " Advisory " & adv & " available (Hurricane Mapping)"
                                SendInstantMessage("New Data", IMMessage, A_PublicSubs.AlertMessage.RecipientEmailAddress)
                            End If
                        End If
                        If InStr(currentStormAdvisories(advisorycounter), "SPC") > 0 Then
                            If A_PublicSubs.AlertMessage.SPACAlertsOn Then
                                adv = A_PublicSubs.AdvisoryStats(advisorycounter, A_PublicSubs.StormStats(advisorycounter).NumberOfAdvisories).AdvisoryNumber
                                IMMessage = " SouthPacific Storm " & A_PublicSubs.StormStats(advisorycounter).StormName & " Advisory " & adv & " available (Hurricane Mapping)"
                                SendInstantMessage("New Data", IMMessage, A_PublicSubs.AlertMessage.RecipientEmailAddress)
                            End If
                        End If


                    End If
                Next advisorycounter


            End If

        Catch ex As Exception
            If Not InRetryLoops Then
                ' The alert names the file that failed, before ErrFileName is switched to the
                ' backup.
                TimedAlert(" An error has occurred in loading " & ErrFileName & vbCrLf & "will try to restore with backup file")

                ErrFileName = A_PublicSubs.Folders.HurrevacAppDataDirectory & "\GISStatus.bak"
                InRetryLoops = True
                GoTo Retry
            End If

            ' FileClose with no arguments closes every file opened through FileOpen.
            FileClose()
            MainTimer.Enabled = origTimerEnabled
            Exit Sub
        End Try

        MainTimer.Enabled = origTimerEnabled


    End Sub

    Private Sub MoveStormInfoBox()

        ' The box is turned on and placed at the last map click, and the same X and Y are kept in
        ' CurrentSetupSettings.
        _mapMaster.MapDisplaySettings.DisplayStormInfoBox = True

        _mapSettings.StormInfoBox_X = _mapMaster.MouseClickLocation.X
        _mapSettings.StormInfoBox_Y = _mapMaster.MouseClickLocation.Y
        _mapSettings.StormInfoBoxLocation = MapSettings.InfoBoxLocation.UserSelected

        'lets remember this location in the registry
        A_PublicSubs.CurrentSetupSettings.StormInfoBox_X = _mapMaster.MouseClickLocation.X 'X of the screen mouse click
        A_PublicSubs.CurrentSetupSettings.StormInfoBox_Y = _mapMaster.MouseClickLocation.Y 'Y of the screen mouse click

        'below should uncheck
        If A_PublicSubs.activeStorms.Display Then
            ' The "storm information" item under annotation > map legends is cleared only in the
            ' tree of a storm set currently on display.
            SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "storm information", False, Nothing)
        End If

        If A_PublicSubs.archiveStorms.Display Then
            SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "storm information", False, Nothing)
        End If

        ' The map is redrawn so the box shows at its new spot.
        FinalizeMap(False)

    End Sub

    Private Sub NavigateWebSite(url As String, title As String)

        'Activity 292 - Hurricane Mapping Widget

        Dim newTab As New TabPageAdv()
        Dim newWebBrowser As New WebBrowser
        newWebBrowser.Name = "webHurrevacLink"
        newWebBrowser.Dock = DockStyle.Fill
        ' New Uri throws on a malformed or relative string and nothing here catches it, so the
        ' caller gets the exception and no tab is added.
        newWebBrowser.Navigate(New Uri(url))
        newTab.Controls.Add(newWebBrowser)
        newTab.Text = title
        ' Each call adds another tab; earlier ones are not reused, and every browser gets the same
        ' Name. The "(+)" tab stays last.
        TextAndMapTab.TabPages.Insert(TextAndMapTab.TabPages.Count - 1, newTab)
        TextAndMapTab.SelectedTab = newTab

    End Sub

    ''' <summary>
    ''' Finds the wind probability file with the newest time stamp, stores its name and time in the
    ''' user settings, deletes it once its time is not older than the stored one, and saves
    ''' UserSettings.xml.
    ''' </summary>
    Private Sub RecordWindProbsDate()

        ' The starting value is earlier than any stamp this code parses, so the first valid file
        ' always takes over.
        Dim lastProbDateAndTime As Date = #1/1/1900#
        Dim newProbDateAndTime As Date
        Dim newProbYear As Integer
        Dim newProbMonth As Integer
        Dim newProbDay As Integer
        Dim newProbHour As Integer
        Dim currentFiles() As String
        Dim currentWindProbsFile As String
        Dim currentWindProbsFileName As String
        Dim finalProbFileNameSegments() As String
        Dim lastWindProbsFile As String = String.Empty
        currentFiles = Directory.GetFiles(A_PublicSubs.Folders.WindProbabilitiesDirectory)

        'check to see if there are any "new" wind files in the directory
        For Each currentWindProbsFile In currentFiles
            ' The test runs on the full path returned by Directory.GetFiles.
            If currentWindProbsFile.Contains("tpcprblty") Then 'small chance something other files could get written in the directory
                currentWindProbsFileName = Path.GetFileName(currentWindProbsFile)
                currentWindProbsFileName = currentWindProbsFileName.Replace("tpcprblty.", String.Empty)
                currentWindProbsFileName = currentWindProbsFileName.Replace(".zip", String.Empty)
                ' After the prefix and ".zip" are removed, the stamp is read by position:
                ' characters 0–3 give the year, 4–5 the month, 6–7 the day and 8–9 the hour.
                If IsNumeric(currentWindProbsFileName) Then 'shouldn't happen since I already checked for tpcprblty in string
                    newProbYear = CInt(currentWindProbsFileName.Substring(0, 4))
                    newProbMonth = CInt(currentWindProbsFileName.Substring(4, 2))
                    newProbDay = CInt(currentWindProbsFileName.Substring(6, 2))
                    newProbHour = CInt(currentWindProbsFileName.Substring(8, 2))
                    newProbDateAndTime = New Date(newProbYear, newProbMonth, newProbDay, newProbHour, 0, 0)
                    ' The comparison is strict, so among files with equal stamps the first one
                    ' enumerated is kept.
                    If newProbDateAndTime > lastProbDateAndTime Then
                        lastProbDateAndTime = newProbDateAndTime
                        lastWindProbsFile = currentWindProbsFile
                    End If
                End If
            End If
        Next
        'save the name of the wind prob file so it does not repeatedly get copyed in the map computation

        'added criteria to ensure this file came from a folder
        If String.IsNullOrWhiteSpace(lastWindProbsFile) OrElse Not lastWindProbsFile.Contains("\") Then
            Exit Sub
        End If


        ' Only the stamp part of the name is stored, with the prefix and extension removed.
        A_PublicSubs.CurrentSetupSettings.LastWindProbabilitiesFileName = Path.GetFileName(lastWindProbsFile).Replace("tpcprblty.", String.Empty).Replace(".zip", String.Empty)

        Dim lastWindProbFileNameSegments() As String = Path.GetFileName(lastWindProbsFile).Split("."c)

        ' Exactly three dot-separated parts (prefix, stamp, extension) are needed before the stamp
        ' is parsed again from the middle part.
        If lastWindProbFileNameSegments.Length = 3 Then

            newProbDateAndTime = New Date(CInt(lastWindProbFileNameSegments(1).Substring(0, 4)), CInt(lastWindProbFileNameSegments(1).Substring(4, 2)), CInt(lastWindProbFileNameSegments(1).Substring(6, 2)), CInt(lastWindProbFileNameSegments(1).Substring(8, 2)), 0, 0)
            ' The comparison is inclusive, so a file whose stamp equals the stored time is still
            ' deleted.
            If newProbDateAndTime >= A_PublicSubs.CurrentSetupSettings.LastWindProbabilities Then
                A_PublicSubs.CurrentSetupSettings.LastWindProbabilities = newProbDateAndTime
                File.Delete(lastWindProbsFile)
            End If
        End If
        ' The settings are saved whenever a file was found, even if the name did not split into
        ' three parts and nothing was deleted.
        xmlFiles.SaveSettingsFile(CurrentUserFolders.HurrevacAppDataDirectory & "\UserSettings.xml", A_PublicSubs.CurrentSetupSettings)


    End Sub

    ''' <summary>
    ''' Recomputes and redraws the storm on display when STMFil names its file, and reports through
    ''' IsCurrentlyViewedStorm that the file belongs to that storm.
    ''' </summary>
    Private Sub RefreshCurrentlyViewedStorm(STMFil As String, ByRef IsCurrentlyViewedStorm As Boolean)

        Dim DirLook As String = ""
        Dim realcode As String = ""

        A_PublicSubs.CurrentSTMFileWithoutPath = FileStringFromPath(A_PublicSubs.CurrentFilePath, "\")

        ' The match is a case-insensitive substring test of the displayed storm's file name within
        ' STMFil.
        If InStr(UCase(STMFil), UCase(A_PublicSubs.CurrentSTMFileWithoutPath)) = 0 Then Exit Sub


        'exit if there is no currently displayed active or archive storm
        If A_PublicSubs.CurrentSTMFileWithoutPath = "" Or A_PublicSubs.CurrentSTMFileWithoutPath = Nothing Then Exit Sub

        'check to see if the already displayed storm is in the Directory
        'that needs refreshing.  If it is, refresh and redisplay the map
        IsCurrentlyViewedStorm = True


        ' IsCurrentlyViewedStorm is already True here and stays True even if the file is missing,
        ' a step fails, or an exception is swallowed below.
        Try
            ' Dir returns an empty string when no normal file matches, and then nothing is
            ' refreshed.
            DirLook = Dir(STMFil, FileAttribute.Normal)

            If Not DirLook = "" Then

                ' Each step sets ErrorFoundInStormComputation on failure, and the checks stop the
                ' chain before later steps use incomplete data.
                GetAdvisoryData(STMFil)
                If A_PublicSubs.ErrorFoundInStormComputation Then Exit Sub

                ' The view jumps to the newest record at forecast hour 0.
                A_PublicSubs.SelectedStorm.AdvisoryNumber = CInt(A_PublicSubs.CurrentStormTotalRecords)
                A_PublicSubs.CurrentStormThisRecord = A_PublicSubs.CurrentStormTotalRecords
                A_PublicSubs.FcstHour = 0
                A_PublicSubs.DisplayMode.WindEllipseON = True

                ComputeFcstHours()
                If A_PublicSubs.ErrorFoundInStormComputation Then Exit Sub

                ComputeHrlyPosits()
                If A_PublicSubs.ErrorFoundInStormComputation Then Exit Sub

                ComputeHrlyRanges()
                If A_PublicSubs.ErrorFoundInStormComputation Then Exit Sub

                ' The previous record and file are recorded before FinalizeMap so later
                ' comparisons see this storm as the one last drawn.
                A_PublicSubs.PreviousAdvyRecord = A_PublicSubs.CurrentStormThisRecord
                A_PublicSubs.PreviousStormFile = A_PublicSubs.CurrentFilePath
                A_PublicSubs.PlotIsForActives = True
                FinalizeMap(False)
                ActiveAndArchiveTab.SelectedIndex = 0
                LoadArchiveAdvisoryText("pub")

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Removes the selected storm's block from archive9999.txt by copying every other line to
    ''' Archive9999.bak, copying that file back over the original, and then rebuilding the archive
    ''' tree and the map.
    ''' </summary>
    Private Sub RemoveArchiveFromAssortedFolder()

        Dim FoundApositionLine As Boolean

        Dim ArchivePosits As String = ""
        Dim ArchiveCurrentStorm As String = ""
        Dim NameOfBasin As String = ""
        Dim ArchiveBasin As String = ""
        Dim TempStr As String = ""
        Dim thisLine As String = ""
        Dim CurrentStormID As String = ""
        Dim newpositlinedata As String = ""

        Dim SearchStormID As String = ""

        Dim linenum As Short

        CurrentStormID = ""
        SearchStormID = ""
        ArchiveCurrentStorm = ""
        ArchiveBasin = ""
        newpositlinedata = ""
        thisLine = ""
        NameOfBasin = ""

        Dim currentNode As TreeNodeAdv = ArchiveTreeView.SelectedNode

        ArchivePosits = ""
        Dim ZipFName As String = ""
        Dim ArchiveTempNew As String = ""
        Dim hzNewfil As String = ""
        Dim hzOldfil As String = ""
        Dim totalposits As Short
        Dim lineAdvNumStr As String

        Dim YesNo As MsgBoxResult

        Dim AwelesFile(250) As String
        Dim linecounter As Integer

        Try
            ' Only a level-3 node is a storm, and its parent's text names the basin.
            If currentNode.Level = 3 Then
                CurrentStormID = currentNode.Text
                ArchiveBasin = currentNode.Parent.Text
                ' Each test runs in turn, so if several basin names appear in the text the last
                ' match wins.
                If InStr(LCase(ArchiveBasin), "atlantic") > 0 Then NameOfBasin = "ATL"
                If InStr(LCase(ArchiveBasin), "east pac") > 0 Then NameOfBasin = "EPC"
                If InStr(LCase(ArchiveBasin), "central pac") > 0 Then NameOfBasin = "CPC"
                If InStr(LCase(ArchiveBasin), "west pac") > 0 Then NameOfBasin = "WPC"
                If InStr(LCase(ArchiveBasin), "south pac") > 0 Then NameOfBasin = "SPC"
            Else
                TempStr = "You need to select a storm to remove"
                MsgBox(TempStr)
                Exit Sub
            End If

            TempStr = "Remove Storm " & CurrentStormID & " from Favorites folder?"
            YesNo = MsgBox(TempStr, MsgBoxStyle.OkCancel)
            If YesNo = MsgBoxResult.Cancel Then Exit Sub

            ' Archive9999.bak serves as the temporary output and is copied over archive9999.txt
            ' once the pass ends.
            hzNewfil = A_PublicSubs.Folders.HurrevacAppDataDirectory & "\archive9999.txt"
            hzOldfil = A_PublicSubs.Folders.HurrevacAppDataDirectory & "\Archive9999.bak"

            FileOpen(1, hzNewfil, OpenMode.Input)
            FileOpen(2, hzOldfil, OpenMode.Output)


            'added code here 030408
            Dim FirstUsableLine As Short

            ' The leading number is written back one lower, and only when it is positive. For zero
            ' or less, no first line is written.
            Input(1, FirstUsableLine)
            If FirstUsableLine > 0 Then

                FirstUsableLine -= 1

                PrintLine(2, FirstUsableLine)

            End If

            linecounter = 0
            Try
                Do While Not EOF(1)

                    ArchiveTempNew = LineInput(1)

                    ' A storm header needs the basin code (case-sensitive) and the storm ID
                    ' (case-insensitive). The count read next gives how many data lines follow,
                    ' and the header, the count and those lines are all left out of the copy.
                    If InStr(ArchiveTempNew, NameOfBasin) > 0 And InStr(LCase(ArchiveTempNew), LCase(CurrentStormID)) > 0 Then

                        Input(1, totalposits)       ' Read data.

                        ' skip data lines
                        For linenum = 1 To totalposits

                            ArchiveTempNew = LineInput(1)

                        Next linenum


                    Else

                        linecounter += 1

                        ' The upper-cased ID between commas finds lines that refer to the removed
                        ' storm. The line after such a match is read in place of the matched line.
                        SearchStormID = "," & UCase(CurrentStormID) & ","

                        If InStr(ArchiveTempNew, SearchStormID) > 0 Then

                            ArchiveTempNew = LineInput(1)

                            FoundApositionLine = True

                        End If


                        If FoundApositionLine = True Then

                            Dim PositLineDataa() As String
                            Dim AStr As String

                            Dim thirdPositLine As Short
                            PositLineDataa = ArchiveTempNew.Split(","c)

                            ' The first field is lowered by one with a floor of 1 and padded to
                            ' two characters, and only fields 1 and 2 are kept. "3,25.5,-80.2,X"
                            ' becomes " 2,25.5,-80.2", and "1,…" stays at " 1".
                            thirdPositLine = CShort(PositLineDataa(0)) - 1
                            If thirdPositLine <= 0 Then thirdPositLine = 1

                            AStr = PositLineDataa(1) & "," & PositLineDataa(2)

                            ArchiveTempNew = thirdPositLine.ToString.PadLeft(2) & "," & AStr

                        End If


                        'write line to temp file
                        PrintLine(2, ArchiveTempNew)

                    End If

                Loop

            Catch ex As Exception

            End Try


            ' Both files must be closed before the copy, or the copy may fail on the still-open
            ' files.
            FileClose()
            FileCopy(hzOldfil, hzNewfil)
            ' The tree is cleared and rebuilt, and the analysis state is reset, before the
            ' rewritten file is loaded, so no view still refers to the removed storm.
            ArchiveTreeView.Nodes.Clear()

            InitializeArchiveTreeView()

            NoArchiveAnalysisWanted()
            DeActivateAnalysisButtons()

            LoadThisYearArchiveFile(hzNewfil)

            FinalizeMap(False)


        Catch ex As Exception

        End Try

    End Sub

#End Region
End Class
