Imports System.ComponentModel

<Collection("Program")>
Public Class StartTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    <Fact>
    Public Sub MainFormStartsBehindTheLicenceCheck()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Assert.True(f.Visible, String.Join(" | ", _host.Messages))
        Assert.True(f.StormMap.Overlays.Count > 0, String.Join(" | ", _host.Messages))
        Assert.True(f.ActiveSettingsTreeView.Nodes.Count > 0)
        Assert.True(_host.Messages.Count = 0, String.Join(" | ", _host.Messages))
    End Sub
End Class
