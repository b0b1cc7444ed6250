Imports System.Windows.Forms
Imports Ellaza.A_PublicSubs
<Collection("Program")>
Public Class ProbeA
    Private ReadOnly _host As ProgramHost
    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub
    <Fact>
    Public Sub Probe()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim source As String = Path.Combine(_host.DataRoot, "IMPORTED_2026.stm")
        File.Copy(Path.Combine(_host.RepoRoot, "stubs/datahost/site/STMFiles/Atlantic/TALON_2026.stm"), source, True)
        Dim s As String = ""
        Dim n0 = _host.Messages.Count
        Using TestsA.WhenShown(Of Form)(Sub(d)
             If d Is f Then Return
             s &= "FORM " & d.GetType().FullName & " " & d.Text & vbLf
           End Sub)
        Using TestsA.AnswerFileDialog(source)
            TestsA.Choose(f.ActiveSettingsTreeView, "Import Plot (.stm)...")
        End Using
        End Using
        s &= String.Join(vbLf, _host.Messages.Skip(n0)) & vbLf & String.Join(vbLf, Directory.GetFiles(_host.AppData, "*.stm", SearchOption.AllDirectories))
        File.WriteAllText("/tmp/testsA/probe.txt", s)
    End Sub
End Class
