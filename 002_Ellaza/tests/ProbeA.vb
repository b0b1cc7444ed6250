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
        Dim n0 = TestsA.LogLines().Count
        Dim fired As Boolean
        AddHandler f.btnUpdateNow.MouseDown, Sub(s, e) fired = (e.Button = MouseButtons.Right)
        TestsA.ClickTool(f.btnUpdateNow, MouseButtons.Right)
        File.WriteAllText("/tmp/testsA/probe.txt", "en=" & f.Enabled & f.ToolStrip1.Enabled & f.btnUpdateNow.Enabled & " forms=" & String.Join(",", Application.OpenForms.Cast(Of Form).Select(Function(x) x.GetType().Name & x.Visible & x.Enabled)) & " fired=" & fired & " url=" & PrimaryWebSiteURL & vbLf & String.Join(vbLf, TestsA.LogLines().Skip(n0)) & vbLf & String.Join(vbLf, _host.Messages) & vbLf & f.lblStatusBar.Text & vbLf & String.Join(vbLf, Directory.GetFiles(_host.AppData)))
    End Sub
End Class
