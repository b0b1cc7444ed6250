Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports Ellaza
Imports P = Ellaza.A_PublicSubs

''' <summary>Printing and saving (job 34), the storm summary PDF (35), the PDF report selection (36).</summary>
<Collection("Program")>
Public Class Scratch_fix8
    Implements IDisposable
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tidy(_host)
    End Sub

    ''' <summary>Presses the toolbar's Print button and acts on the print form the program shows.</summary>
    Private Shared Sub Print(ByVal f As Global.Ellaza.Ellaza, ByVal action As Action(Of PrintForm))
        WhenOpen("PrintForm", Sub(d) action(CType(d, PrintForm)))
        f.PrintToolStripButton.PerformClick()
        Rethrow()
    End Sub

    ''' <summary>Opens the storm summary from the toolbar, creates its PDF under the name given and closes it; the map,
    ''' which the summary zooms to the storm, is given its extent back.</summary>
    Private Shared Sub CreateSummary(ByVal f As Global.Ellaza.Ellaza, ByVal pdf As String)
        Dim extent As ThinkGeo.MapSuite.Core.RectangleShape = f.StormMap.CurrentExtent
        Try
            WhenOpen("StormSummaryCreatorForm", Sub(d)
                SaveAs(pdf)
                PressNamed(d, "btnCreatePDF")
                PressNamed(d, "btnCancel")
            End Sub)
            f.btnSummaryPDF.PerformClick()
            Rethrow()
        Finally
            f.StormMap.CurrentExtent = extent
            f.StormMap.Refresh()
        End Try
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
        File.WriteAllText("/tmp/fix8_rain.txt", text)
        Assert.Contains("Rainfall Report", text)
        Assert.Contains("FL Bravo 0.00 Inches      0.50 to 1.00 Inc", text)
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
    Public Sub PanelShrinksAndIsRestored()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        f.WindowState = FormWindowState.Normal
        Dim size As Size = f.Size
        File.WriteAllText("/tmp/fix8_panel.txt", size.ToString & " tab " & f.TextAndMapTab.Height & " state " & f.WindowState.ToString)
        f.MinimizePanelButton.PerformClick()
        File.AppendAllText("/tmp/fix8_panel.txt", " after " & f.Size.ToString & " tab " & f.TextAndMapTab.Height)
        Assert.Equal({True, False}, {f.DropDownButton.Enabled, f.MinimizePanelButton.Enabled})
        f.DropDownButton.PerformClick()
        Assert.Equal(size, f.Size)
        Assert.Equal({False, True}, {f.DropDownButton.Enabled, f.MinimizePanelButton.Enabled})
    End Sub
    <Fact>
    Public Sub RainfallTitleCountsTheListedCounties()
        Dim tab As TabPageAdv = RunReport(Talon(_host), "Rainfall For All Affected Areas")
        Assert.Equal("Rainfall Report (2 Items)", tab.Controls("typeofreportlabel").Text)
    End Sub
End Class
