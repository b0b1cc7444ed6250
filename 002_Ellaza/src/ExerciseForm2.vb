' These lines are the second page of an exercise wizard, where the user sets the date, time and
' position of the initial advisory, typed in or clicked on the map. Each time the page is shown,
' it refills the month, day, year and time lists, builds the time slot labels from the time zone
' offsets, restores the saved entries and redraws the wizard storm. Next checks the entries,
' stores them in the shared ExerWizard2 arrays and computes ExerciseEndDate. It opens
' ExerciseForm3 only when the span from ExerciseBeginDate covers 1 to 120 six-hour steps. The
' MovingBetweenExerWizardForms and ExerciseWizardOn flags decide whether closing this form hides
' the whole wizard.
Option Strict On

Imports System.Math


Public Class ExerciseForm2
    Inherits HurrevacBaseForm
    ''' <summary>
    ''' WithEvents lets map clicks reach _mapMaster_MapLocationClicked; the previous page hands the
    ''' map in through mapConnector.
    ''' </summary>
    Private WithEvents _mapMaster As mapDraw_ThinkGeoV6

    Public Property mapConnector As mapDraw_ThinkGeoV6
        Get
            Return _mapMaster
        End Get
        Set(value As mapDraw_ThinkGeoV6)
            _mapMaster = value
        End Set
    End Property

    Private Sub ExerciseForm2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Next sets both flags True before it calls Close, so the wizard stays open when moving
        ' on. Cancel clears ExerciseWizardOn first, so closing then hides the wizard.
        If Not A_PublicSubs.ExerciseWizardOn Or Not A_PublicSubs.MovingBetweenExerWizardForms Then
            My.Forms.Ellaza.HideExerciseWizard()
        End If
    End Sub

    Private Sub ExerciseForm2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        My.Forms.Ellaza.TopMost = False
    End Sub


    Private Sub NextBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextBtn.Click

        ' The flag is set before validation and stays True even when a check below returns early.
        A_PublicSubs.MovingBetweenExerWizardForms = True

        If MonthList.SelectedIndex = -1 Then
            MsgBox("Please select a month")
            MonthList.Focus()
            Return
        End If

        If DateList.SelectedIndex = -1 Then
            MsgBox("Please select a date")
            DateList.Focus()
            Return
        End If

        If YearList.SelectedIndex = -1 Then
            MsgBox("Please select a year")
            YearList.Focus()
            Return
        End If

        If TimeList.SelectedIndex = -1 Then
            MsgBox("Please select a time")
            TimeList.Focus()
            Return
        End If

        ' Val returns 0 for blank or non-numeric text, so such text passes this range check as 0.
        If Val(LatText.Text) < -90 Or Val(LatText.Text) > 90 Then
            MsgBox("The latitude value must be between -90 and 90.  Please enter a valid latitude.")
            LatText.Focus()
            Return
        End If

        ' Longitude is entered as a positive number, matching the absolute value the text box
        ' displays.
        If Val(LonText.Text) < 0 Or Val(LonText.Text) > 255 Then
            MsgBox("The longitude value must be between 0 and 255.  Please enter a valid longitude.")
            LonText.Focus()
            Return
        End If

        ' ok now to validate the rest of the entries

        Dim DateStr As String
        Dim ExerciseHours As Integer
        Dim InitialAdvYear As Int16
        Dim InitialAdvMonth As Int16
        Dim InitialAdvDay As Int16
        Dim InitialAdvTime As Int16
        Dim tmpInitialDate As Date
        Dim daysInMonth As Int16
        Dim AdjZerothTime As Int16
        Dim AdvisorySteps As Integer
        Dim MessageStr As String

        ' The list indices are zero-based: month 0 is January, day 0 is the 1st, year 0 is 2000
        ' and time 0 is the first slot.
        InitialAdvMonth = CType(MonthList.SelectedIndex, Int16)
        InitialAdvDay = CType(DateList.SelectedIndex, Int16)
        InitialAdvYear = CType(YearList.SelectedIndex, Int16)
        InitialAdvTime = CType(TimeList.SelectedIndex, Int16)

        '  store zeroth advisory params
        ExerWizard2IntParams(1) = InitialAdvMonth
        ExerWizard2IntParams(2) = InitialAdvDay
        ExerWizard2IntParams(3) = InitialAdvYear
        ExerWizard2IntParams(4) = InitialAdvTime
        ' Formatting with "##.#" and parsing back rounds to one decimal, for example 25.47 becomes
        ' "25.5" and then 25.5.
        ExerWizard2SngParams(1) = CType(Val(Val(LatText.Text).ToString("##.#", System.Globalization.CultureInfo.InvariantCulture)), Single)
        ExerWizard2SngParams(2) = CType(Val(Val(LonText.Text).ToString("##.#", System.Globalization.CultureInfo.InvariantCulture)), Single)


        ' The year index is the year minus 2000, so the divisible-by-4 test finds the right leap
        ' years for 2000 to 2030; index 8 (2008) gives February 29 days.
        Select Case InitialAdvMonth + 1
            Case 1, 3, 5, 7, 8, 10, 12
                daysInMonth = 31
            Case 4, 6, 9, 11
                daysInMonth = 30
            Case 2
                daysInMonth = 28
                If InitialAdvYear / 4 = Int(InitialAdvYear / 4) Then
                    daysInMonth = 29
                End If
        End Select

        ' Only the local day is clamped. For example, February 31 in 2009 (index 30) becomes index
        ' 27, the 28th. The stored ExerWizard2IntParams(2) keeps the original selection.
        If InitialAdvDay > daysInMonth - 1 Then
            InitialAdvDay = CType(daysInMonth - 1, Int16)
        End If

        ' Str adds a leading space before positive numbers, which LTrim and Right remove; month 3,
        ' day 15, year 2009 gives "3/15/2009".
        DateStr = LTrim(Str(InitialAdvMonth + 1) & "/")
        DateStr = DateStr & LTrim(Str(InitialAdvDay + 1) & "/")
        DateStr = DateStr & Strings.Right(Str(InitialAdvYear + 2000), 4)

        tmpInitialDate = Date.ParseExact(DateStr, "M/d/yyyy", System.Globalization.CultureInfo.InvariantCulture)

        ' The hour is read from the first two characters of the ExerciseTimeGrp entry at the
        ' chosen index and added to midnight of the chosen date.
        AdjZerothTime = CType(Val(Strings.Left(ExerciseTimeGrp(InitialAdvTime), 2)), Int16)

        ExerciseEndDate = DateAdd("h", AdjZerothTime, tmpInitialDate)

        ExerciseHours = CType(DateDiff("h", ExerciseBeginDate, ExerciseEndDate), Integer)

        ' Integer division counts whole six-hour advisories; 45 hours gives 7. A span of 1 to 5
        ' hours gives 0 and is reported as the same time, and 120 steps is 30 days.
        AdvisorySteps = ExerciseHours \ 6

        Select Case AdvisorySteps

            Case 0

                MessageStr = "The exercise begins and ends at the same time." +
                "  Please enter correct dates/times."
                MsgBox(MessageStr)

            Case Is > 120

                MessageStr =
                     "Please limit the exercise to 30 days or less."
                MsgBox(MessageStr)

            Case Is < 0

                MessageStr = "The end date of exercise is before the beginning date." +
                "  Please enter correct dates."
                MsgBox(MessageStr)

            Case Else
                NewExerciseTrack = True ' don't let this be set until user is OK with it
                ' Close raises FormClosing with both flags True, so the wizard is not hidden
                ' before the third page is shown.
                Me.Close()
                ExerciseForm3.mapConnector = Me.mapConnector

                ExerciseForm3.Show()
                ExerciseForm3.TopMost = True


        End Select


    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Dim TestStr As String = ""
        Dim Result As MsgBoxResult

        TestStr = "Do you want to exit the Track Wizard?"

        Result = MsgBox(TestStr, MsgBoxStyle.YesNo)

        If Result = MsgBoxResult.No Then
            Exit Sub
        End If

        ' Clearing the flag before Close makes the FormClosing handler hide the wizard.
        ExerciseWizardOn = False
        Close()
    End Sub

    Private Sub PrevBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrevBtn.Click
        ' Hide rather than Close keeps FormClosing from running and keeps this page's entries.
        Hide()
        ExerciseForm1.mapConnector = mapConnector
        ExerciseForm1.Show()
        ExerciseForm1.TopMost = True
    End Sub

    Private Sub ExerciseForm2_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        ' Hiding the form also raises VisibleChanged, so setup runs only when the form is shown.
        If Not Visible Then Return


        Dim ZTime As DateTime
        Dim LTime As DateTime
        Dim ZeroAdv As Short


        Dim MonthArray As String = "JanFebMarAprMayJunJulAugSepOctNovDec"
        Dim MonthStr As String = ""
        Dim DateStr As String = ""
        Dim TimeStr As String = ""
        Dim YearStr As String = ""
        Dim LSTHour As Int16
        Dim i As Short
        Dim LDTHour As Int16

        MovingBetweenExerWizardForms = True
        ExerciseWizardActivePanel = 2

        Me.Top = 50
        Me.Left = 20

        MonthList.Items.Clear()
        DateList.Items.Clear()
        YearList.Items.Clear()
        TimeList.Items.Clear()
        For i = 1 To 12
            ' Mid is 1-based and takes three letters at a time; i = 2 starts at position 4, giving
            ' "Feb".
            MonthStr = Mid(MonthArray, i * 3 - 2, 3)
            MonthList.Items.Add(MonthStr)
        Next

        For i = 1 To 31
            DateStr = Str(i)
            DateList.Items.Add(DateStr)
        Next

        For i = 2000 To 2030
            YearStr = Str(i)
            YearList.Items.Add(YearStr)
        Next


        ' This loop uses the ZtoStandardOffset held before the refresh below, and the last
        ' qualifying value wins. For offset −5, i = 3 gives −2 (VB Mod keeps the sign) and i = 9
        ' gives 4, so ZeroAdv ends as 4.
        For i = 3 To 21 Step 6
            LSTHour = CType(((i + ZtoStandardOffset) Mod 24), Int16)
            If LSTHour < 6 Then
                ZeroAdv = LSTHour
            End If
        Next

        'Adjust DST w ZtoDaylightOffset
        LTime = New Date(2009, 1, 1)
        ZTime = New Date(2009, 6, 1)

        ' A June date gives the daylight offset and a January date the standard one; .Hours keeps
        ' only whole hours.
        ZtoDaylightOffset = CType(LocalTimeZone.GetUtcOffset(ZTime).Hours, Int16)

        ZtoStandardOffset = CType(LocalTimeZone.GetUtcOffset(LTime).Hours, Int16)


        If UseOptionalTimeZone Then
            ZtoDaylightOffset = OptionalTimeZoneDaylightOffset
            ZtoStandardOffset = OptionalTimeZoneStandardOffset
        End If


        For i = 0 To 3
            LSTHour = CType(((ZeroAdv + (i * 6)) Mod 24), Int16)
            ' The local daylight hour adds the daylight-minus-standard difference; ZeroAdv 4 with
            ' a difference of 1 gives "04 LST / 05 LDT)".
            LDTHour = CType(((LSTHour + (ZtoDaylightOffset - ZtoStandardOffset)) Mod 24), Int16)

            TimeStr = "  " & Strings.Right("0" & LTrim(Str(LSTHour)), 2) & " LST / " _
            & Strings.Right("0" & LTrim(Str(LDTHour)), 2) & " LDT)"
            TimeList.Items.Add(TimeStr)
        Next


        'restore saved entries from dialog
        MonthList.SelectedIndex = ExerWizard2IntParams(1)
        ' These are the indices saved by Next, so returning to this page shows the earlier
        ' choices.
        DateList.SelectedIndex = ExerWizard2IntParams(2)
        YearList.SelectedIndex = ExerWizard2IntParams(3)
        TimeList.SelectedIndex = ExerWizard2IntParams(4)
        LatText.Text = Str(ExerWizard2SngParams(1))
        ' A stored −80.3 is shown as 80.3.
        LonText.Text = Abs(Math.Round(CDbl(ExerWizard2SngParams(2)), 1)).ToString(System.Globalization.CultureInfo.InvariantCulture)

        ExerciseWizardOn = True
        mapConnector.DrawWizardStorm(1)

        MovingBetweenExerWizardForms = False

    End Sub

    Private Sub _mapMaster_MapLocationClicked(whereClicked As LatLonPoint) Handles _mapMaster.MapLocationClicked
        If Not Visible Then Return
        ' user has clicked on map

        LatText.Text = Math.Round(CDbl(_mapMaster.LastClickedPosition.Lat), 1).ToString(System.Globalization.CultureInfo.InvariantCulture)
        LonText.Text = Abs(Math.Round(CDbl(Math.Abs(_mapMaster.LastClickedPosition.Lon)), 1)).ToString(System.Globalization.CultureInfo.InvariantCulture)

        ExerWizard2SngParams(1) = CSng(Math.Round(CDbl(_mapMaster.LastClickedPosition.Lat), 1))

        ExerWizard2SngParams(2) = CSng(Math.Round(CDbl(_mapMaster.LastClickedPosition.Lon), 1))

        mapConnector.DrawWizardStorm(2)
    End Sub

    Private Sub LatText_GotFocus(sender As Object, e As EventArgs) Handles LatText.GotFocus
        ' Selecting all text on focus lets typing replace the whole value.
        LatText.SelectionStart = 0
        LatText.SelectionLength = LatText.Text.Length
    End Sub

    Private Sub LonText_GotFocus(sender As Object, e As EventArgs) Handles LonText.GotFocus
        LonText.SelectionStart = 0
        LonText.SelectionLength = LonText.Text.Length
    End Sub
End Class
