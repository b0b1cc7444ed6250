' Event handlers for the setup form: county and state selection lists, inundation-map county
' lists, time-zone options, proxy fields, the timeline grid and the apply, close, cancel, export,
' import and restore buttons. Almost every handler sets _changed, and Apply, Close, Cancel and
' Export read it to decide whether to save or to warn about unapplied edits. LoadingBoxes is
' raised while code itself edits a list, so the check and selection handlers ignore events they
' did not cause, and LoadingForm is raised while the form loads its values. County choices are
' written to both TempCountyList and EdgeCoordsArray, keyed by the number in the last five
' characters of a list item, and the state list item is rewritten as "Name (count)". Import saves
' the current settings and time zone into UserSetupSetting and TimeZoneHolder first, and the
' restore button copies them back.
Option Explicit On
Imports Syncfusion.Windows.Forms.Tools
Imports System.Math
Imports System.Xml
Imports System.IO
Imports GemBox.Spreadsheet
Imports System.ComponentModel

Partial Public Class SetupForm
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' ItemCheck fires before the box changes state, so GetItemChecked and CheckedItems.Count below
    ''' still show the old state, and the logic is inverted to match.
    ''' </summary>
    Private Sub CountiesListBox_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles CountiesListBox.ItemCheck
        Dim RecordNumber As Short
        Dim ChangedAbbreviation As String = String.Empty
        Dim NowChecked As Boolean
        Dim TempInundationNameStr As String = String.Empty

        ' Skipped while code fills or bulk-checks the list, so only user clicks update the county
        ' flags and the state count.
        If LoadingBoxes Then Exit Sub

        ChangedAbbreviation = CountiesListBox.Text
        ' The county's record number is the last five characters of the selected item, trimmed;
        ' for example an item ending "   12" gives "12", and a non-numeric tail gives record 0.
        ChangedAbbreviation = Trim(Microsoft.VisualBasic.Right(ChangedAbbreviation, 5))
        TempInundationNameStr = InundationMapListBox.Text

        RecordNumber = CountiesListBox.SelectedIndex
        NowChecked = CountiesListBox.GetItemChecked(RecordNumber)

        Dim TempRecordNum As Short = If(IsNumeric(ChangedAbbreviation), CInt(ChangedAbbreviation), 0)

        '**********************************************************
        'Set Defaultcounty to value currently in list box
        '**********************************************************
        If CountiesListBox.GetItemChecked(RecordNumber) Then
            TempCountyList(TempRecordNum).DefaultCounty = False
            EdgeCoordsArray(TempRecordNum).DefaultCounty = False
        Else
            TempCountyList(TempRecordNum).DefaultCounty = True
            EdgeCoordsArray(TempRecordNum).DefaultCounty = True
        End If

        '*****************************************************************************
        'change the count of listed counties in box next to the state name
        ' ThisSelectedState contains all the checked states when the states box was initially loaded
        '******************************************************************************
        Dim NumCountiesStr As String = ""
        Dim TempNewStateStr As String = ""
        Dim TempStateRecordNumber As Integer = 0
        NumCountiesStr = ThisSelectedState
        ' The state is the one whose trimmed name and " (" start ThisSelectedState. State is
        ' 1-based and NumSelectedThisState is 0-based, hence the "- 1" below.
        For RecCount = 1 To NumStatesWithWindsComputed
            ' A match at position 1 means ThisSelectedState starts with this state's trimmed name
            ' followed by " (", so a name that is only the start of a longer name does not match.
            If InStr(NumCountiesStr, Trim(State(RecCount).Name) & " (") = 1 Then
                TempStateRecordNumber = RecCount    'here is the recordnumber of the "new" state selected by user
                Exit For
            End If
        Next


        '**************************************************************
        'New code to set up the NumSelectedThisState array                         ???
        '**************************************************************
        NumSelectedThisState(TempStateRecordNumber - 1) = CountiesListBox.CheckedItems.Count

        If NowChecked = False Then NumSelectedThisState(TempStateRecordNumber - 1) += 1 Else NumSelectedThisState(TempStateRecordNumber - 1) -= 1

        ' Str puts a leading space before a positive number, so 4 gives the text "Name ( 4)".
        TempNewStateStr = RTrim(State(TempStateRecordNumber).Name) & " (" & Str(NumSelectedThisState(TempStateRecordNumber - 1)) & ")"

        ' Held up while the state item is replaced, so StatesListBox_SelectedIndexChanged does not
        ' call LoadCountiesListBox during the update.
        LoadingBoxes = True

        StatesListBox.Items(StatesListBox.SelectedIndex) = TempNewStateStr

        LoadingBoxes = False
        _changed = True

    End Sub
    Private Sub CustomAbbrevText_GotFocus(sender As Object, e As System.EventArgs) Handles CustomAbbrevText.GotFocus
        CustomAbbrevText.SelectAll()
    End Sub
    ''' <summary>
    ''' Recomputes both offsets from the offset box, not the abbreviation box, each time the
    ''' abbreviation changes. Val gives 0 for text that is not a number, and any value with a
    ''' magnitude of 24 or more is reset to 0; for example "-30" becomes 0 and "-5" stays -5.
    ''' </summary>
    Private Sub CustomAbbrevText_TextChanged(sender As Object, e As System.EventArgs) Handles CustomAbbrevText.TextChanged
        OptionalTimeZoneStandardOffset = CShort(Val(CustomOffsetText.Text))
        OptionalTimeZoneDaylightOffset = CShort(Val(CustomOffsetText.Text))
        If Math.Abs(OptionalTimeZoneStandardOffset) >= 24 Then OptionalTimeZoneStandardOffset = 0
        If Math.Abs(OptionalTimeZoneDaylightOffset) >= 24 Then OptionalTimeZoneDaylightOffset = 0
        _changed = True
    End Sub
    ''' <summary>
    ''' Runs on the custom button's TextChanged event. When the button is checked it takes the
    ''' offsets from the offset box and enables the custom fields; otherwise it disables them.
    ''' </summary>
    Private Sub CustomButton_CheckedChanged(sender As Object, e As System.EventArgs) Handles CustomButton.TextChanged
        If CustomButton.Checked Then
            OptionalTimeZoneStandardOffset = CShort(Val(CustomOffsetText.Text))
            OptionalTimeZoneDaylightOffset = CShort(Val(CustomOffsetText.Text))
            If Math.Abs(OptionalTimeZoneStandardOffset) >= 24 Then OptionalTimeZoneStandardOffset = 0
            If Math.Abs(OptionalTimeZoneDaylightOffset) >= 24 Then OptionalTimeZoneDaylightOffset = 0
            ListTimeRadioButton.Text = "Selected from List below " & CustomButton.Text
            CustomOffsetText.Enabled = True
            CustomAbbrevText.Enabled = True
            CustomOffsetLabel.Enabled = True
            CustomAbbrevLabel.Enabled = True
        Else
            CustomOffsetText.Enabled = False
            CustomAbbrevText.Enabled = False
            CustomOffsetLabel.Enabled = False
            CustomAbbrevLabel.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' The custom abbreviation and offset fields and their labels can only be edited while the
    ''' custom option is checked.
    ''' </summary>
    Private Sub CustomButton_CheckedChanged_1(sender As Object, e As System.EventArgs) Handles CustomButton.CheckedChanged
        CustomAbbrevText.Enabled = CustomButton.Checked
        CustomOffsetText.Enabled = CustomButton.Checked
        CustomAbbrevLabel.Enabled = CustomButton.Checked
        CustomOffsetLabel.Enabled = CustomButton.Checked
        _changed = True
    End Sub
    Private Sub CustomOffsetText_GotFocus(sender As Object, e As System.EventArgs) Handles CustomOffsetText.GotFocus
        CustomOffsetText.SelectAll()
    End Sub
    Private Sub CustomOffsetText_TextChanged(sender As Object, e As System.EventArgs) Handles CustomOffsetText.TextChanged
        ' Partial entries such as "-" or an empty box leave the previous offsets alone. Standard
        ' and daylight offsets get the same value, and a magnitude of 24 or more becomes 0.
        If Not IsNumeric(CustomOffsetText.Text) Then Exit Sub

        OptionalTimeZoneStandardOffset = CShort(Val(CustomOffsetText.Text))
        OptionalTimeZoneDaylightOffset = CShort(Val(CustomOffsetText.Text))
        If Math.Abs(OptionalTimeZoneStandardOffset) >= 24 Then OptionalTimeZoneStandardOffset = 0
        If Math.Abs(OptionalTimeZoneDaylightOffset) >= 24 Then OptionalTimeZoneDaylightOffset = 0
        _changed = True
    End Sub
    Private Sub InundationMapCountiesListBox_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles InundationMapCountiesListBox.ItemCheck
        Dim TempAbbreviationStr As String = ""
        Dim TempNameStr As String = ""

        Dim CurrentCountySelected As Boolean

        ' Ignored while InundationMapListBox_SelectedIndexChanged rebuilds this list.
        ' EvacDataSetupChanged is only raised once the form has finished loading.
        If LoadingBoxes Then Exit Sub

        If Not LoadingForm Then EvacDataSetupChanged = True

        TempAbbreviationStr = InundationMapCountiesListBox.Text
        ' Items are built as "CountyName (code)", so the five characters just before the closing
        ' parenthesis are the code; for example "Name (12345)" gives "12345".
        TempAbbreviationStr = TempAbbreviationStr.Substring(TempAbbreviationStr.Length - 6, 5)
        TempNameStr = InundationMapListBox.Text
        CurrentCountySelected = InundationMapCountiesListBox.GetItemChecked(InundationMapCountiesListBox.SelectedIndex)

        ' AvailableInundationMaps is read from index 1. Every entry whose state and county both
        ' match has its PlugInWanted flag updated.
        For state_recnum = 1 To UBound(AvailableInundationMaps)
            If AvailableInundationMaps(state_recnum).StateName = TempNameStr Then
                If AvailableInundationMaps(state_recnum).County = TempAbbreviationStr Then
                    ' The checked state is read before the click takes effect, so a box that was
                    ' checked is being unchecked and the plug-in is marked as not wanted, and the
                    ' reverse.
                    If CurrentCountySelected = True Then AvailableInundationMaps(state_recnum).PlugInWanted = False Else AvailableInundationMaps(state_recnum).PlugInWanted = True
                End If
            End If
        Next
        _changed = True
    End Sub

    ''' <summary>
    ''' Rebuilds the county list for the chosen state. Each inundation-map entry for that state is
    ''' paired with the first county in EdgeCoordsArray whose CountyFIPS contains the entry's county
    ''' code. The item's check box shows PlugInWanted.
    ''' </summary>
    Private Sub InundationMapListBox_SelectedIndexChanged_1(sender As Object, e As System.EventArgs) Handles InundationMapListBox.SelectedIndexChanged
        'This routine populates the inundation maps named county list
        'it uses the edge listing "EdgeCoordsArray"
        'to set up and array that matches the inundation map data
        ' the Array "AvailableInundationMaps" to obtain the filename

        Dim TempCountyName As String
        Dim ListBoxLine As String
        Dim TempIncludedInMap As Boolean

        Dim CountiesListed As Short
        Dim NumInundationMaps As Short

        Dim StateName As String = InundationMapListBox.Text

        InundationMapCountiesListBox.Items.Clear()
        ' Sorting is turned off while items are added and turned back on afterwards, so the
        ' finished list is sorted once.
        InundationMapCountiesListBox.Sorted = False

        ' Keeps InundationMapCountiesListBox_ItemCheck from acting while items are added with
        ' their check states.
        LoadingBoxes = True
        NumInundationMaps = UBound(AvailableInundationMaps)
        For recnum = 1 To NumInundationMaps
            Dim TempStateNameStr = AvailableInundationMaps(recnum).StateName
            If TempStateNameStr = StateName Then
                'Now we know this state is the One!
                TempCountyName = AvailableInundationMaps(recnum).County
                TempIncludedInMap = AvailableInundationMaps(recnum).PlugInWanted
                For CountyListNumber = 0 To NumCountiesWithWindsComputed - 1
                    ' Only the first matching county is listed for each map entry. A map entry
                    ' with no matching county adds no line and is not counted.
                    If InStr(EdgeCoordsArray(CountyListNumber).CountyFIPS, TempCountyName) <> 0 Then
                        ListBoxLine = EdgeCoordsArray(CountyListNumber).CountyName & " (" & AvailableInundationMaps(recnum).County.Trim & ")"
                        InundationMapCountiesListBox.Items.Add(ListBoxLine, TempIncludedInMap)
                        CountiesListed = CountiesListed + 1
                        Exit For
                    End If
                Next
            End If
        Next
        InundationMapCountiesListBox.Sorted = True
        ' The label counts listed lines, not map entries.
        Label6.Text = CountiesListed.ToString() & " Counties / Parishes"

        LoadingBoxes = False

    End Sub
    Private Sub ListTimeRadioButton_CheckedChanged(sender As Object, e As System.EventArgs) Handles ListTimeRadioButton.CheckedChanged
        ' Choosing the list option turns the custom time zone off. The time-zone combo can only be
        ' used while this option is checked.
        If ListTimeRadioButton.Checked Then
            UseOptionalTimeZone = False
        End If

        cboTimeZones.Enabled = ListTimeRadioButton.Checked
        _changed = True
    End Sub

    ''' <summary>
    ''' These radio buttons only mark the settings as changed.
    ''' </summary>
    Private Sub RadioButtons_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged, RadioButton4.CheckedChanged, RadioButton5.CheckedChanged, RadioButton6.CheckedChanged, RadioButton7.CheckedChanged, RadioButton8.CheckedChanged
        _changed = True
    End Sub

    ''' <summary>
    ''' One shared handler for controls whose change needs no other work than marking the settings
    ''' as changed.
    ''' </summary>
    Private Sub SetChangedTrue(sender As System.Object, e As System.EventArgs) Handles cboTimeZones.SelectedIndexChanged, rdoKTS.CheckedChanged, rdoMPH.CheckedChanged, GageMapListBox.ItemCheck, ProxySettingTextBox.TextChanged, ProxyUserNameTextBox.TextChanged, ProxyPasswordTextBox.TextChanged, chkAtlantic.CheckedChanged, chkSouthPac.CheckedChanged, chkWestPac.CheckedChanged, chkEastPac.CheckedChanged, chkCentPac.CheckedChanged
        _changed = True
    End Sub

    Private Sub chkAutoDetectProxySettings_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoDetectProxySettings.CheckedChanged
        ' The proxy address, user name and password can only be edited while auto-detect is off.
        _changed = True
        ProxySettingTextBox.Enabled = Not chkAutoDetectProxySettings.Checked
        ProxyUserNameTextBox.Enabled = Not chkAutoDetectProxySettings.Checked
        ProxyPasswordTextBox.Enabled = Not chkAutoDetectProxySettings.Checked
    End Sub

    Private Sub SetupForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' LoadingForm stays raised while UpdateValuesShown fills the controls, so handlers that
        ' check it ignore those changes.
        LoadingForm = True
        Me.Text = "Hurrevac Setup Form"

        UpdateValuesShown()

        LoadingForm = False

        ' AfterLoadHandler is attached to Application.Idle, so it runs once the message queue is
        ' empty after loading.
        AddHandler Application.Idle, AddressOf AfterLoadHandler
    End Sub
    Private Sub StatesListBox_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles StatesListBox.SelectedIndexChanged
        ' The county list is only reloaded for a user's selection, not while a handler is
        ' replacing the state item. Check All and Clear All are only enabled while a state is
        ' selected.
        If Not LoadingBoxes Then LoadCountiesListBox()
        CheckAllButton.Enabled = StatesListBox.SelectedIndex >= 0
        ClearAllButton.Enabled = CheckAllButton.Enabled
    End Sub

    Private Sub SystemTimeRadioButton_CheckedChanged(sender As Object, e As System.EventArgs) Handles SystemTimeRadioButton.CheckedChanged
        ' Ignored during load, so filling the controls does not replace the selected time zone.
        If LoadingForm Then Exit Sub
        If SystemTimeRadioButton.Checked Then
            UseOptionalTimeZone = False
            UserSelectedTimeZone = TimeZoneInfo.Local

            'If DST was not supported, the abbreviation would be just like when it was, but without the " Daylight", so we need to look at daylight property to determine. 
            'we will split these into words, and then get word by word the first character for the abbreviation
            'I assume the lack of DST support means there is only one standard name, so no need for logic to check for daylight
            Dim arrstrings() As String
            ' The abbreviation comes from the daylight name only when the zone supports daylight
            ' saving and the current local time falls in it; otherwise the standard name is used.
            If Not UserSelectedTimeZone.SupportsDaylightSavingTime Then
                arrstrings = UserSelectedTimeZone.StandardName.Split(" "c)
            ElseIf UserSelectedTimeZone.IsDaylightSavingTime(Now) Then
                arrstrings = UserSelectedTimeZone.DaylightName.Split(" "c)
            Else
                arrstrings = UserSelectedTimeZone.StandardName.Split(" "c)
            End If

            SelectedTimeZoneAbbrv = String.Empty
            ' The abbreviation is the capitalised first letter of each space-separated word; for
            ' example "Eastern Standard Time" gives "EST".
            For Each v As String In arrstrings
                SelectedTimeZoneAbbrv += v.Substring(0, 1).ToUpper
            Next

            _changed = True
        End If
    End Sub

    Private Sub txtInterval_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtInterval.KeyPress
        ' Only digits, backspace and "." keys are accepted; any other key is marked handled so the
        ' box never receives it.
        If IsNumeric(e.KeyChar) Then
            'OK do nothing
            'This entry is used to set the Wind plots Interval field
        Else
            Select Case e.KeyChar
                Case ControlChars.Back, "."
                    'OK do nothing
                Case Else
                    e.Handled = True
            End Select
        End If
    End Sub

    Private Sub AddToListButton_Click(sender As System.Object, e As System.EventArgs) Handles AddToListButton.Click
        Dim TempActionTaken As String = Trim(ActionTakenText.Text)
        ' Val reads the leading number and ignores what follows; for example "12abc" gives 12.
        Dim TempOffsetInt As Short = Val(HrsOffsetText.Text)
        Dim Message As String = ""
        Dim TempActionTakenColor As String = ""
        Dim NextDataGridRow As DataGridViewCell
        Dim TempTimeLineNumStr As String = ""
        Dim TempNumRowsInGrid As Short
        Dim TempTimeLineColor As Short

        ' Both the action text and the offset must be filled in. Otherwise the user is told, focus
        ' moves to the empty box and no row is added.
        If TempActionTaken = "" Then
            Message = "Please enter Action to be taken text"
            MsgBox(Message)
            ActionTakenText.Focus()
            Exit Sub
        End If

        If Trim(HrsOffsetText.Text) = "" Then
            Message = "Please enter an Offset value"""
            MsgBox(Message)
            HrsOffsetText.Focus()
            Exit Sub
        End If

        ' The placeholder row is added and then found by its text, because it may not end up as
        ' the last row. If it is not found, row 0 is used.
        TimeLineGrid.Rows.Add("zzz")    'Add a row at end of list ("zzz" is just dummy text to be placed in newly added row)
        '                                 Note: we add row at end of list, when actual row inserted into correct time position we will delete this row
        'Now find the dummy row we just added (do not assume it it the last row, it may not be)
        '             in any case remove this row and insert the new data line at that location
        For i = 0 To TimeLineGrid.RowCount - 1
            TempTimeLineNumStr = TimeLineGrid.Rows(i).Cells(0).Value
            If InStr(TempTimeLineNumStr, "zzz") > 0 Then
                'OK found TempRow Number
                TempNumRowsInGrid = i
                Exit For
            End If
        Next

        'Get the action taken color code and text
        If RadioButton1a.Checked Then
            TempActionTakenColor = RadioButton1a.Text ' "Shelter"
            TempTimeLineColor = 400
        End If

        If RadioButton2a.Checked Then
            TempActionTakenColor = RadioButton2a.Text    '"Evacuate"
            TempTimeLineColor = 600
        End If

        If RadioButton3a.Checked Then
            TempActionTakenColor = RadioButton3a.Text    '"Stage"
            TempTimeLineColor = 800
        End If

        If RadioButton4a.Checked Then
            TempActionTakenColor = RadioButton4a.Text    '"Prepare"
            TempTimeLineColor = 1000
        End If

        If RadioButton5a.Checked Then
            TempActionTakenColor = RadioButton5a.Text    '"Other"
            TempTimeLineColor = 200
        End If

        ' The placeholder row is overwritten in place. Its columns are the action label, the
        ' offset in hours, the action text and the numeric code, all stored as text.
        TimeLineGrid.Rows(TempNumRowsInGrid).Cells(0).Value = TempActionTakenColor.Trim
        TimeLineGrid.Rows(TempNumRowsInGrid).Cells(1).Value = TempOffsetInt.ToString()
        TimeLineGrid.Rows(TempNumRowsInGrid).Cells(2).Value = TempActionTaken.Trim
        TimeLineGrid.Rows(TempNumRowsInGrid).Cells(3).Value = TempTimeLineColor.ToString()

        ' When the new row is at index 2 or above, the grid scrolls so the row before it is at the
        ' top; for example a row at 5 shows row 4 first. Rows 0 and 1 scroll to themselves.
        If TempNumRowsInGrid > 1 Then
            NextDataGridRow = TimeLineGrid.Rows(TempNumRowsInGrid - 1).Cells(0)
        Else
            NextDataGridRow = TimeLineGrid.Rows(TempNumRowsInGrid).Cells(0)
        End If

        TimeLineGrid.FirstDisplayedCell = NextDataGridRow

        DeleteFromListButton.Enabled = TimeLineGrid.Rows.Count > 0
        _changed = True
    End Sub
    Private Sub btnApply_Click(sender As System.Object, e As System.EventArgs) Handles btnApply.Click
        ' Range-mark settings are applied on every click, but SaveSettings runs only when
        ' something changed. The status text and the _changed reset happen either way.
        ApplyRangeMarkSettings()
        If _changed Then
            SaveSettings()
        End If
        tsStatus.Text = "User Settings Saved"
        Refresh()
        _changed = False
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        ' Same as Apply, except _changed is not reset before the form closes.
        ApplyRangeMarkSettings()
        If _changed Then
            SaveSettings()
        End If
        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub
    ''' <summary>
    ''' Restores the settings and time zone that btnImport_Click saved before importing, then shows
    ''' them. The button is disabled again, so it can only be used once after each import.
    ''' </summary>
    Private Sub btnDefaultUserSettings_Click(sender As System.Object, e As System.EventArgs) Handles btnDefaultUserSettings.Click
        'This routine deals with restoring the Original user settings
        'It currently takes settings back to the onse originally loaded
        CurrentSetupSettings = UserSetupSetting.Clone
        UserSelectedTimeZone = TimeZoneHolder

        ShowSettings()

        btnDefaultUserSettings.Enabled = False
    End Sub
    Private Sub btnExport_Click(sender As System.Object, e As System.EventArgs) Handles btnExport.Click
        ' With unapplied changes the user chooses: Yes saves and applies everything, then exports;
        ' No exports the last saved settings; Cancel or closing the box exports nothing.
        If _changed Then
            Dim result As DialogResult = MsgBox("One or more settings have been changed, but have not yet be applied.  These setting will not be reflected in the export.  Do you want to apply these changes before exporting settings? (Press 'Cancel' to cancel the export)", MsgBoxStyle.YesNoCancel, "Settings Changed")

            Select Case result
                Case MsgBoxResult.Yes
                    tsStatus.Text = "Saving User Settings"
                    Refresh()
                    Me.Cursor = Cursors.WaitCursor
                    SetNewCurrentSettings()
                    ApplySettings()
                    mod_WebAndFiles.SaveSetupSettings()
                    ' The settings are written to UserSettings.xml in the application data folder.
                    ' The copy kept in UserSetupSetting becomes the new restore point, and the
                    ' storm map is redrawn with the applied settings.
                    xmlFiles.SaveSettingsFile(CurrentUserFolders.HurrevacAppDataDirectory + "\UserSettings.xml", CurrentSetupSettings)
                    UserSetupSetting = CurrentSetupSettings.Clone
                    Ellaza.StormMap.Refresh()
                    Me.Cursor = Cursors.Default
                    tsStatus.Text = "User settings saved"

                    Dim exportForm As New frmExport
                    exportForm.ShowDialog()
                Case MsgBoxResult.No
                    Dim exportForm As New frmExport
                    exportForm.ShowDialog()
                Case Else
                    Exit Sub
            End Select
        Else
            Dim exportForm As New frmExport
            exportForm.ShowDialog()

        End If
    End Sub
    Private Sub btnFullSizeDefault_Click(sender As System.Object, e As System.EventArgs) Handles btnFullSizeDefault.Click
        ' Stores the map's current extent as the full-map default, to be applied when the settings
        ' are saved, and updates the coordinate labels.
        _applyFullMap = True
        _changed = True
        _fullExtentHolder = Ellaza.StormMap.CurrentExtent
        MapCoordLabels()
    End Sub
    Private Sub btnImport_Click(sender As System.Object, e As System.EventArgs) Handles btnImport.Click
        Dim openFileDialog1 As New OpenFileDialog()
        openFileDialog1.Filter = "XML Files (*.xml)|*.xml"
        openFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim result As DialogResult = openFileDialog1.ShowDialog()

        If result = System.Windows.Forms.DialogResult.OK Then
            ' The current settings and time zone are kept first, so a failed load can fall back to
            ' them and btnDefaultUserSettings_Click can restore them later.
            UserSetupSetting = CurrentSetupSettings.Clone
            TimeZoneHolder = CloneTimeZone(UserSelectedTimeZone)
            Dim loaded As Object = xmlFiles.LoadSettingsFile(openFileDialog1.FileName, CurrentSetupSettings)

            ' LoadSettingsFile returns the Boolean False when the file cannot be read as settings. The form
            ' then keeps the previous settings.
            If TypeOf loaded Is Boolean Then
                CurrentSetupSettings = UserSetupSetting
                Exit Sub
            End If
            CurrentSetupSettings = loaded

            If CurrentSetupSettings.UseSelectedTimeZone Then
                ' A stored offset of -99 selects the local zone. Any other value builds a zone
                ' with that many whole hours from UTC; for example -5 gives UTC-5, with the stored
                ' name used as id, display name and standard name.
                If CurrentSetupSettings.TimeZoneOffset = -99 Then
                    UserSelectedTimeZone = TimeZoneInfo.Local
                Else
                    Dim tSpan As New TimeSpan(CurrentSetupSettings.TimeZoneOffset, 0, 0)
                    UserSelectedTimeZone = TimeZoneInfo.CreateCustomTimeZone(CurrentSetupSettings.TimeZoneName, tSpan, CurrentSetupSettings.TimeZoneName, CurrentSetupSettings.TimeZoneName)
                End If
            End If

            ' Each county index in the file is marked as a default in both arrays. Counties not
            ' listed keep their current flags, and LoadStatesListBox then rebuilds the state list.
            If CurrentSetupSettings.SelectedCounties IsNot Nothing Then
                For Each s As Integer In CurrentSetupSettings.SelectedCounties
                    TempCountyList(s).DefaultCounty = True
                    EdgeCoordsArray(s).DefaultCounty = True
                Next
            End If
            LoadStatesListBox()
            ' Extents picked earlier with the map buttons are dropped in favour of the extent
            ' choices from the imported file.
            _applyFullMap = False
            _applyLocalMap = False
            _importFullMap = CurrentSetupSettings.UseFullMapExtent
            _importLocalMap = CurrentSetupSettings.UseLocalMapExtent

            ShowSettings()
            btnDefaultUserSettings.Enabled = True

            ' Nothing is applied yet; the import only takes effect when the user presses Apply.
            _imported = True
            MsgBox("Settings have been successfully imported, but have not been applied to Hurrevac.  Please review the settings tabs, and press 'Apply' to complete the import.", , "Settings Imported")
        End If

    End Sub
    Private Sub btnLocalDefault_Click(sender As System.Object, e As System.EventArgs) Handles btnLocalDefault.Click
        _applyLocalMap = True
        _changed = True
        _localExtentHolder = Ellaza.StormMap.CurrentExtent
        MapCoordLabels()
    End Sub
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs)
        FolderBrowserDialog1.Description = "Choose a directory folder under which downloaded GIS File folders will be stored...."
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.ShowDialog()
    End Sub
    Private Sub CancelButton_Click(sender As System.Object, e As System.EventArgs) Handles CancelBtn.Click
        ' The user is asked to confirm only when there are unapplied changes; answering No keeps
        ' the form open.
        If _changed Then
            Dim result As DialogResult = MsgBox("One or more settings have been changed, but have not yet be applied.  Closing the Setup Form will cause these changes to be lost.  Do you want to close this form anyway?", MsgBoxStyle.YesNo, "Settings Changed")

            If result = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        Me.Close()
    End Sub
    Private Sub CheckAllButton_Click(sender As System.Object, e As System.EventArgs) Handles CheckAllButton.Click
        Dim RecordNum As Short
        Dim TempRecNumShort As Short
        Dim TempStateName As String = String.Empty
        Dim TempNewStateStr As String = String.Empty

        ' Raised so the ItemCheck events from SetItemChecked are ignored by
        ' CountiesListBox_ItemCheck, whose inverted logic expects a user click. The flags are set
        ' directly here instead.
        LoadingBoxes = True
        For RecCount = 0 To CountiesListBox.Items.Count - 1
            CountiesListBox.SetItemChecked(RecCount, True)
            ' Val reads the five-character tail as a number, so a tail that is not numeric gives
            ' record 0.
            TempRecNumShort = CInt(Val(Microsoft.VisualBasic.Right(CountiesListBox.Items.Item(RecCount), 5)))
            TempCountyList(TempRecNumShort).DefaultCounty = True
            EdgeCoordsArray(TempRecNumShort).DefaultCounty = True
        Next

        '*************************************************************
        'Code below changes the state list entry to reflect count
        'of selected counties and parishes for that state.
        '*************************************************************

        TempSelectedThisState = CountiesListBox.CheckedItems.Count
        TempStateName = ThisSelectedState
        ' Finds the selected state the same way as CountiesListBox_ItemCheck, by matching its
        ' "Name (" prefix at the start of ThisSelectedState.
        For RecCount = 1 To NumStatesWithWindsComputed
            If InStr(TempStateName, Trim(State(RecCount).Name) & " (") = 1 Then
                RecordNum = RecCount    'here is the recordnumber of the "Changed state
                Exit For
            End If
        Next

        ' After the loop every item is checked, so the count is the number of items. ToString
        ' writes it without Str's leading space, for example "Name (7)".
        NumSelectedThisState(RecordNum - 1) = CountiesListBox.CheckedItems.Count
        TempNewStateStr = RTrim(State(RecordNum).Name) + " (" + NumSelectedThisState(RecordNum - 1).ToString() & ")"

        If StatesListBox.SelectedIndex <> -1 Then StatesListBox.Items(StatesListBox.SelectedIndex) = TempNewStateStr

        'End of "Changed State code" where listbox line named changed to reflect new (unchanged) counts 

        LoadingBoxes = False
        _changed = True

    End Sub
    Private Sub ClearAllButton_Click(sender As System.Object, e As System.EventArgs) Handles ClearAllButton.Click
        Dim RecordNum As Short
        Dim TempRecNumShort As Short
        Dim TempStateName As String = String.Empty
        Dim TempNewStateStr As String = String.Empty

        LoadingBoxes = True
        ' The reverse of Check All: every item is unchecked and both arrays are cleared under
        ' LoadingBoxes, then the state item is rewritten with a count of 0.
        For RecCount = 0 To CountiesListBox.Items.Count - 1
            CountiesListBox.SetItemChecked(RecCount, False)
            TempRecNumShort = CInt(Val(Microsoft.VisualBasic.Right(CountiesListBox.Items.Item(RecCount), 5)))   'VB.Right returns a string so need to translate this to an integer
            TempCountyList(TempRecNumShort).DefaultCounty = False
            EdgeCoordsArray(TempRecNumShort).DefaultCounty = False
        Next

        '*************************************************************
        'Code below changes the state list entry to reflect count
        'of selected counties and parishes for that state.
        '*************************************************************

        TempSelectedThisState = 0
        TempStateName = ThisSelectedState
        For RecCount = 1 To NumStatesWithWindsComputed
            If InStr(TempStateName, Trim(State(RecCount).Name) & " (") = 1 Then
                RecordNum = RecCount    'here is the recordnumber of the "Unchanged state in the state list"
                Exit For
            End If
        Next

        NumSelectedThisState(RecordNum - 1) = 0
        TempNewStateStr = RTrim(State(RecordNum).Name) + " (" + NumSelectedThisState(RecordNum - 1).ToString() & ")"

        If StatesListBox.SelectedIndex <> -1 Then StatesListBox.Items(StatesListBox.SelectedIndex) = TempNewStateStr

        'End of "Changed State code" where listbox line named changed to reflect new (unchanged) counts 

        LoadingBoxes = False
        _changed = True

    End Sub
    Private Sub DeleteFromListButton_Click(sender As System.Object, e As System.EventArgs) Handles DeleteFromListButton.Click
        ' Exactly one selected row is required. The confirmation shows its label, offset and
        ' action text before the row is removed.
        If TimeLineGrid.SelectedRows.Count <> 1 Then
            MsgBox("No rows selected")
            Exit Sub
        End If
        Dim TempDeleteRowMessage As String = "Remove item " + vbCr + TimeLineGrid.SelectedRows(0).Cells(0).Value.ToString()
        TempDeleteRowMessage = TempDeleteRowMessage & " " + TimeLineGrid.SelectedRows(0).Cells(1).Value.ToString()
        TempDeleteRowMessage = TempDeleteRowMessage & " " + TimeLineGrid.SelectedRows(0).Cells(2).Value.ToString()
        If MsgBox(TempDeleteRowMessage, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If
        TimeLineGrid.Rows.Remove(TimeLineGrid.SelectedRows(0))
        ' The delete button stays enabled only while rows remain in the grid.
        DeleteFromListButton.Enabled = TimeLineGrid.Rows.Count > 0
        _changed = True
    End Sub
    Private Sub GageMapUpdateButton_Click(sender As System.Object, e As System.EventArgs)

        ' Refreshes the gage-map plug-ins and raises EvacDataSetupChanged rather than _changed.
        GetGageMapPlugins()

        EvacDataSetupChanged = True
    End Sub
    Private Sub GISBrowseButton_Click(sender As System.Object, e As System.EventArgs)
        'This routine selects a Arcmap file to use as background map
        OpenFileDialog1.Title = "Choose a BaseMap file (.mxd)"
        OpenFileDialog1.InitialDirectory = Folders.HurrevacProgramDirectory
        OpenFileDialog1.Filter = "ArcMap GIS ProjectFile (*.mxd)|*.mxd|All files (*.*)|*.*"
        OpenFileDialog1.ShowDialog()
    End Sub
    Private Sub IMapsUpdateButton_Click(sender As System.Object, e As System.EventArgs)
        ' Refreshes the inundation-map plug-ins and raises EvacDataSetupChanged, as the gage-map
        ' update does.
        GetIMapsPlugins()
        EvacDataSetupChanged = True

    End Sub

End Class
