Imports System.Reflection
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

''' <summary>What the map tests share: ticking a tree node as the user does, and reading the map's features.</summary>
Friend Module MapTestTools
    ''' <summary>Selects the node and presses the space bar on it, as a user ticks its check box or option button.</summary>
    Sub Tick(ByVal tree As TreeViewAdv, ByVal node As TreeNodeAdv)
        tree.SelectedNode = node
        GetType(TreeViewAdv).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, {New KeyEventArgs(Keys.Space)})
        Application.DoEvents()
    End Sub

    ''' <summary>A click on the node's check box or option button (the tree's own handling of a user's click).</summary>
    Sub Click(ByVal tree As TreeViewAdv, ByVal node As TreeNodeAdv)
        GetType(TreeViewAdv).GetMethod("Tick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, {node, TreeViewAdvAction.ByMouse})
        Application.DoEvents()
    End Sub

    ''' <summary>Raises a mouse event (OnMouseDown, OnMouseMove, ...) on a control or tool strip item at a point of it.</summary>
    Sub Mouse(ByVal target As Object, ByVal handler As String, Optional ByVal button As MouseButtons = MouseButtons.Left, Optional ByVal x As Integer = 5, Optional ByVal y As Integer = 5)
        target.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(MouseEventArgs)}, Nothing).Invoke(target, {New MouseEventArgs(button, 1, x, y, 0)})
        Application.DoEvents()
    End Sub

    ''' <summary>Presses a mouse button on a control or tool strip item, raising its MouseDown.</summary>
    Sub Press(ByVal target As Object, Optional ByVal button As MouseButtons = MouseButtons.Left)
        Mouse(target, "OnMouseDown", button)
    End Sub

    ''' <summary>Where a map position is on the map control.</summary>
    Function ScreenOf(ByVal map As WinformsMap, ByVal lat As Double, ByVal lon As Double) As Drawing.Point
        Dim p As ScreenPointF = ExtentHelper.ToScreenCoordinate(map.CurrentExtent, lon, lat, map.Width, map.Height)
        Return New Drawing.Point(CInt(p.X), CInt(p.Y))
    End Function

    ''' <summary>Clicks the map at a position, as a user does (down, up, click).</summary>
    Sub ClickMap(ByVal map As WinformsMap, ByVal lat As Double, ByVal lon As Double, Optional ByVal button As MouseButtons = MouseButtons.Left)
        Dim p As Drawing.Point = ScreenOf(map, lat, lon)
        For Each h As String In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
            Mouse(map, h, button, p.X, p.Y)
        Next
    End Sub

    ''' <summary>Sets a check box node as wanted by clicking it when it differs.</summary>
    Sub SetChecked(ByVal tree As TreeViewAdv, ByVal text As String, ByVal wanted As Boolean)
        Dim n As TreeNodeAdv = FindNode(tree.Nodes, text)
        If n.Checked <> wanted Then Click(tree, n)
    End Sub

    Sub DevUnstick(ByVal f As Global.Ellaza.Ellaza)
        Global.Ellaza.A_PublicSubs.AdvisoryLabelsWanted.LabelForecastPoints = False
        GetType(Global.Ellaza.Ellaza).GetField("_inFinalize", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, False)
    End Sub

    ''' <summary>Runs the action on the first shown form of type T (e.g. a modal dialog the program opens), once.</summary>
    Sub WhenShown(Of T As Form)(ByVal action As Action(Of T))
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                If f Is Nothing Then Return
                                tm.Stop()
                                action(f)
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>Answers the next file dialog the program shows with the given path, as a user types it and presses Open or Save.</summary>
    Sub AnswerFileDialog(ByVal fileName As String)
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = "DialogForm")
                                If f Is Nothing Then Return
                                tm.Stop()
                                Dim dlg As Object = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                                Dim field = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
                                CType(field("fileNameComboBox"), ComboBox).Text = fileName
                                CType(field("openSaveButton"), Button).PerformClick()
                            End Sub
        tm.Start()
    End Sub

    Function FindNode(ByVal nodes As TreeNodeAdvCollection, ByVal text As String) As TreeNodeAdv
        For Each n As TreeNodeAdv In nodes
            If n.Text.StartsWith(text, StringComparison.OrdinalIgnoreCase) Then Return n
            Dim c As TreeNodeAdv = FindNode(n.Nodes, text)
            If c IsNot Nothing Then Return c
        Next
        Return Nothing
    End Function

    ''' <summary>The features of the visible in-memory layers of the overlays whose name contains the given text.</summary>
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

    ''' <summary>The vertices of a shape (x = longitude, y = latitude).</summary>
    Function Vertices(ByVal s As BaseShape) As List(Of PointShape)
        Dim v As New List(Of PointShape)
        If TypeOf s Is PointShape Then v.Add(s)
        If TypeOf s Is MultipointShape Then v.AddRange(CType(s, MultipointShape).Points)
        If TypeOf s Is LineShape Then v.AddRange(CType(s, LineShape).Vertices)
        If TypeOf s Is RingShape Then v.AddRange(CType(s, RingShape).Vertices)
        If TypeOf s Is PolygonShape Then v.AddRange(CType(s, PolygonShape).OuterRing.Vertices)
        If TypeOf s Is EllipseShape Then v.Add(CType(s, EllipseShape).Center)
        If TypeOf s Is RectangleShape Then
            Dim r As RectangleShape = CType(s, RectangleShape)
            v.Add(New PointShape((r.UpperLeftPoint.X + r.LowerRightPoint.X) / 2, (r.UpperLeftPoint.Y + r.LowerRightPoint.Y) / 2))
        End If
        Return v
    End Function

    Function HasVertexNear(ByVal fs As IEnumerable(Of Feature), ByVal lat As Double, ByVal lon As Double, Optional ByVal tol As Double = 0.051) As Boolean
        Return fs.Any(Function(f) f.GetShape() IsNot Nothing AndAlso Vertices(f.GetShape()).Any(Function(p) Math.Abs(p.Y - lat) < tol AndAlso Math.Abs(p.X - lon) < tol))
    End Function

    Function Dump(ByVal map As WinformsMap) As String
        Dim sb As New Text.StringBuilder
        For Each o As Overlay In map.Overlays
            sb.Append("OV " & o.Name & " " & o.GetType().Name & " vis=" & o.IsVisible)
            Dim lo As LayerOverlay = TryCast(o, LayerOverlay)
            If lo IsNot Nothing Then
                For Each l As Layer In lo.Layers
                    Dim ml As InMemoryFeatureLayer = TryCast(l, InMemoryFeatureLayer)
                    sb.Append(" [" & l.Name & " " & l.GetType().Name & If(l.IsVisible, "", " HIDDEN") & If(ml Is Nothing, "", " n=" & ml.InternalFeatures.Count & " " & String.Join(";", ml.InternalFeatures.Take(3).Select(Function(f) If(f.GetShape() Is Nothing, "-", f.GetShape().GetType().Name & ":" & String.Join(" ", Vertices(f.GetShape()).Take(3).Select(Function(p) p.Y.ToString("0.00") & "/" & p.X.ToString("0.00"))))))) & "]")
                Next
            End If
            sb.AppendLine()
        Next
        Return sb.ToString()
    End Function
End Module

<Collection("Program")>
Public Class MapStormTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    Private Function ShowTalon() As Global.Ellaza.Ellaza
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        DevUnstick(f)
        SetChecked(f.ActiveTreeView, "TALON", True)
        Return f
    End Function

    ' Job 8: ticking the current storm draws its track, forecast points, wind radii and warnings at
    ' the positions of its .stm file (advisory 3: 27.1N 86.5W, 12 h 28.2N 86.3W, 36 h 30.4N 85.5W).
    <Fact>
    Public Sub CurrentStormIsDrawnAtItsPositions()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        DevUnstick(f)
        SetChecked(f.ActiveTreeView, "TALON", False)
        Assert.False(HasVertexNear(Features(f.StormMap, "TALON_3"), 27.1, -86.5, 0.06), Dump(f.StormMap))
        SetChecked(f.ActiveTreeView, "TALON", True)
        Dim track As List(Of Feature) = Features(f.StormMap, "TALON_3_ForecastTrack")
        Assert.True(HasVertexNear(track, 27.1, -86.5, 0.06) AndAlso HasVertexNear(track, 28.2, -86.3, 0.06) AndAlso
                    HasVertexNear(track, 30.4, -85.5, 0.06), Dump(f.StormMap))
        Dim rings As List(Of Feature) = Features(f.StormMap, "TALON_3_0_WindElipse")
        Assert.Contains(rings, Function(r) TypeOf r.GetShape() Is PolygonShape)
        ' Advisory 3's 34-kt radius to the north-east is 100 nm: the outer ring reaches about 1.2 degrees from the centre.
        Dim reach As Double = rings.SelectMany(Function(r) Vertices(r.GetShape())).Max(Function(p) Math.Sqrt((p.Y - 27.1) ^ 2 + ((p.X + 86.45) * Math.Cos(27.1 * Math.PI / 180)) ^ 2))
        Assert.InRange(reach, 1.4, 1.8)
        Assert.NotEmpty(Features(f.StormMap, "TALON_3_Warnings"))
    End Sub

    ' Job 10: the previous advisory, the next forecast hours and the animation redraw the storm.
    <Fact>
    Public Sub StepsAdvisoriesHoursAndAnimates()
        Dim f As Global.Ellaza.Ellaza = ShowTalon()
        Press(f.PreviousAdvisoryButton)
        Assert.True(HasVertexNear(Features(f.StormMap, "TALON_2_"), 26.2, -86.6, 0.06), Dump(f.StormMap))
        Assert.Empty(Features(f.StormMap, "TALON_3_"))
        Press(f.NextAdvisoryButton)
        Press(f.TimeForwardButton, MouseButtons.Right)
        Assert.NotEmpty(Features(f.StormMap, "TALON_3_6_WindElipse"))
        Press(f.TimeBackButton, MouseButtons.Right)
        Press(f.AnimateButton)
        Assert.True(f.AnimateTimer.Enabled)
        _host.Pump(1600)
        Press(f.AnimateButton)
        Assert.False(f.AnimateTimer.Enabled)
    End Sub

    ' Job 11: "120-hr Error Swath" shows the forecast-error cone around the forecast track, and hides it again.
    <Fact>
    Public Sub ErrorConeTogglesAroundTheTrack()
        Dim f As Global.Ellaza.Ellaza = ShowTalon()
        SetChecked(f.ActiveSettingsTreeView, "120-hr Error Swath", True)
        Dim cone As List(Of Feature) = Features(f.StormMap, "TALON_3_ErrorCone")
        Assert.NotEmpty(cone)
        SetChecked(f.ActiveSettingsTreeView, "120-hr Error Swath", False)
        Assert.Empty(Features(f.StormMap, "TALON_3_ErrorCone"))
    End Sub
End Class
