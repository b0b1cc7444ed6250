Imports System.Reflection
Imports System.Windows.Forms
Imports P = Ellaza.A_PublicSubs
Imports Syncfusion.Windows.Forms.Tools
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

''' <summary>What the map tests share: mouse actions and reading the map's features (x = longitude, y = latitude).</summary>
Friend Module MapTestTools
    ''' <summary>Raises OnMouseDown, OnMouseMove... of a control at a point of it.</summary>
    Sub Mouse(ByVal target As Object, ByVal handler As String, Optional ByVal button As MouseButtons = MouseButtons.Left, Optional ByVal x As Integer = 5, Optional ByVal y As Integer = 5)
        target.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(MouseEventArgs)}, Nothing).Invoke(target, {New MouseEventArgs(button, 1, x, y, 0)})
        Application.DoEvents()
    End Sub

    Sub PressButton(ByVal target As Object, Optional ByVal button As MouseButtons = MouseButtons.Left)
        Mouse(target, "OnMouseDown", button)
    End Sub

    Function ScreenOf(ByVal map As WinformsMap, ByVal lat As Double, ByVal lon As Double) As Drawing.Point
        Dim p As ScreenPointF = ExtentHelper.ToScreenCoordinate(map.CurrentExtent, lon, lat, map.Width, map.Height)
        Return New Drawing.Point(CInt(p.X), CInt(p.Y))
    End Function

    Sub ClickMap(ByVal map As WinformsMap, ByVal lat As Double, ByVal lon As Double, Optional ByVal button As MouseButtons = MouseButtons.Left)
        Dim p As Drawing.Point = ScreenOf(map, lat, lon)
        For Each h As String In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
            Mouse(map, h, button, p.X, p.Y)
        Next
    End Sub

    Sub SetChecked(ByVal tree As TreeViewAdv, ByVal text As String, ByVal wanted As Boolean)
        Dim n As TreeNodeAdv = TestTools.NodeWith(tree.Nodes, text)
        If n.Checked <> wanted Then Click(tree, n)
    End Sub

    ''' <summary>Shows archived OSWIN 2024 and opens the saved rain file under "Other Archived Data"; returns its node.</summary>
    Function ShowArchivedRain(ByVal f As Global.Ellaza.Ellaza, ByVal saved As String) As TreeNodeAdv
        Dim node As TreeNodeAdv = TestTools.NodeWith(TestTools.NodeWith(f.ArchiveTreeView.Nodes, "Other Archived Data").Nodes, "Rain")
        f.ActiveAndArchiveTab.SelectedIndex = 1
        SetChecked(f.ArchiveTreeView, "2024", True)
        SetChecked(f.ArchiveTreeView, "OSWIN", True)
        SaveAs(saved)
        Click(f.ArchiveTreeView, node)
        Return node
    End Function

    ''' <summary>Unticks the archived storms and clicks TALON again, as the user does.</summary>
    Sub BackToCurrentStorm(ByVal f As Global.Ellaza.Ellaza)
        SetChecked(f.ArchiveTreeView, "NESSA", False)
        SetChecked(f.ArchiveTreeView, "OSWIN", False)
        SetChecked(f.ArchiveTreeView, "2024", False)
        f.ArchiveTreeView.SelectedNode = Nothing
        f.ActiveAndArchiveTab.SelectedIndex = 0
        Dim n As TreeNodeAdv = TestTools.NodeWith(f.ActiveTreeView.Nodes, "TALON")
        f.ActiveTreeView.SelectedNode = n.Parent
        f.ActiveTreeView.SelectedNode = n
        ' The archive tree opens a ticked storm only a second after the last one it opened.
        Threading.Thread.Sleep(1100)
    End Sub

    ''' <summary>The features of the visible overlays whose name contains the text.</summary>
    Function Features(ByVal map As WinformsMap, Optional ByVal overlayName As String = "") As List(Of Feature)
        Dim list As New List(Of Feature)
        For Each o As Overlay In map.Overlays
            If Not o.IsVisible OrElse o.Name Is Nothing OrElse o.Name.IndexOf(overlayName, StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
            Dim lo As LayerOverlay = TryCast(o, LayerOverlay)
            If lo Is Nothing Then Continue For
            For Each l As Layer In lo.Layers
                Dim ml As InMemoryFeatureLayer = TryCast(l, InMemoryFeatureLayer)
                If ml IsNot Nothing AndAlso ml.IsVisible Then list.AddRange(ml.InternalFeatures)
            Next
        Next
        Return list
    End Function

    Function Vertices(ByVal s As BaseShape) As List(Of PointShape)
        Dim v As New List(Of PointShape)
        If TypeOf s Is PointShape Then v.Add(s)
        If TypeOf s Is MultipointShape Then v.AddRange(CType(s, MultipointShape).Points)
        If TypeOf s Is LineShape Then v.AddRange(CType(s, LineShape).Vertices)
        If TypeOf s Is PolygonShape Then v.AddRange(CType(s, PolygonShape).OuterRing.Vertices)
        If TypeOf s Is EllipseShape Then v.Add(CType(s, EllipseShape).Center)
        Dim r As RectangleShape = TryCast(s, RectangleShape)
        If r IsNot Nothing Then v.Add(New PointShape((r.UpperLeftPoint.X + r.LowerRightPoint.X) / 2, (r.UpperLeftPoint.Y + r.LowerRightPoint.Y) / 2))
        Return v
    End Function

    Function HasVertexNear(ByVal fs As IEnumerable(Of Feature), ByVal lat As Double, ByVal lon As Double, Optional ByVal tol As Double = 0.051) As Boolean
        Return fs.Any(Function(f) f.GetShape() IsNot Nothing AndAlso Vertices(f.GetShape()).Any(Function(p) Math.Abs(p.Y - lat) < tol AndAlso Math.Abs(p.X - lon) < tol))
    End Function
End Module

<Collection("Program")>
Public Class MapStormTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    ' Job 8: selecting the current storm fetches its .stm file when it is missing; ticking it draws
    ' its track, forecast points, wind radii and warnings at the file's positions (advisory 3: 27.1N
    ' 86.5W, 12 h 28.2N 86.3W, 36 h 30.4N 85.5W; warning from Cape Alpha 29.95N 85.40W in warnlocs.cfg).
    <Fact>
    Public Sub CurrentStormIsFetchedAndDrawnAtItsPositions()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim stm As String = Path.Combine(_host.AppData, "STMFiles", "Atlantic", "TALON_2026.stm")
        File.Delete(stm)
        Dim n As TreeNodeAdv = TestTools.NodeWith(f.ActiveTreeView.Nodes, "TALON")
        f.ActiveTreeView.SelectedNode = n.Parent
        f.ActiveTreeView.SelectedNode = n
        Assert.True(File.Exists(stm))
        SetChecked(f.ActiveTreeView, "TALON", False)
        Assert.Empty(Features(f.StormMap, "TALON_3"))
        SetChecked(f.ActiveSettingsTreeView, "Hourly Wind Ranges", True)
        SetChecked(f.ActiveSettingsTreeView, "Watches/Warnings", True)
        SetChecked(f.ActiveTreeView, "TALON", True)
        Dim track As List(Of Feature) = Features(f.StormMap, "TALON_3_ForecastTrack")
        Assert.True(HasVertexNear(track, 27.1, -86.5, 0.06) AndAlso HasVertexNear(track, 28.2, -86.3, 0.06) AndAlso
                    HasVertexNear(track, 30.4, -85.5, 0.06))
        Assert.Contains(Features(f.StormMap, "TALON_3_0_WindElipse"), Function(r) TypeOf r.GetShape() Is PolygonShape)
        Assert.True(HasVertexNear(Features(f.StormMap, "TALON_3_Warnings"), 29.95, -85.4))
    End Sub

    ' Job 9: a year of the archive tree lists its storms; ticking one draws its track (NESSA 2024,
    ' advisory 3 at 14.0N 92.7W in archive2024.txt).
    <Fact>
    Public Sub ArchivedStormIsDrawn()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        f.ActiveAndArchiveTab.SelectedIndex = 1
        Try
            SetChecked(f.ArchiveTreeView, "2024", True)
            SetChecked(f.ArchiveTreeView, "NESSA", True)
            Assert.True(HasVertexNear(Features(f.StormMap, "NESSA"), 14.0, -92.7))
            ' The error ellipse button with no storm shown turns the ellipse on and off.
            SetChecked(f.ArchiveTreeView, "NESSA", False)
            Using TestTools.WhenShown(Of Global.Ellaza.InfoForm1)(Sub(d) d.Close())
                PressButton(f.ErrorEllipseButton)
            End Using
            PressButton(f.ErrorEllipseButton)
        Finally
            BackToCurrentStorm(f)
        End Try
    End Sub

    ' Job 8: clicking a storm that is already in view keeps the user's view (the basin's node sets its own).
    <Fact>
    Public Sub ClickingAStormInViewKeepsTheView()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim n As TreeNodeAdv = TestTools.NodeWith(f.ActiveTreeView.Nodes, "TALON")
        f.ActiveTreeView.SelectedNode = n.Parent
        f.StormMap.CurrentExtent = New RectangleShape(-95, 35, -80, 20)
        Dim wanted As RectangleShape = f.StormMap.CurrentExtent
        f.ActiveTreeView.SelectedNode = n
        Assert.Equal(wanted.UpperLeftPoint.X, f.StormMap.CurrentExtent.UpperLeftPoint.X, 3)
        Assert.Equal(wanted.UpperLeftPoint.Y, f.StormMap.CurrentExtent.UpperLeftPoint.Y, 3)
    End Sub

    ' Job 10: the previous advisory, the next forecast hours and the animation redraw the storm.
    <Fact>
    Public Sub StepsAdvisoriesHoursAndAnimates()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        SetChecked(f.ActiveSettingsTreeView, "Hourly Wind Ranges", True)
        PressButton(f.PreviousAdvisoryButton)
        Assert.True(HasVertexNear(Features(f.StormMap, "TALON_2_"), 26.2, -86.6, 0.06))
        Assert.Empty(Features(f.StormMap, "TALON_3_"))
        ' Clicking the storm's name shows its last advisory.
        TestTools.Choose(f.ActiveTreeView, "TALON")
        Assert.Empty(Features(f.StormMap, "TALON_2_"))
        PressButton(f.PreviousAdvisoryButton)
        PressButton(f.NextAdvisoryButton)
        PressButton(f.TimeForwardButton, MouseButtons.Right)
        Assert.NotEmpty(Features(f.StormMap, "TALON_3_6_WindElipse"))
        PressButton(f.TimeBackButton, MouseButtons.Right)
        PressButton(f.AnimateButton)
        Assert.True(f.AnimateTimer.Enabled)
        _host.Pump(1600)
        PressButton(f.AnimateButton)
        Assert.False(f.AnimateTimer.Enabled)
        ' Stopping puts the storm back on hour 0, so the next step shows hour 1.
        PressButton(f.TimeForwardButton)
        Assert.NotEmpty(Features(f.StormMap, "TALON_3_1_WindElipse"))
        PressButton(f.TimeBackButton)
    End Sub

    ' Job 11: "120-hr Error Swath" shows the forecast-error cone of the storm, and hides it again.
    <Fact>
    Public Sub ErrorConeToggles()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        SetChecked(f.ActiveSettingsTreeView, "120-hr Error Swath", True)
        Assert.NotEmpty(Features(f.StormMap, "TALON_3_ErrorCone"))
        SetChecked(f.ActiveSettingsTreeView, "120-hr Error Swath", False)
        Assert.Empty(Features(f.StormMap, "TALON_3_ErrorCone"))
    End Sub

    ' Job 11: "flags only" (the warnings button's right click after lines only) hides the warning lines,
    ' and unticking Watches/Warnings hides the flags too. The error-ellipse button draws the error
    ' ellipse round the storm's position at the hour shown, and the time buttons step both together;
    ' clicking the storm's name puts both back on hour 0.
    <Fact>
    Public Sub WarningFlagsOnlyAndErrorEllipseAreShown()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        SetChecked(f.ActiveSettingsTreeView, "Watches/Warnings", True)
        PressButton(f.WarningsButton, MouseButtons.Right)
        Try
            Assert.False(f.StormMap.Overlays("TALON_3_Warnings").IsVisible)
            Assert.True(f.StormMap.Overlays("TALON_3_WarningsFlags").IsVisible)
            SetChecked(f.ActiveSettingsTreeView, "Watches/Warnings", False)
            Assert.False(f.StormMap.Overlays("TALON_3_WarningsFlags").IsVisible)
        Finally
            SetChecked(f.ActiveSettingsTreeView, "Watches/Warnings", True)
            PressButton(f.WarningsButton, MouseButtons.Right)
            PressButton(f.WarningsButton, MouseButtons.Right)
        End Try
        Dim centredOn = Sub(h As Integer)
                            Dim at As Global.Ellaza.LatLonPoint = P.activeStorms.SelectedStorm.SelectedAdvisory.Forecasts(h).LatLon
                            Dim ring As List(Of PointShape) = Vertices(Features(f.StormMap, "TALON_3_ErrorEllipse").Single().GetShape())
                            Assert.Equal(at.Lat, (ring.Max(Function(v) v.Y) + ring.Min(Function(v) v.Y)) / 2, 0.2)
                            Assert.Equal(-at.Lon, (ring.Max(Function(v) v.X) + ring.Min(Function(v) v.X)) / 2, 0.2)
                        End Sub
        ' Re-ticking Hourly Wind Ranges leaves the storm on its hour, and the ellipse takes that hour.
        PressButton(f.TimeForwardButton, MouseButtons.Right)
        SetChecked(f.ActiveSettingsTreeView, "Hourly Wind Ranges", False)
        SetChecked(f.ActiveSettingsTreeView, "Hourly Wind Ranges", True)
        Using TestTools.WhenShown(Of Global.Ellaza.InfoForm1)(Sub(d) d.Close())
            PressButton(f.ErrorEllipseButton)
        End Using
        Try
            centredOn(6)
            For i As Integer = 1 To 2
                PressButton(f.TimeForwardButton, MouseButtons.Right)
            Next
            centredOn(18)
            TestTools.Choose(f.ActiveTreeView, "TALON")
            centredOn(0)
        Finally
            PressButton(f.ErrorEllipseButton)
            For i As Integer = 1 To 3
                PressButton(f.TimeBackButton, MouseButtons.Right)
            Next
        End Try
        Assert.Empty(Features(f.StormMap, "TALON_3_ErrorEllipse"))
    End Sub

    ' Job 12: the alternate tracks of the average error lie left (west) and right (east) of the
    ' official track of a storm moving north (12 h: 28.2N 86.25W), with legs as long as the official
    ' ones (36-48 h: 1.39 degrees, 96-120 h: 4.0). Stepping the advisory either way goes back to the
    ' official track, and unticking leaves the item off. An alternate chosen after Previous is built
    ' from advisory 2; "Specific Advisory" 3 and the storm's name go back to the official track, drawn
    ' on its own points.
    <Fact>
    Public Sub AlternateTracksLieEitherSideOfTheOfficialTrack()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim t As TreeViewAdv = f.ActiveSettingsTreeView
        Dim at12h = Function() Features(f.StormMap, "ForecastTrackAlternate").SelectMany(Function(x) Vertices(x.GetShape())).First(Function(p) Math.Abs(p.Y - 28.2) < 0.25)
        Try
            Click(t, TestTools.NodeWith(t.Nodes, "Avg Error Left"))
            SetChecked(t, "Alternate Track", True)
            Assert.True(at12h().X < -86.35)
            Click(t, TestTools.NodeWith(t.Nodes, "Avg Error Right"))
            Assert.True(at12h().X > -86.15)
            Dim boxes As List(Of PointShape) = Features(f.StormMap, "ForecastTrackAlternate").Select(Function(x) x.GetShape()).OfType(Of RectangleShape).Where(Function(r) r.Width > 0.15).Select(Function(r) Vertices(r)(0)).ToList()
            Dim leg = Function(i As Integer) Math.Sqrt((boxes(i).X - boxes(i - 1).X) ^ 2 + (boxes(i).Y - boxes(i - 1).Y) ^ 2)
            Assert.InRange(leg(4), 1.2, 1.6)
            Assert.InRange(leg(7), 3.4, 4.4)
            SetChecked(t, "Alternate Track", False)
            Assert.False(TestTools.NodeWith(t.Nodes, "Alternate Track").Checked)
            For Each b As Object In {f.NextAdvisoryButton, f.PreviousAdvisoryButton}
                SetChecked(t, "Alternate Track", True)
                PressButton(b)
                Assert.Empty(Features(f.StormMap, "ForecastTrackAlternate"))
            Next
            SetChecked(t, "Alternate Track", True)
            Assert.NotEmpty(Features(f.StormMap, "TALON__2_ALTright_ForecastTrackAlternate"))
            ' Advisory 9 does not exist: the alternate is dropped all the same, also on the map.
            For Each n As String In {"9", "3"}
                SetChecked(t, "Alternate Track", True)
                f.txtAdvisoryNumber.Text = n
                f.txtAdvisoryNumber.TextBox.GetType().GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.txtAdvisoryNumber.TextBox, {New KeyPressEventArgs(ControlChars.Cr)})
                Assert.Empty(Features(f.StormMap, "ForecastTrackAlternate"))
            Next
            SetChecked(t, "Alternate Track", True)
            TestTools.Choose(f.ActiveTreeView, "TALON")
            Assert.Empty(Features(f.StormMap, "Alternate").Concat(Features(f.StormMap, "_ErrorCone_")))
            SetChecked(t, "Hourly Forecast Positions", False)
            Assert.True(HasVertexNear(Features(f.StormMap, "TALON_3_ForecastTrackOfficial"), 28.2, -86.25))
        Finally
            SetChecked(t, "Hourly Forecast Positions", True)
            SetChecked(t, "Alternate Track", False)
            Using TestTools.WhenShown(Of Global.Ellaza.SelectCountyForm)(Sub(d) d.CancelBtn.PerformClick())
                Click(t, TestTools.NodeWith(t.Nodes, "Direct Hit"))
            End Using
        End Try
        Assert.Empty(Features(f.StormMap, "ForecastTrackAlternate"))
    End Sub

    ' Job 12 in the archive tree, on a storm without a five-day forecast (NESSA 2024, moving
    ' north-north-west: 6 h at 14.8N 93.0W, right track 14.85N 92.81W): "Avg Error Right" draws the
    ' right-hand track; a cancelled county dialog leaves no alternate track; a second direct hit
    ' labels its own track; after a direct hit, Previous and Next draw the official track on its own
    ' points.
    <Fact>
    Public Sub ArchivedStormAlternateTracks()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim t As TreeViewAdv = f.ArchiveSettingsTreeView
        Dim county = Function(state As String, name As String) TestTools.WhenShown(Of Global.Ellaza.SelectCountyForm)(
            Sub(d)
                If name Is Nothing Then d.CancelBtn.PerformClick() : Return
                d.StateList.SelectedIndex = d.StateList.FindString(state)
                Mouse(d.StateList, "OnClick")
                d.CountyList.SelectedIndex = d.CountyList.FindString(name)
                d.OKButton.PerformClick()
            End Sub)
        f.ActiveAndArchiveTab.SelectedIndex = 1
        Try
            SetChecked(f.ArchiveTreeView, "2024", True)
            SetChecked(f.ArchiveTreeView, "NESSA", True)
            TestTools.Choose(f.ArchiveTreeView, "NESSA")
            Click(t, TestTools.NodeWith(t.Nodes, "Avg Error Right"))
            SetChecked(t, "Alternate Track", True)
            Assert.True(HasVertexNear(Features(f.StormMap, "ForecastTrackAlternate"), 14.85, -92.81))
            Using county(Nothing, Nothing)
                Click(t, TestTools.NodeWith(t.Nodes, "Direct Hit"))
            End Using
            Assert.Empty(Features(f.StormMap, "ForecastTrackAlternate"))
            For Each c As String() In {New String() {"Florida", "Alpha"}, New String() {"Alabama", "Charlie"}}
                SetChecked(t, "Alternate Track", False)
                Using county(c(0), c(1))
                    SetChecked(t, "Alternate Track", True)
                End Using
            Next
            Dim track As List(Of Feature) = Features(f.StormMap, "ForecastTrackAlternate")
            Dim labels As List(Of PointShape) = Features(f.StormMap, "_ForecastLabels").Select(Function(l) CType(l.GetShape(), PointShape)).ToList()
            Assert.True(labels.Count > 0 AndAlso labels.All(Function(p) HasVertexNear(track, p.Y, p.X, 0.01)))
            PressButton(f.PreviousAdvisoryButton)
            PressButton(f.NextAdvisoryButton)
            Using county("Florida", "Alpha")
                SetChecked(t, "Alternate Track", True)
            End Using
            PressButton(f.PreviousAdvisoryButton)
            PressButton(f.NextAdvisoryButton)
            SetChecked(t, "Hourly Forecast Positions", False)
            Assert.True(HasVertexNear(Features(f.StormMap, "NESSA_3_ForecastTrackOfficial"), 14.8, -93.0))
        Finally
            SetChecked(t, "Hourly Forecast Positions", True)
            SetChecked(t, "Alternate Track", False)
            BackToCurrentStorm(f)
        End Try
    End Sub

    ' Job 14: the city names follow their annotation item, and the storm information legend names the
    ' storm's advisory.
    <Fact>
    Public Sub AnnotationItemsShowAndHide()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        SetChecked(f.ActiveSettingsTreeView, "City Names", False)
        Assert.False(f.StormMap.Overlays("layerCityNames").IsVisible)
        SetChecked(f.ActiveSettingsTreeView, "City Names", True)
        Assert.True(f.StormMap.Overlays("layerCityNames").IsVisible)
        Assert.Contains(f.StormMap.AdornmentOverlay.Layers, Function(l) l.IsVisible AndAlso l.Name = "TALON_3_0_StormInfoLegend")
    End Sub

    ' Job 15: the map's right-click menu centres the range marks where the map was right-clicked.
    <Fact>
    Public Sub MapMenuCentresRangeMarksAtTheClick()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim p As Drawing.Point = ScreenOf(f.StormMap, 28.0, -88.0)
        Mouse(f.StormMap, "OnMouseMove", MouseButtons.None, p.X, p.Y)
        Mouse(f.StormMap, "OnMouseDown", MouseButtons.Right, p.X, p.Y)
        Assert.Same(f.StormMapPopUp, f.StormMap.ContextMenuStrip)
        f.CenterRangeMarksHere.PerformClick()
        Try
            Dim ring As List(Of PointShape) = Vertices(Features(f.StormMap, "_rangeMarks")(1).GetShape())
            Assert.Equal(28.0, (ring.Max(Function(v) v.Y) + ring.Min(Function(v) v.Y)) / 2, 1)
            Assert.Equal(-88.0, (ring.Max(Function(v) v.X) + ring.Min(Function(v) v.X)) / 2, 1)
        Finally
            SetChecked(f.ActiveSettingsTreeView, "Range Marks", True)
            SetChecked(f.ActiveSettingsTreeView, "Range Marks", False)
        End Try
    End Sub

    ' Job 17: "Toggle Arc" asks for an evacuation scenario and draws the decision arc for it.
    <Fact>
    Public Sub DecisionArcIsDrawnForTheChosenScenario()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Using TestTools.WhenShown(Of Global.Ellaza.EvacScenarioSelectForm)(Sub(d)
                                                                           d.EvacSelectGrid.Rows(0).Selected = True
                                                                           d.ContinueButton.PerformClick()
                                                                       End Sub)
            SetChecked(f.ActiveSettingsTreeView, "Toggle Arc", True)
        End Using
        Try
            Assert.Contains(f.StormMap.Overlays, Function(o) o.IsVisible AndAlso o.Name IsNot Nothing AndAlso o.Name.StartsWith("TALON_3_DecisionArc_"))
        Finally
            SetChecked(f.ActiveSettingsTreeView, "Toggle Arc", False)
        End Try
    End Sub

    ' Job 17, error path: giving up the arc (no scenario chosen) leaves the trees working; the toggle
    ' sets SettingMenuValues, under which every tree handler ignores clicks.
    <Fact>
    Public Sub CancelledDecisionArcLeavesTheTreesWorking()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim chosen As Short = P.ChosenEvacLocation
        P.ChosenEvacLocation = 0
        Try
            Using TestTools.WhenShown(Of Global.Ellaza.EvacScenarioSelectForm)(Sub(d) d.CancelItButton.PerformClick())
                SetChecked(f.ActiveSettingsTreeView, "Toggle Arc", True)
            End Using
            SetChecked(f.ActiveSettingsTreeView, "City Names", False)
            Assert.False(f.StormMap.Overlays("layerCityNames").IsVisible)
        Finally
            ' Put back what a failing run leaves behind, so that the other tests still work.
            P.SettingMenuValues = False
            P.ChosenEvacLocation = chosen
            SetChecked(f.ActiveSettingsTreeView, "Toggle Arc", False)
            SetChecked(f.ActiveSettingsTreeView, "City Names", True)
        End Try
    End Sub

    ' Job 18: the risk profile's "Inland wind decay" resource asks for a wind-decay case (each listed once) and draws
    ' its decay areas over land.
    <Fact>
    Public Sub WindDecayGraphicIsDrawn()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Global.Ellaza.RiskProfile.LoadRiskProfile("FL")
        Dim meow As Short = CShort(Array.FindIndex(P.RiskProfileStateReferences, Function(r) r.ActionString IsNot Nothing AndAlso r.ActionString.Trim.ToLower = "meow"))
        Dim cases As New List(Of String)
        Using TestTools.WhenShown(Of Global.Ellaza.MEOWChooseForm)(Sub(d)
                                                                    cases.AddRange(d.MEOWSelectList.Items.Cast(Of Object).Select(Function(x) x.ToString()))
                                                                    d.OKButton.PerformClick()
                                                                End Sub)
            Global.Ellaza.mod_Miscellaneous.GetRPResourcesAction(meow)
        End Using
        Assert.Equal(cases.Distinct().Count(), cases.Count)
        Assert.NotEmpty(Features(f.StormMap, "_MEOW"))
        Assert.Contains(f.StormMap.AdornmentOverlay.Layers, Function(l) l.IsVisible AndAlso l.Name = "_WindDecayLegend")
    End Sub

    ' Job 10: Enter in an empty Specific Forecast Hour box of the map menu leaves the hour shown.
    <Fact>
    Public Sub EmptySpecificForecastHourIsIgnored()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim hour As Integer = P.activeStorms.SelectedStorm.SelectedAdvisory.CurrentHour
        f.txtSpecificHour.Text = ""
        f.txtSpecificHour.TextBox.GetType().GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.txtSpecificHour.TextBox, {New KeyEventArgs(Keys.Return)})
        Assert.Equal(hour, P.activeStorms.SelectedStorm.SelectedAdvisory.CurrentHour)
    End Sub

    ' Job 17: a speed that Adjust Speed refuses (over 60 kt) and that is then cancelled is not kept; the
    ' dialog offers what it offered before.
    <Fact>
    Public Sub RefusedAndCancelledArcSpeedIsNotKept()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim n As TreeNodeAdv = TestTools.NodeWith(f.ActiveSettingsTreeView.Nodes, "Adjust Speed...")
        Dim offered As New List(Of String)
        For Each typed As String In {"99", Nothing}
            Using TestTools.WhenShown(Of Global.Ellaza.DecArcSpeedForm)(Sub(d)
                                                                         offered.Add(d.AssumedSpeedText.Text)
                                                                         If typed IsNot Nothing Then
                                                                             d.AssumedSpeedText.Text = typed
                                                                             d.OKButton.PerformClick()
                                                                         End If
                                                                         d.CancelBtn.PerformClick()
                                                                     End Sub)
                f.ActiveSettingsTreeView.SelectedNode = n
            End Using
            f.ActiveSettingsTreeView.SelectedNode = n.Parent
        Next
        Assert.Equal(offered(0), offered(1))
        Assert.Contains("No forward speeds greater than 60kt!", _host.Messages)
    End Sub

    ' Job 8 in a day-first locale (en-GB): the month/day dates of the storm file (TALON 3: 12/13/2026
    ' 03Z) read as anywhere else, so the storm is drawn at its positions and timed from its advisory,
    ' with no error alert.
    <Fact>
    Public Sub CurrentStormIsDrawnTheSameInADayFirstLocale()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            ' The storm file is fetched and read again, as at a start.
            File.Delete(Path.Combine(_host.AppData, "STMFiles", "Atlantic", "TALON_2026.stm"))
            Dim n As TreeNodeAdv = TestTools.NodeWith(f.ActiveTreeView.Nodes, "TALON")
            Dim logged As Integer = TestTools.LogLines().Count
            f.ActiveTreeView.SelectedNode = n.Parent
            f.ActiveTreeView.SelectedNode = n
            SetChecked(f.ActiveTreeView, "TALON", False)
            SetChecked(f.ActiveTreeView, "TALON", True)
            Assert.True(HasVertexNear(Features(f.StormMap, "TALON_3_ForecastTrack"), 30.4, -85.5, 0.06))
            Assert.Equal(New Date(2026, 12, 13, 3, 0, 0), P.activeStorms.SelectedStorm.SelectedAdvisory.DateTimeUTC)
            Assert.Equal(New Date(2026, 12, 13, 3, 0, 0), P.FcstHourDateTimeZ(0))
            Assert.Empty(TestTools.LogLines().Skip(logged))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ' Job 11: moving "120-hr Error Swath" from "Swath + Winds" back to "Error Swath" drops the 34-kt
    ' winds from the swath the program keeps (and lists for GIS export).
    <Fact>
    Public Sub ErrorSwathOptionDropsTheWinds()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        Dim swath As TreeNodeAdv = TestTools.NodeWith(f.ActiveSettingsTreeView.Nodes, "120-hr Error Swath")
        SetChecked(f.ActiveSettingsTreeView, "120-hr Error Swath", True)
        Try
            Click(f.ActiveSettingsTreeView, TestTools.NodeWith(swath.Nodes, "Swath + Winds"))
            Click(f.ActiveSettingsTreeView, TestTools.NodeWith(swath.Nodes, "Error Swath"))
            Assert.False(P.AnalyzedStorm_WantedItems.ErrorSwathPlus34)
        Finally
            SetChecked(f.ActiveSettingsTreeView, "120-hr Error Swath", False)
        End Try
    End Sub

    ' Job 11: with hourly positions off, an advisory overlay still joins its full forecast positions
    ' (TALON advisory 2: 0 h 26.2N 86.55W to 9 h 27.2N 86.45W).
    <Fact>
    Public Sub AdvisoryOverlayJoinsItsForecastPositions()
        Dim f As Global.Ellaza.Ellaza = Talon(_host)
        SetChecked(f.ActiveSettingsTreeView, "Hourly Forecast Positions", False)
        SetChecked(f.ActiveSettingsTreeView, "Advisory Overlays", True)
        Try
            Dim lines = Features(f.StormMap, "TALON_3_2_AdvisoryOverlays").Where(Function(x) TypeOf x.GetShape() Is LineShape)
            Assert.Contains(lines, Function(x) HasVertexNear({x}, 26.2, -86.55) AndAlso HasVertexNear({x}, 27.2, -86.45))
        Finally
            SetChecked(f.ActiveSettingsTreeView, "Advisory Overlays", False)
            SetChecked(f.ActiveSettingsTreeView, "Hourly Forecast Positions", True)
        End Try
    End Sub
End Class
