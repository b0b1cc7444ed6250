Imports Ellaza.A_PublicSubs

<Collection("Program")>
Public Class StormFileTests
    Private ReadOnly _host As ProgramHost

    Public Sub New(ByVal host As ProgramHost)
        _host = host
    End Sub

    ''' <summary>A made-up NHC forecast/advisory text in the layout the decoder reads.</summary>
    Private Const ForecastAdvisory As String = "ZCZC MIATCMAT1 ALL
TTAA00 KNHC DDHHMM

HURRICANE ZELDA FORECAST/ADVISORY NUMBER  12
NWS NATIONAL HURRICANE CENTER MIAMI FL       AL992026
2100 UTC SAT AUG 22 2026

HURRICANE CENTER LOCATED NEAR 25.4N  71.2W AT 22/2100Z
PRESENT MOVEMENT TOWARD THE WEST-NORTHWEST OR 290 DEGREES AT  12 KT
ESTIMATED MINIMUM CENTRAL PRESSURE  965 MB
MAX SUSTAINED WINDS  90 KT WITH GUSTS TO 110 KT.
64 KT....... 25NE  20SE  15SW  20NW.
50 KT....... 60NE  50SE  40SW  50NW.
34 KT.......120NE 100SE  80SW 100NW.

FORECAST VALID 23/0600Z 26.5N  73.0W
MAX WIND  95 KT...GUSTS 115 KT.

FORECAST VALID 23/1800Z 27.8N  75.1W
MAX WIND 100 KT...GUSTS 120 KT.
$$
FORECASTER EXAMPLE
NNNN
"

    Private Function AppFile(ByVal name As String) As String
        Return Path.Combine(_host.AppData, name)
    End Function

    ''' <summary>Shows the active storm as the user clicks it in the Current tree.</summary>
    Private Function ShowTalon() As Global.Ellaza.Ellaza
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        TestTools.UpdateNow(f, True)
        f.ActiveAndArchiveTab.SelectedIndex = 0
        TestTools.Choose(f.ActiveTreeView, "TALON")
        Return f
    End Function

    ''' <summary>One .stm advisory line: each value is the character whose code is the value + 32.</summary>
    Private Shared Function StmLine(ParamArray ByVal values() As Integer) As String
        Return String.Concat(values.Select(Function(v) Chr(v + 32)))
    End Function

    <Theory>
    <InlineData(1, 90, 25.47, 80.25)>
    <InlineData(5, 100, 25.47, 279.75)>
    <InlineData(8, 120, -25.47, 279.75)>
    Public Sub AdvisoryLineDecodesItsFieldsByPosition(ByVal status As Integer, ByVal wind As Integer, ByVal lat As Double, ByVal lon As Double)
        _host.MainForm()
        Dim f As String = Path.Combine(_host.DataRoot, "TEST_2025.stm")
        ' type 3 (suffix A), advisory 12, status, 8/20 18Z, pressure 9|85, wind, 25.47 / 80.25, 64-kt NE radius 20 (x5)
        Microsoft.VisualBasic.FileSystem.FileOpen(9, f, OpenMode.Output)
        Microsoft.VisualBasic.FileSystem.PrintLine(9, "TESTER")
        Microsoft.VisualBasic.FileSystem.PrintLine(9, "")
        Microsoft.VisualBasic.FileSystem.PrintLine(9, StmLine(3, 12, status, 8, 20, 18, 9, 85, wind, 25, 47, 80, 25, 20))
        Microsoft.VisualBasic.FileSystem.FileClose(9)
        Global.Ellaza.mod_MapRoutines.GetAdvisoryData(f)
        Assert.Equal(1, CInt(CurrentStormTotalRecords))
        With Advisory1(1)
            Assert.Equal("TESTER      ", .StormName)
            Assert.Equal(2025, CInt(.AdvyYear))
            Assert.Equal(12, CInt(.AdvyNumber))
            Assert.Equal("A", .AdvySuffix)
            Assert.Equal(985, CInt(.AdvyPress))
            Assert.Equal(wind, CInt(.InitMaxWind))
            Assert.Equal(lat, CDbl(.InitLat), 2)
            Assert.Equal(lon, CDbl(.InitLon), 2)
            Assert.Equal(100, CInt(.Init64NE))
        End With
    End Sub

    <Fact>
    Public Sub StormFileWriterKeepsEveryFieldTheReaderDecodes()
        _host.MainForm()
        Dim source As String = Path.Combine(_host.RepoRoot, "stubs/datahost/site/STMFiles/Atlantic/TALON_2026.stm")
        Global.Ellaza.mod_MapRoutines.GetAdvisoryData(source)
        For i As Integer = 0 To CurrentStormTotalRecords : AdvisoryTemp(i) = Advisory1(i) : Next
        Dim basin As Short = DefaultBasin
        DefaultBasin = StormBasin.Atlantic
        Dim written As String = Path.Combine(_host.DataRoot, "TALON_COPY_2026.stm")
        Try
            Call New Global.Ellaza.ManualEntryForm().WriteCurrentDataToDisk(written)
        Finally
            DefaultBasin = basin
        End Try
        ' Through the storm speed (position 253) the lines are the same; the wind-probability block is rebuilt.
        Dim a() As String = File.ReadAllLines(source), b() As String = File.ReadAllLines(written)
        Assert.Equal(a.Length, b.Length)
        For i As Integer = 1 To a.Length - 1
            Assert.Equal(Left(a(i), 253), Left(b(i), 253))
        Next
        Global.Ellaza.mod_MapRoutines.GetAdvisoryData(written)
        Assert.Equal({40, 30}, {CInt(Advisory1(3).WindProb34kt(1)), CInt(Advisory1(3).WindProb34kt(2))})
    End Sub

    ''' <summary>Opens the decoder from the settings tree and decodes the advisory text file, as the user does.</summary>
    Private Shared Sub Decode(ByVal f As Global.Ellaza.Ellaza, ByVal text As String)
        UseFromTree(Of Global.Ellaza.DecodeForm)(f, "Advy Decoder...", Sub(d)
                                                                          d.FAText.Text = text
                                                                          d.DecodeBtn.PerformClick()
                                                                      End Sub)
    End Sub

    ''' <summary>Opens a form from the settings tree item, acts on it and closes it if it is still open, as the user does.</summary>
    Private Shared Sub UseFromTree(Of T As Windows.Forms.Form)(ByVal f As Global.Ellaza.Ellaza, ByVal item As String, ByVal act As Action(Of T))
        Using TestTools.WhenShown(Of T)(Sub(d)
                                         act(d)
                                         If d.Visible Then d.Close()
                                     End Sub)
            TestTools.Choose(f.ActiveSettingsTreeView, item)
        End Using
    End Sub

    <Fact>
    Public Sub DecoderWritesTheForecastAdvisoryAsAnExerciseStormRecord()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim text As String = Path.Combine(_host.DataRoot, "zelda12.txt")
        File.WriteAllText(text, ForecastAdvisory.Replace(vbLf, vbCrLf))
        Dim stm As String = AppFile("ExerciseSTMFiles/Atlantic/Z_2026.STM")
        File.Delete(stm)
        Decode(f, text)
        Assert.Contains(_host.Messages, Function(m) m.Contains("Z_2026.STM") AndAlso m.Contains("was saved"))
        Global.Ellaza.mod_MapRoutines.GetAdvisoryData(stm)
        With Advisory1(1)
            Assert.Equal("ZELDA       ", .StormName)
            Assert.Equal(12, CInt(.AdvyNumber))
            Assert.Equal("8/22 21Z", .AdvyMonth & "/" & .AdvyDate & " " & .AdvyTimeZ & "Z")
            Assert.Equal(965, CInt(.AdvyPress))
            Assert.Equal(90, CInt(.InitMaxWind))
            Assert.Equal(25.4, CDbl(.InitLat), 2)
            Assert.Equal(71.2, CDbl(.InitLon), 2)
            Assert.Equal({25, 60, 120}, {CInt(.Init64NE), CInt(.Init50NE), CInt(.Init34NE)})
            Assert.Equal(26.5, CDbl(.F12HrLat), 2)
            Assert.Equal(95, CInt(.F12HrMaxWind))
        End With
    End Sub

    <Fact>
    Public Sub DecoderNamesTheItemItCannotFind()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim text As String = Path.Combine(_host.DataRoot, "zelda12-nodate.txt")
        File.WriteAllText(text, ForecastAdvisory.Replace("NWS NATIONAL HURRICANE CENTER MIAMI FL       AL992026" & vbLf & "2100 UTC SAT AUG 22 2026" & vbLf, "").Replace(vbLf, vbCrLf))
        Decode(f, text)
        Assert.Contains("There was an error AdvyMonth in decoding", _host.Messages)
    End Sub

    ''' <summary>Opens Manual Edit from the settings tree, makes the edit and saves it, as the user does.</summary>
    Private Shared Sub SaveManualEdit(ByVal f As Global.Ellaza.Ellaza, ByVal edit As Action(Of Global.Ellaza.ManualEntryForm))
        UseFromTree(Of Global.Ellaza.ManualEntryForm)(f, "Manual Edit...", Sub(d)
                                                                              edit(d)
                                                                              d.SaveButton.PerformClick()
                                                                          End Sub)
    End Sub

    <Fact>
    Public Sub ManualEditSavesTheEditedAdvisoryIntoTheStormFile()
        SaveManualEdit(ShowTalon(), Sub(d) d.MaxWindInit.Text = "80")
        Global.Ellaza.mod_MapRoutines.GetAdvisoryData(AppFile("STMFiles/Atlantic/TALON_2026.stm"))
        Assert.Equal(80, CInt(Advisory1(3).InitMaxWind))
    End Sub

    <Fact>
    Public Sub ManualEditAddsTheAdvisoryOfATypedNumber()
        Try
            SaveManualEdit(ShowTalon(), Sub(d)
                                            d.AdvisoryNumberCombo.Text = "4"
                                            d.AdvyDateCombo.SelectedIndex -= 1
                                        End Sub)
            ' The same session shows the saved advisory: in the tree, in the storm and on the map.
            Dim f As Global.Ellaza.Ellaza = _host.MainForm()
            Assert.NotNull(TestTools.NodeWith(f.ActiveTreeView.Nodes, "TALON #4"))
            Assert.Equal(4, activeStorms.SelectedStorm.SelectedAdvisory.AdvisoryNumber)
            Assert.NotEmpty(Features(f.StormMap, "TALON_4_"))
            Global.Ellaza.mod_MapRoutines.GetAdvisoryData(AppFile("STMFiles/Atlantic/TALON_2026.stm"))
            ' Advisory 4 is added a day after advisory 3, which keeps its own date; its 75 kt make it a hurricane (3).
            Assert.Equal({1, 2, 3, 4}, Enumerable.Range(1, CInt(CurrentStormTotalRecords)).Select(Function(i) CInt(Advisory1(i).AdvyNumber)))
            Assert.Equal(CInt(Advisory1(3).AdvyDate) + 1, CInt(Advisory1(4).AdvyDate))
            Assert.Equal(3, CInt(Advisory1(4).StatusOfStorm))
        Finally
            ShowTalon()
        End Try
    End Sub

    <Fact>
    Public Sub ManualEditRefusesAnEmptyPositionOrAdvisoryNumber()
        Dim f As Global.Ellaza.Ellaza = ShowTalon()
        Dim stm As String = AppFile("STMFiles/Atlantic/TALON_2026.stm")
        Dim before As String = File.ReadAllText(stm)
        ' An empty position; an empty advisory number, on a day before advisory 1 (so that no other check stops the save).
        For Each blank As Action(Of Global.Ellaza.ManualEntryForm) In New Action(Of Global.Ellaza.ManualEntryForm)() {Sub(d) d.InitLat.Text = "",
                Sub(d)
                    d.AdvisoryNumberCombo.Text = ""
                    d.AdvyDateCombo.SelectedIndex += 2
                End Sub}
            Dim stayedOpen As Boolean = False
            UseFromTree(Of Global.Ellaza.ManualEntryForm)(f, "Manual Edit...", Sub(d)
                                                                                  blank(d)
                                                                                  d.SaveButton.PerformClick()
                                                                                  stayedOpen = d.Visible
                                                                              End Sub)
            Assert.True(stayedOpen)
            Assert.Equal(before, File.ReadAllText(stm))
        Next
        Assert.Contains(_host.Messages, Function(m) m.StartsWith("There are some missing storm positions"))
        Assert.Contains("You haven't entered an Advisory Number!", _host.Messages)
    End Sub

    <Fact>
    Public Sub ProgrammerToolsRefuseAWrongPassPhrase()
        Dim f As Global.Ellaza.Ellaza = ShowTalon()
        Dim asked As Integer
        Using TestTools.WhenShown(Of Global.Ellaza.PermitForm)(Sub(p)
                                                                asked += 1
                                                                If asked = 1 Then
                                                                    p.PasswordTextBox.Text = "not the pass phrase"
                                                                    p.ContinueButton.PerformClick()
                                                                Else
                                                                    p.CancelBtn.PerformClick()
                                                                End If
                                                            End Sub)
            Using TestTools.WhenShown(Of Global.Ellaza.ManualEntryForm)(Sub(d)
                                                                         d.SpecialOptionsButton.PerformClick()
                                                                         d.Close()
                                                                     End Sub)
                TestTools.Choose(f.ActiveSettingsTreeView, "Manual Edit...")
            End Using
        End Using
        ' The wrong phrase is asked again, and cancelling then keeps the tools closed.
        Assert.Equal(2, asked)
        Assert.DoesNotContain(_host.Messages, Function(m) m.StartsWith("Programmer Options"))
    End Sub

    <Fact>
    Public Sub ExerciseWizardSavesTheTrackAsAnExerciseStorm()
        Dim f As Global.Ellaza.Ellaza = ShowTalon()
        Dim shown As Boolean = activeStorms.SelectedStorm.Display
        Dim stm As String = AppFile("ExerciseSTMFiles/Atlantic/XW_2026.stm")
        File.Delete(stm)
        TestTools.Choose(f.ActiveSettingsTreeView, "Exercise Wizard")
        ' Start 20 Aug 2026 at 25N 70W, end two days later at 30N 80W.
        With Global.Ellaza.My.MyProject.Forms.ExerciseForm1
            .MonthList.SelectedIndex = 7 : .DateList.SelectedIndex = 19 : .YearList.SelectedIndex = 26 : .TimeList.SelectedIndex = 0
            .LatText.Text = "25" : .LonText.Text = "70"
            .NextBtn.PerformClick()
        End With
        With Global.Ellaza.My.MyProject.Forms.ExerciseForm2
            .MonthList.SelectedIndex = 7 : .DateList.SelectedIndex = 21 : .YearList.SelectedIndex = 26 : .TimeList.SelectedIndex = 0
            .LatText.Text = "30" : .LonText.Text = "80"
            .NextBtn.PerformClick()
        End With
        Global.Ellaza.My.MyProject.Forms.ExerciseForm3.NextStepBtn.PerformClick()
        With Global.Ellaza.My.MyProject.Forms.ExerciseForm4
            ' Rotated right (clockwise), the north-westward forecast track ends further north.
            Dim lat As Double = Val(.LatText6.Text)
            .RotateRightBtn.PerformClick()
            Assert.True(Val(.LatText6.Text) > lat, .LatText6.Text & " after " & lat)
            .NextStepBtn.PerformClick()
        End With
        ' The last step's map marks each advisory position with a circle, the first at the start.
        Assert.True(HasVertexNear(Features(f.StormMap, "_MapLines").Where(Function(x) TypeOf x.GetShape() Is ThinkGeo.MapSuite.Core.EllipseShape), 25.0, -70.0))
        _host.Answer = "Yes"
        Try
            With Global.Ellaza.My.MyProject.Forms.ExerciseForm5
                .StormNameText.Text = "Wanda"
                .SaveBtn.PerformClick()
            End With
        Finally
            _host.Answer = Nothing
        End Try
        Global.Ellaza.mod_MapRoutines.GetAdvisoryData(stm)
        Assert.Equal("WANDA", Advisory1(1).StormName.Trim)
        Assert.Equal(9, CInt(CurrentStormTotalRecords))
        Assert.Equal(25.0, CDbl(Advisory1(1).InitLat), 1)
        Assert.Equal(30.0, CDbl(Advisory1(9).InitLat), 1)
        Assert.Equal(80.0, CDbl(Advisory1(9).InitLon), 1)
        ' The wizard over, the storms shown before are shown again.
        Assert.True(shown, "shown before the wizard")
        Assert.True(activeStorms.SelectedStorm.Display)
    End Sub

    <Fact>
    Public Sub ExportCopiesTheShownStormToTheChosenFile()
        Dim f As Global.Ellaza.Ellaza = ShowTalon()
        Dim target As String = Path.Combine(_host.DataRoot, "talon-export")
        File.Delete(target & ".stm")
        Using TestTools.AnswerFileDialog(target)
            TestTools.Choose(f.ActiveSettingsTreeView, "Export Plot (.stm)...")
        End Using
        Assert.Equal(File.ReadAllText(AppFile("STMFiles/Atlantic/TALON_2026.stm")), File.ReadAllText(target & ".stm"))
    End Sub

    <Fact>
    Public Sub ImportPutsTheChosenFileIntoTheExerciseBasinFolder()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim source As String = Path.Combine(_host.DataRoot, "IMPORTED_2026.stm")
        File.Copy(Path.Combine(_host.RepoRoot, "stubs/datahost/site/STMFiles/Atlantic/TALON_2026.stm"), source, True)
        File.Delete(AppFile("ExerciseSTMFiles/Atlantic/IMPORTED_2026.stm"))
        Using TestTools.AnswerFileDialog(source)
            TestTools.Choose(f.ActiveSettingsTreeView, "Import Plot (.stm)...")
        End Using
        Assert.Equal(File.ReadAllText(source), File.ReadAllText(AppFile("ExerciseSTMFiles/Atlantic/IMPORTED_2026.stm")))
        Assert.Contains(_host.Messages, Function(m) m.Contains("IMPORTED_2026.stm") AndAlso m.Contains("imported"))
    End Sub

    <Fact>
    Public Sub AddToFavoritesCopiesTheArchivedStorm()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        TestTools.UpdateNow(f, True)
        f.ActiveAndArchiveTab.SelectedIndex = 1
        ' The tree's pop-up items are enabled for a ticked storm only.
        SetChecked(f.ArchiveTreeView, "2024", True)
        SetChecked(f.ArchiveTreeView, "OSWIN", True)
        TestTools.Choose(f.ArchiveTreeView, "Oswin")
        Try
            f.CopyArchiveToAssortedFolder.PerformClick()
            Assert.Contains("OSWIN", File.ReadAllText(AppFile("archive9999.txt")).ToUpper())
            Assert.NotNull(TestTools.NodeWith(TestTools.NodeWith(f.ArchiveTreeView.Nodes, "Favorites").Nodes, "Oswin"))
        Finally
            File.Delete(AppFile("archive9999.txt"))
            f.InitializeArchiveTreeView()
            BackToCurrentStorm(f)
        End Try
    End Sub

    <Fact>
    Public Sub ImportOfAFileTooShortToReadIsReported()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim source As String = Path.Combine(_host.DataRoot, "SHORT_2026.stm")
        File.WriteAllText(source, "SHORT" & vbCrLf)
        _host.Messages.Clear()
        Using TestTools.AnswerFileDialog(source)
            TestTools.Choose(f.ActiveSettingsTreeView, "Import Plot (.stm)...")
        End Using
        Assert.Contains(_host.Messages, Function(m) m.StartsWith("There was an error importing the StormPlot file."))
    End Sub

    ' Job 21: a West Pacific advisory (centre 150.2E) is filed as a West Pacific storm, its initial longitude
    ' stored as its forecast ones are, 360 less the east longitude.
    <Fact>
    Public Sub DecoderStoresAnEastLongitudeAsItsForecastLongitudes()
        Dim f As Global.Ellaza.Ellaza = _host.MainForm()
        Dim text As String = Path.Combine(_host.DataRoot, "zelda12-westpac.txt")
        File.WriteAllText(text, ForecastAdvisory.Replace("25.4N  71.2W", "15.4N 150.2E").Replace("26.5N  73.0W", "16.5N 149.0E").Replace("27.8N  75.1W", "17.8N 147.5E").Replace(vbLf, vbCrLf))
        Dim stm As String = AppFile("ExerciseSTMFiles/WestPac/Z_2026.STM")
        File.Delete(stm)
        Decode(f, text)
        Global.Ellaza.mod_MapRoutines.GetAdvisoryData(stm)
        Assert.Equal({209.8, 211.0}, {Math.Round(CDbl(Advisory1(1).InitLon), 2), Math.Round(CDbl(Advisory1(1).F12HrLon), 2)})
    End Sub

    <Fact>
    Public Sub ExerciseWizardKeepsTheStartTimeAndWritesEveryForecastRadius()
        Dim f As Global.Ellaza.Ellaza = ShowTalon()
        Dim stm As String = AppFile("ExerciseSTMFiles/Atlantic/XV_2026.stm")
        File.Delete(stm)
        TestTools.Choose(f.ActiveSettingsTreeView, "Exercise Wizard")
        ' Start 20 Aug 2026 at the second time of day; step 2 is left back to step 1 and reached again.
        With Global.Ellaza.My.MyProject.Forms.ExerciseForm1
            .MonthList.SelectedIndex = 7 : .DateList.SelectedIndex = 19 : .YearList.SelectedIndex = 26 : .TimeList.SelectedIndex = 1
            .LatText.Text = "25" : .LonText.Text = "70"
            .NextBtn.PerformClick()
        End With
        Global.Ellaza.My.MyProject.Forms.ExerciseForm2.PrevBtn.PerformClick()
        Global.Ellaza.My.MyProject.Forms.ExerciseForm1.NextBtn.PerformClick()
        ' The end, two days later at the fourth time of day: step 2 lists each month once.
        With Global.Ellaza.My.MyProject.Forms.ExerciseForm2
            Assert.Equal(12, .MonthList.Items.Count)
            .MonthList.SelectedIndex = 7 : .DateList.SelectedIndex = 21 : .YearList.SelectedIndex = 26 : .TimeList.SelectedIndex = 3
            .LatText.Text = "30" : .LonText.Text = "80"
            .NextBtn.PerformClick()
        End With
        ' The first advisory is named by the start's time of day.
        With Global.Ellaza.My.MyProject.Forms.ExerciseForm3
            Assert.EndsWith(ExerciseTimeGrp(1), .AdvisoryLabel.Text)
            .NextStepBtn.PerformClick()
        End With
        Global.Ellaza.My.MyProject.Forms.ExerciseForm4.NextStepBtn.PerformClick()
        _host.Answer = "Yes"
        Try
            With Global.Ellaza.My.MyProject.Forms.ExerciseForm5
                .StormNameText.Text = "Vera"
                .SaveBtn.PerformClick()
            End With
        Finally
            _host.Answer = Nothing
        End Try
        Global.Ellaza.mod_MapRoutines.GetAdvisoryData(stm)
        ' The 96 and 120 hour points, of the 72 hour point's category and heading, carry its twelve radii.
        With Advisory1(1)
            Dim at72 As Short() = {.F72Hr64NE, .F72Hr64SE, .F72Hr64SW, .F72Hr64NW, .F72Hr50NE, .F72Hr50SE, .F72Hr50SW, .F72Hr50NW, .F72Hr34NE, .F72Hr34SE, .F72Hr34SW, .F72Hr34NW}
            Assert.Equal(at72, {.F96Hr64NE, .F96Hr64SE, .F96Hr64SW, .F96Hr64NW, .F96Hr50NE, .F96Hr50SE, .F96Hr50SW, .F96Hr50NW, .F96Hr34NE, .F96Hr34SE, .F96Hr34SW, .F96Hr34NW})
            Assert.Equal(at72, {.F120Hr64NE, .F120Hr64SE, .F120Hr64SW, .F120Hr64NW, .F120Hr50NE, .F120Hr50SE, .F120Hr50SW, .F120Hr50NW, .F120Hr34NE, .F120Hr34SE, .F120Hr34SW, .F120Hr34NW})
        End With
    End Sub

    ' Manual Edit in a decimal-comma locale (de-DE): a position typed with a point keeps its tenths when
    ' the box is left, so the save stores it whole.
    <Fact>
    Public Sub ManualEditKeepsTheTenthsOfALeftPositionBoxInADecimalCommaLocale()
        Dim f As Global.Ellaza.Ellaza = ShowTalon()
        Dim lat As Double
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            ' The advisory's own latitude (27.1) is typed again.
            SaveManualEdit(f, Sub(d)
                                  lat = Val(d.InitLat.Text)
                                  d.InitLat.Text = lat.ToString("0.0", Globalization.CultureInfo.InvariantCulture)
                                  d.InitLat.GetType().GetMethod("OnLostFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(d.InitLat, {EventArgs.Empty})
                              End Sub)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Global.Ellaza.mod_MapRoutines.GetAdvisoryData(AppFile("STMFiles/Atlantic/TALON_2026.stm"))
        Assert.Equal(lat, CDbl(Advisory1(3).InitLat), 2)
    End Sub

    ' Position 173 of an advisory line holds the next-cycle flag ("!" is 1), the last of the 63 values from
    ' position 111. TALON's first advisory is issued at 15Z, the start of its cycle: its track is offset 3
    ' hours, or 0 when the flag moves it back a cycle (the earliest the offset goes).
    <Fact>
    Public Sub AdvisoryFlaggedForTheNextCycleMovesItsTrackBackACycle()
        _host.MainForm()
        Dim line As String = File.ReadAllLines(Path.Combine(_host.RepoRoot, "stubs/datahost/site/STMFiles/Atlantic/TALON_2026.stm"))(1)
        Dim storm As New Global.Ellaza.Storm(CType(Nothing, Global.Ellaza.IStormRenderHelper))
        Assert.Equal(3, New Global.Ellaza.Advisory("TALON", 2026, line, storm).Forecasts(0).IssuanceOffset)
        Assert.Equal(0, New Global.Ellaza.Advisory("TALON", 2026, Left(line, 172) & "!" & Mid(line, 174), storm).Forecasts(0).IssuanceOffset)
    End Sub

    ' Manual Edit of an archived storm of one advisory (ZELDA #12, the decoder's exercise storm): after the
    ' save the storm stays at its one advisory, record 1, and shows its number.
    <Fact>
    Public Sub ManualEditOfAOneAdvisoryStormStaysAtThatAdvisory()
        Dim f As Global.Ellaza.Ellaza = ShowTalon()
        Dim text As String = Path.Combine(_host.DataRoot, "zelda12.txt")
        ' The advisory's radii stand at its two forecast points too, so that the save's checks pass.
        Dim at As Integer = ForecastAdvisory.IndexOf(vbLf & "64 KT")
        Dim radii As String = ForecastAdvisory.Substring(at, ForecastAdvisory.IndexOf(vbLf & vbLf, at) - at)
        File.WriteAllText(text, ForecastAdvisory.Replace("115 KT.", "115 KT." & radii).Replace("120 KT.", "120 KT." & radii).Replace(vbLf, vbCrLf))
        File.Delete(AppFile("ExerciseSTMFiles/Atlantic/Z_2026.STM"))
        Decode(f, text)
        f.ActiveAndArchiveTab.SelectedIndex = 1
        Try
            SetChecked(f.ArchiveTreeView, "Exercise", True)
            SetChecked(f.ArchiveTreeView, "Zelda", True)
            SaveManualEdit(f, Sub(d) d.MaxWindInit.Text = "95")
            Assert.Equal({1, 12}, {CInt(CurrentStormThisRecord), CInt(SelectedStorm.AdvisoryNumber)})
        Finally
            SetChecked(f.ArchiveTreeView, "Zelda", False)
            SetChecked(f.ArchiveTreeView, "Exercise", False)
            BackToCurrentStorm(f)
        End Try
    End Sub
End Class
