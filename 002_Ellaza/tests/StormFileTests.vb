Imports System.Windows.Forms
Imports Ellaza.A_PublicSubs

<Collection("Program")>
Public Class StormFileTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    ''' <summary>One advisory line: each value is the character whose code is the value + 32.</summary>
    Private Shared Function StmLine(ParamArray ByVal values() As Integer) As String
        Return String.Concat(values.Select(Function(v) ChrW(v + 32)))
    End Function

    <Theory>
    <InlineData(1, 25.47, 80.25)>
    <InlineData(5, 25.47, 279.75)>
    <InlineData(8, -25.47, 279.75)>
    Public Sub AdvisoryLineDecodesItsFieldsByPosition(ByVal status As Integer, ByVal lat As Double, ByVal lon As Double)
        _host.MainForm()
        Dim f As String = Path.Combine(_host.DataRoot, "TEST_2025.stm")
        ' type 3 (suffix A), advisory 12, status, 8/20 18Z, pressure 9|85, 100 kt at 25.47 / 80.25, 64-kt NE radius 20*5
        File.WriteAllText(f, "TESTER" & vbCrLf & vbCrLf & StmLine(3, 12, status, 8, 20, 18, 9, 85, 90, 25, 47, 80, 25, 20) & vbCrLf)
        Global.Ellaza.mod_MapRoutines.GetAdvisoryData(f)
        Assert.Equal(1, CInt(CurrentStormTotalRecords))
        With Advisory1(1)
            Assert.Equal("TESTER      ", .StormName)
            Assert.Equal(2025, CInt(.AdvyYear))
            Assert.Equal(12, CInt(.AdvyNumber))
            Assert.Equal("A", .AdvySuffix)
            Assert.Equal(985, CInt(.AdvyPress))
            Assert.Equal(90, CInt(.InitMaxWind))
            Assert.Equal(lat, CDbl(.InitLat), 2)
            Assert.Equal(lon, CDbl(.InitLon), 2)
            Assert.Equal(100, CInt(.Init64NE))
        End With
    End Sub

    <Fact>
    Public Sub Probe()
        _host.MainForm()
        Dim src As String = Path.Combine(_host.RepoRoot, "stubs/datahost/site/STMFiles/Atlantic/TALON_2026.stm")
        Dim f As String = Path.Combine(_host.DataRoot, "TALON_2026.stm")
        File.Copy(src, f, True)
        Global.Ellaza.mod_MapRoutines.GetAdvisoryData(f)
        For i As Integer = 0 To 150 : AdvisoryTemp(i) = Advisory1(i) : Next
        DefaultBasin = 1
        Dim o As String = Path.Combine(_host.DataRoot, "OUT_2026.stm")
        Dim m As New Global.Ellaza.ManualEntryForm
        m.WriteCurrentDataToDisk(o)
        AdvisoryTemp(1).InitMaxWind = 100 : AdvisoryTemp(2).InitMaxWind = 120
        m.WriteCurrentDataToDisk(o)
        Global.Ellaza.mod_MapRoutines.GetAdvisoryData(o)
        File.WriteAllText("/tmp/testsA/hw.txt", Advisory1(1).InitMaxWind & " " & Advisory1(2).InitMaxWind & " " & String.Join(",", File.ReadAllBytes(o).Take(120)))
        Dim a = File.ReadAllLines(f), b = File.ReadAllLines(o)
        Dim sb As New System.Text.StringBuilder
        For i As Integer = 0 To Math.Max(a.Length, b.Length) - 1
            sb.AppendLine("A|" & If(i < a.Length, a(i), "") & "|")
            sb.AppendLine("B|" & If(i < b.Length, b(i), "") & "|")
        Next
        File.WriteAllText("/tmp/testsA/rt.txt", sb.ToString & String.Join("|", _host.Messages))
    End Sub
End Class
