''' <summary>
''' Shows every loaded evacuation scenario in a grid sorted by location, lets the user narrow it by
''' state, and on Continue writes the chosen scenario back into shared decision-arc globals. Load
''' runs LoadStates, then CreateDataTable, which binds a sorted DataView to the grid, then sizes the
''' columns, preselects a default row and applies the state filter. Each grid row keeps its position
''' in the EvacScenario array in a hidden Index column. That value, not the row position in the
''' sorted and filtered view, is what ContinueButton_Click stores.
''' </summary>
Public Class EvacScenarioSelectForm

    Private DataIndex() As Short

    Private Sub EvacScenarioSelectForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ReDim DataIndex(TotalEvacScenarios)
        Dim i, c As Short
        Dim j As Short
        Dim EvacScenarioError As String = ""

        Dim ErrorCellIndex As Short

        Try

            OverlayArcCheckBox.Checked = False
            ' Slot 1 holds the first decision-arc scenario; overlaying is disabled when that
            ' scenario is a facility.
            ErrorCellIndex = DecArcEvacLocation(1)
            EvacScenarioFormSelectedItem = -1

            If Not DecisionArcsOn Then OverlayArcCheckBox.Visible = False
            If EvacScenario(ErrorCellIndex).Facility Then
                OverlayArcCheckBox.Enabled = False
            Else
                OverlayArcCheckBox.Enabled = True
            End If

            ' c first holds the usable grid width, 20 pixels less than the grid, and is reused
            ' below as a loop counter.
            c = EvacSelectGrid.Width - 20

            Dim RowTextStyle As DataGridViewCellStyle
            EvacSelectGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ' The local variable refers to the header's own style object, so these assignments
            ' restyle the column headers directly.
            RowTextStyle = EvacSelectGrid.ColumnHeadersDefaultCellStyle
            RowTextStyle.BackColor = Color.White
            RowTextStyle.ForeColor = Color.Navy
            RowTextStyle.Font = New Font(EvacSelectGrid.Font, FontStyle.Regular)
            RowTextStyle = Nothing

            LoadStates()

            ' Must run before the column formatting below, because the grid's columns only exist
            ' once the DataView is bound.
            CreateDataTable()

            With EvacSelectGrid
                ' format columns
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False

                .MultiSelect = False

                ' For example, a 420-pixel grid gives c = 400, so the columns are 140, 48 and 212
                ' pixels wide.
                .Columns(0).Width = c * 0.35
                .Columns(1).Width = c * 0.12
                .Columns(2).Width = c * 0.53
                ' hide all the others
                .Columns(3).Visible = False
                .Columns(4).Visible = False

            End With

            For i = 0 To TotalEvacScenarios - 1 ' number of scenarios
                For c = 0 To TotalEvacScenarios - 1 ' number of scenarios
                    ' Compares against rows in sorted order, so a match stores the grid row
                    ' position. When several rows match, the last one wins.
                    If EvacSelectGrid.Rows(i).Cells(0).Value = EvacScenario(ChosenEvacLocation).StateAbbrev + " " + EvacScenario(ChosenEvacLocation).CountyName Then
                        If EvacSelectGrid.Rows(i).Cells(2).Value = EvacScenario(ChosenEvacLocation).ScenarioName Then
                            DefaultDecArcListItem = i
                        End If
                    End If
                Next
            Next

            EvacSelectGrid.ClearSelection()

            If DefaultDecArcListItem < 0 Then
                ' no current dec arc; select first row 
                DefaultDecArcListItem = 0
            End If
            ' A stored position beyond the last data row falls back to the first row.
            If DefaultDecArcListItem > EvacSelectGrid.RowCount - 2 Then
                ' make sure we can select it... since it has "All Locations" we are 2 rows less than count
                DefaultDecArcListItem = 0
            End If
            EvacSelectGrid.Rows(DefaultDecArcListItem).Selected = True

            Dim tCell As DataGridViewCell
            tCell = EvacSelectGrid.Rows(0).Cells(0)

            ' Finds the selected row so the grid can scroll it into view.
            For i = 0 To EvacSelectGrid.RowCount - 1
                If EvacSelectGrid.Rows(i).Cells(0).Selected Then
                    tCell = EvacSelectGrid.Rows(i).Cells(0)
                End If
            Next
            EvacSelectGrid.FirstDisplayedCell = tCell
            FilterRows()

        Catch e1 As Exception
            ' Only the no-scenarios case is reported; any other exception leaves the form as far
            ' as it was built.
            EvacScenarioError = ""
            If TotalEvacScenarios = 0 Then
                EvacScenarioError = "There are no EvacData plugins on your PC. " & vbCrLf & "Select/Download some from the Setup Panel..."
                MsgBox(EvacScenarioError)
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Fills one table row per scenario. Index counts up once per row, so it equals J and survives
    ''' the later sort and filter. Scenario abbreviations FLOOD and WIND are shown as "Facility",
    ''' and the evacuation type FLOOD is shown as "Surge".
    ''' </summary>
    Private Sub CreateDataTable()

        Dim EvacTable As New DataTable
        Dim EvacRow As DataRow
        Dim DV As DataView
        Dim i As Integer
        Dim S As String
        i = 0

        ' Create 5 columns

        EvacTable.Columns.Add(New DataColumn("Location"))
        EvacTable.Columns.Add(New DataColumn("Scenario"))
        EvacTable.Columns.Add(New DataColumn("Evacuation Type"))
        EvacTable.Columns.Add(New DataColumn("Index", i.GetType))
        EvacTable.Columns.Add(New DataColumn("State"))

        ' Create each row in Evacuation Table from EvacScenario array

        Dim J As Int32
        For J = 0 To TotalEvacScenarios - 1

            EvacRow = EvacTable.NewRow
            For Each c As DataColumn In EvacTable.Columns
                Select Case c.ColumnName
                    Case "Location"
                        S = EvacScenario(J).StateAbbrev + " " + EvacScenario(J).CountyName
                        EvacRow(c.ColumnName) = S
                    Case "Scenario"
                        S = EvacScenario(J).ScenarioAbbrev
                        If Trim(UCase(S)) = "FLOOD" Or Trim(UCase(S)) = "WIND" Then S = "Facility"
                        EvacRow(c.ColumnName) = S
                    Case "Evacuation Type"
                        S = EvacScenario(J).ScenarioName
                        If Trim(UCase(S)) = "FLOOD" Then S = "Surge"
                        EvacRow(c.ColumnName) = S
                    Case "Index"
                        EvacRow(c.ColumnName) = i
                        i = i + 1
                    Case "State" ' full state name
                        EvacRow(c.ColumnName) = GetStateName(EvacScenario(J).StateAbbrev)
                End Select
            Next

            EvacTable.Rows.Add(EvacRow)
        Next

        ' Sort Evacuation Table by location
        DV = EvacTable.DefaultView
        ' The string sort on "State County" makes grid positions differ from array positions.
        DV.Sort = "Location ASC"
        EvacSelectGrid.DataSource = DV

    End Sub

    ''' <summary>
    ''' Adds each distinct full state name once, plus the "All Scenarios" entry. FilterRows matches
    ''' that entry exactly, including its leading spaces.
    ''' </summary>
    Private Sub LoadStates()

        Dim i As Int32
        Dim S As String
        StateList.Items.Clear()
        For i = 0 To TotalEvacScenarios - 1
            S = GetStateName(EvacScenario(i).StateAbbrev)
            If Not StateList.Items.Contains(S) Then
                StateList.Items.Add(S)
            End If
        Next
        StateList.Items.Add("   All Scenarios")
        StateList.Sorted = True

    End Sub

    Private Sub ContinueButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContinueButton.Click

        ' With no row selected, the click does nothing and the form stays open.
        If EvacSelectGrid.SelectedRows.Count = 0 Then
            ' pen up
        Else
            Dim ControlCount As Short
            Dim SelectedDataRow As DataGridViewRow = EvacSelectGrid.SelectedRows(0)

            ' Reads the hidden array position rather than the visible row number.
            ChosenEvacLocation = SelectedDataRow.Cells("Index").Value

            CurrentSetupSettings.DecisionArcLocation = ChosenEvacLocation
            ChosenEvacLocationToAlertFor = CurrentSetupSettings.DecisionArcLocation
            DefaultDecArcListItem = ChosenEvacLocation
            EvacScenarioFormSelectedItem = ChosenEvacLocation

            ' DecArcEvacLocation slots 1 to 3 hold up to three overlaid arcs. Take slots A, B, C
            ' with a count of 3 and a new choice D: the count reaches 4, the loop copies A to slot
            ' 0, B to slot 1 and C to slot 2, D goes to slot 3, and the count goes back to 3. The
            ' result is B, C, D.
            If OverlayArcCheckBox.Checked Then
                NumberDecArcs = NumberDecArcs + 1
                If NumberDecArcs > 3 Then
                    For ControlCount = 1 To 3
                        DecArcEvacLocation(ControlCount - 1) = DecArcEvacLocation(ControlCount)
                    Next
                    DecArcEvacLocation(3) = ChosenEvacLocation
                    NumberDecArcs = 3
                End If
            Else
                ' Without overlay, only slot 1 is used, and it is overwritten below.
                NumberDecArcs = 1
            End If

            DecArcEvacLocation(NumberDecArcs) = ChosenEvacLocation
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            DecArcCustomSpeedOn = False
            Me.Close()
        End If

    End Sub


    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelItButton.Click

        ' Cancel leaves all shared selection globals unchanged.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub
    Private Sub FilterRows()
        Dim dv As DataView = EvacSelectGrid.DataSource

        ' Nothing selected in the state list means no filter is applied.
        If StateList.SelectedItem Is Nothing Then Exit Sub
        If StateList.SelectedItem.ToString() = "   All Scenarios" Then
            dv.RowFilter = "State LIKE '*'"
        Else
            ' LIKE with a trailing wildcard matches state names beginning with the selected name.
            ' The "*" above matches every row.
            dv.RowFilter = "State LIKE '" & StateList.SelectedItem.ToString.Trim & "*'"
        End If
    End Sub

    Private Sub StateList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StateList.SelectedIndexChanged
        FilterRows()
    End Sub
End Class
