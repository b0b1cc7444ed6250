<Collection("Program")>
Public Class EvacuationTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    <Fact>
    Public Sub Probe()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim s As String = String.Join(" | ", _host.Messages) & vbLf
        s &= "evac=" & Global.Ellaza.A_PublicSubs.TotalEvacScenarios & " fac=" & Global.Ellaza.A_PublicSubs.TotalFacilities & vbLf
        s &= String.Join(vbLf, Directory.GetFileSystemEntries(_host.AppData, "*", SearchOption.AllDirectories))
        Assert.True(False, s)
    End Sub
End Class
