' Loads the active storms listed in filesizes.txt, reads each storm's advisory lines from its
' basin's STM file and passes them to LoadAdvisoryInfo, then plots average error and may restore
' the first storm's display. Form-wide state carries results between methods: StormStats, the
' per-basin counters and NumberActiveStorms are filled here. GoToNearestAdvisory reads Advisory1,
' CurrentStormTotalRecords and LastClickedMapPosition to move to the advisory closest to a map
' click. ImportSTMFile copies a user-chosen .stm file into the folder picked from basin codes in
' its second line, then rebuilds the archive tree. The other helpers copy legend and display
' settings into the map, add tree nodes and test whether a storm lies inside the visible extent,
' and all file reading shares file number 1 through the FileOpen, Input and LineInput calls.
Imports System.IO
Imports Briderix.CalriTo.Zip
Imports System.Reflection.Assembly
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition
Imports GemBox.Spreadsheet

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

#Region "Private Subs"

    ''' <summary>
    ''' Input reads one comma- or line-delimited field at a time; a field equal to "storm" starts a
    ''' record of eleven more fields, and all other fields are passed over.
    ''' </summary>
    Private Sub GetStatusFromFilesizesFile()

        Dim StatusLine As String = ""

        Dim FilesizesFile As String = Folders.HurrevacAppDataDirectory & "\filesizes.txt"

        Dim ThisArray() As String

        Dim ThisEntry As String = String.Empty
        Dim LastPositionLoadedInArray As Short


        Dim StormPath As String = ""

        Dim i As Short, ThisStorm As Short

        Dim AdvisoryFileSizeComparison As Boolean

        Dim Basin As String = String.Empty
        ' Slots 1 to 15 hold one storm each; index 0 is never filled because ThisStorm is
        ' incremented before the first store.
        Dim StormFileName(15) As String
        Dim StormNameArray(15) As String
        Dim StormFileSizeArray(15) As String
        Dim FileSizeEntryArrayPosition(15) As String
        Dim STMFileNameArray(15) As String

        Dim TempFileSizeEntry As String = String.Empty


        ' Holds the advisory lines of one STM file at a time, from index 1; each storm's lines
        ' overwrite the previous storm's.
        ReDim ThisArray(250)

        Dim advKey As String = ""
        Dim advPath As String = ""
        Dim stmKey As String = ""
        Dim stmPath As String = ""

        Dim ThisAdvisory As String = ""

        Dim ThisLine As String = ""

        Dim textfilesizepath(36) As A_PublicSubs.LatLon

        ' With no argument FileClose closes every file opened through FileOpen, freeing file
        ' number 1 for the reads below.
        FileClose()

        Try

            FileOpen(1, FilesizesFile, OpenMode.Input)

            Do While Not (EOF(1))

                Input(1, StatusLine)
                StatusLine = Trim(LCase(StatusLine))

                If StatusLine = "storm" Then

                    ThisStorm = ThisStorm + 1
                    Input(1, StormFileName(ThisStorm))
                    Input(1, TempFileSizeEntry)
                    ' The leading space makes sure the backward scan finds a space, so a one-word
                    ' entry is taken whole; for the field "hurricane alpha" the padded text has
                    ' length 16, the last space is at 11, and Right(…, 5) gives "ALPHA".
                    TempFileSizeEntry = " " + RTrim(TempFileSizeEntry)

                    For i = Len(TempFileSizeEntry) To 1 Step -1
                        'this code is here to locate the beginning of the stormname
                        If Mid(TempFileSizeEntry, i, 1) = " " Then
                            StormNameArray(ThisStorm) = UCase(Strings.Right(TempFileSizeEntry, Len(TempFileSizeEntry) - i))
                            Exit For
                        End If
                    Next

                    Input(1, STMFileNameArray(ThisStorm))

                    Input(1, StormFileSizeArray(ThisStorm))

                    Input(1, FileSizeEntryArrayPosition(ThisStorm))

                    ' The six remaining fields of the record are read only to move past them.
                    Input(1, ThisEntry)

                    Input(1, ThisEntry)

                    Input(1, ThisEntry)

                    Input(1, ThisEntry)

                    Input(1, ThisEntry)

                    Input(1, ThisEntry)


                    ' An STM file name whose second character is X releases the slot, so the next
                    ' storm record overwrites this one and it is never counted.
                    If UCase(Mid(STMFileNameArray(ThisStorm), 2, 1)) = "X" Then
                        ThisStorm = ThisStorm - 1
                    End If
                End If


            Loop

            FileClose()

            ' AdvisoryFileSizeComparison turns True only when the last-storm routine has run, no
            ' current storm is loaded yet and at least one storm was kept; it later decides
            ' whether storm 1's display is restored.
            If LastStormRoutineHasBeenCalled = True Then
                If ACurrentStormHasBeenLoaded = False Then AdvisoryFileSizeComparison = ThisStorm > 0
            End If


            NumberActiveStorms = ThisStorm

            For i = 1 To NumberActiveStorms

                ' The basin is the first three letters of the storm file name, so a name starting
                ' "atl" gives "ATL".
                Basin = Strings.Left(UCase(StormFileName(i)), 3)

                StormStats(i).Basin = Basin
                StormStats(i).StormName = StormNameArray(i)
                ' Val reads the leading number of the size text and gives 0 when it isn't numeric.
                StormStats(i).STMFileSize = Val(StormFileSizeArray(i))

                ' The per-basin counters are only incremented here, never reset, so their starting
                ' values come from outside this method.
                Select Case Basin
                    Case "ATL"
                        StormPath = Folders.STMFileDirectoryATL & "\" & STMFileNameArray(i)
                        NumberActiveATLStorms = NumberActiveATLStorms + 1
                        StormStats(i).BasinID = StormBasin.Atlantic

                    Case "EPC"
                        StormPath = Folders.STMFileDirectoryEPC & "\" & STMFileNameArray(i)
                        NumberActiveEPCStorms = NumberActiveEPCStorms + 1
                        StormStats(i).BasinID = StormBasin.EastPac

                    Case "CPC"
                        StormPath = Folders.STMFileDirectoryCPC & "\" & STMFileNameArray(i)
                        NumberActiveCPCStorms = NumberActiveCPCStorms + 1
                        StormStats(i).BasinID = StormBasin.CentPac

                    Case "WPC"
                        StormPath = Folders.STMFileDirectoryWPC & "\" & STMFileNameArray(i)
                        NumberActiveWPCStorms = NumberActiveWPCStorms + 1
                        StormStats(i).BasinID = StormBasin.WestPac

                    Case "SPC"
                        StormPath = Folders.STMFileDirectorySPC & "\" & STMFileNameArray(i)
                        NumberActiveSPCStorms = NumberActiveSPCStorms + 1
                        StormStats(i).BasinID = StormBasin.SouthPac
                End Select

                StormStats(i).STMFileFullPath = StormPath

                Try
                    ' Load up the advisory information
                    FileOpen(1, StormPath, OpenMode.Input)

                    ThisLine = LineInput(1)  'reads in the storm name

                    LastPositionLoadedInArray = 0

                    ' After the header line, each non-blank line is one advisory; blank lines are
                    ' skipped without advancing the index, so they don't count toward
                    ' NumberOfAdvisories.
                    While Not EOF(1)

                        ThisLine = LineInput(1)

                        If Trim(ThisLine) = "" Then
                            Continue While
                        Else
                            LastPositionLoadedInArray = LastPositionLoadedInArray + 1   ' puts the advisory date entry into the array
                        End If

                        ThisArray(LastPositionLoadedInArray) = ThisLine


                    End While

                    FileClose()
                    StormStats(i).NumberOfAdvisories = LastPositionLoadedInArray
                Catch ex As Exception
                    ' If the STM file can't be opened or read, the storm keeps its basin, name and
                    ' path, its advisories are skipped and the loop moves to the next storm.
                    FileClose(1)
                    Continue For
                End Try


                ' Each stored line goes to LoadAdvisoryInfo with the storm index, its 1-based
                ' advisory index and the STM file name.
                For j As Short = 1 To StormStats(i).NumberOfAdvisories

                    ThisAdvisory = ThisArray(j)
                    LoadAdvisoryInfo(i, j, ThisAdvisory, STMFileNameArray(i))

                Next
            Next i

            FileClose(1)

            ' Runs once, after all kept storms are loaded.
            PlotCurrentStormsAvgError(NumberActiveStorms)

            Dim tmpBasin As String = String.Empty
            Dim tmpStormName As String = String.Empty

            ' Only storm 1 is considered, and its display is restored only when the user's default
            ' setting for its basin is on.
            If AdvisoryFileSizeComparison = True Then

                Select Case StormStats(1).BasinID
                    Case StormBasin.Atlantic
                        If CurrentSetupSettings.DefaultAtlantic Then RestorePreviousStormDisplay(StormStats(1).StormName, StormStats(1).Basin, True)

                    Case StormBasin.CentPac
                        If CurrentSetupSettings.DefaultCentralPacific Then RestorePreviousStormDisplay(StormStats(1).StormName, StormStats(1).Basin, True)

                    Case StormBasin.EastPac
                        If CurrentSetupSettings.DefaultEastPacific Then RestorePreviousStormDisplay(StormStats(1).StormName, StormStats(1).Basin, True)

                    Case StormBasin.SouthPac
                        If CurrentSetupSettings.DefaultSouthPacific Then RestorePreviousStormDisplay(StormStats(1).StormName, StormStats(1).Basin, True)

                    Case StormBasin.WestPac
                        If CurrentSetupSettings.DefaultWestPacific Then RestorePreviousStormDisplay(StormStats(1).StormName, StormStats(1).Basin, True)

                End Select


            End If

        Catch ex As Exception
            ' Errors outside the per-storm catch, such as a missing filesizes.txt, end here as a
            ' message box instead of propagating.
            MsgBox("There was an error loading storm information from the filesizes.txt file." & CRLF(2) & "Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Finds the advisory of the current storm whose initial position is nearest the last map click
    ''' and makes it the current record.
    ''' </summary>
    Private Sub GoToNearestAdvisory()

        Dim message As String = ""

        Try

            If CurrentStormTotalRecords = 0 Then
                message = "Please select a storm"
                MsgBox(message)
                Exit Sub
            End If

            Dim NearestArrayPosition As Short

            Dim deltaLat As Single
            Dim deltaLon As Single

            Dim i As Short

            ' Nearness is the sum of absolute latitude and longitude differences in degrees, not a
            ' true distance: a click at (25, -80) and an advisory at 24 with stored longitude 78
            ' give 1 + 2 = 3. The strict comparison keeps the earliest record on ties, and if no
            ' sum falls below 10000 the position stays 0.
            Dim lowestsum As Single = 10000

            Dim tmplat As Single
            Dim tmplon As Single
            Dim tmpSum As Single

            For i = 1 To CurrentStormTotalRecords

                deltaLat = 10000
                deltaLon = 10000

                tmplat = Advisory1(i).InitLat
                ' Stored longitudes are negated to match the sign of the clicked map position.
                tmplon = -Advisory1(i).InitLon

                deltaLat = Math.Abs(LastClickedMapPosition.Lat - tmplat)
                deltaLon = Math.Abs(LastClickedMapPosition.Lon - tmplon)
                tmpSum = deltaLat + deltaLon

                If tmpSum < lowestsum Then
                    lowestsum = tmpSum
                    NearestArrayPosition = i
                End If

            Next

            CurrentStormThisRecord = NearestArrayPosition

            If CurrentStormThisRecord > CurrentStormTotalRecords Then
                CurrentStormThisRecord = CurrentStormTotalRecords
                Beep()
            End If


            ' The map is redrawn for the new record before SelectedStorm's advisory number is
            ' taken from the stats table for that record.
            FinalizeMap(True)

            If ActiveStormShapesAreLoaded = True Then
                SelectedStorm.AdvisoryNumber = AdvisoryStats(SelectedStorm.ActiveIndex, CurrentStormThisRecord).AdvisoryNumber
            End If

            ' When both active and archive shapes are loaded, the archive value is written last
            ' and wins.
            If ArchiveStormShapesAreLoaded = True Then
                SelectedStorm.AdvisoryNumber = ArchiveAdvisoryStats(SelectedStorm.ArchiveIndex, CurrentStormThisRecord).AdvisoryNumber
            End If


            DecArcCustomSpeedOn = False

        Catch ex As Exception

            ' Errors are dropped with no message, and the current record may already have changed
            ' by then.
            Exit Try

        End Try


    End Sub

    ''' <summary>
    ''' Lets the user pick a .stm file, forces its extension, reads the storm header and basin codes
    ''' from it and copies it into the matching exercise folder.
    ''' </summary>
    Private Sub ImportSTMFile()


        Try

            Dim NewSTMFileSourcePath As String = ""
            Dim NewSTMFile As String = "", NewSTMFileDestinationPath As String = ""

            Dim TempFileName As String = ""

            Dim ASTMFilePath As String = ""
            Dim Basin As String = ""
            Dim Extension As String = ""

            Dim BasinID As Short
            Dim SubBasinID As Short
            Dim BasinIndex As Integer

            Dim ThisFile As String = ""

            Dim HeaderString As String = ""

            Dim LastDotPosition As Short, CharPosition As Short

            Dim FileExists As String = ""

            Dim UserQ As String = ""

            Dim UserAnswer As MsgBoxResult

            ' The save dialog serves as a file picker; with OverwritePrompt off, picking an
            ' existing file brings no overwrite warning.
            With GISFileForm.SaveFileDialog1
                .FileName = NewSTMFile
                .Title = "Import Hurrevac StormPlot (.stm) file.."
                .Filter = "Hurrevac StormPlot file (*.stm)|*.stm"
                .OverwritePrompt = False
                .FilterIndex = 1

                If .ShowDialog = Windows.Forms.DialogResult.OK Then

                    If .FileName <> "" Then
                        Extension = "stm"

                        TempFileName = .FileName
                        TempFileName = RTrim(TempFileName)
                        ' LastDotPosition ends at the last dot, so any extension is replaced
                        ' with .stm. For example, "storm.txt" becomes "storm.stm" and "storm"
                        ' becomes "storm.stm".
                        For CharPosition = 1 To Len(TempFileName)
                            If Mid(TempFileName, CharPosition, 1) = "." Then LastDotPosition = CharPosition
                        Next CharPosition

                        If LastDotPosition = 0 Then
                            TempFileName = TempFileName & "." & Extension
                        Else
                            TempFileName = Strings.Left(TempFileName, LastDotPosition - 1) & "." & Extension
                        End If

                        'Note: we assume that the files are unique for drive,directory, and the file name within the directory
                        NewSTMFileSourcePath = TempFileName

                        ' Only the file name part is kept, and it becomes the name in the
                        ' destination folder.
                        NewSTMFile = FileStringFromPath(NewSTMFileSourcePath, System.IO.Path.DirectorySeparatorChar)

                    Else

                        NewSTMFileSourcePath = ""
                        Exit Sub
                    End If


                    FileOpen(1, NewSTMFileSourcePath, OpenMode.Input)

                    ' The trimmed first line is the storm header shown in the prompts; the second
                    ' line carries the basin codes.
                    HeaderString = Trim(LineInput(1))
                    ThisFile = LineInput(1)
                    ' Each code is the character's code minus 32, so a space gives 0 and "A" (65)
                    ' gives 33; a second line shorter than 12 characters makes Asc fail on an
                    ' empty string, and the outer catch reports it.
                    BasinID = Asc(Mid(ThisFile, 10, 1)) - 32
                    SubBasinID = Asc(Mid(ThisFile, 12, 1)) - 32

                    FileClose()

                    ' The basin name and destination folder used below are the values held after
                    ' this call.
                    GetFileBasin(BasinID, SubBasinID, Basin, ASTMFilePath, BasinIndex)

                    NewSTMFileDestinationPath = ASTMFilePath & "\" & NewSTMFile

                    ' Dir returns an empty string when nothing matches, so a non-empty result
                    ' means the destination file already exists.
                    FileExists = Dir(NewSTMFileDestinationPath)

                    If FileExists <> "" Then

                        UserQ = "Exercise file " & NewSTMFile & " for " & HeaderString & " exists...overwrite?"

                        UserAnswer = MsgBox(UserQ, MsgBoxStyle.YesNo)
                        If UserAnswer = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    End If

                    FileCopy(NewSTMFileSourcePath, NewSTMFileDestinationPath)

                    UserQ = "The file " & NewSTMFile & " for storm " & HeaderString & " has been" & vbCrLf
                    UserQ = UserQ & " imported to Archives...Exercise.." & Basin & " Folder...."


                    MsgBox(UserQ)
                    ' The archive tree is rebuilt so the copied file shows up under its basin.
                    InitializeArchiveTreeView()
                Else
                    Exit Sub
                End If

            End With

        Catch ex As Exception
            ' Closes file number 1 in case the failure happened while the source file was open.
            FileClose(1)
            MsgBox("There was an error importing the StormPlot file." & CRLF(2) & "Error: " & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Copies the saved legend choices into the map's legend items.
    ''' </summary>
    Private Sub InitializeFormDataItems()

        LegendItemsFromUserSettings(_mapMaster.LegendItems)

    End Sub

    ''' <summary>
    ''' The new node gets the given text and tag and is appended at the end of parentNode's
    ''' children.
    ''' </summary>
    Private Sub InsertChildNode(ByVal nodeText As String, ByVal nodeTag As String, ByVal parentNodeText As String, ByVal parentNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv)


        Dim NewNode As New Syncfusion.Windows.Forms.Tools.TreeNodeAdv


        NewNode.Text = nodeText
        NewNode.Tag = nodeTag

        parentNode.Nodes.Add(NewNode)

    End Sub

    ''' <summary>
    ''' Returns False as soon as one bound is crossed; a storm exactly on an edge counts as in view
    ''' because every comparison is strict.
    ''' </summary>
    Private Function IsCurrentStormInView(ByVal theStorm As Storm) As Boolean

        Dim stormLat As Single = theStorm.SelectedAdvisory.CurrentLocation.Lat
        ' Longitude is negated for the map's X, as in ZoomMapToStorm.
        Dim stormLon As Single = -theStorm.SelectedAdvisory.CurrentLocation.Lon

        'check latitude
        If stormLat > StormMap.CurrentExtent.UpperLeftPoint.Y Then Return False
        If stormLat < StormMap.CurrentExtent.LowerLeftPoint.Y Then Return False

        'check longitude
        If stormLon > StormMap.CurrentExtent.UpperRightPoint.X Then Return False
        If stormLon < StormMap.CurrentExtent.LowerLeftPoint.X Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Leaves the legend unchanged when no settings are loaded; otherwise ten legend flags are
    ''' copied one to one.
    ''' </summary>
    Private Sub LegendItemsFromUserSettings(ByVal legendItems As MapLegendItems)

        If CurrentSetupSettings Is Nothing Then Exit Sub

        legendItems.NHCDisclaimer = CurrentSetupSettings.LegendItems.NHCDisclaimer
        legendItems.StormFeatures = CurrentSetupSettings.LegendItems.StormFeatures
        legendItems.StormInfo = CurrentSetupSettings.LegendItems.StormInfo
        legendItems.WatchesAndWarnings = CurrentSetupSettings.LegendItems.WatchesAndWarnings
        legendItems.WindProbabilities = CurrentSetupSettings.LegendItems.WindProbabilities
        legendItems.WindSpeeds = CurrentSetupSettings.LegendItems.WindSpeeds
        legendItems.Rain = CurrentSetupSettings.LegendItems.Rain
        legendItems.FloodOutlook = CurrentSetupSettings.LegendItems.FloodOutlook
        legendItems.RiverGages = CurrentSetupSettings.LegendItems.RiverGages
        legendItems.WindDecay = CurrentSetupSettings.LegendItems.WindDecay

        ' Range marks and wind tags are written to _mapMaster's display settings directly,
        ' whichever legend object was passed in.
        _mapMaster.MapDisplaySettings.DisplayRangeMarks = CurrentSetupSettings.Range_Mark.Display
        _mapMaster.MapDisplaySettings.DisplayWindTags = CurrentSetupSettings.DisplayWindTags

    End Sub

#End Region

End Class
