' Part of the main form. This code keeps the toolbar buttons and the settings trees in step with
' the map display settings. It switches the forecast track between normal and the alternate
' direct-hit, left and right tracks. It also sends mail alerts and moves the map into and out of
' the exercise wizard. The alternate-track methods share one pattern: set the map's forecast type
' and track selection, stop the animation timer, return early when no storm name is loaded, save
' the original track only while AlternateTrackOn is False, recompute, point each displayed
' collection's selected storm at the matching advisory, then reload all storm shapes.
' ShowExerciseWizard and HideExerciseWizard form a pair that share _exWizOn, _exWizDisplayHolder
' and the two lists of hidden storm paths.
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms
Imports MapMaster

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Brings the annotation, storm-feature and decision-arc check boxes of the given tree in line
    ''' with the current map display settings. Each call names a parent caption path and an item
    ''' caption, together with the setting for that item.
    ''' </summary>
    Private Sub SelectStormFeaturesAndAnnotationItems(ByVal theTree As TreeViewAdv)
        SelectCheckBoxItem(theTree, {"annotation"}, "wind tags", _mapMaster.MapDisplaySettings.DisplayWindTags, Nothing)
        SelectCheckBoxItem(theTree, {"annotation"}, "city names", _mapMaster.MapDisplaySettings.DisplayCityNames, Nothing)
        SelectCheckBoxItem(theTree, {"annotation"}, "advisory labels", _mapMaster.MapDisplaySettings.DisplayForecastInfoLabels, Nothing)
        SelectCheckBoxItem(theTree, {"annotation"}, "custom annotation", _mapMaster.MapDisplaySettings.DisplayAnnotateText, Nothing)
        SelectCheckBoxItem(theTree, {"annotation"}, "range marks", _mapMaster.MapDisplaySettings.DisplayRangeMarks, Nothing)

        SelectCheckBoxItem(theTree, {"storm features"}, "past track", _mapMaster.MapDisplaySettings.DisplayPastTracks, Nothing)
        SelectCheckBoxItem(theTree, {"storm features"}, "hourly forecast positions", _mapMaster.MapDisplaySettings.DisplayHourlyForecasts, Nothing)
        SelectCheckBoxItem(theTree, {"storm features"}, "actual track ahead", _mapMaster.MapDisplaySettings.DisplayActualTrack, Nothing)
        SelectCheckBoxItem(theTree, {"storm features"}, "advisory overlays", _mapMaster.MapDisplaySettings.DisplayAdvisoryOverlays, Nothing)
        SelectCheckBoxItem(theTree, {"storm features"}, "wind prob locations", _mapMaster.MapDisplaySettings.DisplayWindProbabilityLocations, Nothing)

        SelectCheckBoxItem(theTree, {"utilities", "decision arc"}, "toggle arc", _mapMaster.MapDisplaySettings.DisplayDecisionArc, Nothing)
    End Sub

    ''' <summary>
    ''' Only the top-level nodes are searched, and the first node whose Tag equals the storm's file
    ''' path becomes the selection. When no node matches, the tree's selection stays as it was.
    ''' </summary>
    Private Sub SelectSelectedStorm(ByVal theStorm As Storm, ByVal theTreeView As TreeViewAdv)
        Dim theNode As TreeNodeAdv
        For Each theNode In theTreeView.Nodes
            If theNode.Tag = theStorm.StormFileFullPath Then
                theTreeView.SelectedNode = theNode
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sends one mail through the configured SMTP host using the stored user name and password. A
    ''' subject that contains "New Data" counts as an automatic alert, so both success and failure
    ''' are written to the log list with a time stamp instead of a dialog. Any other subject reports
    ''' success, or the exception text, in a message box.
    ''' </summary>
    Private Sub SendInstantMessage(ByVal Subj As String, ByVal Body As String, ByVal Recipient As String)

        Dim From As String, SMTP_Server As Object, mailSubject As Object, mailBody As Object

        Dim sTo As String = Recipient

        ' Sender, host and subject are trimmed of surrounding spaces; the recipient and body are
        ' used as given.
        From = Trim$(AlertMessage.SenderEmailAddress)
        SMTP_Server = Trim$(AlertMessage.EmailHost)
        mailSubject = Trim$(Subj)
        mailBody = Body

        Dim sMess As String

        Try
            ' Both the message and the client are disposed when the Using blocks end, including
            ' when Send throws.
            Using objMail As New System.Net.Mail.MailMessage(From, sTo, mailSubject, mailBody)

            Using objLocMail As New System.Net.Mail.SmtpClient(SMTP_Server)

            sMess = " "

            objLocMail.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network

            objLocMail.Credentials = New System.Net.NetworkCredential(AlertMessage.EmailUserName, AlertMessage.EmailPassword)

            objLocMail.Send(objMail)

            ' InStr gives the 1-based position of the text, or 0 when it is absent, so any
            ' position counts. For example, "New Data for AL09" gives 1.
            If InStr(Subj, "New Data") > 0 Then
                sMess = "New Data Alert sent.."
                LogForm.LogListBox.Items.Add(" " + Format(Now, "hh:mm:ss tt") + sMess)
            Else
                MessageBox.Show("The message has been sent to " + objMail.To.ToString, "Mail", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
            End Using
            End Using

        Catch ex As System.FormatException

            ' MailMessage throws FormatException for a malformed sender or recipient address. That
            ' error takes the same log-or-dialog path as a send failure.
            If InStr(Subj, "New Data") > 0 Then
                ErrorString = "SMTP Error check IM setup.."
                LogForm.LogListBox.Items.Add(" " + Format(Now, "hh:mm:ss tt") + ErrorString)
            Else
                MessageBox.Show(ex.Message, " ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As System.Net.Mail.SmtpException

            ' SmtpException comes from Send when the server or the connection fails.
            If InStr(Subj, "New Data") > 0 Then
                ErrorString = "SMTP Error check IM setup.."
                LogForm.LogListBox.Items.Add(" " + Format(Now, "hh:mm:ss tt") + ErrorString)
            Else
                MessageBox.Show(ex.Message, " ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception

            ' Any other exception is handled the same way as the two above, so no error leaves
            ' this method.
            If InStr(Subj, "New Data") > 0 Then
                ErrorString = "SMTP Error check IM setup.."
                LogForm.LogListBox.Items.Add(" " + Format(Now, "hh:mm:ss tt") + ErrorString)
            Else
                MessageBox.Show(ex.Message, " ", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If

        End Try

    End Sub
    ''' <summary>
    ''' The forecast type and track selection change before any of the early exits below, so they
    ''' stay on direct hit when no storm is loaded. Cancelling the county dialog goes back to the
    ''' normal track, as unticking Alternate Track does.
    ''' </summary>
    Private Sub SetDirectHitAltTrack()
        _mapMaster.MapDisplaySettings.ForecastType = DisplaySettings.Forecast_Types.Alternate_DirectHit
        _mapMaster.AlternateTrackSelection = mapDraw_ThinkGeoV6.AlternateTrack.DirectHit

        ' Stopping the timer comes before the early exit, so animation stops even when no storm is
        ' loaded.
        AnimateTimer.Enabled = False 'animation next check event to finish
        ' The storm name in element 1 of Advisory1 decides whether a storm is loaded; a name of
        ' only spaces counts as blank.
        If Trim(Advisory1(1).StormName) = "" Then Exit Sub
        SelectCountyForm.ShowDialog()
        ' A cancelled county choice hides the alternate track, and SetNormalTrack then resets the
        ' forecast type, the flag, the advisories and the shapes.
        If SelectCountyForm.DialogResult = DialogResult.Cancel Then
            _mapMaster.MapDisplaySettings.DisplayAlternateTrack = False
            SetNormalTrack()
            Exit Sub
        End If
        ' The original track is saved only when no alternate track is flagged as on. Direct hit
        ' then sets the flag, so choosing direct hit twice saves only once.
        If AlternateTrackOn = False Then
            SaveOriginalTrack()
        End If
        PreviousAdvyRecord = 0 'default to 0 so it can be redetermined
        AlternateTrackOn = True
        AlternateTrack = AlternateTrackType.atDirectHit

        ComputeAlternateDirectHit()

        PreviousAdvyRecord = 0 'default to 0 so it can be redetermined


        ' Each collection that is displayed takes its selected storm's direct-hit advisory as the
        ' selection before the shapes are reloaded.
        If archiveStorms.Display Then archiveStorms.SelectedStorm.SelectedAdvisory = archiveStorms.SelectedStorm.DirectHitAdvisory
        If activeStorms.Display Then activeStorms.SelectedStorm.SelectedAdvisory = activeStorms.SelectedStorm.DirectHitAdvisory

        LoadAllStormShapes(True) 'this will include 2nd storm in the storm list
    End Sub

    ''' <summary>
    ''' Unlike direct hit, there is no county dialog, and the alternate track is worked out by
    ''' ComputeAvgError. When an alternate track was flagged as on, the flag is cleared and no save
    ''' is made. The method never sets the flag, so it is False afterwards. For example, direct hit
    ''' then left leaves AlternateTrackOn False, and a following right does call SaveOriginalTrack.
    ''' </summary>
    Private Sub SetLeftAltTrack()
        _mapMaster.MapDisplaySettings.ForecastType = DisplaySettings.Forecast_Types.Alternate_Left
        _mapMaster.AlternateTrackSelection = mapDraw_ThinkGeoV6.AlternateTrack.Left

        ' The standard advisory is restored before the early exit, so with no storm loaded the
        ' selection still moves off any earlier alternate advisory.
        If archiveStorms.Display Then archiveStorms.SelectedStorm.RestoreStandardAdvisoryAsSelection()
        If activeStorms.Display Then activeStorms.SelectedStorm.RestoreStandardAdvisoryAsSelection()

        AnimateTimer.Enabled = False 'animation next check event to finish
        If Trim(Advisory1(1).StormName) = "" Then Exit Sub
        If AlternateTrackOn = False Then
            SaveOriginalTrack()
        Else
            PreviousAdvyRecord = 0 'default to 0 so it can be redetermined
            AlternateTrackOn = False
        End If
        PreviousAdvyRecord = 0 'default to 0 so it can be redetermined
        ComputeAvgError()

        ' After the recompute, each displayed collection's selected storm switches to its
        ' left-track advisory for the reload.
        If archiveStorms.Display Then archiveStorms.SelectedStorm.SelectedAdvisory = archiveStorms.SelectedStorm.AlternateTrackLeftAdvisory
        If activeStorms.Display Then activeStorms.SelectedStorm.SelectedAdvisory = activeStorms.SelectedStorm.AlternateTrackLeftAdvisory
        LoadAllStormShapes(True) 'this will include 2nd storm in the storm list

        PreviousAdvyRecord = 0 'default to 0 so it can be redetermined
    End Sub

    ''' <summary>
    ''' Does the same steps as SetLeftAltTrack with the right-side forecast type, track selection
    ''' and advisory. The only difference is that the standard advisories are restored before the
    ''' settings change.
    ''' </summary>
    Private Sub SetRightAltTrack()

        If archiveStorms.Display Then archiveStorms.SelectedStorm.RestoreStandardAdvisoryAsSelection()
        If activeStorms.Display Then activeStorms.SelectedStorm.RestoreStandardAdvisoryAsSelection()

        _mapMaster.MapDisplaySettings.ForecastType = DisplaySettings.Forecast_Types.Alternate_Right
        _mapMaster.AlternateTrackSelection = mapDraw_ThinkGeoV6.AlternateTrack.Right

        AnimateTimer.Enabled = False 'animation next check event to finish
        If Trim(Advisory1(1).StormName) = "" Then Exit Sub

        ' The flag handling matches SetLeftAltTrack: save when off, otherwise clear. The flag is
        ' False when this method returns.
        If AlternateTrackOn = False Then
            SaveOriginalTrack()
        Else
            PreviousAdvyRecord = 0 'default to 0 so it can be redetermined
            AlternateTrackOn = False
        End If
        PreviousAdvyRecord = 0 'default to 0 so it can be redetermined
        ComputeAvgError()

        If archiveStorms.Display Then archiveStorms.SelectedStorm.SelectedAdvisory = archiveStorms.SelectedStorm.AlternateTrackRightAdvisory
        If activeStorms.Display Then activeStorms.SelectedStorm.SelectedAdvisory = activeStorms.SelectedStorm.AlternateTrackRightAdvisory
        LoadAllStormShapes(True)  'this will include 2nd storm in the storm list

        PreviousAdvyRecord = 0 'default to 0 so it can be redetermined

    End Sub

    ''' <summary>
    ''' This method changes the settings and the advisory selection and reloads the shapes; it
    ''' clears AlternateTrackOn, so the menus show the alternate track off.
    ''' </summary>
    Private Sub SetNormalTrack()
        _mapMaster.MapDisplaySettings.ForecastType = DisplaySettings.Forecast_Types.Normal
        _mapMaster.AlternateTrackSelection = mapDraw_ThinkGeoV6.AlternateTrack.Normal
        AlternateTrackOn = False

        ' Both displayed collections go back to their standard advisory before the shapes are
        ' reloaded.
        If activeStorms.Display Then activeStorms.SelectedStorm.RestoreStandardAdvisoryAsSelection()
        If archiveStorms.Display Then archiveStorms.SelectedStorm.RestoreStandardAdvisoryAsSelection()
        PreviousAdvyRecord = 0 'default to 0 so it can be redetermined
        LoadAllStormShapes(True)

    End Sub

    ''' <summary>
    ''' This drops any alternate track, also on the map, and goes back to the normal track, as a
    ''' new advisory or storm needs.
    ''' </summary>
    Private Sub DropAlternateTrack()
        ' Nothing happens unless the flag is set. Because the left and right tracks leave it
        ' False, only a direct-hit track that is still flagged goes through this path.
        If AlternateTrackOn Then
            AlternateTrackOn = False
            ' The original track is restored before SetNormalTrack reloads the shapes, and
            ' SetMenuValues runs last so it reads the settings that are already reset.
            RestoreOriginalTrack()
            _mapMaster.MapDisplaySettings.DisplayAlternateTrack = False
            SetNormalTrack()
            SetMenuValues()
        End If
    End Sub

    ''' <summary>
    ''' The parameter hides the activeStorms field inside this method. True reads the active map
    ''' history and False reads the archive history. Back is enabled when an earlier extent exists,
    ''' and Forward when a later one does.
    ''' </summary>
    Private Sub SetForwardBackButtons(ByVal activeStorms As Boolean)
        If activeStorms Then
            btnBack.Enabled = MapHistory.HasExtentHistory
            btnForward.Enabled = MapHistory.HasExtentForward
        Else
            btnBack.Enabled = MapHistoryArchive.HasExtentHistory
            btnForward.Enabled = MapHistoryArchive.HasExtentForward
        End If
    End Sub

    ''' <summary>
    ''' Writes an event-log entry, then attaches the hover texts to the map, time, advisory, overlay
    ''' and history buttons. Each call creates a new ToolTip component.
    ''' </summary>
    Private Sub SetToolTipTexts()
        Dim ToolTip1 As New ToolTip
        WriteToEventLog("Set Tool Tips", "Hurrevac", EventLogEntryType.Information, "Application")

        ToolTip1.SetToolTip(FullExtentButton, "Left Click - Full Extent Map / Right Click - Local Map")
        ToolTip1.SetToolTip(AreaSelectButton, "Area Zoom Select Tool (click/drag)")
        ToolTip1.SetToolTip(ZoomInButton, "Left Click - Zoom IN 20% / Right Click - Zoom IN 40%")
        ToolTip1.SetToolTip(ZoomOutButton, "Left Click - Zoom OUT 20% / Right Click - Zoom OUT 40%")
        ToolTip1.SetToolTip(PanButton, "Pan Tool (click/drag to move map)")

        ToolTip1.SetToolTip(TimeForwardButton, "Left Click - Move Storm Ahead 1 hr / Right Click - Ahead 6hr")
        ToolTip1.SetToolTip(TimeBackButton, "Left Click - Move Storm Back 1 hr / Right Click - Back 6hr")
        ToolTip1.SetToolTip(AnimateButton, "Left Click - Toggle Animation On-Off/Right Click - Faster Animation")
        ToolTip1.SetToolTip(NextAdvisoryButton, "Left Click - Next Advisory / Right Click - Next x3")
        ToolTip1.SetToolTip(PreviousAdvisoryButton, "Left Click - Previous Advisory / Right Click - Previous x3")
        ToolTip1.SetToolTip(WindRingsButton, "Left Click - Toggle Hourly Wind Ranges On-Off / Right Click - Wind Range Rings Only")
        ToolTip1.SetToolTip(ErrorSwathButton, "Left Click - Toggle 120-hr Error Swath On-Off / Right Click - Swath + Winds")
        ToolTip1.SetToolTip(WindSwathButton, "Toggle 72-hr Wind Swath On-Off")
        ToolTip1.SetToolTip(WarningsButton, "Toggle Watches/Warnings On-Off")
        ToolTip1.SetToolTip(LabelsButton, "Left Click - Toggle Advisory Labels On-Off / Right Click - Label Setup")
        ToolTip1.SetToolTip(ProbsButton, "Toggle Wind Prob Locations On-Off ")
        ToolTip1.SetToolTip(ActiveCollapseButton, "Collapse ALL")

        ToolTip1.SetToolTip(btnForward, "Go Forward to Next Map Extent")
        ToolTip1.SetToolTip(btnBack, "Go Back to Previous Map Extent")
        ToolTip1.SetToolTip(btnReset, "Left Click - Reset Storm Features and Annotation to Default / Right Click - Make Current Selections the Default")
    End Sub

    ''' <summary>
    ''' Only the tab that is showing, where index 0 is active and any other index is archive, has
    ''' its displayed storms hidden and their file paths recorded. The other list keeps its previous
    ''' value, and HideExerciseWizard copes with that through its Nothing checks. The map is redrawn
    ''' before the wizard form opens on top with the map connector.
    ''' </summary>
    Private Sub ShowExerciseWizard()
        ' ShowExerciseWizardOnly is called on the live settings object, so the clone is what keeps
        ' the earlier values; HideExerciseWizard puts that clone back whole.
        _exWizDisplayHolder = _mapMaster.MapDisplaySettings.Clone()
        _mapMaster.MapDisplaySettings.ShowExerciseWizardOnly()
        If ActiveAndArchiveTab.SelectedIndex = 0 Then
            _activeStormsShowing = New List(Of String)()
            ' File paths are recorded instead of Storm objects, and the restore matches by path.
            ' For example, if two of three active storms are shown, both paths are kept and both
            ' storms are hidden.
            For Each activeStorm As Storm In activeStorms
                If (activeStorm.Display) Then
                    _activeStormsShowing.Add(activeStorm.StormFileFullPath)
                    activeStorm.Display = False
                End If
            Next
        Else
            _archiveStormsShowing = New List(Of String)()
            For Each arcStorm As Storm In archiveStorms
                If (arcStorm.Display) Then
                    _archiveStormsShowing.Add(arcStorm.StormFileFullPath)
                    arcStorm.Display = False
                End If
            Next
        End If
        FinalizeMap(False)
        ' The flag is set only after the map is redrawn, and HideExerciseWizard checks it to
        ' ignore calls made while the wizard is off.
        _exWizOn = True
        ExerciseForm1.mapConnector = _mapMaster
        ExerciseForm1.TopMost = True
        ExerciseForm1.Show()
    End Sub

    ''' <summary>
    ''' The counterpart of ShowExerciseWizard, called by the wizard forms when the wizard ends: the
    ''' kept display settings and the storms it hid are put back, and the polling goes on.
    ''' </summary>
    Friend Sub HideExerciseWizard()
        ' A second call returns at once, so the saved settings are not applied twice.
        If Not _exWizOn Then Exit Sub
        _exWizOn = False
        _mapMaster.MapDisplaySettings = _exWizDisplayHolder
        For Each activeStorm As Storm In activeStorms
            ' A storm is shown again only if its path was recorded. Storms not in the list keep
            ' their current Display value.
            If _activeStormsShowing IsNot Nothing AndAlso _activeStormsShowing.Contains(activeStorm.StormFileFullPath) Then activeStorm.Display = True
        Next
        For Each arcStorm As Storm In archiveStorms
            If _archiveStormsShowing IsNot Nothing AndAlso _archiveStormsShowing.Contains(arcStorm.StormFileFullPath) Then arcStorm.Display = True
        Next
        ' Both lists are cleared so that a later wizard session starts from new lists.
        _activeStormsShowing = Nothing
        _archiveStormsShowing = Nothing
        FinalizeMap(False)
        ' MainTimer_Tick switched the polling off while the wizard was on.
        MainTimer.Enabled = CurrentSetupSettings.AutoStatusCheck
    End Sub
    ''' <summary>
    ''' Moves the map straight to the stored local extent without touching the extent history
    ''' buttons.
    ''' </summary>
    Private Sub ShowLocalMap()
        StormMap.CurrentExtent = MapLocalExtent
    End Sub

    ''' <summary>
    ''' Each active storm that is checked but not the selected one shows its inactive track at its
    ''' last advisory, which is index Count - 1.
    ''' </summary>
    Private Sub ShowInactiveStormTracks()
        For Each theStorm As Storm In activeStorms
            If Not theStorm.Selected AndAlso theStorm.Checked Then theStorm.ShowInactiveTrack(theStorm.Advisories(theStorm.Advisories.Count - 1))
        Next
    End Sub

    Private Sub ShowInactiveArchivedStormTracks()
        ' 9999 marks "no storm selected", and in that case every displayed, unselected archive
        ' storm shows its inactive track. Otherwise only storms from the selected storm's year do.
        ' For example, a selected 2005 storm limits this to 2005 storms.
        Dim selectedYear As Integer = 9999
        If archiveStorms.SelectedStorm IsNot Nothing Then selectedYear = archiveStorms.SelectedStorm.Year
        For Each tempStorm As Storm In archiveStorms
            If Not tempStorm.Selected AndAlso tempStorm.Display Then
                If selectedYear = 9999 OrElse tempStorm.Year = selectedYear Then tempStorm.ShowInactiveTrack(tempStorm.Advisories(tempStorm.Advisories.Count - 1))
            End If

        Next
    End Sub

    ''' <summary>
    ''' A map print passes a bitmap of the map at its current size; other print types open the form
    ''' without one. The graphics folder is handed in and read back after the dialog closes, so the
    ''' next print starts in the folder chosen last. A form shown with ShowDialog is not disposed on
    ''' close, so it is disposed here.
    ''' </summary>
    Private Sub ShowPrintForm()
        Dim ThePForm As PrintForm
        If PrintSelection = TypeOfPrint.PrintMap Then
            ThePForm = New PrintForm(StormMap.GetBitmap(StormMap.Width, StormMap.Height))
        Else
            ThePForm = New PrintForm()
        End If
        ThePForm.GraphicsPath = _printGraphicsDir
        ThePForm.ShowDialog()
        _printGraphicsDir = ThePForm.GraphicsPath
        ThePForm.Dispose()
    End Sub

    ''' <summary>
    ''' Sets the toolbar button borders and the settings-tree check boxes from the display settings.
    ''' A border of 4 is used when a setting is on and 10 when it is off. The trees of the active
    ''' and archive collections are updated only when that collection is displayed.
    ''' </summary>
    Private Sub StormOptionButtons()


        ' SettingMenuValues stays True for the whole update and is set back to False at the end.
        SettingMenuValues = True


        With _mapMaster.MapDisplaySettings


            If .DisplayErrorCone Then
                ErrorSwathButton.BorderStyleAdv = CType(4, ButtonAdvBorderStyle)
                If activeStorms.Display Then SelectCheckBoxItem(ActiveSettingsTreeView, {"storm features", "120-hr error swath"}, "error swath", .DisplayErrorCone, Nothing)
                If archiveStorms.Display Then SelectCheckBoxItem(ArchiveSettingsTreeView, {"storm features", "120-hr error swath"}, "error swath", .DisplayErrorCone, Nothing)
            Else
                ErrorSwathButton.BorderStyleAdv = CType(10, ButtonAdvBorderStyle)
            End If

            ' The swath-plus-winds setting can only turn the error swath border to 4, never back
            ' to 10. So the button shows on when either cone setting is on: cone off with winds on
            ' gives 10 and then 4.
            If .DisplayErrorCone34k Then
                ErrorSwathButton.BorderStyleAdv = CType(4, ButtonAdvBorderStyle)

                If activeStorms.Display Then SelectCheckBoxItem(ActiveSettingsTreeView, {"storm features", "120-hr error swath"}, "swath + winds", .DisplayErrorCone34k, Nothing)
                If archiveStorms.Display Then SelectCheckBoxItem(ArchiveSettingsTreeView, {"storm features", "120-hr error swath"}, "swath + winds", .DisplayErrorCone34k, Nothing)
            End If

            ' The parent "120-hr error swath" box follows only DisplayErrorCone, whatever the
            ' winds variant is.
            If activeStorms.Display Then SelectCheckBoxItem(ActiveSettingsTreeView, {"storm features"}, "120-hr error swath", .DisplayErrorCone, Nothing)
            If archiveStorms.Display Then SelectCheckBoxItem(ArchiveSettingsTreeView, {"storm features"}, "120-hr error swath", .DisplayErrorCone, Nothing)

            If .DisplayWindRings Then
                WindRingsButton.BorderStyleAdv = CType(4, ButtonAdvBorderStyle)
            Else
                WindRingsButton.BorderStyleAdv = CType(10, ButtonAdvBorderStyle)
            End If
            If activeStorms.Display Then SelectCheckBoxItem(ActiveSettingsTreeView, {"storm features"}, "Hourly Wind Ranges", .DisplayWindRings, Nothing)
            If archiveStorms.Display Then SelectCheckBoxItem(ArchiveSettingsTreeView, {"storm features"}, "Hourly Wind Ranges", .DisplayWindRings, Nothing)

            If .DisplayWindSwath Then
                WindSwathButton.BorderStyleAdv = CType(4, ButtonAdvBorderStyle)
            Else
                WindSwathButton.BorderStyleAdv = CType(10, ButtonAdvBorderStyle)
            End If
            If activeStorms.Display Then SelectCheckBoxItem(ActiveSettingsTreeView, {"storm features"}, "72-hr wind swath", .DisplayWindSwath, Nothing)
            If archiveStorms.Display Then SelectCheckBoxItem(ArchiveSettingsTreeView, {"storm features"}, "72-hr wind swath", .DisplayWindSwath, Nothing)

            If .DisplayWindProbabilities Then
                ProbsButton.BorderStyleAdv = CType(4, ButtonAdvBorderStyle)
            Else
                ProbsButton.BorderStyleAdv = CType(10, ButtonAdvBorderStyle)
            End If
            ' This check runs after the probabilities check and sets the same border, so the Probs
            ' button ends up following DisplayWindProbabilityLocations.
            If .DisplayWindProbabilityLocations Then
                ProbsButton.BorderStyleAdv = CType(4, ButtonAdvBorderStyle)
            Else
                ProbsButton.BorderStyleAdv = CType(10, ButtonAdvBorderStyle)
            End If
            If .DisplayWatchesWarnings Then
                WarningsButton.BorderStyleAdv = CType(4, ButtonAdvBorderStyle)
            Else
                WarningsButton.BorderStyleAdv = CType(10, ButtonAdvBorderStyle)
            End If
            If activeStorms.Display Then SelectCheckBoxItem(ActiveSettingsTreeView, {"storm features"}, "Watches/Warnings", .DisplayWatchesWarnings, Nothing)
            If archiveStorms.Display Then SelectCheckBoxItem(ArchiveSettingsTreeView, {"storm features"}, "Watches/Warnings", .DisplayWatchesWarnings, Nothing)

            If .DisplayForecastInfoLabels Then
                LabelsButton.BorderStyleAdv = CType(4, ButtonAdvBorderStyle)
            Else
                LabelsButton.BorderStyleAdv = CType(10, ButtonAdvBorderStyle)
            End If

        End With

        ' The map cursor follows the Pan button's border. The hand cursor is made once from the
        ' resource icon and kept in _panCursor for later calls.
        If PanButton.BorderStyleAdv = CType(4, ButtonAdvBorderStyle) Then
            If _panCursor Is Nothing Then _panCursor = New Cursor(My.Resources.Hand_Move.GetHicon())
            StormMap.Cursor = _panCursor
        Else
            StormMap.Cursor = Cursors.Arrow
        End If
        SettingMenuValues = False
    End Sub

End Class
