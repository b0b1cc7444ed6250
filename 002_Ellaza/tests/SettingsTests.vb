Imports System.Reflection
Imports System.Windows.Forms
Imports Ellaza.A_PublicSubs

<Collection("Program")>
Public Class SettingsTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    ''' <summary>Opens Setup from the toolbar and, once the form has finished loading (its Idle step fills the
    ''' range-mark box), does what the test asks and closes it.</summary>
    Private Sub InSetup(ByVal f As Global.Ellaza.Ellaza, ByVal work As Action(Of Global.Ellaza.SetupForm))
        Using TestsA.WhenShown(Of Global.Ellaza.SetupForm)(Sub(d)
                                                               If d.txtInterval.Text = "" Then Return
                                                               work(d)
                                                               If d.Visible Then d.Close()
                                                           End Sub)
            f.SetupButton.PerformClick()
        End Using
    End Sub

    ''' <summary>Exports the settings from Setup's Export form to the file, with every group ticked or none.</summary>
    Private Sub ExportSettings(ByVal f As Global.Ellaza.Ellaza, ByVal file As String, ByVal tickAll As Boolean)
        Using TestsA.WhenShown(Of Global.Ellaza.frmExport)(Sub(d)
                                                               If tickAll Then d.btnSelectAll.PerformClick()
                                                               d.btnExport.PerformClick()
                                                           End Sub)
            Using TestsA.AnswerFileDialog(file)
                InSetup(f, Sub(d) d.btnExport.PerformClick())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SetupSavesTheChangedSettings()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim mph As Boolean = Not CurrentSetupSettings.WindSpeedMPH
        InSetup(f, Sub(d)
                       d.rdoMPH.Checked = mph
                       d.btnClose.PerformClick()
                   End Sub)
        Assert.Equal(mph, CurrentSetupSettings.WindSpeedMPH)
        Assert.Contains("<WindSpeedMPH>" & mph.ToString().ToLower() & "</WindSpeedMPH>", File.ReadAllText(Path.Combine(_host.AppData, "UserSettings.xml")))
        ' Polling restarts from the saved schedule (minutes).
        Assert.Equal(CurrentSetupSettings.DownLoadScheduleTime * 60, PollTimerStats.TimeLeftUntilPollSeconds)
    End Sub

    <Fact>
    Public Sub ImportBringsBackExportedSettings()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim xml As String = Path.Combine(_host.DataRoot, "all-settings.xml")
        Dim exported As Boolean = Not CurrentSetupSettings.WindSpeedMPH
        InSetup(f, Sub(d)
                       d.rdoMPH.Checked = exported
                       d.btnClose.PerformClick()
                   End Sub)
        ExportSettings(f, xml, True)
        InSetup(f, Sub(d)
                       d.rdoMPH.Checked = Not exported
                       d.btnClose.PerformClick()
                   End Sub)
        Using TestsA.AnswerFileDialog(xml)
            InSetup(f, Sub(d)
                           d.btnImport.PerformClick()
                           d.btnClose.PerformClick()
                       End Sub)
        End Using
        Assert.Contains(_host.Messages, Function(m) m.StartsWith("Settings have been successfully imported"))
        Assert.Equal(exported, CurrentSetupSettings.WindSpeedMPH)
    End Sub

    <Fact(Skip:="waiting: importing an export without counties (group unticked, or none ever chosen) throws: btnImport_Click loops over the Nothing SelectedCounties")>
    Public Sub ExportLeavesOutUntickedGroupsAndStillImports()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim xml As String = Path.Combine(_host.DataRoot, "no-groups.xml")
        ExportSettings(f, xml, False)
        Assert.DoesNotContain("<TimeLines>", File.ReadAllText(xml))
        Assert.Contains("<UseAutoStatusCheck>false</UseAutoStatusCheck>", File.ReadAllText(xml))
        Using TestsA.AnswerFileDialog(xml)
            InSetup(f, Sub(d) d.btnImport.PerformClick())
        End Using
        Assert.Contains(_host.Messages, Function(m) m.StartsWith("Settings have been successfully imported"))
    End Sub

    <Fact(Skip:="waiting: a file that is not a settings file makes btnImport_Click throw (LoadSettingsFile returns False, not Nothing)")>
    Public Sub ImportOfAFileThatIsNotSettingsKeepsTheSettings()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim xml As String = Path.Combine(_host.DataRoot, "not-settings.xml")
        File.WriteAllText(xml, "<Links />")
        Dim before As Global.Ellaza.settingsImportExport = CurrentSetupSettings
        Using TestsA.AnswerFileDialog(xml)
            InSetup(f, Sub(d) d.btnImport.PerformClick())
        End Using
        Assert.Same(before, CurrentSetupSettings)
    End Sub

    <Fact>
    Public Sub SetDefaultMapsTakesTheMapsCurrentExtent()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim full As Object = MapStandardExtent, view As Object = f.StormMap.CurrentExtent
        Try
            f.StormMap.CurrentExtent = New ThinkGeo.MapSuite.Core.RectangleShape(-97.5, 33.5, -77.5, 21.5)
            Using TestsA.WhenShown(Of Global.Ellaza.SetDefaultMapsForm)(Sub(d)
                                                                            d.FullSizeMapButton.PerformClick()
                                                                            d.ExitButton.PerformClick()
                                                                        End Sub)
                TestsA.Choose(f.ActiveSettingsTreeView, "Set Default Maps...")
                TestsA.WaitFor(Function() MapStandardExtent IsNot full, 3)
            End Using
            Assert.Equal({-97.5, 21.5}, {MapStandardExtent.UpperLeftPoint.X, MapStandardExtent.LowerRightPoint.Y})
        Finally
            MapStandardExtent = full
            f.StormMap.CurrentExtent = view
        End Try
    End Sub

    <Fact>
    Public Sub ConverterMergesAnOlderSettingsFileIntoTheCurrentLayout()
        _host.MainForm()
        Dim xml As String = Path.Combine(_host.AppData, "UserSettings.xml")
        Dim saved As String = File.ReadAllText(xml), settings As Global.Ellaza.settingsImportExport = CurrentSetupSettings
        Try
            File.WriteAllText(xml, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<settingsImportExport>" & vbCrLf &
                              "  <WindSpeedMPH>true</WindSpeedMPH>" & vbCrLf & "  <DownLoadScheduleTime>60</DownLoadScheduleTime>" & vbCrLf &
                              "  <RetiredSetting>7</RetiredSetting>" & vbCrLf & "</settingsImportExport>")
            Global.Ellaza.SettingsFileConverter.ConvertSettingsFile()
            Assert.True(CurrentSetupSettings.WindSpeedMPH)
            Assert.Equal(60, CurrentSetupSettings.DownLoadScheduleTime)
            ' Settings the old file lacked are written with their defaults.
            Assert.Contains("<Range_Mark>", File.ReadAllText(xml))
            Assert.False(File.Exists(Path.Combine(_host.AppData, "tempSettings.xml")))
        Finally
            File.WriteAllText(xml, saved)
            CurrentSetupSettings = settings
        End Try
    End Sub

    <Fact>
    Public Sub ClosingTheProgramBacksUpTheConfigFiles()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim backup As String = Path.Combine(_host.AppData, "backup", "comms.cfg")
        File.Delete(backup)
        ' The form's Closed event, as the program's own close raises it (the shared form stays open for the other tests).
        GetType(Form).GetMethod("OnFormClosed", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {New FormClosedEventArgs(CloseReason.UserClosing)})
        Assert.Equal(File.ReadAllText(Path.Combine(_host.AppData, "comms.cfg")), File.ReadAllText(backup))
    End Sub
End Class
