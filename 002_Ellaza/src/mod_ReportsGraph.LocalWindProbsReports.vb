' Builds two tropical-cyclone wind probability reports into a DataGridView and its caption labels,
' placed either on a report tab page or on the floating report form. Both methods follow the same
' order. They show a wait form, find the named controls and lay out the columns, then call a
' compute routine that fills the rows. Finally they title the headline from the date of the wind
' probability file, and the wait form is disposed in Finally. They share module state: tellEm,
' CurrentReportLocation, SelectedCounty, archiveWindProbs and the two wind probability
' directories.
Partial Module mod_ReportsGraph

    ''' <summary>
    ''' Multi-location table: the compute routine adds the rows, and columns 1 to 7 hold the 12 to
    ''' 120 hour periods. The columns are configured twice. The first pass makes sure eight named
    ''' columns exist before the rows are filled. The second pass, after the fill, replaces the
    ''' headers with date ranges.
    ''' </summary>
    Private Sub ReportWindProbsLocals(ByVal thisTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv)
        Dim oDataGridView As New DataGridView
        Dim evacSettingsLabel As New Label
        Dim headLineLabel As New Label
        Dim TypeLabel As New Label
        Dim stringAddOn As String = ""
        Try
            ' tellEm is a module-level field, so the wait form stays reachable from the Finally
            ' block, which disposes it whether the report completes or fails.
            tellEm = New AnnounceForm
            tellEm.OK_Button.Visible = False
            tellEm.TextBox1.ReadOnly = True
            tellEm.TextBox1.Text = "Please wait while the Wind Probabilities - Local Areas report runs"
            tellEm.TopMost = True
            tellEm.Show()
            ' Clearing the selection after Show keeps the wait message from appearing highlighted.
            tellEm.TextBox1.SelectionStart = 0
            tellEm.TextBox1.SelectionLength = 0
            tellEm.Cursor = Cursors.WaitCursor
            ' Refresh paints the wait form right away, because the rest of the report runs on this
            ' thread before control returns to the message loop.
            tellEm.Refresh()

            ' In the floating and summary layouts the grid and labels live on the floating report form, not the
            ' tab page. If a named control is missing, the new unparented control from the
            ' declarations is filled instead, and nothing shows.
            If (CurrentReportLocation = ReportLocation.Floating _
              Or CurrentReportLocation = ReportLocation.Summary) _
            Then
                If My.Forms.FloatingReportForm.Controls.ContainsKey("reportlist") Then
                    oDataGridView = CType(My.Forms.FloatingReportForm.Controls("reportlist"), DataGridView)
                End If
                If My.Forms.FloatingReportForm.Controls.ContainsKey("typeofreportlabel") Then
                    TypeLabel = CType(My.Forms.FloatingReportForm.Controls("typeofreportlabel"), Label)
                End If
                If My.Forms.FloatingReportForm.Controls.ContainsKey("headlinelabel") Then
                    headLineLabel = CType(My.Forms.FloatingReportForm.Controls("headlinelabel"), Label)
                End If
                If My.Forms.FloatingReportForm.Controls.ContainsKey("evacsettingslabel") Then
                    evacSettingsLabel = CType(My.Forms.FloatingReportForm.Controls("evacsettingslabel"), Label)
                End If
                If My.Forms.FloatingReportForm.Controls.ContainsKey("bottombuttonrefresh") Then
                    ' The selected county index is stored as text on the refresh button. Str puts
                    ' a leading space before non-negative numbers and Trim removes it, so 12
                    ' becomes " 12" and then "12".
                    My.Forms.FloatingReportForm.Controls("bottombuttonrefresh").AccessibleDefaultActionDescription = Trim(Str(SelectedCounty))
                End If
            Else
                If thisTabPage.Controls.ContainsKey("reportlist") Then
                    oDataGridView = CType(thisTabPage.Controls("reportlist"), DataGridView)
                End If
                If thisTabPage.Controls.ContainsKey("typeofreportlabel") Then
                    TypeLabel = CType(thisTabPage.Controls("typeofreportlabel"), Label)
                End If
                If thisTabPage.Controls.ContainsKey("headlinelabel") Then
                    headLineLabel = CType(thisTabPage.Controls("headlinelabel"), Label)
                End If
                If thisTabPage.Controls.ContainsKey("evacsettingslabel") Then
                    evacSettingsLabel = CType(thisTabPage.Controls("evacsettingslabel"), Label)
                End If
                If thisTabPage.Controls.ContainsKey("bottombuttonrefresh") Then
                    thisTabPage.Controls("bottombuttonrefresh").AccessibleDefaultActionDescription = Trim(Str(SelectedCounty))
                End If
            End If

            ' The column count must be set before Columns(0) to Columns(7) are indexed below; on a
            ' reused grid it adds or removes columns to reach eight.
            oDataGridView.ColumnCount = 8

            With oDataGridView.ColumnHeadersDefaultCellStyle
                .BackColor = Color.White
                .ForeColor = Color.Navy
                .Font = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Regular)
            End With

            ' A click on a column header runs AutoSizeColumns with the grid as sender.
            AddHandler oDataGridView.ColumnHeaderMouseClick, AddressOf AutoSizeColumns

            With oDataGridView
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False
                .Columns(0).Name = "Location - Winds"
                ' Width is an Integer, so the Double product is converted implicitly: an 800-pixel
                ' grid gives a first column of 200.
                .Columns(0).Width = oDataGridView.Width * 0.25
                .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(0).Resizable = DataGridViewTriState.True

                .Columns(1).Name = "12 Hr"
                .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(1).Resizable = DataGridViewTriState.True

                .Columns(2).Name = "24 Hr"
                .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns(3).Name = "36 Hr"
                .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns(4).Name = "48 Hr"
                .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns(5).Name = "72 Hr"
                .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns(6).Name = "96 Hr"
                .Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns(7).Name = "120 Hr"
                .Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .Name = "reportlist"
                .AllowUserToResizeColumns = True
            End With

            ' Existing rows are cleared so that a rerun on a reused grid does not append to the
            ' previous report.
            oDataGridView.Rows.Clear()
            ' The compute routine fills the grid in place and depends on the eight columns set up
            ' above.
            ComputeWindProbabilitiesLocals(oDataGridView)
            ' The file name chooses between the live and archive wind probability directories.
            ' Here it is used only to read the file date for the headers and the headline.
            Dim fileName As String = windProbsDir
            If archiveWindProbs Then
                fileName = windProbsDirArchive
            End If

            oDataGridView.Font = New Font("Microsoft Sans Serif", 8.25)

            With oDataGridView
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False
                ' After the fill, the first header is shortened to "Location" and its cells are
                ' aligned left, unlike the centred data columns.
                .Columns(0).Name = "Location"
                .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .Columns(0).Resizable = DataGridViewTriState.True

                ' ToLocalTime treats a Date whose Kind is not Local as UTC and converts it to
                ' local time. A Date already marked Local is returned unchanged.
                Dim baseDateTime As Date = CDate(WindProbsFileDate(fileName))
                Dim currentDateTime As Date = baseDateTime.ToLocalTime

                ' Each header is a 12-hour window, currentDateTime to currentDateTime plus 12,
                ' followed by a line break and the cumulative hour mark. For a base time of 00:00,
                ' columns 1 to 4 cover hours 0-12, 12-24, 24-36 and 36-48.
                .Columns(1).Name = FormatDateToDate(CDate(currentDateTime), currentDateTime.AddHours(12), False, False, True) + CrLf(1) + "(12 Hrs)"
                .Columns(1).Width = oDataGridView.Width * 0.08
                .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' Sorting by these headers is turned off, so clicking them only triggers the
                ' AutoSizeColumns handler and never reorders rows.
                .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

                currentDateTime = currentDateTime.AddHours(12)
                .Columns(2).Name = FormatDateToDate(CDate(currentDateTime), currentDateTime.AddHours(12), False, False, True) + CrLf(1) + "(24 Hrs)"
                .Columns(2).Width = oDataGridView.Width * 0.08
                .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable

                currentDateTime = currentDateTime.AddHours(12)
                .Columns(3).Name = FormatDateToDate(CDate(currentDateTime), currentDateTime.AddHours(12), False, False, True) + CrLf(1) + "(36 Hrs)"
                .Columns(3).Width = oDataGridView.Width * 0.08
                .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable

                currentDateTime = currentDateTime.AddHours(12)
                .Columns(4).Name = FormatDateToDate(CDate(currentDateTime), currentDateTime.AddHours(12), False, False, True) + CrLf(1) + "(48 Hrs)"
                .Columns(4).Width = oDataGridView.Width * 0.08
                .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable

                ' The step grows to 24 hours here. currentDateTime moves from base+36 to base+60,
                ' so the 72-hour column shows the window 60-72, and the next two steps give 84-96
                ' and 108-120. Each column's window is therefore the last 12 hours before its
                ' cumulative mark.
                currentDateTime = currentDateTime.AddHours(24)
                .Columns(5).Name = FormatDateToDate(CDate(currentDateTime), currentDateTime.AddHours(12), False, False, True) + CrLf(1) + "(72 Hrs)"
                .Columns(5).Width = oDataGridView.Width * 0.08
                .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(5).SortMode = DataGridViewColumnSortMode.NotSortable


                currentDateTime = currentDateTime.AddHours(24)
                .Columns(6).Name = FormatDateToDate(CDate(currentDateTime), currentDateTime.AddHours(12), False, False, True) + CrLf(1) + "(96 Hrs)"
                .Columns(6).Width = oDataGridView.Width * 0.08
                .Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(6).SortMode = DataGridViewColumnSortMode.NotSortable

                currentDateTime = currentDateTime.AddHours(24)
                .Columns(7).Name = FormatDateToDate(CDate(currentDateTime), currentDateTime.AddHours(12), False, False, True) + CrLf(1) + "(120 Hrs)"
                .Columns(7).Width = oDataGridView.Width * 0.08
                .Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(7).SortMode = DataGridViewColumnSortMode.NotSortable

                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .Name = "reportlist"
                .AllowUserToResizeColumns = True
            End With
            oDataGridView.AllowUserToResizeColumns = True
            oDataGridView.AllowUserToResizeRows = True
            ' The handler is called directly with an empty EventArgs, the same way a header click
            ' would call it.
            AutoSizeColumns(oDataGridView, New EventArgs)
            ' The rows are ordered by location name; column 0 keeps its default sort mode, so it
            ' can be sorted.
            oDataGridView.Sort(oDataGridView.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
            oDataGridView.Refresh()
            oDataGridView.AutoResizeColumnHeadersHeight()
            ' Wrapping lets the two-line header names, a date range and then the cumulative hours,
            ' display within the column width.
            oDataGridView.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
            oDataGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            oDataGridView.AutoResizeColumns()
            oDataGridView.AllowUserToResizeColumns = True

            ' The headline covers five days from the file date in local time. Each end is built
            ' from FormatDate, then the weekday from DayOfTheWeek, then the short date.
            headLineLabel.Text = _
                    "Tropical Cyclone Wind Speed Probabilities"
            headLineLabel.Text += CrLf(1)
            headLineLabel.Text += "for the 120 hours (5 days) from "
            headLineLabel.Text += FormatDate(CDate(WindProbsFileDate(fileName)).ToLocalTime()) & _
                                        DayOfTheWeek(CDate(WindProbsFileDate(fileName)).ToLocalTime.DayOfWeek) & " " & _
                                        CDate(WindProbsFileDate(fileName)).ToLocalTime.ToShortDateString
            headLineLabel.Text += " to "
            ' Adding five days gives the 120-hour end point; for a file dated Monday 06:00 local,
            ' the range ends Saturday 06:00.
            Dim endDateTime As Date = CDate(WindProbsFileDate(fileName)).ToLocalTime().AddDays(5)
            headLineLabel.Text += FormatDate(endDateTime)
            ' endDateTime is already of Kind Local, so this second ToLocalTime returns it
            ' unchanged and the time is not shifted again.
            headLineLabel.Text += DayOfTheWeek(endDateTime.DayOfWeek) & " " & _
                                    endDateTime.ToLocalTime.ToShortDateString

            ' The tab page is left as it is when the report is floating.
            If CurrentReportLocation <> ReportLocation.Floating Then thisTabPage.ToolTipText = headLineLabel.Text + CrLf(1) + TypeLabel.Text
            ' The Summary layout also reaches these lines, so thisTabPage must exist for it as
            ' well. The subtitle is written to the tab page's second control by index, which
            ' depends on the order in which that page's controls were added.
            If CurrentReportLocation <> ReportLocation.Floating Then thisTabPage.Controls(1).Text = _
                            "Percent Probabilities for Local Areas - Individual and (Cumulative) Time Periods"

        Catch ex As Exception
            ' Any failure while locating controls, computing rows or parsing the file date ends
            ' here. Rows already added stay in the grid.
            MessageBox.Show("The Wind Probabilities - Local Areas report could not be completed." + CrLf(1) + ex.Message, _
                            "Wind Probabilities - Local Areas", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            tellEm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Report for the single county in SelectedCounty, laid out in six columns. Columns 1 to 3 are
    ''' tinted per wind threshold, and columns 4 and 5 hold the individual and cumulative period
    ''' labels. The type label names the county and its state, and the tab text is taken from
    ''' ReportTabText when the report is shown on a tab.
    ''' </summary>
    Private Sub ReportWindProbabilitiesSingleLocation(ByVal thisTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv)
        Dim oDataGridView As New DataGridView
        Dim evacSettingsLabel As New Label
        Dim headLineLabel As New Label
        Dim TypeLabel As New Label
        Dim stringAddOn As String = ""
        Try
            tellEm = New AnnounceForm
            tellEm.OK_Button.Visible = False
            tellEm.TextBox1.ReadOnly = True
            tellEm.TextBox1.Text = "Please wait while the Wind Probabilities - Single Location report runs"
            tellEm.TopMost = True
            tellEm.Show()
            tellEm.TextBox1.SelectionStart = 0
            tellEm.TextBox1.SelectionLength = 0
            tellEm.Cursor = Cursors.WaitCursor
            tellEm.Refresh()

            If (CurrentReportLocation = ReportLocation.Floating _
              Or CurrentReportLocation = ReportLocation.Summary) _
            Then
                If My.Forms.FloatingReportForm.Controls.ContainsKey("reportlist") Then
                    oDataGridView = CType(My.Forms.FloatingReportForm.Controls("reportlist"), DataGridView)
                End If
                If My.Forms.FloatingReportForm.Controls.ContainsKey("typeofreportlabel") Then
                    TypeLabel = CType(My.Forms.FloatingReportForm.Controls("typeofreportlabel"), Label)
                End If
                If My.Forms.FloatingReportForm.Controls.ContainsKey("headlinelabel") Then
                    headLineLabel = CType(My.Forms.FloatingReportForm.Controls("headlinelabel"), Label)
                End If
                If My.Forms.FloatingReportForm.Controls.ContainsKey("evacsettingslabel") Then
                    evacSettingsLabel = CType(My.Forms.FloatingReportForm.Controls("evacsettingslabel"), Label)
                End If
                If My.Forms.FloatingReportForm.Controls.ContainsKey("bottombuttonrefresh") Then
                    My.Forms.FloatingReportForm.Controls("bottombuttonrefresh").AccessibleDefaultActionDescription = Trim(Str(SelectedCounty))
                End If
            Else
                If thisTabPage.Controls.ContainsKey("reportlist") Then
                    oDataGridView = CType(thisTabPage.Controls("reportlist"), DataGridView)
                End If
                If thisTabPage.Controls.ContainsKey("typeofreportlabel") Then
                    TypeLabel = CType(thisTabPage.Controls("typeofreportlabel"), Label)
                End If
                If thisTabPage.Controls.ContainsKey("headlinelabel") Then
                    headLineLabel = CType(thisTabPage.Controls("headlinelabel"), Label)
                End If
                If thisTabPage.Controls.ContainsKey("evacsettingslabel") Then
                    evacSettingsLabel = CType(thisTabPage.Controls("evacsettingslabel"), Label)
                End If
                If thisTabPage.Controls.ContainsKey("bottombuttonrefresh") Then
                    thisTabPage.Controls("bottombuttonrefresh").AccessibleDefaultActionDescription = Trim(Str(SelectedCounty))
                End If
                ' The tab caption is changed only in the tab layout; the floating and summary
                ' layouts leave it alone.
                thisTabPage.Text = ReportTabText()
            End If

            ' The Int16 base width is the grid width minus 18. For an 818-pixel grid this gives
            ' 800, so column 0 starts at 216, columns 1 to 3 at 160 each and columns 4 and 5 at 80
            ' each, before AutoResizeColumns resizes them to fit their content.
            Dim gridWidth As Int16 = oDataGridView.Width - 18
            oDataGridView.ColumnCount = 6

            With oDataGridView.ColumnHeadersDefaultCellStyle
                .BackColor = Color.White
                .ForeColor = Color.Navy
                ' The header font copies the grid's own font face and size, and only the style is
                ' set to Regular.
                .Font = New Font(oDataGridView.Font, FontStyle.Regular)
            End With

            With oDataGridView
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False
                .Columns(0).Name = "Date/Time (hr)"
                .Columns(0).Width = gridWidth * 0.27
                .Columns(1).Name = "34k Winds"
                .Columns(1).Width = gridWidth * 0.2
                .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' The three wind-threshold columns are told apart by background colour: light
                ' blue, yellow and light pink.
                .Columns(1).DefaultCellStyle.BackColor = Color.LightBlue

                .Columns(2).Name = "50k Winds"
                .Columns(2).Width = gridWidth * 0.2
                .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(2).DefaultCellStyle.BackColor = Color.Yellow

                .Columns(3).Name = "64k Winds"
                .Columns(3).Width = gridWidth * 0.2
                .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(3).DefaultCellStyle.BackColor = Color.LightPink

                .Columns(4).Name = "Individual Time Period"
                .Columns(4).Width = gridWidth * 0.1
                .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns(5).Name = "(Cumulative Time Period)"
                .Columns(5).Width = gridWidth * 0.1
                .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .Name = "reportlist"
            End With
            ' Clearing the rows first lets a refresh rebuild the grid instead of adding to the
            ' previous rows.
            oDataGridView.Rows.Clear()

            ' The compute routine receives the county index and adds its rows to the six columns
            ' configured above.
            ComputeWindProbabilitesSingleLocation(SelectedCounty, oDataGridView)
            ' The columns are sized to their content after the fill, so the proportional widths
            ' set earlier act only as starting values.
            oDataGridView.AutoResizeColumns()
            oDataGridView.AllowUserToResizeColumns = True
            Dim fileName As String = windProbsDir
            If archiveWindProbs Then
                fileName = windProbsDirArchive
            End If
            ' The headline is built the same way as in the multi-location report, from the date of
            ' the selected wind probability file.
            headLineLabel.Text = _
            "Tropical Cyclone Wind Speed Probabilities"
            headLineLabel.Text += CrLf(1)
            headLineLabel.Text += "for the 120 hours (5 days) from "
            headLineLabel.Text += FormatDate(CDate(WindProbsFileDate(fileName)).ToLocalTime()) & _
                                        DayOfTheWeek(CDate(WindProbsFileDate(fileName)).ToLocalTime.DayOfWeek) & " " & _
                                        CDate(WindProbsFileDate(fileName)).ToLocalTime.ToShortDateString
            headLineLabel.Text += " to "
            Dim endDateTime As Date = CDate(WindProbsFileDate(fileName)).ToLocalTime().AddDays(5)
            headLineLabel.Text += FormatDate(endDateTime)
            headLineLabel.Text += DayOfTheWeek(endDateTime.DayOfWeek) & " " & _
                                endDateTime.ToLocalTime.ToShortDateString

            ' SelectedCounty must be a valid index into EdgeCoordsArray, and the county's
            ' StateNumber a valid index into State. An index out of range raises an exception that
            ' ends in the Catch below. RTrim removes the trailing padding from the county name
            ' before ", " and the state abbreviation are added.
            TypeLabel.Text = "Percent Probabilities Report for " + RTrim(EdgeCoordsArray(SelectedCounty).CountyName) + ", " + State(EdgeCoordsArray(SelectedCounty).StateNumber).Abbrev

            If CurrentReportLocation <> ReportLocation.Floating Then thisTabPage.ToolTipText = headLineLabel.Text + CrLf(1) + TypeLabel.Text
            ' Replace removes every "Report " in the second control's text, so "A Report B"
            ' becomes "A B". Running the report again leaves the text as it is once the word is
            ' gone.
            If CurrentReportLocation <> ReportLocation.Floating Then thisTabPage.Controls(1).Text = _
                            thisTabPage.Controls(1).Text.Replace("Report ", String.Empty)
            ' A last resize fits the columns to their content after the labels and tab page have
            ' been updated.
            oDataGridView.AutoResizeColumns()
        Catch ex As Exception
            MessageBox.Show("The Wind Probabilities - Single Location report could not be completed." + CrLf(1) + ex.Message, _
                            "Wind Probabilities - Single Location", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Disposing the wait form closes it on both the success path and the error path.
            tellEm.Dispose()
        End Try

    End Sub
End Module
