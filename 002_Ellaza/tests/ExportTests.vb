Imports System.Windows.Forms
Imports Ellaza

''' <summary>Export of a report grid to Excel (job 33).</summary>
<Collection("Program")>
Public Class ExportTests
    Implements IDisposable
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit makes a new instance of this class for each test and disposes it afterwards, so
        ' Tidy runs after every test here.
        Tidy(_host)
    End Sub

    <Fact>
    Public Sub ReportGridIsExportedToAnXlsxWithItsCells()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        RunReport(f, "Storm Statistics")
        Dim xlsx As String = Path.Combine(_host.DataRoot, "stats.xlsx")
        ' The licence is switched on only around the export and switched off in Finally, so a
        ' later test, such as the refusal test, still starts unlicensed.
        GemBox.Spreadsheet.SpreadsheetInfo.Licensed = True
        Try
            SaveAs(xlsx)
            f.popExportToExcel.PerformClick()
        Finally
            GemBox.Spreadsheet.SpreadsheetInfo.Licensed = False
        End Try
        ' An .xlsx file is a zip archive, and unzip -p prints its members' XML together, so cell
        ' text can be searched directly.
        Dim text As String = ToolOutput("unzip", "-p """ & xlsx & """")
        For Each cell As String In {"Storm Statistics", "Date/Time", "Data From", "Advisory # 1", "25.4 N", " 0 hr fcst"}
            ' Wrapping each value in > and < matches the whole text of an element, so " 0 hr fcst"
            ' must keep its leading space.
            Assert.Contains(">" & cell & "<", text)
        Next
    End Sub

    <Fact>
    Public Sub ExportWithoutALicenceIsRefused()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim tab As Control = RunReport(f, "Storm Statistics")
        Dim xlsx As String = Path.Combine(_host.DataRoot, "refused.xlsx")
        ' Clearing first means the assertion below can only see a message raised by this export.
        _host.Messages.Clear()
        ExcelExporter.ExportReport(Grid(tab), xlsx, "Storm Statistics", "")
        ' Pumping handles the pending window messages, so the error message is recorded before the
        ' checks.
        _host.Pump()
        Assert.False(File.Exists(xlsx))
        Assert.Contains(_host.Messages, Function(m) m.StartsWith("There was an error saving the exported report."))
    End Sub

    <Fact>
    Public Sub ExportWithoutAHeadingKeepsTheTitleAboveTheTable()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim tab As Control = RunReport(f, "Storm Statistics")
        Dim xlsx As String = Path.Combine(_host.DataRoot, "titled.xlsx")
        GemBox.Spreadsheet.SpreadsheetInfo.Licensed = True
        Try
            ExcelExporter.ExportReport(Grid(tab), xlsx, "Storm Statistics", "")
        Finally
            GemBox.Spreadsheet.SpreadsheetInfo.Licensed = False
        End Try
        ' ClosedXML reads the saved file back without going through the exporter.
        Using book As New ClosedXML.Excel.XLWorkbook(xlsx)
            Assert.Equal("Storm Statistics", book.Worksheet(1).Cell("A1").GetString())
        End Using
    End Sub
End Class
