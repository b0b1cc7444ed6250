Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
<Collection("Program")>
Public Class ProbeBTests
    Private ReadOnly _host As ProgramHost
    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub
    <Fact>
    Public Sub Probe()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        File.WriteAllText("/tmp/testsB/probe.txt", "start" & vbLf)
        Dim n As TreeNodeAdv = TestsA.NodeWith(f.ActiveSettingsTreeView.Nodes, "Historical Hurricane Tracks")
        File.AppendAllText("/tmp/testsB/probe.txt", "node " & (n IsNot Nothing) & vbLf)
        Try
            f.ActiveSettingsTreeView.SelectedNode = n
        Catch ex As Exception
            File.AppendAllText("/tmp/testsB/probe.txt", ex.ToString() & vbLf)
        End Try
        File.AppendAllText("/tmp/testsB/probe.txt", "selected " & f.TextAndMapTab.SelectedTab.Text & vbLf)
        Dim w = f.TextAndMapTab.SelectedTab.Controls.OfType(Of WebBrowser)().FirstOrDefault()
        File.AppendAllText("/tmp/testsB/probe.txt", "wb " & (w IsNot Nothing) & vbLf)
        File.AppendAllText("/tmp/testsB/probe.txt", "url " & If(w Is Nothing OrElse w.Url Is Nothing, "-", w.Url.ToString()) & vbLf)
        _host.Pump(500)
        File.AppendAllText("/tmp/testsB/probe.txt", "pumped" & vbLf)
    End Sub
End Class
