' Keeps the form's map state, config backups and settings trees in step. It removes the wind tag
' nearest the last map click from the active or archive tag list. It copies cfg files and an
' archive text file into a backup folder, and stores the display values and the current storm's
' forecast track in form fields. It also sets check and option states in two Syncfusion
' TreeViewAdv settings trees. SelectGeneralCheckBoxItems and SelectLegendCheckboxItems do this by
' calling the recursive SelectCheckBoxItem, passing a node text and an optional path of parent
' node texts.
Imports Syncfusion.Windows.Forms.Tools

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    Private Sub RemoveNearestTag()
        ' Each tag's distance is half the sum of the absolute latitude and longitude gaps to the
        ' click. For example, a click at (25, -80) and a tag at (26, -82) give (1 + 2) / 2 = 1.5.
        Dim ClosestDistanceSoFar As Decimal = 9999
        Dim ClosestSoFar As Decimal
        Dim ClosestWindTag As Wind_Tag = Nothing
        Dim ClosestIsArchive As Boolean = False
        If activeStorms.Display = True Then
            ' Active tags are scanned first, and the test is a strict less-than. A tie keeps the
            ' earlier tag, so an archive tag at the same distance as an active one does not
            ' replace it.
            For Each WT As Wind_Tag In CurrentSetupSettings.WindTagsActive
                ClosestSoFar = (Math.Abs(_mapMaster.LastClickedPosition.Lat - WT.Lat) + Math.Abs(_mapMaster.LastClickedPosition.Lon - WT.Lon)) / 2
                If ClosestSoFar < ClosestDistanceSoFar Then
                    ClosestDistanceSoFar = ClosestSoFar
                    ClosestWindTag = WT
                End If
            Next
        End If

        If archiveStorms.Display = True Then
            ' ClosestIsArchive is never set back to False here. That holds because this loop runs
            ' last: once an archive tag wins, any later winner is also an archive tag.
            For Each WT As Wind_Tag In CurrentSetupSettings.WindTagsArchive
                ClosestSoFar = (Math.Abs(_mapMaster.LastClickedPosition.Lat - WT.Lat) + Math.Abs(_mapMaster.LastClickedPosition.Lon - WT.Lon)) / 2
                If ClosestSoFar < ClosestDistanceSoFar Then
                    ClosestDistanceSoFar = ClosestSoFar
                    ClosestWindTag = WT
                    ClosestIsArchive = True
                End If
            Next
        End If

        ' 9999 is the starting distance. If the lists are empty, or every tag is at 9999 or
        ' more, nothing is removed.
        If ClosestDistanceSoFar < 9999 Then
            ' The removal comes after the For Each loops have finished, because changing a list
            ' inside its loop would break its enumerator.
            If ClosestIsArchive Then
                ' The removal targets the list the winning tag came from. If neither Display flag
                ' is set, both loops are skipped and nothing is removed.
                CurrentSetupSettings.WindTagsArchive.Remove(ClosestWindTag)
            Else
                CurrentSetupSettings.WindTagsActive.Remove(ClosestWindTag)
            End If
        End If
    End Sub

    Private Sub SaveCurrentConfig()

        Dim SourceName As String = ""
        Dim SourceFileSpec As String = ""
        Dim DestinationFileSpec As String = ""
        '
        ' saves the current HURREVAC.CFG file to the backup configuration folder
        ' and saves the ARCHIVE9999.TXT file to the backup configuration 
        ' directory.
        SourceFileSpec = Folders.HurrevacAppDataDirectory & "\" & "*.cfg"
        ' Dir is used here only to test whether the backup folder holds any normal file. An empty
        ' result leads to MkDir. If the folder exists but holds no normal files, MkDir throws and
        ' the empty Catch absorbs it.
        DestinationFileSpec = Folders.HurrevacAppDataBackupDirectory & "\" & "*.*"
        Try
            SourceName = Microsoft.VisualBasic.Dir(DestinationFileSpec, FileAttribute.Normal)  ' Retrieve the first entry.
            If SourceName = "" Then
                ' Backup directory doesn't already exist, so create it.
                MkDir(Folders.HurrevacAppDataBackupDirectory)
            End If
        Catch ex As Exception
        End Try
        Try
            ' Dir called with a pattern starts a new search, and Dir() with no arguments returns
            ' the next match of that same search. Nothing inside the loop may call Dir with a
            ' pattern, or the cfg enumeration would restart on the new pattern.
            SourceName = Microsoft.VisualBasic.Dir(SourceFileSpec, FileAttribute.Normal)  ' Retrieve the first entry.
            ' Jumps past the copy loop when the app data folder has no cfg files.
            If SourceName = "" Then GoTo SkipCFG
            Do While Not SourceName = ""  ' Start the loop.
                SourceFileSpec = Folders.HurrevacAppDataDirectory & "\" & SourceName
                ' The backup copy keeps the source file name, so each cfg file maps one to one
                ' into the backup folder.
                DestinationFileSpec = Folders.HurrevacAppDataBackupDirectory & "\" & SourceName
                ' If one copy throws, that file is skipped and the remaining cfg files are still
                ' backed up.
                Try
                    FileCopy(SourceFileSpec, DestinationFileSpec)
                Catch copyEx As Exception
                End Try
                SourceName = Microsoft.VisualBasic.Dir()   ' Get next entry.
            Loop
SkipCFG:
        Catch ex As Exception
            ' it doesn't exist, so exit with no worries...
        End Try
        Try
            'save the ARCHIVE9999.TXT IF IT EXISTS TO BACKUP
            DestinationFileSpec = Folders.HurrevacAppDataBackupDirectory & "\" & "archive9999.txt"
            SourceFileSpec = Folders.HurrevacAppDataDirectory & "\" & "archive9999.txt"
            ' Dir returns an empty string when the archive file is absent, so the copy is made
            ' only when the file exists.
            SourceName = Microsoft.VisualBasic.Dir(SourceFileSpec, FileAttribute.Normal)  ' Retrieve the first entry.
            If Not SourceName = "" Then FileCopy(SourceFileSpec, DestinationFileSpec)
        Catch ex As Exception
            ' it doesn't exist, so exit with no worries...
        End Try
    End Sub

    Private Sub SaveExistingDisplayValues()
        ' do not save these on the hurrevac.cfg file...
        ' save them in memory and then restore before exiting program...
        SavedOtherWantedItems = OtherWantedItems
        ' These fields hold the values as they are at this call. A second call before they are
        ' restored replaces them with whatever is current then.
        SavedAnalyzedStorm_WantedItems = AnalyzedStorm_WantedItems
        SavedStormInfoLabelLocation = StormInfoLabelLocation
        SavedLabelsWanted = LabelsWanted
        LastWindDisplayType = WindDisplayType
        ' The flag marks the saved fields as pending, so that the code which restores them knows
        ' there is something to put back.
        DisplayValuesNeedRestoring = True
    End Sub


    Private Sub SaveOriginalTrack()
        ' Reads the storm record selected by CurrentStormThisRecord, so that index must point at a
        ' valid Advisory1 entry before the call.
        OriginalTrackName = Advisory1(CurrentStormThisRecord).StormName
        ' OriginalTrack slots 1 to 8 hold, in order, the initial position and the 12, 24, 36, 48,
        ' 72, 96 and 120 hour forecast points. Slot 0 is not written.
        OriginalTrack(1).Lat = Advisory1(CurrentStormThisRecord).InitLat
        OriginalTrack(1).Lon = Advisory1(CurrentStormThisRecord).InitLon
        OriginalTrack(2).Lat = Advisory1(CurrentStormThisRecord).F12HrLat
        OriginalTrack(2).Lon = Advisory1(CurrentStormThisRecord).F12HrLon
        OriginalTrack(3).Lat = Advisory1(CurrentStormThisRecord).F24HrLat
        OriginalTrack(3).Lon = Advisory1(CurrentStormThisRecord).F24HrLon
        OriginalTrack(4).Lat = Advisory1(CurrentStormThisRecord).F36HrLat
        OriginalTrack(4).Lon = Advisory1(CurrentStormThisRecord).F36HrLon
        OriginalTrack(5).Lat = Advisory1(CurrentStormThisRecord).F48HrLat
        OriginalTrack(5).Lon = Advisory1(CurrentStormThisRecord).F48HrLon
        OriginalTrack(6).Lat = Advisory1(CurrentStormThisRecord).F72HrLat
        OriginalTrack(6).Lon = Advisory1(CurrentStormThisRecord).F72HrLon
        OriginalTrack(7).Lat = Advisory1(CurrentStormThisRecord).F96HrLat
        OriginalTrack(7).Lon = Advisory1(CurrentStormThisRecord).F96HrLon
        OriginalTrack(8).Lat = Advisory1(CurrentStormThisRecord).F120HrLat
        OriginalTrack(8).Lon = Advisory1(CurrentStormThisRecord).F120HrLon

    End Sub

    ''' <summary>
    ''' Node texts are matched without regard to case or surrounding spaces. With no parent path,
    ''' the search runs over the root nodes or the children of parentNode. With a path, it matches
    ''' the first name, drops it and recurses one level down. If no branch returns, the function
    ''' gives the Boolean default False.
    ''' </summary>
    Private Function SelectCheckBoxItem(ByVal theTree As TreeViewAdv, ByVal parentNodes() As String, ByVal nodeText As String, ByVal checked As Boolean, ByVal parentNode As TreeNodeAdv) As Boolean
        If (parentNodes Is Nothing OrElse parentNodes.Length = 0) AndAlso parentNode Is Nothing Then
            ' looking at the beginning of the tree...so High Level...
            For Each ANode As TreeNodeAdv In theTree.Nodes
                ' Nodes without a checkbox act as option (radio) items. Each one passed before the
                ' match has Optioned cleared, and the matched node is then optioned.
                If Not ANode.ShowCheckBox Then ANode.Optioned = False
                If ANode.Text.Trim.ToLower = nodeText.Trim.ToLower Then
                    If ANode.ShowCheckBox Then
                        ANode.Checked = checked
                    Else
                        ANode.Optioned = checked
                        ANode.Checked = checked
                        theTree.Refresh()
                    End If
                    ' Returns at the first match, so root nodes after it are neither cleared nor
                    ' compared.
                    Return True
                End If
            Next
        ElseIf parentNode Is Nothing AndAlso parentNodes.Length > 0 Then
            ' look recursively through all child nodes...
            For Each AParentNode As TreeNodeAdv In theTree.Nodes
                ' Only a node whose text matches the first parent name is descended into. A False
                ' result from the recursion lets the loop try later nodes with the same text.
                If AParentNode.Text.Trim.ToLower = parentNodes(0).Trim.ToLower Then
                    If parentNodes.Length <= 1 Then
                        Dim found As Boolean = SelectCheckBoxItem(theTree, Nothing, nodeText, checked, AParentNode)
                        If found Then Return True
                    Else
                        ' The new array holds the path without its first name. For example,
                        ' {"annotation", "map legends"} becomes {"map legends"}, a 0-to-0 array.
                        Dim lessParents(0 To parentNodes.Length - 2) As String
                        For i As Integer = 1 To parentNodes.Length - 1
                            lessParents(i - 1) = parentNodes(i)
                        Next
                        Dim found As Boolean = SelectCheckBoxItem(theTree, lessParents, nodeText, checked, AParentNode)
                        If found Then Return True
                    End If
                End If
            Next
        ElseIf (parentNodes Is Nothing OrElse parentNodes.Length = 0) AndAlso parentNode IsNot Nothing Then
            ' All children are scanned with no early exit. Every child whose text matches is
            ' updated, and every non-checkbox child has Optioned cleared first.
            For Each childNode As TreeNodeAdv In parentNode.Nodes
                If Not childNode.ShowCheckBox Then childNode.Optioned = False
                If childNode.Text.Trim.ToLower = nodeText.Trim.ToLower Then
                    If childNode.ShowCheckBox Then
                        childNode.Checked = checked
                    Else
                        childNode.Optioned = checked
                        childNode.Checked = checked
                        theTree.Refresh()
                    End If
                End If
            Next
            ' This branch returns True whether or not any child matched. A caller that reaches it
            ' therefore stops at the first parent whose text matches, even if the leaf is missing
            ' there.
            Return True
        ElseIf parentNodes.Length > 0 AndAlso parentNode IsNot Nothing Then
            For Each childNode As TreeNodeAdv In parentNode.Nodes
                ' Same descent as the root-level path branch, applied to the children of
                ' parentNode. For example, "map legends" is looked up under "annotation".
                If childNode.Text.Trim.ToLower = parentNodes(0).Trim.ToLower Then
                    If parentNodes.Length <= 1 Then
                        Dim found As Boolean = SelectCheckBoxItem(theTree, Nothing, nodeText, checked, childNode)
                        If found Then Return True
                    Else
                        Dim lessParents(0 To parentNodes.Length - 2) As String
                        For i As Integer = 1 To parentNodes.Length - 1
                            lessParents(i - 1) = parentNodes(i)
                        Next
                        Dim found As Boolean = SelectCheckBoxItem(theTree, lessParents, nodeText, checked, childNode)
                        If found Then Return True
                    End If
                End If
            Next
        End If
    End Function

    Private Sub SelectGeneralCheckBoxItems(ByVal theTree As TreeViewAdv)

        ' Each setting value is passed through as given, so a False setting unchecks the node as
        ' well as a True one checking it.
        SelectCheckBoxItem(theTree, Nothing, "wind probabilities", _mapMaster.MapDisplaySettings.DisplayWindProbabilities, Nothing)
        SelectCheckBoxItem(theTree, Nothing, "rain", _mapMaster.MapDisplaySettings.DisplayRain, Nothing)
        ' Flood outlook and river gages are found under a "rivers" node. The other items are
        ' matched among the root nodes only.
        SelectCheckBoxItem(theTree, New String() {"rivers"}, "flood outlook", _mapMaster.MapDisplaySettings.DisplayFloods, Nothing)
        SelectCheckBoxItem(theTree, New String() {"rivers"}, "river gages", _mapMaster.MapDisplaySettings.DisplayRiverGages, Nothing)
        SelectCheckBoxItem(theTree, Nothing, "tide gages", _mapMaster.MapDisplaySettings.DisplayTides, Nothing)

    End Sub

    Private Sub SelectLegendCheckboxItems()
        ' Both trees get the same legend states. When either object is Nothing, the Else branch
        ' applies a fixed default set instead.
        If CurrentSetupSettings IsNot Nothing AndAlso CurrentSetupSettings.LegendItems IsNot Nothing Then
            ' Only flags that are True are passed on. A False legend flag leaves its node in
            ' whatever state the tree already had, so this branch never unchecks anything.
            If CurrentSetupSettings.LegendItems.NHCDisclaimer Then
                SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "nhc disclaimer", True, Nothing)
                SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "nhc disclaimer", True, Nothing)
            End If
            If CurrentSetupSettings.LegendItems.StormFeatures Then
                SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "storm features", True, Nothing)
                SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "storm features", True, Nothing)
            End If
            If CurrentSetupSettings.LegendItems.StormInfo Then
                SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "storm information", True, Nothing)
                SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "storm information", True, Nothing)
            End If
            If CurrentSetupSettings.LegendItems.WatchesAndWarnings Then
                SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "watches-warnings", True, Nothing)
                SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "watches-warnings", True, Nothing)
            End If
            If CurrentSetupSettings.LegendItems.WindProbabilities Then
                SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "wind probabilities", True, Nothing)
                SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "wind probabilities", True, Nothing)
            End If
            If CurrentSetupSettings.LegendItems.WindSpeeds Then
                SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "wind speeds", True, Nothing)
                SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "wind speeds", True, Nothing)
            End If
            If CurrentSetupSettings.LegendItems.Rain Then
                SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "rain", True, Nothing)
                SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "rain", True, Nothing)
            End If
            If CurrentSetupSettings.LegendItems.FloodOutlook Then
                SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "flood outlook", True, Nothing)
                SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "flood outlook", True, Nothing)
            End If
            If CurrentSetupSettings.LegendItems.RiverGages Then
                SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "river gages", True, Nothing)
                SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "river gages", True, Nothing)
            End If
            If CurrentSetupSettings.LegendItems.WindDecay Then
                SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "wind decay", True, Nothing)
                SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "wind decay", True, Nothing)
            End If
        Else
            ' The defaults leave the NHC disclaimer unchecked and check every other legend item in
            ' both trees.
            SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "nhc disclaimer", False, Nothing)
            SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "nhc disclaimer", False, Nothing)
            SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "storm features", True, Nothing)
            SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "storm features", True, Nothing)
            SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "storm information", True, Nothing)
            SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "storm information", True, Nothing)
            SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "watches-warnings", True, Nothing)
            SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "watches-warnings", True, Nothing)
            SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "wind probabilities", True, Nothing)
            SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "wind probabilities", True, Nothing)
            SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "wind speeds", True, Nothing)
            SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "wind speeds", True, Nothing)
            SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "rain", True, Nothing)
            SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "rain", True, Nothing)
            SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "flood outlook", True, Nothing)
            SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "flood outlook", True, Nothing)
            SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "river gages", True, Nothing)
            SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "river gages", True, Nothing)
            SelectCheckBoxItem(ActiveSettingsTreeView, New String() {"annotation", "map legends"}, "wind decay", True, Nothing)
            SelectCheckBoxItem(ArchiveSettingsTreeView, New String() {"annotation", "map legends"}, "wind decay", True, Nothing)
        End If

    End Sub


End Class
