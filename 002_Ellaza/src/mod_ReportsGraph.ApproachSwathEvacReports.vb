' Fills the shared report grid and its two caption labels for five tabular reports: closest
' approach for all areas, error-swath timing, evacuation timing for all areas, evacuation timing
' for one location, and facility evacuation timing. Each routine first locates the grid named
' reportlist and the headline and report-type labels. It looks either on the floating report form
' or on the tab page passed in, depending on A_PublicSubs.CurrentReportLocation. It then reshapes
' the reused grid's columns, widths and styling, runs that report's calculation routines, and
' hands the grid to the matching Load routine. Last it sets the headline, the title from
' ActiveReportTitle and, outside the closest-approach report, a tooltip on the tab page. Option
' Strict Off lets each found Control go straight into a DataGridView or Label variable, with the
' cast checked only at run time.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module mod_ReportsGraph

    ''' <summary>
    ''' Builds the closest-approach grid for every area. Controls are found by name on the floating
    ''' report form when CurrentReportLocation is Floating, and on the given tab page otherwise.
    ''' </summary>
    Private Sub ReportClosestApproachAllAreasList(ByVal thisTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv)
        ' The grid and both labels start as fresh placeholder controls that belong to no form. If
        ' a named control is not found, the code below still runs against the placeholder and its
        ' output is simply not shown.
        Dim thisGridView As New DataGridView
        Dim theLabel As New Label
        Dim theHeadline As New Label
        Dim totColWidth As Short

        '12/14/09 - Revised to use Grid above the text
        '  +++++++++++++++++++++++++++++++++++++++++++++++
        If A_PublicSubs.CurrentReportLocation = ReportLocation.Floating Then
            ' The search stops as soon as the grid is found, so a label is picked up only when it
            ' comes before the grid in the Controls order; otherwise the caption text set at the
            ' end goes to the placeholder label. Only direct children are visited, matched on
            ' their exact Name string.
            For Each c As Control In My.Forms.FloatingReportForm.Controls
                If c.Name = "reportlist" Then
                    thisGridView = c
                    Exit For
                End If
                If c.Name = "typeofreportlabel" Then theLabel = c
                If c.Name = "headlinelabel" Then theHeadline = c
            Next
        Else
            ' A tab page must be supplied whenever the report is not floating, because this loop
            ' reads its Controls.
            For Each c As Control In thisTabPage.Controls
                If c.Name = "reportlist" Then
                    thisGridView = c
                    Exit For
                End If
                If c.Name = "typeofreportlabel" Then theLabel = c
                If c.Name = "headlinelabel" Then theHeadline = c
            Next
        End If

        ' The grid is reused between reports, so old rows are cleared and ColumnCount below
        ' reshapes the columns. Lowering ColumnCount drops columns from the end; raising it
        ' appends blank ones.
        thisGridView.Rows.Clear()
        ' Fifteen pixels are held back from the grid width before it is split among the columns,
        ' and the result is kept in a Short.
        totColWidth = thisGridView.Width - 15

        With thisGridView
            .ColumnCount = 6
            .RowCount = 1
            With .ColumnHeadersDefaultCellStyle
                .BackColor = Color.White
                .ForeColor = Color.Navy
                .Font = New Font(thisGridView.Font, FontStyle.Regular)
            End With
            With thisGridView
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False 'set it to false if not needed
                ' No HeaderText is set, so these column names also serve as the header captions.
                .Columns(0).Name = "Location"
                ' The six shares add to exactly 1.0. For a grid 815 pixels wide, totColWidth is
                ' 800 and the widths come out 176, 128, 128, 176, 96 and 96, filling all 800
                ' pixels.
                .Columns(0).Width = CInt(totColWidth * 0.22)
                .Columns(1).Name = "Closest (Naut.Mi.)"
                .Columns(1).Width = CInt(totColWidth * 0.16)
                .Columns(2).Name = "Closest (Stat.Mi.)"
                .Columns(2).Width = CInt(totColWidth * 0.16)
                .Columns(3).Name = "  Date / Time"
                .Columns(3).Width = CInt(totColWidth * 0.22)
                .Columns(4).Name = " Azimuth"
                .Columns(4).Width = CInt(totColWidth * 0.12)
                .Columns(5).Name = " Direction"
                .Columns(5).Width = CInt(totColWidth * 0.12)
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End With
        End With

        ' The -1 argument is passed through unchanged. The computation is called ahead of the
        ' loader, and the loader is handed nothing but the grid.
        ComputeClosestApch(-1)
        LoadClosestApchIntoGrid(thisGridView)
        ' Both captions are written only after the grid has been loaded.
        theHeadline.Text = GetReportHeadlineLabel()
        theLabel.Text = ActiveReportTitle
    End Sub

    ''' <summary>
    ''' Builds the five-column error-swath report, giving each location its peak time, its earliest
    ''' and latest possible times, and the winds possible.
    ''' </summary>
    Private Sub ReportErrorSwathAffectedList(ByVal thisTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv)
        Dim thisGridView As New DataGridView
        Dim theLabel As New Label
        Dim theHeadline As New Label
        Dim totColWidth As Short

        '12/14/09 - Revised to use Grid above the text
        '  +++++++++++++++++++++++++++++++++++++++++++++++
        If A_PublicSubs.CurrentReportLocation = ReportLocation.Floating Then
            For Each c As Control In My.Forms.FloatingReportForm.Controls
                If c.Name = "reportlist" Then
                    thisGridView = c
                    Exit For
                End If
                If c.Name = "typeofreportlabel" Then theLabel = c
                If c.Name = "headlinelabel" Then theHeadline = c
            Next
        Else
            For Each c As Control In thisTabPage.Controls
                If c.Name = "reportlist" Then
                    thisGridView = c
                    Exit For
                End If
                If c.Name = "typeofreportlabel" Then theLabel = c
                If c.Name = "headlinelabel" Then theHeadline = c
            Next
        End If

        thisGridView.Rows.Clear()
        totColWidth = thisGridView.Width - 15

        With thisGridView
            .ColumnCount = 5
            .RowCount = 1
            With .ColumnHeadersDefaultCellStyle
                .BackColor = Color.White
                .ForeColor = Color.Navy
                .Font = New Font(thisGridView.Font, FontStyle.Regular)
            End With
            With thisGridView
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False
                .Columns(0).Name = "Location"
                ' The five shares sum to 1.0. With totColWidth at 800 the columns are 176, 176,
                ' 136, 136 and 176 pixels.
                .Columns(0).Width = CInt(totColWidth * 0.22)
                .Columns(1).Name = "Time Of Peak"
                .Columns(1).Width = CInt(totColWidth * 0.22)
                .Columns(2).Name = "May Be As Early As"
                .Columns(2).Width = CInt(totColWidth * 0.17)
                .Columns(3).Name = "OR As Late As"
                .Columns(3).Width = CInt(totColWidth * 0.17)
                .Columns(4).Name = "Winds Possible"
                .Columns(4).Width = CInt(totColWidth * 0.22)
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End With
        End With

        ' The county check and the swath statistics run in this order ahead of the loader, which
        ' receives only the grid.
        IsCountyInAvgError()
        ComputeErrorSwathStats()
        LoadErrorSwathIntoGrid(thisGridView)
        theHeadline.Text = GetReportHeadlineLabel()
        theLabel.Text = ActiveReportTitle
        ' On a tab page the headline and report title are joined into the tab's tooltip with
        ' CRLF(1) between them. The floating form gets no tooltip.
        If A_PublicSubs.CurrentReportLocation <> ReportLocation.Floating Then thisTabPage.ToolTipText = theHeadline.Text & CRLF(1) & theLabel.Text
    End Sub

    ''' <summary>
    ''' Builds the ten-column evacuation timing report, laid out like the other reports here but
    ''' with its own columns.
    ''' </summary>
    Private Sub ReportEvacTimingAllAreasList(ByVal thisTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv)
        Dim thisGridView As New DataGridView
        Dim theLabel As New Label
        Dim theHeadline As New Label
        Dim totColWidth As Short
        '  Display all areas for a single county, all columns
        '---------------------------------------------------

        '12/14/09 - Revised to use Grid above the text
        '  +++++++++++++++++++++++++++++++++++++++++++++++
        If A_PublicSubs.CurrentReportLocation = ReportLocation.Floating Then
            For Each c As Control In My.Forms.FloatingReportForm.Controls
                If c.Name = "reportlist" Then
                    thisGridView = c
                    Exit For
                End If
                If c.Name = "typeofreportlabel" Then theLabel = c
                If c.Name = "headlinelabel" Then theHeadline = c
            Next
        Else
            For Each c As Control In thisTabPage.Controls
                If c.Name = "reportlist" Then
                    thisGridView = c
                    Exit For
                End If
                If c.Name = "typeofreportlabel" Then theLabel = c
                If c.Name = "headlinelabel" Then theHeadline = c
            Next
        End If

        thisGridView.Rows.Clear()
        totColWidth = thisGridView.Width - 15
        With thisGridView
            .ColumnCount = 10
            .RowCount = 1
            With .ColumnHeadersDefaultCellStyle
                .BackColor = Color.White
                .ForeColor = Color.Navy
                .Font = New Font(thisGridView.Font, FontStyle.Regular)
            End With
            With thisGridView
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False 'set it to false if not needed
                .Columns(0).Name = "Location"
                ' The ten shares add to 1.003, slightly more than the available width. With
                ' totColWidth at 1000 they give 140, 130, 140, 50, 55, 110, 97, 97, 97 and 87,
                ' which is 1003 pixels in total.
                .Columns(0).Width = CInt(totColWidth * 0.14)
                .Columns(1).Name = "Evac. Type"
                .Columns(1).Width = CInt(totColWidth * 0.13)
                .Columns(2).Name = "Decide"
                .Columns(2).Width = CInt(totColWidth * 0.14)
                .Columns(3).Name = "Dur."
                .Columns(3).Width = CInt(totColWidth * 0.05)
                .Columns(4).Name = "Dark"
                .Columns(4).Width = CInt(totColWidth * 0.055)
                .Columns(5).Name = "Cat/Oc/Re"
                .Columns(5).Width = CInt(totColWidth * 0.11)
                .Columns(6).Name = ">34kt(39)"
                .Columns(6).Width = CInt(totColWidth * 0.097)
                .Columns(7).Name = ">64kt(74)"
                .Columns(7).Width = CInt(totColWidth * 0.097)
                .Columns(8).Name = "Eye"
                .Columns(8).Width = CInt(totColWidth * 0.097)
                .Columns(9).Name = "Nearest"
                .Columns(9).Width = CInt(totColWidth * 0.087)
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End With
        End With

        ' The direct-hit computation is also the one called by the single-location and facility
        ' reports below. Here it runs before the loader, which is given only the grid.
        ComputeDirectHitTimes()
        LoadEvacEffectsIntoGrid(thisGridView)
        ' The tidal note is added only when DisplayTideNote is set, and only after the grid has
        ' been loaded.
        If A_PublicSubs.DisplayTideNote Then DoTidalNote()
        theHeadline.Text = GetReportHeadlineLabel()
        theLabel.Text = ActiveReportTitle
        If A_PublicSubs.CurrentReportLocation <> ReportLocation.Floating Then thisTabPage.ToolTipText = theHeadline.Text & CRLF(1) & theLabel.Text
    End Sub

    ''' <summary>
    ''' Reloads the single-location evacuation timing and shows the evacuation settings line. It
    ''' uses the floating form for CurrentReportLocation Floating or Summary.
    ''' </summary>
    Private Sub ReportEvacTimingSingleLocList(ByVal thisTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv)
        Dim thisGridView As New DataGridView
        Dim theLabel As New Label
        Dim theHeadline As New Label
        ' This label receives the one-line summary of the chosen scenario's category, occupancy
        ' and response.
        Dim theSettings As New Label
        Dim evacsetstring As String = ""
        Dim i As Short
        Dim setStatus As Single
        Dim resp As Short
        Dim occ As Short
        Dim cat As Short
        Dim tot_width As Short

        ' Any exception in this block is caught and discarded. A failure part-way leaves whatever
        ' was already written to the grid and labels, and no message is shown.
        Try
            '  User reloads the grid with current storm and current evac settings
            '-------------------------------------------------------------------
            If A_PublicSubs.CurrentReportLocation = ReportLocation.Floating OrElse A_PublicSubs.CurrentReportLocation = ReportLocation.Summary Then  ' tabular report (large form)
                ' ContainsKey and the string indexer look up direct children by Name, ignoring
                ' case. A missing control leaves the matching placeholder in place rather than
                ' raising an error.
                If My.Forms.FloatingReportForm.Controls.ContainsKey("reportlist") Then thisGridView = My.Forms.FloatingReportForm.Controls("reportlist")
                If My.Forms.FloatingReportForm.Controls.ContainsKey("typeofreportlabel") Then theLabel = My.Forms.FloatingReportForm.Controls("typeofreportlabel")
                If My.Forms.FloatingReportForm.Controls.ContainsKey("headlinelabel") Then theHeadline = My.Forms.FloatingReportForm.Controls("headlinelabel")
                If My.Forms.FloatingReportForm.Controls.ContainsKey("evacsettingslabel") Then theSettings = My.Forms.FloatingReportForm.Controls("evacsettingslabel")
                ' The refresh button keeps the selected county number in
                ' AccessibleDefaultActionDescription. Str puts a leading space before a
                ' non-negative number and Trim removes it, so county 12 is stored as "12".
                If My.Forms.FloatingReportForm.Controls.ContainsKey("bottombuttonrefresh") Then My.Forms.FloatingReportForm.Controls("bottombuttonrefresh").AccessibleDefaultActionDescription = Trim(Str(A_PublicSubs.SelectedCounty))
            Else
                If thisTabPage.Controls.ContainsKey("reportlist") Then thisGridView = thisTabPage.Controls("reportlist")
                If thisTabPage.Controls.ContainsKey("typeofreportlabel") Then theLabel = thisTabPage.Controls("typeofreportlabel")
                If thisTabPage.Controls.ContainsKey("headlinelabel") Then theHeadline = thisTabPage.Controls("headlinelabel")
                If thisTabPage.Controls.ContainsKey("evacsettingslabel") Then theSettings = thisTabPage.Controls("evacsettingslabel")
                If thisTabPage.Controls.ContainsKey("bottombuttonrefresh") Then thisTabPage.Controls("bottombuttonrefresh").AccessibleDefaultActionDescription = Trim(Str(A_PublicSubs.SelectedCounty))
                ' Only the tab-page branch retitles the tab, using ReportTabText.
                thisTabPage.Text = ReportTabText()
            End If

            ' Eighteen pixels are reserved here, where the other reports reserve fifteen.
            tot_width = thisGridView.Width - 18
            With thisGridView
                .ColumnCount = 8
                ' Ten rows are preset. Existing rows are not cleared first, as they are in the
                ' closest-approach, error-swath and all-areas reports.
                .RowCount = 10
                With .ColumnHeadersDefaultCellStyle
                    .BackColor = Color.White
                    .ForeColor = Color.Navy
                    .Font = New Font(thisGridView.Font, FontStyle.Regular)
                End With
                With thisGridView
                    .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                    .CellBorderStyle = DataGridViewCellBorderStyle.Single
                    .GridColor = Color.Black
                    .RowHeadersVisible = False 'set it to false if not needed
                    .Columns(0).Name = "Date/Time (hr)"
                    ' The eight shares total 1.01. For tot_width 1000 the columns are 160, 180,
                    ' 120, 110, 110, 110, 100 and 120, which is 1010 pixels in all.
                    .Columns(0).Width = CInt(tot_width * 0.16)
                    .Columns(1).Name = "Possible Action"
                    .Columns(1).Width = CInt(tot_width * 0.18)
                    .Columns(2).Name = "Hrs Left"
                    .Columns(2).Width = CInt(tot_width * 0.12)
                    .Columns(3).Name = "to 34Kt(39)"
                    .Columns(3).Width = CInt(tot_width * 0.11)
                    .Columns(4).Name = "to 50Kt(58)"
                    .Columns(4).Width = CInt(tot_width * 0.11)
                    .Columns(5).Name = "to 64Kt(74)"
                    .Columns(5).Width = CInt(tot_width * 0.11)
                    .Columns(6).Name = "to Eye"
                    .Columns(6).Width = CInt(tot_width * 0.1)
                    .Columns(7).Name = "Day/Night"
                    .Columns(7).Width = CInt(tot_width * 0.12)
                    .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    ' Naming the grid reportlist keeps it matching the key that every report here
                    ' looks up.
                    .Name = "reportlist"
                End With
            End With

            ComputeDirectHitTimes()
            LoadSingleEvacIntoGrid(thisGridView)
            If A_PublicSubs.DisplayTideNote Then DoTidalNote()

            ' write evac settings string into a label box at top of report
            '-------------------------------------------------------------
            resp = A_PublicSubs.EvacScenario(A_PublicSubs.ChosenEvacLocation).Response - 1
            ' Response, Occupancy and SSCat are stored one-based and become zero-based ClrTime
            ' indexes by subtracting one. Any stored value of zero or less is clamped to index 0.
            ' For example, Response 3 gives index 2, while Response 0 would give -1 and is raised
            ' to 0.
            If resp < 0 Then resp = 0
            occ = A_PublicSubs.EvacScenario(A_PublicSubs.ChosenEvacLocation).Occupancy - 1
            If occ < 0 Then occ = 0
            cat = A_PublicSubs.EvacScenario(A_PublicSubs.ChosenEvacLocation).SSCat - 1
            If cat < 0 Then cat = 0
            ' This lookup reads SSCat before the loop below copies UserSSCat over it, so it uses
            ' the category in effect before that copy.
            setStatus = A_PublicSubs.EvacScenario(A_PublicSubs.ChosenEvacLocation).ClrTime(resp, occ, cat)
            ' Str places a leading space before a non-negative category, which widens the gap
            ' after the colon. The two titles are indexed by the raw one-based Occupancy and
            ' Response, not by the clamped indexes above.
            evacsetstring = "SS Category: " & Str(A_PublicSubs.EvacScenario(A_PublicSubs.ChosenEvacLocation).UserSSCat) & _
                            "    Occupancy: " & A_PublicSubs.OccupancyTitle(A_PublicSubs.EvacScenario(A_PublicSubs.ChosenEvacLocation).Occupancy)
            evacsetstring = evacsetstring & "    Response: " & A_PublicSubs.ResponseTitle(A_PublicSubs.EvacScenario(A_PublicSubs.ChosenEvacLocation).Response)

            theSettings.Text = evacsetstring
            ' For each scenario with a positive user category, that category replaces SSCat.
            ' Scenarios whose UserSSCat is zero or negative keep their current SSCat.
            For i = 0 To A_PublicSubs.TotalEvacScenarios - 1
                If A_PublicSubs.EvacScenario(i).UserSSCat > 0 Then A_PublicSubs.EvacScenario(i).SSCat = A_PublicSubs.EvacScenario(i).UserSSCat
            Next i
            theHeadline.Text = GetReportHeadlineLabel()
            theLabel.Text = ActiveReportTitle
            ' The tooltip is written only when CurrentReportLocation compares below Floating. This
            ' is an ordering test on the enumeration, not the inequality test the other reports
            ' use.
            If A_PublicSubs.CurrentReportLocation < ReportLocation.Floating Then thisTabPage.ToolTipText = theHeadline.Text & CRLF(1) & theLabel.Text
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the eleven-column facility evacuation report. It lists each facility with its
    ''' mobilize, evacuation, closure and hazard hours, eye arrival, jurisdiction, owner, type and
    ''' location.
    ''' </summary>
    Private Sub ReportFacEvacTimingList(ByVal thisTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv)
        Dim thisGridView As New DataGridView
        Dim theLabel As New Label
        Dim theHeadline As New Label
        Dim tot_width As Short

        '12/17/09 New report to duplicate EM report
        '  ++++++++++++++++++++++++++++++++++++++++++++
        If A_PublicSubs.CurrentReportLocation = ReportLocation.Floating Then
            For Each c As Control In My.Forms.FloatingReportForm.Controls
                If c.Name = "reportlist" Then
                    thisGridView = c
                    Exit For
                End If
                If c.Name = "typeofreportlabel" Then theLabel = c
                If c.Name = "headlinelabel" Then theHeadline = c
            Next
        Else
            For Each c As Control In thisTabPage.Controls
                If c.Name = "reportlist" Then
                    thisGridView = c
                    Exit For
                End If
                If c.Name = "typeofreportlabel" Then theLabel = c
                If c.Name = "headlinelabel" Then theHeadline = c
            Next
        End If

        ' Rows are not cleared before this report is rebuilt, and fifteen pixels are held back
        ' from the width as in most of the reports.
        tot_width = thisGridView.Width - 15
        With thisGridView
            .ColumnCount = 11
            .RowCount = 1
            With .ColumnHeadersDefaultCellStyle
                .BackColor = Color.White
                .ForeColor = Color.Navy
                .Font = New Font(thisGridView.Font, FontStyle.Regular)
            End With
            With thisGridView
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False 'set it to false if not needed
                .Columns(0).Name = "Facility Location"
                ' The ten widths set here add to 1.34 of tot_width, and the final Location column
                ' gets no width. AutoResizeColumns at the end sizes the columns to their content,
                ' replacing these values.
                .Columns(0).Width = CInt(tot_width * 0.2)
                .Columns(1).Name = "EvacType"
                .Columns(1).Width = CInt(tot_width * 0.1)
                .Columns(2).Name = "Mobilize (hrs)"
                .Columns(2).Width = CInt(tot_width * 0.14)
                .Columns(3).Name = "Evac. (hrs)"
                .Columns(3).Width = CInt(tot_width * 0.14)
                .Columns(4).Name = "Closure (hrs)"
                .Columns(4).Width = CInt(tot_width * 0.14)
                .Columns(5).Name = "Hazards (hrs)"
                .Columns(5).Width = CInt(tot_width * 0.14)
                .Columns(6).Name = "Eye Arrives"
                .Columns(6).Width = CInt(tot_width * 0.14)
                .Columns(7).Name = "Jurisdiction"
                .Columns(7).Width = CInt(tot_width * 0.14)
                .Columns(8).Name = "Owner"
                .Columns(8).Width = CInt(tot_width * 0.1)
                .Columns(9).Name = "Type"
                .Columns(9).Width = CInt(tot_width * 0.1)
                .Columns(10).Name = "Location"
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End With
        End With

        ' Direct-hit times are computed ahead of the facility loader, which is handed only the
        ' grid.
        ComputeDirectHitTimes()
        LoadFacEvacEffectsIntoGrid(thisGridView)
        theHeadline.Text = GetReportHeadlineLabel()
        theLabel.Text = ActiveReportTitle
        ' As in the other reports, only a tab page receives the combined headline and title as its
        ' tooltip.
        If A_PublicSubs.CurrentReportLocation <> ReportLocation.Floating Then thisTabPage.ToolTipText = theHeadline.Text & CRLF(1) & theLabel.Text
        ' Sizing to content has to follow the loader, because until then only the header text
        ' would set the widths.
        thisGridView.AutoResizeColumns()
    End Sub

End Module
