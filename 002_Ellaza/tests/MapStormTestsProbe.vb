Imports System.Reflection
<Collection("Program")>
Public Class ProbeTests
    Private ReadOnly _host As ProgramHost
    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub
    <Fact>
    Public Sub Probe()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim s As String = ""
        s = "N=" & Global.Ellaza.A_PublicSubs.NumberActiveStorms & " disp=" & Global.Ellaza.A_PublicSubs.activeStorms.Display & " smv=" & Global.Ellaza.A_PublicSubs.SettingMenuValues & " inF=" & GetType(Global.Ellaza.Ellaza).GetField("_inFinalize", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f).ToString() & " sel=" & (Global.Ellaza.A_PublicSubs.activeStorms.SelectedStorm IsNot Nothing) & vbLf
        Try
            GetType(Global.Ellaza.Ellaza).GetField("_inFinalize", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, False)
            GetType(Global.Ellaza.Ellaza).GetMethod("FinalizeMap", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).Invoke(f, {False})
        Catch ex As Exception
            s = ex.ToString()
        End Try
        File.WriteAllText("/tmp/testsB/probe.txt", s & vbLf & String.Join(vbLf, _host.Messages))
    End Sub
End Class
