Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms
Imports P = Ellaza.A_PublicSubs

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

    ' The start leaves the plot on the active storm it shows, so the map menu's Select Advisory >
    ' Nearest Advisory draws advisory 2's error cone; after a click on an archive year, Previous, Next and
    ' Specific Advisory on the Active tab draw the error ellipse at hour 0 of the advisory they show. A form
    ' already up is closed first, as a user restarts the program, so the storm is as the start leaves it.
    ' So do Nearest Advisory, the alternate track ticked and unticked, and the animation's end (the
    ' ellipse off, then on again); NESSA shown before Talon's name is clicked is what a plot for the
    ' archives would draw.
    <Fact>
    Public Sub ActiveStormIsPlottedAfterTheStartAndAfterAnArchiveYear()
        With Global.Ellaza.My.MyProject.Forms
            If .m_Ellaza IsNot Nothing Then .m_Ellaza.Close() : .Ellaza = Nothing
        End With
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim t = f.ActiveSettingsTreeView
        ClickMap(f.StormMap, 26.2, -86.55, MouseButtons.Right)
        f.tsNearestAdv.PerformClick()
        Dim ellipseOn As Action = Sub()
                                      Using TestTools.WhenShown(Of Global.Ellaza.InfoForm1)(Sub(d) d.Close())
                                          PressButton(f.ErrorEllipseButton)
                                      End Using
                                  End Sub
        ellipseOn()
        Dim specific3 As Action = Sub()
                                      f.txtAdvisoryNumber.Text = "3"
                                      f.txtAdvisoryNumber.TextBox.GetType().GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.txtAdvisoryNumber.TextBox, {New KeyPressEventArgs(ControlChars.Cr)})
                                  End Sub
        Dim nearest2 As Action = Sub()
                                     ClickMap(f.StormMap, 26.2, -86.55, MouseButtons.Right)
                                     f.tsNearestAdv.PerformClick()
                                 End Sub
        Dim animated As Action = Sub()
                                     PressButton(f.ErrorEllipseButton)
                                     PressButton(f.AnimateButton)
                                     PressButton(f.AnimateButton)
                                     ellipseOn()
                                 End Sub
        Try
            Assert.NotEmpty(Features(f.StormMap, "TALON_2_ErrorCone"))
            f.ActiveAndArchiveTab.SelectedIndex = 1
            SetChecked(f.ArchiveTreeView, "2024", True)
            SetChecked(f.ArchiveTreeView, "NESSA", True)
            f.ActiveAndArchiveTab.SelectedIndex = 0
            TestTools.Choose(f.ActiveTreeView, "TALON")
            Click(t, TestTools.NodeWith(t.Nodes, "Avg Error Left"))
            For Each stepTo As Action In {Sub() PressButton(f.PreviousAdvisoryButton), Sub() PressButton(f.NextAdvisoryButton), specific3, nearest2,
                                          Sub() SetChecked(t, "Alternate Track", True), Sub() SetChecked(t, "Alternate Track", False), animated}
                f.ActiveAndArchiveTab.SelectedIndex = 1
                TestTools.Choose(f.ArchiveTreeView, "2024")
                f.ActiveAndArchiveTab.SelectedIndex = 0
                stepTo()
                Dim ring = Vertices(Features(f.StormMap, "_ErrorEllipse").Single().GetShape())
                Assert.Equal(P.activeStorms.SelectedStorm.SelectedAdvisory.Forecasts(0).LatLon.Lat, (ring.Max(Function(v) v.Y) + ring.Min(Function(v) v.Y)) / 2, 0.2)
            Next
        Finally
            SetChecked(t, "Alternate Track", False)
            PressButton(f.ErrorEllipseButton)
            BackToCurrentStorm(f)
        End Try
    End Sub
End Class
