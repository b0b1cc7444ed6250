' Fills three kinds of report: a river flood outlook list, a forecast rainfall list, and storm
' location and speed statistics shown as a list or a chart. Each one draws either into the
' floating report form or into the given tab page, depending on CurrentReportLocation. Each
' routine first finds its target controls by name and then prepares the grid or picture box. It
' then calls a loader from elsewhere in the module to fill it, and finally writes the headline and
' type labels. The flood and rainfall lists write their caption into the module-wide
' ActiveReportTitle, while both storm reports read that value back after their loader has run. The
' tab page's tooltip and tag are only touched when the report is docked.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Math


Partial Module mod_ReportsGraph
    ''' <summary>
    ''' Shows the river flood outlook as a three-column grid. The grid is rebuilt, IsInFloodPolygon
    ''' is called before LoadFloodIntoGrid fills the rows, and then the caption and item count go to
    ''' the labels.
    ''' </summary>
    Private Sub ReportFloodAffectedList(ByVal thisTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv)
        Dim ReportList As New DataGridView
        Dim TypeLabel As New Label
        Dim HeadlineLabel As New Label

        ' When CurrentReportLocation is Floating, the controls are taken from FloatingReportForm instead
        ' of this tab page.
        If CurrentReportLocation = ReportLocation.Floating Then
            ' Controls are matched by exact lower-case Name. The loop stops as soon as the grid is
            ' found, so a label is picked up only if it comes earlier in the Controls collection.
            ' Otherwise the Label created above, which belongs to no form, receives the text.
            For Each thisControl As Control In FloatingReportForm.Controls
                If thisControl.Name = "reportlist" Then
                    ReportList = thisControl
                    Exit For
                ElseIf thisControl.Name = "typeofreportlabel" Then
                    TypeLabel = thisControl
                ElseIf thisControl.Name = "headlinelabel" Then
                    HeadlineLabel = thisControl
                End If
            Next
        Else
            ' Docked reports look only at the tab page's direct children, not inside nested
            ' containers.
            For Each thisControl As Control In thisTabPage.Controls
                If thisControl.Name = "reportlist" Then
                    ReportList = thisControl
                    Exit For
                ElseIf thisControl.Name = "typeofreportlabel" Then
                    TypeLabel = thisControl
                ElseIf thisControl.Name = "headlinelabel" Then
                    HeadlineLabel = thisControl
                End If
            Next
        End If

        Dim FcstHrsLabel As String = ""
        Dim DayLabel As String = ""
        Dim ValidHours(3) As String
        If QPFIssuedDTG = "" Then GetQPFData()
        If QPFIssuedDTG <> "" Then
            For x As Short = 0 To 3
                Dim Mo As Short = DateAndTime.Month(QPFDTG(x))
                Dim Dy As Short = Microsoft.VisualBasic.DateAndTime.Day(QPFDTG(x))
                Dim Hr As Short = Microsoft.VisualBasic.DateAndTime.Hour(QPFDTG(x))
                Dim Yr As Short = Microsoft.VisualBasic.DateAndTime.Year(QPFDTG(x))
                If x = 0 Then
                    FcstHrsLabel = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Str(Yr), 4)
                    DayLabel = ""
                Else
                    DayLabel = "Day" & Microsoft.VisualBasic.Str(x)
                    FcstHrsLabel = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Str(Yr), 2)
                End If
                ValidHours(x) = DayLabel & "  " & Right("00" & LTrim(Microsoft.VisualBasic.Str(Mo)), 2) & "/" & Right("00" & LTrim(Microsoft.VisualBasic.Str(Dy)), 2) & "/" & FcstHrsLabel
                ValidHours(x) = RTrim(ValidHours(x)) & "  " & Right("00" & LTrim(Microsoft.VisualBasic.Str(Hr)), 2) & Left(FcstHourSuffix(1), 1)
            Next
        Else
            For x As Short = 0 To 3
                ValidHours(x) = QPFVT(x)
            Next
        End If
        With ReportList
            ' Rows from an earlier render are dropped before the column layout is rebuilt.
            .Rows.Clear()

            ' With a 415-pixel grid, tblWidth is 400 and the three columns below get 108, 156 and
            ' 136 pixels.
            Dim tblWidth As Short = .Width - 15

            .ColumnCount = 3
            ' This gives the grid one blank row up front; the item count at the end treats row 0
            ' being blank as meaning nothing was loaded.
            .RowCount = 1

            .ColumnHeadersDefaultCellStyle.BackColor = Color.Navy
            .ColumnHeadersDefaultCellStyle.ForeColor = Color.White
            .ColumnHeadersDefaultCellStyle.Font = New Font(.Font, FontStyle.Regular)

            With ReportList
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False

                .Columns(0).Name = "Location"
                .Columns(0).Width = tblWidth * 0.27
                .Columns(1).Name = "Type of Flood Threat"
                .Columns(1).Width = tblWidth * 0.39
                .Columns(2).Name = "Time Frame of Threat"
                .Columns(2).Width = tblWidth * 0.34
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End With
            IsInFloodPolygon()

            LoadFloodIntoGrid(ReportList)

            ' This is set after loading so the columns size to the loaded cells and headers; from
            ' here on the fixed widths above no longer hold.
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

            Dim ReportCaption As String = "NWS River Flood Outlook (Composite from River Forecast Centers)"
            ' ActiveReportTitle is module-wide; the storm reports copy whatever it holds into
            ' their type label.
            ActiveReportTitle = ReportCaption
            HeadlineLabel.Text = ReportCaption
            ' The grid has no new-row entry (AllowUserToAddRows is off); row 0 stays blank only when
            ' no county is listed. Str adds a leading space, for example "( 4 Items)".
            TypeLabel.Text = "NWS Flood Outlook (" & Str(If(.Rows(0).Cells(0).Value Is Nothing, 0, .RowCount)) & " Items)"

            If CurrentReportLocation <> ReportLocation.Floating Then thisTabPage.ToolTipText = HeadlineLabel.Text & CRLF(1) & TypeLabel.Text
        End With
    End Sub
    ''' <summary>
    ''' Shows forecast rainfall for three days plus a total. GetQPFData is always called here,
    ''' whereas the flood list calls it only when no issue time is cached. The four valid times
    ''' become the issue caption and three column headers, and then IsInQPFPolygon and
    ''' LoadQPFIntoGrid fill the rows.
    ''' </summary>
    Private Sub ReportRainfallAffectedList(ByVal thisTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv)
        Dim ReportList As New DataGridView
        Dim TypeLabel As New Label
        Dim HeadlineLabel As New Label

        ' Uses the same name search as the flood list, including stopping once the grid is found.
        If CurrentReportLocation = ReportLocation.Floating Then
            For Each thisControl As Control In FloatingReportForm.Controls
                If thisControl.Name = "reportlist" Then
                    ReportList = thisControl
                    Exit For
                ElseIf thisControl.Name = "typeofreportlabel" Then
                    TypeLabel = thisControl
                ElseIf thisControl.Name = "headlinelabel" Then
                    HeadlineLabel = thisControl
                End If
            Next
        Else
            For Each thisControl As Control In thisTabPage.Controls
                If thisControl.Name = "reportlist" Then
                    ReportList = thisControl
                    Exit For
                ElseIf thisControl.Name = "typeofreportlabel" Then
                    TypeLabel = thisControl
                ElseIf thisControl.Name = "headlinelabel" Then
                    HeadlineLabel = thisControl
                End If
            Next
        End If

        Dim FcstHrsLabel As String = ""
        Dim DayLabel As String = ""
        Dim ValidHours(3) As String
        GetQPFData()
        ' With an issue time, each QPFDTG entry is formatted as text; without one, the QPFVT
        ' strings are used as they stand.
        If QPFIssuedDTG <> "" Then
            For x As Short = 0 To 3

                Dim Mo As Short = DateAndTime.Month(QPFDTG(x))
                Dim Dy As Short = DateAndTime.Day(QPFDTG(x))
                Dim Hrs As Short = DateAndTime.Hour(QPFDTG(x))
                Dim Yr As Short = Microsoft.VisualBasic.DateAndTime.Year(QPFDTG(x))
                If x = 0 Then
                    ' Str puts a leading space before a positive number, so Right keeps just the
                    ' digits: year 2024 gives "2024" for the issue entry and "24" for days 1 to 3.
                    FcstHrsLabel = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Str(Yr), 4)
                    DayLabel = ""
                Else
                    ' Str(1) is " 1", so the label reads "Day 1".
                    DayLabel = "Day" & Microsoft.VisualBasic.Str(x)
                    FcstHrsLabel = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Str(Yr), 2)
                End If
                ' Month and day are zero-padded to two digits, so March 5 gives "03/05". The issue
                ' entry starts with the two separator spaces because its DayLabel is empty.
                ValidHours(x) = DayLabel & "  " & Right("00" & LTrim(Microsoft.VisualBasic.Str(Mo)), 2) & "/" & Right("00" & LTrim(Microsoft.VisualBasic.Str(Dy)), 2) & "/" & FcstHrsLabel
                ' The hour is padded to two digits and followed by at most one character, the
                ' first of FcstHourSuffix(1).
                ValidHours(x) = RTrim(ValidHours(x)) & "  " & Right("00" & LTrim(Microsoft.VisualBasic.Str(Hrs)), 2) & Left(FcstHourSuffix(1), 1)
            Next
        Else
            For x As Short = 0 To 3
                ValidHours(x) = QPFVT(x)
            Next
        End If
        With ReportList
            .Rows.Clear()
            Dim tblWidth As Short = .Width - 15

            ' Column 0 holds the location, columns 1 to 3 the three forecast days, and column 4
            ' their total.
            .ColumnCount = 5
            .RowCount = 1

            .ColumnHeadersDefaultCellStyle.BackColor = Color.White
            .ColumnHeadersDefaultCellStyle.ForeColor = Color.Navy
            .ColumnHeadersDefaultCellStyle.Font = New Font(.Font, FontStyle.Regular)

            Dim hr As String

            With ReportList
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False
                ' Fill makes the columns share the grid's width, so no explicit widths are set
                ' here, unlike in the flood list.
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                .Columns(0).Name = "Location"

                ' The last two characters are read as a 24-hour value and turned into 12-hour
                ' text: 0 becomes "12 AM", 1 to 11 stay AM, 12 is "12 PM", and anything above 12
                ' loses 12 and gets PM. Each entry must be at least two characters long, and at
                ' least seven when those characters are numeric, or Substring throws.
                If IsNumeric(ValidHours(1).Substring(ValidHours(1).Length - 2, 2)) Then
                    Select Case CInt(ValidHours(1).Substring(ValidHours(1).Length - 2, 2))
                        Case 0
                            hr = "12 AM "
                        Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11
                            hr = CInt(ValidHours(1).Substring(ValidHours(1).Length - 2, 2)).ToString & " AM "
                        Case 12
                            hr = "12 PM "
                        Case Else
                            hr = (CInt(ValidHours(1).Substring(ValidHours(1).Length - 2, 2)) - 12).ToString & " PM "
                    End Select
                    ' For a value like "Day 1  03/05/24  18" this takes the first five characters
                    ' "Day 1", then "6 PM ", then the text from index 5 up to the last two
                    ' characters, trimmed to "03/05/24". The result is "Day 1 - 6 PM 03/05/24".
                    hr = ValidHours(1).Substring(0, 5) & " - " & hr & ValidHours(1).Substring(5, ValidHours(1).Length - 7).Trim
                Else
                    ' An entry that does not end in digits is shown as it stands, trimmed.
                    hr = ValidHours(1).Trim
                End If
                .Columns(1).Name = hr
                ' Applies the same conversion to the day 2 header.
                If IsNumeric(ValidHours(2).Substring(ValidHours(2).Length - 2, 2)) Then
                    Select Case CInt(ValidHours(2).Substring(ValidHours(2).Length - 2, 2))
                        Case 0
                            hr = "12 AM "
                        Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11
                            hr = CInt(ValidHours(2).Substring(ValidHours(2).Length - 2, 2)).ToString & " AM "
                        Case 12
                            hr = "12 PM "
                        Case Else
                            hr = (CInt(ValidHours(2).Substring(ValidHours(2).Length - 2, 2)) - 12).ToString & " PM "
                    End Select
                    hr = ValidHours(2).Substring(0, 5) & " - " & hr & ValidHours(2).Substring(5, ValidHours(2).Length - 7).Trim
                Else
                    hr = ValidHours(2).Trim
                End If
                .Columns(2).Name = hr
                ' Applies the same conversion to the day 3 header.
                If IsNumeric(ValidHours(3).Substring(ValidHours(3).Length - 2, 2)) Then
                    Select Case CInt(ValidHours(3).Substring(ValidHours(3).Length - 2, 2))
                        Case 0
                            hr = "12 AM "
                        Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11
                            hr = CInt(ValidHours(3).Substring(ValidHours(3).Length - 2, 2)).ToString & " AM "
                        Case 12
                            hr = "12 PM "
                        Case Else
                            hr = (CInt(ValidHours(3).Substring(ValidHours(3).Length - 2, 2)) - 12).ToString & " PM "
                    End Select
                    hr = ValidHours(3).Substring(0, 5) & " - " & hr & ValidHours(3).Substring(5, ValidHours(3).Length - 7).Trim
                Else
                    hr = ValidHours(3).Trim
                End If
                .Columns(3).Name = hr
                .Columns(4).Name = "Total Days 1-3"


                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End With
            IsInQPFPolygon()

            LoadQPFIntoGrid(ReportList)

            .AutoResizeColumns()

            ' The issue time uses the same 12-hour conversion, but the hour text comes first,
            ' followed by the entry without its last two characters. For example, "  03/05/2024
            ' 18" becomes "6 PM 03/05/2024".
            If IsNumeric(ValidHours(0).Substring(ValidHours(0).Length - 2, 2)) Then
                Select Case CInt(ValidHours(0).Substring(ValidHours(0).Length - 2, 2))
                    Case 0
                        hr = "12 AM "
                    Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11
                        hr = CInt(ValidHours(0).Substring(ValidHours(0).Length - 2, 2)).ToString & " AM "
                    Case 12
                        hr = "12 PM "
                    Case Else
                        hr = (CInt(ValidHours(0).Substring(ValidHours(0).Length - 2, 2)) - 12).ToString & " PM "
                End Select
                hr = hr & ValidHours(0).Substring(0, ValidHours(0).Length - 2).Trim
            Else
                hr = ValidHours(0).Trim
            End If

            Dim ReportCaption As String
            ' The headline carries the converted issue time, and the full caption is also kept in
            ' ActiveReportTitle.
            ReportCaption = "DALMELIA H.P.C. Rainfall Forecast in inches issued " & hr & CRLF(1)
            ReportCaption = ReportCaption & "for 24 hour periods ending at times shown"
            ActiveReportTitle = ReportCaption

            HeadlineLabel.Text = ReportCaption
            ' The format adds thousands separators, for example 1234 items shows "1,234". The grid
            ' has no new-row entry (AllowUserToAddRows is off); row 0 stays blank only when no county is listed.
            TypeLabel.Text = "Rainfall Report (" & If(.Rows(0).Cells(0).Value Is Nothing, 0, .RowCount).ToString("###,##0") & " Items)"

            ' The tab page is left as it is when the report is floating.
            If CurrentReportLocation <> ReportLocation.Floating Then thisTabPage.ToolTipText = HeadlineLabel.Text & CRLF(1) & TypeLabel.Text
        End With
    End Sub
    ''' <summary>
    ''' Draws the storm location and speed chart into the PictureBox named "reportgraph". No grid is
    ''' set up, and the type label shows ActiveReportTitle as it stands once
    ''' LoadLocationSpeedIntoGraph returns.
    ''' </summary>
    Private Sub ReportStormStatsGraph(ByVal ThisTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv)
        Dim ReportGraph As New PictureBox
        Dim TypeLabel As New Label
        Dim HeadlineLabel As New Label

        If CurrentReportLocation = ReportLocation.Floating Then
            ' Uses the same name search as the lists, but it stops at the picture box instead of a
            ' grid.
            For Each thisControl As Control In FloatingReportForm.Controls
                If thisControl.Name = "reportgraph" Then
                    ReportGraph = thisControl
                    Exit For
                ElseIf thisControl.Name = "typeofreportlabel" Then
                    TypeLabel = thisControl
                ElseIf thisControl.Name = "headlinelabel" Then
                    HeadlineLabel = thisControl
                End If
            Next
        Else
            For Each thisControl As Control In ThisTabPage.Controls
                If thisControl.Name = "reportgraph" Then
                    ReportGraph = thisControl
                    Exit For
                ElseIf thisControl.Name = "typeofreportlabel" Then
                    TypeLabel = thisControl
                ElseIf thisControl.Name = "headlinelabel" Then
                    HeadlineLabel = thisControl
                End If
            Next
        End If

        LoadLocationSpeedIntoGraph(ReportGraph)

        HeadlineLabel.Text = GetReportHeadlineLabel()
        TypeLabel.Text = ActiveReportTitle

        ' The tab page is left as it is when the report is floating.
        If CurrentReportLocation <> ReportLocation.Floating Then ThisTabPage.ToolTipText = HeadlineLabel.Text & CRLF(1) & TypeLabel.Text
        If CurrentReportLocation <> ReportLocation.Floating Then ThisTabPage.Tag = "graph" 'Note it's a graph
    End Sub

    ''' <summary>
    ''' Lists storm positions with implied speed, wind and pressure. The seven columns get fixed
    ''' shares of the width, and ComputeLocationSpeed runs before LoadLocationSpeedIntoGrid. The
    ''' labels are set next, and AutoSizeColumns is applied last.
    ''' </summary>
    Private Sub ReportStormStatsList(ByVal thisTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv)
        Dim ReportList As New DataGridView
        Dim TypeLabel As New Label
        Dim HeadlineLabel As New Label

        If CurrentReportLocation = ReportLocation.Floating Then
            For Each thisControl As Control In FloatingReportForm.Controls
                If thisControl.Name = "reportlist" Then
                    ReportList = thisControl
                    Exit For
                ElseIf thisControl.Name = "typeofreportlabel" Then
                    TypeLabel = thisControl
                ElseIf thisControl.Name = "headlinelabel" Then
                    HeadlineLabel = thisControl
                End If
            Next
        Else
            For Each thisControl As Control In thisTabPage.Controls
                If thisControl.Name = "reportlist" Then
                    ReportList = thisControl
                    Exit For
                ElseIf thisControl.Name = "typeofreportlabel" Then
                    TypeLabel = thisControl
                ElseIf thisControl.Name = "headlinelabel" Then
                    HeadlineLabel = thisControl
                End If
            Next
        End If
        ' This is taken before any setup. With a 515-pixel grid it is 500, so Date/Time gets 82
        ' pixels and Lat 44, because 43.5 rounds to the even value.
        Dim tblWidth As Short = ReportList.Width - 15
        With ReportList
            .ColumnCount = 7
            .RowCount = 1
            ' This is the only report here that turns off the new-row entry itself; the flood and
            ' rainfall item counts assume it is already off.
            .AllowUserToAddRows = False

            .ColumnHeadersDefaultCellStyle.BackColor = Color.White
            .ColumnHeadersDefaultCellStyle.ForeColor = Color.Navy
            .ColumnHeadersDefaultCellStyle.Font = New Font(.Font, FontStyle.Regular)

            With ReportList
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False

                .Columns(0).Name = "Date/Time"
                .Columns(0).Width = tblWidth * 0.164
                .Columns(1).Name = "Data From"
                .Columns(1).Width = tblWidth * 0.16
                ' Data From cannot be sorted by clicking its header; the other columns keep the
                ' default sort mode.
                .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(2).Name = "Lat"
                .Columns(2).Width = tblWidth * 0.087
                .Columns(3).Name = "Lon"
                .Columns(3).Width = tblWidth * 0.11
                .Columns(4).Name = "Implied Speed"
                .Columns(4).Width = tblWidth * 0.182
                .Columns(5).Name = "Maximum Wind"
                .Columns(5).Width = tblWidth * 0.173
                .Columns(6).Name = "Pressure"
                .Columns(6).Width = tblWidth * 0.13
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End With
            'FORCE RECOMPUTE
            ComputeLocationSpeed()

            LoadLocationSpeedIntoGrid(ReportList)

            HeadlineLabel.Text = GetReportHeadlineLabel()

            ' This reads ActiveReportTitle after the load, so it shows whatever value is there
            ' once the grid is filled.
            TypeLabel.Text = ActiveReportTitle

            If CurrentReportLocation <> ReportLocation.Floating Then thisTabPage.ToolTipText = HeadlineLabel.Text & CRLF(1) & TypeLabel.Text
            ' Column sizing runs last, once the rows and labels are in place.
            AutoSizeColumns(ReportList, Nothing)
        End With

    End Sub

End Module
