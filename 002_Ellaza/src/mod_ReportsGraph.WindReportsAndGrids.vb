' Builds three county wind reports: a wind-probability chart for the selected county, a grid of
' wind-threshold arrival and departure times for all affected counties, and a closest-approach
' grid. Each report finds its labels and grid by control name, either on the floating report form
' or on the docked tab page, and fills them. The grid loaders read per-county results from
' EdgeCoordsArray and write one row per included county through PutOnGrid. They then set
' ActiveReportTitle with the item count and sort by the shared AnalysisSortType.
' ReportWindTimingAllAffectedList runs ComputeEffects before LoadEffectsIntoGrid, and reads
' ActiveReportTitle only after the loader has set it.
Imports System.IO
Imports System.Threading.Thread
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Math
Imports System.Convert

Partial Module mod_ReportsGraph


    ''' <summary>
    ''' Shows a wait notice and puts a fresh chart named reportchart on the floating form or the tab
    ''' page. The chart is filled through ComputeWindProbabilitesSingleLocationGraph for
    ''' SelectedCounty. The method then writes the 120-hour date range and the county title into the
    ''' labels. The notice is disposed only at the very end, after all the drawing is done.
    ''' </summary>
    Private Sub ReportWindProbsSingleLocationGraph(ByVal thisTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv)
        ' These start as new, unattached labels, so the text assignments below still run when a
        ' named label is missing from the parent.
        Dim WPTitleLabel As New Label
        Dim WPDiscLabel As New Label
        Dim WPInfoLabel As New Label
        Dim myGraph As Chart
        Dim msg As String = ""
        Dim myEndDate As Date


        ' TopMost and the explicit Refresh make the notice paint and stay in front before the work
        ' below keeps the UI thread busy.
        tellEm = New AnnounceForm
        tellEm.OK_Button.Visible() = False
        tellEm.TextBox1.ReadOnly() = True
        tellEm.TextBox1.Text() = "Please wait while the Wind Probabilities - Single Location report graph runs"
        tellEm.TopMost() = True
        tellEm.Show()
        ' Zeroing the selection keeps the read-only message from showing as highlighted text.
        tellEm.TextBox1.SelectionStart = 0
        tellEm.TextBox1.SelectionLength = 0
        tellEm.Cursor = Cursors.WaitCursor
        tellEm.Refresh()

        Dim myFloatingForm As Integer
        ' Any value other than 2 or 3 uses the tab page's labels and puts the chart on it. myFloatingForm
        ' is an Integer used as a Boolean, so any nonzero value takes the floating branch.
        If CurrentReportLocation = ReportLocation.Floating OrElse CurrentReportLocation = ReportLocation.Summary Then myFloatingForm = 1
        Dim myChartParent As Control = thisTabPage

        'set the labels for the floating or the docked report
        If myFloatingForm Then
            myChartParent = FloatingReportForm
            If FloatingReportForm.Controls.ContainsKey("typeofreportlabel") Then WPTitleLabel = CType(FloatingReportForm.Controls.Item("typeofreportlabel"), Label)
            If FloatingReportForm.Controls.ContainsKey("headlinelabel") Then WPDiscLabel = CType(FloatingReportForm.Controls.Item("headlinelabel"), Label)
            If FloatingReportForm.Controls.ContainsKey("evacsettingslabel") Then WPInfoLabel = CType(FloatingReportForm.Controls.Item("evacsettingslabel"), Label)
            ' The refresh button carries the county index as text in
            ' AccessibleDefaultActionDescription. For example, SelectedCounty 12 gives Str " 12",
            ' which Trim turns into "12".
            If FloatingReportForm.Controls.ContainsKey("bottombuttonrefresh") Then FloatingReportForm.Controls.Item("bottombuttonrefresh").AccessibleDefaultActionDescription = Trim(Str(SelectedCounty))
        Else
            If thisTabPage.Controls.ContainsKey("typeofreportlabel") Then WPTitleLabel = CType(thisTabPage.Controls.Item("typeofreportlabel"), Label)
            If thisTabPage.Controls.ContainsKey("headlinelabel") Then WPDiscLabel = CType(thisTabPage.Controls.Item("headlinelabel"), Label)
            If thisTabPage.Controls.ContainsKey("evacsettingslabel") Then WPInfoLabel = CType(thisTabPage.Controls.Item("evacsettingslabel"), Label)
            If thisTabPage.Controls.ContainsKey("bottombuttonrefresh") Then thisTabPage.Controls.Item("bottombuttonrefresh").AccessibleDefaultActionDescription = Trim(Str(SelectedCounty))
        End If


        'set up the chart
        If windProbsDir.Trim.Length = 0 Then
            ' The directory is filled in from the newest issue in "latest" (the names sort by
            ' issue time). The path is that file's name minus its last four characters. With no
            ' file, windProbsDir stays empty.
            Dim windProbsFiles() As String = System.IO.Directory.GetFiles(Folders.WindProbabilitiesDirectory + "\latest")
            Array.Sort(windProbsFiles)
            ' Replace swaps one character for one, so the length taken from the unreplaced name
            ' still gives a valid Substring end.
            If windProbsFiles.Length > 0 Then windProbsDir = windProbsFiles.Last.Replace("/", "\").Substring(0, windProbsFiles.Last.Length - 4)
        End If

        myGraph = New Chart
        myGraph.Series.Clear()
        myGraph.ChartAreas.Add(New ChartArea("WP"))
        myGraph.Top = 85
        myGraph.Left = 10
        myGraph.Width = 652
        ' The height comes from the tab page even when the chart goes on the floating form. For
        ' example, a page 600 high at Top 25 gives 600 - 25 - 100 = 475. Top 85 leaves room for
        ' the labels above the chart.
        myGraph.Height = thisTabPage.Height - thisTabPage.Top - 100
        myGraph.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom
        myGraph.Name = "reportchart"
        ' A refresh replaces the chart shown before.
        If myChartParent.Controls.ContainsKey("reportchart") Then myChartParent.Controls("reportchart").Dispose()
        myChartParent.Controls.Add(myGraph)
        ComputeWindProbabilitesSingleLocationGraph(SelectedCounty, myGraph)

        Dim myDir As String = windProbsDir
        ' Archived runs read their issue time from windProbsDirArchive instead of the latest
        ' directory.
        If archiveWindProbs Then myDir = windProbsDirArchive
        WPDiscLabel.Text = "Tropical Cyclone Wind Speed Probabilities"
        WPDiscLabel.Text &= CRLF(1) & "for the 120 hours (5 days) from "
        ' The start of the range is the file's issue time converted to local time, shown as
        ' FormatDate, then the weekday name, then the short date.
        WPDiscLabel.Text &= FormatDate(WindProbsFileDate(myDir).ToLocalTime) & DayOfTheWeek(WindProbsFileDate(myDir).ToLocalTime.DayOfWeek) & " " & WindProbsFileDate(myDir).ToLocalTime.ToShortDateString
        WPDiscLabel.Text &= " to "
        ' The end is the start plus 5 days, which is the 120 hours named in the heading.
        myEndDate = WindProbsFileDate(myDir).ToLocalTime.AddDays(5)
        WPDiscLabel.Text &= FormatDate(myEndDate) & DayOfTheWeek(myEndDate.DayOfWeek) & " " & myEndDate.ToLocalTime.ToShortDateString


        WPTitleLabel.Text = "Percent Probabilities Graph for " & RTrim(EdgeCoordsArray(SelectedCounty).CountyName) & ", " & State(EdgeCoordsArray(SelectedCounty).StateNumber).Abbrev

        ' The tab page is left as it is when the report is floating.
        If myFloatingForm = 0 Then thisTabPage.ToolTipText = WPTitleLabel.Text
        ' Drops "Report " from the text of the tab page's second control, so "Report X" becomes
        ' "X".
        If myFloatingForm = 0 Then thisTabPage.Controls(1).Text = thisTabPage.Controls(1).Text.Replace("Report ", String.Empty)
        myGraph.Titles.Add(New Title(WPTitleLabel.Text))
        If myFloatingForm = 0 Then thisTabPage.Tag = "graph"
        ' This replaces the tooltip set above with the headline and the title together.
        If myFloatingForm = 0 Then thisTabPage.ToolTipText = WPDiscLabel.Text & CRLF(1) & WPTitleLabel.Text

        tellEm.Dispose()
    End Sub

    ''' <summary>
    ''' Lays out an eight-column timing grid, computes the county effects, and loads them into the
    ''' grid. It then copies the headline and the item-count title into the labels, and into the
    ''' tooltip when the report is docked.
    ''' </summary>
    Private Sub ReportWindTimingAllAffectedList(ByVal thisTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv)

        Dim ReportsListGrid As New DataGridView
        Dim ReportTitleLabel As New Label
        Dim ReportHeadlineLabel As New Label
        Dim gWidth As Short

        If CurrentReportLocation = ReportLocation.Floating Then
            For Each ctl As Control In FloatingReportForm.Controls
                ' The loop stops as soon as it reaches the grid. Labels that come after the grid
                ' in the control collection are not picked up, and the unattached labels receive
                ' the text instead.
                If ctl.Name = "reportlist" Then ReportsListGrid = CType(ctl, DataGridView) : Exit For
                If ctl.Name = "typeofreportlabel" Then ReportTitleLabel = CType(ctl, Label)
                If ctl.Name = "headlinelabel" Then ReportHeadlineLabel = CType(ctl, Label)
            Next
        Else
            For Each ctl As Control In thisTabPage.Controls
                If ctl.Name = "reportlist" Then ReportsListGrid = CType(ctl, DataGridView) : Exit For
                If ctl.Name = "typeofreportlabel" Then ReportTitleLabel = CType(ctl, Label)
                If ctl.Name = "headlinelabel" Then ReportHeadlineLabel = CType(ctl, Label)
            Next
        End If

        ' Fifteen pixels are held back from the grid width before the percentage column widths are
        ' worked out.
        gWidth = ReportsListGrid.Width - 15

        With ReportsListGrid
            .ColumnCount = 8
            ' LoadEffectsIntoGrid writes its first county into row 0 and adds rows only after
            ' that. Setting RowCount to 1 here supplies that first row and drops the rows from any
            ' earlier fill.
            .RowCount = 1
            With .ColumnHeadersDefaultCellStyle()
                .BackColor = Color.White
                .ForeColor = Color.Navy
                .Font = New Font(ReportsListGrid.Font, FontStyle.Regular)
            End With
            With ReportsListGrid
                .AllowUserToResizeColumns = True
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False
                .Columns(0).Name = "Location"
                ' For example, a grid 815 wide gives gWidth 800. That makes Location 112, each
                ' threshold column 80, and each END column 104, for 83% in total.
                .Columns(0).Width = CInt(gWidth * 0.14)
                .Columns(1).Name = "34kt(39mph)"
                .Columns(1).Width = CInt(gWidth * 0.1)
                .Columns(2).Name = "50kt(58mph)"
                .Columns(2).Width = CInt(gWidth * 0.1)
                .Columns(3).Name = "64kt(74mph)"
                .Columns(3).Width = CInt(gWidth * 0.1)
                .Columns(4).Name = "64ktEND(dur)"
                .Columns(4).Width = CInt(gWidth * 0.13)
                .Columns(5).Name = "50ktEND(dur)"
                .Columns(5).Width = CInt(gWidth * 0.13)
                .Columns(6).Name = "34ktEND(dur)"
                .Columns(7).Name = "Peak Wind"
                .Columns(6).Width = CInt(gWidth * 0.13)
                ' The peak-wind column sizes itself to its content instead of taking a fixed share
                ' of the width.
                .Columns(7).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                .AutoResizeColumn(7)
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End With
        End With

        ' ComputeEffects must run first, because the loader reads the begin, end and peak fields
        ' of EdgeCoordsArray.
        ComputeEffects()
        LoadEffectsIntoGrid(ReportsListGrid)

        ' The title is read after the load because LoadEffectsIntoGrid sets ActiveReportTitle
        ' along with the item count.
        ReportHeadlineLabel.Text = GetReportHeadlineLabel()
        ReportTitleLabel.Text = ActiveReportTitle

        If CurrentReportLocation <> ReportLocation.Floating Then thisTabPage.ToolTipText = ReportHeadlineLabel.Text & CRLF(1) & ReportTitleLabel.Text


    End Sub

    ''' <summary>
    ''' Fills one row per included county with its name, its nearest distance in nautical and
    ''' statute miles, the time of closest approach, and two direction parts. It then sets the
    ''' counted title and sorts by AnalysisSortType.
    ''' </summary>
    Private Sub LoadClosestApchIntoGrid(ByVal ThisGrid As DataGridView)
        Dim msg As String = ""

        Dim ctr, col, NumHours, ItemCnt, tmpval As Short
        Dim TmpClosestHr, TmpYear As Short
        Dim ClosestMonth, ClosestDay, ClosestHr As Short
        Dim xInt As Integer
        Dim myCol As DataGridViewColumn
        Dim myDir As System.ComponentModel.ListSortDirection

        'set the max number of hours to use based on whether there is or is not
        'a 5 day fcst
        If Not Has5DayFcst Then NumHours = 72 Else NumHours = 120

        Try
            'for closet approach display
            ItemCnt = -1
            ' ItemCnt is the index of the current row. The first kept county goes into row 0,
            ' which already exists, and each later county adds a row.
            For ctr = 0 To CShort(NumCountiesWithWindsComputed - 1)
                If ClosestApchLocalAreas AndAlso Not EdgeCoordsArray(ctr).DefaultCounty Then Continue For
                ' Entries whose last three FIPS digits are 500 or more are left out. For example,
                ' a code ending in 503 is skipped and one ending in 087 is kept.
                If Val(Microsoft.VisualBasic.Right(EdgeCoordsArray(ctr).CountyFIPS, 3)) >= 500 Then Continue For
                'Because of the 0 based start
                ItemCnt += 1
                Dim aRow As DataGridViewRowCollection
                If (ItemCnt > 0) Then
                    aRow = ThisGrid.Rows
                    aRow.Add("")
                End If
                col = 0
                msg = State(EdgeCoordsArray(ctr).StateNumber).Abbrev
                msg &= " " & EdgeCoordsArray(ctr).CountyName
                PutOnGrid(ThisGrid, 0, ItemCnt, col, msg) 'State Code & County
                col = 1
                ' Str puts a space before positive numbers, and Right keeps four characters. So 85
                ' gives "  85" and 1234 gives "1234".
                msg = Microsoft.VisualBasic.Right("    " & Str(EdgeCoordsArray(ctr).MinDistance), 4)
                If EdgeCoordsArray(ctr).MinDistance <= 10 Then msg = "  10 or less "
                PutOnGrid(ThisGrid, 0, ItemCnt, col, msg) 'Nearest (nm)
                col = 2
                ' Nautical miles are converted to statute miles: 100 nm becomes 115.08 and rounds
                ' to 115.
                xInt = CInt(Math.Round(EdgeCoordsArray(ctr).MinDistance * 1.1508F))
                msg = Microsoft.VisualBasic.Right("    " & xInt.ToString, 4)
                If EdgeCoordsArray(ctr).MinDistance <= 10 Then msg = "  10 or less "
                PutOnGrid(ThisGrid, 0, ItemCnt, col, msg)
                col = 3
                TmpClosestHr = EdgeCoordsArray(ctr).ClosestHr
                'the final closest hr can be -1 if the 5 day fcst is present, but there is no county yet for the fcsthour
                'and the closest hour can be limitedhr + 1 if the limitedhr is returned which can happen if there is data for
                'the closesthour or if there is data for some later hour outside this accessible wind swath for the county
                If TmpClosestHr >= 0 And TmpClosestHr < NumHours + 1 Then
                    ClosestMonth = DatePart(DateInterval.Month, FcstHourDateTime(TmpClosestHr))
                    ClosestDay = DatePart(DateInterval.Day, FcstHourDateTime(TmpClosestHr))
                    TmpYear = DatePart(DateInterval.Year, FcstHourDateTime(TmpClosestHr))
                    ClosestHr = DatePart(DateInterval.Hour, FcstHourDateTime(TmpClosestHr))
                    msg = "   " & Microsoft.VisualBasic.Right("00" & LTrim(Str(ClosestMonth)), 2) & "/" & Microsoft.VisualBasic.Right("00" & LTrim(Str(ClosestDay)), 2)
                    msg &= "/" & LTrim(Str(TmpYear))
                    msg = RTrim(msg) & "   " & Microsoft.VisualBasic.Right("00" & LTrim(Str(ClosestHr)), 2) & Microsoft.VisualBasic.Left(FcstHourSuffix(1), 1)
                    PutOnGrid(ThisGrid, 0, ItemCnt, col, msg)
                End If
                If TmpClosestHr = NumHours + 1 Then
                    ' With no 5-day forecast, an hour of 73 shows as ">72 hrs ".
                    msg = ">" & LTrim(Str(NumHours)) & " hrs "
                    PutOnGrid(ThisGrid, 0, ItemCnt, col, msg)
                End If
                col = 4
                ' The first three characters of ClosestDirection fill column 4 and the last three
                ' fill column 5. Within 10 nm, both columns read "In County".
                msg = "   " & Microsoft.VisualBasic.Left(EdgeCoordsArray(ctr).ClosestDirection, 3) & " deg."
                If EdgeCoordsArray(ctr).MinDistance <= 10 Then msg = "  In County"
                PutOnGrid(ThisGrid, 0, ItemCnt, col, msg)
                col = 5
                msg = "   " & Microsoft.VisualBasic.Right(EdgeCoordsArray(ctr).ClosestDirection, 3)
                If EdgeCoordsArray(ctr).MinDistance <= 10 Then msg = "  In County"
                PutOnGrid(ThisGrid, 0, ItemCnt, col, msg)
            Next ctr

            ' When no county was kept, row 0 shows a two-cell notice instead.
            If ItemCnt = -1 Then
                col = 0
                ItemCnt = 0
                msg = "No Locals "
                PutOnGrid(ThisGrid, 0, ItemCnt, col, msg)
                col = 1
                msg = " Set Up"
                PutOnGrid(ThisGrid, 0, ItemCnt, col, msg)
                ' ItemCnt is set back to -1 so the title counts 0 items rather than the notice
                ' row.
                ItemCnt = -1
            End If

        Catch ex As Exception
            ' Any error is shown as an alert. The title and the sort still run on whatever rows
            ' were filled.
            TimedAlert("There was an error generated in LoadClosestApchIntoGrid: " & ex.Message)
        End Try

        ' Str adds a leading space, so 5 items reads as "( 5 Items)".
        ActiveReportTitle = CurrentReportName & " (" & Str(ItemCnt + 1) & " Items)"

        myCol = New DataGridViewColumn
        ' An unset sort type is stored as 1, so the default carries over to later reports.
        If AnalysisSortType = 0 Then AnalysisSortType = 1
        Select Case AnalysisSortType
            Case 1
                myCol = ThisGrid.Columns(3)
                myDir = System.ComponentModel.ListSortDirection.Ascending
            Case 2
                myCol = ThisGrid.Columns(1)
                myDir = System.ComponentModel.ListSortDirection.Descending
            Case 3
                myCol = ThisGrid.Columns(0)
                myDir = System.ComponentModel.ListSortDirection.Ascending
        End Select
        ' Any sort type other than 1, 2 or 3 leaves myCol as the new unattached column, whose
        ' Index is -1, so the grid is not sorted.
        If myCol.Index > -1 Then ThisGrid.Sort(New GridSortComparer(myCol, myDir))
    End Sub

    ''' <summary>
    ''' Writes one row per county reached by 34 kt winds, showing when each threshold begins and
    ''' ends and the peak wind. It also records GridItems and CountiesWith34Kt, sets the title and
    ''' sorts the grid.
    ''' </summary>
    Private Sub LoadEffectsIntoGrid(ByVal ThisGrid As DataGridView)
        Dim ctr, col, spdidx As Short
        Dim tmpval As Short
        Dim ClosestMonth, ClosestDay, ClosestHr As Short
        Dim cl As Integer
        Dim msg As String = ""
        Dim myCol As DataGridViewColumn
        Dim myDir As System.ComponentModel.ListSortDirection

        Try
            'loop to compute the the items for the grid
            cl = -1
            For ctr = 0 To CShort(NumCountiesWithWindsComputed - 1)
                'If no swath reaches this county, skip it

                If EdgeCoordsArray(ctr).BeginHour34Kt = 73 Then Continue For

                If WindTimingLocalAreas AndAlso Not EdgeCoordsArray(ctr).DefaultCounty Then Continue For

                'Counties only?
                If Val(Microsoft.VisualBasic.Right(EdgeCoordsArray(ctr).CountyFIPS, 3)) >= 500 Then Continue For

                ' cl is the row index, filled in the same way as ItemCnt in
                ' LoadClosestApchIntoGrid, with row 0 already present.
                cl += 1
                Dim aRow As DataGridViewRowCollection

                If cl > 0 Then
                    aRow = ThisGrid.Rows
                    aRow.Add("")
                End If

                ' spdidx is the strongest threshold the county reaches, which is passed to
                ' PutOnGrid with every cell of the row.
                If EdgeCoordsArray(ctr).BeginHour64Kt < 73 Then
                    spdidx = 64
                ElseIf EdgeCoordsArray(ctr).BeginHour50Kt < 73 Then
                    spdidx = 50
                ElseIf EdgeCoordsArray(ctr).BeginHour34Kt < 73 Then
                    spdidx = 34
                End If


                col = 0
                msg = State(EdgeCoordsArray(ctr).StateNumber).Abbrev
                msg &= " " & EdgeCoordsArray(ctr).CountyName
                PutOnGrid(ThisGrid, spdidx, cl, col, msg) 'State Code & County
                ' Columns 1 to 3 hold the begin hours for 34, 50 and 64 kt. Columns 4 to 6 hold
                ' the end hours in the reverse order, 64, 50 and then 34 kt.
                For col = 1 To 6
                    'get the hour
                    Select Case col
                        Case 1
                            tmpval = EdgeCoordsArray(ctr).BeginHour34Kt
                        Case 2
                            tmpval = EdgeCoordsArray(ctr).BeginHour50Kt
                        Case 3
                            tmpval = EdgeCoordsArray(ctr).BeginHour64Kt
                        Case 4
                            tmpval = EdgeCoordsArray(ctr).EndHour64Kt
                        Case 5
                            tmpval = EdgeCoordsArray(ctr).EndHour50Kt
                        Case 6
                            tmpval = EdgeCoordsArray(ctr).EndHour34Kt
                    End Select
                    'convert negative or not reached by current forecast
                    If tmpval < 0 Then tmpval = 0
                    ' An hour of 73 leaves a begin column blank. An end column shows "Continue"
                    ' when that threshold did begin, which means the winds last past the forecast.
                    If tmpval = 73 Then
                        If col <= 3 Then
                            msg = "  "
                        Else
                            Select Case col
                                Case 4
                                    If EdgeCoordsArray(ctr).BeginHour64Kt < 73 Then
                                        msg = "  Continue"
                                    Else
                                        msg = " "
                                    End If
                                Case 5
                                    If EdgeCoordsArray(ctr).BeginHour50Kt < 73 Then
                                        msg = "  Continue"
                                    Else
                                        msg = " "
                                    End If
                                Case 6
                                    If EdgeCoordsArray(ctr).BeginHour34Kt < 73 Then
                                        msg = "  Continue"
                                    Else
                                        msg = " "
                                    End If
                            End Select
                        End If

                        PutOnGrid(ThisGrid, spdidx, cl, col, msg)
                    ElseIf tmpval = 0 Then
                        ' An hour of 0, including a negative hour clamped to 0, means the winds
                        ' are already present at the start.
                        msg = "  Existing"
                        PutOnGrid(ThisGrid, spdidx, cl, col, msg)
                    Else
                        'correct for the 72 hr vs. the 73 limited hr
                        If tmpval < 0 Then tmpval = 0
                        ClosestMonth = DatePart(DateInterval.Month, FcstHourDateTime(tmpval))
                        ClosestDay = DatePart(DateInterval.Day, FcstHourDateTime(tmpval))
                        ClosestHr = DatePart(DateInterval.Hour, FcstHourDateTime(tmpval))
                        msg = Microsoft.VisualBasic.Right("00" & LTrim(Str(ClosestMonth)), 2) & "/" & Microsoft.VisualBasic.Right("00" & LTrim(Str(ClosestDay)), 2)
                        msg = RTrim(msg) & " " & Microsoft.VisualBasic.Right("00" & LTrim(Str(ClosestHr)), 2) & Microsoft.VisualBasic.Left(FcstHourSuffix(1), 1)
                        ' The duration in hours is added in brackets. For example, 64 kt from hour
                        ' 12 to hour 30 adds " [18]", and a duration of 7 shows as "[07]".
                        If col = 4 Then msg = msg & " [" & Microsoft.VisualBasic.Right("00" & LTrim(Str(EdgeCoordsArray(ctr).EndHour64Kt - EdgeCoordsArray(ctr).BeginHour64Kt)), 2) & "]"
                        If col = 5 Then msg = msg & " [" & Microsoft.VisualBasic.Right("00" & LTrim(Str(EdgeCoordsArray(ctr).EndHour50Kt - EdgeCoordsArray(ctr).BeginHour50Kt)), 2) & "]"
                        If col = 6 Then msg = msg & " [" & Microsoft.VisualBasic.Right("00" & LTrim(Str(EdgeCoordsArray(ctr).EndHour34Kt - EdgeCoordsArray(ctr).BeginHour34Kt)), 2) & "]"
                        PutOnGrid(ThisGrid, spdidx, cl, col, msg)
                    End If
                Next col
                'put the max winds
                'Limited Hr is 73 so make sure it is within range 0 - 120
                col = 7
                ' The peak-wind cell shows the speed followed by the month, day and hour of the
                ' peak.
                tmpval = EdgeCoordsArray(ctr).MaxWindHour
                'correct for the 72 hr vs. the 73 limit hour
                If tmpval < 0 Then tmpval = 0
                ClosestMonth = DatePart(DateInterval.Month, FcstHourDateTime(tmpval))
                ClosestDay = DatePart(DateInterval.Day, FcstHourDateTime(tmpval))
                ClosestHr = DatePart(DateInterval.Hour, FcstHourDateTime(tmpval))
                ' Str(85) is " 85". LTrim and the three-space pad with Right 3 turn it into " 85",
                ' and "kt " follows.
                msg = Microsoft.VisualBasic.Right("   " & LTrim(Str(EdgeCoordsArray(ctr).MaxWindSpd)), 3) & "kt "
                msg = msg & Microsoft.VisualBasic.Right("00" & LTrim(Str(ClosestMonth)), 2) & "/"
                msg = msg & Microsoft.VisualBasic.Right("00" & LTrim(Str(ClosestDay)), 2)
                msg = RTrim(msg) & " " & Microsoft.VisualBasic.Right("00" & LTrim(Str(ClosestHr)), 2) & Microsoft.VisualBasic.Left(FcstHourSuffix(1), 1)
                PutOnGrid(ThisGrid, spdidx, cl, col, msg)
            Next ctr
            ' GridItems keeps the last row index and CountiesWith34Kt keeps the row count. If an
            ' error occurs first, both keep their earlier values.
            GridItems = cl
            CountiesWith34Kt = CShort(cl + 1)
        Catch ex As Exception
            TimedAlert("There was an error generated in LoadEffectsIntoGrid: " & ex.Message)
        End Try

        ' The title uses CountiesWith34Kt, so after an error it shows the earlier count.
        ActiveReportTitle = CurrentReportName & " (" & Str(CountiesWith34Kt) & " Items)"

        myCol = New DataGridViewColumn
        If AnalysisSortType = 0 Then AnalysisSortType = 1
        ' Here sort type 1 sorts by the 34 kt begin column, 6 by peak wind descending, and 3 by
        ' location. This mapping differs from the closest-approach grid, and any other value
        ' leaves the grid unsorted.
        Select Case AnalysisSortType
            Case 1
                myCol = ThisGrid.Columns(1)
                myDir = System.ComponentModel.ListSortDirection.Ascending
            Case 6
                myCol = ThisGrid.Columns(7)
                myDir = System.ComponentModel.ListSortDirection.Descending
            Case 3
                myCol = ThisGrid.Columns(0)
                myDir = System.ComponentModel.ListSortDirection.Ascending
        End Select
        ' DataGridView.Sort compares the cell values, which are formatted strings here, so rows
        ' are ordered by text.
        If myCol.Index > -1 Then ThisGrid.Sort(myCol, myDir)
    End Sub


End Module
