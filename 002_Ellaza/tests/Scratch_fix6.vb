Imports System.Reflection

<Collection("Program")>
Public Class Scratch_fix6
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    <Fact>
    Public Sub MeowAreasDraw()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim pubs As Type = GetType(Global.Ellaza.Ellaza).Assembly.GetType("Ellaza.A_PublicSubs")
        Dim fo As Object = pubs.GetField("Folders").GetValue(Nothing)
        Dim mi As MemberInfo = fo.GetType().GetMember("HurrevacAppDataDirectory")(0)
        Dim appDir As String = CStr(If(TypeOf mi Is PropertyInfo, CType(mi, PropertyInfo).GetValue(fo), CType(mi, FieldInfo).GetValue(fo)))
        For Each n As String In {"gulf.mew", "se.mew", "ne.mew", "meowland.cfg"}
            File.Copy(Path.Combine(_host.RepoRoot, "stubs", "datahost", "site", "Configs", n), appDir & "\" & n, True)
        Next
        GetType(Global.Ellaza.Ellaza).Assembly.GetType("Ellaza.mod_DefaultSettings").GetMethod("DefaultSetup_MEOWData", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
        Dim wanted As Object = pubs.GetField("OtherWantedItems").GetValue(Nothing)
        wanted.GetType().GetField("MEOWs").SetValue(wanted, True)
        pubs.GetField("OtherWantedItems").SetValue(Nothing, wanted)
        Dim res As New List(Of String)
        For Each area As Short In {3S, 2S, 1S}
            pubs.GetField("CurrentMEOWArea").SetValue(Nothing, area)
            pubs.GetField("CurrentMEOWWindSpeed").SetValue(Nothing, 85S)
            pubs.GetField("CurrentMEOWFwdSpeed").SetValue(Nothing, If(area = 1S, 20S, 10S))
            GetType(Global.Ellaza.Ellaza).Assembly.GetType("Ellaza.mod_MapDrawingRoutines").GetMethod("DoWindDecayGraphic").Invoke(Nothing, Nothing)
            Dim ba As Array = CType(pubs.GetField("BoundaryArray").GetValue(Nothing), Array)
            Dim first As Object = ba.GetValue(0), pts As New List(Of String)
            For i As Integer = 0 To 250 Step 10
                Dim p As Object = ba.GetValue(i)
                pts.Add(p.GetType().GetField("Lat").GetValue(p) & "/" & p.GetType().GetField("Lon").GetValue(p))
            Next
            res.Add(area & ":" & pubs.GetField("TotalMEOWShapes").GetValue(Nothing).ToString() & " " & String.Join(" ", pts))
        Next
        Assert.True(False, String.Join(Environment.NewLine, res) & Environment.NewLine & String.Join(" | ", _host.Messages))
    End Sub
End Class
