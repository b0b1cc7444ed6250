' Handlers for the manual advisory entry form's boxes, combos and buttons, all sharing form-level
' state with the rest of the partial class. Combo handlers return early while LoadingComboBoxItems
' is set, and skip their edit work while DontDoAgain is set, so programmatic fills do not count as
' user edits. ManualDataEntryEdited and dataIsDirty track unsaved changes and are checked before
' closing or switching advisories. The fill, clear and restore buttons share the per-box arrays
' through InputBoxesToArray and ArrayToInputBoxes. Programmer-only buttons first call
' GetPermission and stop unless it sets goodtogo.
Imports System.Math

Partial Public Class ManualEntryForm
    Inherits HurrevacBaseForm

#Region "Data Entry Box Info Routines"
#Region "Edit Data Variables"
#End Region
    ''' <summary>
    ''' Reformats a box when it loses focus, picking the format from substrings of its lower-cased
    ''' name, so one handler can serve every input box. Val reads only the leading number, so text
    ''' such as "25.6N" becomes 25.6 and unreadable text becomes 0.
    ''' </summary>
    Private Sub InputBoxes_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim BoxNumber As String
        Dim BoxOutput As Single

        ' Give it a White background
        sender.backcolor = Color.White
        ' Example: typing "25.66" in a lat box gives " 25.7". InvariantCulture keeps a period as
        ' the decimal mark on any locale.
        sender.forecolor = Color.Black
        BoxNumber = LCase(sender.name)
        If InStr(BoxNumber, "lat") > 0 Then
            BoxOutput = Val(Trim(sender.text))
            sender.text = BoxOutput.ToString(" ##.0", System.Globalization.CultureInfo.InvariantCulture)
        End If
        If InStr(BoxNumber, "lon") > 0 Then
            BoxOutput = Val(Trim(sender.text))
            sender.text = BoxOutput.ToString(" ###.0", System.Globalization.CultureInfo.InvariantCulture)
        End If
        ' Max wind keeps whole knots only; with the " ###" pattern a value of 0 shows as a single
        ' space.
        If InStr(BoxNumber, "maxwind") > 0 Then
            BoxOutput = Val(Trim(sender.text))
            sender.text = Format(BoxOutput, " ###")
        End If
        ' Ranges above 999 are reset to 0, which then displays as a blank space, so an
        ' out-of-range entry is wiped rather than truncated.
        If InStr(BoxNumber, "34ktrange") > 0 Then  ' Max 34Kt Range
            BoxOutput = Val(Trim(sender.text))
            If BoxOutput > 999 Then BoxOutput = 0
            sender.text = Format(BoxOutput, " ###")
        End If
        If InStr(BoxNumber, "50ktrange") > 0 Then  ' Max 50Kt Range
            BoxOutput = Val(Trim(sender.text))
            If BoxOutput > 999 Then BoxOutput = 0
            sender.text = Format(BoxOutput, " ###")
        End If
        If InStr(BoxNumber, "64ktrange") > 0 Then  ' Max 64Kt Range
            BoxOutput = Val(Trim(sender.text))
            If BoxOutput > 999 Then BoxOutput = 0
            sender.text = Format(BoxOutput, " ###")
        End If
    End Sub
#End Region

    ''' <summary>
    ''' One-shot timer started by AdvisoryNumberCombo after it reloads the boxes. On its first tick
    ''' it turns itself off, clears the edited flag again and puts the cursor in the first latitude
    ''' box.
    ''' </summary>
    Private Sub ManualDataEntryTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManualDataEntryTimer.Tick
        ManualDataEntryTimer.Enabled = False
        ManualDataEntryEdited = False
        InitLat.Focus()
    End Sub

    Private Sub AdvyDateCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdvyDateCombo.SelectedIndexChanged
        Dim theMode As Integer
        If LoadingComboBoxItems Then Exit Sub
        If DontDoAgain = False Then
            ManualDataEntryEdited = True
            theMode = 2
            ' The date list maps in reverse order: with 31 items, index 0 gives day 31 and index
            ' 30 gives day 1.
            EditDate = Math.Abs(AdvyDateCombo.SelectedIndex - AdvyDateCombo.Items.Count)
            ' Mode 2 tells UpdateDateTimeBoxes that the day changed; the month handler passes mode
            ' 1.
            UpdateDateTimeBoxes(EditYear, EditMonth, EditDate, EditTime, theMode)
        End If
    End Sub

    Private Sub AdvyMonthCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdvyMonthCombo.SelectedIndexChanged
        Dim theMode As Integer
        If LoadingComboBoxItems Then Exit Sub
        If DontDoAgain = False Then
            ManualDataEntryEdited = True
            theMode = 1
            ' Months are listed in reverse as well: index 0 gives 12 (December) and index 11 gives
            ' 1.
            EditMonth = Abs(AdvyMonthCombo.SelectedIndex - 12)
            UpdateDateTimeBoxes(EditYear, EditMonth, EditDate, EditTime, theMode)
        End If
    End Sub

    Private Sub AdvisoryNumberCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdvisoryNumberCombo.SelectedIndexChanged
        If LoadingComboBoxItems Then Exit Sub
        ' The stored box arrays belong to the advisory being left, so restoring them is disabled
        ' once another advisory is picked.
        Me.RestoreBoxesButton.Enabled = False
        If DontDoAgain = False Then
            If dataIsDirty Then
                ' Unsaved edits are offered for saving before UpdateInputBoxes overwrites the
                ' boxes with the newly selected advisory.
                If MsgBox("Save Current Advisory Data?", MsgBoxStyle.YesNo, "Save Advisory Data") = MsgBoxResult.Yes Then SaveData()
            End If
            UpdateInputBoxes()
            ManualDataEntryTimer.Enabled = True
            ManualDataEntryEdited = False
        End If
        ' Cleared even when DontDoAgain skipped the reload, so a later switch does not prompt
        ' about older edits.
        dataIsDirty = False
        previousAdvNumber = Me.AdvisoryNumberCombo.SelectedItem.ToString
    End Sub
    Private Sub AdvyTimeCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdvyTimeCombo.SelectedIndexChanged
        If LoadingComboBoxItems Then Exit Sub
        UpdateVerifyTimes()
    End Sub
    Private Sub CancelBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelBtn.Click
        Dim theMessage As MsgBoxResult
        If ManualDataEntryEdited Then
            theMessage = MsgBox("One or more data fields have been changed. Do you want to exit anyway? ", _
             MsgBoxStyle.OkCancel)
            If theMessage = MsgBoxResult.Cancel Then Exit Sub
            Me.Close()
        Else
            Me.Close()
        End If
        ' Runs only when the form is actually closed; choosing Cancel in the prompt exits above
        ' without resetting the basin.
        DefaultBasin = TempDefaultBasin
    End Sub

    Private Sub ClearBoxesButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearBoxesButton.Click
        ' When the boxes were not filled out, the current values are saved to the arrays first so
        ' Restore can bring them back. After a fill-out the arrays are left as they are.
        If BoxesFilled Then
        Else
            Me.RestoreBoxesButton.Enabled = True
            Me.FillOutBoxesButton.Enabled = False
            InputBoxesToArray()
        End If
        BoxesFilled = False
        ClearInputBoxes()
    End Sub

    Private Sub FillOutBoxesButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FillOutBoxesButton.Click
        Dim counter As Int16
        Dim counterA As Int16
        Dim counterB As Int16
        BoxesFilled = True
        InputBoxesToArray()
        Me.RestoreBoxesButton.Enabled = True


        ' Lat, lon and max wind arrays use indexes 0 to 7. The first empty slot found from index 1
        ' on, along with every slot after it, gets the last non-empty value. Example: 25, 26, 27,
        ' 0, 0... becomes 25, 26, 27, 27, 27... If slot 0 is empty nothing is filled. Any entry
        ' Val reads as 0 counts as empty, and later non-zero entries past the first gap are
        ' overwritten too.
        For counter = 1 To 7
            If Val(LatBox(counter)) = 0 Then
                If Val(LatBox(counter - 1)) = 0 Then Exit For
                For counterA = counter To 7
                    LatBox(counterA) = LatBox(counterA - 1)
                Next
                Exit For
            End If
        Next

        For counter = 1 To 7
            If Val(LonBox(counter)) = 0 Then
                If Val(LonBox(counter - 1)) = 0 Then Exit For
                For counterA = counter To 7
                    LonBox(counterA) = LonBox(counterA - 1)
                Next
                Exit For
            End If
        Next

        For counter = 1 To 7
            If Val(MaxWindBox(counter)) = 0 Then
                If Val(MaxWindBox(counter - 1)) = 0 Then Exit For
                For counterA = counter To 7
                    MaxWindBox(counterA) = MaxWindBox(counterA - 1)
                Next
                Exit For
            End If
        Next

        ' Each range array holds four groups of six slots, starting at 0, 6, 12 and 18. Each group
        ' is filled on its own. Unlike the track arrays, leading empty slots are skipped and
        ' scanning goes on. Example: 0, 0, 50, 0, 0, 0 becomes 0, 0, 50, 50, 50, 50.
        For counterB = 0 To 18 Step 6
            For counter = counterB + 1 To counterB + 5
                If Val(Range34Box(counter)) = 0 Then
                    If Val(Range34Box(counter - 1)) = 0 Then
                        Continue For
                    Else
                        For counterA = counter To CInt(counterB + 5)
                            Range34Box(counterA) = Range34Box(counterA - 1)
                        Next
                        Exit For
                    End If
                End If
            Next
        Next

        For counterB = 0 To 18 Step 6
            For counter = counterB + 1 To counterB + 5
                If Val(Range50Box(counter)) = 0 Then
                    If Val(Range50Box(counter - 1)) = 0 Then
                        Continue For
                    Else
                        For counterA = counter To CInt(counterB + 5)
                            Range50Box(counterA) = Range50Box(counterA - 1)
                        Next
                        Exit For
                    End If
                End If
            Next
        Next

        For counterB = 0 To 18 Step 6
            For counter = counterB + 1 To counterB + 5
                If Val(Range64Box(counter)) = 0 Then
                    If Val(Range64Box(counter - 1)) = 0 Then
                        Continue For
                    Else
                        For counterA = counter To CInt(counterB + 5)
                            Range64Box(counterA) = Range64Box(counterA - 1)
                        Next
                        Exit For
                    End If
                End If
            Next
        Next
        ' Pushes the filled arrays back into the visible boxes.
        ArrayToInputBoxes()
    End Sub

    Private Sub RestoreBoxesButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RestoreBoxesButton.Click
        ArrayToInputBoxes()
        ' Fill-out is enabled again because the boxes now hold the array contents instead of
        ' filled-out values.
        Me.FillOutBoxesButton.Enabled = True
    End Sub

    Private Sub WarningsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarningsButton.Click
        Dim theGetAll As Boolean
        theGetAll = True
        ' The edited flag is reset before the modal warnings dialog opens, so only changes made in
        ' this session of the dialog set it.
        WarnEdited = False
        WarningsForm.ShowDialog()
    End Sub
    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveButton.Click
        SaveData()
        ' The form stays open when SaveData leaves DataIsOk false, so the user can correct the
        ' entries.
        If DataIsOk Then Me.Close()

    End Sub

#Region "CleanUp"
    Private Sub SpecialOptionsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpecialOptionsButton.Click
        Dim OptionList As String = ""
        Dim goodtogo As Boolean
        ' GetPermission sets goodtogo through its argument. The menu only lists keyboard shortcuts
        ' and runs nothing itself.
        Call GetPermission(goodtogo)
        If Not goodtogo Then Exit Sub
        OptionList = "Programmer Options:" & ControlChars.Cr
        OptionList = OptionList + "CleanUp Data Shown  Alt-U" & ControlChars.Cr
        OptionList = OptionList + "Move Entire Track   Alt-M" & ControlChars.Cr
        OptionList = OptionList + "Create Advys Text   Alt-A" & ControlChars.Cr
        OptionList = OptionList + "Create Faux WindProbs Alt-P" & ControlChars.Cr
        MsgBox(OptionList)
    End Sub

    Private Sub CleanUpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CleanUpButton.Click
        Dim MsgTemp As String = ""
        Dim goodtogo As Boolean
        Dim Response As MsgBoxResult
        Call GetPermission(goodtogo)
        If Not goodtogo Then Exit Sub
        MsgTemp = "Clean Up function takes the wind ranges" & ControlChars.Cr
        MsgTemp = MsgTemp & "and adjusts them all based on the ratio" & ControlChars.Cr
        MsgTemp = MsgTemp & "of current MaxWind to current 34kt wind range" & ControlChars.Cr
        MsgTemp = MsgTemp & "and adjusts the current Pressure to match winds"
        Response = MsgBox(MsgTemp, MsgBoxStyle.OkCancel)
        ' DoCleanUp runs only after the user confirms the description with OK.
        If Response = MsgBoxResult.Ok Then DoCleanUp()
    End Sub
#End Region

#Region "AdvyText"
    Private Sub AdvyTextButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AdvyTextButton.Click
        Dim MsgTemp As String = ""
        Dim goodtogo As Boolean
        Dim Response As MsgBoxResult

        Call GetPermission(goodtogo)
        If Not goodtogo Then Exit Sub

        MsgTemp = "Advy Text function creates Pub, FA and discussion" & ControlChars.Cr
        MsgTemp = MsgTemp & "templates for you to edit based on the storm that" & ControlChars.Cr
        MsgTemp = MsgTemp & "is now displayed.  They will be created in .txt files" & ControlChars.Cr
        MsgTemp = MsgTemp & "located in the AdvyText root folder"
        Response = MsgBox(MsgTemp, MsgBoxStyle.OkCancel)
        If Response = MsgBoxResult.Ok Then
            ' The three templates are written in this order: FA, Pub, then discussion.
            WriteFA()
            WritePub()
            WriteDiscuss()
        End If
    End Sub

    Private Sub MoveTrackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveTrackButton.Click
        Dim goodtogo As Boolean
        Call GetPermission(goodtogo)

        If Not goodtogo Then Exit Sub
        MoveStormForm.ShowDialog()
    End Sub
#End Region


    Private Sub DeleteAdvyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteAdvyButton.Click
        'Remove Current Advy
        Dim filePath As String
        ' The advisory is removed from the data, the file is rewritten, and then the storm is
        ' reloaded from the file named on the form, so the map and lists show the shortened record
        ' set.
        DeleteAdvisoryFromFile()
        WriteCurrentDataToDisk(CurrentFilePath)
        filePath = CurrentDataDir & "\" & Trim(Me.FilenameLabel.Text)
        GetAdvisoryData(filePath)

        ' On a load error the form stays open and the record index and map are left unchanged.
        If ErrorFoundInStormComputation Then Exit Sub
        FcstHour = 0
        ' Net effect of these three lines: any record of 1 or more stays the same, and 0 or less
        ' becomes 1. Example: 5 goes to 4 and back to 5; 1 goes to 0 and back to 1.
        CurrentStormThisRecord = CurrentStormThisRecord - 1     'hover through storm display list
        If CurrentStormThisRecord < 0 Then CurrentStormThisRecord = 0
        CurrentStormThisRecord = CurrentStormThisRecord + 1
        Ellaza.StormMap.Refresh()
        ' The two checks are independent. If both shape sets are loaded, the archive stats are
        ' applied last and set the advisory number.
        If ActiveStormShapesAreLoaded Then SelectedStorm.AdvisoryNumber = AdvisoryStats(SelectedStorm.ActiveIndex, CurrentStormThisRecord).AdvisoryNumber
        If ArchiveStormShapesAreLoaded Then SelectedStorm.AdvisoryNumber = ArchiveAdvisoryStats(SelectedStorm.ArchiveIndex, CurrentStormThisRecord).AdvisoryNumber
        ' Reloads the public advisory text for the record now selected before the form closes.
        Ellaza.LoadArchiveAdvisoryText("pub")
        ManualDataEntryEdited = False
        ProbsEdited = False
        Me.Close()
    End Sub

#Region "Create Faux WindProbs"
    Private Sub WindProbsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindProbsButton.Click
        Dim MsgTemp As String = ""
        Dim goodtogo As Boolean
        Dim Response As MsgBoxResult
        Call GetPermission(goodtogo)
        If Not goodtogo Then Exit Sub
        MsgTemp = "Wind Probs function creates faux windprobs" & ControlChars.Cr
        MsgTemp = MsgTemp & "for exercise use, based on variables such as" & ControlChars.Cr
        MsgTemp = MsgTemp & "forecast wind ranges, closest approach and" & ControlChars.Cr
        MsgTemp = MsgTemp & "hour of closest approach.."
        Response = MsgBox(MsgTemp, MsgBoxStyle.OkCancel)
        If Response = MsgBoxResult.Ok Then DoFauxWindProbs()
    End Sub
#End Region
    Private Sub NewStormButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewStormButton.Click
        ' The button only shows a notice; no storm is created.
        MsgBox("This feature is not currently enabled")
    End Sub
End Class
