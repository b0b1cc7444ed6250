<Collection("Program")>
Public Class ProbeBTests
    Private ReadOnly _host As ProgramHost
    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub
    <Fact>
    Public Sub Probe()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        File.WriteAllText("/tmp/testsB/probe.txt", "counties=" & Global.Ellaza.A_PublicSubs.NumCountiesWithWindsComputed & " states=" & Global.Ellaza.A_PublicSubs.NumStatesWithWindsComputed & " evac=" & Global.Ellaza.A_PublicSubs.TotalEvacScenarios & " fips=[" & Global.Ellaza.A_PublicSubs.EdgeCoordsArray(0).CountyFIPS & "] name=[" & Global.Ellaza.A_PublicSubs.EdgeCoordsArray(0).CountyName & "] maps=" & Global.Ellaza.A_PublicSubs.Folders.MapsFileDirectory & vbLf & String.Join(vbLf, _host.Messages) & vbLf & String.Join(vbLf, TestsA.LogLines()))
    End Sub
End Class
