Imports System.Reflection
Imports System.Windows.Forms
Imports Ellaza.A_PublicSubs

<Collection("Program")>
Public Class Scratch_fix6
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    ''' <summary>Opens Setup from the toolbar and, once the form has finished loading (its Idle step fills the
    ''' range-mark box), does what the test asks and closes it.</summary>
    Private Sub InSetup(ByVal f As Global.Ellaza.Ellaza, ByVal work As Action(Of Global.Ellaza.SetupForm))
        Using TestsA.WhenShown(Of Global.Ellaza.SetupForm)(Sub(d)
                                                               If d.txtInterval.Text = "" Then Return
                                                               work(d)
                                                               If d.Visible Then d.Close()
                                                           End Sub)
            f.SetupButton.PerformClick()
        End Using
    End Sub

    ''' <summary>Exports the settings from Setup's Export form to the file, with every group ticked or none.</summary>
    Private Sub ExportSettings(ByVal f As Global.Ellaza.Ellaza, ByVal file As String, ByVal tickAll As Boolean)
        Using TestsA.WhenShown(Of Global.Ellaza.frmExport)(Sub(d)
                                                               If tickAll Then d.btnSelectAll.PerformClick()
                                                               d.btnExport.PerformClick()
                                                           End Sub)
            Using TestsA.AnswerFileDialog(file)
                InSetup(f, Sub(d) d.btnExport.PerformClick())
            End Using
        End Using
    End Sub
    <Fact>
    Public Sub ExportLeavesOutUntickedGroupsAndStillImports()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim xml As String = Path.Combine(_host.DataRoot, "no-groups.xml")
        ExportSettings(f, xml, False)
        Assert.DoesNotContain("<TimeLines>", File.ReadAllText(xml))
        Assert.Contains("<UseAutoStatusCheck>false</UseAutoStatusCheck>", File.ReadAllText(xml))
        Using TestsA.AnswerFileDialog(xml)
            InSetup(f, Sub(d) d.btnImport.PerformClick())
        End Using
        Assert.Contains(_host.Messages, Function(m) m.StartsWith("Settings have been successfully imported"))
    End Sub

    <Fact>
    Public Sub ImportOfAFileThatIsNotSettingsKeepsTheSettings()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim xml As String = Path.Combine(_host.DataRoot, "not-settings.xml")
        File.WriteAllText(xml, "<Links />")
        Dim before As Global.Ellaza.settingsImportExport = CurrentSetupSettings
        Using TestsA.AnswerFileDialog(xml)
            InSetup(f, Sub(d) d.btnImport.PerformClick())
        End Using
        Assert.Same(before, CurrentSetupSettings)
    End Sub

End Class
