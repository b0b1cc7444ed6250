' Rebuilds the storm tree on the form from the in-memory storm tables, one child node per active
' storm under its ocean basin node. Each storm node is tagged with its storm file path, which is
' also the key into the activeStorms collection. Storms not yet in that collection are loaded
' through GetAdvisoryData, and the collection's checked state then drives the node's check box and
' the map. The initialLoad flag chooses whether check state comes from the per-basin setup
' defaults or from each storm's remembered selection.
Imports System.Data.SqlClient
Imports MapSuite = ThinkGeo.MapSuite.Core
Imports MapSuiteDesktop = ThinkGeo.MapSuite.DesktopEdition
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools.XPMenus

Imports System.Management

Imports System.Security
Imports System.Security.Principal
Imports GemBox
Imports System.Data.SqlServerCe
Imports Ellaza.Common.Utilities
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Interop


Partial Public Class Ellaza
Inherits HurrevacBaseForm

    ''' <summary>
    ''' Fills the basin nodes of ActiveTreeView from StormStats and AdvisoryStats, then syncs each
    ''' storm with activeStorms and redraws the map. Pass True on first load to apply the per-basin
    ''' defaults; pass False on a refresh to keep the user's earlier check choices.
    ''' </summary>
    Private Sub LoadActiveStormsNodes(ByVal initialLoad As Boolean)
        Dim atlanticStorms As TreeNodeAdv = Nothing
        Dim cpacStorms As TreeNodeAdv
        Dim eastpacStorms As TreeNodeAdv = Nothing
        cpacStorms = Nothing
        Dim wpacStorms As TreeNodeAdv = Nothing
        Dim spacStorms As TreeNodeAdv = Nothing

        Dim atlType As String
        Dim count As Integer = 0
        Dim StormNode As TreeNodeAdv = Nothing
        Dim NodeName As String = String.Empty
        Dim atlanticSubNode As TreeNodeAdv = Nothing

        ' Finds the five basin nodes by their Tag strings and empties them, so repeated calls
        ' rebuild the children instead of appending duplicates. A basin whose node is not found
        ' stays Nothing, so any storm in that basin needs its basin node present in the tree.
        For Each basinNode As TreeNodeAdv In ActiveTreeView.Nodes
            If basinNode.Tag = "atl storms" Then
                atlanticStorms = basinNode
                atlanticStorms.Nodes.Clear()
                count += 1
            ElseIf basinNode.Tag = "epc storms" Then
                eastpacStorms = basinNode
                eastpacStorms.Nodes.Clear()
                count += 1
            ElseIf basinNode.Tag = "cpc storms" Then
                cpacStorms = basinNode
                cpacStorms.Nodes.Clear()
                count += 1
            ElseIf basinNode.Tag = "wpc storms" Then
                wpacStorms = basinNode
                wpacStorms.Nodes.Clear()
                count += 1
            ElseIf basinNode.Tag = "spc storms" Then
                spacStorms = basinNode
                spacStorms.Nodes.Clear()
                count += 1
            End If
            ' All five basins have been found, so the rest of the top-level nodes need not be
            ' scanned.
            If count = 5 Then Exit For
        Next

        Dim i As Integer
        ' StormStats is read from index 1 up to NumberActiveStorms, and the same index i selects
        ' that storm's row in AdvisoryStats.
        For i = 1 To NumberActiveStorms
            atlType = StormStats(i).Basin
            If atlType = "ATL" Then
                ' The label uses the storm's latest advisory, at column NumberOfAdvisories; for
                ' example, a storm named Ana with 7 advisories whose last AdvisoryNumber is "7"
                ' gets the label "Ana #7".
                NodeName = StormStats(i).StormName & " #" & AdvisoryStats(i, StormStats(i).NumberOfAdvisories).AdvisoryNumber
                StormNode = New TreeNodeAdv(NodeName)
                ' The file path in the Tag is the key used later to look the storm up in
                ' activeStorms.
                StormNode.Tag = StormStats(i).STMFileFullPath
                atlanticStorms.Nodes.Add(StormNode)
                atlanticStorms.LastNode.ShowCheckBox = True
                ''''''''''''''''''''''''''''''''''''''''
                If SelectedStorm.StormName IsNot Nothing Then
                    ' Matching ignores case and surrounding spaces. When several storms match, the
                    ' one latest in StormStats is recorded.
                    If StormStats(i).StormName.Trim.ToLower = SelectedStorm.StormName.ToLower.Trim Then
                        atlanticSubNode = atlanticStorms.LastNode
                    End If
                End If
                ''''''''''''''''''''''''''''''''''''''''
                If initialLoad Then
                    ' On first load the basin default both checks the node and writes back into
                    ' StormStats, so a later refresh with initialLoad False keeps that choice.
                    atlanticStorms.LastNode.Checked = CurrentSetupSettings.DefaultAtlantic
                    StormStats(i).StormSelected = CurrentSetupSettings.DefaultAtlantic

                Else
                    ' On a refresh the check state is restored from the stored flag rather than
                    ' the defaults.
                    atlanticStorms.LastNode.Checked = StormStats(i).StormSelected
                End If
            ElseIf atlType = "EPC" Then
                ' The eastern, central, western and southern Pacific branches repeat the Atlantic
                ' steps and differ only in the basin node and the setup default they use.
                NodeName = StormStats(i).StormName & " #" & AdvisoryStats(i, StormStats(i).NumberOfAdvisories).AdvisoryNumber
                StormNode = New TreeNodeAdv(NodeName)
                StormNode.Tag = StormStats(i).STMFileFullPath
                eastpacStorms.Nodes.Add(StormNode)
                eastpacStorms.LastNode.ShowCheckBox = True
                ''''''''''''''''''''''''''''''''''''''''
                If SelectedStorm.StormName IsNot Nothing Then
                    If StormStats(i).StormName.Trim.ToLower = SelectedStorm.StormName.ToLower.Trim Then
                        atlanticSubNode = eastpacStorms.LastNode
                    End If
                End If
                ''''''''''''''''''''''''''''''''''''''''
                If initialLoad Then
                    eastpacStorms.LastNode.Checked = CurrentSetupSettings.DefaultEastPacific
                    StormStats(i).StormSelected = CurrentSetupSettings.DefaultEastPacific
                Else
                    eastpacStorms.LastNode.Checked = StormStats(i).StormSelected
                End If
            ElseIf atlType = "CPC" Then
                NodeName = StormStats(i).StormName & " #" & AdvisoryStats(i, StormStats(i).NumberOfAdvisories).AdvisoryNumber
                StormNode = New TreeNodeAdv(NodeName)
                StormNode.Tag = StormStats(i).STMFileFullPath
                cpacStorms.Nodes.Add(StormNode)
                cpacStorms.LastNode.ShowCheckBox = True
                ''''''''''''''''''''''''''''''''''''''''
                If SelectedStorm.StormName IsNot Nothing Then
                    If StormStats(i).StormName.Trim.ToLower = SelectedStorm.StormName.ToLower.Trim Then
                        atlanticSubNode = cpacStorms.LastNode
                    End If
                End If
                ''''''''''''''''''''''''''''''''''''''''
                If initialLoad Then
                    cpacStorms.LastNode.Checked = CurrentSetupSettings.DefaultCentralPacific
                    StormStats(i).StormSelected = CurrentSetupSettings.DefaultCentralPacific
                Else
                    cpacStorms.LastNode.Checked = StormStats(i).StormSelected
                End If
            ElseIf atlType = "WPC" Then
                NodeName = StormStats(i).StormName & " #" & AdvisoryStats(i, StormStats(i).NumberOfAdvisories).AdvisoryNumber
                StormNode = New TreeNodeAdv(NodeName)
                StormNode.Tag = StormStats(i).STMFileFullPath
                wpacStorms.Nodes.Add(StormNode)
                wpacStorms.LastNode.ShowCheckBox = True
                ''''''''''''''''''''''''''''''''''''''''
                If SelectedStorm.StormName IsNot Nothing Then
                    If StormStats(i).StormName.Trim.ToLower = SelectedStorm.StormName.ToLower.Trim Then
                        atlanticSubNode = wpacStorms.LastNode
                    End If
                End If
                ''''''''''''''''''''''''''''''''''''''''
                If initialLoad Then
                    wpacStorms.LastNode.Checked = CurrentSetupSettings.DefaultWestPacific
                    StormStats(i).StormSelected = CurrentSetupSettings.DefaultWestPacific
                Else
                    wpacStorms.LastNode.Checked = StormStats(i).StormSelected
                End If
            ElseIf atlType = "SPC" Then
                NodeName = StormStats(i).StormName & " #" & AdvisoryStats(i, StormStats(i).NumberOfAdvisories).AdvisoryNumber
                StormNode = New TreeNodeAdv(NodeName)
                StormNode.Tag = StormStats(i).STMFileFullPath
                spacStorms.Nodes.Add(StormNode)
                spacStorms.LastNode.ShowCheckBox = True
                ''''''''''''''''''''''''''''''''''''''''
                If SelectedStorm.StormName IsNot Nothing Then
                    If StormStats(i).StormName.Trim.ToLower = SelectedStorm.StormName.ToLower.Trim Then
                        atlanticSubNode = spacStorms.LastNode
                    End If
                End If
                ''''''''''''''''''''''''''''''''''''''''
                If initialLoad Then
                    spacStorms.LastNode.Checked = CurrentSetupSettings.DefaultSouthPacific
                    StormStats(i).StormSelected = CurrentSetupSettings.DefaultSouthPacific
                Else
                    spacStorms.LastNode.Checked = StormStats(i).StormSelected
                End If
            End If

            ' StormNode holds the node built in this or an earlier pass, so it is Nothing only
            ' before the first storm with a recognised basin code.
            If StormNode IsNot Nothing Then
                ' A storm is loaded into activeStorms only once, keyed by its file path, so
                ' refreshes do not reload storms already there.
                If Not activeStorms.Contains(StormNode.Tag) Then
                    GetAdvisoryData(CStr(StormNode.Tag), _mapMaster, activeStorms)
                End If
                If activeStorms.Contains(StormNode.Tag) Then
                    ' The collection's Checked value replaces the check set above from the
                    ' defaults or StormSelected, so activeStorms has the final say on what is
                    ' shown.
                    StormNode.Checked = activeStorms.Item(StormNode.Tag.ToString()).Checked
                    If (activeStorms.Item(StormNode.Tag.ToString()).Checked) Then activeStorms.SelectStorm(activeStorms.Item(StormNode.Tag.ToString()))
                    ' The map is finalized once per storm found in the collection, whether or not
                    ' that storm is checked.
                    FinalizeMap(False)
                End If
            End If
        Next

        ' Repaints the tree at once, so the rebuilt nodes and check boxes appear without waiting
        ' for the next paint.
        ActiveTreeView.Update()
    End Sub

End Class
