''' <summary>
''' Builds an XML settings export from the current setup, letting the user choose which sections go
''' in through checkboxes held in group boxes. A shared handler keeps the select-all button's
''' caption in step with those checkboxes, and that caption in turn decides whether the button
''' checks or unchecks them all. Export copies values from CurrentSetupSettings into a
''' settingsImportExport object, clearing the optional sections left unchecked, then asks for a file
''' path, saves and closes.
''' </summary>
Public Class frmExport
  Inherits HurrevacBaseForm

  Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
    ' A caption starting with "Select" means check everything; "Unselect &All" means clear
    ' everything. Only checkboxes directly inside a GroupBox are changed.
    Dim selectAll = btnSelectAll.Text.StartsWith("Select")
    For Each control As Control In Controls
      If TypeOf (control) Is GroupBox Then
        For Each groupBoxControl In control.Controls
          If TypeOf (groupBoxControl) Is CheckBox Then
            DirectCast(groupBoxControl, CheckBox).Checked = selectAll
          End If
        Next
      End If
    Next
  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' chkFullMap and chkLocalMap are not in the Handles list, so toggling them does not refresh the
  ''' caption, although the scan still reads any checkbox inside a group box.
  ''' </summary>
  Private Sub CheckAllChecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoStatusCheck.CheckedChanged, chkCheckSchedule.CheckedChanged, chkCounties.CheckedChanged, chkDALMELIAMaps.CheckedChanged, chkProxy.CheckedChanged, chkSecureDownloads.CheckedChanged, chkSelectedTimeZone.CheckedChanged, chkTimelineItems.CheckedChanged, chkZoneMaps.CheckedChanged
    Dim allChecked As Boolean = True
    For Each control As Control In Controls
      If TypeOf (control) Is GroupBox Then
        For Each groupBoxControl In control.Controls
          If TypeOf (groupBoxControl) Is CheckBox Then
            ' Controls that are not checkboxes leave allChecked as it was, and the first unchecked
            ' box ends the scan.
            allChecked = DirectCast(groupBoxControl, CheckBox).Checked
          End If
          If Not allChecked Then
            Exit For
          End If
        Next
      End If
      ' Exit For above leaves only the inner loop, so this check is needed to stop the outer one.
      If Not allChecked Then
        Exit For
      End If
    Next
    ' With no group boxes or no checkboxes, allChecked stays True and the caption offers to
    ' unselect.
    If allChecked Then
      btnSelectAll.Text = "Unselect &All"
    Else
      btnSelectAll.Text = "Select &All"
    End If
  End Sub

  Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExport.Click
    Dim export As New settingsImportExport
    export.UseAutoStatusCheck = chkAutoStatusCheck.Checked
    ' These values are always copied, and the matching Use flag records whether they apply.
    export.AutoStatusCheck = CurrentSetupSettings.AutoStatusCheck
    export.UseDownloadScheduleTime = chkCheckSchedule.Checked
    export.DownLoadScheduleTime = CurrentSetupSettings.DownLoadScheduleTime
    export.UseSecureDownloads = chkSecureDownloads.Checked
    export.SecureDownloads = CurrentSetupSettings.SecureDownloads
    export.UseSelectedTimeZone = chkSelectedTimeZone.Checked
    export.UseFullMapExtent = chkFullMap.Checked
    export.UseLocalMapExtent = chkLocalMap.Checked
    export.DefaultAtlantic = CurrentSetupSettings.DefaultAtlantic
    export.DefaultCentralPacific = CurrentSetupSettings.DefaultCentralPacific
    export.DefaultEastPacific = CurrentSetupSettings.DefaultEastPacific
    export.DefaultSouthPacific = CurrentSetupSettings.DefaultSouthPacific
    export.DefaultWestPacific = CurrentSetupSettings.DefaultWestPacific
    export.WindSpeedMPH = CurrentSetupSettings.WindSpeedMPH
    ' Unchecked sections are set to Nothing rather than copied.
    If chkDALMELIAMaps.Checked Then
      export.RiverGageStates = CurrentSetupSettings.RiverGageStates
    Else
      export.RiverGageStates = Nothing
    End If
    If chkCounties.Checked Then
      export.SelectedCounties = CurrentSetupSettings.SelectedCounties
    Else
      export.SelectedCounties = Nothing
    End If
    If chkSelectedTimeZone.Checked = True Then
      export.TimeZoneName = CurrentSetupSettings.TimeZoneName
      export.TimeZoneOffset = CurrentSetupSettings.TimeZoneOffset
    Else
      export.TimeZoneName = Nothing
      ' The offset is zeroed along with the name when the time zone is left out.
      export.TimeZoneOffset = 0
    End If
    If chkProxy.Checked Then
      export.HTTPProxy = CurrentSetupSettings.HTTPProxy
    Else
      export.HTTPProxy = Nothing
    End If
    If chkTimelineItems.Checked = True Then
      export.TimeLines = CurrentSetupSettings.TimeLines
    Else
      export.TimeLines = Nothing
    End If
    If chkZoneMaps.Checked = True Then
      export.InundationCounties = CurrentSetupSettings.InundationCounties
    Else
      export.InundationCounties = Nothing
    End If

    ' The form closes even if the save dialog is cancelled.
    SaveExport(export)

    Me.Close()

  End Sub
  Private Sub SaveExport(ByVal exported As settingsImportExport)
    Dim DS As New SaveFileDialog
    DS.Filter = "XML Files (*.xml)|*.xml"
    ' The parts are not zero-padded, so month 3 and day 7 give "3-7-" followed by the year.
    DS.FileName = "Hurrevac User Settings " & Now.Month.ToString() & "-" & Now.Day.ToString & "-" & Now.Year.ToString
    DS.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    If DS.ShowDialog = Windows.Forms.DialogResult.OK Then
      ' Writes only when the user confirms with OK.
      xmlFiles.SaveSettingsFile(DS.FileName, exported)
    End If

  End Sub
End Class
