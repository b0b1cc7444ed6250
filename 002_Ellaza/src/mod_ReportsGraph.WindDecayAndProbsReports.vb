' Builds two grid reports inside the shared reporting module: a two-column list of locations with
' the wind category implied by MEOW, and a table of wind probability percentages over seven
' forecast periods. Each routine finds its grid and labels by control name, either on
' FloatingReportForm or on the tab page it is given, sets up the columns, calls a compute routine
' to fill rows, and then writes the headline, report-type label and tab tooltip. The probability
' report also shows a wait form while it runs. Its column headers and headline times come from the
' wind probability file's timestamp in the live or archive directory, and the wait form is
' disposed in Finally.
Option Strict Off
Option Explicit On

Imports Syncfusion.Windows.Forms.Tools
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO


Partial Module mod_ReportsGraph

    ''' <summary>
    ''' REPORT - WIND DECAY RATES - AREAS AFFECTED BY COASTAL POINT - GAGE PAGE
    ''' </summary>
    ''' <param name="thisTabPage"></param>
    ''' <remarks></remarks>
    Private Sub ReportWindDecayAffectedList(ByVal thisTabPage As TabPageAdv)

        ' The grid and labels start as new, unattached controls. If a named control isn't found
        ' they stay that way, and the text written to them later never appears on screen.
        Dim newGrid As New DataGridView
        Dim controlTypeOf As New Label
        Dim controlHeadline As New Label

        ' get controls
        If CurrentReportLocation = ReportLocation.Floating Then
            ' Floating mode searches the floating form's controls; any other location searches the
            ' tab page passed in. The loop leaves as soon as it reaches the grid.
            For Each c As Control In FloatingReportForm.Controls
                If c.Name = "reportlist" Then
                    newGrid = c
                    Exit For
                End If
                If c.Name = "typeofreportlabel" Then controlTypeOf = c
                If c.Name = "headlinelabel" Then controlHeadline = c
            Next
        Else
            For Each c As Control In thisTabPage.Controls
                If c.Name = "reportlist" Then
                    newGrid = c
                    Exit For
                End If
                If c.Name = "typeofreportlabel" Then controlTypeOf = c
                If c.Name = "headlinelabel" Then controlHeadline = c
            Next
        End If

        ' clear grid for new data
        newGrid.Rows.Clear()
        ' get column widths
        Dim columnWidth As Int16 = newGrid.Width - 15

        ' set up columns for grid
        newGrid.ColumnCount = 2
        ' Setting ColumnCount creates the two columns that the With block then names; RowCount
        ' adds one empty starting row.
        newGrid.RowCount = 1

        With newGrid.ColumnHeadersDefaultCellStyle
            .BackColor = Color.White
            .ForeColor = Color.Navy
            .Font = New Font(newGrid.Font, FontStyle.Regular)
        End With

        With newGrid
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
            .CellBorderStyle = DataGridViewCellBorderStyle.Single
            .GridColor = Color.Black
            .RowHeadersVisible = False
            .Columns(0).Name = "Location"
            ' The two shares, 0.24 and 0.76, add up to the whole width less the 15 pixels reserved
            ' above. The fractional result is converted implicitly because Option Strict is Off.
            .Columns(0).Width = columnWidth * 0.24
            .Columns(1).Name = "Category of Wind Implied by MEOW"
            .Columns(1).Width = columnWidth * 0.76
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End With

        ' The MEOW effects are computed without the grid and only then loaded into it, so this
        ' order has to be kept.
        ComputeMEOWEffects()

        LoadMEOWEffectsIntoGrid(newGrid)

        ' add report title
        controlHeadline.Text = GetReportHeadlineLabel()
        controlTypeOf.Text = ActiveReportTitle

        ' The tooltip is set only when the report sits on a tab page, since floating mode has no
        ' tab to carry it.
        If CurrentReportLocation <> ReportLocation.Floating Then thisTabPage.ToolTipText = controlHeadline.Text & CRLF(1) & controlTypeOf.Text

    End Sub

    ''' <summary>
    ''' REPORT - WIND PROBS (PCT) ALL AFFECTED AREAS, ALL TIME PERIODS
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReportWindProbsAllAffected(ByVal thisTabPage As TabPageAdv)

        Dim newGrid As New DataGridView
        Dim controlTypeOf As New Label
        Dim controlHeadline As New Label
        Dim controlDatum As New Label
        ' This is declared but no line below reads or writes it.
        Dim exceptionMessage As String = ""

        Try

            ' tellEm is shared at module level. Each run replaces it with a new AnnounceForm, and
            ' the Finally block disposes it.
            tellEm = New AnnounceForm
            tellEm.OK_Button.Visible = False
            tellEm.TextBox1.ReadOnly = True
            tellEm.TextBox1.Text = "Please wait while the Wind Probabilities - All Affected Areas report runs"
            tellEm.TopMost = True
            tellEm.Show()
            ' Clearing the selection keeps the message text from appearing highlighted once the
            ' form is shown.
            tellEm.TextBox1.SelectionStart = 0
            tellEm.TextBox1.SelectionLength = 0
            tellEm.Cursor = Cursors.WaitCursor
            ' Refresh paints the wait message now, before the long compute blocks the UI thread.
            tellEm.Refresh()

            ' get controls
            If CurrentReportLocation = ReportLocation.Floating OrElse CurrentReportLocation = ReportLocation.Summary Then
                ' comes here if floating
                If FloatingReportForm.Controls.ContainsKey("reportlist") Then newGrid = FloatingReportForm.Controls.Item("reportlist")
                ' ContainsKey and Item look controls up by their Name. The returned Control is
                ' cast to Label or DataGridView implicitly under Option Strict Off.
                If FloatingReportForm.Controls.ContainsKey("typeofreportlabel") Then controlTypeOf = FloatingReportForm.Controls.Item("typeofreportlabel")
                If FloatingReportForm.Controls.ContainsKey("headlinelabel") Then controlHeadline = FloatingReportForm.Controls.Item("headlinelabel")
                If FloatingReportForm.Controls.ContainsKey("evacsettingslabel") Then controlDatum = FloatingReportForm.Controls.Item("evacsettingslabel")
                If FloatingReportForm.Controls.ContainsKey("bottombuttonrefresh") Then ' use this for the county so the grid sortings works
                    ' fill accessibledefaultaction with county's name so toolbar refresh listens to this and repopulates grids for all grids except AHPS Reports
                    ' reports only change with a selected county as it filters the grid by the county name
                    FloatingReportForm.Controls.Item("bottombuttonrefresh").AccessibleDefaultActionDescription = Trim(Str(SelectedCounty))
                End If
            Else
                ' comes here if TabPage
                If thisTabPage.Controls.ContainsKey("reportlist") Then newGrid = thisTabPage.Controls.Item("reportlist")
                If thisTabPage.Controls.ContainsKey("typeofreportlabel") Then controlTypeOf = thisTabPage.Controls.Item("typeofreportlabel")
                If thisTabPage.Controls.ContainsKey("headlinelabel") Then controlHeadline = thisTabPage.Controls.Item("headlinelabel")
                If thisTabPage.Controls.ContainsKey("evacsettingslabel") Then controlDatum = thisTabPage.Controls.Item("evacsettingslabel")
                If thisTabPage.Controls.ContainsKey("bottombuttonrefresh") Then ' use this for the county so the grid sortings works
                    ' fill accessibledefaultaction with county's name so toolbar refresh listens to this and repopulates grids for all grids except AHPS Reports
                    ' reports only change with a selected county as it filters the grid by the county name
                    thisTabPage.Controls.Item("bottombuttonrefresh").AccessibleDefaultActionDescription = Trim(Str(SelectedCounty))
                End If
            End If

            ' set up columns for grid
            newGrid.ColumnCount = 8

            ' format header
            With newGrid.ColumnHeadersDefaultCellStyle
                .BackColor = Color.White
                .ForeColor = Color.Navy
                .Font = New Font("Microsoft Sans Serif", 8.25, FontStyle.Regular)
            End With

            ' Each time a column header is clicked, AutoSizeColumns runs for this grid.
            AddHandler newGrid.ColumnHeaderMouseClick, AddressOf AutoSizeColumns

            With newGrid
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False
                .Columns(0).Name = "Location - Winds"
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
                ' Restoring the name "reportlist" keeps the grid findable by the ContainsKey
                ' lookup on the next run.
                .Name = "reportlist"
                .AllowUserToResizeColumns = True
            End With

            ' clear grid for new data
            newGrid.Rows.Clear()

            ' The compute routine gets the grid after its rows are cleared and its eight columns
            ' exist. The headers are renamed and resized only after it returns.
            ComputeWindProbabilitiesAllAffected(newGrid)

            Dim feedDirectory As String = windProbsDir
            ' The archive flag switches the source folder, which changes which file's timestamp
            ' drives the column headers and headline.
            If archiveWindProbs Then feedDirectory = windProbsDirArchive
            newGrid.Font = New Font("Microsoft Sans Serif", 8.25)

            With newGrid

                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False

                ' first column
                .Columns(0).Name = "Location"
                ' The location column takes 30% of the grid width and the seven period columns
                ' take 8% each, 86% in all.
                .Columns(0).Width = newGrid.Width * 0.3
                .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .Columns(0).Resizable = DataGridViewTriState.True

                ' date, make local time -- UTC times read from file
                Dim filedate As Date = WindProbsFileDate(feedDirectory)
                ' The file time is read as UTC and converted to local time so the headers show
                ' local hours.
                Dim datePlusStep As Date = filedate.ToLocalTime

                ' second column
                .Columns(1).Name = FormatDateToDate(datePlusStep, datePlusStep.AddHours(12), False, False, True) & CRLF(1) & "(12 Hrs)"
                .Columns(1).Width = newGrid.Width * 0.08
                .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' Only the location column keeps sorting, so the default sort below is the only
                ' ordering these columns get.
                .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

                ' third column
                datePlusStep = datePlusStep.AddHours(12)
                .Columns(2).Name = FormatDateToDate(datePlusStep, datePlusStep.AddHours(12), False, False, True) & CRLF(1) & "(24 Hrs)"
                .Columns(2).Width = newGrid.Width * 0.08
                .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable

                ' fourth column
                datePlusStep = datePlusStep.AddHours(12)
                .Columns(3).Name = FormatDateToDate(datePlusStep, datePlusStep.AddHours(12), False, False, True) & CRLF(1) & "(36 Hrs)"
                .Columns(3).Width = newGrid.Width * 0.08
                .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable

                ' fifth column
                datePlusStep = datePlusStep.AddHours(12)
                .Columns(4).Name = FormatDateToDate(datePlusStep, datePlusStep.AddHours(12), False, False, True) & CRLF(1) & "(48 Hrs)"
                .Columns(4).Width = newGrid.Width * 0.08
                .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable

                ' sixth column
                datePlusStep = datePlusStep.AddHours(24)
                .Columns(5).Name = FormatDateToDate(datePlusStep, datePlusStep.AddHours(12), False, False, True) & CRLF(1) & "(72 Hrs)"
                .Columns(5).Width = newGrid.Width * 0.08
                .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(5).SortMode = DataGridViewColumnSortMode.NotSortable
                ' seventh column
                datePlusStep = datePlusStep.AddHours(24)
                .Columns(6).Name = FormatDateToDate(datePlusStep, datePlusStep.AddHours(12), False, False, True) & CRLF(1) & "(96 Hrs)"
                .Columns(6).Width = newGrid.Width * 0.08
                .Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(6).SortMode = DataGridViewColumnSortMode.NotSortable
                ' eigth column
                datePlusStep = datePlusStep.AddHours(24)
                .Columns(7).Name = FormatDateToDate(datePlusStep, datePlusStep.AddHours(12), False, False, True) & CRLF(1) & "(120 Hrs)"
                .Columns(7).Width = newGrid.Width * 0.08
                .Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(7).SortMode = DataGridViewColumnSortMode.NotSortable

                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .Name = "reportlist"
                .AllowUserToResizeColumns = True

            End With

            ' gotta do 2 of them, so the columns and performance button column are automatically expanded to the needed amount of space
            ' work-around, since autosizing rows & columns is causing the program to take forever to draw the screen
            newGrid.AllowUserToResizeColumns = True
            newGrid.AllowUserToResizeRows = True
            ' AutoSizeColumns is called directly with a dummy EventArgs, the same handler that
            ' header clicks trigger.
            AutoSizeColumns(newGrid, New EventArgs)

            ' default sort
            newGrid.AutoResizeColumns()
            newGrid.AllowUserToResizeColumns = True
            ' Sorts ascending by location name, the only sortable column.
            newGrid.Sort(newGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

            ' must be done again??? don't redraw anything else in between these two calls
            newGrid.Refresh()
            ' The header height is fitted before wrapping is switched on, so the line break
            ' between the date range and the hour label can show as two lines.
            newGrid.AutoResizeColumnHeadersHeight()
            newGrid.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
            newGrid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' -- second time
            AutoSizeColumns(newGrid, New EventArgs)

            ' add title
            controlHeadline.Text = "Tropical Cyclone Wind Speed Probabilities"
            ' add times - for title
            controlHeadline.Text &= CRLF(1)
            ' The headline spans 120 hours. If the file time is 06:00 local on a Monday, the end
            ' point printed is 06:00 on the following Saturday.
            controlHeadline.Text &= "for the 120 hours (5 days) from "
            ' start time
            controlHeadline.Text &= FormatDate(WindProbsFileDate(feedDirectory).ToLocalTime)
            ' weekday
            controlHeadline.Text &= DayOfTheWeek(WindProbsFileDate(feedDirectory).ToLocalTime.DayOfWeek) & " "

            ' date
            controlHeadline.Text &= WindProbsFileDate(feedDirectory).ToLocalTime.ToShortDateString
            controlHeadline.Text &= " to "
            ' dateEnd is the local file time plus five days, matching the 120-hour period named in
            ' the headline.
            Dim dateEnd As Date = WindProbsFileDate(feedDirectory).ToLocalTime.AddDays(5)
            controlHeadline.Text &= FormatDate(dateEnd)
            ' weekday
            controlHeadline.Text &= DayOfTheWeek(dateEnd.DayOfWeek) & " "
            ' date
            controlHeadline.Text &= dateEnd.ToLocalTime.ToShortDateString


            ' Both the tooltip and the label text below apply only when the report sits on a tab
            ' page.
            If CurrentReportLocation <> ReportLocation.Floating Then thisTabPage.ToolTipText = controlHeadline.Text & CRLF(1) & controlTypeOf.Text
            ' Controls(1) is taken by position, so this relies on the second control of the tab
            ' page being the report type label.
            If CurrentReportLocation <> ReportLocation.Floating Then thisTabPage.Controls(1).Text = "Percent Probabilities for All Affected Areas - Individual and (Cumulative) Time Periods"


        Catch ex As Exception


        Finally

            ' Finally runs on both the success path and the Catch path, so the wait form is always
            ' closed.
            tellEm.Dispose()

        End Try

    End Sub

End Module
