' Event handlers for the storm archive tree and the two settings trees on the main map form.
' Selecting a checked storm node climbs the tree to find its year, then matches the storm in the
' archive tables by name and basin. If its track file is missing or short it is downloaded, and
' then it is loaded, computed, plotted and zoomed to. Unchecking the node removes its layers
' instead. Expand and collapse events set _expandCollapse, and the next AfterSelect consumes it so
' that toggling a node does not reload a storm. The settings trees pass checks and selections to
' shared settings routines unless SettingMenuValues is set, open "web resources" links, and show
' or hide their collapse buttons.
Imports System.Drawing.Drawing2D
Imports ThinkGeo.MapSuite.DesktopEdition
Imports ThinkGeo.MapSuite.Core

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

#Region "Treeview Menu Handling"
#Region "Archive"
    ''' <summary>
    ''' Walks the direct children of treeNode. A child with its own children takes nodeChecked. If
    ''' its text matches an archive storm name, ignoring case, within 1..NumberArchiveStorms, that
    ''' storm's StormSelected follows the check and the storm's own children are unchecked.
    ''' Otherwise the method recurses, so grouping levels pass the check down until storm-level
    ''' nodes are reached. Leaf children never receive nodeChecked; only a leaf whose text equals
    ''' the first child's text is forced unchecked.
    ''' </summary>
    Private Sub CheckAllArchiveChildNodes(ByVal treeNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv, ByVal nodeChecked As Boolean)
        Dim found As Boolean
        Dim n As Int16 = 0
        For Each node As Syncfusion.Windows.Forms.Tools.TreeNodeAdv In treeNode.Nodes
            If node.Nodes.Count = 0 Then 'this part was added to let the storms above be unchecked
                If node.Text = treeNode.FirstNode.Text Then
                    node.Checked = False
                End If

            Else
                node.Checked = nodeChecked
                found = False
                Dim stormName As String = LCase(node.Text)
                ' ArchiveStormStats is indexed from 1 here, matching NumberArchiveStorms as the
                ' upper bound.
                For n = 1 To NumberArchiveStorms
                    If stormName = LCase(ArchiveStormStats(n).StormName) Then
                        ArchiveStormStats(n).StormSelected = node.Checked
                        For Each tnode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv In node.Nodes
                            tnode.Checked = False
                        Next
                        found = True
                        Exit For
                    End If
                Next
                ' A node with children that matches no storm name is treated as a grouping level
                ' and searched one level deeper.
                If Not found Then
                    If node.Nodes.Count > 0 Then
                        CheckAllArchiveChildNodes(node, nodeChecked)
                    End If
                End If
            End If
        Next node
    End Sub

    ''' <summary>
    ''' Maps a tree basin label to a storm basin abbreviation. The node text is lowercased and
    ''' trimmed, and the storm code is compared in upper case. For example, "East Pacific" contains
    ''' "east pac", so the result is stormBasin = "EPC". The phrases are tested in order, and a
    ''' label containing none of them never matches.
    ''' </summary>
    Private Function BasinMatch(ByVal stormBasin As String, ByVal nodeBasin As String) As Boolean
        nodeBasin = nodeBasin.ToLower.Trim

        Select Case True
            Case nodeBasin.Contains("atlantic")
                Return stormBasin.ToUpper = "ATL"

            Case nodeBasin.Contains("east pac")
                Return stormBasin.ToUpper = "EPC"

            Case nodeBasin.Contains("central pac")
                Return stormBasin.ToUpper = "CPC"

            Case nodeBasin.Contains("west pac")
                Return stormBasin.ToUpper = "WPC"

            Case nodeBasin.Contains("south pac")
                Return stormBasin.ToUpper = "SPC"

            Case Else
                Return False
        End Select
    End Function

#End Region
#End Region

#Region "Storm Tree View Handling"
#Region "ArchiveTreeView.AfterSelect"

    ''' <summary>
    ''' Loads or unloads the archive storm at the selected node. ArchiveTreeView_Click also calls
    ''' it, so it must tolerate repeated calls for the same node.
    ''' </summary>
    Private Sub ArchiveTreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArchiveTreeView.AfterSelect
        ' UncheckingOtherYears suppresses this handler while other code changes checks across
        ' years.
        If UncheckingOtherYears Then
            Exit Sub
        End If

        ' The flag set by AfterExpand/AfterCollapse swallows exactly one selection event and is
        ' then cleared.
        If _expandCollapse Then
            _expandCollapse = False
            Exit Sub
        End If

        Dim stmFileName As String
        Dim dummy As Boolean
        Dim stormFound As Boolean
        Dim theNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = ArchiveTreeView.SelectedNode

        ' With no selected node, reading Text throws and the handler leaves. With VB string
        ' comparison, an empty Text also equals Nothing and leaves.
        Try
            If theNode.Text = Nothing Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        Dim CurrentNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim tempYear As String = ""


        CurrentNode = theNode
        Dim temp_name As String
        Dim placeHolder1 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = theNode
        Dim placeHolder2 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = theNode
        PlotIsForActives = False

        ArchiveTreeView.BeginUpdate()
        WaitCursorOn()
        AnalyzedStorm_WantedItems.ErrorSwath = True
        AnalyzedStorm_WantedItems.WindDonutEllipse = True
        Try
            MouseActionVariable = 4

            CurrentNode = theNode
            ' Climbs from the selected node toward the root until the node's trimmed text, padded
            ' with spaces, is found in YearsInArchiveStr. The padding keeps "2005" from matching
            ' inside a longer number. For example, a storm under year "2005" fails on its own
            ' text, then its basin, and finally matches " 2005 ", giving archive2005.txt. If the
            ' root is passed, CurrentNode becomes Nothing, the exception ends the loop, and
            ' tempYear keeps the last text tried.
            Do
                temp_name = CurrentNode.Text
                tempYear = " " & LTrim(RTrim(temp_name)) & " "
                ' Favorites and Exercise nodes are matched by their tag years, and the Favorites
                ' tag also flips the first popup item to removal.
                If Trim(temp_name) = "Favorites" Then     'Change the years to the tags "999x"
                    tempYear = " 9999 "
                End If
                If Trim(temp_name) = "Exercise" Then     'Change the years to the tags "999x"
                    tempYear = " 9998 "
                End If
                If InStr(YearsInArchiveStr, tempYear) > 0 Then
                    stmFileName = Folders.HurrevacAppDataDirectory & "\archive" & LTrim(RTrim(tempYear)) & ".txt"
                    If tempYear = " 9999 " Then
                        TreeViewPopUp2.Items(0).Text = "Remove From Favorites"
                    Else
                        TreeViewPopUp2.Items(0).Text = "Add To Favorites"
                    End If
                    Exit Do
                End If
                CurrentNode = CurrentNode.Parent
            Loop
        Catch ex As Exception
        End Try

        ' The main timer is paused during the load and restored at RestoreState on both the normal
        ' path and the error path.
        Dim mainTimerWasEnabled As Boolean = MainTimer.Enabled

        MainTimer.Enabled = False
        Dim name As String = LCase(theNode.Text)
        Dim currentStormFound As Boolean
        Dim criteriasMet As String = " "
        Dim STMFile As String = ""
        Dim index As Int16 = 0
        Dim i As Int16 = 0
        Dim downloadMessage As String = ""
        Dim buffer As String = ""
        ' Popup items stay disabled unless a checked storm is matched below.
        For i = 0 To TreeViewPopUp2.Items.Count - 1
            TreeViewPopUp2.Items(i).Enabled = False
        Next i
        currentStormFound = False
        ' Finds the storm for the node. The loaded archiveStorms collection is checked first,
        ' 0-based so index - 1, requiring name, year and basin to match. ArchiveStormStats is the
        ' fallback, where it is enough that the stats name occurs within the node text and the
        ' basin matches. The first index that matches is used, and the loop exits there.
        For index = 1 To NumberArchiveStorms
            If archiveStorms.Count >= index Then
                currentStormFound = archiveStorms(index - 1).Name.Trim.ToLower = name.Trim.ToLower AndAlso archiveStorms(index - 1).Year = CInt(tempYear) AndAlso BasinMatch(archiveStorms(index - 1).BasinAbbreviation, theNode.Parent.Text)

            End If


            If Not (currentStormFound) Then
                currentStormFound = (InStr(name, LCase(ArchiveStormStats(index).StormName))) > 0 AndAlso BasinMatch(ArchiveStormStats(index).Basin, theNode.Parent.Text)
            End If
            If currentStormFound Then
                ' A checked node loads and plots the storm. An unchecked node removes it.
                If theNode.Checked Then
                    Dim maxlat As Int16 = 10000
                    Dim minlat As Int16 = -10000
                    Dim maxlon As Int16 = 10000
                    Dim minlon As Int16 = -10000
                    Dim day As Int16 = 5
                    ActivateAnalysisButtons()
                    For i = 0 To TreeViewPopUp2.Items.Count - 1
                        TreeViewPopUp2.Items(i).Enabled = True
                    Next i
                    ' Exercise storms (year tag 9998) have every popup item disabled again.
                    If tempYear = " 9998 " Then
                        For popupIndex As Int16 = 0 To TreeViewPopUp2.Items.Count - 1
                            TreeViewPopUp2.Items(popupIndex).Enabled = False
                        Next popupIndex
                    End If
                    SelectedStorm.ActiveIndex = 0
                    ' If the parent text contains no known basin phrase, BasinID and both names
                    ' keep the previous storm's values.
                    Select Case True
                        Case theNode.Parent.Text.ToLower.Contains("atlantic")
                            SelectedStorm.BasinID = StormBasin.Atlantic
                            SelectedStorm.BasinName = "atlantic" 'This is not redundant as called by map routines
                            SelectedStorm.FullBasinName = "Atlantic"

                        Case theNode.Parent.Text.ToLower.Contains("east pac")
                            SelectedStorm.BasinID = StormBasin.EastPac
                            SelectedStorm.BasinName = "east pac" 'This is not redundant as called by map routines
                            SelectedStorm.FullBasinName = "EastPacific"

                        Case theNode.Parent.Text.ToLower.Contains("central pac")
                            SelectedStorm.BasinID = StormBasin.CentPac
                            SelectedStorm.BasinName = "central pac" 'This is not redundant as called by map routines
                            SelectedStorm.FullBasinName = "CentralPacific"

                        Case theNode.Parent.Text.ToLower.Contains("west pac")
                            SelectedStorm.BasinID = StormBasin.WestPac
                            SelectedStorm.BasinName = "west pac" 'This is not redundant as called by map routines
                            SelectedStorm.FullBasinName = "WestPacific"

                        Case theNode.Parent.Text.ToLower.Contains("south pac")
                            SelectedStorm.BasinID = StormBasin.SouthPac
                            SelectedStorm.BasinName = "south pac" 'This is not redundant as called by map routines
                            SelectedStorm.FullBasinName = "SouthPacific"
                    End Select
                    SelectedStorm.StormName = ArchiveStormStats(index).StormName
                    ' The advisory number comes from the storm's last advisory, using
                    ' NumberOfAdvisories as the second index.
                    SelectedStorm.AdvisoryNumber = ArchiveAdvisoryStats(index, ArchiveStormStats(index).NumberOfAdvisories).AdvisoryNumber
                    SelectedStorm.ArchiveIndex = index
                    SelectedStorm.STMFileName = ArchiveStormStats(index).STMFileName
                    SelectedStorm.Year = tempYear
                    ' Favorites and exercise files mix years, so the year is taken from characters
                    ' 7-8 of the last advisory's DateTimeZ. For example, "97" gives "1997" and
                    ' "05" gives "2005"; any value above 80 is taken as the 1900s.
                    If YearOfThisArchiveFile = "9999" Or YearOfThisArchiveFile = "9998" Then
                        SelectedStorm.Year = Mid(ArchiveAdvisoryStats(index, ArchiveStormStats(index).NumberOfAdvisories).DateTimeZ, 7, 2)
                        If Val(SelectedStorm.Year) > 80 Then
                            SelectedStorm.Year = "19" & SelectedStorm.Year
                        Else
                            SelectedStorm.Year = "20" & SelectedStorm.Year
                        End If
                    End If
                    SelectedStorm.STMFileName = GetSTMFileName(SelectedStorm.STMFileName)
                    ' The node Tag holds the local track file path. The same path is the key used
                    ' with archiveStorms below.
                    STMFile = CStr(theNode.Tag)
                    CurrentArchiveSTMFile = STMFile
                    Dim temp As String = ""

                    Dim SwathFilename As String = ""
                    Dim SwathURL As String = ""
                    Dim SwathDirectory As String = ""

                    ' Counts the lines in the local file and subtracts one. For example, a file of
                    ' 13 lines gives 12, which is enough for 12 advisories, while 10 lines give 9
                    ' and force a new download. FileClose with no arguments closes every file
                    ' opened with FileOpen.
                    temp = Dir(STMFile, FileAttribute.Normal)
                    Dim DummyChar As String = ""
                    Dim Buff As Short
                    If temp <> "" Then
                        FileOpen(1, STMFile, OpenMode.Input)

                        Do While Not EOF(1)
                            DummyChar = LineInput(1)
                            Buff += 1
                        Loop
                    End If
                    Buff -= 1
                    FileClose()

                    Dim insufficientAdvisories As Boolean
                    If Buff >= ArchiveStormStats(index).NumberOfAdvisories Then
                        insufficientAdvisories = False
                    Else
                        insufficientAdvisories = True
                    End If


                    ' Downloads when the file is absent or holds fewer lines than advisories. The
                    ' URL is PrimaryWebSiteURL + "/STMFiles/" + basin folder + file name, for
                    ' example ".../STMFiles/EastPac/name.stm". The download writes over the local
                    ' path.
                    If temp = "" Or insufficientAdvisories Then


                        Select Case SelectedStorm.BasinID
                            Case StormBasin.Atlantic
                                SwathDirectory = "Atlantic/"
                            Case StormBasin.EastPac
                                SwathDirectory = "EastPac/"
                            Case StormBasin.CentPac
                                SwathDirectory = "CentPac/"
                            Case StormBasin.WestPac
                                SwathDirectory = "WestPac/"
                            Case StormBasin.SouthPac
                                SwathDirectory = "SouthPac/"
                        End Select
                        SwathFilename = FileStringFromPath(STMFile, "\")
                        SwathURL = PrimaryWebSiteURL & "/STMFiles/" & SwathDirectory & SwathFilename

                        downloadMessage = "Downloading " & SwathFilename
                        lblStatusBar.Text = downloadMessage

                        GetWebFile(SwathURL, STMFile, dummy)


                        lblStatusBar.Text = SwathFilename & " retrieved"
                    End If
                    ' After loading and after each compute step, ErrorFoundInStormComputation is
                    ' checked. An error jumps to RestoreState, which skips plotting and the basin
                    ' extent but still restores the timer, tree, map and cursor.
                    GetAdvisoryData(STMFile, _mapMaster, archiveStorms)

                    If ErrorFoundInStormComputation = True Then
                        GoTo RestoreState
                    End If

                    ' Any storm flagged for analysis is moved to the previous flag, and then only
                    ' this storm is flagged. After the loop, exactly one index in
                    ' 1..NumberArchiveStorms is ArchiveStormToAnalyze.
                    For stormIndex As Int16 = 1 To NumberArchiveStorms
                        ArchiveStormStats(stormIndex).PreviousArchiveStormToAnalyze = False
                        If ArchiveStormStats(stormIndex).ArchiveStormToAnalyze = True Then
                            ArchiveStormStats(stormIndex).PreviousArchiveStormToAnalyze = True
                            ArchiveStormStats(stormIndex).ArchiveStormToAnalyze = False
                        End If
                    Next

                    ArchiveStormStats(index).ArchiveStormToAnalyze = True
                    ' Display starts at the storm's latest record at forecast hour zero.
                    CurrentStormThisRecord = CurrentStormTotalRecords
                    FcstHour = 0
                    DisplayMode.WindEllipseON = True

                    ' Forecast hours, hourly positions and hourly ranges run in that order. The
                    ' cached record and file pair is updated only after all three succeed, so a
                    ' failed step forces a full recompute on the next selection.
                    If CurrentStormThisRecord <> PreviousAdvyRecord Or CurrentFilePath <> PreviousStormFile Then  'Only rerun storm computations if the storm record changes
                        ComputeFcstHours()
                        If ErrorFoundInStormComputation = True Then
                            GoTo RestoreState
                        End If
                        ComputeHrlyPosits()
                        If ErrorFoundInStormComputation = True Then
                            GoTo RestoreState
                        End If
                        ComputeHrlyRanges()
                        If ErrorFoundInStormComputation = True Then
                            GoTo RestoreState
                        End If
                        PreviousAdvyRecord = CurrentStormThisRecord
                        PreviousStormFile = CurrentFilePath
                    End If
                    activeStorms.Display = False
                    archiveStorms.Display = True
                    ' The current storm is looked up by the Tag path, and SelectStorm marks the
                    ' same path as selected.
                    currentArchiveStorm = archiveStorms.Item(theNode.Tag)


                    archiveStorms.SelectStorm(STMFile)
                    archiveStorms.SelectedStorm.ArchivedStorm = True
                    ' The storm is plotted twice, first with ErrorEllipsePlus34 on and then off.
                    ' The flag is left False afterwards.
                    AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True

                    DoAnalysisPlot()
                    AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
                    DoAnalysisPlot()

                    PlotIsForActives = False


                    archiveStorms.Display = True
                    activeStorms.Display = False

                    stormFound = True
                    If Not IsCurrentStormInView(archiveStorms.SelectedStorm()) Then
                        ZoomMapToStorm(archiveStorms.SelectedStorm())
                    End If
                    ZoomMapToStorm(archiveStorms.SelectedStorm())

                    ' Map history is reset to the new extent, so back-navigation starts from this
                    ' storm.
                    MapHistoryArchive.ClearHistory()
                    MapHistoryArchive.AddMapState(StormMap.CurrentExtent)

                Else
                    ' Unchecking a Favorites storm (year tag 9999) leaves it plotted. Any other
                    ' storm is hidden, and its layers are removed by path and year. It is removed
                    ' from the collection by name and year, and all storms are unselected.
                    If tempYear <> " 9999 " Then
                        If archiveStorms.Contains(theNode.Tag.ToString()) Then
                            archiveStorms.Item(theNode.Tag.ToString()).Display = False
                        End If
                        PlotIsForActives = False
                        _mapMaster.RemoveStormLayers(theNode.Tag.ToString(), CInt(tempYear))
                        archiveStorms.Remove(name, CInt(tempYear))
                        archiveStorms.UnselectAllStorms()
                        PlotIsForActives = False
                        stormFound = True
                    End If
                End If
                Exit For

            End If


        Next

        ' When the selected text names a basin, the map jumps to a fixed extent given as
        ' upper-left and lower-right longitude/latitude. For example, Atlantic spans 105W to 30W
        ' and 45N down to 10N. The Pacific boxes use longitudes below -180 so that the view stays
        ' continuous across the dateline.
        Select Case True
            Case InStr(name, "atlantic") > 0
                StormMap.CurrentExtent = New RectangleShape(-105, 45, -30, 10)
            Case InStr(name, "east pac") > 0
                StormMap.CurrentExtent = New RectangleShape(-140, 45, -100, 0)
            Case InStr(name, "central pac") > 0
                StormMap.CurrentExtent = New RectangleShape(-180, 35, -130, 0)
            Case InStr(name, "west pac") > 0
                StormMap.CurrentExtent = New RectangleShape(-255, 45, -180, 0)
            Case InStr(name, "south pac") > 0
                StormMap.CurrentExtent = New RectangleShape(-260, 0, -180, -45)
        End Select

' Reached normally and by the GoTo jumps. Everything below must be safe after a partial load.
RestoreState:
        MainTimer.Enabled = mainTimerWasEnabled
        ArchiveTreeView.EndUpdate()

        FinalizeMap(False)
        WaitCursorOff()
        SelectedArchiveStorm = SelectedStorm
    End Sub

    ''' <summary>
    ''' Marks the next AfterSelect as caused by expanding or collapsing, so it is ignored.
    ''' </summary>
    Private Sub ArchiveTreeView_AfterCollapse(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Tools.TreeViewAdvNodeEventArgs) Handles ArchiveTreeView.AfterCollapse
        _expandCollapse = True
    End Sub
    Private Sub ArchiveTreeView_AfterExpand(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Tools.TreeViewAdvNodeEventArgs) Handles ArchiveTreeView.AfterExpand
        _expandCollapse = True
    End Sub

#End Region
#Region "ArchiveTreeView.KeyDown"
    ''' <summary>
    ''' ShowPrintForm runs when the key code equals one of the case values built from the modifier
    ''' state and Keys.P.
    ''' </summary>
    Private Sub ArchiveTreeView_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ArchiveTreeView.KeyDown
        Select Case e.KeyCode
            Case (e.Control And Keys.P), (e.Alt And Keys.P)
                ShowPrintForm()
        End Select
    End Sub
#End Region

#Region "ArchiveTreeView.Click"
    ''' <summary>
    ''' A click reruns the full selection logic against the currently selected node.
    ''' </summary>
    Private Sub ArchiveTreeView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArchiveTreeView.Click
        ArchiveTreeView_AfterSelect(sender, e)
    End Sub
#End Region
#End Region

#Region "ActiveSettingsTreeView"
#Region "ActiveSettingsTreeView.AfterCheck"

    ''' <summary>
    ''' SettingMenuValues is set while code fills the menu, so programmatic checks are not treated
    ''' as user changes.
    ''' </summary>
    Private Sub ActiveSettingsTreeView_AfterCheck(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Tools.TreeNodeAdvEventArgs) Handles ActiveSettingsTreeView.AfterCheck
        If SettingMenuValues Then
            Exit Sub
        End If
        GetActiveCheckSettings(sender, e)
    End Sub
#End Region
#Region "ActiveSettingsTreeView.AfterCollapse"

    ''' <summary>
    ''' The collapse button is hidden only when no top-level node remains expanded. Nested nodes are
    ''' not inspected.
    ''' </summary>
    Private Sub ActiveSettingsTreeView_AfterCollapse(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Tools.TreeViewAdvNodeEventArgs) Handles ActiveSettingsTreeView.AfterCollapse
        For Each Node As Syncfusion.Windows.Forms.Tools.TreeNodeAdv In ActiveSettingsTreeView.Nodes
            If Node.Expanded Then
                Exit Sub
            End If
        Next

        ActiveCollapseButton.Visible = False
    End Sub
#End Region
#Region "ActiveSettingsTreeView.AfterExpand"

    Private Sub ActiveSettingsTreeView_AfterExpand(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Tools.TreeViewAdvNodeEventArgs) Handles ActiveSettingsTreeView.AfterExpand
        ActiveCollapseButton.Visible = True
    End Sub
#End Region
#Region "ActiveSettingsTreeView.AfterSelect"

    ''' <summary>
    ''' The settings are read first. Then, if the node sits under a "web resources" parent, its Tag
    ''' and trimmed text are passed to NavigateWebSite. Root nodes have no parent and are skipped.
    ''' </summary>
    Private Sub ActiveSettingsTreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActiveSettingsTreeView.AfterSelect
        If Not (SettingMenuValues) Then
            GetActiveSettings(sender, e)
        End If

        Dim treeNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = ActiveSettingsTreeView.SelectedNode
        If (treeNode.Parent IsNot Nothing) AndAlso treeNode.Parent.Text.Trim.ToLower = "web resources" Then
            NavigateWebSite(treeNode.Tag.ToString(), treeNode.Text.Trim)
            Exit Sub
        End If


    End Sub
#End Region
#Region "ActiveSettingsTreeView.KeyDown"

    Private Sub ActiveSettingsTreeView_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ActiveSettingsTreeView.KeyDown
        Select Case e.KeyCode
            Case (e.Control And Keys.P), (e.Alt And Keys.P)
                ShowPrintForm()
        End Select
    End Sub
#End Region
#End Region
#Region "ArchiveSettingsTreeView"
#Region "ArchiveSettingsTreeView.AfterCheck"

    ''' <summary>
    ''' The archive settings tree shares GetActiveCheckSettings with the active tree, with the same
    ''' SettingMenuValues guard.
    ''' </summary>
    Private Sub ArchiveSettingsTreeView_AfterCheck(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Tools.TreeNodeAdvEventArgs) Handles ArchiveSettingsTreeView.AfterCheck
        If Not SettingMenuValues Then
            GetActiveCheckSettings(sender, e)
        End If
    End Sub
#End Region
#Region "ArchiveSettingsTreeView.AfterSelect"

    ''' <summary>
    ''' The archive settings tree also shares GetActiveSettings with the active tree.
    ''' </summary>
    Private Sub ArchiveSettingsTreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArchiveSettingsTreeView.AfterSelect
        If Not SettingMenuValues Then
            GetActiveSettings(sender, e)
        End If

        ' As in the active settings tree, children of "web resources" open the site in their Tag.
        Dim treeNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = ArchiveSettingsTreeView.SelectedNode
        If (treeNode.Parent IsNot Nothing) AndAlso treeNode.Parent.Text.Trim.ToLower = "web resources" Then NavigateWebSite(treeNode.Tag.ToString(), treeNode.Text.Trim)
    End Sub
#End Region
#Region "ArchiveSettingsTreeView.AfterCollapse"

    ''' <summary>
    ''' Mirrors the active tree: the button hides only once every top-level node is collapsed.
    ''' </summary>
    Private Sub ArchiveSettingsTreeView_AfterCollapse(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Tools.TreeViewAdvNodeEventArgs) Handles ArchiveSettingsTreeView.AfterCollapse
        For Each Node As Syncfusion.Windows.Forms.Tools.TreeNodeAdv In ArchiveSettingsTreeView.Nodes
            If Node.Expanded Then
                Exit Sub
            End If
        Next

        ArchiveCollapseButton.Visible = False
    End Sub
#End Region
#Region "ArchiveSettingsTreeView.AfterExpand"

    ''' <summary>
    ''' Any expansion shows the button again.
    ''' </summary>
    Private Sub ArchiveSettingsTreeView_AfterExpand(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Tools.TreeViewAdvNodeEventArgs) Handles ArchiveSettingsTreeView.AfterExpand
        ArchiveCollapseButton.Visible = True
    End Sub
#End Region
#Region "ArchiveSettingsTreeView.KeyDown"

    ''' <summary>
    ''' Same print shortcut handling as the other two trees.
    ''' </summary>
    Private Sub ArchiveSettingsTreeView_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ArchiveSettingsTreeView.KeyDown
        Select Case e.KeyCode
            Case (e.Control And Keys.P), (e.Alt And Keys.P)
                ShowPrintForm()
        End Select
    End Sub
#End Region
#End Region

End Class
