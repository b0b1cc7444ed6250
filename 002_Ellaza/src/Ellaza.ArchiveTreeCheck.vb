' Responds to a check or uncheck on the archive tree and loads or removes the matching archived
' data on the storm map. It first walks up from the clicked node to a year, Favorites or Exercise
' node. For that node it loads the year's archive file, or computes the yearly plot for years
' before 1995, with at most one load every two seconds. It then marks matching archive storms as
' selected and displayed. Last, it handles the rain, river gage, flood outlook, wind probability
' and tide gage leaves, which ask for a saved file and set map display flags. The main timer is
' paused for the whole call and restored on every exit, and the three stages are joined by labels
' and GoTo.
Option Explicit On

Imports System.Threading
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports GemBox.Spreadsheet
Imports Syncfusion
Imports System.IO
Imports System.Resources
Imports System.Threading.Thread
Imports EO.Pdf
Imports ThinkGeo.MapSuite.Core

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    'handles user clicking on archive tree--tryint to find all associated data with that year or storm and load it to be shown in the app form
    Private Sub ArchiveTreeView_AfterCheck(ByVal sender As Object, ByVal e As TreeNodeAdvEventArgs) Handles ArchiveTreeView.AfterCheck
        ' Set True when any level of the parent walk reads as a year from 1851 to 1994, and never
        ' reset during the call. It sends the year stage to the yearly plot instead of the archive
        ' file, and it makes the storm loop take every archive storm.
        Dim CheckParentNodeOnly As Boolean
        Dim WantedTreeNode As TreeNodeAdv
        ' Static, so it keeps its value between calls. It starts at Date's minimum value, so the
        ' first year load always passes the two-second test.
        Static LastTime As Date
        ' Static timestamp that limits how often the checked storm node becomes the selected node.
        ' It starts at Date's minimum value, so the first check always selects.
        Static TimeSinceLastRecentered As Date

        ' This flag is True while sibling checkboxes are being changed below. Any AfterCheck
        ' raised by those changes returns here before the timer or cursor is touched.
        If UncheckingOtherYears Then
            Exit Sub
        End If

        'Get currently selected treeview node
        WantedTreeNode = e.Node

        'check whether this is year node
        Dim StormArchiveTreeSelected As String = String.Empty
        Dim CurrentTreeNode As TreeNodeAdv
        Dim TopTreeNode As TreeNodeAdv
        Dim OldMainTimerVal As Boolean
        ' Saved so that every exit can put the timer back as it was, rather than always turning it
        ' on. Any new exit path must restore it and call WaitCursorOff as well.
        OldMainTimerVal = MainTimer.Enabled
        'make sure we don't allow the main timer to function while computing the archive graphs
        MainTimer.Enabled = False
        ' This value is not restored on exit, so the archive plotting mode stays in force after
        ' this handler.
        PlotIsForActives = False 'make sure the archive graphing routines aren't thinking we are doing actives currently.
        Call WaitCursorOn()

        'determine if the node is a base level year/category node or a storm node
        TopTreeNode = WantedTreeNode
        CurrentTreeNode = WantedTreeNode

        Try
            ' When the event's action is Unknown, the parent walk, the storm loop and the leaf
            ' handling are all skipped. Only the closing FinalizeMap, timer restore and cursor
            ' reset at the end run.
            If Not e.Action = TreeViewAdvAction.Unknown Then
                Dim ParentSearchNode As TreeNodeAdv = WantedTreeNode
' Loop target for the walk up the tree. Each pass examines one ancestor's text, starting with the
' clicked node itself.
RedoForParentNode:
                Dim HurricaneArchiveSource As String = ParentSearchNode.Text

                ' Any node under a historical branch ends the handler at once, after restoring the
                ' timer and cursor.
                If InStr(LCase(HurricaneArchiveSource), "historical") > 0 Then

                    'we can't do an historical category plot; make that clear
                    MainTimer.Enabled = OldMainTimerVal
                    Call WaitCursorOff()
                    Exit Sub

                ElseIf InStr(LCase(HurricaneArchiveSource), "rain/rivers/tides") > 0 Then
                    'we don't deal with these archive items here so skip to the leaf node handling
                    GoTo CheckLeafNodeClicked
                Else
                    ' Padding with spaces lets the later InStr match only a whole entry. For
                    ' example, " 200 " cannot be found inside "2005", but " 2005 " can be found in
                    ' a list where entries are separated by spaces.
                    StormArchiveTreeSelected = " " & LTrim(RTrim(HurricaneArchiveSource)) & " "
                End If

                'find the checked node value--might need to check whether current node is a parent node first!
                If Val(StormArchiveTreeSelected) < 1995 And Val(StormArchiveTreeSelected) > 1850 Then CheckParentNodeOnly = True
                'code to cover favorites branch on archive tree
                If Trim(HurricaneArchiveSource) = "Favorites" Then
                    ' Favorites and Exercise are given these pseudo-years so that the
                    ' YearsInArchiveStr test below can accept them. With them, the file name
                    ' becomes archive9999.txt or archive9998.txt.
                    StormArchiveTreeSelected = " 9999 "
                End If
                'code to cover exercise branch on archive tree
                If Trim(HurricaneArchiveSource) = "Exercise" Then
                    StormArchiveTreeSelected = " 9998 "
                End If

                'check whether this node is a year in the archive; if not, move up to its parent node
                If InStr(YearsInArchiveStr, StormArchiveTreeSelected) > 0 Then
                    ' For example, a node reading "2005" gives
                    ' HurrevacAppDataDirectory\archive2005.txt.
                    Dim NewYearsArchive As String = Folders.HurrevacAppDataDirectory & "\archive" & LTrim(RTrim(StormArchiveTreeSelected)) & ".txt"
                    LabelsWanted.YearlyPlotLegend = False

                    ' If this path equals the file loaded last time, nothing else is done for the
                    ' year, so clicking again inside the same year does not reload it.
                    If NewYearsArchive <> PreviousArchiveYearFileLoaded Then
                        ' A year-level node whose text contains "#" ends the handler here, after
                        ' restoring the timer and cursor.
                        If InStr(ParentSearchNode.Text, "#") = 0 Then

                            Dim YearSelected As String = YearOfThisArchiveFile
                            Call NoArchiveAnalysisWanted()
                            Call DeActivateAnalysisButtons()

                            ' The flag is held True only around the sibling change, so that nested
                            ' AfterCheck events exit at the top of the handler.
                            UncheckingOtherYears = True  'this prevents recursion
                            ' Favorites leaves its siblings and the other years' checkboxes as
                            ' they are. Every other year clears both.
                            If Not StormArchiveTreeSelected = " 9999 " Then Call CheckUncheckSiblings(WantedTreeNode, False) 'need to not uncheck the ones made active!
                            UncheckingOtherYears = False
                            If Not StormArchiveTreeSelected = " 9999 " Then Call ClearOtherYearsCheckBoxes(YearSelected)

                            StormMap.Refresh()

                            'Can only compute the archive data every two seconds
                            Dim ElapsedSeconds As Long = DateDiff("s", LastTime, Now)
                            LastTime = Now()

                            If ElapsedSeconds >= 2 Then

                                'get the archive file of all the storm center location fixes for the year specified, find its center location fix points, etc
                                If Not CheckParentNodeOnly Then
                                    LoadThisYearArchiveFile(NewYearsArchive)
                                Else
                                    'Display and load up the yearly plot graph page
                                    If Val(StormArchiveTreeSelected) < 1995 Then  'only display the chart for historic (prior to 1995)
                                        UncheckingOtherYears = True
                                        CheckUncheckSiblings(WantedTreeNode, False) 'need to not uncheck the ones made active!
                                        UncheckingOtherYears = False
                                    End If
                                    ' The year is passed as a number, so " 1980 " arrives as 1980.
                                    ComputeYearlyPlot(1, Val(StormArchiveTreeSelected))

                                End If 'from Not CheckParentNodeOnly

                            End If
                        Else
                            'do not allow the branches that have sub storms underneath to be selected
                            MainTimer.Enabled = OldMainTimerVal
                            Call WaitCursorOff()
                            Exit Sub
                        End If
                    End If
                Else
                    ' Moving up to the parent. At the root, Parent is Nothing, and the handler
                    ' goes on to storm handling with the last text it read.
                    ParentSearchNode = ParentSearchNode.Parent
                    If ParentSearchNode Is Nothing Then GoTo CheckIfNodeIsLeaf
                    GoTo RedoForParentNode
                End If
            End If
        Catch ex As Exception
            ' Any exception in the parent walk is only shown as a timed alert, and the handler
            ' continues with storm handling.
            TimedAlert("An error has occurred in finding parent tree node: " & ex.Message)
        End Try


' Also reached normally once the year stage finishes, so a year click also runs the storm loop
' below.
CheckIfNodeIsLeaf:
        Dim CurrentArchivedStorm As String = LCase(WantedTreeNode.Text)

        ' Before matching storms, the default archive record, the user default flag and the wanted
        ' items are reset.
        If Not e.Action = TreeViewAdvAction.Unknown Then

            'Clear out storms from stormlist that is keeping track of archive storms loaded previously
            MapHistoryArchive.DefaultRecord = -1
            'remove instance of user changing archive storm default setting
            _userSetDefault = False

            'reset current items wanted selection for the MAR2011 update of NewAppears
            _wantedItems = New ItemsDisplayed

            ' ArchiveStormStats is read from index 1 to NumberArchiveStorms, so index 0 is never
            ' examined.
            For StormInListToBeLoaded As Integer = 1 To NumberArchiveStorms Step 1

                ' AndAlso binds tighter than Or, so this reads as (name matches AndAlso basin
                ' matches) Or CheckParentNodeOnly. On a historic year click, every archive storm
                ' is therefore updated.
                If CurrentArchivedStorm = LCase(ArchiveStormStats(StormInListToBeLoaded).StormName) AndAlso
                    BasinMatch(ArchiveStormStats(StormInListToBeLoaded).Basin, WantedTreeNode.Parent.Text) Or CheckParentNodeOnly Then

                    ' The storm's selection mirrors the node, so an uncheck clears it as well.
                    ArchiveStormStats(StormInListToBeLoaded).StormSelected = WantedTreeNode.Checked

                    'select the checked storm node, at most once a second
                    If DateDiff(DateInterval.Second, TimeSinceLastRecentered, Now()) > 1 And WantedTreeNode.Checked Then

                        ArchiveTreeView.SelectedNode = WantedTreeNode
                        TimeSinceLastRecentered = Now()

                    End If

                    ' archiveStorms is keyed by the node's Tag text. The Display flag follows the
                    ' checkbox only when that key is already in the collection.
                    If archiveStorms.Contains(WantedTreeNode.Tag.ToString) Then
                        archiveStorms.Item(WantedTreeNode.Tag.ToString).Display = WantedTreeNode.Checked

                        ' On uncheck, the map layers of archiveStorms.SelectedStorm are removed,
                        ' found by its name and year, and that storm is then removed from the
                        ' collection.
                        If Not WantedTreeNode.Checked AndAlso archiveStorms.SelectedStorm IsNot Nothing Then
                            _mapMaster.RemoveStormLayers(archiveStorms.SelectedStorm().Name, archiveStorms.SelectedStorm.Year)
                            archiveStorms.Remove(archiveStorms.SelectedStorm)
                        End If
                    End If
                End If

            Next

            ' AndAlso binds tighter than OrElse. The map is refreshed for a checked level-2 node
            ' without children, or for any childless node when the walk ended at Exercise (9998).
            If WantedTreeNode.Checked AndAlso WantedTreeNode.Level = 2 AndAlso Not WantedTreeNode.HasChildren OrElse (
            StormArchiveTreeSelected.Trim = "9998" AndAlso Not WantedTreeNode.HasChildren) Then
                StormMap.Refresh()
            End If
        End If


' Also reached directly from the rain/rivers/tides branch, which skips the year and storm stages.
CheckLeafNodeClicked:
        Dim LeafNodeClicked As String = LCase(WantedTreeNode.Text)

        If Not e.Action = TreeViewAdvAction.Unknown Then

            'This code block will be called when the user is clicking on a RAIN or RIVER or TIDE sub-node from the archive tree
            Dim FileToLoad As String = ""
            ' Day nodes act as radio options. An event for the day being deselected (Optioned
            ' False) ends the handler at once. A selected day with loaded rain data redraws the
            ' map and exits.
            If InStr(LeafNodeClicked, "day 1") > 0 Then

                If WantedTreeNode.Optioned Then
                    'plots day one archived rain file
                    OtherWantedItems.RainDay1 = True
                    OtherWantedItems.RainDay2 = False
                    OtherWantedItems.RainDay3 = False
                    ArcQPFDayChosen = 1
                    If _oldRain IsNot Nothing Then _oldRain.CurrentDisplayDay = NHCProduct.RainDay.Day_1

                    ' If no archived rain file is loaded, control falls through the remaining
                    ' checks and ends at CheckIfNodeParent.
                    If _oldRain IsNot Nothing AndAlso _oldRain.ArchiveRainFileFound Then

                        _mapMaster.MapDisplaySettings.DisplayArchivedRain = True
                        Call FinalizeMap(False)
                        MainTimer.Enabled = OldMainTimerVal
                        Call WaitCursorOff()
                        Exit Sub
                    End If

                Else
                    MainTimer.Enabled = OldMainTimerVal
                    Call WaitCursorOff()
                    Exit Sub
                End If

            End If
            If InStr(LeafNodeClicked, "day 2") > 0 Then
                If WantedTreeNode.Optioned Then

                    'plots day two archived rain file
                    OtherWantedItems.RainDay1 = False
                    OtherWantedItems.RainDay2 = True
                    OtherWantedItems.RainDay3 = False
                    ArcQPFDayChosen = 2
                    If _oldRain IsNot Nothing Then _oldRain.CurrentDisplayDay = NHCProduct.RainDay.Day_2

                    If _oldRain IsNot Nothing AndAlso _oldRain.ArchiveRainFileFound Then

                        _mapMaster.MapDisplaySettings.DisplayArchivedRain = True
                        Call FinalizeMap(False)
                        MainTimer.Enabled = OldMainTimerVal
                        Call WaitCursorOff()
                        Exit Sub
                    End If

                Else
                    MainTimer.Enabled = OldMainTimerVal
                    Call WaitCursorOff()
                    Exit Sub
                End If

            End If
            If InStr(LeafNodeClicked, "day 3") > 0 Then
                If WantedTreeNode.Optioned Then
                    'plots day three archived rain file
                    OtherWantedItems.RainDay1 = False
                    OtherWantedItems.RainDay2 = False
                    OtherWantedItems.RainDay3 = True
                    ArcQPFDayChosen = 3
                    If _oldRain IsNot Nothing Then _oldRain.CurrentDisplayDay = NHCProduct.RainDay.Day_3

                    If _oldRain IsNot Nothing AndAlso _oldRain.ArchiveRainFileFound Then

                        _mapMaster.MapDisplaySettings.DisplayArchivedRain = True
                        Call FinalizeMap(False)
                        MainTimer.Enabled = OldMainTimerVal
                        Call WaitCursorOff()
                        Exit Sub
                    End If

                Else
                    MainTimer.Enabled = OldMainTimerVal
                    Call WaitCursorOff()
                    Exit Sub
                End If

            End If

            ' Matches any leaf whose text contains "rain". A check asks for a saved .qpf file, and
            ' an uncheck removes the rain layer.
            If InStr(LeafNodeClicked, "rain") > 0 Then
                If WantedTreeNode.Checked Then
                    Try
                        OpenFileDialog1.FileName = ""
                        OpenFileDialog1.InitialDirectory = Folders.RainDirectory
                        OpenFileDialog1.Title = "Open Saved Rain Forecast (.qpf) file"
                        OpenFileDialog1.Filter = "Rain Forecast files(*.qpf)|*.qpf|All Files(*.*)|*.*"
                        OpenFileDialog1.ShowDialog()
                        FileToLoad = OpenFileDialog1.FileName.Trim

                    Catch ex As Exception

                    End Try


                    'the user's choice of file is in FileToLoad
                    Select Case True
                        ' An empty file name, from a cancelled dialog or an exception caught
                        ' above, unchecks the node and goes to the common exit.
                        Case FileToLoad.Length = 0
                            ArcQPFDayChosen = 0
                            LabelsWanted.QPFLegend = False
                            WantedTreeNode.Checked = False
                            GoTo CheckIfNodeParent

                        ' Files whose path contains latest.qpf in any case are rejected with a
                        ' message, and the node is unchecked.
                        Case FileToLoad.ToLower.Contains("latest.qpf")
                            MsgBox("The LATEST.QPF file cannont be selected for archived storms.  Please select a saved rain (.qpf) file",
                                   vbInformation, "Cannont Select Latest.qpf File")
                            ArcQPFDayChosen = 0
                            LabelsWanted.QPFLegend = False
                            WantedTreeNode.Checked = False
                            GoTo CheckIfNodeParent

                        Case Else
                            'else we can work with the qpf file opened in the dialog box hopefully
                            ArcQPFDataLoaded = False
                            ' Starts at day 1, then the optioned day node shown on the map
                            ' overrides it.
                            ArcQPFDayChosen = 1
                            LabelsWanted.QPFLegend = True
                            ' _oldRain is replaced even when the file is not found. In that case
                            ' the Select ends without redrawing here, and the common exit does the
                            ' FinalizeMap.
                            _oldRain = New Rain(FileToLoad)

                            LabelsWanted.QPFLegend = True

                            If _oldRain IsNot Nothing AndAlso _oldRain.ArchiveRainFileFound Then
                                _oldRain.GetQPFData()

                                ' The day shown is taken from whichever child day node is
                                ' optioned. If none is optioned, the rain object's current day is
                                ' kept.
                                For Each ArchivedRainNode As TreeNodeAdv In e.Node.Nodes
                                    If ArchivedRainNode.Optioned Then
                                        Dim CurrentOptionedDay As String = ArchivedRainNode.Text.Trim.ToLower

                                        If CurrentOptionedDay = "day 1" Then
                                            _oldRain.CurrentDisplayDay = NHCProduct.RainDay.Day_1
                                        ElseIf CurrentOptionedDay = "day 2" Then
                                            _oldRain.CurrentDisplayDay = NHCProduct.RainDay.Day_2
                                        ElseIf CurrentOptionedDay = "day 3" Then
                                            _oldRain.CurrentDisplayDay = NHCProduct.RainDay.Day_3
                                        End If

                                    End If
                                Next
                                ' The enum value is stored in the Integer day field, so the field
                                ' and the rain object's day stay in step.
                                ArcQPFDayChosen = _oldRain.CurrentDisplayDay

                                _mapMaster.MapDisplaySettings.DisplayArchivedRain = True
                                Call FinalizeMap(False)
                                ArchiveTreeView.Cursor = System.Windows.Forms.Cursors.Default
                                MainTimer.Enabled = OldMainTimerVal
                                Call WaitCursorOff()
                                Exit Sub
                            End If


                    End Select
                Else 'the check Box was cleared!
                    'remove the rain forecast from map plot
                    ArcQPFDayChosen = 0
                    LabelsWanted.QPFLegend = False

                    _mapMaster.MapDisplaySettings.DisplayArchivedRain = False
                    Call FinalizeMap(False)
                    MainTimer.Enabled = OldMainTimerVal
                    Call WaitCursorOff()

                    _mapMaster.RemoveLayer(mapDraw_ThinkGeoV6.LayerType.ArchivedRain)
                    Exit Sub
                End If

            End If

            ' River gages, flood outlook, wind probabilities, threshold leaves and tide gages form
            ' one chain. Each matched branch finalizes the map, restores the timer and exits.
            If InStr(LeafNodeClicked, "river gages") > 0 Then

                ' The display setting follows the checkbox before the dialog opens, so a cancel
                ' does not reset it here.
                _mapMaster.MapDisplaySettings.DisplayArchivedRiverGages = WantedTreeNode.Checked

                If WantedTreeNode.Checked Then

                    Try
                        OpenFileDialog1.FileName = ""
                        OpenFileDialog1.InitialDirectory = Folders.RiversDirectory
                        OpenFileDialog1.Title = "Open Saved River Gages (.riv) file"
                        OpenFileDialog1.Filter = "River Gages files(*.riv)|*.riv|All Files(*.*)|*.*"
                        OpenFileDialog1.ShowDialog()
                        FileToLoad = OpenFileDialog1.FileName
                    Catch ex As Exception

                    End Try

                    Select Case True
                        Case FileToLoad.Length = 0
                            WantedTreeNode.Checked = False
                            GoTo CheckIfNodeParent

                        Case FileToLoad.ToLower.Contains("latest.riv")
                            MsgBox("The LATEST.RIV file cannont be selected for archived storms.  Please select a saved river gages (.riv) file",
                                   vbInformation, "Cannont Select Latest.riv File")
                            WantedTreeNode.Checked = False
                            GoTo CheckIfNodeParent

                        Case Else
                            'see if the base rivers.cfg file has been read

                            If HaveRiverGageConfig Then Call GetRiverGageData(FileToLoad)
                            _oldRiverGages = New RiverGageCollection(FileToLoad)

                            RiverGagesOn = True

                            ' Turning on archived river gages or the flood outlook switches DALMELIA
                            ' tide gages off.
                            If DALMELIATideGagesOn Then DALMELIATideGagesOn = False

                    End Select

                Else
                    RiverGagesOn = False
                    _mapMaster.RemoveLayer(mapDraw_ThinkGeoV6.LayerType.ArchivedRiverGages)
                End If
                ' Shared close for the check and uncheck cases of river gages.
                Call FinalizeMap(False)
                MainTimer.Enabled = OldMainTimerVal
                Call WaitCursorOff()
                Exit Sub

            ElseIf InStr(LeafNodeClicked, "flood outlook") > 0 Then
                If WantedTreeNode.Checked Then

                    Try
                        OpenFileDialog1.FileName = ""
                        OpenFileDialog1.InitialDirectory = Folders.FloodDirectory
                        OpenFileDialog1.Title = "Open Saved Flood Forecast (.rfo) file"
                        OpenFileDialog1.Filter = "Flood Forecast files(*.rfo)|*.rfo|All Files(*.*)|*.*"
                        OpenFileDialog1.ShowDialog()
                        FileToLoad = OpenFileDialog1.FileName

                    Catch ex As Exception

                    End Try


                    'the user's choice of file is in FileToLoad
                    Select Case True
                        Case FileToLoad.Length = 0
                            WantedTreeNode.Checked = False
                            GoTo CheckIfNodeParent

                        Case FileToLoad.ToLower.Contains("latest.rfo")
                            MsgBox("The LATEST.RFO file cannont be selected for archived storms.  Please select a saved flood forecast (.riv) file",
                                   vbInformation, "Cannont Select Latest.rfo File")
                            WantedTreeNode.Checked = False
                            GoTo CheckIfNodeParent

                        Case Else
                            ' A new Floods object replaces the previous one each time a flood file
                            ' is chosen.
                            _oldFlood = New Floods
                            _oldFlood.GetFloodData(FileToLoad)

                            FloodOutlookOn = True
                            LabelsWanted.FloodOutlookLegend = True
                            _mapMaster.MapDisplaySettings.DisplayArchivedFloods = True
                            If DALMELIATideGagesOn Then DALMELIATideGagesOn = False

                    End Select

                Else
                    'remove the flood outlook from map plot
                    FloodOutlookOn = False
                    LabelsWanted.FloodOutlookLegend = False
                    _mapMaster.MapDisplaySettings.DisplayArchivedFloods = False
                    _mapMaster.RemoveLayer(mapDraw_ThinkGeoV6.LayerType.ArchivedFloods)

                End If

                Call FinalizeMap(False)
                ArchiveTreeView.Cursor = System.Windows.Forms.Cursors.Default
                MainTimer.Enabled = OldMainTimerVal
                Call WaitCursorOff()
                Exit Sub

            ElseIf LeafNodeClicked.Trim.ToLower = "wind probabilities" Then

                'Open a file dialog requesting the user to select a zip file containing wind probabilities output data
                Me.Cursor = Cursors.WaitCursor
                _mapMaster.MapDisplaySettings.DisplayArchivedWindProbabilities = WantedTreeNode.Checked

                'display the probabilities
                If WantedTreeNode.Checked Then
                    Dim dlg As New OpenFileDialog
                    dlg.InitialDirectory = CurrentUserFolders.WindProbabilitiesDirectory

                    ' Any result other than OK unchecks the node, and the handler then closes
                    ' normally.
                    If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                        ' Only names ending in .zip (any case) or .csv (lower case) go on. Any
                        ' other file unchecks the node and leaves here.
                        If Not (dlg.SafeFileName.ToLower.EndsWith(".zip") OrElse dlg.SafeFileName.EndsWith(".csv")) Then
                            Me.Cursor = Cursors.Default
                            _mapMaster.MapDisplaySettings.DisplayArchivedWindProbabilities = False
                            WantedTreeNode.Checked = False
                            Call FinalizeMap(False)
                            MainTimer.Enabled = OldMainTimerVal
                            Call WaitCursorOff()
                            Exit Sub
                        End If

                        archiveWindProbs = True

                        Select Case True
                            Case dlg.SafeFileName.ToLower.Contains(".zip")

                                ' Example: picking C:\data\probs.zip sets windProbsDirArchive to
                                ' C:\data\probs. The zip is extracted to
                                ' WindProbabilitiesDirectory\probs, and that folder becomes the
                                ' archived location.
                                Dim FileNameRoot As String = dlg.FileName.Remove(dlg.FileName.Length - 4, 4)
                                windProbsDirArchive = FileNameRoot
                                UnzipThisFile(dlg.FileName, CurrentUserFolders.WindProbabilitiesDirectory & "\" & dlg.SafeFileName.Substring(0, dlg.SafeFileName.Length - 4), False)
                                _basicItemsStorm.ArchivedWindProbsLocation = CurrentUserFolders.WindProbabilitiesDirectory & "\" & dlg.SafeFileName.Substring(0, dlg.SafeFileName.Length - 4)

                                ' This needs at least three child nodes, in the order 34, 50 and
                                ' 64 kt. If none is optioned, the current threshold is kept.
                                Select Case True
                                    Case WantedTreeNode.Nodes(0).Optioned
                                        archiveStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.TropicalStorm
                                    Case WantedTreeNode.Nodes(1).Optioned
                                        archiveStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.StrongTropicalStorm
                                    Case WantedTreeNode.Nodes(2).Optioned
                                        archiveStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.Hurricane
                                End Select

                                _mapMaster.MapDisplaySettings.DisplayArchivedWindProbabilities = True

                            ' The tag is looked for in the full path, case-sensitively, with _34k
                            ' tested first, then _50k, then _64k. The matching threshold is forced
                            ' onto the child radio nodes.
                            Case dlg.FileName.Contains("_34k")
                                ' This strips the file name and its separator. For example,
                                ' C:\data\probs_34k.csv gives C:\data, so the folder holding the
                                ' csv becomes the location.
                                Dim FileNameRoot As String = dlg.FileName.Remove(dlg.FileName.Length - dlg.SafeFileName.Length - 1, dlg.SafeFileName.Length + 1)
                                windProbsDirArchive = FileNameRoot
                                _basicItemsStorm.ArchivedWindProbsLocation = FileNameRoot
                                archiveStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.TropicalStorm

                                WantedTreeNode.Nodes(2).Optioned = False
                                WantedTreeNode.Nodes(1).Optioned = False
                                WantedTreeNode.Nodes(0).Optioned = True

                                _mapMaster.MapDisplaySettings.DisplayArchivedWindProbabilities = True

                            Case dlg.FileName.Contains("_50k")
                                Dim FileNameRoot As String = dlg.FileName.Remove(dlg.FileName.Length - dlg.SafeFileName.Length - 1, dlg.SafeFileName.Length + 1)
                                windProbsDirArchive = FileNameRoot
                                archiveStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.StrongTropicalStorm
                                _basicItemsStorm.ArchivedWindProbsLocation = FileNameRoot

                                WantedTreeNode.Nodes(0).Optioned = False
                                WantedTreeNode.Nodes(2).Optioned = False
                                WantedTreeNode.Nodes(1).Optioned = True

                                _mapMaster.MapDisplaySettings.DisplayArchivedWindProbabilities = True

                            Case dlg.FileName.Contains("_64k")
                                Dim FileNameRoot As String = dlg.FileName.Remove(dlg.FileName.Length - dlg.SafeFileName.Length - 1, dlg.SafeFileName.Length + 1)
                                windProbsDirArchive = FileNameRoot
                                archiveStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.Hurricane
                                _basicItemsStorm.ArchivedWindProbsLocation = FileNameRoot

                                WantedTreeNode.Nodes(0).Optioned = False
                                WantedTreeNode.Nodes(1).Optioned = False
                                WantedTreeNode.Nodes(2).Optioned = True

                                _mapMaster.MapDisplaySettings.DisplayArchivedWindProbabilities = True

                            ' A csv without a threshold tag changes neither the location nor the
                            ' threshold. archiveWindProbs is still True, and the display flag
                            ' still follows the checkbox.
                            Case Else 'NOT a correct csv file zip or csv file selected
                        End Select

                    Else 'did not select a proper file
                        WantedTreeNode.Checked = False
                    End If

                Else 'box was unchecked
                    _mapMaster.MapDisplaySettings.DisplayArchivedWindProbabilities = False
                    _mapMaster.RemoveLayer(mapDraw_ThinkGeoV6.LayerType.ArchivedWindProbs)
                End If

                Call FinalizeMap(False)
                MainTimer.Enabled = OldMainTimerVal
                Call WaitCursorOff()

                Exit Sub

            ElseIf LeafNodeClicked.Trim.ToLower = "34 kt / 39 mph" Then

                If WantedTreeNode.Optioned Then
                    archiveStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.TropicalStorm

                End If

                'display the probabilities
                If WantedTreeNode.Optioned AndAlso WantedTreeNode.Parent.Checked Then
                    _basicItemsStorm.DisplayArchivedWindProbs = True
                    archiveWindProbs = True

                End If

                Call FinalizeMap(False)
                MainTimer.Enabled = OldMainTimerVal
                Call WaitCursorOff()

                Exit Sub

            ElseIf LeafNodeClicked.Trim.ToLower = "50 kt / 58 mph" Then
                If WantedTreeNode.Optioned Then
                    archiveStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.StrongTropicalStorm
                End If

                'display the probabilities
                If WantedTreeNode.Optioned AndAlso WantedTreeNode.Parent.Checked Then
                    _basicItemsStorm.DisplayArchivedWindProbs = True
                    archiveWindProbs = True

                End If
                Call FinalizeMap(False)
                MainTimer.Enabled = OldMainTimerVal
                Call WaitCursorOff()

                Exit Sub

            ElseIf LeafNodeClicked.Trim.ToLower = "64 kt / 74 mph" Then
                If WantedTreeNode.Optioned Then
                    archiveStorms.CurrentWindProbabilitiesSelected = NHCProduct.WindStrenghKts.Hurricane
                End If
                'display the probabilities
                If WantedTreeNode.Optioned AndAlso WantedTreeNode.Parent.Checked Then
                    _basicItemsStorm.DisplayArchivedWindProbs = True
                    archiveWindProbs = True

                End If
                Call FinalizeMap(False)
                MainTimer.Enabled = OldMainTimerVal
                Call WaitCursorOff()

                Exit Sub

            ElseIf InStr(LeafNodeClicked, "tide gages") > 0 Then
                If WantedTreeNode.Checked Then

                    Try
                        OpenFileDialog1.FileName = ""
                        OpenFileDialog1.InitialDirectory = Folders.TidesDirectory
                        OpenFileDialog1.Title = "Open Saved Tide Gages (.tid) file"
                        OpenFileDialog1.Filter = "Tide Gages Files(*.tid)|*.tid|All Files(*.*)|*.*"
                        OpenFileDialog1.ShowDialog()
                        FileToLoad = OpenFileDialog1.FileName

                    Catch ex As Exception

                    End Try


                    'the user's choice of file is in FileToLoad
                    Select Case True
                        ' On cancel, the old-file mode and the archived tide display are cleared
                        ' before going to the common exit.
                        Case FileToLoad.Length = 0
                            LoadOldDALMELIATideFile = False
                            WantedTreeNode.Checked = False
                            'remove the tide gages from map plot
                            _mapMaster.MapDisplaySettings.DisplayArchivedTides = False
                            GoTo CheckIfNodeParent

                        Case FileToLoad.ToLower.Contains("latest.tid")
                            MsgBox("The LATEST.TID file cannont be selected for archived storms.  Please select a saved tide gages (.tid) file",
                                   vbInformation, "Cannont Select Latest.tid File")
                            WantedTreeNode.Checked = False
                            'remove the tide gages from map plot
                            _mapMaster.MapDisplaySettings.DisplayArchivedTides = False
                            GoTo CheckIfNodeParent

                        Case Else
                            LoadOldDALMELIATideFile = True
                            DALMELIATideGagesOn = True
                            DALMELIATidesLoaded = False

                            ' The first call reads a partial config when the gage locations are
                            ' not loaded yet. DALMELIATidesLoaded was cleared above, so the full read
                            ' follows unless that first call set it. LoadOldDALMELIATideFile is True
                            ' only across these calls.
                            If Not DALMELIATideLocsLoaded Then
                                GetFullDALMELIATideConfig = False
                                GetDALMELIATidesConfig(FileToLoad)
                            End If

                            If Not DALMELIATidesLoaded Then
                                GetFullDALMELIATideConfig = True
                                GetDALMELIATidesConfig(FileToLoad)
                            End If

                            LoadOldDALMELIATideFile = False
                            _mapMaster.MapDisplaySettings.DisplayArchivedTides = True
                            ' The chosen tide file path is kept in _archivedTidesFile.
                            _archivedTidesFile = FileToLoad
                    End Select

                Else

                    DALMELIATideGagesOn = False
                    LoadOldDALMELIATideFile = False
                    _mapMaster.MapDisplaySettings.DisplayArchivedTides = False

                    _mapMaster.RemoveLayer(mapDraw_ThinkGeoV6.LayerType.ArchivedTides)
                End If

                Call FinalizeMap(False)
                MainTimer.Enabled = OldMainTimerVal
                Call WaitCursorOff()
                Exit Sub

            End If
        End If
' Common exit, reached by GoTo after a cancelled or rejected file, by falling through when no
' branch exits, and when the event's action is Unknown.
CheckIfNodeParent:
        Call FinalizeMap(False)
        MainTimer.Enabled = OldMainTimerVal
        Call WaitCursorOff()
    End Sub

End Class
