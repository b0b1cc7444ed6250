''' <summary>
''' Drives the third step of the exercise track wizard, where the user sets a position and category
''' for each six-hourly advisory between the exercise begin and end dates. Each time the form
''' becomes visible, ProcessStep3 sizes the shared per-advisory arrays, can lay a straight-line
''' track between the endpoints from earlier steps, and loads advisory 1 into the text boxes and
''' category list. The advisory buttons and map clicks write values into those shared arrays at the
''' index ExerciseThisAdvisory and redraw the storm on the map. The step buttons save the current
''' advisory, set MovingBetweenExerWizardForms so closing this form leaves the wizard open, and pass
''' the same map connector to the neighbouring form.
''' </summary>
Public Class ExerciseForm3
    Inherits HurrevacBaseForm
    ''' <summary>
    ''' Declared WithEvents, so MapLocationClicked from whichever map object is assigned through
    ''' mapConnector reaches this form; the step buttons hand that same object on to the other
    ''' wizard forms.
    ''' </summary>
    Private WithEvents _mapMaster As mapDraw_ThinkGeoV6

    Public Property mapConnector() As mapDraw_ThinkGeoV6
        Get
            Return _mapMaster
        End Get
        Set(ByVal value As mapDraw_ThinkGeoV6)
            _mapMaster = value
        End Set
    End Property


    Private Sub ExerciseForm3_FormClosing(ByVal sender As Object, _
       ByVal e As System.Windows.Forms.FormClosingEventArgs) _
       Handles Me.FormClosing

        ' Closing with the wizard turned off, as Cancel does, hides the wizard; a close caused by
        ' a step button leaves it open for the next form, and any other close also hides it.
        If ExerciseWizardOn = False Then
            Ellaza.HideExerciseWizard()
            Exit Sub
        End If

        If MovingBetweenExerWizardForms = True Then
            Exit Sub
        End If
        Ellaza.HideExerciseWizard()
    End Sub


    Private Sub CancelBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Dim Response As MsgBoxResult
        Dim msg As String

        msg = ""
        msg = "Do you want to exit the Track Wizard?"
        Response = MsgBox(msg, MsgBoxStyle.YesNo)
        If Response = MsgBoxResult.No Then
            Exit Sub
        End If

        ' Clearing ExerciseWizardOn before closing makes FormClosing take its first branch and
        ' hide the wizard.
        ExerciseWizardOn = False
        Me.Close()
    End Sub

    Private Sub PrevStepBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrevStepBtn.Click
        MovingBetweenExerWizardForms = True
        ' Box text is saved to the arrays before leaving. Val turns non-numeric text into 0, and
        ' the category is stored as the list index, which matches the entries 0 through 5 that
        ' ProcessStep3 adds.
        ExerWizard3Lats(ExerciseThisAdvisory) = Val(LatText.Text)
        ExerWizard3Lons(ExerciseThisAdvisory) = Val(LonText.Text)
        ExerWizard3Cats(ExerciseThisAdvisory) = SSCatList.SelectedIndex
        ' Closing runs FormClosing while MovingBetweenExerWizardForms is True, so the wizard stays
        ' up while form 2 is shown.
        Me.Close()
        ExerciseForm2.mapConnector = mapConnector
        ExerciseForm2.Show()
        ExerciseForm2.TopMost = True
    End Sub

    Private Sub NextStepBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NextStepBtn.Click
        MovingBetweenExerWizardForms = True

        ExerWizard3Lats(ExerciseThisAdvisory) = Val(LatText.Text)
        ExerWizard3Lons(ExerciseThisAdvisory) = Val(LonText.Text)
        ExerWizard3Cats(ExerciseThisAdvisory) = SSCatList.SelectedIndex
        ExerciseForm4.mapConnector = mapConnector
        Me.Close()
        ExerciseForm4.Show()
        ExerciseForm4.TopMost = True
    End Sub


    Private Sub NextAdvyBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NextAdvyBtn.Click
        Dim AdvTitle As String = ""
        ExerWizard3Lats(ExerciseThisAdvisory) = Val(LatText.Text)
        ExerWizard3Lons(ExerciseThisAdvisory) = Val(LonText.Text)
        ExerWizard3Cats(ExerciseThisAdvisory) = SSCatList.SelectedIndex

        ' Moving past the last advisory clamps back to it and beeps, and its saved values are then
        ' reloaded unchanged.
        ExerciseThisAdvisory = ExerciseThisAdvisory + 1
        If ExerciseThisAdvisory > ExerciseNumRegAdvys Then
            ExerciseThisAdvisory = ExerciseNumRegAdvys
            Beep()
        End If

        ' Each advisory is six hours after the previous one, and the time group cycles through
        ' four entries: with ExerciseDTGStartIndex 2, advisory 3 is 12 hours after the begin date
        ' and uses group (2+3-1) Mod 4 = 0.
        AdvTitle = "   " & Format(DateAdd("h", 6 * (ExerciseThisAdvisory - 1), ExerciseBeginDate), "MM/dd/yy") & "  " & ExerciseTimeGrp((ExerciseDTGStartIndex + ExerciseThisAdvisory - 1) Mod 4)
        AdvisoryLabel.Text = "Advisory #" & Str(ExerciseThisAdvisory) & " of" & Str(ExerciseNumRegAdvys) & " " & AdvTitle

        ' Str gives non-negative numbers a leading space, which Val ignores when the box is read
        ' back.
        LatText.Text = Str(ExerWizard3Lats(ExerciseThisAdvisory))
        LonText.Text = Str(ExerWizard3Lons(ExerciseThisAdvisory))
        SSCatList.SelectedIndex = ExerWizard3Cats(ExerciseThisAdvisory)
        ShowAdvisories()
    End Sub

    Private Sub PrevAdvyBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrevAdvyBtn.Click
        Dim AdvTitle As String = ""

        ExerWizard3Lats(ExerciseThisAdvisory) = Val(LatText.Text)
        ExerWizard3Lons(ExerciseThisAdvisory) = Val(LonText.Text)
        ExerWizard3Cats(ExerciseThisAdvisory) = SSCatList.SelectedIndex

        ExerciseThisAdvisory = ExerciseThisAdvisory - 1
        If ExerciseThisAdvisory < 1 Then
            ExerciseThisAdvisory = 1
            Beep()
        End If

        AdvTitle = "   " & Format(DateAdd("h", 6 * (ExerciseThisAdvisory - 1), ExerciseBeginDate), "MM/dd/yy") & "  " & ExerciseTimeGrp((ExerciseDTGStartIndex + ExerciseThisAdvisory - 1) Mod 4)
        AdvisoryLabel.Text = "Advisory #" & Str(ExerciseThisAdvisory) & " of" & Str(ExerciseNumRegAdvys) & " " & AdvTitle

        LatText.Text = Str(ExerWizard3Lats(ExerciseThisAdvisory))
        LonText.Text = Str(ExerWizard3Lons(ExerciseThisAdvisory))
        SSCatList.SelectedIndex = ExerWizard3Cats(ExerciseThisAdvisory)
        ShowAdvisories()
    End Sub

    Private Sub ExerciseForm3_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Clears TopMost on the main form so it does not stay above this wizard form.
        My.Forms.Ellaza.TopMost = False
    End Sub

    Private Sub ProcessStep3()
        Dim ThisTitle As String = ""
        Dim NumRegAdvys As Short
        Dim StrVal As String = ""
        Dim LatIncr As Single
        Dim LonIncr As Single
        Dim ThisLoop As Short
        Dim ThisLoop2 As Short
        ' VisibleChanged also fires when the form is hidden, so the setup runs only when it
        ' becomes visible.
        If Me.Visible = False Then
            Exit Sub
        End If
        ThisTitle = ""
        StrVal = ""
        ExerciseWizardActivePanel = 3
        Me.Top = 50
        Me.Left = 20

        ' One regular advisory per six hours, counting both ends: a 48-hour span gives 48 \ 6 + 1
        ' = 9, and a 50-hour span also gives 9 because of integer division. Abs makes the order of
        ' the two dates irrelevant.
        NumRegAdvys = Math.Abs(DateDiff("h", ExerciseEndDate, ExerciseBeginDate)) \ 6 + 1
        ' ReDim without Preserve clears the arrays, so saved positions and categories survive a
        ' revisit only while the advisory count is unchanged; arrays get N+1 slots and are used
        ' from index 1.
        If NumRegAdvys <> ExerciseNumRegAdvys Then
            ExerciseNumRegAdvys = NumRegAdvys
            ReDim ExerWizard3Lats(ExerciseNumRegAdvys)
            ReDim ExerWizard3Lons(ExerciseNumRegAdvys)
            ReDim ExerWizard3Cats(ExerciseNumRegAdvys)
            ReDim ExerciseFcstsNew(ExerciseNumRegAdvys)
            ReDim ExerciseIntermediateWanted(ExerciseNumRegAdvys)
        End If

        ' Every advisory is flagged as a new forecast on each visit, whether or not the arrays
        ' were resized.
        For ThisLoop = 1 To ExerciseNumRegAdvys
            ExerciseFcstsNew(ThisLoop) = True
        Next ThisLoop

        'reset title label and other labels
        ThisTitle = "   " & Format(ExerciseBeginDate, "MM/dd/yy") & "  " & ExerciseTimeGrp(ExerciseDTGStartIndex Mod 4)
        AdvisoryLabel.Text = "Advisory # 1 of" & Str(ExerciseNumRegAdvys) & " " & ThisTitle
        ' Navigation restarts at advisory 1 whenever the form is shown.
        ExerciseThisAdvisory = 1
        For ThisLoop = 0 To 5
            SSCatList.Items.Add(Str(ThisLoop))
        Next ThisLoop

        If NewExerciseTrack = True Then                   ' = create track based on straight line between endpoints; all categories set to max value
            NewExerciseTrack = False
            ExerWizard3Lats(1) = ExerWizard1SngParams(1)
            ExerWizard3Lons(1) = ExerWizard1SngParams(2)
            ' The end longitude is made negative, as are the interior points below; the start
            ' longitude keeps whatever sign it has in ExerWizard1SngParams.
            If ExerWizard2SngParams(2) > 0! Then
                ExerWizard2SngParams(2) = -ExerWizard2SngParams(2)
            End If
            ExerWizard3Lats(ExerciseNumRegAdvys) = ExerWizard2SngParams(1)
            ExerWizard3Lons(ExerciseNumRegAdvys) = ExerWizard2SngParams(2)
            ' With one advisory, index 1 is also the last, and dividing by Count-1 would be by
            ' zero, so the steps are only computed when there are at least two advisories.
            ' Steps come from the unrounded endpoints, e.g. lat 20.0 to 26.0 over 5 advisories
            ' gives 1.5, so the interior points are 21.5, 23.0 and 24.5.
            If ExerciseNumRegAdvys >= 2 Then
                LatIncr = (ExerWizard3Lats(ExerciseNumRegAdvys) - ExerWizard3Lats(1)) / (ExerciseNumRegAdvys - 1)
                LonIncr = (ExerWizard3Lons(ExerciseNumRegAdvys) - ExerWizard3Lons(1)) / (ExerciseNumRegAdvys - 1)
            End If
            ' The start point is rounded to one decimal by formatting and reparsing;
            ' InvariantCulture keeps the decimal separator as a period, which is what Val reads.
            StrVal = ExerWizard3Lats(1).ToString("##.#", System.Globalization.CultureInfo.InvariantCulture)
            ExerWizard3Lats(1) = Val(StrVal)
            StrVal = ExerWizard3Lons(1).ToString("###.#", System.Globalization.CultureInfo.InvariantCulture)
            ExerWizard3Lons(1) = Val(StrVal)
            ' Interior points add whole increments to the rounded start point and are rounded the
            ' same way; with two or fewer advisories this loop does not run.
            For ThisLoop = 2 To ExerciseNumRegAdvys - 1
                ExerWizard3Lats(ThisLoop) = (ExerWizard3Lats(1)) + (LatIncr * (ThisLoop - 1))
                StrVal = ExerWizard3Lats(ThisLoop).ToString("##.#", System.Globalization.CultureInfo.InvariantCulture)
                ExerWizard3Lats(ThisLoop) = Val(StrVal)
            Next ThisLoop

            For ThisLoop = 2 To ExerciseNumRegAdvys - 1
                ExerWizard3Lons(ThisLoop) = ExerWizard3Lons(1) + (LonIncr * (ThisLoop - 1))
                StrVal = ExerWizard3Lons(ThisLoop).ToString("###.#", System.Globalization.CultureInfo.InvariantCulture)
                ExerWizard3Lons(ThisLoop) = Val(StrVal)
                If ExerWizard3Lons(ThisLoop) > 0! Then
                    ExerWizard3Lons(ThisLoop) *= -1!
                End If
            Next ThisLoop

            ' Categories rise by one per advisory from 0 and stop at 3: advisories 1, 2 and 3 get
            ' 0, 1 and 2, and every later one gets 3.
            For ThisLoop = 1 To ExerciseNumRegAdvys

                ThisLoop2 = ThisLoop - 1
                If ThisLoop2 > 3 Then
                    ThisLoop2 = 3
                End If
                ExerWizard3Cats(ThisLoop) = ThisLoop2
            Next ThisLoop

        End If

        ' Advisory 1 is loaded whether or not a new track was built, so a revisit with an
        ' unchanged count shows the earlier edits.
        LatText.Text = Str(ExerWizard3Lats(1))
        LonText.Text = Str(ExerWizard3Lons(1))
        SSCatList.SelectedIndex = ExerWizard3Cats(1)
        ExerciseWizardOn = True

        ShowAdvisories()
        ' Cleared here so a later close of this form hides the wizard unless a step button sets
        ' the flag again.
        MovingBetweenExerWizardForms = False
    End Sub

    Private Sub ShowAdvisories()
        ' Redraws the wizard storm on the map for step 3; called after each advisory change, on
        ' setup and after a map click.
        mapConnector.DrawWizardStorm(3)
    End Sub


    Private Sub ExerciseForm3_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ProcessStep3()
    End Sub

    Private Sub _mapMaster_MapLocationClicked(ByVal whereClicked As LatLonPoint) Handles _mapMaster.MapLocationClicked
        ' The map raises this event while this form is hidden too, so clicks are ignored unless
        ' the form is visible.
        If Me.Visible = False Then
            Exit Sub
        End If

        ' The box shows the signed longitude, and the array keeps the same signed value
        ' rounded to one decimal.
        LatText.Text = Math.Round(_mapMaster.LastClickedPosition.Lat, 1).ToString(System.Globalization.CultureInfo.InvariantCulture)
        LonText.Text = Math.Round(_mapMaster.LastClickedPosition.Lon, 1).ToString(System.Globalization.CultureInfo.InvariantCulture)
        ' The click is stored for the current advisory at once, so it is kept even if the user
        ' moves on without editing the boxes.
        ExerWizard3Lats(ExerciseThisAdvisory) = Math.Round(_mapMaster.LastClickedPosition.Lat, 1)
        ExerWizard3Lons(ExerciseThisAdvisory) = Math.Round(_mapMaster.LastClickedPosition.Lon, 1)

        mapConnector.DrawWizardStorm(3)
    End Sub
End Class
