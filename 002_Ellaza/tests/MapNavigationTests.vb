Imports System.Windows.Forms
Imports ThinkGeo.MapSuite.Core

<Collection("Program")>
Public Class MapNavigationTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    ' Job 13: full extent, zoom in, then back and forward through the map history.
    <Fact>
    Public Sub ZoomsAndStepsBackAndForward()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        PressButton(f.FullExtentButton)
        Dim full As Double = f.StormMap.CurrentExtent.Width
        PressButton(f.ZoomInButton)
        Assert.Equal(full * 0.8, f.StormMap.CurrentExtent.Width, 6)
        f.btnBack.PerformClick()
        Assert.Equal(full, f.StormMap.CurrentExtent.Width, 6)
        f.btnForward.PerformClick()
        Assert.Equal(full * 0.8, f.StormMap.CurrentExtent.Width, 6)
    End Sub

    ' Job 48: with the measurement window open, a click and a move one degree north read 60 nm (69 mi) due north.
    <Fact>
    Public Sub MeasuresDistanceAndBearingOfAMapSegment()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        PressButton(f.FullExtentButton)
        Dim m As Global.Ellaza.MeasurementForm = Global.Ellaza.My.MyProject.Forms.MeasurementForm
        m.Show()
        Try
            Dim a As Drawing.Point = ScreenOf(f.StormMap, 27, -86), b As Drawing.Point = ScreenOf(f.StormMap, 28, -86)
            Mouse(f.StormMap, "OnMouseDown", MouseButtons.Left, a.X, a.Y)
            Mouse(f.StormMap, "OnMouseMove", MouseButtons.None, b.X, b.Y)
            Assert.Equal("60", m.SegNauticalText.Text)
            Assert.Equal("69", m.SegStatuteText.Text)
            Assert.StartsWith(" 360 deg. (N", m.BearingToText.Text)
        Finally
            m.Close()
        End Try
    End Sub

    ' Job 15: every wind tag placed from the map's menu is drawn; after Delete ALL only the tags placed later.
    <Fact>
    Public Sub EveryWindTagIsDrawnUntilDeleted()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim place = Sub(lat As Double, lon As Double)
                        ClickMap(f.StormMap, lat, lon)
                        f.PlaceWindTagHere.PerformClick()
                    End Sub
        Try
            place(28, -88)
            place(29, -89)
            Assert.True(HasVertexNear(Features(f.StormMap, "_windTags"), 28, -88, 0.2) AndAlso HasVertexNear(Features(f.StormMap, "_windTags"), 29, -89, 0.2))
            f.popDeleteAllWindTags.PerformClick()
            place(27, -87)
            Assert.True(HasVertexNear(Features(f.StormMap, "_windTags"), 27, -87, 0.2))
            Assert.False(HasVertexNear(Features(f.StormMap, "_windTags"), 28, -88, 0.2))
        Finally
            f.popDeleteAllWindTags.PerformClick()
        End Try
    End Sub
End Class
