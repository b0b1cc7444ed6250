' Builds and maintains two Syncfusion tree views on the main form: one for the storms in each
' year's archive file and one for active storms and forecast layers. InitializeArchiveTreeView
' tries 21 archive years and adds a branch for each file that exists. Each storm node's Tag holds
' the full path of its storm file. InitializeTreeViews rebuilds the active tree and hands the
' storm entries to LoadActiveStormsNodes. Both builders pause MainTimer while they work and
' restore it afterwards. The checkbox helpers copy check states onto related nodes, and
' CheckAllChildNodes also copies them into the StormStats selection flags.
Imports Syncfusion.Windows.Forms.Tools

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

#Region " Node & Checkbox functions "

    ''' <summary>
    ''' Works on standard WinForms TreeNode objects, not TreeNodeAdv, and walks the whole subtree
    ''' depth-first. Each descendant gets the same check state, and any active storm whose name
    ''' appears in that node's text gets the same selection state.
    ''' </summary>
    Private Sub CheckAllChildNodes(ByVal treeNode As System.Windows.Forms.TreeNode, ByVal nodeChecked As Boolean)
        Dim node As TreeNode
        ' Int16 limits the loop to NumberActiveStorms values up to 32767; StormStats is read from
        ' index 1, so index 0 is never used.
        Dim StormCtr As Int16 = 0
        Dim TempName As String

        For Each node In treeNode.Nodes

            node.Checked = nodeChecked
            ' Both the node text and the storm name are lower-cased, so the name match ignores
            ' case.
            TempName = LCase(node.Text)
            For StormCtr = 1 To NumberActiveStorms

                ' InStr returns the 1-based match position, and any non-zero result counts as
                ' True. The match is a substring test, so node text "Storm Ana (ATL)" matches
                ' storm name "ana". Exit For stops at the first matching storm, so only one storm
                ' per node is updated.
                If InStr(TempName, LCase(StormStats(StormCtr).StormName)) Then StormStats(StormCtr).StormSelected = node.Checked : Exit For

            Next StormCtr

            ' The recursion reaches every level; a leaf node ends it.
            If node.Nodes.Count > 0 Then

                ' If the current node has child nodes, call the CheckAllChildNodes method recursively.
                Me.CheckAllChildNodes(node, nodeChecked)
            End If

        Next node

    End Sub

    ''' <summary>
    ''' Gives every other child of theNode's parent the CheckThem state, leaving theNode itself
    ''' unchanged.
    ''' </summary>
    Private Sub CheckUncheckSiblings(ByVal theNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv, ByVal CheckThem As Boolean)
        Dim aNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv

        ' A root node has no parent, so nothing is changed for it.
        If Not theNode.Parent Is Nothing Then

            For Each aNode In theNode.Parent.Nodes

                ' Equals on the node objects is used to skip the node that was clicked.
                If Not (aNode.Equals(theNode)) Then

                    aNode.Checked = CheckThem

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Unchecks each top-level archive branch whose text contains the given year string. The year
    ''' codes are the same ones InitializeArchiveTreeView uses for its branch names.
    ''' </summary>
    Public Sub ClearOtherYearsCheckBoxes(ByVal TempYear As String)

        ' This code is executed if the user checks the box
        ' for an archived storm, then it makes sure all other 
        ' check boxes are unchecked

        Dim bNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim cnode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = Nothing

        ' Year codes 9999 and 9998 name the Favorites and Exercise branches, so they are mapped to
        ' those labels before matching against node text.
        If TempYear = "9999" Then TempYear = "Favorites"
        If TempYear = "9998" Then TempYear = "Exercise"

        ' BeginUpdate/EndUpdate bracket the loop so the control repaints once, not once per
        ' changed node.
        ArchiveTreeView.BeginUpdate()

        For Each bNode In ArchiveTreeView.Nodes

            ' The match is a substring test on top-level nodes only, so a year string found inside
            ' a longer branch label also matches.
            If InStr(bNode.Text, TempYear) > 0 Then
                ' The flag is raised only around the Checked assignment, so a check-change handler
                ' can tell this programmatic uncheck apart from a user click.
                UncheckingOtherYears = True
                bNode.Checked = False
                UncheckingOtherYears = False
            End If
        Next

        ArchiveTreeView.EndUpdate()

    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds ArchiveTreeView from scratch. Index 0 is Favorites (code 9999), index 1 is Exercise
    ''' (9998), and indexes 2 through 20 are the current year and the 18 years before it. Each
    ''' archive file that exists is loaded and shown as a branch with five basin nodes, and each
    ''' storm is filed under its basin. A fixed "Other Archived Data" branch goes last, then the
    ''' current year is expanded, selected and reloaded.
    ''' </summary>
    Public Sub InitializeArchiveTreeView()

        ' The timer state is saved first so it can be turned back on at the end, even after an
        ' exception.
        Dim TimerWasEnabled As Boolean = MainTimer.Enabled
        Dim NextArcFileShortName As String
        Dim FindArchive As String
        Dim FoundFileName As String
        Dim AtlNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim EpcNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim CpcNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim NtlNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim SpcNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv

        Dim StormNodeText As String
        Dim RootNodeText As String
        Dim ArchiveYearStr As String
        Dim ArchiveBasin As String
        ' Each array holds 21 entries, one per loop index 0 to 20. An entry stays Nothing when
        ' that year has no archive file.
        Dim ArchiveTreeNode(20) As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim AtlTreeNode(20) As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim EpcTreeNode(20) As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim CpcTreeNode(20) As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim NtlTreeNode(20) As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim SpcTreeNode(20) As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim numArcStorms As Int16 = 0

        Dim CurrentYearsArchiveStormCtr As Int16 = 0

        ' The timer is turned off so it cannot fire while the archive globals are being reloaded
        ' year by year.
        MainTimer.Enabled = False

        FoundFileName = ""

        ArchiveYearStr = ""
        NextArcFileShortName = ""
        FindArchive = ""

        ' Called with the Exercise code before the loop, so it runs before the Exercise file is
        ' looked up.
        CreateArchiveFile("9998")

        'Clear ArchiveTreeView
        ArchiveTreeView.BeginUpdate()
        ' Clearing the nodes here means repeated calls rebuild the tree rather than adding
        ' duplicate branches.
        ArchiveTreeView.Nodes.Clear()
        ArchiveTreeView.InteractiveCheckBoxes = True

        Try

            RootNodeText = ""

            ' The loop index fixes each branch's position in the tree, as set by the Select Case
            ' below.
            For CurrentYearsArchiveStormCtr = 0 To 20

                ' Setting the RootNodeText
                '--- Start ------------------------------------------------------------------------------------------------------------------------

                Select Case CurrentYearsArchiveStormCtr

                    Case 0

                        '--- Favorites
                        ArchiveYearStr = "9999"
                        RootNodeText = "Favorites"

                    Case 1

                        '--- Exercise archive must be the second branch of the tree!!!
                        ArchiveYearStr = "9998"
                        RootNodeText = "Exercise"

                    Case 2 To 20

                        '--- The current year and the years before it.  Index 2 corresponds to the current year.
                        ArchiveYearStr = LTrim(Str(Year(Date.Now) - (CurrentYearsArchiveStormCtr - 2)))
                        ' Str puts a leading space on positive numbers, and LTrim removes it. If
                        ' Year(Date.Now) is Y, index 2 gives "Y" and index 5 gives Y-3.
                        RootNodeText = ArchiveYearStr

                End Select
                '--- End ------------------------------------------------------------------------------------------------------------------------

                FoundFileName = Folders.HurrevacAppDataDirectory & "\archive" & ArchiveYearStr & ".txt"

                '--- Remember the archive file of the current year.
                If CurrentYearsArchiveStormCtr - 2 = 0 Then FindArchive = FoundFileName

                ' The test holds for every index, so each year code is appended wrapped in spaces.
                ' For indexes 0 to 2 that gives " 9999  9998  Y ".
                If CurrentYearsArchiveStormCtr >= 0 Then

                    'Global MainForm.YearsInArchiveStr for HURREVAC Exercise Mode, which edits 1 year from today
                    YearsInArchiveStr = YearsInArchiveStr & " " & ArchiveYearStr & " "

                End If

                ' Dir returns an empty string when the file does not exist, which is how a missing
                ' year is detected.
                NextArcFileShortName = Dir(FoundFileName)

                If NextArcFileShortName <> "" Then

                    LoadThisYearArchiveFile(FoundFileName)

                Else

                    ' A missing file skips the whole branch, so that year gets no node and its
                    ' ArchiveTreeNode entry stays Nothing.
                    GoTo LowerYears

                End If

                '//Add years to the tree
                Dim aParentNode As New TreeNodeAdv(RootNodeText)
                ' Only the Favorites root, and its basin nodes below, show a checkbox. Year and
                ' Exercise branches show none at those levels.
                aParentNode.ShowCheckBox = (RootNodeText = "Favorites")

                ArchiveTreeView.Nodes.Add(aParentNode)

                '//Add parent node
                ArchiveTreeNode(CurrentYearsArchiveStormCtr) = aParentNode

                ' The basin counts are read right after LoadThisYearArchiveFile for this year. A
                ' count of 3 gives "Atlantic (3)"; a count of 0 gives the bare basin name.
                StormNodeText = "Atlantic" & " (" & LTrim(Str(NumberArchiveATLStorms)) & ")"
                If NumberArchiveATLStorms = 0 Then StormNodeText = "Atlantic "

                AtlNode = New TreeNodeAdv(StormNodeText)
                AtlNode.ShowCheckBox = (RootNodeText = "Favorites")

                'Add storm node
                ArchiveTreeNode(CurrentYearsArchiveStormCtr).Nodes.Add(AtlNode)
                AtlTreeNode(CurrentYearsArchiveStormCtr) = AtlNode

                StormNodeText = "East Pacific" & " (" & LTrim(Str(NumberArchiveEPCStorms)) & ")"
                If NumberArchiveEPCStorms = 0 Then StormNodeText = "East Pacific "

                EpcNode = New TreeNodeAdv(StormNodeText)
                EpcNode.ShowCheckBox = (RootNodeText = "Favorites")

                'Add storm node
                ArchiveTreeNode(CurrentYearsArchiveStormCtr).Nodes.Add(EpcNode)
                EpcTreeNode(CurrentYearsArchiveStormCtr) = EpcNode

                StormNodeText = "Central Pacific" & " (" & LTrim(Str(NumberArchiveCPCStorms)) & ")"
                If NumberArchiveCPCStorms = 0 Then StormNodeText = "Central Pacific "

                CpcNode = New TreeNodeAdv(StormNodeText)
                CpcNode.ShowCheckBox = (RootNodeText = "Favorites")

                'Add storm node
                ArchiveTreeNode(CurrentYearsArchiveStormCtr).Nodes.Add(CpcNode)
                CpcTreeNode(CurrentYearsArchiveStormCtr) = CpcNode

                StormNodeText = "West Pacific & N. Indian" & " (" & LTrim(Str(NumberArchiveWPCStorms)) & ")"
                If NumberArchiveWPCStorms = 0 Then StormNodeText = "West Pacific & N. Indian"

                NtlNode = New TreeNodeAdv(StormNodeText)
                NtlNode.ShowCheckBox = (RootNodeText = "Favorites")

                'Add storm node
                ArchiveTreeNode(CurrentYearsArchiveStormCtr).Nodes.Add(NtlNode)
                NtlTreeNode(CurrentYearsArchiveStormCtr) = NtlNode

                StormNodeText = "South Pacific & S. Indian" & " (" & LTrim(Str(NumberArchiveSPCStorms)) & ")"
                If NumberArchiveSPCStorms = 0 Then StormNodeText = "South Pacific & S. Indian "

                SpcNode = New TreeNodeAdv(StormNodeText)
                SpcNode.ShowCheckBox = (RootNodeText = "Favorites")

                'Add storm node
                ArchiveTreeNode(CurrentYearsArchiveStormCtr).Nodes.Add(SpcNode)
                SpcTreeNode(CurrentYearsArchiveStormCtr) = SpcNode

                '//Add child nodes
                For numArcStorms = 1 To NumberArchiveStorms

                    ' Storms are read from ArchiveStormStats starting at index 1 up to
                    ' NumberArchiveStorms. CapFirstLetter formats the storm name used as the node
                    ' label.
                    StormNodeText = CapFirstLetter(ArchiveStormStats(numArcStorms).StormName)
                    ArchiveBasin = ArchiveStormStats(numArcStorms).Basin

                    ' The five basin codes pick the parent node. A storm whose basin matches none
                    ' of them is not added to the tree.
                    If ArchiveBasin = "ATL" Then

                        ' Only storms with basin code ATL have StormSelected set here; storms in
                        ' the other basins keep whatever value they had.
                        ArchiveStormStats(numArcStorms).StormSelected = True

                        ' Exercise storms resolve against a separate set of per-basin directories,
                        ' while every other branch uses the normal ones. The trimmed, lower-cased
                        ' text is compared so case and spacing do not matter.
                        If RootNodeText.Trim.ToLower = "exercise" Then
                            ArchiveStormStats(numArcStorms).STMFileFullPath = Folders.ExerciseSTMFileDirectoryATL & "\" & ArchiveStormStats(numArcStorms).STMFileName

                        Else
                            ArchiveStormStats(numArcStorms).STMFileFullPath = Folders.STMFileDirectoryATL & "\" & ArchiveStormStats(numArcStorms).STMFileName

                        End If

                        Dim aNode As New TreeNodeAdv(StormNodeText)
                        ' The full storm-file path is kept in the node's Tag, so later handlers
                        ' can load a storm from the node alone.
                        aNode.Tag = ArchiveStormStats(numArcStorms).STMFileFullPath
                        AtlTreeNode(CurrentYearsArchiveStormCtr).Nodes.Add(aNode)

                    ElseIf ArchiveBasin = "EPC" Then

                        If RootNodeText.Trim.ToLower = "exercise" Then
                            ArchiveStormStats(numArcStorms).STMFileFullPath = Folders.ExerciseSTMFileDirectoryEPC & "\" & ArchiveStormStats(numArcStorms).STMFileName

                        Else
                            ArchiveStormStats(numArcStorms).STMFileFullPath = Folders.STMFileDirectoryEPC & "\" & ArchiveStormStats(numArcStorms).STMFileName

                        End If

                        Dim aNode As New TreeNodeAdv(StormNodeText)
                        aNode.Tag = ArchiveStormStats(numArcStorms).STMFileFullPath
                        EpcTreeNode(CurrentYearsArchiveStormCtr).Nodes.Add(aNode)

                    ElseIf ArchiveBasin = "CPC" Then

                        If RootNodeText.Trim.ToLower = "exercise" Then
                            ArchiveStormStats(numArcStorms).STMFileFullPath = Folders.ExerciseSTMFileDirectoryCPC & "\" & ArchiveStormStats(numArcStorms).STMFileName

                        Else
                            ArchiveStormStats(numArcStorms).STMFileFullPath = Folders.STMFileDirectoryCPC & "\" & ArchiveStormStats(numArcStorms).STMFileName

                        End If

                        Dim aNode As New TreeNodeAdv(StormNodeText)
                        aNode.Tag = ArchiveStormStats(numArcStorms).STMFileFullPath
                        CpcTreeNode(CurrentYearsArchiveStormCtr).Nodes.Add(aNode)

                    ElseIf ArchiveBasin = "WPC" Then

                        If RootNodeText.Trim.ToLower = "exercise" Then
                            ArchiveStormStats(numArcStorms).STMFileFullPath = Folders.ExerciseSTMFileDirectoryWPC & "\" & ArchiveStormStats(numArcStorms).STMFileName

                        Else
                            ArchiveStormStats(numArcStorms).STMFileFullPath = Folders.STMFileDirectoryWPC & "\" & ArchiveStormStats(numArcStorms).STMFileName

                        End If

                        Dim aNode As New TreeNodeAdv(StormNodeText)
                        aNode.Tag = ArchiveStormStats(numArcStorms).STMFileFullPath
                        ' WPC storms go under the "West Pacific & N. Indian" basin node, whose
                        ' variables carry the Ntl prefix.
                        NtlTreeNode(CurrentYearsArchiveStormCtr).Nodes.Add(aNode)

                    ElseIf ArchiveBasin = "SPC" Then

                        If RootNodeText.Trim.ToLower = "exercise" Then
                            ArchiveStormStats(numArcStorms).STMFileFullPath = Folders.ExerciseSTMFileDirectorySPC & "\" & ArchiveStormStats(numArcStorms).STMFileName

                        Else
                            ArchiveStormStats(numArcStorms).STMFileFullPath = Folders.STMFileDirectorySPC & "\" & ArchiveStormStats(numArcStorms).STMFileName

                        End If

                        Dim aNode As New TreeNodeAdv(StormNodeText)
                        aNode.Tag = ArchiveStormStats(numArcStorms).STMFileFullPath
                        SpcTreeNode(CurrentYearsArchiveStormCtr).Nodes.Add(aNode)

                    End If

                Next numArcStorms

' Jump target for years without an archive file, which moves straight on to the next index.
LowerYears:

            Next CurrentYearsArchiveStormCtr

            '//Other nodes
            Dim treeListNodeText As String = ""

            ' Built once, after every year branch, so it is always the last top-level node. Its
            ' root has no checkbox.
            Dim tlnWind As New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Other Archived Data")
            ArchiveTreeView.Nodes.Add(tlnWind)

            tlnWind.ShowCheckBox = False

            'Sub node
            Dim subNodeWindProbs As New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Wind Probabilities")
            tlnWind.Nodes.Add(subNodeWindProbs)

            subNodeWindProbs.ShowCheckBox = True

            '' Child node
            Dim chldABC As New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("34 kt / 39 mph")
            subNodeWindProbs.Nodes.Add(chldABC)

            ' The threshold choices use option buttons instead of checkboxes, so each one is drawn
            ' as a radio-style choice.
            chldABC.ShowOptionButton = True
            chldABC.ShowCheckBox = False

            ' '' Child node
            Dim chld50kts As New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("50 kt / 58 mph")
            subNodeWindProbs.Nodes.Add(chld50kts)

            chld50kts.ShowOptionButton = True
            chld50kts.ShowCheckBox = False

            '' Child node
            Dim chld64kts As New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("64 kt / 74 mph")
            subNodeWindProbs.Nodes.Add(chld64kts)

            chld64kts.ShowOptionButton = True
            chld64kts.ShowCheckBox = False

            subNodeWindProbs.Expand()

            'Sub node
            Dim subNodeRain As New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Rain")
            tlnWind.Nodes.Add(subNodeRain)

            subNodeRain.ShowCheckBox = True

            'Child node
            Dim chldRainDay1 As New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Day 1")
            subNodeRain.Nodes.Add(chldRainDay1)

            chldRainDay1.ShowOptionButton = True
            chldRainDay1.ShowCheckBox = False

            'Child node
            Dim chldRainDay2 As New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Day 2")
            subNodeRain.Nodes.Add(chldRainDay2)

            chldRainDay2.ShowOptionButton = True
            chldRainDay2.ShowCheckBox = False

            'Child node
            Dim chldRainDay3 As New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Day 3")
            subNodeRain.Nodes.Add(chldRainDay3)

            chldRainDay3.ShowOptionButton = True
            chldRainDay3.ShowCheckBox = False

            'Sub node
            Dim subNodeRivers As New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("River Gages")
            tlnWind.Nodes.Add(subNodeRivers)

            subNodeRivers.ShowCheckBox = True

            ''Child node
            Dim chldGages As New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Flood Outlook")
            ' Flood Outlook and Tide Gages are added to the "Other Archived Data" root itself, as
            ' siblings of River Gages and not as its children.
            tlnWind.Nodes.Add(chldGages)

            chldGages.ShowCheckBox = True

            ''Child node
            Dim chldTides As New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Tide Gages")
            tlnWind.Nodes.Add(chldTides)

            chldTides.ShowCheckBox = True

            ' The current-year branch is at index 2 only when that year's archive file exists.
            ' Otherwise this entry is Nothing and nothing is expanded.
            If Not ArchiveTreeNode(2) Is Nothing Then ArchiveTreeNode(2).Expand()

            '//END tree

            ArchivesTreeViewRefreshNeeded = False

            ' The loop leaves the archive globals holding the last file it loaded, which is the
            ' oldest year that had a file. Reloading the current year's file, when it exists, makes
            ' it the working archive again.
            If Not ArchiveTreeNode(2) Is Nothing Then LoadThisYearArchiveFile(FindArchive)

            '//set the items in the archives treeview to unselected
            ArchiveTreeView.SelectedNode = ArchiveTreeNode(2)

        Catch ex As Exception
            ' Any exception ends the tree build where it stopped and is shown as a timed alert
            ' built from Err.Description. The timer restore and EndUpdate below still run.
            TimedAlert("There was an error in the InitializeArchiveTreeView routine: " + Err.Description)

        End Try

        ' Puts the timer back in the state saved at entry.
        If TimerWasEnabled = True Then
            MainTimer.Enabled = True

        Else
            MainTimer.Enabled = False

        End If

        ' EndUpdate sits outside the Try, so the BeginUpdate from earlier is always matched, even
        ' after an error.
        ArchiveTreeView.EndUpdate()

        WaitCursorOff()

    End Sub

    ''' <summary>
    ''' Rebuilds ActiveTreeView with five basin roots, each tagged with a lowercase key, plus fixed
    ''' layer roots for wind, rain, rivers and tides. LoadActiveStormsNodes is called only after all
    ''' of these roots exist, and then each basin label gets its child count. The map extent and
    ''' timer state are saved at entry and restored at the end.
    ''' </summary>
    Friend Sub InitializeTreeViews(ByVal initialLoad As Boolean)

        Dim FontRegular As Drawing.Font
        Dim SavedExtent As ThinkGeo.MapSuite.Core.RectangleShape
        Dim RootNodeText As String
        Dim TimerWasEnabled As Boolean

        ' The extent is captured before any nodes change, so the view can be put back if a storm
        ' node is selected afterwards.
        SavedExtent = StormMap.CurrentExtent
        TimerWasEnabled = MainTimer.Enabled

        'Declare the root nodes
        Dim tlnAtlStorms As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim tlnWind As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim tlnEpcStorms As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim tlnCpcStorms As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim tlnRain As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim tlnRivers As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim tlnTides As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim tlnWpcStorms As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim tlnSpcStorms As Syncfusion.Windows.Forms.Tools.TreeNodeAdv

        ' All five basin roots share this 8-point bold sans-serif font.
        FontRegular = New System.Drawing.Font(FontFamily.GenericSansSerif, 8, FontStyle.Bold)

        'Declare new storm nodes
        Dim newStmNodeAtl As TreeNodeAdv = Nothing

        Dim numEpcNodes As Int16 = 0
        Dim numAtlNodes As Int16 = 0
        Dim FirstNode As String = " "

        MainTimer.Enabled = False

        ActiveTreeView.BeginUpdate()

        'Clear ActiveTreeView
        ActiveTreeView.Nodes.Clear()

        '----Active Storms Nodes-------------------------------------------------------------------------------------
        'atl 
        RootNodeText = "Atlantic"
        tlnAtlStorms = New TreeNodeAdv(RootNodeText)
        tlnAtlStorms.Font = FontRegular
        tlnAtlStorms.InteractiveCheckBox = True
        ' Each basin root carries a lowercase tag such as "atl storms", which gives code a
        ' label-independent key even after counts are appended to the text.
        tlnAtlStorms.Tag = "atl storms"
        ActiveTreeView.Nodes.Add(tlnAtlStorms)

        'ap
        RootNodeText = "East Pacific"
        tlnEpcStorms = New TreeNodeAdv(RootNodeText)
        tlnEpcStorms.Font = FontRegular
        tlnEpcStorms.InteractiveCheckBox = True
        tlnEpcStorms.Tag = "epc storms"
        ActiveTreeView.Nodes.Add(tlnEpcStorms)

        'nacp
        RootNodeText = "Central Pacific"
        tlnCpcStorms = New TreeNodeAdv(RootNodeText)
        tlnCpcStorms.Font = FontRegular
        tlnCpcStorms.InteractiveCheckBox = True
        tlnCpcStorms.Tag = "cpc storms"
        ActiveTreeView.Nodes.Add(tlnCpcStorms)

        'wpc
        RootNodeText = "West Pacific & N. Indian"
        tlnWpcStorms = New TreeNodeAdv(RootNodeText)
        tlnWpcStorms.Font = FontRegular
        tlnWpcStorms.InteractiveCheckBox = True
        tlnWpcStorms.Tag = "wpc storms"
        ActiveTreeView.Nodes.Add(tlnWpcStorms)

        'spc (nazs)
        RootNodeText = "South Pacific & S. Indian"
        tlnSpcStorms = New TreeNodeAdv(RootNodeText)
        tlnSpcStorms.Font = FontRegular
        tlnSpcStorms.InteractiveCheckBox = True
        tlnSpcStorms.Tag = "spc storms"
        ActiveTreeView.Nodes.Add(tlnSpcStorms)

        '----Wind Nodes---------------------------------------------------------------------------------------------------------------------------------------------------------------------
        'Load Wind Probabilities
        'Root node
        tlnWind = New TreeNodeAdv("Wind Probabilities")

        ' On the Wind and Rain roots, each threshold or day is an option-button child, and the
        ' "Save ..." leaf comes after them.
        tlnWind.ShowCheckBox = True

        'Child node
        tlnWind.Nodes.Add(New TreeNodeAdv("34 kt / 39 mph"))

        ' LastNode is the node just added, so each property is set right after its own Add call.
        tlnWind.LastNode.ShowOptionButton = True

        ''Child node : 50 & 64kt

        tlnWind.Nodes.Add(New TreeNodeAdv("50 kt / 58 mph"))

        tlnWind.LastNode.ShowOptionButton = True

        tlnWind.Nodes.Add(New TreeNodeAdv("64 kt / 74 mph"))

        tlnWind.LastNode.ShowOptionButton = True

        ''Child node
        tlnWind.Nodes.Add(New TreeNodeAdv("Save Wind Probabilities"))

        ''Add root node
        ActiveTreeView.Nodes.Add(tlnWind)

        'Rain

        'Root node
        RootNodeText = "Rain"
        tlnRain = New TreeNodeAdv(RootNodeText)
        tlnRain.ShowCheckBox = True
        tlnRain.InteractiveCheckBox = True

        'Add root node
        ActiveTreeView.Nodes.Add(tlnRain)

        'Add child nodes
        tlnRain.Nodes.Add(New TreeNodeAdv("Day 1"))
        tlnRain.LastNode.ShowOptionButton = True

        tlnRain.Nodes.Add(New TreeNodeAdv("Day 2"))
        tlnRain.LastNode.ShowOptionButton = True

        tlnRain.Nodes.Add(New TreeNodeAdv("Day 3"))
        tlnRain.LastNode.ShowOptionButton = True

        'Add child node
        tlnRain.Nodes.Add(New TreeNodeAdv("Save Rain"))

        'Rivers

        'Root node
        RootNodeText = "Rivers"
        tlnRivers = New TreeNodeAdv(RootNodeText)
        tlnRivers.ShowCheckBox = False
        tlnRivers.InteractiveCheckBox = False
        ' Rivers is expanded and shows no checkbox of its own, so its River Gages and Flood
        ' Outlook checkboxes are visible without a click.
        tlnRivers.Expanded = True

        'Add root node
        ActiveTreeView.Nodes.Add(tlnRivers)

        'Add sub node
        tlnRivers.Nodes.Add(New TreeNodeAdv("River Gages"))
        tlnRivers.LastNode.ShowCheckBox = True


        'Add child nodes
        tlnRivers.Nodes.Add(New TreeNodeAdv("Flood Outlook"))
        tlnRivers.LastNode.ShowCheckBox = True

        'Add child node
        tlnRivers.Nodes.Add(New TreeNodeAdv("Save Rivers"))

        'Tides

        'Root node
        RootNodeText = "Tide Gages"

        tlnTides = New TreeNodeAdv(RootNodeText)
        tlnTides.ShowCheckBox = True
        tlnTides.InteractiveCheckBox = True

        'Add root node
        ActiveTreeView.Nodes.Add(tlnTides)

        'Add child nodes
        tlnTides.Nodes.Add(New TreeNodeAdv("Save Tides"))

        ' Collapsing runs before the storm nodes are loaded, so the expand state of the fixed
        ' roots is reset first.
        ActiveTreeView.CollapseAll()
        ' This call comes after the basin roots are built, because those roots are where the storm
        ' entries are added.
        LoadActiveStormsNodes(initialLoad)

ZeroStormCount:

        'Add count of the storms to the parent node
        '---------------------------------------------------------------------------------------------------------------------

        tlnAtlStorms.Text &= IIf(tlnAtlStorms.HasChildren, "(" & tlnAtlStorms.Nodes.Count.ToString & ")", String.Empty)

        ' A basin with children gets its count appended with no space, so "East Pacific" with 2
        ' storms becomes "East Pacific(2)". A basin with no children keeps its bare name.
        tlnEpcStorms.Text &= IIf(tlnEpcStorms.HasChildren, "(" & tlnEpcStorms.Nodes.Count.ToString & ")", String.Empty)

        tlnCpcStorms.Text &= IIf(tlnCpcStorms.HasChildren, "(" & tlnCpcStorms.Nodes.Count.ToString & ")", String.Empty)

        tlnSpcStorms.Text &= IIf(tlnSpcStorms.HasChildren, "(" & tlnSpcStorms.Nodes.Count.ToString & ")", String.Empty)

        tlnWpcStorms.Text &= IIf(tlnWpcStorms.HasChildren, "(" & tlnWpcStorms.Nodes.Count.ToString & ")", String.Empty)

        '----------------------------------------------------------------------------------------------------------------------------

ExitSub:

        ' The tree must be fully built before EndUpdate, because this is the single point where
        ' the control repaints.
        ActiveTreeView.EndUpdate()

        ' Clearing this flag records that the active tree now matches the current data.
        ActivesTreeViewRefreshNeeded = False

        ' When a storm node is held, it is selected and the extent saved at entry is restored.
        ' This undoes any map movement caused by the selection.
        If Not newStmNodeAtl Is Nothing Then

            ActiveTreeView.SelectedNode = newStmNodeAtl
            StormMap.CurrentExtent = SavedExtent

            ' Each display mode keeps its own map history. The active history is reset to the
            ' single restored extent and the navigation buttons are updated for it.
            If activeStorms.Display Then
                MapHistory.ClearHistory()
                MapHistory.AddMapState(StormMap.CurrentExtent)
                SetForwardBackButtons(True)
            End If

            ' The archive history gets the same reset. SetForwardBackButtons is passed False here,
            ' unlike the True used for the active history.
            If archiveStorms.Display Then
                MapHistoryArchive.ClearHistory()
                MapHistoryArchive.AddMapState(StormMap.CurrentExtent)
                SetForwardBackButtons(False)
            End If

        End If

        ActiveTreeView.Refresh()
        ' The timer is put back to its state at entry, whether it was running or not.
        MainTimer.Enabled = TimerWasEnabled

        ' LoadLinks runs last, after the tree and timer have been restored.
        LoadLinks()

    End Sub

End Class
