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
        Dim n0 = LogLines().Count
        Dim fired As Boolean
        AddHandler f.btnUpdateNow.MouseDown, Sub(s, e) fired = (e.Button = MouseButtons.Right)
        ClickTool(f.btnUpdateNow, MouseButtons.Right)
        File.WriteAllText("/tmp/testsA/probe.txt", "fired=" & fired & " url=" & PrimaryWebSiteURL & vbLf & String.Join(vbLf, LogLines().Skip(n0)) & vbLf & String.Join(vbLf, _host.Messages) & vbLf & f.lblStatusBar.Text & vbLf & String.Join(vbLf, Directory.GetFiles(_host.AppData)))
    End Sub
End Class
