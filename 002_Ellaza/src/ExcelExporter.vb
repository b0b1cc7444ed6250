' Exports a DataGridView to an Excel file in two ways: ExportReport builds the workbook with
' GemBox, and Export drives an Excel instance through Office Interop. Both first copy the grid's
' header texts and cell values into a new DataSet table. They then write an optional title and
' heading above a bold header row, add the data rows and auto-fit the columns. Finally they delete
' any file already at Path and save, showing a message box if deleting or saving fails.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop.Excel
Imports GemBox.Spreadsheet

''' <summary>
'''  Class to export text only
''' </summary>
Public Class ExcelExporter
    ''' <summary>
    ''' A Method to export a datagrid to an excel file using GEMBOX component
    ''' </summary>
    ''' <param name="DataGridView1">The datagrid to export (ByRef)</param>
    ''' <param name="Path">The path where we should save the excel file</param>
    ''' <param name="title">The title of the excel file</param>
    ''' <param name="heading">The heading</param>
    Public Shared Function ExportReport(ByRef DataGridView1 As DataGridView, ByVal Path As String, ByVal title As String, ByVal heading As String) As Boolean
        ' GemBox needs the license to be set before the ExcelFile on the next line is created.
        SpreadsheetInfo.SetLicense("YOUR-GEMBOX-LICENSE-KEY")

        Dim reportFile As ExcelFile = New ExcelFile
        Dim ds As New DataSet
        Dim shtRange As String
        Dim boldStyle As CellStyle
        Dim r As DataRow
        Dim ExcelRow As Integer = 0
        ' Adds one empty table, and every later reference uses ds.Tables(0).
        ds.Tables.Add()

        For i = 0 To DataGridView1.ColumnCount - 1
            ' Columns added by name alone are of type String, so every cell ends up as text. A
            ' duplicate header text throws here, outside any Try, and a blank one gets an
            ' automatic name such as Column1.
            ds.Tables(0).Columns.Add(DataGridView1.Columns(i).HeaderText)
        Next
        For j = 0 To DataGridView1.RowCount - 1
            r = ds.Tables(0).NewRow
            For i = 0 To DataGridView1.Columns.Count - 1
                r(i) = DataGridView1.Rows(j).Cells(i).Value
            Next
            ds.Tables(0).Rows.Add(r)
        Next

        ' Forcing a title makes the next check always true, so the title always fills row 0.
        If title.Trim.Length = 0 Then title = "Report"

        reportFile.Worksheets.Add("Report")
        If title.Trim.Length > 0 Then
            reportFile.Worksheets("Report").Cells(ExcelRow, 0).Value = title.Trim
            ExcelRow = ExcelRow + 1
        End If

        If heading.Trim.Length > 0 Then
            reportFile.Worksheets("Report").Cells(ExcelRow, 0).Value = heading.Trim
            ExcelRow = ExcelRow + 1
        End If

        boldStyle = New CellStyle
        boldStyle.Font.Weight = 700
        boldStyle.WrapText = False
        boldStyle.HorizontalAlignment = HorizontalAlignmentStyle.CenterAcross
        ' Rows 0 and 1 are merged across the table's width and given the bold style even when no
        ' heading was written to row 1. A font weight of 700 is bold.
        reportFile.Worksheets("Report").Cells.GetSubrangeAbsolute(0, 0, 0, ds.Tables(0).Columns.Count - 1).Merged = True
        reportFile.Worksheets("Report").Cells.GetSubrangeAbsolute(0, 0, 0, ds.Tables(0).Columns.Count - 1).Style = boldStyle
        reportFile.Worksheets("Report").Cells.GetSubrangeAbsolute(1, 0, 1, ds.Tables(0).Columns.Count - 1).Merged = True
        reportFile.Worksheets("Report").Cells.GetSubrangeAbsolute(1, 0, 1, ds.Tables(0).Columns.Count - 1).Style = boldStyle

        ' This always runs because a title always exists. Example: title plus heading give
        ' ExcelRow 2, which becomes 4, so the table starts at A4 (index 3) and index 2 stays
        ' blank.
        If ExcelRow > 0 Then ExcelRow += 2

        ' R_StartRow rows are frozen below. With 4, indices 0 to 3 (title through headers) stay
        ' fixed, and the lower pane starts at A5, the first data row.
        Dim R_StartRow As Integer = ExcelRow
        reportFile.Worksheets("Report").InsertDataTable(ds.Tables(0), New InsertDataTableOptions("A" + ExcelRow.ToString()) With {.ColumnHeaders = True})

        ' The same style object is modified here for the header row, which is centered and
        ' underlined.
        boldStyle.HorizontalAlignment = HorizontalAlignmentStyle.Center
        boldStyle.Font.UnderlineStyle = UnderlineStyle.Single
        ' ExcelRow - 1 turns the 1-based row of the A-cell address into the zero-based index of
        ' the header row. With ExcelRow 4 that is index 3.
        reportFile.Worksheets("Report").Cells.GetSubrangeAbsolute(ExcelRow - 1, 0, ExcelRow - 1, ds.Tables(0).Columns.Count - 1).Style = boldStyle
        'Freeze Panels
        reportFile.Worksheets("Report").Panes = New WorksheetPanes(PanesState.Frozen, 0, R_StartRow, "A" + (R_StartRow + 1).ToString(), PanePosition.BottomLeft)

        For i = 0 To ds.Tables(0).Columns.Count - 1
            reportFile.Worksheets("Report").Columns(i).AutoFit()
        Next

        Try
            ' Deleting first means that an open copy of the file makes Delete throw, and the Catch
            ' reports it.
            If System.IO.File.Exists(Path) Then
                System.IO.File.Delete(Path)
            End If
            reportFile.Save(Path)
        Catch exSi As Exception
            MsgBox("There was an error saving the exported report.  Please close any open versions of this report, and try again." & CRLF(2) & "Error: " & exSi.Message, MsgBoxStyle.OkOnly, "Error Exporting Report")
        Finally
            reportFile = Nothing
        End Try
    End Function
    ''' <summary>
    ''' A Method to export a datagrid to an excel file using Microsoft Office Interop component
    ''' </summary>
    ''' <param name="DataGridView1">The datagrid to export (ByRef)</param>
    ''' <param name="Path">The path where we should save the excel file</param>
    Public Shared Function Export(ByRef DataGridView1 As DataGridView, ByVal Path As String, ByVal title As String, ByVal heading As String) As Boolean
        Dim XL As Application
        Dim WB As Workbook
        Dim SH As Worksheet
        Dim RNG As Range

        Dim S_Cell As String

        Dim ds As New DataSet
        Dim r As DataRow
        ds.Tables.Add()

        XL = New Application

        ' An empty grid ends the function before anything is written or saved.
        If DataGridView1.Columns.Count = 0 Or DataGridView1.Rows.Count = 0 Then
            Exit Function
        End If

        For i = 0 To DataGridView1.ColumnCount - 1
            ds.Tables(0).Columns.Add(DataGridView1.Columns(i).HeaderText)
        Next


        For j = 0 To DataGridView1.RowCount - 1
            r = ds.Tables(0).NewRow
            For i = 0 To DataGridView1.Columns.Count - 1
                r(i) = DataGridView1.Rows(j).Cells(i).Value
            Next
            ds.Tables(0).Rows.Add(r)
        Next


        WB = XL.Workbooks.Add
        SH = WB.ActiveSheet
        Dim dt As System.Data.DataTable = ds.Tables(0)

        Dim column As DataColumn

        Dim index As Integer = 0
        ' Asci starts one below the code of "a" and rises once per column, so Chr(Asci) is the
        ' last header column's letter. With 3 columns it reaches 99, which is "c".
        Dim Asci As Integer = 96
        ' Interop cells are 1-based. A title and heading take rows 1 and 2, row 3 stays blank, and
        ' the headers go on row 4. With neither, the headers go on row 1.
        Dim myRow As Integer = 1

        If title.Trim.Length > 0 Then
            SH.Cells(myRow, 1) = title
            myRow = myRow + 1
        End If
        If heading.Trim.Length > 0 Then
            SH.Cells(myRow, 1) = heading
            myRow = myRow + 1
        End If
        If myRow > 1 Then myRow = myRow + 1


        ' Bolds and enlarges A1:A2 whatever they hold. With no title or heading, A1 is the first
        ' column header.
        RNG = SH.Range("a1", "a2")
        RNG.Font.Bold = True
        With RNG.Font
            .Size += 2
        End With

        For Each column In dt.Columns
            index = index + 1
            SH.Cells(myRow, index) = column.ColumnName
            Asci = Asci + 1
        Next

        Dim C As String = Chr(Asci)
        S_Cell = C & myRow.ToString
        ' Bolds the header row from column a to the letter computed above.
        RNG = SH.Range("a" & myRow.ToString, S_Cell)
        RNG.Font.Bold = True
        myRow = myRow + 1


        For Each row As DataRow In dt.Rows
            index = 0
            For Each column In dt.Columns
                index = index + 1
                SH.Cells(myRow, index) = row(column.ColumnName)
            Next
            myRow = myRow + 1
        Next

        SH.Columns.AutoFit()

        Try


            If System.IO.File.Exists(Path) Then
                System.IO.File.Delete(Path)
            End If



            ' Only Path and the access mode are given. Type.Missing leaves every other SaveAs
            ' option at Excel's default.
            WB.SaveAs(Path, _
                Type.Missing, _
                Type.Missing, _
                Type.Missing, _
                Type.Missing, _
                Type.Missing, _
                XlSaveAsAccessMode.xlNoChange, _
                Type.Missing, _
                Type.Missing, _
                Type.Missing, _
                Type.Missing, _
                Type.Missing)

            WB.Close()

        Catch exSi As Exception
            MsgBox("There was an error saving the exported report.  Please close any open versions of this report, and try again." & CRLF(2) & "Error: " & exSi.Message, MsgBoxStyle.OkOnly, "Error Exporting Report")

        Finally
            ' Only drops this reference to the Excel Application object.
            XL = Nothing
        End Try
    End Function


End Class
