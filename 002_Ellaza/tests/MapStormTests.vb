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

    <Fact>
    Public Sub Probe()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim sb As New Text.StringBuilder
        sb.AppendLine("MSG: " & String.Join(" | ", _host.Messages))
        sb.AppendLine(Dump(f.StormMap))
        Dim n As TreeNodeAdv = FindNode(f.ActiveTreeView.Nodes, "TALON")
        Tick(f.ActiveTreeView, n)
        sb.AppendLine("after untick " & n.Checked & " MSG: " & String.Join(" | ", _host.Messages))
        sb.AppendLine(Dump(f.StormMap))
        Tick(f.ActiveTreeView, n)
        sb.AppendLine("after tick " & n.Checked & " MSG: " & String.Join(" | ", _host.Messages))
        sb.AppendLine(Dump(f.StormMap))
        File.WriteAllText("/tmp/testsB/probe.txt", sb.ToString())
    End Sub
End Class
