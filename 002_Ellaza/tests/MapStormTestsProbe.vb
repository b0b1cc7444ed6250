Imports System.Reflection
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
<Collection("Program")>
Public Class ProbeTests
    Private ReadOnly _host As ProgramHost
    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub
    <Fact>
    Public Sub Probe()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        DevUnstick(f)
        Dim sb As New Text.StringBuilder
        Try
        Dim t = f.ActiveSettingsTreeView
        Click(t, FindNode(t.Nodes, "Avg Error Left"))
        SetChecked(t, "Alternate Track", True)
        sb.AppendLine("LEFT " & Dump(f.StormMap))
        Click(t, FindNode(t.Nodes, "Avg Error Right"))
        sb.AppendLine("RIGHT " & Dump(f.StormMap))
        WhenShown(Of Global.Ellaza.SelectCountyForm)(Sub(sc)
                                                          sc.CountyList.SelectedIndex = 0
                                                          sc.OKButton.PerformClick()
                                                      End Sub)
        Click(t, FindNode(t.Nodes, "Direct Hit"))
        sb.AppendLine("DIRECT " & Global.Ellaza.A_PublicSubs.SelectedCounty & " " & Dump(f.StormMap))
        SetChecked(t, "Alternate Track", False)
        Catch ex As Exception
            sb.AppendLine(ex.ToString())
        End Try
        sb.AppendLine(String.Join(vbLf, _host.Messages))
        File.WriteAllText("/tmp/testsB/probe.txt", sb.ToString())
    End Sub
End Class
