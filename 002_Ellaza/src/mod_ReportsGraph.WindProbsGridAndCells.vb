' Fills and colours DataGridView report cells for wind-speed probabilities and evacuation data.
' LoadWindProbsAllAffected builds one candidate row per key for each of three wind-speed bands. It
' turns cumulative per-period values into per-period increments, shades the cells that pass a band
' threshold, and then drops rows whose final cumulative value is too low. The three helpers that
' put text on the grid each write one cell after choosing colours for that cell's whole column, so
' the last call for a column decides how every unstyled cell in it looks. They read module-level
' state such as DisplayMode, EdgeCoordsArray, FacilityIncluded and HurrevacListColor, which must
' be set before they run.
Imports System.ComponentModel
Imports GemBox.Spreadsheet.WorksheetRowCollection
Imports Ellaza.mod_GridUtilities
Imports System.Math
Imports Ellaza.mod_FloridaReportsData

Partial Module mod_ReportsGraph

    ''' <summary>
    ''' Appends rows to theGrid for the 34, 50 and 64 knot arrays, in that order. Each array must
    ''' reach index 19. The dictionary at index 19 supplies the keys, one candidate row per key, and
    ''' the dictionaries at indexes 1, 3, 5, 7, 11, 15 and 19 fill columns 1 to 7, so the grid needs
    ''' at least eight columns. Values are treated as cumulative, so each cell shows the growth
    ''' since the previous period found, beside the cumulative total.
    ''' </summary>
    Private Sub LoadWindProbsAllAffected(theGrid As DataGridView,
                                         probs34k() As Dictionary(Of String, Double),
                                         probs50k() As Dictionary(Of String, Double),
                                         probs64k() As Dictionary(Of String, Double))
        Dim AllProbs() As Dictionary(Of String, Double)

        Dim KOffset As Integer = 100
        Dim CntySplit() As String
        Dim row As DataGridViewRow


        ' iProb selects the band (1 is 34kt, 2 is 50kt, 3 is 64kt) and also drives the label
        ' suffix, the colours and both thresholds below.
        For iProb = 1 To 3
            Select Case iProb
                Case 1
                    AllProbs = probs34k
                Case 2
                    AllProbs = probs50k
                Case 3
                    AllProbs = probs64k
            End Select

            ' Keys come only from the dictionary at index 19, so a key that appears in earlier
            ' periods but not in that one never gets a row.
            For Each ThisProb As KeyValuePair(Of String, Double) In AllProbs(19)
                theGrid.Rows.Add()
                ' The new row is always the last one, so Count - 1 fetches it; removing it at the
                ' end therefore leaves the grid exactly as it was before this key.
                row = theGrid.Rows(theGrid.Rows.Count - 1)

                ' The key must contain a comma, and its first part must have at least two
                ' characters, or CntySplit(1) or Substring throws. For a key "ABC, Def" the label
                ' becomes "AB Def" before the band suffix is added.
                CntySplit = ThisProb.Key.ToString.Split(",")
                row.Cells(0).Value = CntySplit(0).Substring(0, 2) & " " & CntySplit(1).Trim

                ' Every data cell gets the pale band colour first; cells that pass the threshold
                ' are repainted with a stronger colour later.
                Select Case iProb
                    Case 1
                        ' The suffix tells the bands apart, since the same key can produce a row
                        ' in all three passes.
                        row.Cells(0).Value &= " - 34kt"
                        row.Cells(1).Style.BackColor = Drawing.Color.LightBlue
                        row.Cells(2).Style.BackColor = Drawing.Color.LightBlue
                        row.Cells(3).Style.BackColor = Drawing.Color.LightBlue
                        row.Cells(4).Style.BackColor = Drawing.Color.LightBlue
                        row.Cells(5).Style.BackColor = Drawing.Color.LightBlue
                        row.Cells(6).Style.BackColor = Drawing.Color.LightBlue
                        row.Cells(7).Style.BackColor = Drawing.Color.LightBlue
                    Case 2
                        row.Cells(0).Value &= " - 50kt"
                        row.Cells(1).Style.BackColor = Drawing.Color.LemonChiffon
                        row.Cells(2).Style.BackColor = Drawing.Color.LemonChiffon
                        row.Cells(3).Style.BackColor = Drawing.Color.LemonChiffon
                        row.Cells(4).Style.BackColor = Drawing.Color.LemonChiffon
                        row.Cells(5).Style.BackColor = Drawing.Color.LemonChiffon
                        row.Cells(6).Style.BackColor = Drawing.Color.LemonChiffon
                        row.Cells(7).Style.BackColor = Drawing.Color.LemonChiffon
                    Case 3
                        row.Cells(0).Value &= " - 64kt"
                        row.Cells(1).Style.BackColor = Drawing.Color.Pink
                        row.Cells(2).Style.BackColor = Drawing.Color.Pink
                        row.Cells(3).Style.BackColor = Drawing.Color.Pink
                        row.Cells(4).Style.BackColor = Drawing.Color.Pink
                        row.Cells(5).Style.BackColor = Drawing.Color.Pink
                        row.Cells(6).Style.BackColor = Drawing.Color.Pink
                        row.Cells(7).Style.BackColor = Drawing.Color.Pink
                End Select

                ' These placeholders stay in any column whose period dictionary lacks this key.
                row.Cells(1).Value = "X"
                row.Cells(2).Value = "X (X)"
                row.Cells(3).Value = "X (X)"
                row.Cells(4).Value = "X (X)"
                row.Cells(5).Value = "X (X)"
                row.Cells(6).Value = "X (X)"
                row.Cells(7).Value = "X (X)"

                ' Because these are declared with initialisers inside the loop, they reset to zero
                ' for every row. display11 holds the previous period's cumulative value, which
                ' the county search stores rounded.
                Dim display38 As Decimal = 0.0F
                Dim display11 As Decimal = 0.0F
                Dim SumDisplays As Decimal = 0.0F

                ' Each of the seven blocks below has the same shape: find this key in one period's
                ' dictionary, show its increment and cumulative value in the matching column, then
                ' carry the raw cumulative value forward. If the key is missing, the column keeps
                ' its placeholder and display11 is not updated, so the next period found measures
                ' its increment from an earlier period.
                For Each probval In AllProbs(1)
                    If probval.Key = ThisProb.Key Then
                        Dim item1 As Decimal

                        item1 = 0.0F
                        For Each item3 In AllProbs(0)
                            If item3.Key = ThisProb.Key Then
                                item1 = Round(item3.Value)
                                Exit For
                            End If
                        Next

                        ' The increment is the rounded cumulative value minus the previous one.
                        ' Math.Round rounds halves to even, so 2.5 becomes 2.
                        display38 = Round(probval.Value) - display11
                        ' The increment is capped at 100 before the final rounding. For example, a
                        ' previous raw value of 12.4 and a current one of 20.6 give Round(20.6) =
                        ' 21, then 21 - 12.4 = 8.6, which rounds to 9.
                        display38 = Round(Min(display38, 100D))
                        ' The text is the increment, or X when it rounds to zero, followed by the
                        ' rounded cumulative value in brackets padded to six characters, or (X)
                        ' when the value is not positive. With an increment of 9 and a value of
                        ' 20.6 the cell reads "9  (21)".
                        row.Cells(1).Value = IIf(Round(display38) = Decimal.Zero, "X", Round(display38)).ToString & ("(" & IIf(probval.Value > 0.0F, Round(probval.Value).ToString, "X") & ")").ToString.PadLeft(6)
                        ' The highlight threshold is 1 for 64kt and 3 for the other bands, the
                        ' same limits the row-removal test uses at the end.
                        If Round(display38) >= IIf(iProb = 3, 1, 3) Then
                            Select Case iProb
                                Case 1
                                    row.Cells(1).Style.BackColor = Drawing.Color.CornflowerBlue
                                Case 2
                                    row.Cells(1).Style.BackColor = Drawing.Color.Yellow
                                Case 3
                                    row.Cells(1).Style.BackColor = Drawing.Color.Red
                            End Select
                        End If

                        ' This stores the unrounded cumulative value, so the next period's
                        ' increment is taken against it, not against the rounded figure shown in
                        ' brackets.
                        display11 = CDec(probval.Value)
                        SumDisplays += probval.Value

                        Exit For
                    End If
                Next

                For Each probval In AllProbs(3)
                    If probval.Key = ThisProb.Key Then
                        Dim item1 As Decimal

                        item1 = 0.0F
                        For Each item3 In AllProbs(2)
                            If item3.Key = ThisProb.Key Then
                                item1 = item3.Value
                                Exit For
                            End If
                        Next

                        ' Column 2 repeats the column 1 calculation for the period at index 3,
                        ' measured from the value carried out of index 1.
                        display38 = Round(probval.Value) - display11
                        display38 = Round(Min(display38, 100D))
                        row.Cells(2).Value = IIf(Round(display38) = Decimal.Zero, "X", Round(display38)).ToString & ("(" & IIf(probval.Value > 0.0F, Round(probval.Value).ToString, "X") & ")").ToString.PadLeft(6)
                        If Round(display38) >= IIf(iProb = 3, 1, 3) Then
                            Select Case iProb
                                Case 1
                                    row.Cells(2).Style.BackColor = Drawing.Color.CornflowerBlue
                                Case 2
                                    row.Cells(2).Style.BackColor = Drawing.Color.Yellow
                                Case 3
                                    row.Cells(2).Style.BackColor = Drawing.Color.Red
                            End Select
                        End If

                        display11 = CDec(probval.Value)
                        SumDisplays += probval.Value

                        Exit For
                    End If
                Next

                ' Column 3 uses the period at index 5.
                For Each probval In AllProbs(5)
                    If probval.Key = ThisProb.Key Then
                        Dim item1 As Decimal

                        item1 = 0.0F
                        For Each item3 In AllProbs(4)
                            If item3.Key = ThisProb.Key Then
                                item1 = item3.Value
                                Exit For
                            End If
                        Next

                        display38 = Round(probval.Value) - display11
                        display38 = Round(Min(display38, 100D))
                        row.Cells(3).Value = IIf(Round(display38) = Decimal.Zero, "X", Round(display38)).ToString & ("(" & IIf(probval.Value > 0.0F, Round(probval.Value).ToString, "X") & ")").ToString.PadLeft(6)
                        If Round(display38) >= IIf(iProb = 3, 1, 3) Then
                            Select Case iProb
                                Case 1
                                    row.Cells(3).Style.BackColor = Drawing.Color.CornflowerBlue
                                Case 2
                                    row.Cells(3).Style.BackColor = Drawing.Color.Yellow
                                Case 3
                                    row.Cells(3).Style.BackColor = Drawing.Color.Red
                            End Select
                        End If

                        display11 = CDec(probval.Value)
                        SumDisplays += probval.Value

                        Exit For
                    End If
                Next

                ' Column 4 uses the period at index 7.
                For Each probval In AllProbs(7)
                    If probval.Key = ThisProb.Key Then
                        Dim item1 As Decimal

                        item1 = 0.0F
                        For Each item3 In AllProbs(6)
                            If item3.Key = ThisProb.Key Then
                                item1 = item3.Value
                                Exit For
                            End If
                        Next

                        display38 = Round(probval.Value) - display11
                        display38 = Round(Min(display38, 100D))
                        row.Cells(4).Value = IIf(Round(display38) = Decimal.Zero, "X", Round(display38)).ToString & ("(" & IIf(probval.Value > 0.0F, Round(probval.Value).ToString, "X") & ")").ToString.PadLeft(6)
                        If Round(display38) >= IIf(iProb = 3, 1, 3) Then
                            Select Case iProb
                                Case 1
                                    row.Cells(4).Style.BackColor = Drawing.Color.CornflowerBlue
                                Case 2
                                    row.Cells(4).Style.BackColor = Drawing.Color.Yellow
                                Case 3
                                    row.Cells(4).Style.BackColor = Drawing.Color.Red
                            End Select
                        End If

                        display11 = CDec(probval.Value)
                        SumDisplays += probval.Value

                        Exit For
                    End If
                Next

                ' Column 5 jumps to index 11. Indexes 9, 13 and 17 are never shown, so the
                ' increments in columns 5 to 7 span wider steps than those in the first four
                ' columns.
                For Each probval In AllProbs(11)
                    If probval.Key = ThisProb.Key Then
                        Dim item1 As Decimal

                        item1 = 0.0F
                        For Each item3 In AllProbs(10)
                            If item3.Key = ThisProb.Key Then
                                item1 += item3.Value
                                Exit For
                            End If
                        Next

                        display38 = Round(probval.Value) - display11
                        display38 = Round(Min(display38, 100D))
                        row.Cells(5).Value = IIf(Round(display38) = Decimal.Zero, "X", Round(display38)).ToString & ("(" & IIf(probval.Value > 0.0F, Round(probval.Value).ToString, "X") & ")").ToString.PadLeft(6)
                        If Round(display38) >= IIf(iProb = 3, 1, 3) Then
                            Select Case iProb
                                Case 1
                                    row.Cells(5).Style.BackColor = Drawing.Color.CornflowerBlue
                                Case 2
                                    row.Cells(5).Style.BackColor = Drawing.Color.Yellow
                                Case 3
                                    row.Cells(5).Style.BackColor = Drawing.Color.Red
                            End Select
                        End If

                        display11 = CDec(probval.Value)
                        SumDisplays += probval.Value

                        Exit For
                    End If
                Next

                ' Column 6 uses the period at index 15.
                For Each probval In AllProbs(15)
                    If probval.Key = ThisProb.Key Then
                        Dim item1 As Decimal

                        item1 = 0.0F
                        For Each item3 In AllProbs(14)
                            If item3.Key = ThisProb.Key Then
                                item1 += item3.Value
                                Exit For
                            End If
                        Next

                        display38 = Round(probval.Value) - display11
                        display38 = Round(Min(display38, 100D))
                        row.Cells(6).Value = IIf(Round(display38) = Decimal.Zero, "X", Round(display38)).ToString & ("(" & IIf(probval.Value > 0.0F, Round(probval.Value).ToString, "X") & ")").ToString.PadLeft(6)
                        If Round(display38) >= IIf(iProb = 3, 1, 3) Then
                            Select Case iProb
                                Case 1
                                    row.Cells(6).Style.BackColor = Drawing.Color.CornflowerBlue
                                Case 2
                                    row.Cells(6).Style.BackColor = Drawing.Color.Yellow
                                Case 3
                                    row.Cells(6).Style.BackColor = Drawing.Color.Red
                            End Select
                        End If

                        display11 = CDec(probval.Value)
                        SumDisplays += probval.Value

                        Exit For
                    End If
                Next

                ' ThisProb came from AllProbs(19), so this last search always finds its key, and
                ' display11 ends as this row's final cumulative value whatever happened in earlier
                ' periods.
                For Each probval In AllProbs(19)
                    If probval.Key = ThisProb.Key Then
                        Dim item1 As Decimal

                        item1 = 0.0F
                        For Each item3 In AllProbs(18)
                            If item3.Key = ThisProb.Key Then
                                item1 += item3.Value
                                Exit For
                            End If
                        Next

                        display38 = Round(probval.Value) - display11
                        display38 = Round(Min(display38, 100D))
                        row.Cells(7).Value = IIf(Round(display38) = Decimal.Zero, "X", Round(display38)).ToString & ("(" & IIf(probval.Value > 0.0F, Round(probval.Value).ToString, "X") & ")").ToString.PadLeft(6)
                        If Round(display38) >= IIf(iProb = 3, 1, 3) Then
                            Select Case iProb
                                Case 1
                                    row.Cells(7).Style.BackColor = Drawing.Color.CornflowerBlue
                                Case 2
                                    row.Cells(7).Style.BackColor = Drawing.Color.Yellow
                                Case 3
                                    row.Cells(7).Style.BackColor = Drawing.Color.Red
                            End Select
                        End If

                        display11 = CDec(probval.Value)
                        SumDisplays += probval.Value

                        Exit For
                    End If
                Next

                ' The row is dropped when the final cumulative value is below 1 for 64kt or below
                ' 3 for the other bands. The test uses the raw value, so a 34kt value of 2.7 is
                ' removed even though it would display as (3).
                If iProb = 3 Then
                    If display11 < 1 Then
                        theGrid.Rows.Remove(row)
                    End If
                Else
                    If display11 < 3 Then
                        theGrid.Rows.Remove(row)
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Writes Text into one cell after setting colours on the whole column's default style, so
    ''' every cell in that column without its own style changes too. With ErrorPlusMEOWON, the
    ''' colour comes from MaxMEOWCat of EdgeCoordsArray(ThisCounty); otherwise the column gets black
    ''' on HurrevacListColor.
    ''' </summary>
    Private Sub PutErrorSwathOnGrid(ThisGrid As DataGridView, ThisRow As Short, ThisCol As Short, Text As String, ThisCounty As Short)
        Dim ex As Exception
        ' Any exception, such as a bad row, column or county index, is reported through
        ' TimedAlert. The cell text is then not written, but colours already applied stay.
        Try
            ' Subtracting one maps a MaxMEOWCat of 1 to case 0, 2 to case 1, and 3 to 6 into the
            ' white-on-red case. A value of 0 or less, or 7 or more, falls to the default colour.
            ' ThisCounty must be a valid index into EdgeCoordsArray here.
            If DisplayMode.ErrorPlusMEOWON Then
                'Color By MEOW
                Select Case EdgeCoordsArray(ThisCounty).MaxMEOWCat - 1
                    Case 0 'Back of Land
                        ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Drawing.Color.Black
                        ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = Drawing.Color.LightCyan

                    Case 1 'Front of Land
                        ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Drawing.Color.Black
                        ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = Drawing.Color.LightYellow
                    Case 2, 3, 4, 5 'Category 2-5
                        ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Drawing.Color.White
                        ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = Drawing.Color.Red

                    Case Else
                        ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Drawing.Color.Black
                        ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = HurrevacListColor
                End Select

            Else
                ' In this branch ThisCounty is not read at all, so any value is accepted.
                ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Drawing.Color.Black
                ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = HurrevacListColor
            End If

            ThisGrid.Rows(ThisRow).Cells(ThisCol).Value = Text

        Catch ex
            TimedAlert("There was an error generated in PutErrorSwathOnGrid: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sets column colours by column number and then writes Text into the cell. Columns 2 to 5 turn
    ''' light green, 6 light cyan and 8 white on red, while column 7 depends on FacilityIncluded.
    ''' Any other column keeps its current colours, unlike PutFacEvacOnGrid, which resets them.
    ''' There is no exception handler, so a bad index throws to the caller.
    ''' </summary>
    Private Sub PutEvacOnGrid(ThisGrid As DataGridView, ThisRow As Short, ThisCol As Short, Text As String)

        Select Case ThisCol
            Case 2, 3, 4, 5
                ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Color.Black
                ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = Color.LightGreen
            Case 6
                ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Color.Black
                ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = Color.LightCyan
            Case 7
                ' FacilityIncluded is read at call time: column 7 is black on light cyan when it
                ' is True and white on red when it is False.
                If FacilityIncluded Then
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Color.Black
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = Color.LightCyan
                Else
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Color.White
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = Color.Red
                End If

            Case 8
                ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Color.White
                ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = Color.Red

        End Select
        ThisGrid.Rows(ThisRow).Cells(ThisCol).Value = Text

    End Sub
    ''' <summary>
    ''' Colours column 2 light yellow, 3 light green, 4 pink and 5 light cyan, and resets any other
    ''' column to black on HurrevacListColor before writing Text. As with the other helpers, the
    ''' colour sits on the column's default style and applies to the whole column. Errors are shown
    ''' through TimedAlert instead of being thrown to the caller.
    ''' </summary>
    Private Sub PutFacEvacOnGrid(ThisGrid As DataGridView, ThisRow As Short, ThisCol As Short, Text As String)
        Dim ex As Exception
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
                ' This branch covers columns 0 and 1 and anything past 5, so those columns are
                ' reset on every write.
                Case Else
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.ForeColor = Color.Black
                    ThisGrid.Columns(ThisCol).DefaultCellStyle.BackColor = HurrevacListColor
            End Select

            ThisGrid.Rows(ThisRow).Cells(ThisCol).Value = Text

        Catch ex
            TimedAlert("There was an error generated in PutFacEvacOnGrid: " & ex.Message)
        End Try
    End Sub

End Module
