' Fills report grids with one location's wind forecast for hours 0 to 72, with timeline rows
' placed between the hourly rows. LoadSingleLocIntoGrid reads PointForecast, MaxWind and
' FcstHourDateTime for each hour. It writes one eight-column row per hour, colours the row by wind
' band and sets ActiveReportTitle. When TimeLineOn is set, it calls InsertTimeLine at hours tied
' to the first crossing of each wind threshold. LoadTimeLineIntoGrid writes a single timeline row
' and wraps its action text over columns 1 to 7. Both routines step a row index and add a grid row
' only when that index is above 0, so the grid must already hold row 0.
Partial Module mod_ReportsGraph

    ''' <summary>
    ''' Builds the single-location report by first finding the threshold-crossing hours, then
    ''' setting the title, then writing one row per forecast hour with any matching timeline rows
    ''' placed ahead of it.
    ''' </summary>
    Private Sub LoadSingleLocIntoGrid(ByVal ThisGrid As DataGridView)
        Try
            Dim WindLevel As Integer
            Dim YearText As String = ""
            Dim T As Short
            Dim ForecastTime As Short
            Dim rowindex As Short
            Dim LineSpans As Short

            With ThisGrid
                ' Each variable holds the first forecast hour whose wind speed exceeds its
                ' threshold, or -1 if no hour does. For example, speeds of 30, 40 and 55 at hours
                ' 0, 1 and 2 give Wind34Row 1, Wind50Row 2 and Wind64Row -1.
                Dim Wind64Row As Short = -1
                Dim Wind50Row As Short = -1
                Dim Wind34Row As Short = -1
                For ForecastTime = 0 To 72
                    If Wind64Row = -1 Then
                        If PointForecast(ForecastTime).WindSpeed > 63 Then Wind64Row = ForecastTime
                    End If
                    If Wind50Row = -1 Then
                        If PointForecast(ForecastTime).WindSpeed > 49 Then Wind50Row = ForecastTime
                    End If
                    If Wind34Row = -1 Then
                        If PointForecast(ForecastTime).WindSpeed > 33 Then Wind34Row = ForecastTime
                    End If
                Next

                If SelectedCounty > -1 Then
                    ActiveReportTitle = State(EdgeCoordsArray(SelectedCounty).StateNumber).Abbrev & " " & RTrim(EdgeCoordsArray(SelectedCounty).CountyName)
                Else
                    ActiveReportTitle = String.Empty
                End If


                If SingleLocIsLatLon Then

                    ' Positive latitude gets N and any other latitude is negated with S. Longitude
                    ' above -180 is negated with W, otherwise 360 is added and it gets E. For
                    ' example, 25.456 and -80.5 become "25.46N 80.5W", and a longitude of -190
                    ' becomes "170E".
                    ActiveReportTitle = IIf(SelectedLocation.Lat > 0, CStr(Math.Round(SelectedLocation.Lat, 2)) & "N", -Math.Round(SelectedLocation.Lat, 2) & "S") & " " & IIf(SelectedLocation.Lon > -180, -Math.Round(SelectedLocation.Lon, 2) & "W", Math.Round(360 + SelectedLocation.Lon, 2) & "E")
                    ActiveReportTitle = "Wind Forecast Details  - At Lat / Lon (" & ActiveReportTitle & ")"

                Else
                    ActiveReportTitle = "Wind Forecast Details  - Single County/Parish  (" & ActiveReportTitle & ")"
                End If

                ' Starts at -1 so that the first hour lands on row 0, which is expected to exist
                ' already.
                rowindex = -1
                For ForecastTime = 0 To 72
                    ' Calculate Current Forecast Hour Date/Time
                    If TimeLineOn = True Then
                        With UserSetupSetting
                            For T = 0 To .TimeLines.Length - 1
                                If InStr(.TimeLines(T).StormEvent, "34 kt") > 0 Then
                                    ' A timeline entry fires at the crossing hour plus its offset.
                                    ' With Wind34Row 12 and Offset -6, it goes in just before hour
                                    ' 6's row. Offsets that land outside 0 to 72, or thresholds
                                    ' that are never crossed, never match.
                                    If ForecastTime = Wind34Row + .TimeLines(T).Offset And Wind34Row <> -1 Then
                                        Call InsertTimeLine(rowindex, ThisGrid, T)
                                        ' Moves the index past the inserted entry so that this
                                        ' hour's own row follows it.
                                        rowindex += 1
                                    End If
                                End If
                                If InStr(.TimeLines(T).StormEvent, "50 kt") > 0 Then
                                    If ForecastTime = Wind50Row + .TimeLines(T).Offset And Wind50Row <> -1 Then
                                        Call InsertTimeLine(rowindex, ThisGrid, T)
                                        rowindex += 1
                                    End If
                                End If
                                If InStr(.TimeLines(T).StormEvent, "64 kt") > 0 Then
                                    If ForecastTime = Wind64Row + .TimeLines(T).Offset And Wind64Row <> -1 Then
                                        Call InsertTimeLine(rowindex, ThisGrid, T)
                                        rowindex += 1
                                    End If
                                End If
                            Next
                        End With
                    End If

                    rowindex = rowindex + 1
                    ' No row is added for index 0, which reuses the grid's existing first row.
                    If rowindex > 0 Then ThisGrid.Rows.Add("")


                    ' Kludge Wind Speed Isopleth Bands
                    If PointForecast(ForecastTime).WindSpeed > 63 Then
                        WindLevel = 64
                    ElseIf PointForecast(ForecastTime).WindSpeed > 49 Then
                        WindLevel = 50
                    ElseIf PointForecast(ForecastTime).WindSpeed > 33 Then
                        WindLevel = 34
                    ElseIf PointForecast(ForecastTime).WindSpeed < 34 Then
                        WindLevel = 0
                    End If


                    ' WindLevel is the highest band the hour's speed exceeds (64, 50, 34 or 0), so
                    ' 55 kt gives 50. It chooses the row colours below.
                    For col As Integer = 0 To 7
                        Select Case col
                            Case 0
                                Dim tmpyear As Short = Year(FcstHourDateTime(ForecastTime))
                                Dim TmpMonth As Short = Month(FcstHourDateTime(ForecastTime))
                                Dim Tmpday As Short = Microsoft.VisualBasic.DateAndTime.Day(FcstHourDateTime(ForecastTime))
                                Dim TmpHour As Short = Hour(FcstHourDateTime(ForecastTime))
                                ' Each part is left-padded to two digits, and only the last two
                                ' digits of the year are kept, so 3 March 2024 at 6 gives
                                ' "03/03/24 06" followed by the suffix.
                                YearText = Strings.Right("00" & Strings.LTrim(Str(TmpMonth)), 2) & "/" & Strings.Right("00" & Strings.LTrim(Str(Tmpday)), 2) & "/" & Strings.Right("00" & Strings.LTrim(Str(tmpyear)), 2)
                                YearText = Strings.RTrim(YearText) & " " & Strings.Right("00" & Strings.LTrim(Str(TmpHour)), 2) & FcstHourSuffix(1)
                            Case 1
                                ' Speed is right-aligned in 5 characters and mph is the truncated
                                ' product with 1.1508. For example, 80 kt gives "   80kt (
                                ' 92mph)".
                                YearText = Strings.Right("     " & Str(PointForecast(ForecastTime).WindSpeed), 5) & "kt (" & Strings.Right("    " & Str(Int(PointForecast(ForecastTime).WindSpeed * 1.1508)), 3) & "mph)"
                                If PointForecast(ForecastTime).WindSpeed < 34 Then
                                    YearText = " less than 34kt"
                                End If
                            Case 2
                                ' A "0" is appended to the stored direction and the last three
                                ' characters are kept, so a stored 9 shows as "090" and 27 as
                                ' "270".
                                YearText = "       " & WindDirection(PointForecast(ForecastTime).WindDirection) & " (" & Strings.Right("0" & Strings.LTrim(Str(PointForecast(ForecastTime).WindDirection)) & "0", 3) & ")"
                                ' Within 13 miles of the centre, the direction is shown as
                                ' variable.
                                If PointForecast(ForecastTime).MilesToCenter < 13 Then YearText = "       Variable"
                                YearText = YearText.PadRight(20)
                            Case 3
                                YearText = " " & Str(PointForecast(ForecastTime).MilesTo34Kt) & " miles"
                            Case 4
                                YearText = " " & Str(PointForecast(ForecastTime).MilesTo50Kt) & " miles"
                            Case 5
                                YearText = " " & Str(PointForecast(ForecastTime).MilesTo64Kt) & " miles"
                            Case 6
                                YearText = " " & Str(PointForecast(ForecastTime).MilesToCenter) & " miles"
                            Case 7
                                YearText = LTrim(Str(ForecastTime)) & "    "
                        End Select
                        ' Kludge 0ut Wind Speed Isopleth Hiding Text

                        LineSpans = MaxWind(ForecastTime)
                        ' The Boolean converts to -1 (all bits set) when true and 0 when false.
                        ' The threshold is therefore 64 only in column 5 and 0 elsewhere. With
                        ' MaxWind 55, column 5 reads " No 64Kt" while columns 4 and 3 keep their
                        ' distances.
                        If LineSpans < (64 And (col = 5)) Then
                            YearText = " No 64Kt"
                        ElseIf LineSpans < (50 And (col = 4)) Then
                            YearText = " No 50Kt"
                        ElseIf LineSpans < (34 And (col = 3)) Then
                            YearText = " No 34Kt"
                        End If

                        ' Colours the whole row from the band: cyan for 34, yellow for 50, red
                        ' with white text for 64, and the list colour below 34.
                        Select Case WindLevel
                            Case 34
                                ThisGrid.Rows(rowindex).DefaultCellStyle.ForeColor = Color.Black
                                ThisGrid.Rows(rowindex).DefaultCellStyle.BackColor = Color.Cyan
                            Case 50
                                ThisGrid.Rows(rowindex).DefaultCellStyle.ForeColor = Color.Black
                                ThisGrid.Rows(rowindex).DefaultCellStyle.BackColor = Color.Yellow
                            Case 64
                                ThisGrid.Rows(rowindex).DefaultCellStyle.ForeColor = Color.White
                                ThisGrid.Rows(rowindex).DefaultCellStyle.BackColor = Color.Red
                            Case Else
                                ThisGrid.Rows(rowindex).DefaultCellStyle.ForeColor = Color.Black
                                ThisGrid.Rows(rowindex).DefaultCellStyle.BackColor = HurrevacListColor
                        End Select
                        ThisGrid.Rows(rowindex).Cells(col).Value = YearText
                    Next
                Next
            End With
        Catch ex As Exception
            ' Any failure is reported through a timed alert, and rows written up to that point
            ' stay in the grid.
            TimedAlert("There was an error generated in LoadSingleLocationIntoGrid routine: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes one timeline row after Row. Column 0 holds a short event label with its offset, and
    ''' the lower-cased action text is word-wrapped over columns 1 to 7.
    ''' </summary>
    Private Sub LoadTimeLineIntoGrid(ByVal ThisGrid As DataGridView, ByVal Row As Short, ByVal t As Short)
        ' load TimeLine into Grid
        Dim WorkingString As String = ""
        Dim WorkingCurrentString As String = ""
        Dim CurrentLine As String = ""
        Dim WorkingActionString As String = ""
        Dim strLen As Short
        Dim c As Short
        Dim DotPosn As Integer
        Dim i As Short
        Dim j As Short
        Dim LastSpace As Short
        Try
            Row += 1
            i = 0
            If Row > 0 Then ThisGrid.Rows.Add("")
            ' The label is the first four characters of the trimmed event, and "Evac" is shown as
            ' "Decision".
            WorkingCurrentString = " " & Strings.Left(Strings.LTrim(UserSetupSetting.TimeLines(t).StormEvent), 4)
            If WorkingCurrentString = " Evac" Then WorkingCurrentString = " Decision"

            ' Str gives positive numbers a leading space, so an offset of 6 shows " + 6hrs -->"
            ' and -6 shows "  -6hrs -->".
            If UserSetupSetting.TimeLines(t).Offset > 0 Then
                WorkingCurrentString = WorkingCurrentString & " +" & Str(UserSetupSetting.TimeLines(t).Offset) & "hrs -->"
            Else
                WorkingCurrentString = WorkingCurrentString & "  " & Str(UserSetupSetting.TimeLines(t).Offset) & "hrs -->"
            End If

            ThisGrid.Rows(Row).DefaultCellStyle.ForeColor = Color.Black
            ThisGrid.Rows(Row).DefaultCellStyle.BackColor = Color.White
            ThisGrid.Rows(Row).Cells(i).Value = WorkingCurrentString

            WorkingActionString = Trim(UserSetupSetting.TimeLines(t).Action)

            strLen = Len(WorkingActionString)
            WorkingCurrentString = LCase(WorkingActionString)
            c = 1
            While True

                ' The character limit per column is the column's share of the grid width as a
                ' percentage plus 2. A 150-pixel column in a 600-pixel grid allows 27 characters.
                DotPosn = ((ThisGrid.Columns(c).Width / ThisGrid.Width) * 100) + 2
                ' The trailing space guarantees that the scan below finds a space past the limit
                ' whenever the text is too long, so a cut is always made.
                If Strings.Right(WorkingCurrentString, 1) <> " " Then WorkingCurrentString = WorkingCurrentString & " "
                If Len(WorkingCurrentString) <= DotPosn Then Exit While

                LastSpace = 0
                ' LastSpace tracks the last space whose prefix still fits. At the first space
                ' whose prefix is too long, the text is cut there.
                For j = 1 To Len(WorkingCurrentString)
                    If Mid(WorkingCurrentString, j, 1) = " " Then
                        WorkingString = Left(WorkingCurrentString, j)
                        If Len(WorkingString) > DotPosn Then
                            ' Cuts at the last space that still fit within the limit, or after the
                            ' first word when even that does not fit, and the rest carries to the
                            ' next column.
                            If LastSpace = 0 Then LastSpace = j
                            CurrentLine = Left(WorkingCurrentString, LastSpace)


                            ThisGrid.Rows(Row).DefaultCellStyle.ForeColor = Color.Black
                            ThisGrid.Rows(Row).DefaultCellStyle.BackColor = Color.White
                            ThisGrid.Rows(Row).Cells(c).Value = CurrentLine

                            ' The remainder carries to the next column. If the cut took all the
                            ' text, the row is complete.
                            If LastSpace < Len(WorkingCurrentString) Then
                                WorkingCurrentString = Right(WorkingCurrentString, Len(WorkingCurrentString) - LastSpace)
                            Else
                                Exit Sub
                            End If
                            GoTo NextColumn
                        Else
                            ' if < 1 char to the left of pos1 then subtract - forward one word
                            LastSpace = j
                        End If
                    End If
                Next
NextColumn:
                c += 1
                ' Text still left once column 7 has been filled is not written.
                If c > 7 Then Exit Sub
            End While

            ' Whatever fits within the limit goes into the current column unsplit.
            ThisGrid.Rows(Row).DefaultCellStyle.ForeColor = Color.Black
            ThisGrid.Rows(Row).DefaultCellStyle.BackColor = Color.White
            ThisGrid.Rows(Row).Cells(c).Value = WorkingCurrentString
        Catch ex As Exception
            TimedAlert("There was an error generated in LoadTimeLineIntoGrid: " & ex.Message)
        End Try

    End Sub


End Module
