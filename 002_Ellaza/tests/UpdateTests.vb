Imports System.Windows.Forms

<Collection("Program")>
Public Class UpdateTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    <Fact>
    Public Sub Probe()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("MSG: " & String.Join(" | ", _host.Messages))
        sb.AppendLine("APPDATA: " & Global.Ellaza.A_PublicSubs.Folders.HurrevacAppDataDirectory)
        For Each p In Directory.GetFileSystemEntries(_host.DataRoot, "*", SearchOption.AllDirectories)
            sb.AppendLine(p)
        Next
        For Each n In f.ActiveTreeView.Nodes : sb.AppendLine("ACT: " & n.Text) : Next
        For Each n In Global.Ellaza.My.MyProject.Forms.LogForm.LogListBox.Items : sb.AppendLine("LOG: " & n.ToString) : Next
        sb.AppendLine("STATUS: " & f.lblStatusBar.Text)
        File.WriteAllText("/tmp/testsA/probe.txt", sb.ToString)
    End Sub
End Class
