''' <summary>
''' Lets the user pick a report from a list and choose where it should appear: a new tab, an
''' existing report tab, or floating. The choice goes back to the caller through shared variables
''' such as CurrentReportName and CurrentReportLocation, and through the dialog result. Load fills
''' and trims the list, sets the location option and preselects WantedReportName. Selecting an item
''' shows its explanation, and OK or a double-click checks the choice and closes the form.
''' FormClosed then returns TextAndMapTab to the earlier tab after Cancel, or after a floating
''' choice made from the last tab.
''' </summary>
Public Class ReportsSelectionForm

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click, ReportsList.DoubleClick

        ' Trim turns a missing selection into an empty string, so with nothing selected the
        ' handler ends without a message.
        CurrentReportName = Trim(ReportsList.SelectedItem)
        If CurrentReportName.Length = 0 Then Exit Sub

        ' Everything from the first "(" onward is a display suffix; for example "Risk Profile for
        ' VA (+n.e. NC)" becomes "Risk Profile for VA".
        Dim n As Int16 = InStr(CurrentReportName, "(")

        If n > 0 Then
            CurrentReportName = Trim(Strings.Left(CurrentReportName, n - 1))
        End If

        'this is leftover from analysis sub excursion for now... but if error/maybe others need to return
        If CurrentReportName = "Wind Timing for Single Location" Then
            SingleLocIsLatLon = False
        End If

        If ReportLocation1.Checked = True Then CurrentReportLocation = ReportLocation.NewTab
        If ReportLocation2.Checked = True Then CurrentReportLocation = ReportLocation.ExistingTab
        If ReportLocation3.Checked = True Then CurrentReportLocation = ReportLocation.Floating

        Dim TextBoxMessage As String = "You need to select a Report"

        ' This is reached when an item starts with "(", because removing the suffix then leaves an
        ' empty name.
        If CurrentReportName = "" Then
            MsgBox(TextBoxMessage, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        DialogResult = Windows.Forms.DialogResult.OK

        If InStr(CurrentReportName, "Statistics") > 0 Then LocationSpeedDone = False
        Close()
    End Sub

    Private Sub ReportsSelectionForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' The tab count is read before any index change, so TotalTabs - 1 is the index of the last
        ' tab tested below.
        Dim TotalTabs As Int16 = Ellaza.TextAndMapTab.TabPages.Count
        Ellaza.TextAndMapTab.Focus()

        If DialogResult = Windows.Forms.DialogResult.Cancel Then
            ' Only a dialog opened from the (+) tab, the last one, goes back to the tab shown before.
            If Ellaza.TextAndMapTab.SelectedIndex = TotalTabs - 1 AndAlso PreviousTextAndMapTabIndex <> TotalTabs - 1 Then
                Ellaza.TextAndMapTab.SelectedIndex = PreviousTextAndMapTabIndex
            End If
            Close()
            Exit Sub
        End If

        ' When OK is pressed with Floating chosen from the last tab, the form goes back to the
        ' earlier tab just as it does for Cancel.
        If ReportLocation3.Checked = True Then
            If Ellaza.TextAndMapTab.SelectedIndex = TotalTabs - 1 AndAlso PreviousTextAndMapTabIndex <> TotalTabs - 1 Then
                Ellaza.TextAndMapTab.SelectedIndex = PreviousTextAndMapTabIndex
            Else
                'Sub CloseTab does the work for OK clicked on Tab Selected if Floating is Chosen
            End If
            Exit Sub
        End If

    End Sub

    Private Sub ReportsSelectionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim SelectedTab As Syncfusion.Windows.Forms.Tools.TabPageAdv = Ellaza.TextAndMapTab.SelectedTab

        Try
            ' The existing-tab option is offered only when the current tab's name contains
            ' "Report"; otherwise the location falls back to NewTab.
            If InStr(SelectedTab.Name, "Report") > 0 Then
                ReportLocation2.Enabled = True
            Else
                ReportLocation2.Enabled = False
                CurrentReportLocation = ReportLocation.NewTab
            End If

            ' With no analysis tabs an existing-tab choice cannot stand, but a floating choice is
            ' kept.
            If AnalysisTabCount = 0 And CurrentReportLocation <> ReportLocation.Floating Then CurrentReportLocation = ReportLocation.NewTab

            If CurrentReportLocation = ReportLocation.NewTab Then ReportLocation1.Checked = True
            If CurrentReportLocation = ReportLocation.ExistingTab Then ReportLocation2.Checked = True
            If CurrentReportLocation = ReportLocation.Floating Then ReportLocation3.Checked = True


            If RPNamesAddedAlready = False Then
                ' After a plug-in update the profiles listed before give way to those read then.
                For i As Int16 = ReportsList.Items.Count - 1 To 0 Step -1
                    If InStr(ReportsList.Items(i), "Risk Profile for") = 1 Then ReportsList.Items.RemoveAt(i)
                Next

                For c As Int16 = 1 To NumberOfRiskProfiles
                    Dim saveReportPreference As String = ""

                    saveReportPreference = RiskProfileReportNames(c)
                    ' The suffix added here is removed again in OKButton_Click, which keeps only
                    ' the text before "(".
                    If InStr(saveReportPreference, "for VA") > 0 Then
                        saveReportPreference = saveReportPreference & " (+n.e. NC)"
                    End If
                    ReportsList.Items.Add(saveReportPreference)
                Next
                RPNamesAddedAlready = True
            End If

            ' Setting SelectedIndex raises SelectedIndexChanged, which fills the explanation
            ' labels for the preselected report.
            For i As Int16 = 0 To ReportsList.Items.Count - 1
                If ReportsList.Items(i) = WantedReportName Then
                    ReportsList.SelectedIndex = i
                    Exit For
                End If
            Next

            'Remove facility times from list of reports when there are no facilities.
            If TotalFacilities = 0 Then
                ' Only the first entry containing "facility timing" is removed, and Exit For also
                ' stops the loop from indexing past the shortened list.
                For i As Int16 = 0 To ReportsList.Items.Count - 1
                    If InStr(LCase(ReportsList.Items(i)), "facility timing") > 0 Then
                        ReportsList.Items.Remove(ReportsList.Items(i))
                        Exit For
                    End If
                Next
            ElseIf Not ReportsList.Items.Contains("Facility Timing Details") Then
                ' If "Evacuation Timing Single Location" is missing, IndexOf returns -1 and the
                ' new entry is inserted at the top, at index 0.
                ReportsList.Items.Insert(ReportsList.Items.IndexOf("Evacuation Timing Single Location") + 1, "Facility Timing Details")
            End If

        Catch ex As Exception
            ' Any failure, such as no tab being selected, leaves the rest of the list setup undone
            ' and shows no message.
            Exit Sub
        End Try
    End Sub

    Private Sub ReportsList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportsList.SelectedIndexChanged
        Dim SelectedReport As String = CStr(ReportsList.SelectedItem)

        ' The loop stops at the first exact match or, for a risk-profile report, the first
        ' risk-profile entry, so risk-profile names with a display suffix show that entry's text.
        For i As Int16 = 1 To UBound(ReportExplanation)
            ' Index 0 of ReportExplanation is skipped, and if no entry matches, the labels keep
            ' their previous text.
            If ReportExplanation(i).ReportName = SelectedReport Then
                ReportLabel.Text = ReportExplanation(i).ReportName
                MeaningLabel.Text = ReportExplanation(i).ReportExplain
                CautionaryLabel.Text = ReportExplanation(i).ReportCautions
                Exit For
            End If

            If InStr(SelectedReport, "Risk Profile") > 0 AndAlso InStr(ReportExplanation(i).ReportName, "Risk Profile for") > 0 Then
                ReportLabel.Text = ReportExplanation(i).ReportName
                MeaningLabel.Text = ReportExplanation(i).ReportExplain
                CautionaryLabel.Text = ReportExplanation(i).ReportCautions
                Exit For
            End If
        Next
    End Sub

End Class
