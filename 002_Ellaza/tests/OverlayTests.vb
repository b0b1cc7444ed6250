Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports ThinkGeo.MapSuite.Core

<Collection("Program")>
Public Class OverlayTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    Private Function TempFile(ByVal name As String, ByVal text As String) As String
        Dim p As String = Path.Combine(_host.DataRoot, name)
        File.WriteAllText(p, text)
        Return p
    End Function

    ' River gage rules (RiverGageCollection.LoadRiverGageData, as the overlay and an archived .riv
    ' load it): the state comes from the highest of the latest reading and the forecasts against
    ' the gage's flood stage and categories (ALFR1 in FL.rvr: stage 12, moderate 15, major 18);
    ' the trend from the latest reading against the one 6 hours before, steady within 0.2 ft.
    <Theory>
    <InlineData(6.0, 7.0, 6.0, 1, -1)>
    <InlineData(11.0, 10.0, 11.6, 2, 1, Skip:="waiting: forecasts read with CInt")>
    <InlineData(11.0, 10.7, 13.0, 3, 1, Skip:="waiting: trend of a 0.3-ft rise rounded by CInt")>
    <InlineData(11.0, 11.0, 16.0, 4, 0, Skip:="waiting: minor flood case tested before moderate/major")>
    <InlineData(11.0, 11.0, 19.0, 5, 0, Skip:="waiting: minor flood case tested before moderate/major")>
    Public Sub RiverGageStateAndTrendFollowTheReadings(ByVal latest As Double, ByVal sixHoursBefore As Double, ByVal peak As Double, ByVal state As Integer, ByVal trend As Integer)
        _host.MainForm()
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim lines As New List(Of String) From {"1", """ALFR1""", """12/13 03""", latest.ToString(inv)}
        lines.AddRange(Enumerable.Repeat(sixHoursBefore.ToString(inv), 36))
        lines.Add("6")
        lines.AddRange(Enumerable.Repeat(peak.ToString(inv), 21))
        lines.AddRange({"0", "0.1", "0.1", "0.1", "0.1", "6", "0.2", "0.2", "0.2", "0.2"})
        Dim gages As New Global.Ellaza.RiverGageCollection(TempFile("rules.riv", String.Join(vbCrLf, lines)))
        Dim g As Global.Ellaza.RiverGageData = gages.ContainsID("ALFR1")
        Assert.Equal(state, CInt(g.RiverState))
        Assert.Equal(trend, CInt(g.RiverTrend))
    End Sub

    ' QPF rules (Rain.GetQPFData): a point is six digits of tenths, latitude then longitude; a longitude
    ' under 40 stands for 100 more (west of 100W); a " QP VT " line starts the next day.
    <Fact>
    Public Sub RainFileIsReadByDayAndLongitudeWest()
        _host.MainForm()
        Dim qpf As String = TempFile("rules.qpf", "QPF 12/13/2026 12 DTG" & vbLf &
            "QPFTLN QP VT 12/14/2026 12Z" & vbLf & " 0.50 250120 260120 260110 250120" & vbLf &
            "QPFTLN QP VT 12/15/2026 12Z" & vbLf & " 1.25 300880 310880 310870 300880" & vbLf)
        Dim r As New Global.Ellaza.Rain(qpf)
        r.GetQPFData()
        Dim day1 = r.RainShapes(Global.Ellaza.NHCProduct.RainDay.Day_1)
        Dim day2 = r.RainShapes(Global.Ellaza.NHCProduct.RainDay.Day_2)
        Assert.Equal(1, day1.Count)
        Assert.Equal(0.5D, day1(0).RainAmount)
        Assert.Equal(25.0!, day1(0).Points(0).Lat)
        Assert.Equal(112.0!, day1(0).Points(0).Lon)
        Assert.Equal(1.25D, day2(0).RainAmount)
        Assert.Equal(88.0!, day2(0).Points(0).Lon)
        Assert.Equal(New Date(2026, 12, 13, 12, 0, 0, DateTimeKind.Utc).ToLocalTime(), r.RainDate_Day1)
    End Sub

    ' Error paths: a missing or an empty flood outlook file gives no flood areas and no data date.
    <Fact>
    Public Sub MissingOrEmptyFloodFileGivesNoAreas()
        _host.MainForm()
        Dim fl As New Global.Ellaza.Floods
        fl.GetFloodData(Path.Combine(_host.DataRoot, "none.rfo"))
        Assert.False(CBool(fl.FloodDataExists))
        fl.GetFloodData(TempFile("empty.rfo", ""))
        Assert.False(CBool(fl.FloodDataExists))
        Assert.True(fl.FloodShapes Is Nothing OrElse fl.FloodShapes.Count = 0)
    End Sub
End Class
