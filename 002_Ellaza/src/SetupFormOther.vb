' Moves user settings between the setup form's controls and the shared CurrentSetupSettings
' object, and shows the corner coordinates of the full and local map extents. ShowSettings fills
' the controls from CurrentSetupSettings. SaveSettings first settles UserSelectedTimeZone, then
' has SetNewCurrentSettings copy the controls back, then applies, stores and writes the settings
' to XML. Both directions also set PlugInWanted flags in the shared AvailableGageMaps and
' AvailableInundationMaps arrays. UpdateValuesShown rebuilds the timeline grid from the TimeLines
' array and sorts it on a computed fourth column that groups rows by event type and hour offset.
Option Explicit On
Imports System
Imports System.Collections
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Imports MapSuite = ThinkGeo.MapSuite.Core

Partial Public Class SetupForm
    Inherits HurrevacBaseForm

#Region "Map Coordinate Subs"
    ''' <summary>
    ''' Each extent's labels show the held extent when its apply flag is set, and otherwise the
    ''' map's standard (full) or local extent. Select Case True runs only the first case whose
    ''' expression is True, so the both-flags case must come first. Y is printed before X, rounded
    ''' to two places. For example, Y 25.456 becomes "25.46", and X -80.1 becomes "-80.10".
    ''' </summary>
    Private Sub MapCoordLabels()
        Select Case True
            Case (_applyFullMap = True AndAlso _applyLocalMap = True)
                lblFullUL.Text = "Upper Left: " & Math.Round(_fullExtentHolder.UpperLeftPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(_fullExtentHolder.UpperLeftPoint.X, 2).ToString("##0.00")
                lblFullLR.Text = "Lower Right: " & Math.Round(_fullExtentHolder.LowerRightPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(_fullExtentHolder.LowerRightPoint.X, 2).ToString("##0.00")
                lblLocalUL.Text = "Upper Left: " & Math.Round(_localExtentHolder.UpperLeftPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(_localExtentHolder.UpperLeftPoint.X, 2).ToString("##0.00")
                lblLocalLR.Text = "Lower Right: " & Math.Round(_localExtentHolder.LowerRightPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(_localExtentHolder.LowerRightPoint.X, 2).ToString("##0.00")

            ' Only the full extent is pending here, so the local labels fall back to the map's
            ' current local extent.
            Case (_applyFullMap = True)
                lblFullUL.Text = "Upper Left: " & Math.Round(_fullExtentHolder.UpperLeftPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(_fullExtentHolder.UpperLeftPoint.X, 2).ToString("##0.00")
                lblFullLR.Text = "Lower Right: " & Math.Round(_fullExtentHolder.LowerRightPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(_fullExtentHolder.LowerRightPoint.X, 2).ToString("##0.00")
                lblLocalUL.Text = "Upper Left: " & Math.Round(MapLocalExtent.UpperLeftPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(MapLocalExtent.UpperLeftPoint.X, 2).ToString("##0.00")
                lblLocalLR.Text = "Lower Right: " & Math.Round(MapLocalExtent.LowerRightPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(MapLocalExtent.LowerRightPoint.X, 2).ToString("##0.00")

            ' Only the local extent is pending here, so the full labels fall back to the map's
            ' standard extent.
            Case (_applyLocalMap = True)
                lblFullUL.Text = "Upper Left: " & Math.Round(MapStandardExtent.UpperLeftPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(MapStandardExtent.UpperLeftPoint.X, 2).ToString("##0.00")
                lblFullLR.Text = "Lower Right: " & Math.Round(MapStandardExtent.LowerRightPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(MapStandardExtent.LowerRightPoint.X, 2).ToString("##0.00")
                lblLocalUL.Text = "Upper Left: " & Math.Round(_localExtentHolder.UpperLeftPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(_localExtentHolder.UpperLeftPoint.X, 2).ToString("##0.00")
                lblLocalLR.Text = "Lower Right: " & Math.Round(_localExtentHolder.LowerRightPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(_localExtentHolder.LowerRightPoint.X, 2).ToString("##0.00")

            ' Neither flag is set, so both pairs of labels show the map's own extents.
            Case Else
                lblFullUL.Text = "Upper Left: " & Math.Round(MapStandardExtent.UpperLeftPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(MapStandardExtent.UpperLeftPoint.X, 2).ToString("##0.00")
                lblFullLR.Text = "Lower Right: " & Math.Round(MapStandardExtent.LowerRightPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(MapStandardExtent.LowerRightPoint.X, 2).ToString("##0.00")
                lblLocalUL.Text = "Upper Left: " & Math.Round(MapLocalExtent.UpperLeftPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(MapLocalExtent.UpperLeftPoint.X, 2).ToString("##0.00")
                lblLocalLR.Text = "Lower Right: " & Math.Round(MapLocalExtent.LowerRightPoint.Y, 2).ToString("##0.00") & ", " & Math.Round(MapLocalExtent.LowerRightPoint.X, 2).ToString("##0.00")
        End Select
    End Sub
#End Region

#Region "User Settings"
    ''' <summary>
    ''' The time zone is resolved before SetNewCurrentSettings runs, because that routine reads
    ''' UserSelectedTimeZone.StandardName directly. A failed validation exits before any setting or
    ''' file is touched.
    ''' </summary>
    Private Sub SaveSettings()
        '======================================================================================
        'PURPOSE: Save the current user settings, including a custom timezone setting.

        'CALLS TO: [SetNewCurrentSettings], [ApplySettings], [SaveSetupSettings], [SaveSettingsFile]

        'VARIABLES: CurrentSetupSettings, UserSetupSetting, UserSelectedTimeZone
        '=======================================================================================
        Dim tTimeZone As TimeSpan

        'If a custom time zone is specified, use it.
        If CustomButton.Checked = True Then
            If String.IsNullOrWhiteSpace(CustomAbbrevText.Text) = True Then
                MsgBox("Please enter a custom timezone abbreviation")
                CustomAbbrevText.Focus()
                Exit Sub
            End If

            ' IsNumeric accepts decimal and signed text such as "-5.5", so such values reach the
            ' conversion below.
            If IsNumeric(CustomOffsetText.Text) = False Then
                MsgBox("Please enter a valid custom timezone offset")
                CustomOffsetText.Focus()
                Exit Sub
            End If

            SelectedTimeZoneAbbrv = CustomAbbrevText.Text.Trim

            ' The text is parsed as Decimal and then CInt rounds it to whole hours with banker's
            ' rounding: "-5.5" gives -6 and "4.5" gives 4. Minutes are always zero.
            tTimeZone = New TimeSpan(CInt(CType(CustomOffsetText.Text, Decimal)), 0, 0)
            ' The abbreviation serves as id and standard name, and the zone has no daylight rules.
            ' TimeSpan.ToString gives "-05:00:00" for -5 hours, and cutting the last three
            ' characters leaves "-05:00", so the display name becomes "(UTC-05:00) ABBR". A
            ' positive offset such as +3 gives "(UTC03:00) ABBR", with no plus sign.
            UserSelectedTimeZone = TimeZoneInfo.CreateCustomTimeZone(SelectedTimeZoneAbbrv, tTimeZone, "(UTC" & tTimeZone.ToString.Substring(0, tTimeZone.ToString.Length - 3) & ") " & SelectedTimeZoneAbbrv, SelectedTimeZoneAbbrv)

            UseOptionalTimeZone = True
        End If

        'If no time zone was specified, then either choose .NET's selection of time zone or the selected list item in cboTimeZones.
        If UserSelectedTimeZone Is Nothing Then
            If (ListTimeRadioButton.Checked = False) Then
                UserSelectedTimeZone = TimeZoneInfo.Local
            Else
                UserSelectedTimeZone = CType(cboTimeZones.SelectedItem, TimeZoneInfo)
            End If
        End If

        ' Refresh repaints the form so the status text shows before the blocking save work below.
        tsStatus.Text = "Saving User Settings"
        Me.Refresh()
        Me.Cursor = Cursors.WaitCursor

        ' The order matters: CurrentSetupSettings must be filled from the controls before it is
        ' applied, stored and written to UserSettings.xml in the app-data directory.
        SetNewCurrentSettings()
        ApplySettings()
        SaveSetupSettings()
        xmlFiles.SaveSettingsFile(CurrentUserFolders.HurrevacAppDataDirectory & "\UserSettings.xml", CurrentSetupSettings)
        UserSetupSetting = CurrentSetupSettings.Clone
    End Sub

    ''' <summary>
    ''' Copies every editable control, plus the shared county, gage, inundation and timeline data,
    ''' into CurrentSetupSettings. UserSelectedTimeZone must not be Nothing on entry, because it is
    ''' dereferenced before the later Nothing check. As a side effect, PlugInWanted is set on
    ''' matching AvailableGageMaps entries.
    ''' </summary>
    Private Sub SetNewCurrentSettings()
        '======================================================================================
        'PURPOSE: Update the current user settings to reflect any changes in the setup form.
        'VARIABLES: CurrentSetupSettings, AlertMessage, UserSetupSetting
        '=======================================================================================
        Dim tTimeLineItem As TimeLineItem
        Dim i As Integer

        'Changeable user settings

        CurrentSetupSettings.AutoStatusCheck = AutoStatusCheckBox.Checked

        CurrentSetupSettings.HTTPProxy = ProxySettingTextBox.Text

        CurrentSetupSettings.SecureDownloads = HTTPSCheckBox.Checked

        CurrentSetupSettings.TimeZoneName = UserSelectedTimeZone.StandardName
        ' Hours takes only the whole-hour part of the offset, so a -3:30 zone stores -3.
        CurrentSetupSettings.TimeZoneOffset = UserSelectedTimeZone.BaseUtcOffset.Hours

        CurrentSetupSettings.AutoDetectProxySettings = chkAutoDetectProxySettings.Checked

        CurrentSetupSettings.WindSpeedMPH = rdoMPH.Checked

        ' The interval comes from the radio buttons only when auto status checking is on. With no
        ' radio checked, or with checking off, it falls back to 30.
        Select Case True
            Case CurrentSetupSettings.AutoStatusCheck
                Select Case True
                    Case RadioButton1.Checked : CurrentSetupSettings.DownLoadScheduleTime = 5
                    Case RadioButton2.Checked : CurrentSetupSettings.DownLoadScheduleTime = 10
                    Case RadioButton3.Checked : CurrentSetupSettings.DownLoadScheduleTime = 15
                    Case RadioButton4.Checked : CurrentSetupSettings.DownLoadScheduleTime = 20
                    Case RadioButton5.Checked : CurrentSetupSettings.DownLoadScheduleTime = 30
                    Case RadioButton6.Checked : CurrentSetupSettings.DownLoadScheduleTime = 60
                    Case RadioButton7.Checked : CurrentSetupSettings.DownLoadScheduleTime = 120
                    Case RadioButton8.Checked : CurrentSetupSettings.DownLoadScheduleTime = 180
                    Case Else : CurrentSetupSettings.DownLoadScheduleTime = 30
                End Select
            Case Else
                CurrentSetupSettings.DownLoadScheduleTime = 30
        End Select

        ' While alert messaging is on, the interval is forced to 5 whatever was chosen, matching
        ' ShowSettings, which checks RadioButton1.
        If AlertMessage.AlertMessagingOn = True Then
            CurrentSetupSettings.DownLoadScheduleTime = 5
        End If

        Dim tArraylist As New ArrayList
        ' Stores the indexes of counties flagged DefaultCounty among the first
        ' NumCountiesWithWindsComputed entries. For example, flags at 2 and 5 give {2, 5}.
        For i = 0 To NumCountiesWithWindsComputed - 1
            If EdgeCoordsArray(i).DefaultCounty = True Then
                tArraylist.Add(i)
            End If
        Next
        CurrentSetupSettings.SelectedCounties = CType(tArraylist.ToArray(GetType(Integer)), Integer())

        Dim StateName As String
        Dim tArrayList2 As New ArrayList
        Dim j As Integer

        tArrayList2 = New ArrayList

        ' Checked gage states are matched to AvailableGageMaps trimmed and case-insensitively,
        ' starting at index 1. Flags are only ever set True here, so unchecking a state does not
        ' clear its PlugInWanted flag. The name is stored exactly as it appears in the list.
        For Each i In GageMapListBox.CheckedIndices

            StateName = CType(GageMapListBox.Items(i), String)
            For j = 1 To UBound(AvailableGageMaps)
                If Trim(LCase(StateName)) = Trim(LCase(AvailableGageMaps(j).StateName)) Then
                    AvailableGageMaps(j).PlugInWanted = True
                End If
            Next j
            tArrayList2.Add(StateName)
        Next i

        CurrentSetupSettings.RiverGageStates = CType(tArrayList2.ToArray(GetType(String)), String())

        tArrayList2 = New ArrayList
        ' Inundation counties are taken from the PlugInWanted flags, from index 1 up, rather than
        ' from a control, so they reflect whatever ShowSettings or other code flagged.
        For i = 1 To UBound(AvailableInundationMaps)
            If AvailableInundationMaps(i).PlugInWanted = True Then tArrayList2.Add(AvailableInundationMaps(i).County)
        Next
        CurrentSetupSettings.InundationCounties = CType(tArrayList2.ToArray(GetType(String)), String())

        Dim tArrayListTimeLine As New ArrayList(NumTimeLines)

        ' Row i-1 supplies event, offset and action from cells 0 to 2. The computed sort value in
        ' cell 3 is not saved.
        For i = 1 To TimeLineGrid.RowCount
            tTimeLineItem = New TimeLineItem
            tTimeLineItem.StormEvent = CType(TimeLineGrid.Rows(i - 1).Cells(0).Value, String)
            tTimeLineItem.Offset = CType(TimeLineGrid.Rows(i - 1).Cells(1).Value, Decimal)
            tTimeLineItem.Action = CType(TimeLineGrid.Rows(i - 1).Cells(2).Value, String)
            tArrayListTimeLine.Add(tTimeLineItem)
        Next

        CurrentSetupSettings.TimeLines = CType(tArrayListTimeLine.ToArray(GetType(TimeLineItem)), TimeLineItem())

        If UserSelectedTimeZone Is Nothing = False Then
            CurrentSetupSettings.TimeZoneName = UserSelectedTimeZone.StandardName
            CurrentSetupSettings.TimeZoneOffset = UserSelectedTimeZone.BaseUtcOffset.Hours
        End If

        'Default basin settings
        CurrentSetupSettings.DefaultAtlantic = chkAtlantic.Checked
        CurrentSetupSettings.DefaultCentralPacific = chkCentPac.Checked
        CurrentSetupSettings.DefaultEastPacific = chkEastPac.Checked
        CurrentSetupSettings.DefaultSouthPacific = chkSouthPac.Checked
        CurrentSetupSettings.DefaultWestPacific = chkWestPac.Checked

        UserSetupSetting = CurrentSetupSettings.Clone
    End Sub

    ''' <summary>
    ''' Fills the form's controls from CurrentSetupSettings, mirroring the mappings in
    ''' SetNewCurrentSettings. Saved inundation counties and gage states are re-flagged as
    ''' PlugInWanted, and matching gage list items are checked. Flags are only set, never cleared.
    ''' </summary>
    Private Sub ShowSettings()
        '======================================================================================
        'PURPOSE: Show the setup form based on the current user setup settings

        'CALLS TO: [LoadTimeZones]

        'VARIABLES: CurrentSetupSettings, AlertMessage
        '=======================================================================================
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim tTimeLineItem As TimeLineItem
        Dim tRow As DataGridViewRow

        'Changeable user settings
        AutoStatusCheckBox.Checked = CurrentSetupSettings.AutoStatusCheck
        HTTPSCheckBox.Checked = CurrentSetupSettings.SecureDownloads
        ProxySettingTextBox.Text = CurrentSetupSettings.HTTPProxy

        ' The proxy credentials come from the separate ProxyUserName and ProxyPassword values, not
        ' from CurrentSetupSettings.
        ProxyUserNameTextBox.Text = LTrim(RTrim(ProxyUserName))
        ProxyPasswordTextBox.Text = LTrim(RTrim(ProxyPassword))

        chkAutoDetectProxySettings.Checked = CurrentSetupSettings.AutoDetectProxySettings

        rdoKTS.Checked = Not (CurrentSetupSettings.WindSpeedMPH)
        rdoMPH.Checked = CurrentSetupSettings.WindSpeedMPH

        LoadTimeZones()

        Panel1.Enabled = AutoStatusCheckBox.Checked

        If AutoStatusCheckBox.Checked = True Then
            ' This is the inverse of the interval mapping used when saving, and an unknown value
            ' such as 45 selects the 30 button. With auto checking off, RadioButton2 (10) is
            ' checked, but saving would still store 30 because AutoStatusCheck is False.
            Select Case CurrentSetupSettings.DownLoadScheduleTime
                Case 5 : RadioButton1.Checked = True
                Case 10 : RadioButton2.Checked = True
                Case 15 : RadioButton3.Checked = True
                Case 20 : RadioButton4.Checked = True
                Case 30 : RadioButton5.Checked = True
                Case 60 : RadioButton6.Checked = True
                Case 120 : RadioButton7.Checked = True
                Case 180 : RadioButton8.Checked = True
                Case Else : RadioButton5.Checked = True
            End Select
        Else
            RadioButton2.Checked = True
        End If

        If AlertMessage.AlertMessagingOn = True Then
            RadioButton1.Checked = True 'Locked to 5 minutes during alert messages
        End If

        'Default basin settings
        chkAtlantic.Checked = CurrentSetupSettings.DefaultAtlantic
        chkCentPac.Checked = CurrentSetupSettings.DefaultCentralPacific
        chkEastPac.Checked = CurrentSetupSettings.DefaultEastPacific
        chkSouthPac.Checked = CurrentSetupSettings.DefaultSouthPacific
        chkWestPac.Checked = CurrentSetupSettings.DefaultWestPacific

        ' Saved county names are compared trimmed and case-insensitively with every
        ' AvailableInundationMaps entry from index 0, skipping entries without a county.
        ' Duplicates are all flagged.
        If Not (CurrentSetupSettings.InundationCounties Is Nothing) Then
            For Each sCounty As String In CurrentSetupSettings.InundationCounties
                For i = 0 To AvailableInundationMaps.Length - 1
                    If AvailableInundationMaps(i).County Is Nothing = False Then
                        If sCounty.Trim.ToLower = AvailableInundationMaps(i).County.Trim.ToLower Then
                            AvailableInundationMaps(i).PlugInWanted = True
                        End If
                    End If
                Next
            Next
        End If

        If Not (CurrentSetupSettings.RiverGageStates Is Nothing) Then

            For Each sGage As String In CurrentSetupSettings.RiverGageStates
                For j = 0 To AvailableGageMaps.Length - 1
                    If AvailableGageMaps(j).StateName Is Nothing = False Then
                        If sGage.Trim.ToLower = AvailableGageMaps(j).StateName.Trim.ToLower Then
                            AvailableGageMaps(j).PlugInWanted = True
                        End If
                    End If
                Next

                ' The list item text is lowercased but not trimmed, while the saved name is
                ' trimmed, so an item with stray spaces will not be checked.
                For k = 0 To GageMapListBox.Items.Count - 1
                    If GageMapListBox.Items.Item(k).ToString.ToLower = sGage.Trim.ToLower Then
                        GageMapListBox.SetItemChecked(k, True)
                    End If
                Next
            Next
            GageMapListBox.Refresh()
        End If

        TimeLineGrid.Rows.Clear()
        If CurrentSetupSettings.TimeLines.Length > 0 Then
            For Each tTimeLineItem In CurrentSetupSettings.TimeLines
                TimeLineGrid.Rows.Add()
                tRow = TimeLineGrid.Rows(TimeLineGrid.Rows.Count - 1)

                tRow.Cells(0).Value = tTimeLineItem.StormEvent
                tRow.Cells(1).Value = tTimeLineItem.Offset
                tRow.Cells(2).Value = tTimeLineItem.Action

                Dim tSwitch As Boolean = True

                Dim sort As Int32

                ' Select Case on True picks the first radio text that contains the trimmed event
                ' name. InStr returns 1 for an empty search string, so a blank or Nothing event
                ' always takes the 400 base.
                Select Case tSwitch
                    Case InStr(RadioButton1a.Text, If(tTimeLineItem.StormEvent, "").Trim) > 0 : sort = 400
                    Case InStr(RadioButton2a.Text, If(tTimeLineItem.StormEvent, "").Trim) > 0 : sort = 600
                    Case InStr(RadioButton3a.Text, If(tTimeLineItem.StormEvent, "").Trim) > 0 : sort = 800
                    Case InStr(RadioButton4a.Text, If(tTimeLineItem.StormEvent, "").Trim) > 0 : sort = 1000
                    Case InStr(RadioButton5a.Text, If(tTimeLineItem.StormEvent, "").Trim) > 0 : sort = 200
                    Case Else : sort = 0
                End Select

                ' The sort value is the base plus the hour offset. For example, an event found in
                ' RadioButton3a with offset 12 gives 812.
                tRow.Cells(3).Value = sort + tTimeLineItem.Offset

            Next
            TimeLineGrid.Refresh()

            ' The delete button's state is only updated when saved timeline items exist.
            DeleteFromListButton.Enabled = (TimeLineGrid.Rows.Count > 0)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the 1-based TimeLines array, reading entries 1 through NumTimeLines
    ''' into rows 0 through NumTimeLines-1. The grid is left empty when TimeLines is Nothing or
    ''' NumTimeLines exceeds its length.
    ''' </summary>
    Private Sub UpdateValuesShown()
        '======================================================================================
        'PURPOSE: Show the timeline items in the timeline grid

        'VARIABLES: TimeLines, NumTimeLines
        '=======================================================================================
        Dim i As Integer
        Dim k As Integer
        Dim sort As Int32

        ' Any exception ends the fill silently, leaving whatever rows were already added.
        Try
            TimeLineGrid.Rows.Clear()

            If (TimeLines Is Nothing) OrElse (NumTimeLines > TimeLines.Length) Then

            Else
                For i = 0 To NumTimeLines - 1
                    If i >= 0 Then
                        TimeLineGrid.Rows.Add("")
                    End If
                    TimeLineGrid.Rows.Item(i).Cells(0).Value = TimeLines(i + 1).ThisEvent
                    ' The offset is right-aligned to three characters and followed by four spaces.
                    ' Str(5) gives " 5", which pads to "  5", while 1234 keeps only "234".
                    TimeLineGrid.Rows.Item(i).Cells(1).Value = Strings.Right("   " & Trim(Str(TimeLines(i + 1).Offset)), 3) & "    "
                    TimeLineGrid.Rows.Item(i).Cells(2).Value = TimeLines(i + 1).Action

                    ' Unlike ShowSettings, each later match overrides an earlier one, and no match
                    ' leaves k at 0. A blank event matches every text through InStr, so it ends at
                    ' k = 4.
                    k = 0
                    If InStr(RadioButton1a.Text, LTrim(RTrim(TimeLines(i + 1).ThisEvent))) > 0 Then
                        k = 0
                    End If
                    If InStr(RadioButton2a.Text, LTrim(RTrim(TimeLines(i + 1).ThisEvent))) > 0 Then
                        k = 1
                    End If
                    If InStr(RadioButton3a.Text, LTrim(RTrim(TimeLines(i + 1).ThisEvent))) > 0 Then
                        k = 2
                    End If
                    If InStr(RadioButton4a.Text, LTrim(RTrim(TimeLines(i + 1).ThisEvent))) > 0 Then
                        k = 3
                    End If
                    If InStr(RadioButton5a.Text, LTrim(RTrim(TimeLines(i + 1).ThisEvent))) > 0 Then
                        k = 4
                    End If

                    ' k 0 to 3 map to bases 400, 600, 800 and 1000, and k 4 maps to 200, the same
                    ' bases ShowSettings uses. For example, a RadioButton2a event with offset 24
                    ' gives 624.
                    If k = 4 Then 'Landfall
                        sort = 200
                    Else
                        sort = (400) + (k * 200)
                    End If
                    TimeLineGrid.Rows.Item(i).Cells(3).Value = sort + TimeLines(i + 1).Offset

                Next

                'Format this control
                RadioButton1a.Checked = True
                HrsOffsetText.Text = String.Empty
                ActionTakenText.Text = String.Empty
                TimeLineGrid.Sort(TimeLineGrid.Columns(3), System.ComponentModel.ListSortDirection.Descending)
                TimeLineGrid.ClearSelection()
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
