Imports System.ComponentModel

<Collection("Program")>
Public Class StartTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    <Fact>
    Public Sub MainFormStartsBehindTheLicenceCheck()
        Dim before As Integer = _host.Messages.Count
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim raised As String = String.Join(" | ", _host.Messages.Skip(before))
        Assert.True(raised.Length = 0, raised)
        Assert.True(f.Visible)
        Assert.True(f.StormMap.Overlays.Count > 0)
        Assert.True(f.ActiveSettingsTreeView.Nodes.Count > 0)
    End Sub
End Class
