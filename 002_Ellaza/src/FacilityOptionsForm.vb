''' <summary>
''' Lets the user view and offset per-facility mobilize, evacuate and closure times held in the
''' shared A_PublicSubs.FacilityData array. Those times are shown one row per facility scenario in
''' FacilityOptionsGridView. On load, GetMostRecentValues snapshots the current times into the
''' Previous* arrays, and LoadOptionsGrid then fills the grid; later actions (apply to selected or
''' all rows, reset to originals, filter, category change) change the shared data, rewrite grid
''' cells or rebuild the grid. ChangeItems reads the chosen radio button through the MobilizeIsSet,
''' EvacIsSet and CloseIsSet flags and adds the typed offset to all five time windows. Cancel copies
''' the Previous* snapshot back before closing, while Close keeps the edits in the shared data.
''' </summary>
Public Class FacilityOptionsForm
    ''' <summary>
    ''' At most one of these three flags is True, set by the radio button handlers; ChangeItems uses
    ''' them to decide whether column 2, 3 or 4 receives the offset. All start False at load, so no
    ''' time changes until a radio button is chosen.
    ''' </summary>
    Dim MobilizeIsSet As Boolean
    Dim EvacIsSet As Boolean
    Dim CloseIsSet As Boolean
    ''' <summary>
    ''' One-based storm category. It is raised to the largest scenario SSCat during the first load,
    ''' or set to 1 to 5 by the category handlers; LoadOptionsGrid derives from it the window whose
    ''' change suffix is shown.
    ''' </summary>
    Dim SSCatSetting As Short
    ''' <summary>
    ''' True only while Form_Load runs the first LoadOptionsGrid. It lets that call raise
    ''' SSCatSetting from the scenarios, and it makes the category handlers ignore events raised
    ''' during that load.
    ''' </summary>
    Dim OriginalFormLoad As Boolean

    ''' <summary>
    ''' Order matters: flags and boxes are reset, the snapshot for Cancel is taken, the grid columns
    ''' are built, and only then is the grid filled with OriginalFormLoad set.
    ''' </summary>
    Private Sub FacilityOptionsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim GridVar As New DataGridView()
        Dim ModTimeLabel As New Label
        Dim CloseTimeLabel As New Label
        Try
            ' Start with no edit type chosen and all offset boxes disabled, so nothing can be
            ' typed until a radio button enables its own box.
            MobilizeButton.Checked = False
            EvacButton.Checked = False
            CloseButton.Checked = False
            CloseTextBox.Enabled = False
            EvacTextBox.Enabled = False
            MobilizeTextBox.Enabled = False
            ' Right-align Cancel with the grid's right edge and chain Close and Reset leftwards
            ' with 10-pixel gaps; ResizeEnd repeats this same layout after every resize.
            CancelBtn.Left = FacilityOptionsGridView.Right - CancelBtn.Width
            CloseBtn.Left = CancelBtn.Left - 10 - CloseBtn.Width
            ResetOriginalButton.Left = CloseBtn.Left - 10 - ResetOriginalButton.Width

            MobilizeIsSet = False
            EvacIsSet = False
            CloseIsSet = False
            ' Snapshot the current times into the Previous* arrays before any edit, so CancelBtn
            ' can undo everything done while the form was open, resets included.
            GetMostRecentValues()
            ' Stays disabled until a click on the grid finds at least one selected row.
            ApplyToSelectedButton.Enabled = False

            ' GridVar now refers to the form's own grid, so the setup below changes
            ' FacilityOptionsGridView itself.
            GridVar = FacilityOptionsGridView

            Dim GridWidth As Short

            ' Set up grid
            With GridVar
                ' Widths are fractions of the grid width less 15 pixels; e.g. a width of 815 gives
                ' GridWidth 800 and a 200-pixel Facility column. The fractions sum to 1.3, so the
                ' nine columns together are wider than the grid.
                GridWidth = .Width - 15
                ' Column indexes used throughout: 0 facility, 1 evacuation type, 2 to 4 mobilize,
                ' evacuate and closure times, 5 their total, 6 to 8 jurisdiction, owner and type.
                .ColumnCount = 9
                .RowCount = 1
                With .ColumnHeadersDefaultCellStyle
                    .BackColor = Color.White
                    .ForeColor = Color.Navy
                    ' Headers use the grid's own font, forced to regular weight.
                    .Font = New Font(GridVar.Font, FontStyle.Regular)
                End With
                With GridVar
                    .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                    .CellBorderStyle = DataGridViewCellBorderStyle.Single
                    .GridColor = Color.Black
                    .RowHeadersVisible = False
                    .Columns(0).Name = "Facility"
                    .Columns(0).Width = GridWidth * 0.25

                    .Columns(1).Name = "Evac. Type"
                    .Columns(1).Width = GridWidth * 0.05

                    .Columns(2).Name = "Mobilize time (hrs)"
                    .Columns(2).Width = GridWidth * 0.15
                    .Columns(3).Name = "Evacuate time (hrs)"
                    .Columns(3).Width = GridWidth * 0.2
                    .Columns(4).Name = "Closure time (hrs)"
                    .Columns(4).Width = GridWidth * 0.15
                    .Columns(5).Name = "Total time (hrs)"
                    .Columns(5).Width = GridWidth * 0.2
                    .Columns(6).Name = "Jurisdiction"
                    .Columns(6).Width = GridWidth * 0.1
                    .Columns(7).Name = "Owner "
                    .Columns(7).Width = GridWidth * 0.1
                    .Columns(8).Name = "Type "
                    .Columns(8).Width = GridWidth * 0.1
                    ' Clicking any cell selects the whole row, which is the unit ChangeItems and
                    ' the grid click handler test for selection.
                    .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                End With
            End With
            ' Reset to 0 so the first LoadOptionsGrid can raise it to the largest SSCat among the
            ' scenarios it walks.
            SSCatSetting = 0

            ' The flag must be True for this call only; clearing it right after lets later reloads
            ' keep whatever category is set.
            OriginalFormLoad = True
            LoadOptionsGrid(GridVar)

            OriginalFormLoad = False

            ClearOffsetBoxes()
        Catch ex As Exception
            TimedAlert("There was an error generated in LoadFacilityOptionsForm")
        End Try
    End Sub

    ''' <summary>
    ''' Writes one cell's text and colours its whole column. The colour goes on the column's
    ''' DefaultCellStyle, not the cell, so every call for a column repaints all its cells the same
    ''' way. Columns 2 to 5 get yellow, green, pink and cyan backgrounds, and any other column uses
    ''' HurrevacListColor. ThisRow must already exist, because the row is read from Rows rather than
    ''' added; a bad index lands in the Catch, which shows the exception message.
    ''' </summary>
    Sub PutFacOptionsOnGrid(ByVal ThisGrid As DataGridView, ByVal ThisRow As Short, ByVal ThisCol As Short, ByVal Text As String)
        Try
            Select Case ThisCol
                Case 2
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Color.Black
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = Color.LightYellow
                Case 3
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Color.Black
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = Color.LightGreen
                Case 4
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Color.Black
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = Color.Pink
                Case 5
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Color.Black
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = Color.LightCyan
                Case Else
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Color.Black
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = A_PublicSubs.HurrevacListColor
            End Select
            ThisGrid.Rows(ThisRow).Cells(ThisCol).Value = Text
        Catch ex As Exception
            TimedAlert("There was an error generated in PutFacEvacOnGrid: " & ex.Message)
        End Try
    End Sub

    '16 aug2008 - code amendment for user must select a row in grid to apply change
    Public Sub ChangeItems(ByVal ChangeAll As Boolean)
        ' Adds the offset from the enabled text box to the chosen time of each row's facility,
        ' then rewrites that time column and the total column of the row. With ChangeAll False
        ' only selected rows change; with True every row does. ChangeItem keeps its value between
        ' rows and is set to 5 after each row. So when no radio button is chosen, no case matches,
        ' no data changes, and only column 5 is refreshed.
        Dim ChangeItem As Short
        Dim OptionsRow As Short
        Dim OptionsText As String
        Dim ShortText As String
        Dim ModTimeText As String
        Dim CheckIfRow As Boolean
        Dim InxLoop As Short
        Dim TestFacFacility As String
        Dim FacNumber As Short
        Dim TotModTime As Single
        Dim OrigModTime As Single
        Dim OriginalModValue As Single
        Dim OrigEvacTime As Single
        Dim NewEvacValue As Single
        Dim TotEvacTime As Single
        Dim OriginalEvacValue As Single
        Dim OrigCloseTime As Single
        Dim NewCloseValue As Single
        Dim TotCloseTime As Single
        Dim OriginalCloseValue As Single
        Dim TotalChangeValue As Single
        Dim ShortNum As Short
        Dim SSIndex As Short
        Dim CompString As String
        Dim FacilityIndex As Short
        Dim BoxCol As Short
        Dim BoxRow As Short
        Dim OptionsGrid As DataGridView
        Dim SmallList(4) As Single
        Dim TimeWindow As Short

        OptionsText = ""
        TestFacFacility = ""
        ModTimeText = ""
        CompString = ""

        OptionsGrid = FacilityOptionsGridView

        ' The selection result is read back from CheckIfRow after the call and then overridden
        ' when ChangeAll is set.
        For BoxRow = 0 To OptionsGrid.RowCount - 1
            Call IsDataGridViewSelectedRow(BoxRow, OptionsGrid, CheckIfRow)

            '16 aug2008
            If ChangeAll = True Then CheckIfRow = True

            If CheckIfRow = True Then
                FacNumber = 0
                TestFacFacility = OptionsGrid.Rows(BoxRow).Cells(0).Value

                ' Rows whose first cell is blank are left alone.
                If Trim(TestFacFacility) = "" Then Continue For ' put in 21 may2007

                ' Linear search for the facility whose AbbrevFacilityName equals the row's first
                ' cell; FacNumber keeps the 0 set above when nothing matches.
                For FacilityIndex = 1 To A_PublicSubs.TotalFacilities
                    CompString = A_PublicSubs.FacilityData(FacilityIndex - 1).AbbrevFacilityName
                    If CompString = TestFacFacility Then
                        FacNumber = FacilityIndex - 1
                        Exit For
                    End If
                Next

                ' Later assignments would win if several flags were True, but the radio handlers
                ' keep only one True.
                If MobilizeIsSet = True Then ChangeItem = 2
                If EvacIsSet = True Then ChangeItem = 3
                If CloseIsSet = True Then ChangeItem = 4

                Select Case ChangeItem
                    Case 2
                        For TimeWindow = 0 To 4
                            ' Val of an empty box is 0, so a blank offset leaves the times
                            ' unchanged. Example: windows 2, 3, 4, 5, 6 with offset -3 become 0,
                            ' 0, 1, 2, 3 after the clamp on the next line.
                            OriginalModValue = A_PublicSubs.FacilityData(FacNumber).MobilizeTime(TimeWindow) + Val(MobilizeTextBox.Text)
                            If OriginalModValue < 0 Then OriginalModValue = 0
                            A_PublicSubs.FacilityData(FacNumber).MobilizeTime(TimeWindow) = OriginalModValue
                            SmallList(TimeWindow) = Math.Round(A_PublicSubs.FacilityData(FacNumber).MobilizeTime(TimeWindow), 1)
                        Next
                        ' The suffix compares window 1 only with its original value, and equality
                        ' gives no suffix. Str pads positive numbers with a leading space, which
                        ' Trim removes, and negatives keep their minus sign, giving e.g. (+2) or
                        ' (-1.5).
                        OrigModTime = A_PublicSubs.FacilityData(FacNumber).MobilizeTime(1)
                        If OrigModTime = A_PublicSubs.FacilityData(FacNumber).OriginalMobilizeTime(1) Then
                            ModTimeText = ""
                        Else
                            TotModTime = OrigModTime - A_PublicSubs.FacilityData(FacNumber).OriginalMobilizeTime(1)
                            If TotModTime > 0 Then
                                ModTimeText = "(+" & Trim(Str(OrigModTime - A_PublicSubs.FacilityData(FacNumber).OriginalMobilizeTime(1))) & ")"
                            Else
                                ModTimeText = "(" & Trim(Str(OrigModTime - A_PublicSubs.FacilityData(FacNumber).OriginalMobilizeTime(1))) & ")"
                            End If
                        End If
                        ' The cell lists the five windows rounded to one decimal, then the suffix,
                        ' e.g. "2 / 3 / 4 / 5 / 6 (+1)".
                        OptionsText = Trim(Str(SmallList(0))) & " / " & Trim(Str(SmallList(1))) & " / " & Trim(Str(SmallList(2))) & " / " & Trim(Str(SmallList(3))) & " / " & Trim(Str(SmallList(4))) & " " & ModTimeText
                        Call PutFacOptionsOnGrid(OptionsGrid, BoxRow, ChangeItem, OptionsText)
                    Case 3
                        For TimeWindow = 0 To 4
                            ' Each window's new value is based on evac cell (0,0) and is then
                            ' written to all 16 response/occupancy cells of that window. Example:
                            ' (0,0) at 4 with offset 1.5 makes all 16 cells 5.5, whatever the
                            ' other cells held before.
                            NewEvacValue = A_PublicSubs.FacilityData(FacNumber).EvacTime(0, 0, TimeWindow) + Val(EvacTextBox.Text)
                            If NewEvacValue < 0 Then NewEvacValue = 0
                            For SSIndex = 0 To 3
                                For InxLoop = 0 To 3
                                    A_PublicSubs.FacilityData(FacNumber).EvacTime(SSIndex, InxLoop, TimeWindow) = NewEvacValue
                                Next
                            Next
                        Next
                        ' As for mobilize, only window 1 of cell (0,0) decides the change suffix.
                        OrigEvacTime = A_PublicSubs.FacilityData(FacNumber).EvacTime(0, 0, 1)
                        If OrigEvacTime = A_PublicSubs.FacilityData(FacNumber).OriginalEvacTime(1) Then
                            ModTimeText = ""
                        Else
                            TotEvacTime = OrigEvacTime - A_PublicSubs.FacilityData(FacNumber).OriginalEvacTime(1)
                            If TotEvacTime > 0 Then
                                ModTimeText = "(+" & Trim(Str(OrigEvacTime - A_PublicSubs.FacilityData(FacNumber).OriginalEvacTime(1))) & ")"
                            Else
                                ModTimeText = "(" & Trim(Str(OrigEvacTime - A_PublicSubs.FacilityData(FacNumber).OriginalEvacTime(1))) & ")"
                            End If
                        End If
                        For TimeWindow = 0 To 4
                            SmallList(TimeWindow) = Math.Round(A_PublicSubs.FacilityData(FacNumber).EvacTime(0, 0, TimeWindow), 1)
                        Next
                        OptionsText = Trim(Str(SmallList(0))) & " / " & Trim(Str(SmallList(1))) & " / " & Trim(Str(SmallList(2))) & " / " & Trim(Str(SmallList(3))) & " / " & Trim(Str(SmallList(4))) & " " & ModTimeText
                        Call PutFacOptionsOnGrid(OptionsGrid, BoxRow, ChangeItem, OptionsText)
                    Case 4
                        For TimeWindow = 0 To 4
                            ' Closure times are one value per window, so the offset is added and
                            ' clamped at zero for each of the five.
                            NewCloseValue = A_PublicSubs.FacilityData(FacNumber).CloseTime(TimeWindow) + Val(CloseTextBox.Text)
                            If NewCloseValue < 0 Then NewCloseValue = 0
                            A_PublicSubs.FacilityData(FacNumber).CloseTime(TimeWindow) = NewCloseValue
                        Next
                        OrigCloseTime = A_PublicSubs.FacilityData(FacNumber).CloseTime(1)
                        If OrigCloseTime = A_PublicSubs.FacilityData(FacNumber).OriginalCloseTime(1) Then
                            ModTimeText = ""
                        Else
                            TotCloseTime = OrigCloseTime - A_PublicSubs.FacilityData(FacNumber).OriginalCloseTime(1)
                            If TotCloseTime > 0 Then
                                ModTimeText = "(+" & Trim(Str(OrigCloseTime - A_PublicSubs.FacilityData(FacNumber).OriginalCloseTime(1))) & ")"
                            Else
                                ModTimeText = "(" & Trim(Str(OrigCloseTime - A_PublicSubs.FacilityData(FacNumber).OriginalCloseTime(1))) & ")"
                            End If
                        End If
                        For TimeWindow = 0 To 4
                            SmallList(TimeWindow) = Math.Round(A_PublicSubs.FacilityData(FacNumber).CloseTime(TimeWindow), 1)
                        Next
                        OptionsText = Trim(Str(SmallList(0))) & " / " & Trim(Str(SmallList(1))) & " / " & Trim(Str(SmallList(2))) & " / " & Trim(Str(SmallList(3))) & " / " & Trim(Str(SmallList(4))) & " " & ModTimeText
                        Call PutFacOptionsOnGrid(OptionsGrid, BoxRow, ChangeItem, OptionsText)
                End Select

                ' The total column is refreshed for every processed row, whatever was edited. Each
                ' current window-1 time is rounded to one decimal before its original is
                ' subtracted, so deltas are measured on the displayed values. Example: mobilize
                ' +2, evac -0.5 and close 0 give a total of 1.5 and the suffix (+1.5); deltas that
                ' cancel to 0 give no suffix.
                ChangeItem = 5
                OrigModTime = A_PublicSubs.FacilityData(FacNumber).MobilizeTime(1)
                OrigModTime = Math.Round(OrigModTime, 1)
                TotModTime = OrigModTime - A_PublicSubs.FacilityData(FacNumber).OriginalMobilizeTime(1)
                OrigEvacTime = A_PublicSubs.FacilityData(FacNumber).EvacTime(0, 0, 1)
                OrigEvacTime = Math.Round(OrigEvacTime, 1)
                TotEvacTime = OrigEvacTime - A_PublicSubs.FacilityData(FacNumber).OriginalEvacTime(1)
                OrigCloseTime = A_PublicSubs.FacilityData(FacNumber).CloseTime(1)
                OrigCloseTime = Math.Round(OrigCloseTime, 1)
                TotCloseTime = OrigCloseTime - A_PublicSubs.FacilityData(FacNumber).OriginalCloseTime(1)
                If TotModTime + TotEvacTime + TotCloseTime = 0 Then
                    ModTimeText = ""
                Else
                    TotalChangeValue = Math.Round((TotModTime + TotEvacTime + TotCloseTime), 1)
                    If TotalChangeValue > 0 Then
                        ModTimeText = "(+" & Trim(Str(TotalChangeValue)) & ")"
                    Else
                        ModTimeText = "(" & Trim(Str(TotalChangeValue)) & ")"
                    End If
                End If
                For TimeWindow = 0 To 4
                    ' Each window's total is mobilize plus evac cell (0,0) plus close for that
                    ' window, rounded to one decimal.
                    SmallList(TimeWindow) = A_PublicSubs.FacilityData(FacNumber).MobilizeTime(TimeWindow) + A_PublicSubs.FacilityData(FacNumber).EvacTime(0, 0, TimeWindow) + A_PublicSubs.FacilityData(FacNumber).CloseTime(TimeWindow)
                    SmallList(TimeWindow) = Math.Round(SmallList(TimeWindow), 1)
                Next
                OptionsText = Trim(Str(SmallList(0))) & " / " & Trim(Str(SmallList(1))) & " / " & Trim(Str(SmallList(2))) & " / " & Trim(Str(SmallList(3))) & " / " & Trim(Str(SmallList(4))) & " " & ModTimeText
                Call PutFacOptionsOnGrid(OptionsGrid, BoxRow, ChangeItem, OptionsText)
            End If
        Next
    End Sub

    Private Sub MobilizeButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MobilizeButton.CheckedChanged
        ' CheckedChanged also fires on the button that gets unchecked, so only the newly checked
        ' button updates state. It sets its own flag, clears the other two and enables only its
        ' own offset box.
        If MobilizeButton.Checked = True Then
            MobilizeIsSet = True
            EvacIsSet = False
            CloseIsSet = False
            MobilizeTextBox.Enabled = True
            EvacTextBox.Enabled = False
            CloseTextBox.Enabled = False
        End If
    End Sub

    Private Sub EvacButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EvacButton.CheckedChanged
        ' Same pattern as MobilizeButton, making the evacuation time the target.
        If EvacButton.Checked = True Then
            MobilizeIsSet = False
            EvacIsSet = True
            CloseIsSet = False
            MobilizeTextBox.Enabled = False
            EvacTextBox.Enabled = True
            CloseTextBox.Enabled = False
        End If
    End Sub

    Private Sub CloseButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.CheckedChanged
        ' Same pattern, making the closure time the target.
        If CloseButton.Checked = True Then
            MobilizeIsSet = False
            EvacIsSet = False
            CloseIsSet = True
            MobilizeTextBox.Enabled = False
            EvacTextBox.Enabled = False
            CloseTextBox.Enabled = True
        End If
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        ' Edits stay in the shared data; only the offset boxes are emptied before closing.
        ClearOffsetBoxes()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch, adding one row per evacuation scenario that is a facility
    ''' scenario and passes the local-area check. When ListSelectedOnly is set, the scenario must
    ''' also pass every filter. Columns 2 to 4 show five windows of each time, with a suffix
    ''' comparing the window picked by SSCatSetting against its original, and column 5 shows window
    ''' totals. The previous sort column and direction are remembered and reapplied once all rows
    ''' are added.
    ''' </summary>
    Private Sub LoadOptionsGrid(ByVal OptionsGrid As DataGridView)

        Dim TimeWindow As Short
        Dim ListRow As Short
        Dim FacilityNumber As Short
        Dim ShortNum As Short
        Dim ShortText As String
        Dim ModTimeText As String
        Dim OptimalString As String
        Dim SmallList(4) As Single
        Dim entry As String
        Dim EvacCountry As Short
        Dim OrigModTime As Single
        Dim TotModTime As Single
        Dim OrigEvacTime As Single
        Dim TotEvacTime As Single
        Dim OrigCloseTime As Single
        Dim TotCloseTime As Single
        Dim TotalChangeValue As Single
        Dim ModTimeLess As Single
        Dim ListCol As Short
        Dim SortColumn As DataGridViewColumn
        Dim SortOrder As ComponentModel.ListSortDirection
        Dim ResponseIndex As Short
        Dim OccupancyIndex As Short
        Dim SSCatIndex As Short
        Dim CountryString As String
        Dim JurisdictionEntry As Object
        Dim TotalSmallList As Single

        ModTimeText = ""
        ShortText = ""

        JurisdictionEntry = ""

        SortColumn = New DataGridViewColumn
        ' An unsorted grid falls back to sorting on column 0.
        If OptionsGrid.SortedColumn Is Nothing Then
            SortColumn = OptionsGrid.Columns(0)
        Else
            SortColumn = OptionsGrid.SortedColumn
        End If

        ' Windows Forms SortOrder is None 0, Ascending 1, Descending 2, while ListSortDirection is
        ' Ascending 0, Descending 1, so subtracting 1 maps one onto the other; e.g. Descending 2
        ' becomes 1. None is treated as Descending.
        If OptionsGrid.SortOrder = System.Windows.Forms.SortOrder.None Then
            SortOrder = ComponentModel.ListSortDirection.Descending
        Else
            SortOrder = OptionsGrid.SortOrder - 1
        End If

        ' Clearing here removes the single row set up in Form_Load as well as any rows from
        ' earlier loads.
        OptionsGrid.Rows.Clear()
        Try

            ' Starts at -1 so the first Rows.Add below makes row 0.
            ListRow = -1 ' Put in 21 may2007 to remove first blank line in grid
            For EvacCountry = 0 To A_PublicSubs.TotalEvacScenarios - 1
                ' In local-area mode only scenarios whose edge-coordinate entry is marked as a
                ' default county are listed.
                If A_PublicSubs.EvacEffectsLocalAreas = True Then
                    If A_PublicSubs.EdgeCoordsArray(A_PublicSubs.EvacScenario(EvacCountry).EdgeCoordsNumber).DefaultCounty = False Then
                        GoTo NextEvacCountry
                    End If
                End If
                If A_PublicSubs.EvacScenario(EvacCountry).Facility = False Then
                    GoTo NextEvacCountry
                End If
                FacilityNumber = A_PublicSubs.EvacScenario(EvacCountry).FacilityNumber
                ' During the first load SSCatSetting becomes the largest SSCat reached here; e.g.
                ' scenarios with 2 and 4 give 4. This runs before filtering, so scenarios later
                ' filtered out also count.
                If OriginalFormLoad = True Then
                    If A_PublicSubs.EvacScenario(EvacCountry).SSCat > SSCatSetting Then
                        SSCatSetting = A_PublicSubs.EvacScenario(EvacCountry).SSCat
                    End If
                End If

                '30 Nov 2006
                If A_PublicSubs.FacilityFilter.ListSelectedOnly = False Then
                    ' Without an active filter every facility scenario goes straight to row
                    ' creation.
                    GoTo needAberration
                End If

                ' Each filter holds a slash-delimited list, and an entry passes only if "/entry/"
                ' occurs in it; e.g. "FL Lee" passes against "/FL Dade/FL Lee/". The delimiters
                ' stop one entry matching inside a longer one. Owner is checked through
                ' FacilityFilterForm.HasEntry instead, and hazard type is upper-cased before the
                ' search.
                JurisdictionEntry = Trim(A_PublicSubs.FacilityData(FacilityNumber).StateAbbrev) & " " & Trim(A_PublicSubs.FacilityData(FacilityNumber).County)
                If InStr(A_PublicSubs.FacilityFilter.SelectedJurisdiction, "/" & JurisdictionEntry & "/") <= 0 Then GoTo NextEvacCountry

                JurisdictionEntry = Trim(A_PublicSubs.FacilityData(FacilityNumber).OwnerUsageName)
                If Not FacilityFilterForm.HasEntry(A_PublicSubs.FacilityFilter.SelectedOwner, JurisdictionEntry) Then GoTo NextEvacCountry

                JurisdictionEntry = Trim(A_PublicSubs.FacilityData(FacilityNumber).TypeAbbrev)
                If InStr(A_PublicSubs.FacilityFilter.SelectedFacilityType, "/" & JurisdictionEntry & "/") <= 0 Then GoTo NextEvacCountry

                JurisdictionEntry = UCase(Trim(A_PublicSubs.FacilityData(FacilityNumber).HazardType))
                If InStr(A_PublicSubs.FacilityFilter.SelectedHazardType, "/" & JurisdictionEntry & "/") <= 0 Then GoTo NextEvacCountry

NeedAberration:
                ListRow = ListRow + 1
                OptionsGrid.Rows.Add("")
                ResponseIndex = A_PublicSubs.EvacScenario(EvacCountry).Response - 1
                If ResponseIndex < 0 Then ResponseIndex = 0
                OccupancyIndex = A_PublicSubs.EvacScenario(EvacCountry).Occupancy - 1
                If OccupancyIndex < 0 Then OccupancyIndex = 0
                ' SSCatSetting is one-based; e.g. 3 gives window index 2, while 0 and 1 both give
                ' window 0.
                SSCatIndex = SSCatSetting - 1
                If SSCatIndex < 0 Then SSCatIndex = 0

                ListCol = 0
                CountryString = A_PublicSubs.EvacScenario(EvacCountry).CountyName
                Call PutFacOptionsOnGrid(OptionsGrid, ListRow, ListCol, CountryString)

                ' put in 26 sept2008
                ListCol = 1
                CountryString = A_PublicSubs.EvacScenario(EvacCountry).ScenarioAbbrev
                ' The scenario abbreviation Flood is displayed as Surge; all others are shown
                ' unchanged.
                If CountryString = "Flood" Then
                    CountryString = "Surge"
                End If
                Call PutFacOptionsOnGrid(OptionsGrid, ListRow, ListCol, CountryString)

                ' Per-row delta accumulators, reset so that column 5 sums only this row's changes.
                ' The cases run in column order, so cases 2 to 4 have set them before case 5 reads
                ' them.
                ModTimeLess = 0
                TotEvacTime = 0
                TotCloseTime = 0
                For ListCol = 2 To 8
                    Select Case ListCol
                        Case 2
                            OrigModTime = A_PublicSubs.FacilityData(FacilityNumber).MobilizeTime(SSCatIndex)
                            If OrigModTime = A_PublicSubs.FacilityData(FacilityNumber).OriginalMobilizeTime(SSCatIndex) Then
                                ModTimeText = ""
                            Else
                                ' The mobilize delta is rounded here, while the evac and close
                                ' deltas stay unrounded until case 5 rounds their sum.
                                ModTimeLess = Math.Round(OrigModTime - A_PublicSubs.FacilityData(FacilityNumber).OriginalMobilizeTime(SSCatIndex), 1)
                                If ModTimeLess > 0 Then
                                    ModTimeText = "(+" & Trim(Str(ModTimeLess)) & ")"
                                Else
                                    ModTimeText = "(" & Trim(Str(ModTimeLess)) & ")"
                                End If
                            End If
                            ' All five windows are listed even though the suffix reflects only the
                            ' selected one.
                            For TimeWindow = 0 To 4
                                SmallList(TimeWindow) = Math.Round(A_PublicSubs.FacilityData(FacilityNumber).MobilizeTime(TimeWindow), 1)
                            Next
                            OptimalString = Trim(Str(SmallList(0))) & " / " & Trim(Str(SmallList(1))) & " / " & Trim(Str(SmallList(2))) & " / " & Trim(Str(SmallList(3))) & " / " & Trim(Str(SmallList(4))) & " " & ModTimeText
                            Call PutFacOptionsOnGrid(OptionsGrid, ListRow, ListCol, OptimalString)
                        Case 3
                            OrigEvacTime = A_PublicSubs.FacilityData(FacilityNumber).EvacTime(0, 0, SSCatIndex)
                            If OrigEvacTime = A_PublicSubs.FacilityData(FacilityNumber).OriginalEvacTime(SSCatIndex) Then
                                ModTimeText = ""
                            Else
                                TotEvacTime = OrigEvacTime - A_PublicSubs.FacilityData(FacilityNumber).OriginalEvacTime(SSCatIndex)
                                If TotEvacTime > 0 Then
                                    ModTimeText = "(+" & Trim(Str(OrigEvacTime - A_PublicSubs.FacilityData(FacilityNumber).OriginalEvacTime(SSCatIndex))) & ")"
                                Else
                                    ModTimeText = "(" & Trim(Str(OrigEvacTime - A_PublicSubs.FacilityData(FacilityNumber).OriginalEvacTime(SSCatIndex))) & ")"
                                End If
                            End If
                            For TimeWindow = 0 To 4
                                SmallList(TimeWindow) = Math.Round(A_PublicSubs.FacilityData(FacilityNumber).EvacTime(0, 0, TimeWindow), 1)
                            Next
                            OptimalString = Trim(Str(SmallList(0))) & " / " & Trim(Str(SmallList(1))) & " / " & Trim(Str(SmallList(2))) & " / " & Trim(Str(SmallList(3))) & " / " & Trim(Str(SmallList(4))) & " " & ModTimeText
                            Call PutFacOptionsOnGrid(OptionsGrid, ListRow, ListCol, OptimalString)
                        Case 4
                            OrigCloseTime = A_PublicSubs.FacilityData(FacilityNumber).CloseTime(SSCatIndex)
                            If OrigCloseTime = A_PublicSubs.FacilityData(FacilityNumber).OriginalCloseTime(SSCatIndex) Then
                                ModTimeText = ""
                            Else
                                TotCloseTime = OrigCloseTime - A_PublicSubs.FacilityData(FacilityNumber).OriginalCloseTime(SSCatIndex)
                                If TotCloseTime > 0 Then
                                    ModTimeText = "(+" & Trim(Str(OrigCloseTime - A_PublicSubs.FacilityData(FacilityNumber).OriginalCloseTime(SSCatIndex))) & ")"
                                Else
                                    ModTimeText = "(" & Trim(Str(OrigCloseTime - A_PublicSubs.FacilityData(FacilityNumber).OriginalCloseTime(SSCatIndex))) & ")"
                                End If
                            End If
                            For TimeWindow = 0 To 4
                                SmallList(TimeWindow) = Math.Round(A_PublicSubs.FacilityData(FacilityNumber).CloseTime(TimeWindow), 1)
                            Next
                            OptimalString = Trim(Str(SmallList(0))) & " / " & Trim(Str(SmallList(1))) & " / " & Trim(Str(SmallList(2))) & " / " & Trim(Str(SmallList(3))) & " / " & Trim(Str(SmallList(4))) & " " & ModTimeText
                            Call PutFacOptionsOnGrid(OptionsGrid, ListRow, ListCol, OptimalString)
                        Case 5
                            ' Example: mobilize +1, evac 0 and close -1 cancel to 0, so the total
                            ' column gets no suffix.
                            If ModTimeLess + TotEvacTime + TotCloseTime = 0 Then
                                ModTimeText = ""
                            Else
                                TotalSmallList = ModTimeLess + TotEvacTime + TotCloseTime
                                TotalSmallList = Math.Round(TotalSmallList, 1)
                                If TotalSmallList > 0 Then
                                    ModTimeText = "(+" & Trim(Str(TotalSmallList)) & ")"
                                Else
                                    ModTimeText = "(" & Trim(Str(TotalSmallList)) & ")"
                                End If
                            End If
                            For TimeWindow = 0 To 4
                                SmallList(TimeWindow) = A_PublicSubs.FacilityData(FacilityNumber).MobilizeTime(TimeWindow) + A_PublicSubs.FacilityData(FacilityNumber).EvacTime(0, 0, TimeWindow) + A_PublicSubs.FacilityData(FacilityNumber).CloseTime(TimeWindow)
                                SmallList(TimeWindow) = Math.Round(SmallList(TimeWindow), 1)
                            Next

                            OptimalString = Trim(Str(SmallList(0))) & " / " & Trim(Str(SmallList(1))) & " / " & Trim(Str(SmallList(2))) & " / " & Trim(Str(SmallList(3))) & " / " & Trim(Str(SmallList(4))) & " " & ModTimeText

                            Call PutFacOptionsOnGrid(OptionsGrid, ListRow, ListCol, OptimalString)
                        Case 6
                            ' Jurisdiction is shown as state and county joined by one space,
                            ' without the trimming the filter applies.
                            entry = A_PublicSubs.FacilityData(FacilityNumber).StateAbbrev
                            entry = entry & " " & A_PublicSubs.FacilityData(FacilityNumber).County
                            Call PutFacOptionsOnGrid(OptionsGrid, ListRow, ListCol, entry)
                        Case 7
                            entry = A_PublicSubs.FacilityData(FacilityNumber).Owner
                            Call PutFacOptionsOnGrid(OptionsGrid, ListRow, ListCol, entry)
                        Case 8
                            entry = A_PublicSubs.FacilityData(FacilityNumber).TypeAbbrev
                            Call PutFacOptionsOnGrid(OptionsGrid, ListRow, ListCol, entry)
                    End Select
                Next
NextEvacCountry:
            Next

            ' Reapplying the remembered sort keeps the user's order across reloads from filter,
            ' reset or category changes; ClearSelection leaves no row selected.
            OptionsGrid.Sort(SortColumn, SortOrder)
            OptionsGrid.ClearSelection()
        Catch ex As Exception
            TimedAlert("There was an error generated in LoadOptionsGrid")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the offset to selected rows only, then empties the boxes so a second click adds
    ''' nothing until a new offset is typed.
    ''' </summary>
    Private Sub ApplyToSelectedButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyToSelectedButton.Click
        Dim ChangeAll As Boolean

        ChangeAll = False
        ChangeItems(ChangeAll)
        ClearOffsetBoxes()
    End Sub

    ''' <summary>
    ''' Same as the selected-rows button, but every row with a facility name is changed.
    ''' </summary>
    Private Sub ApplyToAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyToAllButton.Click
        Dim ChangeAll As Boolean

        ChangeAll = True
        ChangeItems(ChangeAll)
        ClearOffsetBoxes()
    End Sub

    ''' <summary>
    ''' Copies every Original* time back into the current arrays, with the single original evac
    ''' value per window filling all 16 response/occupancy cells, then rebuilds the grid. The
    ''' Previous* snapshot is left untouched, so Cancel still returns to the values at form load.
    ''' The NextEvacCountry label sits before the copy loop, so the loop runs on every pass with
    ''' whatever FacilityNumber last held, starting from 0.
    ''' </summary>
    Private Sub ResetOriginalButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetOriginalButton.Click
        Dim EvacCountry As Short
        Dim OptionsGrid As DataGridView
        Dim FacilityNumber As Short
        Dim TimeWindow As Short
        Dim SSCatNumber As Short
        Dim ResponseIndex As Short
        Dim OccupancyIndex As Short

        For EvacCountry = 0 To A_PublicSubs.TotalEvacScenarios - 1
            If A_PublicSubs.EvacEffectsLocalAreas = True Then
                If A_PublicSubs.EdgeCoordsArray(A_PublicSubs.EvacScenario(EvacCountry).EdgeCoordsNumber).DefaultCounty = False Then
                    GoTo NextEvacCountry
                End If
            End If
            If A_PublicSubs.EvacScenario(EvacCountry).Facility = False Then
                GoTo NextEvacCountry
            End If
            FacilityNumber = A_PublicSubs.EvacScenario(EvacCountry).FacilityNumber
NextEvacCountry:
            For SSCatNumber = 0 To 4
                A_PublicSubs.FacilityData(FacilityNumber).CloseTime(SSCatNumber) = A_PublicSubs.FacilityData(FacilityNumber).OriginalCloseTime(SSCatNumber)
                A_PublicSubs.FacilityData(FacilityNumber).MobilizeTime(SSCatNumber) = A_PublicSubs.FacilityData(FacilityNumber).OriginalMobilizeTime(SSCatNumber)
                For ResponseIndex = 0 To 3
                    For OccupancyIndex = 0 To 3
                        A_PublicSubs.FacilityData(FacilityNumber).EvacTime(ResponseIndex, OccupancyIndex, SSCatNumber) = A_PublicSubs.FacilityData(FacilityNumber).OriginalEvacTime(SSCatNumber)
                    Next
                Next
            Next
        Next

        OptionsGrid = FacilityOptionsGridView
        LoadOptionsGrid(OptionsGrid)
        ClearOffsetBoxes()
    End Sub

    ''' <summary>
    ''' Copies the current close and mobilize times and every evac cell for the five windows into
    ''' the Previous* arrays. RestoreMostRecentValues copies the same fields back the other way. It
    ''' walks the scenarios with the same checks and label placement as ResetOriginalButton_Click.
    ''' </summary>
    Private Sub GetMostRecentValues()
        Dim EvacCountry As Short
        Dim OptionsGrid As DataGridView
        Dim FacilityNumber As Short
        Dim TimeWindow As Short
        Dim SSCatNumber As Short
        Dim ResponseIndex As Short
        Dim OccupancyIndex As Short

        For EvacCountry = 0 To A_PublicSubs.TotalEvacScenarios - 1
            If A_PublicSubs.EvacEffectsLocalAreas = True Then
                If A_PublicSubs.EdgeCoordsArray(A_PublicSubs.EvacScenario(EvacCountry).EdgeCoordsNumber).DefaultCounty = False Then
                    GoTo NextEvacCountry
                End If
            End If
            If A_PublicSubs.EvacScenario(EvacCountry).Facility = False Then
                GoTo NextEvacCountry
            End If
            FacilityNumber = A_PublicSubs.EvacScenario(EvacCountry).FacilityNumber
NextEvacCountry:
            For SSCatNumber = 0 To 4
                A_PublicSubs.FacilityData(FacilityNumber).PreviousCloseTime(SSCatNumber) = A_PublicSubs.FacilityData(FacilityNumber).CloseTime(SSCatNumber)
                A_PublicSubs.FacilityData(FacilityNumber).PreviousMobilizeTime(SSCatNumber) = A_PublicSubs.FacilityData(FacilityNumber).MobilizeTime(SSCatNumber)
                For ResponseIndex = 0 To 3
                    For OccupancyIndex = 0 To 3
                        A_PublicSubs.FacilityData(FacilityNumber).PreviousEvacTime(ResponseIndex, OccupancyIndex, SSCatNumber) = A_PublicSubs.FacilityData(FacilityNumber).EvacTime(ResponseIndex, OccupancyIndex, SSCatNumber)
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Inverse of GetMostRecentValues, called from CancelBtn. It walks the scenarios exactly as the
    ''' snapshot did, so it writes back the same facilities that were copied.
    ''' </summary>
    Private Sub RestoreMostRecentValues()
        Dim EvacCountry As Short
        Dim OptionsGrid As DataGridView
        Dim FacilityNumber As Short
        Dim TimeWindow As Short
        Dim SSCatNumber As Short
        Dim ResponseIndex As Short
        Dim OccupancyIndex As Short

        For EvacCountry = 0 To A_PublicSubs.TotalEvacScenarios - 1
            If A_PublicSubs.EvacEffectsLocalAreas = True Then
                If A_PublicSubs.EdgeCoordsArray(A_PublicSubs.EvacScenario(EvacCountry).EdgeCoordsNumber).DefaultCounty = False Then
                    GoTo NextEvacCountry
                End If
            End If
            If A_PublicSubs.EvacScenario(EvacCountry).Facility = False Then
                GoTo NextEvacCountry
            End If
            FacilityNumber = A_PublicSubs.EvacScenario(EvacCountry).FacilityNumber
NextEvacCountry:
            For SSCatNumber = 0 To 4
                A_PublicSubs.FacilityData(FacilityNumber).CloseTime(SSCatNumber) = A_PublicSubs.FacilityData(FacilityNumber).PreviousCloseTime(SSCatNumber)
                A_PublicSubs.FacilityData(FacilityNumber).MobilizeTime(SSCatNumber) = A_PublicSubs.FacilityData(FacilityNumber).PreviousMobilizeTime(SSCatNumber)
                For ResponseIndex = 0 To 3
                    For OccupancyIndex = 0 To 3
                        A_PublicSubs.FacilityData(FacilityNumber).EvacTime(ResponseIndex, OccupancyIndex, SSCatNumber) = A_PublicSubs.FacilityData(FacilityNumber).PreviousEvacTime(ResponseIndex, OccupancyIndex, SSCatNumber)
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Selects category 1, so the change suffixes compare window 0, and rebuilds the grid; events
    ''' raised during the first load are ignored.
    ''' </summary>
    Private Sub Cat1Button_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim OptionsGrid As DataGridView

        OptionsGrid = FacilityOptionsGridView
        If OriginalFormLoad = True Then Exit Sub
        SSCatSetting = 1
        LoadOptionsGrid(OptionsGrid)
    End Sub

    ''' <summary>
    ''' Selects category 2 (window 1) and rebuilds the grid unless the first load is running.
    ''' </summary>
    Private Sub Cat2Button_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim OptionsGrid As DataGridView

        OptionsGrid = FacilityOptionsGridView
        If OriginalFormLoad = True Then Exit Sub
        SSCatSetting = 2
        LoadOptionsGrid(OptionsGrid)
    End Sub

    ''' <summary>
    ''' Selects category 3 (window 2) and rebuilds the grid unless the first load is running.
    ''' </summary>
    Private Sub Cat3Button_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim OptionsGrid As DataGridView

        OptionsGrid = FacilityOptionsGridView
        If OriginalFormLoad = True Then Exit Sub
        SSCatSetting = 3
        LoadOptionsGrid(OptionsGrid)
    End Sub

    ''' <summary>
    ''' Selects category 4 (window 3) and rebuilds the grid unless the first load is running.
    ''' </summary>
    Private Sub Cat4Button_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim OptionsGrid As DataGridView

        OptionsGrid = FacilityOptionsGridView
        If OriginalFormLoad = True Then Exit Sub
        SSCatSetting = 4
        LoadOptionsGrid(OptionsGrid)
    End Sub

    ''' <summary>
    ''' Selects category 5 (window 4) and rebuilds the grid unless the first load is running.
    ''' </summary>
    Private Sub Cat5Button_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim OptionsGrid As DataGridView

        OptionsGrid = FacilityOptionsGridView
        If OriginalFormLoad = True Then Exit Sub
        SSCatSetting = 5
        LoadOptionsGrid(OptionsGrid)
    End Sub

    ''' <summary>
    ''' Shows the filter dialog modally, then sets the button caption by whether a filter is active
    ''' and reloads the grid so the filter takes effect.
    ''' </summary>
    Private Sub FilterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterButton.Click

        Dim OptionsGrid As DataGridView

        FacilityFilterForm.ShowDialog()

        If A_PublicSubs.FacilityFilter.ListSelectedOnly = True Then
            FilterButton.Text = "Filter (Some)"
        Else
            FilterButton.Text = "Filter (ALL)"
        End If

        OptionsGrid = FacilityOptionsGridView
        LoadOptionsGrid(OptionsGrid)

    End Sub

    ''' <summary>
    ''' Enables Apply to Selected when at least one row is selected. SetButtonTrue starts False, so
    ''' with no selected row the button is disabled.
    ''' </summary>
    Private Sub FacilityOptionsGridView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FacilityOptionsGridView.Click
        Dim ListRow As Short
        Dim CheckIfRow As Boolean
        Dim SetButtonTrue As Boolean
        Dim OptionsGrid As DataGridView

        OptionsGrid = FacilityOptionsGridView

        For ListRow = 0 To OptionsGrid.RowCount - 1
            Call IsDataGridViewSelectedRow(ListRow, OptionsGrid, CheckIfRow)

            If CheckIfRow = True Then SetButtonTrue = True
        Next

        If SetButtonTrue = True Then
            ApplyToSelectedButton.Enabled = True
        Else
            ApplyToSelectedButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Undoes every change made since the form loaded, resets included, before closing.
    ''' </summary>
    Private Sub CancelBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelBtn.Click
        Call RestoreMostRecentValues()
        ClearOffsetBoxes()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps the grid filling the form with margins of 40 pixels across and 180 pixels down, and
    ''' places the buttons and Label1 5 pixels below it. It then repeats the right-aligned button
    ''' chain from Form_Load.
    ''' </summary>
    Private Sub FacilityOptionsForm_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        FacilityOptionsGridView.Height = Me.Height - 180
        FacilityOptionsGridView.Width = Me.Width - 40
        FilterButton.Top = FacilityOptionsGridView.Bottom + 5
        ResetOriginalButton.Top = FacilityOptionsGridView.Bottom + 5
        CloseBtn.Top = FacilityOptionsGridView.Bottom + 5
        CancelBtn.Top = FacilityOptionsGridView.Bottom + 5
        Label1.Top = FacilityOptionsGridView.Bottom + 5

        CancelBtn.Left = FacilityOptionsGridView.Right - CancelBtn.Width
        CloseBtn.Left = CancelBtn.Left - 10 - CloseBtn.Width
        ResetOriginalButton.Left = CloseBtn.Left - 10 - ResetOriginalButton.Width
    End Sub

    ''' <summary>
    ''' Empties all three offset boxes; Val of empty text is 0, so an apply after this changes
    ''' nothing until an offset is typed.
    ''' </summary>
    Private Sub ClearOffsetBoxes()
        MobilizeTextBox.Clear()
        EvacTextBox.Clear()
        CloseTextBox.Clear()
    End Sub
End Class
