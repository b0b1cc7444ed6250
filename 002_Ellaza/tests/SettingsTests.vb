Imports System.Reflection
Imports System.Windows.Forms
Imports Ellaza.A_PublicSubs

''' <summary>
''' Tests in one xUnit collection never run in parallel with each other. Every test here changes the
''' shared settings, the shared main form or files in AppData.
''' </summary>
<Collection("Program")>
Public Class SettingsTests
    Implements IDisposable
    Private ReadOnly _host As ProgramHost
    ''' <summary>
    ''' These are snapshots taken in the constructor that Dispose writes back. _counties holds one
    ''' DefaultCounty flag per EdgeCoordsArray entry, in the same order, so Dispose can restore them
    ''' by index.
    ''' </summary>
    Private ReadOnly _settings As Global.Ellaza.settingsImportExport, _counties() As Boolean, _file As String

    ''' <summary>Keeps the settings, the chosen counties and UserSettings.xml, and puts them back after each test.</summary>
    Public Sub New(ByVal host As ProgramHost)
        _host = host
        ' MainForm is called before anything is read, so the snapshot matches the state each test
        ' starts from, since each test also calls MainForm.
        _host.MainForm()
        ' A clone is stored so the snapshot is kept apart from the object CurrentSetupSettings
        ' holds, in case Setup changes that object in place.
        _settings = CurrentSetupSettings.Clone()
        ' When EdgeCoordsArray is Nothing an empty array is stored and Dispose's loop does
        ' nothing. Otherwise Dispose indexes EdgeCoordsArray by these positions, so the array must
        ' still be at least this long then.
        _counties = If(EdgeCoordsArray, {}).Select(Function(c) c.DefaultCounty).ToArray()
        ' The file text is kept verbatim, so a test that saves, imports or converts settings
        ' cannot leave a changed file for the next test.
        _file = File.ReadAllText(Path.Combine(_host.AppData, "UserSettings.xml"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CurrentSetupSettings = _settings
        For i As Integer = 0 To _counties.Length - 1
            EdgeCoordsArray(i).DefaultCounty = _counties(i)
            ' TempCountyList may be Nothing or shorter than the saved list. Only the entries it
            ' has are reset, each to the same flag as the matching EdgeCoordsArray entry.
            If TempCountyList IsNot Nothing AndAlso i < TempCountyList.Length Then TempCountyList(i).DefaultCounty = _counties(i)
        Next
        File.WriteAllText(Path.Combine(_host.AppData, "UserSettings.xml"), _file)
    End Sub

    ''' <summary>Opens Setup from the toolbar and, once the form has finished loading (its Idle step fills the
    ''' range-mark box), does what the test asks and closes it.</summary>
    Private Sub InSetup(ByVal f As Global.Ellaza.Ellaza, ByVal work As Action(Of Global.Ellaza.SetupForm))
        ' The watcher is set up before the toolbar click, because the form appears during
        ' PerformClick and, if shown modally, the click returns only after the form closes.
        Using TestTools.WhenShown(Of Global.Ellaza.SetupForm)(Sub(d)
                                                               ' While the range-mark box is still empty, the form
                                                               ' is treated as not yet loaded and the work is
                                                               ' skipped.
                                                               If d.txtInterval.Text = "" Then Return
                                                               work(d)
                                                               ' The work may already have closed the form, for
                                                               ' example through btnClose, so Close is called only
                                                               ' when the form is still visible.
                                                               If d.Visible Then d.Close()
                                                           End Sub)
            f.SetupButton.PerformClick()
        End Using
    End Sub

    ''' <summary>Exports the settings from Setup's Export form to the file, with every group ticked or none.</summary>
    Private Sub ExportSettings(ByVal f As Global.Ellaza.Ellaza, ByVal file As String, ByVal tickAll As Boolean)
        Using TestTools.WhenShown(Of Global.Ellaza.frmExport)(Sub(d)
                                                               ' With tickAll False no group is ticked, which the
                                                               ' export test relies on to check that groups are
                                                               ' left out.
                                                               If tickAll Then d.btnSelectAll.PerformClick()
                                                               d.btnExport.PerformClick()
                                                           End Sub)
            ' The file answer wraps InSetup, so it is already in place when Setup's Export button
            ' opens frmExport and that form's export asks for a path.
            Using TestTools.AnswerFileDialog(file)
                InSetup(f, Sub(d) d.btnExport.PerformClick())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SetupSavesTheChangedSettings()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        ' The current value is flipped, so the test sees a real change whichever way the setting
        ' starts.
        Dim mph As Boolean = Not CurrentSetupSettings.WindSpeedMPH
        InSetup(f, Sub(d)
                       d.rdoMPH.Checked = mph
                       d.btnClose.PerformClick()
                   End Sub)
        Assert.Equal(mph, CurrentSetupSettings.WindSpeedMPH)
        ' Boolean.ToString gives "True" or "False", so it is lowered to match the XML. For
        ' example, True becomes "<WindSpeedMPH>true</WindSpeedMPH>".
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
        ' The setting is flipped back after the export, so CurrentSetupSettings can only end up
        ' equal to exported if the import really reads the file.
        InSetup(f, Sub(d)
                       d.rdoMPH.Checked = Not exported
                       d.btnClose.PerformClick()
                   End Sub)
        Using TestTools.AnswerFileDialog(xml)
            InSetup(f, Sub(d)
                           d.btnImport.PerformClick()
                           d.btnClose.PerformClick()
                       End Sub)
        End Using
        ' Success is checked through the message the import raises, as recorded by the host.
        Assert.Contains(_host.Messages, Function(m) m.StartsWith("Settings have been successfully imported"))
        Assert.Equal(exported, CurrentSetupSettings.WindSpeedMPH)
    End Sub

    <Fact>
    Public Sub ExportLeavesOutUntickedGroupsAndStillImports()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim xml As String = Path.Combine(_host.DataRoot, "no-groups.xml")
        ExportSettings(f, xml, False)
        ' With no group ticked the export has no TimeLines element, yet top-level values such as
        ' UseAutoStatusCheck are still written, here as false.
        Assert.DoesNotContain("<TimeLines>", File.ReadAllText(xml))
        Assert.Contains("<UseAutoStatusCheck>false</UseAutoStatusCheck>", File.ReadAllText(xml))
        Using TestTools.AnswerFileDialog(xml)
            InSetup(f, Sub(d) d.btnImport.PerformClick())
        End Using
        Assert.Contains(_host.Messages, Function(m) m.StartsWith("Settings have been successfully imported"))
    End Sub

    <Fact>
    Public Sub ImportOfAFileThatIsNotSettingsKeepsTheSettings()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim xml As String = Path.Combine(_host.DataRoot, "not-settings.xml")
        ' The file is well-formed XML, but its root is not settingsImportExport.
        File.WriteAllText(xml, "<Links />")
        Dim mph As Boolean = CurrentSetupSettings.WindSpeedMPH, schedule As Integer = CurrentSetupSettings.DownLoadScheduleTime
        Using TestTools.AnswerFileDialog(xml)
            InSetup(f, Sub(d) d.btnImport.PerformClick())
        End Using
        Assert.Equal(mph, CurrentSetupSettings.WindSpeedMPH)
        Assert.Equal(schedule, CurrentSetupSettings.DownLoadScheduleTime)
    End Sub

    <Fact>
    Public Sub SetDefaultMapsTakesTheMapsCurrentExtent()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        ' Both values are held as references. The wait below ends only when MapStandardExtent is
        ' replaced by a different object, not when the old one is changed.
        Dim full As Object = MapStandardExtent, view As Object = f.StormMap.CurrentExtent
        Try
            ' The arguments are upper-left X and Y, then lower-right X and Y, so the view runs
            ' from (-97.5, 33.5) to (-77.5, 21.5).
            f.StormMap.CurrentExtent = New ThinkGeo.MapSuite.Core.RectangleShape(-97.5, 33.5, -77.5, 21.5)
            Using TestTools.WhenShown(Of Global.Ellaza.SetDefaultMapsForm)(Sub(d)
                                                                            d.FullSizeMapButton.PerformClick()
                                                                            d.ExitButton.PerformClick()
                                                                        End Sub)
                TestTools.Choose(f.ActiveSettingsTreeView, "Set Default Maps...")
                TestTools.WaitFor(Function() MapStandardExtent IsNot full, 3)
            End Using
            ' The assertion compares the upper-left X (-97.5) and the lower-right Y (21.5) with
            ' the view set above.
            Assert.Equal({-97.5, 21.5}, {MapStandardExtent.UpperLeftPoint.X, MapStandardExtent.LowerRightPoint.Y})
        Finally
            ' Restored in Finally so a failed assertion cannot leave a shrunken default extent or
            ' a moved view for the other tests.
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
            ' The old-style file has two known elements and RetiredSetting, which the current
            ' layout lacks.
            File.WriteAllText(xml, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<settingsImportExport>" & vbCrLf &
                              "  <WindSpeedMPH>true</WindSpeedMPH>" & vbCrLf & "  <DownLoadScheduleTime>60</DownLoadScheduleTime>" & vbCrLf &
                              "  <RetiredSetting>7</RetiredSetting>" & vbCrLf & "</settingsImportExport>")
            Global.Ellaza.SettingsFileConverter.ConvertSettingsFile()
            Assert.True(CurrentSetupSettings.WindSpeedMPH)
            Assert.Equal(60, CurrentSetupSettings.DownLoadScheduleTime)
            ' Settings the old file lacked are written with their defaults.
            Assert.Contains("<Range_Mark>", File.ReadAllText(xml))
            ' The converter leaves no tempSettings.xml behind in AppData.
            Assert.False(File.Exists(Path.Combine(_host.AppData, "tempSettings.xml")))
        Finally
            ' Both the file and the in-memory object are put back at once, before Dispose, because
            ' the converter replaced both.
            File.WriteAllText(xml, saved)
            CurrentSetupSettings = settings
        End Try
    End Sub

    <Fact>
    Public Sub ClosingTheProgramBacksUpTheConfigFiles()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        ' The backup is deleted first, so the comparison can only pass if closing writes it again.
        Dim backup As String = Path.Combine(_host.AppData, "backup", "comms.cfg")
        File.Delete(backup)
        ' The handlers of the form's Closed event, as closing the program runs them (the shared form itself stays open
        ' for the other tests, so Form.OnFormClosed, which also takes it off the open forms, is not called).
        Dim key As FieldInfo = If(GetType(Form).GetField("FormClosedEvent", BindingFlags.NonPublic Or BindingFlags.Static), GetType(Form).GetField("EVENT_FORMCLOSED", BindingFlags.NonPublic Or BindingFlags.Static))
        ' Component.Events is a non-public property read by reflection. It holds the form's
        ' handlers, keyed by the static object found above.
        Dim events As System.ComponentModel.EventHandlerList = CType(GetType(System.ComponentModel.Component).GetProperty("Events", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), System.ComponentModel.EventHandlerList)
        ' The combined FormClosed delegate is invoked directly with UserClosing, which runs each
        ' registered handler in turn.
        CType(events(key.GetValue(Nothing)), FormClosedEventHandler).Invoke(f, New FormClosedEventArgs(CloseReason.UserClosing))
        Assert.Equal(File.ReadAllText(Path.Combine(_host.AppData, "comms.cfg")), File.ReadAllText(backup))
    End Sub

    <Fact>
    Public Sub ConverterGoesOnWithTheDefaultsWhenTheSettingsFileIsCutShort()
        _host.MainForm()
        Dim xml As String = Path.Combine(_host.AppData, "UserSettings.xml")
        Dim saved As String = File.ReadAllText(xml), settings As Global.Ellaza.settingsImportExport = CurrentSetupSettings
        Try
            ' The file stops inside DownLoadScheduleTime, with no closing tags, so it cannot be
            ' read as XML.
            File.WriteAllText(xml, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<settingsImportExport>" & vbCrLf &
                              "  <WindSpeedMPH>true</WindSpeedMPH>" & vbCrLf & "  <DownLoadScheduleTime>60")
            Global.Ellaza.SettingsFileConverter.ConvertSettingsFile()
            ' The 60 in the cut file is not taken. The value equals the default of a freshly
            ' constructed settings object.
            Assert.Equal(New Global.Ellaza.settingsImportExport().DownLoadScheduleTime, CurrentSetupSettings.DownLoadScheduleTime)
        Finally
            File.WriteAllText(xml, saved)
            CurrentSetupSettings = settings
        End Try
    End Sub
End Class
