' Copies a storm from a per-year archive file into the favorites file, copies missing or newer
' files between folders, and sets default storm display options. The storm copy reads the
' favorites file archive9999.txt and the archive file named from the tree node. It rebuilds the
' favorites file in the temporary Archive9999.bak and then copies that back over archive9999.txt.
' Both storm files use VB file numbers 1 and 2, and the argument-less FileClose closes every open
' one, so the open and close order matters. The storm display default reads CurrentSetupSettings
' and then refreshes the option buttons.
Imports HurrevacDataClasses
Imports System.IO
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Shared
Imports Syncfusion.Drawing
Imports Ellaza.modMultiLang.StringConstants


Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Only acts on a storm node at tree level 3. The storm name comes from that node, the basin
    ''' abbreviation from its parent's text, and the archive file name from its grandparent's text.
    ''' The storm is appended as one more record to archive9999.txt. When it finishes, or when an
    ''' exception is caught, the archive tree is rebuilt and the favorites file is reloaded. The
    ''' silent or messaged Exit Sub paths skip that refresh.
    ''' </summary>
    Private Sub CopyArchvToAssortedFolder()

        'Move the currently selected storm to the Assorted Storms Folder, from TreeView
        'Assumes that TreeView is Archives View; who the heck else would be right clicking on an archive storm?
        '1. Does the file exist already, based on storm name and basin?
        '2. If not, then first copy
        '3. Copy the file to the other folder.

        Dim NumberOfObs As Short
        Dim NumberOfStorms As Short
        Dim HeaderVerSplit As Short
        Dim FavoriteStormCount As Short
        Dim NumberOfReplacedStorms As Short
        Dim STMInfo() As String
        Dim YearStr, ArchivedBasinAbbr, SourceLine, FileSave, SourceArchivedFileName, SourceFileName As String
        Dim SubPosition As Short
        Dim Message As String
        Dim StormPosition, StormNumber As Short
        Dim MultiFile As Boolean
        Dim FileName, ArchivedYear, NewStormStats As String
        Dim node As TreeNodeAdv
        Dim SelectedStormName As String = ""
        ArchivedYear = ""
        Dim ArchivedBasin As String = ""
        NewStormStats = ""
        YearStr = ""
        FileName = ""
        ArchivedBasinAbbr = ""


        node = ArchiveTreeView.SelectedNode

        Message = ""
        FileSave = ""
        SourceArchivedFileName = ""
        SourceFileName = ""
        SourceLine = ""

        ' Buffer for the copied storm's observation lines, using indexes 1 to 250. A storm with
        ' more observations raises an error, which lands in the Catch.
        ReDim STMInfo(250)

        Dim SubSub As Short

        Try

            'if the SelectedNode is highlighted properly, then launch these events
            If (node.Level = 3) Then

                ' For example, if the grandparent node reads 1992, the source file is
                ' archive1992.txt and the favorites entry is stored as the upper-cased storm name
                ' followed by 1992.
                SelectedStormName = node.Text
                ArchivedYear = node.Parent.Text
                ArchivedBasin = Trim(node.Parent.Parent.Text)

                ' The abbreviation is taken from the parent node's text. If none of these phrases
                ' match, it stays empty, and an empty YearStr field would be needed to match.
                If InStr(LCase(ArchivedYear), "atlantic") > 0 Then ArchivedBasinAbbr = "ATL"
                If InStr(LCase(ArchivedYear), "east pac") > 0 Then ArchivedBasinAbbr = "EPC"
                If InStr(LCase(ArchivedYear), "central pac") > 0 Then ArchivedBasinAbbr = "CPC"
                If InStr(LCase(ArchivedYear), "west pac") > 0 Then ArchivedBasinAbbr = "WPC"
                If InStr(LCase(ArchivedYear), "south pac") > 0 Then ArchivedBasinAbbr = "SPC"

                ' If the grandparent text is not listed in YearsInArchiveStr, the routine leaves
                ' without a message and without a tree refresh.
                If InStr(YearsInArchiveStr, ArchivedBasin) > 0 Then
                    SourceArchivedFileName = Folders.HurrevacAppDataDirectory & "\archive" & ArchivedBasin & ".txt"
                Else
                    Exit Sub
                End If

                ' archive9999.txt holds the favorites. The .bak file is written from scratch and
                ' then copied over it.
                FileSave = Folders.HurrevacAppDataDirectory & "\archive9999.txt"
                SourceFileName = Folders.HurrevacAppDataDirectory & "\Archive9999.bak"
                '
                FileOpen(1, FileSave, OpenMode.Input)
                ' First pass: each record is a line with abbreviation, name and observation count,
                ' followed by that many observation lines. A match on abbreviation plus
                ' name-with-suffix means the storm was already copied.
                Input(1, NumberOfStorms)

                For SubPosition = 1 To NumberOfStorms Step 1
                    Input(1, YearStr)
                    Input(1, FileName)
                    Input(1, NumberOfObs)
                    If Trim(YearStr) = ArchivedBasinAbbr And Trim(LCase(FileName)) = Trim(LCase(SelectedStormName)) & ArchivedBasin Then
                        MultiFile = True
                        Message = "Storm " & SelectedStormName & " is already in Favorites folder"
                        FileClose()
                        MsgBox(Message)
                        Exit Sub
                    End If
                    MultiFile = False
                    ' The observation lines are skipped so the next Input lands on the next record
                    ' header.
                    For SubSub = 1 To NumberOfObs Step 1
                        NewStormStats = LineInput(1)
                    Next
                Next
                FileClose()
                ' Second pass over the source archive, looking for the selected storm by
                ' abbreviation and bare name.
                FileOpen(1, SourceArchivedFileName, OpenMode.Input)
                Input(1, NumberOfStorms)
                For SubPosition = 1 To NumberOfStorms Step 1
                    Input(1, YearStr)
                    Input(1, FileName)
                    Input(1, NumberOfObs)
                    ' Holds the 1-based position of the record being read. At a match it indexes
                    ' ArchiveStormStats; for example, the fifth record gives ArchiveStormStats(5).
                    NumberOfReplacedStorms = NumberOfReplacedStorms + 1
                    If Trim(YearStr) = ArchivedBasinAbbr And Trim(LCase(FileName)) = Trim(LCase(SelectedStormName)) Then
                        For SubSub = 1 To NumberOfObs Step 1
                            STMInfo(SubSub) = LineInput(1)
                        Next
                        ' The source archive must be closed before file number 1 is reused for the
                        ' favorites file.
                        FileClose()
                        FileOpen(1, FileSave, OpenMode.Input)
                        FileOpen(2, SourceFileName, OpenMode.Output)
                        Input(1, FavoriteStormCount)
                        ' The new count goes first. For example, 3 favorites give a header of 4,
                        ' and the copied storm becomes the fourth record.
                        StormNumber = FavoriteStormCount + 1
                        PrintLine(2, StormNumber)
                        For StormPosition = 1 To FavoriteStormCount Step 1
                            ' Each existing favorite is echoed unchanged: its header line, its
                            ' observation count, then that many observation lines.
                            SourceLine = LineInput(1)
                            PrintLine(2, SourceLine)
                            Input(1, HeaderVerSplit)
                            PrintLine(2, HeaderVerSplit)
                            For SubSub = 1 To HeaderVerSplit Step 1
                                NewStormStats = LineInput(1)
                                PrintLine(2, NewStormStats)
                            Next
                        Next
                        '
                        ' Now write the new storm header line.
                        '
                        Print(2, YearStr & ",")
                        ' The new header adds the grandparent text to the name. That is the same
                        ' form the duplicate check in the first pass compares against.
                        PrintLine(2, UCase(FileName) & ArchivedBasin)
                        PrintLine(2, NumberOfObs)
                        For SubSub = 1 To NumberOfObs Step 1
                            PrintLine(2, STMInfo(SubSub))
                        Next
                        '
                        ' Roll through the rest of the file to copy it.
                        '

                        Do Until EOF(1)
                            ' Any lines after the storm records are copied through unchanged,
                            ' before the new trailing entry is added.
                            NewStormStats = LineInput(1)
                            PrintLine(2, NewStormStats)
                        Loop

                        ' Appends a line with the new storm number, the suffixed name and the
                        ' source record's STMFileName from ArchiveStormStats.
                        NewStormStats = Str(StormNumber) & "," & FileName & ArchivedBasin & "," & ArchiveStormStats(NumberOfReplacedStorms).STMFileName
                        PrintLine(2, NewStormStats)
                        FileClose()
                        '
                        ' And copy the resultant temporary file to the main one.
                        '
                        FileCopy(SourceFileName, FileSave)
                        Exit For
                    Else
                        For SubSub = 1 To NumberOfObs Step 1
                            NewStormStats = LineInput(1)
                        Next
                    End If
                Next
                FileClose()
            Else
                Message = "Please select a storm"
                MsgBox(Message)
                Exit Sub
            End If

        Catch ex As Exception
            FileClose()
            TimedAlert("There was a problem in the CopyArchiveToAssortedFolder routine: " & ex.Message)
        End Try

        ' Now refresh the Tree View and retrain the user.
        '
        ArchiveTreeView.Nodes.Clear()
        ' These calls run after both normal completion and a caught exception.
        InitializeArchiveTreeView()
        NoArchiveAnalysisWanted()
        DeActivateAnalysisButtons()
        LoadThisYearArchiveFile(FileSave)

    End Sub

    ''' <summary>
    ''' Only the top level of SourceFolder is scanned, not its subfolders. A file is copied, with
    ''' overwrite, when it is absent from DestFolder or when SourceFileIsNewer returns True for it.
    ''' </summary>
    Private Sub CopyFolderContentsIfMissing(SourceFolder As String, DestFolder As String)

        'Copy files from Sourcefolder to DestFolder; do not (necessarily) overwrite.  If missing, copy.

        Dim TempFile As String

        Dim SourceFileInfo As FileInfo

        Dim A As String()
        Dim i As Integer


        ' A missing source folder ends the routine with no message.
        If Not Directory.Exists(SourceFolder) Then
            Exit Sub
        End If

        If Not Directory.Exists(DestFolder) Then
            Try
                Directory.CreateDirectory(DestFolder)
            Catch ex As Exception
                TimedAlert("CopyFolderContentsIfMissing: The destination directory " & DestFolder & " does not exist, and could not be created." & vbCrLf &
                           vbCrLf & "Error: " & ex.Message)
                Exit Sub
            End Try

        End If

        Try


            A = Directory.GetFiles(SourceFolder)

            For i = 0 To A.Length - 1 Step 1
                TempFile = A(i)

                SourceFileInfo = New FileInfo(TempFile)

                ' The empty branch leaves an existing destination file in place.
                If File.Exists(DestFolder & "\" & SourceFileInfo.Name) AndAlso
                    Not SourceFileIsNewer(TempFile, DestFolder & "\" & SourceFileInfo.Name) Then
                    ' don't copy if not newer; this should not ever happen, but if it does, avoid overwrite.
                Else
                    File.Copy(TempFile, DestFolder & "\" & SourceFileInfo.Name, True)
                End If

            Next

        Catch ex As Exception
            ' The Try wraps the whole loop, so the first failed copy stops the remaining files.
            TimedAlert("CopyFolderContentsIfMissing: There was an error copying files: " & ex.Message)
        End Try

    End Sub

    Private Sub DefaultStormDisplays()

        If Not CurrentSetupSettings Is Nothing Then
            ' The info box setting is the opposite of the StormInfo legend flag. With no settings
            ' loaded, the current map setting is left unchanged.
            _mapMaster.MapDisplaySettings.DisplayStormInfoBox = Not CurrentSetupSettings.LegendItems.StormInfo
        End If
        ' Runs whether or not settings were loaded.
        StormOptionButtons()

    End Sub


End Class
