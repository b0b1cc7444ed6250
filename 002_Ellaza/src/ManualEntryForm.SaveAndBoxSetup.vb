' Saves a manually entered storm advisory, starts a new storm record, clears the input masks,
' attaches focus and key handlers to the input boxes, finds an input box by tab index, and builds
' a day of hourly local times with zone suffixes. SaveData copies the current record's stored
' arrays into temp arrays and runs CheckInputData, which decides DataIsOk. Only then does it call
' GetAdvisoryData and refresh the main form's storms, tree, map and advisory text.
' AddControlHandlers and GetInputBox share the CurrentContainer field: the handler setup leaves it
' pointing at GroupBox1 when that box has controls, and GetInputBox searches whatever container it
' holds. ComputeNext24Hours fills the Next24HrsDateTime and Next24HrsDateTimeSuffix arrays for the
' given day, using either the machine's zone or the optional zone settings.
Partial Public Class ManualEntryForm
    Inherits HurrevacBaseForm

    Private Sub SaveData()

        Dim ThisFileName As String
        Dim ok As Boolean
        Dim ret As Integer
        Dim tempFcstKtInt As Integer
        Dim tempFcstKtChar As String
        Dim i As Short
        Dim tempstr As String = ""


        ' Cleared first so a True left over from an earlier save cannot let this one through;
        ' within this method only CheckInputData can set it back to True.
        DataIsOk = False


        ''populate the temp probabilities, watch/warn type, basin cross reference and from/to locations arrays
        If ProbsEdited = False Then
            ' Stored probabilities 1 to 63 replace the temp ones only when the user has not edited
            ' them, so edited values in TempProbability survive into the save.
            For i = 1 To 63
                TempProbability(i) = AdvisoryTemp(CurrentStormThisRecord).Probability(i)
            Next
        End If
        ' Eleven entries, indices 0 to 10, of watch/warning type, from and to locations and basin
        ' are always refreshed from the stored record, whether or not anything was edited.
        For i = 0 To 10
            TempWWType(i) = AdvisoryTemp(CurrentStormThisRecord).WatchWarnType(i)
            TempFromLoc(i) = AdvisoryTemp(CurrentStormThisRecord).FromLoc(i)
            TempToLoc(i) = AdvisoryTemp(CurrentStormThisRecord).ToLoc(i)
            TempBasinNum(i) = AdvisoryTemp(CurrentStormThisRecord).Basin(i)
        Next i


        'Call the CheckInputData sub
        CheckInputData()

        If DataIsOk = True Then
            ' The path joins the data directory and the trimmed label text, e.g. a label of "
            ' ABC.stm " gives CurrentDataDir & "\ABC.stm".
            ThisFileName = CurrentDataDir & "\" & Trim(FilenameLabel.Text)

            GetAdvisoryData(ThisFileName)
            ' On a computation error the method leaves before the refresh, so
            ' ManualDataEntryEdited and ProbsEdited stay as they were and the edits still count as
            ' unsaved.
            If ErrorFoundInStormComputation Then
                Exit Sub
            End If

            FcstHour = 0
            ' The decrement, clamp and increment together leave a record of 1 or more unchanged
            ' and raise 0 or less to 1, e.g. 5 becomes 4, then 5; 1 becomes 0, then 1 again.
            CurrentStormThisRecord -= 1
            If (CurrentStormThisRecord < 0) Then CurrentStormThisRecord = 0

            CurrentStormThisRecord += 1
            ' With the active storms shown, they are read again from their files and the status and
            ' tree rebuilt, as Update Now does, so the tree, the storm and the map show the advisory
            ' that was just saved.
            If activeStorms.Display Then
                My.Forms.Ellaza.ReloadActiveStorms()
                My.Forms.Ellaza.InitializeTreeViews(False)
            End If
            ' The map is redrawn whether or not the active storms are shown.
            My.Forms.Ellaza.StormMap.Refresh()

            ' When both shape flags are True, the archive assignment on the next line runs second
            ' and its advisory number is the one kept; both read from the row at
            ' CurrentStormThisRecord.
            If ActiveStormShapesAreLoaded = True Then SelectedStorm.AdvisoryNumber = AdvisoryStats(SelectedStorm.ActiveIndex, CurrentStormThisRecord).AdvisoryNumber
            If ArchiveStormShapesAreLoaded = True Then SelectedStorm.AdvisoryNumber = ArchiveAdvisoryStats(SelectedStorm.ArchiveIndex, CurrentStormThisRecord).AdvisoryNumber

            ' Runs after the advisory number is updated, so the "pub" text is loaded for the
            ' advisory just saved.
            My.Forms.Ellaza.LoadArchiveAdvisoryText("pub")
            ' Both flags are cleared only after a successful save; with ProbsEdited False, the
            ' next save copies the probabilities from the stored record again.
            ManualDataEntryEdited = False
            ProbsEdited = False

        End If

    End Sub

    Private Sub CreateNewStorm()

        Dim NewStormName As String
        Dim NewStormAdvyNum As String

        ' InputBox returns an empty string on Cancel, so Cancel and a blank name both leave the
        ' form untouched.
        NewStormName = InputBox("Enter New Storm Name", "New Storm").Trim
        If NewStormName.Length = 0 Then Exit Sub

        NewStormAdvyNum = InputBox("Enter Starting Advisory Number", "New Storm").Trim
        ' A non-numeric or cancelled advisory number also exits before anything changes, even
        ' though a name was already entered.
        If Not IsNumeric(NewStormAdvyNum) Then Exit Sub

        StormNameLabel.Text = NewStormName
        ' The file name is the storm name, an underscore, the selected year and ".stm";
        ' AdvyYearCombo must have a selected value, since ToString is called on it.
        FilenameLabel.Text = NewStormName & "_" & AdvyYearCombo.SelectedValue.ToString & ".stm"
        ' The advisory list is reduced to the single new number and that entry is selected.
        AdvisoryNumberCombo.Items.Clear()
        AdvisoryNumberCombo.Items.Add(NewStormAdvyNum)
        AdvisoryNumberCombo.SelectedIndex = 0
        ClearInputBoxes()
        ' CurrentPress is cleared separately after ClearInputBoxes.
        CurrentPress.Text = String.Empty

    End Sub

    Private Sub SetMasks()

        ' An empty Mask on a MaskedTextBox applies no mask, so every box below accepts free text
        ' and checking is left to CheckInputData.
        Dim tempmask As String = ""

        'initialize the masks on the textboxes
        InitLat.Mask = tempmask
        Fcst12Lat.Mask = tempmask
        Fcst24Lat.Mask = tempmask
        Fcst36Lat.Mask = tempmask
        Fcst48Lat.Mask = tempmask
        Fcst72Lat.Mask = tempmask
        Fcst96Lat.Mask = tempmask
        Fcst120Lat.Mask = tempmask

        tempmask = ""
        InitLon.Mask = tempmask
        Fcst12Lon.Mask = tempmask
        Fcst24Lon.Mask = tempmask
        Fcst36Lon.Mask = tempmask
        Fcst48Lon.Mask = tempmask
        Fcst72Lon.Mask = tempmask
        Fcst96Lon.Mask = tempmask
        Fcst120Lon.Mask = tempmask

        CurrentPress.Mask = ""

        tempmask = ""
        MaxWindInit.Mask = tempmask
        MaxWind12.Mask = tempmask
        MaxWind24.Mask = tempmask
        MaxWind36.Mask = tempmask
        MaxWind48.Mask = tempmask
        MaxWind72.Mask = tempmask
        MaxWind96.Mask = tempmask
        MaxWind120.Mask = tempmask

        ' The wind-radius boxes run only from the initial time through 72 hours, unlike the
        ' position and wind boxes, which go to 120.
        Init34KtRangeNE.Mask = tempmask
        F12Hr34KtRangeNE.Mask = tempmask
        F24Hr34KtRangeNE.Mask = tempmask
        F36Hr34KtRangeNE.Mask = tempmask
        F48Hr34KtRangeNE.Mask = tempmask
        F72Hr34KtRangeNE.Mask = tempmask

        Init34KtRangeSE.Mask = tempmask
        F12Hr34KtRangeSE.Mask = tempmask
        F24Hr34KtRangeSE.Mask = tempmask
        F36Hr34KtRangeSE.Mask = tempmask
        F48Hr34KtRangeSE.Mask = tempmask
        F72Hr34KtRangeSE.Mask = tempmask

        Init34KtRangeSW.Mask = tempmask
        F12Hr34KtRangeSW.Mask = tempmask
        F24Hr34KtRangeSW.Mask = tempmask
        F36Hr34KtRangeSW.Mask = tempmask
        F48Hr34KtRangeSW.Mask = tempmask
        F72Hr34KtRangeSW.Mask = tempmask

        Init34KtRangeNW.Mask = tempmask
        F12Hr34KtRangeNW.Mask = tempmask
        F24Hr34KtRangeNW.Mask = tempmask
        F36Hr34KtRangeNW.Mask = tempmask
        F48Hr34KtRangeNW.Mask = tempmask
        F72Hr34KtRangeNW.Mask = tempmask

        Init50KtRangeNE.Mask = tempmask
        F12Hr50KtRangeNE.Mask = tempmask
        F24Hr50KtRangeNE.Mask = tempmask
        F36Hr50KtRangeNE.Mask = tempmask
        F48Hr50KtRangeNE.Mask = tempmask
        F72Hr50KtRangeNE.Mask = tempmask

        Init50KtRangeSE.Mask = tempmask
        F12Hr50KtRangeSE.Mask = tempmask
        F24Hr50KtRangeSE.Mask = tempmask
        F36Hr50KtRangeSE.Mask = tempmask
        F48Hr50KtRangeSE.Mask = tempmask
        F72Hr50KtRangeSE.Mask = tempmask

        Init50KtRangeSW.Mask = tempmask
        F12Hr50KtRangeSW.Mask = tempmask
        F24Hr50KtRangeSW.Mask = tempmask
        F36Hr50KtRangeSW.Mask = tempmask
        F48Hr50KtRangeSW.Mask = tempmask
        F72Hr50KtRangeSW.Mask = tempmask

        Init50KtRangeNW.Mask = tempmask
        F12Hr50KtRangeNW.Mask = tempmask
        F24Hr50KtRangeNW.Mask = tempmask
        F36Hr50KtRangeNW.Mask = tempmask
        F48Hr50KtRangeNW.Mask = tempmask
        F72Hr50KtRangeNW.Mask = tempmask

        Init64KtRangeNE.Mask = tempmask
        F12Hr64KtRangeNE.Mask = tempmask
        F24Hr64KtRangeNE.Mask = tempmask
        F36Hr64KtRangeNE.Mask = tempmask
        F48Hr64KtRangeNE.Mask = tempmask
        F72Hr64KtRangeNE.Mask = tempmask

        Init64KtRangeSE.Mask = tempmask
        F12Hr64KtRangeSE.Mask = tempmask
        F24Hr64KtRangeSE.Mask = tempmask
        F36Hr64KtRangeSE.Mask = tempmask
        F48Hr64KtRangeSE.Mask = tempmask
        F72Hr64KtRangeSE.Mask = tempmask

        Init64KtRangeSW.Mask = tempmask
        F12Hr64KtRangeSW.Mask = tempmask
        F24Hr64KtRangeSW.Mask = tempmask
        F36Hr64KtRangeSW.Mask = tempmask
        F48Hr64KtRangeSW.Mask = tempmask
        F72Hr64KtRangeSW.Mask = tempmask

        Init64KtRangeNW.Mask = tempmask
        F12Hr64KtRangeNW.Mask = tempmask
        F24Hr64KtRangeNW.Mask = tempmask
        F36Hr64KtRangeNW.Mask = tempmask
        F48Hr64KtRangeNW.Mask = tempmask
        F72Hr64KtRangeNW.Mask = tempmask


    End Sub

    Private Sub AddControlHandlers()

        'steps thru each control looking for control names that contain combo, lat, lon, press, maxwind or range.
        For Each ctl As Control In Panel1.Controls
            ' ThisControlName is a shared field, lowercased so that each InStr test below matches
            ' regardless of case.
            ThisControlName = LCase(ctl.Name)
            ' InStr returns the match position, and any nonzero position counts as True; Panel1
            ' combo boxes get only focus handlers, with no KeyDown.
            If InStr(ThisControlName, "combo") Then   ' there is no suffix for the control name 
                AddHandler ctl.GotFocus, AddressOf InputBoxes_GotFocus
                AddHandler ctl.LostFocus, AddressOf InputBoxes_LostFocus
            End If
        Next ctl

        For Each ctl As Control In GroupBox1.Controls
            ThisControlName = LCase(ctl.Name)
            ' Set on each pass, so once the loop has run, GroupBox1 is the container that
            ' GetInputBox searches; an empty GroupBox1 leaves CurrentContainer unchanged.
            CurrentContainer = GroupBox1
            ' The tests are independent, so a name that matched both "lat" and "lon" would have
            ' each handler attached twice and would run it twice per event.
            If InStr(ThisControlName, "lat") Then   ' there is no suffix for the control name 
                AddHandler ctl.GotFocus, AddressOf InputBoxes_GotFocus
                AddHandler ctl.LostFocus, AddressOf InputBoxes_LostFocus
                AddHandler ctl.KeyDown, AddressOf InputBoxes_KeyDown
            End If
            If InStr(ThisControlName, "lon") Then   ' there is no suffix for the control name 
                AddHandler ctl.GotFocus, AddressOf InputBoxes_GotFocus
                AddHandler ctl.LostFocus, AddressOf InputBoxes_LostFocus
                AddHandler ctl.KeyDown, AddressOf InputBoxes_KeyDown
            End If
            If InStr(LCase(ThisControlName), "press") Then   ' there is no suffix for the control name 
                AddHandler ctl.GotFocus, AddressOf InputBoxes_GotFocus
                AddHandler ctl.LostFocus, AddressOf InputBoxes_LostFocus
                AddHandler ctl.KeyDown, AddressOf InputBoxes_KeyDown
            End If
        Next ctl

        For Each ctl As Control In GroupBox2.Controls
            ThisControlName = LCase(ctl.Name)
            If InStr(ThisControlName, "maxwind") Then   ' there is no suffix for the control name 
                AddHandler ctl.GotFocus, AddressOf InputBoxes_GotFocus
                AddHandler ctl.LostFocus, AddressOf InputBoxes_LostFocus
                AddHandler ctl.KeyDown, AddressOf InputBoxes_KeyDown
            End If
        Next ctl

        ' GroupBox3, GroupBox4 and GroupBox5 are handled alike, matching on "range".
        For Each ctl As Control In GroupBox3.Controls
            ThisControlName = LCase(ctl.Name)
            If InStr(ThisControlName, "range") Then   ' there is no suffix for the control name 
                AddHandler ctl.GotFocus, AddressOf InputBoxes_GotFocus
                AddHandler ctl.LostFocus, AddressOf InputBoxes_LostFocus
                AddHandler ctl.KeyDown, AddressOf InputBoxes_KeyDown
            End If
        Next ctl

        For Each ctl As Control In GroupBox4.Controls
            ThisControlName = LCase(ctl.Name)
            If InStr(ThisControlName, "range") Then   ' there is no suffix for the control name 
                AddHandler ctl.GotFocus, AddressOf InputBoxes_GotFocus
                AddHandler ctl.LostFocus, AddressOf InputBoxes_LostFocus
                AddHandler ctl.KeyDown, AddressOf InputBoxes_KeyDown
            End If
        Next ctl

        For Each ctl As Control In GroupBox5.Controls
            ThisControlName = LCase(ctl.Name)
            If InStr(ThisControlName, "range") Then   ' there is no suffix for the control name 
                AddHandler ctl.GotFocus, AddressOf InputBoxes_GotFocus
                AddHandler ctl.LostFocus, AddressOf InputBoxes_LostFocus
                AddHandler ctl.KeyDown, AddressOf InputBoxes_KeyDown
            End If
        Next ctl

    End Sub

    'Gets the control reference of the specified tabindex
    Private Sub GetInputBox(ByVal BoxNumber As Short, ByRef ThisBox As MaskedTextBox)

        Try
            ' The loop does not stop at a match, so when several controls share the tab index, the
            ' last one that is not a label or button wins; with no match, ThisBox keeps the value
            ' it was passed.
            For Each obj As Control In CurrentContainer.Controls

                If obj.TabIndex = BoxNumber Then
                    If InStr(LCase(obj.Name), "label") = 0 And InStr(LCase(obj.Name), "btn") = 0 Then
                        ' The control is converted implicitly to MaskedTextBox; a matching control
                        ' of another type throws, and the Catch then returns Nothing, as it also
                        ' does if CurrentContainer is Nothing.
                        ThisBox = obj
                    End If
                End If

            Next obj
        Catch ex As Exception
            'if there is a problem, return a blank control variable
            ThisBox = Nothing
        End Try

    End Sub

    Private Sub ComputeNext24Hours(ByVal Yr As Integer, ByVal Mon As Integer, ByVal Da As Integer, ByVal Tm As Integer)

        Dim FakeDate2 As DateTime


        Dim ts As New TimeSpan
        Dim DaylightStandardTimeZones As Boolean
        Dim ZoneOffset As Integer
        Dim ZoneName As String
        Dim ZoneAbbrev As String
        Dim StandardTimeZoneName As String
        Dim DaylightTimeZoneName As String
        Dim temp As String

        Dim ZoneName1 As String = " "
        Dim TimeSt As String
        Dim ZoneAState As String
        Dim StandardTimeSt As String = " "
        Dim DaylightTimeSt As String = " "
        Dim ZoneAbbrev1 As String = " "
        Dim StandardTimeAbbrev As String = " "
        Dim DaylightTimeAbbrev As String = " "
        Dim ZoneNameSt As String

        Dim AbbrevStr As String
        Dim BLen As Short
        Dim cLen As Short
        Dim A As Short
        Dim B As Short
        Dim alet As String

        Dim DaylightSavingsTimeUsed As Boolean
        Dim ZoneTms() As DateTime


        TimeSt = " "
        A = 0
        B = 0
        StandardTimeAbbrev = " "
        DaylightTimeAbbrev = " "
        ZoneNameSt = " "

        ' The standard and daylight names come from LocalTimeZone unless UseOptionalTimeZone is
        ' set, in which case both become OptionalTimeZoneAbbrev.
        ZoneAbbrev = RTrim(LocalTimeZone.StandardName)
        ZoneTms = New DateTime(23) {}   ' Dimension an array to hold the GMT times.
        DaylightTimeZoneName = RTrim(LocalTimeZone.DaylightName)
        AbbrevStr = " "

        If UseOptionalTimeZone = True Then
            ZoneAbbrev = OptionalTimeZoneAbbrev
            DaylightTimeZoneName = OptionalTimeZoneAbbrev
        End If

        ' The abbreviation is the first letter plus the letter after each space, uppercased, e.g.
        ' "Eastern Standard Time" gives "EST"; only its first letter is used further down.
        StandardTimeAbbrev = UCase(Mid(ZoneAbbrev, 1, 1))
        cLen = Len(ZoneAbbrev)
        For BLen = 1 To cLen
            alet = Mid(ZoneAbbrev, BLen, 1)
            If alet = " " Then
                AbbrevStr = UCase(Mid(ZoneAbbrev, BLen + 1, 1))
                StandardTimeAbbrev = StandardTimeAbbrev & AbbrevStr
            End If

        Next
        DaylightTimeAbbrev = UCase(Mid(DaylightTimeZoneName, 1, 1))

        cLen = Len(DaylightTimeZoneName)
        For BLen = 1 To cLen
            alet = Mid(DaylightTimeZoneName, BLen, 1)
            If alet = " " Then
                AbbrevStr = UCase(Mid(DaylightTimeZoneName, BLen + 1, 1))
                DaylightTimeAbbrev = DaylightTimeAbbrev & AbbrevStr
            End If

        Next


        TimeSt = Trim(Str(Yr))

        ' The date is built from its numeric month, day and year, so the current culture's date
        ' order does not apply; the day starts at midnight.
        FakeDate2 = DateSerial(Yr, Mon, Da)
        'calculate times in GMT first

        ZoneTms(0) = DateAdd("h", 0, FakeDate2)
        ' The loop steps hour by hour from midnight of the given day, B = 0 to 23.
        FakeDate2 = ZoneTms(0)
        For B = 0 To 23
            ZoneTms(B) = DateAdd("h", (B + 0), FakeDate2)

            ' Daylight saving is checked at each hour, so a day that crosses a changeover gets
            ' mixed suffixes.
            DaylightSavingsTimeUsed = LocalTimeZone.IsDaylightSavingTime(ZoneTms(B))
            ts = LocalTimeZone.GetUtcOffset(ZoneTms(B))
            ' Only whole hours are kept, so an offset of +05:30 gives 5.
            ZoneOffset = ts.Hours

            If UseOptionalTimeZone = True Then

                If DaylightSavingsTimeUsed = True Then
                    ' Which optional offset applies depends on whether the machine's own zone is
                    ' on daylight time at that hour.
                    ZoneOffset = OptionalTimeZoneDaylightOffset
                Else
                    ZoneOffset = OptionalTimeZoneStandardOffset
                End If

            End If

            ' Each entry is midnight plus B plus the offset, e.g. with offset -5, B = 0 gives
            ' 19:00 on the previous day and B = 23 gives 18:00 on the given day.
            Next24HrsDateTime(B) = DateAdd("h", B + ZoneOffset, ZoneTms(0))

            If DaylightSavingsTimeUsed = True Then
                ' The suffix is the first letter of the daylight abbreviation plus "DT", e.g.
                ' "EDT".
                Next24HrsDateTimeSuffix(B) = Mid(DaylightTimeAbbrev, 1, 1) & "DT"
                'kludge to work around an error in Windows 7 time zone data
                'where the Tonga Pacific time zone doesn't reflect Daylight Savings time
                If ZoneOffset = -10 Then
                    ' With an offset of -10 the suffix is forced to "ST" even during daylight
                    ' time.
                    Next24HrsDateTimeSuffix(B) = Mid(DaylightTimeAbbrev, 1, 1) & "ST"
                End If
            Else
                ' Standard-time hours get the first letter of the standard abbreviation plus "ST",
                ' e.g. "EST".
                Next24HrsDateTimeSuffix(B) = Mid(StandardTimeAbbrev, 1, 1) & "ST"
            End If

        Next B

        'Finished with the time conversion stuff.
    End Sub

End Class
