Imports System.Reflection
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports P = Ellaza.A_PublicSubs

<Collection("Program")>
Public Class EvacuationTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    <Fact>
    Public Sub Probe()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim s As String = String.Join(" | ", _host.Messages) & vbLf
        _host.Messages.Clear()
        Dim n As TreeNodeAdv = f.ActiveTreeView.Nodes.Cast(Of TreeNodeAdv).SelectMany(Function(b) b.Nodes.Cast(Of TreeNodeAdv)).FirstOrDefault(Function(x) x.Text.StartsWith("TALON", StringComparison.OrdinalIgnoreCase))
        s &= "node=" & (n IsNot Nothing) & vbLf
        If n IsNot Nothing AndAlso Not n.Checked Then GetType(TreeViewAdv).GetMethod("Tick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.ActiveTreeView, {n, TreeViewAdvAction.ByMouse})
        _host.Pump()
        s &= "name=" & P.Advisory1(1).StormName & " rec=" & P.CurrentStormThisRecord & "/" & P.CurrentStormTotalRecords & vbLf
        Global.Ellaza.mod_DefaultSettings.GetDefaultSetup(New Global.Ellaza.MapSettings)
        s &= "evac=" & P.TotalEvacScenarios & " fac=" & P.TotalFacilities & vbLf
        P.CurrentReportName = "Closest Approach Of Storm Center"
        P.CurrentReportLocation = 0
        Global.Ellaza.mod_ReportsGraph.DoAnalysisReport(True)
        _host.Pump()
        Dim t As TabPageAdv = f.TextAndMapTab.SelectedTab
        s &= "tab=" & t.Text & " tag=" & CStr(t.Tag) & vbLf
        Try
            GetType(Global.Ellaza.Ellaza).Assembly.GetType("Ellaza.mod_ReportsGraph").GetMethod("ReportClosestApproachAllAreasList", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {t})
        Catch ex As Exception
            s &= ex.InnerException.ToString() & vbLf
        End Try
        For Each c As Control In t.Controls
            s &= c.Name & ":" & c.GetType().Name & ":" & CStr(c.Tag) & ";"
            Dim g As DataGridView = TryCast(c, DataGridView)
            If g IsNot Nothing Then s &= " w=" & g.Width & " cols=" & g.ColumnCount & " rows=" & g.RowCount & " vis=" & g.Visible
            If g IsNot Nothing Then
                For Each r As DataGridViewRow In g.Rows
                    s &= vbLf & String.Join(" | ", r.Cells.Cast(Of DataGridViewCell).Select(Function(x) CStr(x.Value)))
                Next
            End If
        Next
        s &= vbLf & String.Join(" | ", _host.Messages)
        s &= vbLf & "n=" & P.NumCountiesWithWindsComputed & " lat0=" & P.FcstLat(0) & "," & P.FcstLon(0) & " lat24=" & P.FcstLat(24) & "," & P.FcstLon(24)
        For Each it In Global.Ellaza.My.MyProject.Forms.LogForm.LogListBox.Items : s &= vbLf & CStr(it) : Next
        Assert.True(False, s)
    End Sub
End Class
