''' <summary>
''' Edits the watch and warning areas of one advisory record, AdvisoryTemp(CS), as a list of up to
''' eleven slots kept in four parallel arrays: type, basin, and From and To positions. A position is
''' the 1-based ordinal of a location among the WarnLoc entries of that basin. Loading, restoring
''' and copying the previous record turn ordinals back into names by counting, and adding turns
''' picked names into ordinals the same way. Area radio buttons refill the From and To lists for one
''' basin, and type radio buttons set TempWatchWarnType, which labels the next added line. Slots
''' stay packed from index 0 and line up one for one with the list rows, since the loading loops
''' stop at the first slot whose type is 0; only OK writes the slots back and sets WarnEdited.
''' </summary>
Public Class WarningsForm
    ''' <summary>
    ''' CS is the index into AdvisoryTemp that every handler reads and OK writes; UseLastBtn moves
    ''' it back by one while it reads and then returns it.
    ''' </summary>
    Dim CurrentArea, CS As Integer
    ''' <summary>
    ''' Indexed by type code 1 to 4, so element 0 is never set.
    ''' </summary>
    Private WWType(4) As String
    Private NumberOfAreas, TempWatchWarnType As Integer
    ''' <summary>
    ''' Eleven slots, 0 to 10, each spread over the same index of all four arrays.
    ''' </summary>
    Private FromLoc(10), ToLoc(10), BasinNum(10), WatchWarnType(10) As Integer

    Private Sub WarningsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim FromName, ToName, MainListLine As String
        Dim AdV As String = ""
        Dim i, j, NumEntries As Short

        FromName = ""
        ToName = ""
        MainListLine = ""
        ' The record captured here is the one OK later overwrites.
        CS = CurrentStormThisRecord
        NumberOfAreas = 0
        CurrentArea = 0
        ' Checking the US coast button raises its CheckedChanged handler, which fills the From and
        ' To lists for area 0.
        SetArea(CurrentArea)
        HurWarnButton.Checked = True

        ' AdvyType 3, 4 and 5 give the suffixes A, B and C; any other type gives none.
        Select Case AdvisoryTemp(CS).AdvyType - 3
            Case 0
                AdV = "A"
            Case 1
                AdV = "B"
            Case 2
                AdV = "C"
            Case Else
                AdV = ""
        End Select

        ' Str puts a leading space before a non-negative number, so advisory 12 of type 4 reads "#
        ' 12B".
        Me.Text = "Watches and Warnings For " + AdvisoryTemp(CurrentStormThisRecord).StormName + " #" + Str(AdvisoryTemp(CS).AdvyNumber) + AdV

        WWType(1) = "Hurricane WARNING"
        WWType(2) = "Hurricane Watch"
        WWType(3) = "Trop.Storm WARNING"
        WWType(4) = "Trop.Storm Watch"
        WatchWarnList.Items.Clear()

        ' Copies filled slots until the first empty one, which resets the type to 1 and stops; if
        ' all eleven are filled, the type ends as slot 10's.
        For i = 0 To 10
            WatchWarnType(i) = 0
            FromLoc(i) = 0
            ToLoc(i) = 0
            BasinNum(i) = 0
            If AdvisoryTemp(CS).WatchWarnType(i) > 0 Then
                WatchWarnType(i) = AdvisoryTemp(CS).WatchWarnType(i)
                FromLoc(i) = AdvisoryTemp(CS).FromLoc(i)
                ToLoc(i) = AdvisoryTemp(CS).ToLoc(i)
                BasinNum(i) = AdvisoryTemp(CS).Basin(i)
                NumberOfAreas = NumberOfAreas + 1

                ' Counts WarnLoc entries of this basin until the count equals the stored ordinal.
                ' With basins 0,1,0,0 and FromLoc 3 in basin 0, the count reaches 3 at j = 4, so
                ' WarnLoc(4) is named.
                NumEntries = 0
                For j = 1 To NumberOfWarnLocations
                    If BasinNum(i) = WarnLoc(j).Basin Then NumEntries = NumEntries + 1
                    If (NumEntries = FromLoc(i)) Then
                        FromName = RTrim(WarnLoc(j).Name)
                        Exit For
                    End If
                Next j

                NumEntries = 0
                For j = 1 To NumberOfWarnLocations
                    If BasinNum(i) = WarnLoc(j).Basin Then NumEntries = NumEntries + 1
                    If (NumEntries = ToLoc(i)) Then
                        ToName = RTrim(WarnLoc(j).Name)
                        Exit For
                    End If
                Next j

                ' Row text reads "Hurricane WARNING From to.. To"; when a lookup finds no match,
                ' the name keeps its value from the previous slot, or "" on the first.
                MainListLine = WWType(WatchWarnType(i)) + " " + LTrim(RTrim(FromName)) + " to.. " + LTrim(RTrim(ToName))
                WatchWarnList.Items.Add(MainListLine)

                SetType(WatchWarnType(i))
                TempWatchWarnType = WatchWarnType(i)
            Else
                TempWatchWarnType = 1
                SetType(1)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Its case numbers follow the button order, not the area codes the button handlers pass on:
    ''' case 2 checks the Caribbean button, whose handler passes 1.
    ''' </summary>
    Private Sub SetArea(ByVal Basin As Short)
        USCoastButton.Checked = False
        USBaysButton.Checked = False
        CaribbeanButton.Checked = False
        MexicoButton.Checked = False
        EastPacButton.Checked = False
        CentPacButton.Checked = False
        Select Case Basin
            Case 0
                USCoastButton.Checked = True
            Case 1
                USBaysButton.Checked = True
            Case 2
                CaribbeanButton.Checked = True
            Case 3
                MexicoButton.Checked = True
            Case 4
                EastPacButton.Checked = True
            Case 5
                CentPacButton.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Only stores the code used for the next added line; it never changes which type button is
    ''' checked.
    ''' </summary>
    Private Sub SetType(ByVal TypWarn As Short)
        TempWatchWarnType = TypWarn
    End Sub

    ''' <summary>
    ''' Appends one slot from the picked From and To rows and the current type, converting both
    ''' names into per-basin ordinals.
    ''' </summary>
    Private Sub AddToListBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToListBtn.Click
        Dim FromLineTemp, ToLineTemp As String
        Dim I, NewTopIndex As Short
        Dim CurrentCount(5) As Integer
        Dim LocNum, slotind, InNum As Short
        If FromList.SelectedIndex < 0 Or ToList.SelectedIndex < 0 Then Exit Sub
        FromLineTemp = ""
        ToLineTemp = ""
        Dim TypeStr As String = ""
        Dim ss(4) As String
        ' The row text is built before the swap below, so it shows the names in the order they
        ' were picked.
        ss(0) = WWType(TempWatchWarnType)
        ss(1) = " "
        ss(2) = Trim(CStr(FromList.Items(FromList.SelectedIndex)))
        ss(3) = " to.. "
        ss(4) = Trim(CStr(ToList.Items(ToList.SelectedIndex)))
        ToLineTemp = ss(0) + ss(1) + ss(2) + ss(3) + ss(4)

        ' Makes From hold the larger row index. The lists are filled in reverse order, so a larger
        ' row is an earlier location: picking From row 2 and To row 7 stores row 7 as From.
        If FromList.SelectedIndex < ToList.SelectedIndex Then
            Dim jj As Int16 = FromList.SelectedIndex
            FromList.SelectedIndex = ToList.SelectedIndex
            ToList.SelectedIndex = jj
        End If
        FromLineTemp = RTrim(CStr(FromList.Items(FromList.SelectedIndex)))
        TypeStr = RTrim(CStr(ToList.Items(ToList.SelectedIndex)))
        For I = 1 To NumberOfWarnLocations
            CurrentCount(WarnLoc(I).Basin) = CurrentCount(WarnLoc(I).Basin) + 1
            If FromLineTemp = RTrim(WarnLoc(I).Name) Then
                InNum = CurrentCount(WarnLoc(I).Basin)
                LocNum = WarnLoc(I).Basin
                Exit For
            End If
        Next
        For I = 0 To 5
            CurrentCount(I) = 0
        Next
        For I = 1 To NumberOfWarnLocations
            CurrentCount(WarnLoc(I).Basin) = CurrentCount(WarnLoc(I).Basin) + 1
            If TypeStr = RTrim(WarnLoc(I).Name) Then
                slotind = CurrentCount(WarnLoc(I).Basin)
                Exit For
            End If
        Next
        ' The count rises before the cap check, so the new entry goes into slot NumberOfAreas - 1.
        NumberOfAreas = NumberOfAreas + 1
        ' Capped at 11, so adds fill slots 0 to 10; once eleven are stored, a further add is
        ' ignored.
        If NumberOfAreas > 11 Then
            NumberOfAreas = 11
            Exit Sub
        End If
        WatchWarnList.Items.Add(ToLineTemp)
        ' Keeps five rows above the new last row in view: with 8 rows, TopIndex becomes 2.
        NewTopIndex = WatchWarnList.Items.Count - 1 - 5
        If NewTopIndex < 0 Then NewTopIndex = 0
        WatchWarnList.TopIndex = NewTopIndex
        WatchWarnType(NumberOfAreas - 1) = TempWatchWarnType
        FromLineTemp = RTrim(CStr(FromList.Items(FromList.SelectedIndex)))
        TypeStr = RTrim(CStr(ToList.Items(ToList.SelectedIndex)))

        ' CurrentCount holds a running count per basin, indexed 0 to 5, and must start at zero for
        ' each pass.
        For I = 0 To 5
            CurrentCount(I) = 0
        Next
        ' Gives the picked name's ordinal within its own basin, the numbering the loading loops
        ' read back. The first matching name wins.
        For I = 1 To NumberOfWarnLocations
            CurrentCount(WarnLoc(I).Basin) = CurrentCount(WarnLoc(I).Basin) + 1
            If FromLineTemp = RTrim(WarnLoc(I).Name) Then
                FromLoc(NumberOfAreas - 1) = CurrentCount(WarnLoc(I).Basin)
                ' The slot's basin comes from the From location only; the To ordinal below is
                ' counted within the To location's own basin.
                BasinNum(NumberOfAreas - 1) = WarnLoc(I).Basin
                Exit For
            End If
        Next

        For I = 0 To 5
            CurrentCount(I) = 0
        Next
        For I = 1 To NumberOfWarnLocations
            CurrentCount(WarnLoc(I).Basin) = CurrentCount(WarnLoc(I).Basin) + 1
            If TypeStr = RTrim(WarnLoc(I).Name) Then
                ToLoc(NumberOfAreas - 1) = CurrentCount(WarnLoc(I).Basin)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills both pick lists with the locations whose WarnPointBasin equals the area code, then
    ''' scrolls both lists near the location closest to the 24th forecast point.
    ''' </summary>
    Private Sub AreaOptionSelected(ByVal area As Short)
        Dim i As Short
        Dim startindex As Integer
        Dim ms As Single
        Dim jj, jj2, LocIndex, NewTopIndex As Int16
        CurrentArea = area
        FromList.Items.Clear()
        ToList.Items.Clear()
        ms = 10000.0!
        startindex = 0
        ' Walks the locations from last to first, so rows appear in reverse order.
        For i = 1 To NumberOfWarnLocations
            jj = NumberOfWarnLocations - i + 1
            If WarnPointBasin(jj) = CurrentArea Then
                For jj2 = 1 To NumberOfWarnLocations
                    ' Finds the WarnLoc entry with exactly this name, without trimming; if none
                    ' matches, LocIndex keeps its previous value, 0 at first.
                    If WarnLineNameList(jj) = WarnLoc(jj2).Name Then
                        LocIndex = jj2
                        Exit For
                    End If
                Next
                startindex = startindex + 1
                ' VB's = treats Nothing as equal to "", so a Nothing name is swapped for "" before
                ' Items.Add, which throws on Nothing.
                If WarnLineNameList(jj) = vbNullString Then WarnLineNameList(jj) = ""
                FromList.Items.Add(WarnLineNameList(jj))
                ToList.Items.Add(WarnLineNameList(jj))
                ' Distance is the sum of absolute latitude and longitude differences in degrees;
                ' ms starts at 10000 so the first location always sets it.
                Dim Tempms As Single = Math.Abs(WarnLoc(LocIndex).Lat - FcstLat(24)) + Math.Abs(WarnLoc(LocIndex).Lon - FcstLon(24))
                If Tempms < ms Then
                    ms = Tempms
                    ' Shows the closest location as the fourth visible row: if it was the 10th row
                    ' added, TopIndex becomes 7.
                    NewTopIndex = startindex - 3
                    If NewTopIndex < 0 Then NewTopIndex = 0
                End If
            End If
        Next
        FromList.TopIndex = NewTopIndex
        ToList.TopIndex = NewTopIndex
    End Sub
    ''' <summary>
    ''' Each area button passes its own code: US coast 0, Caribbean 1, Mexico 2, East Pacific 3,
    ''' Central Pacific 4, US bays 5. Unchecking also raises CheckedChanged, hence the Checked test.
    ''' </summary>
    Private Sub USCoastButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles USCoastButton.CheckedChanged
        If USCoastButton.Checked Then AreaOptionSelected(0)
    End Sub
    Private Sub USBaysButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles USBaysButton.CheckedChanged
        If USBaysButton.Checked Then AreaOptionSelected(5)
    End Sub
    Private Sub CaribbeanButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CaribbeanButton.CheckedChanged
        If CaribbeanButton.Checked Then AreaOptionSelected(1)
    End Sub
    Private Sub MexicoButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MexicoButton.CheckedChanged
        If MexicoButton.Checked Then AreaOptionSelected(2)
    End Sub
    Private Sub EastPacButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EastPacButton.CheckedChanged
        If EastPacButton.Checked Then AreaOptionSelected(3)
    End Sub
    Private Sub CentPacButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CentPacButton.CheckedChanged
        If CentPacButton.Checked Then AreaOptionSelected(4)
    End Sub

    ''' <summary>
    ''' Closes without touching AdvisoryTemp or WarnEdited, so all edits made in the form are
    ''' dropped.
    ''' </summary>
    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub

    Private Sub ClearBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearBtn.Click
        Dim i As Short

        ' The slots are zeroed only when the list has rows, but the count is reset either way.
        If WatchWarnList.Items.Count > 0 Then
            WatchWarnList.Items.Clear()
            For i = 10 To 0 Step -1
                WatchWarnType(i) = 0
                FromLoc(i) = 0
                ToLoc(i) = 0
                BasinNum(i) = 0
            Next
        End If
        NumberOfAreas = 0
    End Sub

    Private Sub DeleteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBtn.Click
        Dim SelectedLine, NumItems, I As Short

        If WatchWarnList.Items.Count > 0 Then
            ' NumItems is the last row's index, which is also the last used slot, since rows and
            ' slots line up.
            SelectedLine = WatchWarnList.SelectedIndex
            NumItems = WatchWarnList.Items.Count - 1
            If SelectedLine >= 0 Then
                ' Shifts later slots down over the deleted one, reading slot I + 1, then clears the
                ' last used slot.
                For I = SelectedLine To NumItems - 1
                    WatchWarnType(I) = WatchWarnType(I + 1)
                    FromLoc(I) = FromLoc(I + 1)
                    ToLoc(I) = ToLoc(I + 1)
                    BasinNum(I) = BasinNum(I + 1)
                Next
                WatchWarnType(NumItems) = 0
                FromLoc(NumItems) = 0
                ToLoc(NumItems) = 0
                BasinNum(NumItems) = 0
            Else
                Exit Sub
            End If
            WatchWarnList.Items.Remove((WatchWarnList.Items.Item(SelectedLine)))
            ' Keeps the count in step with the rows; it never goes below zero.
            NumberOfAreas = NumberOfAreas - 1
            If NumberOfAreas < 0 Then NumberOfAreas = 0
        End If
    End Sub

    Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click
        Dim i As Short

        ' All eleven slots are zeroed first, so slots past the new count do not keep entries from
        ' before.
        For i = 0 To 10
            AdvisoryTemp(CS).WatchWarnType(i) = 0
            AdvisoryTemp(CS).FromLoc(i) = 0
            AdvisoryTemp(CS).ToLoc(i) = 0
            AdvisoryTemp(CS).Basin(i) = 0
        Next
        ' Copies NumberOfAreas + 1 slots, one past the last entry, up to slot 10; with 3 entries,
        ' slots 0 to 3 are written. The Temp arrays get the same values.
        For i = 0 To CShort(Math.Min(NumberOfAreas, 10))
            AdvisoryTemp(CS).WatchWarnType(i) = WatchWarnType(i)
            AdvisoryTemp(CS).FromLoc(i) = FromLoc(i)
            AdvisoryTemp(CS).ToLoc(i) = ToLoc(i)
            AdvisoryTemp(CS).Basin(i) = BasinNum(i)
            TempWWType(i) = WatchWarnType(i)
            TempFromLoc(i) = FromLoc(i)
            TempToLoc(i) = ToLoc(i)
            TempBasinNum(i) = BasinNum(i)
        Next
        ' Only OK sets this flag; Cancel leaves it as it was.
        WarnEdited = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the rows and slots from the current record, undoing any adds, deletes or a copied
    ''' previous record.
    ''' </summary>
    Private Sub RestoreBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreBtn.Click
        Dim FromName, ToName, MainListLine As String
        Dim i, j, NumEntries As Short
        FromName = ""
        ToName = ""
        MainListLine = ""
        ' Any exception while rebuilding is caught and dropped, leaving whatever rows were rebuilt
        ' by then.
        Try
            If WatchWarnList.Items.Count > 0 Then
                WatchWarnList.Items.Clear()
                For i = 10 To 0 Step -1
                    WatchWarnType(i) = 0
                    FromLoc(i) = 0
                    ToLoc(i) = 0
                    BasinNum(i) = 0
                Next
            End If
            ' CS is read again so the current record is always the source, whatever earlier
            ' handlers did.
            CS = CurrentStormThisRecord
            NumberOfAreas = 0
            For i = 0 To 10
                If AdvisoryTemp(CS).WatchWarnType(i) > 0 Then
                    WatchWarnType(i) = AdvisoryTemp(CS).WatchWarnType(i)
                    FromLoc(i) = AdvisoryTemp(CS).FromLoc(i)
                    ToLoc(i) = AdvisoryTemp(CS).ToLoc(i)
                    BasinNum(i) = AdvisoryTemp(CS).Basin(i)
                    NumberOfAreas = NumberOfAreas + 1
                    NumEntries = 0
                    For j = 1 To NumberOfWarnLocations
                        If BasinNum(i) = WarnLoc(j).Basin Then NumEntries = NumEntries + 1
                        If (NumEntries = FromLoc(i)) Then
                            FromName = RTrim(WarnLoc(j).Name)
                            Exit For
                        End If
                    Next
                    NumEntries = 0
                    For j = 1 To NumberOfWarnLocations
                        If BasinNum(i) = WarnLoc(j).Basin Then NumEntries = NumEntries + 1
                        If (NumEntries = ToLoc(i)) Then
                            ToName = RTrim(WarnLoc(j).Name)
                            Exit For
                        End If
                    Next
                    MainListLine = WWType(WatchWarnType(i)) + " " + LTrim(RTrim(FromName)) + " to.. " + LTrim(RTrim(ToName))
                    WatchWarnList.Items.Add(MainListLine)
                    SetType(WatchWarnType(i))
                    TempWatchWarnType = WatchWarnType(i)
                Else
                    TempWatchWarnType = 1
                    SetType(1)
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Type codes match WWType: 1 hurricane warning, 2 hurricane watch, 3 tropical storm warning, 4
    ''' tropical storm watch.
    ''' </summary>
    Private Sub HurWarnButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HurWarnButton.CheckedChanged
        If HurWarnButton.Checked Then SetType(1)
    End Sub

    ''' <summary>
    ''' Replaces the list with the slots of the record before the current one; OK still writes them
    ''' into the current record.
    ''' </summary>
    Private Sub UseLastBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseLastBtn.Click
        Dim FromName, ToName, MainListLine As String
        Dim NumEntries, j, i As Short
        FromName = ""
        ToName = ""
        MainListLine = ""
        If WatchWarnList.Items.Count <> 0 Then
            ' Removes rows from the last one down, so the indices still to be removed stay valid.
            For i = NumberOfAreas - 1 To 0 Step -1
                If i < WatchWarnList.Items.Count Then WatchWarnList.Items.RemoveAt(i)
                WatchWarnType(i) = 0
                FromLoc(i) = 0
                ToLoc(i) = 0
                BasinNum(i) = 0
            Next
        End If
        NumberOfAreas = 0
        ' On the first record there is no earlier one: CurrentStormThisRecord 1 gives CS 0, which
        ' is set back to 1, and the list stays empty.
        CS = CurrentStormThisRecord - 1
        If CS < 1 Then
            CS = CS + 1
            Exit Sub
        End If
        NumberOfAreas = 0
        For i = 0 To 10
            If AdvisoryTemp(CS).WatchWarnType(i) > 0 Then
                WatchWarnType(i) = AdvisoryTemp(CS).WatchWarnType(i)
                FromLoc(i) = AdvisoryTemp(CS).FromLoc(i)
                ToLoc(i) = AdvisoryTemp(CS).ToLoc(i)
                BasinNum(i) = AdvisoryTemp(CS).Basin(i)
                NumberOfAreas = NumberOfAreas + 1

                NumEntries = 0
                For j = 1 To NumberOfWarnLocations
                    If BasinNum(i) = WarnLoc(j).Basin Then NumEntries = NumEntries + 1
                    If (NumEntries = FromLoc(i)) Then
                        FromName = RTrim(WarnLoc(j).Name)
                        Exit For
                    End If
                Next
                NumEntries = 0
                For j = 1 To NumberOfWarnLocations
                    If BasinNum(i) = WarnLoc(j).Basin Then NumEntries = NumEntries + 1
                    If (NumEntries = ToLoc(i)) Then
                        ToName = RTrim(WarnLoc(j).Name)
                        Exit For
                    End If
                Next
                MainListLine = WWType(WatchWarnType(i)) + " " + LTrim(RTrim(FromName)) + " to.. " + LTrim(RTrim(ToName))
                WatchWarnList.Items.Add(MainListLine)
                SetType(WatchWarnType(i))
                TempWatchWarnType = WatchWarnType(i)
            Else
                SetType(1)
                TempWatchWarnType = 1
                Exit For
            End If
        Next
        CS = CS + 1     'restore CS, which the code above set to the previous advy
    End Sub

    ''' <summary>
    ''' Type code 2, hurricane watch.
    ''' </summary>
    Private Sub HurWatchButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HurWatchButton.CheckedChanged
        If HurWatchButton.Checked Then SetType(2)
    End Sub

    ''' <summary>
    ''' Type code 3, tropical storm warning.
    ''' </summary>
    Private Sub TropStmWarnButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TropStmWarnButton.CheckedChanged
        If TropStmWarnButton.Checked Then SetType(3)
    End Sub

    ''' <summary>
    ''' Type code 4, tropical storm watch.
    ''' </summary>
    Private Sub TropStmWatchButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TropStmWatchButton.CheckedChanged
        If TropStmWatchButton.Checked Then SetType(4)
    End Sub

End Class
