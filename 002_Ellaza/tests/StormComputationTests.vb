Imports System.Windows.Forms
Imports ThinkGeo.MapSuite.Core

<Collection("Program")>
Public Class StormComputationTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    ''' <summary>Nautical miles from a position to the nearest vertex of a shape.</summary>
    Private Shared Function NearestNm(ByVal s As BaseShape, ByVal lat As Double, ByVal lon As Double) As Double
        Return Vertices(s).Min(Function(p) Math.Sqrt(((p.Y - lat) * 60) ^ 2 + ((p.X - lon) * 60 * Math.Cos(lat * Math.PI / 180)) ^ 2))
    End Function

    ' Cone rule: around each official forecast point the forecast-error cone reaches out the basin's
    ' average error of fcsterr.cfg for that hour (Atlantic: 33, 52, 72, 92 nm at 12 to 48 h).
    <Fact>
    Public Sub ConeWidthFollowsTheForecastErrorTable()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        SetChecked(f.ActiveSettingsTreeView, "120-hr Error Swath", True)
        Dim cone As BaseShape = CType(f.StormMap.Overlays("TALON_3_ErrorCone"), ThinkGeo.MapSuite.DesktopEdition.LayerOverlay).Layers.OfType(Of InMemoryFeatureLayer).Last().InternalFeatures(0).GetShape()
        For Each c As Double() In {New Double() {28.2, -86.25, 33}, New Double() {29.3, -85.9, 52}, New Double() {30.4, -85.5, 72}, New Double() {31.6, -84.8, 92}}
            Assert.InRange(NearestNm(cone, c(0), c(1)), c(2) - 8, c(2) + 2)
        Next
    End Sub

    ' Wind-radius rule: the 34-kt area of the shown hour is widest in the quadrant with the largest
    ' radius of the advisory, about that radius, and narrowest in the smallest one (TALON 3: 100 NE,
    ' 80 SE, 60 SW, 80 NW nm).
    <Fact>
    Public Sub WindRadiiFollowTheAdvisoryQuadrants()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        SetChecked(f.ActiveSettingsTreeView, "Hourly Wind Ranges", True)
        Dim k As Double = Math.Cos(27.1 * Math.PI / 180)
        Dim outer As List(Of PointShape) = Features(f.StormMap, "TALON_3_0_WindElipse").Select(Function(x) x.GetShape()).OfType(Of PolygonShape).
            Select(Function(r) Vertices(r)).OrderBy(Function(r) -r.Max(Function(p) p.Y)).ThenBy(Function(r) r.Count).First()
        Dim polar = outer.Select(Function(p) New With {.Bearing = (Math.Atan2((p.X + 86.45) * k, p.Y - 27.1) * 180 / Math.PI + 360) Mod 360,
                                                        .Nm = Math.Sqrt(((p.Y - 27.1) * 60) ^ 2 + ((p.X + 86.45) * 60 * k) ^ 2)}).OrderBy(Function(p) p.Nm).ToList()
        Assert.InRange(polar.Last().Bearing, 0, 90)
        Assert.InRange(polar.Last().Nm, 92, 102)
        Assert.InRange(polar.First().Bearing, 180, 270)
        Assert.InRange(polar.First().Nm, 55, 65)
    End Sub

    ' Alternate-track rule: the direct-hit track heads from the storm for the centre of the chosen
    ' county (Charlie, AL: 30.36N 87.78W in countyedges.cfg).
    <Fact>
    Public Sub DirectHitTrackHeadsForTheCounty()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim t = f.ActiveSettingsTreeView
        Dim answer As IDisposable = TestTools.WhenShown(Of Global.Ellaza.SelectCountyForm)(Sub(d)
                                                                                d.StateList.SelectedIndex = d.StateList.Items.Cast(Of Object).ToList().FindIndex(Function(x) x.ToString().StartsWith("Alabama"))
                                                                                GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(d.StateList, {EventArgs.Empty})
                                                                                d.CountyList.SelectedIndex = d.CountyList.Items.Cast(Of Object).ToList().FindIndex(Function(x) x.ToString().Trim = "Charlie")
                                                                                d.OKButton.PerformClick()
                                                                            End Sub)
        Try
            Click(t, TestTools.NodeWith(t.Nodes, "Direct Hit"))
            SetChecked(t, "Alternate Track", True)
            Dim track As List(Of PointShape) = Features(f.StormMap, "ForecastTrackAlternate").SelectMany(Function(x) Vertices(x.GetShape())).ToList()
            Dim at12 As PointShape = track.Where(Function(p) p.Y > 27.5).OrderBy(Function(p) p.Y).First()
            Dim k As Double = Math.Cos(28 * Math.PI / 180)
            Dim heading As Double = Math.Atan2((at12.X + 86.45) * k, at12.Y - 27.1) * 180 / Math.PI
            Dim toCounty As Double = Math.Atan2((-87.78 + 86.45) * k, 30.36 - 27.1) * 180 / Math.PI
            Assert.InRange(heading, toCounty - 5, toCounty + 5)
        Finally
            answer.Dispose()
            SetChecked(t, "Alternate Track", False)
        End Try
    End Sub

    ' Cone rule: a storm that does not move gets no fan ahead of it; the fan of the storm built before is not kept.
    <Fact>
    Public Sub StormThatDoesNotMoveKeepsNoFanOfTheStormBefore()
        Talon(_host)
        Dim lat() As Single = Global.Ellaza.A_PublicSubs.TempFcstLat, lon() As Single = Global.Ellaza.A_PublicSubs.TempFcstLon
        Dim was() As Single = lat.Concat(lon).ToArray(), far As Short = Global.Ellaza.A_PublicSubs.ForecastedHours(2)
        Try
            For h As Integer = 0 To 120 : lat(h) = 20 + h * 0.5F : lon(h) = 60 : Next
            Global.Ellaza.mod_MapRoutines.CreateAvgErrRegion()
            For h As Integer = 0 To 120 : lat(h) = 10 : Next
            Global.Ellaza.mod_MapRoutines.CreateAvgErrRegion()
            ' Halfway along the first storm's fan, far outside every circle of the second.
            Assert.False(Global.Ellaza.A_PublicSubs.AverageErrorRegion.IsVisible(-600.0F, 200 + far * 2.5F))
        Finally
            Array.Copy(was, lat, lat.Length) : Array.Copy(was, lat.Length, lon, 0, lon.Length)
            Global.Ellaza.mod_MapRoutines.CreateAvgErrRegion()
        End Try
    End Sub
End Class
