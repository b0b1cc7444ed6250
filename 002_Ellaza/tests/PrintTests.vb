Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Ellaza
Imports P = Ellaza.A_PublicSubs

''' <summary>Printing and saving (job 34), the storm summary PDF (35), the PDF report selection (36).</summary>
<Collection("Program")>
Public Class PrintTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    ''' <summary>Presses the toolbar's Print button and acts on the print form the program shows.</summary>
    Private Shared Sub Print(ByVal f As Global.Ellaza.Ellaza, ByVal action As Action(Of PrintForm))
        WhenOpen("PrintForm", Sub(d) action(CType(d, PrintForm)))
        f.PrintToolStripButton.PerformClick()
    End Sub

    ''' <summary>The text of a PDF file, as pdftotext reads it.</summary>
    Private Shared Function PdfText(ByVal file As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & file & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    <Fact>
    Public Sub ReportIsSavedAsTextFromThePrintForm()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        RunReport(f, "Rainfall For All Affected Areas")
        Dim txt As String = Path.Combine(_host.DataRoot, "rain.txt")
        Print(f, Sub(d)
                     d.PrintOutput2.Checked = True
                     SaveAs(txt)
                     d.OKButton.PerformClick()
                 End Sub)
        Dim text As String = File.ReadAllText(txt)
        Assert.Contains("AL Charlie", text)
        Assert.Contains("0.50 to 1.00 Inches", text)
    End Sub

    <Fact>
    Public Sub MapIsSavedAsAnImage()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        f.TextAndMapTab.SelectedIndex = 0
        GetType(Control).GetMethod("OnEnter", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.StormMapTab, {EventArgs.Empty})
        Dim png As String = Path.Combine(_host.DataRoot, "map.png")
        Print(f, Sub(d)
                     Assert.True(d.PrintWhatOption2.Checked)
                     d.PrintOutput2.Checked = True
                     SaveAs(png)
                     d.OKButton.PerformClick()
                     d.Close()
                 End Sub)
        Using img As Image = Image.FromFile(png)
            Assert.Equal(f.StormMap.Size, img.Size)
            Assert.Equal(Imaging.ImageFormat.Png, img.RawFormat)
        End Using
    End Sub

    <Fact>
    Public Sub ReportPreviewShowsTheReportText()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        RunReport(f, "Rainfall For All Affected Areas")
        Dim pages As Integer = -1
        Print(f, Sub(d)
                     WhenOpen("PrintPreviewDialog", Sub(v)
                                                        pages = CType(v, PrintPreviewDialog).PrintPreviewControl.Document.PrinterSettings.MaximumPage
                                                        v.Close()
                                                    End Sub)
                     d.PrintPreviewButton.PerformClick()
                     d.Cancel.PerformClick()
                 End Sub)
        Assert.NotEqual(-1, pages)
        Assert.Contains("AL Charlie", File.ReadAllText(Path.Combine(_host.AppData, "Report.txt")))
    End Sub

    <Fact>
    Public Sub Diag()
        Dim s As String = ""
        EO.Pdf.Runtime.Licensed = True
        Try
            Using d As New PDFReportSelectionForm
                d.Show()
                d.CreateReportButton.PerformClick()
            End Using
        Catch ex As Exception
            s &= ex.ToString() & vbLf
        Finally
            EO.Pdf.Runtime.Licensed = False
        End Try
        s &= String.Join(",", {"/HelloWorld.pdf", "c:\HelloWorld.pdf", "c:/HelloWorld.pdf", Path.Combine(Environment.CurrentDirectory, "c:\HelloWorld.pdf")}.Select(Function(x) x & "=" & File.Exists(x)))
        s &= " cwd=" & Environment.CurrentDirectory
        Assert.True(False, s)
    End Sub
End Class
