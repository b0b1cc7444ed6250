''' <summary>
''' A form for reviewing and editing the evacuation settings of every non-facility EvacScenario
''' entry. Load copies each scenario's category, occupancy, response and buffer hours into Temp
''' arrays, fills and sorts the grid, and builds DataIndex to map sorted rows back to scenarios. The
''' Apply buttons then write the option choices straight into EvacScenario and the grid. OK saves
''' the buffer settings and the selected row, warning when a category is below the advisory
''' forecast. Cancel copies the Temp snapshots back if either Apply button has run.
''' </summary>
Public Class EvacOptionsForm

    ''' <summary>
    ''' Set True by either Apply button; Cancel restores the snapshots only when this is set.
    ''' </summary>
    Dim Changed As Boolean
    ''' <summary>
    ''' True for the whole of Load so that option CheckedChanged handlers fired by Load's own
    ''' assignments return at once.
    ''' </summary>
    Dim LoadingForm As Boolean
    Dim CalledFromRiskProfile As Boolean
    ''' <summary>
    ''' Maps a grid row index, after the sort in Load, to the EvacScenario index shown on that row.
    ''' </summary>
    Dim DataIndex() As Integer

    ''' <summary>
    ''' Snapshot arrays filled in Load and copied back by Cancel, each sized TotalEvacScenarios + 1
    ''' and indexed like EvacScenario.
    ''' </summary>
    Dim TempResponse() As Integer
    Dim TempUserSSCat() As Integer
    ''' <summary>
    ''' Highest UserSSCat among non-facility scenarios; Load uses it to choose which category option
    ''' starts checked.
    ''' </summary>
    Dim MaxUserSSCat As Short
    Dim TempRPCatChanged() As Boolean

    Dim TempOccupancy() As Integer
    Dim TempBufferHrs() As Short

    ''' <summary>
    ''' Runs the whole setup inside one Try, so any failure shows the plugin message and closes the
    ''' form.
    ''' </summary>
    Private Sub EvacOptionsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Temp, TempSpeed, TempOcc As Short
        Dim TotalOcc, TotalResp As Short
        Dim MsgToDisplay, s As String
        Dim index2, TotalItemsInList As Short
        Dim RowWidth As Integer
        Dim Reverse As System.ComponentModel.ListSortDirection
        Dim SortCol As System.Windows.Forms.DataGridViewColumn

        ' ReDim sizes each array to TotalEvacScenarios + 1 elements, enough for every scenario
        ' index the loops below use.
        ReDim TempResponse(TotalEvacScenarios)
        ReDim TempOccupancy(TotalEvacScenarios)
        ReDim TempBufferHrs(TotalEvacScenarios)
        ReDim TempUserSSCat(TotalEvacScenarios)
        ReDim TempRPCatChanged(TotalEvacScenarios)
        ReDim DataIndex(TotalEvacScenarios)

        If TurnOffAlertSelectionCapability = True Then
            GroupBox5.Enabled = False
        Else
            GroupBox5.Enabled = True
        End If


        Try
            LoadingForm = True
            'run just to make sure direct hit times have been set
            ComputeDirectHitTimes()


            ' Prefixes "OLD" when the advisory on show is not the last record; the number is
            ' padded to two digits, e.g. Str(7) gives " 7", LTrim gives "7", and Right("007", 2)
            ' gives "07", while 12 stays "12".
            If CurrentStormThisRecord = CurrentStormTotalRecords Then
                MsgToDisplay = " Advisory " & Advisory1(CurrentStormThisRecord).StormName & " # " _
                            & Strings.Right("00" & LTrim(Str(Advisory1(CurrentStormThisRecord).AdvyNumber)), 2)
            Else
                MsgToDisplay = " OLD Advisory " & Advisory1(CurrentStormThisRecord).StormName & " # " _
                            & Strings.Right("00" & LTrim(Str(Advisory1(CurrentStormThisRecord).AdvyNumber)), 2)
            End If
            If DoSingleEvacLocation = True Then
                Me.Text = "Choose A Location/Evac Type for- " & MsgToDisplay
            Else
                Me.Text = "Select Evacuation Options for- " & MsgToDisplay
            End If
            Changed = False 'set to no changes yet

            ' Column widths are fractions of the grid width less 20; e.g. a 520-pixel grid gives
            ' RowWidth 500, so Location is 147, Cat. 29 and Occ. 49 pixels.
            RowWidth = EvacOptionsGrid.Width - 20
            With EvacOptionsGrid
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                ' Ten columns are created, but only the first seven are named and sized here and
                ' filled by the loops below.
                .ColumnCount = 10
                .RowCount = 1
                'Format the column header text.
                With .ColumnHeadersDefaultCellStyle
                    .BackColor = Color.White
                    .ForeColor = Color.Navy
                    .Font = New Font(EvacOptionsGrid.Font, FontStyle.Regular)
                End With
                'Lines and Borders....
                With EvacOptionsGrid
                    .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                    .CellBorderStyle = DataGridViewCellBorderStyle.Single
                    .GridColor = Color.Black
                    .RowHeadersVisible = False
                End With
                'Column Headings
                With EvacOptionsGrid
                    .Columns(0).Name = "Location"
                    .Columns(0).Width = RowWidth * 0.294
                    .Columns(1).Name = "Scenario"
                    .Columns(1).Width = RowWidth * 0.147
                    .Columns(2).Name = "Cat."
                    .Columns(2).Width = RowWidth * 0.058
                    .Columns(3).Name = "Occ."
                    .Columns(3).Width = RowWidth * 0.098
                    .Columns(4).Name = "Resp."
                    .Columns(4).Width = RowWidth * 0.117
                    .Columns(5).Name = "SB"
                    .Columns(5).Width = RowWidth * 0.055
                    .Columns(6).Name = "Total Evac Hrs."
                    .Columns(6).Width = RowWidth * 0.235
                End With
            End With
            SSCat1Option.Checked = False
            SSCat2Option.Checked = False
            SSCat3Option.Checked = False
            SSCat4Option.Checked = False
            SSCat5Option.Checked = False

            ' Items are added for 0 to 10 in order, so a combo index equals that many buffer
            ' hours; the Apply buttons rely on this when they use SelectedIndex as hours.
            BufferCombo.Items.Clear()
            For Temp = 0 To 10
                BufferCombo.Items.Add(Str(Temp))
            Next Temp
            ' An EvacBufferAmount outside 0 to 10 makes this assignment throw, which sends Load to
            ' its Catch.
            BufferCombo.SelectedIndex = EvacBufferAmount
            If UseEvacBuffer = True Then
                BufferYesOption.Checked = True
                BufferNoOption.Checked = False
            Else
                BufferYesOption.Checked = False
                BufferNoOption.Checked = True
            End If

            MaxUserSSCat = 0

            ' Facility scenarios are skipped throughout, so they get no row, no snapshot and no
            ' part in the totals; the divisor further down is still TotalEvacScenarios.
            For Temp = 0 To TotalEvacScenarios - 1
                If EvacScenario(Temp).Facility = True Then Continue For
                ' Zero categories are raised to 1 before the snapshot is taken, so Cancel never
                ' restores a zero, and the SSCat - 1 index below is never -1.
                If EvacScenario(Temp).UserSSCat = 0 Then EvacScenario(Temp).UserSSCat = 1
                If EvacScenario(Temp).SSCat = 0 Then EvacScenario(Temp).SSCat = 1

                TempOccupancy(Temp) = EvacScenario(Temp).Occupancy
                TempResponse(Temp) = EvacScenario(Temp).Response
                TempUserSSCat(Temp) = EvacScenario(Temp).UserSSCat
                TempBufferHrs(Temp) = EvacScenario(Temp).BufferHrs

                If MaxUserSSCat < EvacScenario(Temp).UserSSCat Then MaxUserSSCat = EvacScenario(Temp).UserSSCat

                TempRPCatChanged(Temp) = EvacScenario(Temp).RPCatChanged

                ' Running sums used only to pick the averaged occupancy and response options after
                ' the loop.
                TotalOcc = TotalOcc + EvacScenario(Temp).Occupancy
                TotalResp = TotalResp + EvacScenario(Temp).Response
                If EvacScenario(Temp).SSCat = 0 Then EvacScenario(Temp).SSCat = 1

                TotalItemsInList = TotalItemsInList + 1
                ' Each non-facility scenario adds one row, then the seven cells of row
                ' TotalItemsInList - 1 are filled one column at a time.
                EvacOptionsGrid.Rows.Add("")
                For TempSpeed = 0 To 6
                    Select Case TempSpeed
                        Case 0
                            s = EvacScenario(Temp).StateAbbrev & " " & EvacScenario(Temp).CountyName
                        Case 1
                            s = EvacScenario(Temp).ScenarioAbbrev
                        Case 2
                            s = Str(EvacScenario(Temp).SSCat)
                        Case 3
                            s = OccupancyTitle(EvacScenario(Temp).Occupancy)
                        Case 4
                            s = ResponseTitle(EvacScenario(Temp).Response)
                        Case 5
                            s = EvacScenario(Temp).BufferHrs
                        Case 6
                            ' Total hours come from ClrTime indexed by Response, Occupancy and
                            ' SSCat, each minus one; e.g. Response 3, Occupancy 2, SSCat 3 reads
                            ' ClrTime(2, 1, 2), and with the buffer option on, BufferHrs 4 is
                            ' added to it.
                            s = EvacScenario(Temp).ClrTime(EvacScenario(Temp).Response - 1, EvacScenario(Temp).Occupancy - 1, EvacScenario(Temp).SSCat - 1)
                            If BufferYesOption.Checked = True Then
                                s = EvacScenario(Temp).ClrTime(EvacScenario(Temp).Response - 1, EvacScenario(Temp).Occupancy - 1, EvacScenario(Temp).SSCat - 1) + EvacScenario(Temp).BufferHrs
                            End If
                    End Select
                    EvacOptionsGrid.Rows(TotalItemsInList - 1).Cells(TempSpeed).Value = s

                Next TempSpeed
            Next Temp

            ' A value outside 1 to 5 leaves all five category options unchecked.
            Select Case MaxUserSSCat
                Case 1
                    SSCat1Option.Checked = True
                Case 2
                    SSCat2Option.Checked = True
                Case 3
                    SSCat3Option.Checked = True
                Case 4
                    SSCat4Option.Checked = True
                Case 5
                    SSCat5Option.Checked = True
            End Select
            ' Int truncates the average; e.g. occupancies 2, 3 and 3 over three scenarios give 8 /
            ' 3 = 2.67, so TempOcc is 2. The clamp then keeps it between 1 and 4, and with no
            ' scenarios it stays 0 and is raised to 1.
            If TotalEvacScenarios > 0 Then TempOcc = Int(TotalOcc / TotalEvacScenarios) ' gives us an average
            If TempOcc < 1 Then TempOcc = 1
            If TempOcc > 4 Then TempOcc = 4

            ' TempSpeed is reused here as the averaged response level, with the same truncation
            ' and 1 to 4 clamp as occupancy.
            If TotalEvacScenarios > 0 Then TempSpeed = Int(TotalResp / TotalEvacScenarios) ' gives us an average
            If TempSpeed < 1 Then TempSpeed = 1
            If TempSpeed > 4 Then TempSpeed = 4

            TouristOption0.Checked = False
            TouristOption1.Checked = False
            TouristOption2.Checked = False
            TouristOption3.Checked = False

            Select Case TempOcc
                Case 1
                    TouristOption0.Checked = True
                Case 2
                    TouristOption1.Checked = True
                Case 3
                    TouristOption2.Checked = True
                Case 4
                    TouristOption3.Checked = True
            End Select

            ResponseOption0.Checked = False
            ResponseOption1.Checked = False
            ResponseOption2.Checked = False
            ResponseOption3.Checked = False

            Select Case TempSpeed
                Case 1
                    ResponseOption0.Checked = True
                Case 2
                    ResponseOption1.Checked = True
                Case 3
                    ResponseOption2.Checked = True
                Case 4
                    ResponseOption3.Checked = True
            End Select

            TouristOption1.Checked = True
            ResponseOption2.Checked = True

            SortCol = New System.Windows.Forms.DataGridViewColumn
            SortCol = EvacOptionsGrid.Columns.Item(0)
            Reverse = System.ComponentModel.ListSortDirection.Ascending
            ' Sorting by Location reorders the rows, so the list order no longer matches
            ' EvacScenario order; that is why DataIndex is built next.
            EvacOptionsGrid.Sort(SortCol, Reverse)

            ' For each sorted row, finds the scenario whose state, county and scenario
            ' abbreviation match the row's first two cells; if several match, the last one wins,
            ' and a row with no match keeps index 0.
            For index2 = 0 To TotalItemsInList - 1
                For Temp = 0 To TotalEvacScenarios - 1
                    If EvacOptionsGrid.Rows(index2).Cells(0).Value = EvacScenario(Temp).StateAbbrev & " " & EvacScenario(Temp).CountyName Then
                        If EvacOptionsGrid.Rows(index2).Cells(1).Value = EvacScenario(Temp).ScenarioAbbrev Then
                            DataIndex(index2) = Temp
                        End If
                    End If
                Next Temp
            Next index2

            ' Highlights the previously saved row only when it is inside the grid; a value above
            ' RowCount is pulled back to the last row.
            If DefaultEvacOptionsListItem >= 0 And DefaultEvacOptionsListItem < EvacOptionsGrid.RowCount Then
                EvacOptionsGrid.Rows(DefaultEvacOptionsListItem).Selected = True
            End If
            If DefaultEvacOptionsListItem > EvacOptionsGrid.RowCount Then
                DefaultEvacOptionsListItem = EvacOptionsGrid.RowCount - 1
            End If

            ' Shows the current alert location if the stored index is not negative.
            If ChosenEvacLocationToAlertFor >= 0 And ChosenEvacLocationToAlertFor <= TotalEvacScenarios Then
                MsgToDisplay = "LOCATION:   " & EvacScenario(ChosenEvacLocationToAlertFor).StateAbbrev & " " & EvacScenario(ChosenEvacLocationToAlertFor).CountyName _
                             & "  TYPE:   " & EvacScenario(ChosenEvacLocationToAlertFor).ScenarioAbbrev
                AlertLocationLabel.Text = MsgToDisplay
            End If

            ' This assignment is not guarded by LoadingForm, so if it changes the checkbox,
            ' AlertOnOffCheck_CheckedChanged runs during Load.
            AlertOnOffCheck.Checked = ShowDecisionTimeAlerts

            DecArcCustomSpeedOn = False

            ' The timer fires once after 100 ms and scrolls the grid to the saved row after Load
            ' has finished.
            Timer1.Interval = 100
            Timer1.Enabled = True

            LoadingForm = False

        Catch ex As Exception
            ' Every exception in Load, whatever its cause, ends here with the plugin message and
            ' closes the form.
            MsgToDisplay = ""
            MsgToDisplay = "There are either no Evacuation Data plugins installed " & Chr(13)
            MsgToDisplay = MsgToDisplay & "or an error in number of plugins.  Use the Setup | Plugins " & Chr(13)
            MsgToDisplay = MsgToDisplay & "feature to download your chosen Evac Data Plugins (and Save)"
            MsgBox(MsgToDisplay)
            Me.Close()
            Exit Sub
        End Try

    End Sub



    ''' <summary>
    ''' Returns at once while Load is setting the options; the option choices are read only when an
    ''' Apply button is clicked.
    ''' </summary>
    Private Sub SSCat1Option_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SSCat1Option.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    Private Sub SSCat2Option_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SSCat2Option.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    Private Sub SSCat3Option_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SSCat3Option.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    Private Sub SSCat4Option_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SSCat4Option.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    Private Sub SSCat5Option_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SSCat5Option.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    Private Sub TouristOption0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TouristOption0.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    Private Sub TouristOption1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TouristOption1.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    Private Sub TouristOption2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TouristOption2.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    Private Sub TouristOption3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TouristOption3.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    Private Sub ResponseOption0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResponseOption0.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    Private Sub ResponseOption1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResponseOption1.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    Private Sub ResponseOption2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResponseOption2.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    Private Sub ResponseOption3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResponseOption3.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    Private Sub BufferYesOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BufferYesOption.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    Private Sub BufferNoOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BufferNoOption.CheckedChanged
        If LoadingForm = True Then Exit Sub

    End Sub

    ''' <summary>
    ''' One-shot scroll started by Load: brings the saved row to the top of the visible grid.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Dim rowIndex As Short
        Dim DisplayedRow As DataGridViewCell
        Dim ErrMsg As String

        ' Disabled first so the tick never repeats, even if the code below exits early or throws.
        Timer1.Enabled = False

        Try
            ' The saved row is kept between 1 and RowCount - 1; e.g. a stored 0 becomes 1, and 40
            ' in a 25-row grid becomes 24.
            If DefaultEvacOptionsListItem < 1 Then DefaultEvacOptionsListItem = 1
            rowIndex = DefaultEvacOptionsListItem
            If rowIndex < 1 Then Exit Sub
            If rowIndex >= EvacOptionsGrid.RowCount Then
                rowIndex = EvacOptionsGrid.RowCount - 1
            End If

            DisplayedRow = EvacOptionsGrid.Rows(rowIndex).Cells(0)
            EvacOptionsGrid.FirstDisplayedCell = DisplayedRow

        Catch ex As Exception
            ErrMsg = ""
            ErrMsg = "There are either no Evacuation Data plugins installed " & Chr(13)
            ErrMsg = ErrMsg & "or an error in number of plugins.  Use the Setup | Plugins " & Chr(13)
            ErrMsg = ErrMsg & "feature to download your chosen Evac Data Plugins (and Save)"
            MsgBox(ErrMsg)
            Me.Close()
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Discards edits: when either Apply button has run, copies every snapshot taken in Load back
    ''' into EvacScenario before closing.
    ''' </summary>
    Private Sub EvacOptionsCancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EvacOptionsCancelBtn.Click
        Dim Temp As Short

        If Changed = True Then
            For Temp = 0 To TotalEvacScenarios - 1
                ' Facilities were never snapshotted, so they are left as they are.
                If EvacScenario(Temp).Facility = True Then Continue For
                EvacScenario(Temp).Occupancy = TempOccupancy(Temp)
                EvacScenario(Temp).Response = TempResponse(Temp)
                ' SSCat is reset to the saved user category, not to its own earlier value.
                EvacScenario(Temp).UserSSCat = TempUserSSCat(Temp)
                EvacScenario(Temp).BufferHrs = TempBufferHrs(Temp)
                EvacScenario(Temp).SSCat = TempUserSSCat(Temp)
                EvacScenario(Temp).RPCatChanged = TempRPCatChanged(Temp)
            Next Temp
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Option choices are read the same way as in ApplyToAllBtn_Click, but only selected rows are
    ''' changed.
    ''' </summary>
    Private Sub ApplyToSelectedBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyToSelectedBtn.Click
        'at this point we set the parms in ALL selected items in the datagrid
        'note that we are also overwriting the parms stored in EvacScenario now.
        Dim index, NewCat, NewOptionsIndex, NewResponseIndex As Short
        Dim Selected As Boolean
        Dim cnt2 As Integer
        Dim RowName As String

        Try
            ' Changed is set before anything else, so Cancel restores the snapshots even if the
            ' Try fails partway.
            Changed = True


            RowName = ""
            'Get the new parms that we want to set for all selected grid items
            If SSCat1Option.Checked = True Then
                ' For the category the ElseIf chain takes the first checked option; with none
                ' checked NewCat stays 0, ClrTime is read at index -1, and the empty Catch ends
                ' the update with earlier cells already written.
                NewCat = 1
            ElseIf SSCat2Option.Checked = True Then
                NewCat = 2

            ElseIf SSCat3Option.Checked = True Then
                NewCat = 3

            ElseIf SSCat4Option.Checked = True Then
                NewCat = 4
            ElseIf SSCat5Option.Checked = True Then
                NewCat = 5

            End If


            ' Separate Ifs mean the last checked option wins, and none checked leaves the index at
            ' 0.
            If TouristOption0.Checked = True Then
                NewOptionsIndex = 1
            End If
            If TouristOption1.Checked = True Then
                NewOptionsIndex = 2
            End If
            If TouristOption2.Checked = True Then
                NewOptionsIndex = 3
            End If
            If TouristOption3.Checked = True Then
                NewOptionsIndex = 4
            End If

            If ResponseOption0.Checked = True Then
                NewResponseIndex = 1
            End If
            If ResponseOption1.Checked = True Then
                NewResponseIndex = 2
            End If
            If ResponseOption2.Checked = True Then
                NewResponseIndex = 3
            End If
            If ResponseOption3.Checked = True Then
                NewResponseIndex = 4
            End If

            ' The loop counter serves as both EvacScenario index for the Facility test and grid
            ' row index, and the scenario written is DataIndex(index), the one matched to that
            ' row.
            For index = 0 To TotalEvacScenarios - 1
                If EvacScenario(index).Facility = True Then Continue For
                ' Selected is read only after this call, which is relied on to set it for grid row
                ' index.
                IsDataGridViewSelectedRow(index, EvacOptionsGrid, Selected)
                If Selected = True Then
                    ' Columns 2 to 6 are Cat., Occ., Resp., SB and Total Evac Hrs., so cnt2 - 2
                    ' picks each case in turn.
                    For cnt2 = 2 To 6
                        Select Case cnt2 - 2
                            Case 0
                                RowName = Str(NewCat)
                                EvacScenario(DataIndex(index)).SSCat = NewCat
                                EvacScenario(DataIndex(index)).UserSSCat = NewCat
                                EvacScenario(DataIndex(index)).RPCatChanged = True
                            Case 1
                                RowName = OccupancyTitle(NewOptionsIndex)
                                EvacScenario(DataIndex(index)).Occupancy = NewOptionsIndex
                            Case 2
                                RowName = ResponseTitle(NewResponseIndex)
                                EvacScenario(DataIndex(index)).Response = NewResponseIndex
                            Case 3
                                If BufferYesOption.Checked = True Then
                                    RowName = BufferCombo.SelectedIndex
                                Else
                                    RowName = 0
                                End If

                            Case 4
                                ' Total hours use the new choices, e.g. NewResponseIndex 3,
                                ' NewOptionsIndex 2, NewCat 4 reads ClrTime(2, 1, 3), plus the
                                ' combo's hours when the buffer option is on; with it off,
                                ' BufferHrs is set to 0.
                                RowName = EvacScenario(DataIndex(index)).ClrTime(NewResponseIndex - 1, NewOptionsIndex - 1, NewCat - 1)
                                If BufferYesOption.Checked = True Then
                                    RowName = EvacScenario(DataIndex(index)).ClrTime(NewResponseIndex - 1, NewOptionsIndex - 1, NewCat - 1) + BufferCombo.SelectedIndex
                                    EvacScenario(DataIndex(index)).BufferHrs = BufferCombo.SelectedIndex
                                Else
                                    EvacScenario(DataIndex(index)).BufferHrs = 0
                                End If
                        End Select
                        ' Each cell is written from RowName after its case runs, so a failure in
                        ' one case leaves the earlier cells of that row already updated.
                        EvacOptionsGrid.Rows(index).Cells(cnt2).Value = RowName
                    Next cnt2
                End If
            Next index

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same field updates as ApplyToSelectedBtn_Click, applied to every non-facility row without
    ''' checking selection.
    ''' </summary>
    Private Sub ApplyToAllBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyToAllBtn.Click
        'at this point we set the parms in ALL items in the datagrid
        Dim index, NewCat, NewOptionsIndex, NewResponseIndex As Short
        Dim cnt2 As Short
        Dim rowIndex As Short
        Dim RowName As String

        Try

            Changed = True


            RowName = ""
            'Get the new parms that we want to set for all grid items

            If SSCat1Option.Checked = True Then
                ' Unlike the ElseIf chain in ApplyToSelectedBtn_Click, these separate Ifs let the
                ' last checked category win.
                NewCat = 1
            End If
            If SSCat2Option.Checked = True Then
                NewCat = 2
            End If
            If SSCat3Option.Checked = True Then
                NewCat = 3
            End If
            If SSCat4Option.Checked = True Then
                NewCat = 4
            End If

            If SSCat5Option.Checked = True Then
                NewCat = 5
            End If


            If TouristOption0.Checked = True Then
                NewOptionsIndex = 1
            End If
            If TouristOption1.Checked = True Then
                NewOptionsIndex = 2
            End If
            If TouristOption2.Checked = True Then
                NewOptionsIndex = 3
            End If
            If TouristOption3.Checked = True Then
                NewOptionsIndex = 4
            End If

            If ResponseOption0.Checked = True Then
                NewResponseIndex = 1
            End If
            If ResponseOption1.Checked = True Then
                NewResponseIndex = 2
            End If
            If ResponseOption2.Checked = True Then
                NewResponseIndex = 3
            End If
            If ResponseOption3.Checked = True Then
                NewResponseIndex = 4
            End If

            For index = 0 To TotalEvacScenarios - 1
                If EvacScenario(index).Facility = True Then Continue For
                ' rowIndex is the loop counter, so grid row n receives the scenario DataIndex(n)
                ' while the Facility test looks at EvacScenario(n).
                rowIndex = index
                For cnt2 = 2 To 6
                    Select Case cnt2 - 2
                        Case 0
                            RowName = Str(NewCat)
                            EvacScenario(DataIndex(rowIndex)).SSCat = NewCat
                            EvacScenario(DataIndex(rowIndex)).UserSSCat = NewCat
                            EvacScenario(DataIndex(rowIndex)).RPCatChanged = True
                        Case 1
                            RowName = OccupancyTitle(NewOptionsIndex)
                            EvacScenario(DataIndex(rowIndex)).Occupancy = NewOptionsIndex
                        Case 2
                            RowName = ResponseTitle(NewResponseIndex)
                            EvacScenario(DataIndex(rowIndex)).Response = NewResponseIndex
                        Case 3
                            If BufferYesOption.Checked = True Then
                                RowName = BufferCombo.SelectedIndex
                            Else
                                RowName = 0
                            End If
                        Case 4
                            ' Same ClrTime lookup and buffer handling as in
                            ' ApplyToSelectedBtn_Click; a zero choice indexes -1 and the empty
                            ' Catch stops the loop.
                            RowName = EvacScenario(DataIndex(rowIndex)).ClrTime(NewResponseIndex - 1, NewOptionsIndex - 1, NewCat - 1)
                            If BufferYesOption.Checked = True Then
                                RowName = EvacScenario(DataIndex(rowIndex)).ClrTime(NewResponseIndex - 1, NewOptionsIndex - 1, NewCat - 1) + BufferCombo.SelectedIndex
                                EvacScenario(DataIndex(rowIndex)).BufferHrs = BufferCombo.SelectedIndex
                            Else
                                EvacScenario(DataIndex(rowIndex)).BufferHrs = 0
                            End If
                    End Select
                    EvacOptionsGrid.Rows(rowIndex).Cells(cnt2).Value = RowName
                Next cnt2
            Next index

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Saves the buffer choice and selected row, then checks every scenario against the advisory
    ''' forecast before closing.
    ''' </summary>
    Private Sub EvacOptionsOKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EvacOptionsOKBtn.Click
        Dim index As Short
        Dim ErrMsg As String

        If BufferYesOption.Checked = True Then
            UseEvacBuffer = True
        Else
            UseEvacBuffer = False
        End If

        ' GetFirstRow returns -1 when no row is selected; Load skips highlighting such a value,
        ' while the timer raises it to 1 when scrolling.
        DefaultEvacOptionsListItem = EvacOptionsGrid.Rows.GetFirstRow(DataGridViewElementStates.Selected)
        DefaultDecArcListItem = DefaultEvacOptionsListItem

        ' Stored as an index, which equals hours because the combo lists 0 to 10 in order.
        EvacBufferAmount = BufferCombo.SelectedIndex

        ErrMsg = ""

        ' This check includes facility scenarios, and one warning covers them all: the loop stops
        ' at the first scenario below MaxForecastCatThisAdvisory.
        For index = 0 To TotalEvacScenarios - 1
            If EvacScenario(index).SSCat < MaxForecastCatThisAdvisory Then
                ErrMsg = "You specified a Category of storm lower than the NHC forecast. This could result in shorter evac times than necessary!  Continue?"
                ' When CalledFromRiskProfile is set, the warning is skipped and the form closes
                ' without asking.
                If CalledFromRiskProfile = True Then
                    Exit For
                End If
                ' Answering No returns without closing, leaving the form open for the category to
                ' be changed.
                If MsgBox(ErrMsg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Exit For
                Else
                    Return
                End If
            End If
        Next

        ' The storm map is redrawn so it reflects the saved settings.
        Ellaza.StormMap.Refresh()
        Me.Close()
    End Sub


    ''' <summary>
    ''' Opens the location picker modally, then records the chosen scenario as the alert location.
    ''' </summary>
    Private Sub SetAlertButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetAlertButton.Click
        Dim ErrMsg As String
        ErrMsg = ""

        Try

            ' ShowDialog blocks until the picker closes, so the globals it sets are ready to read
            ' on the next line.
            EvacScenarioSelectForm.ShowDialog()
            'Note that variables EvacScenarioFormSelectedItem and ChosenEvacLocation are both set at the exit form
            If EvacScenarioFormSelectedItem >= 0 Then
                'this form has already been run but we need to set the chosen location
                ChosenEvacLocationToAlertFor = ChosenEvacLocation
                ' The new alert location is saved before the label is updated; an exception in
                ' either step is swallowed by the empty Catch.
                SetupForm.SaveSelectedCountiesSetup()
                ErrMsg = "LOCATION:   " & EvacScenario(ChosenEvacLocationToAlertFor).StateAbbrev & " " & EvacScenario(ChosenEvacLocationToAlertFor).CountyName _
                         & "  TYPE:   " & EvacScenario(ChosenEvacLocationToAlertFor).ScenarioAbbrev
                AlertLocationLabel.Text = ErrMsg
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Turns decision-time alerts on or off and, when on, finds the alert county among the counties
    ''' with computed winds.
    ''' </summary>
    Private Sub AlertOnOffCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlertOnOffCheck.CheckedChanged
        Dim Temp As Short
        Try
            'turn alerts off
            If AlertOnOffCheck.Checked = False Then
                ' Turning alerts off leaves AlertLocationCoordsArrayIndex as it was.
                ShowDecisionTimeAlerts = False
                Exit Sub
            End If

            ShowDecisionTimeAlerts = True
            ' Runs before the county search below, which uses only the current
            ' ChosenEvacLocationToAlertFor.
            ComputeDecisionAlert()

            ' Searches entries 0 to NumCountiesWithWindsComputed - 1; if none matches,
            ' AlertLocationCoordsArrayIndex keeps its old value, and if several match, the last
            ' one wins.
            For Temp = 0 To NumCountiesWithWindsComputed - 1
                If State(EdgeCoordsArray(Temp).StateNumber).Abbrev = EvacScenario(ChosenEvacLocationToAlertFor).StateAbbrev Then
                    ' County names are compared after trimming trailing spaces and converting to
                    ' upper case, so "Lee " and "LEE" match.
                    If UCase(RTrim(EdgeCoordsArray(Temp).CountyName)) = UCase(RTrim(EvacScenario(ChosenEvacLocationToAlertFor).CountyName)) Then
                        AlertLocationCoordsArrayIndex = Temp
                    End If
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

End Class
