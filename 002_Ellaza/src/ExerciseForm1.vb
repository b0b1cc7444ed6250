''' <summary>
''' First page of the exercise track wizard: it collects a start date, a start hour and a storm
''' position, either typed in or taken from a map click. Each time the form becomes visible it
''' refills its lists, works out the local time-zone offsets, restores the previous choices from the
''' shared ExerWizard1 parameter arrays, and redraws the wizard plot. Next validates the input,
''' writes it back to those arrays, and sets ExerciseBeginDate. It then closes this page and opens
''' ExerciseForm2 with the same map connector. The MovingBetweenExerWizardForms and ExerciseWizardOn
''' flags decide whether closing this page hides the whole wizard.
''' </summary>
Public Class ExerciseForm1

    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Cleared every time the page is shown and set only after Next has passed all validation.
    ''' </summary>
    Private ActiveButtonClicked As Boolean

    ''' <summary>
    ''' Declared WithEvents so that map clicks reach this form; the property below exposes the same
    ''' instance so it can be handed to the next wizard page.
    ''' </summary>
    Private WithEvents _mapMaster As mapDraw_ThinkGeoV6

    Public Property mapConnector As mapDraw_ThinkGeoV6
        Get
            Return _mapMaster
        End Get
        Set(ByVal value As mapDraw_ThinkGeoV6)
            _mapMaster = value
        End Set
    End Property

    '----------------------------------------------------------------------------------------------------------------------------
    Private Sub ExerciseForm1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The wizard is hidden unless it is on and a page change is under way. Next sets the
        ' moving flag before it calls Close, and Cancel clears ExerciseWizardOn, so only Cancel or
        ' a plain close hides the wizard.
        If ExerciseWizardOn = False Or MovingBetweenExerWizardForms = False Then
            Ellaza.HideExerciseWizard()
        End If
    End Sub
    '----------------------------------------------------------------------------------------------------------------------------
    Private Sub NextBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextBtn.Click

        ' This must be set before Me.Close further down, or FormClosing would hide the wizard
        ' instead of moving to ExerciseForm2.
        MovingBetweenExerWizardForms = True

        Dim StartMonth As Short
        Dim StartDate As Short
        Dim StartYear As Short
        Dim StartHour As Short
        Dim StartDateStr As String
        Dim StartDateTime As Date
        Dim NoDaysInMonth As Short

        Dim DateAdjustment As Short

        If MonthList.SelectedIndex() = -1 Then
            MsgBox("Please select a month")
            MonthList.Focus()
            Exit Sub
        End If
        If DateList.SelectedIndex() = -1 Then
            MsgBox("Please select a date")
            DateList.Focus()
            Exit Sub
        End If
        If YearList.SelectedIndex() = -1 Then
            MsgBox("Please select a year")
            YearList.Focus()
            Exit Sub
        End If
        If TimeList.SelectedIndex() = -1 Then
            MsgBox("Please select a time")
            TimeList.Focus()
            Exit Sub
        End If
        ' Val returns 0 for text that is not numeric, so a blank box passes this check as latitude
        ' 0.
        If (Val(LatText.Text) < -90 Or Val(LatText.Text) > 90) Then
            MsgBox("The latitude value must be between -90 and 90.  Please enter a valid latitude.")
            LatText.Focus()
            Exit Sub
        End If
        If (Val(LonText.Text) < 0 Or Val(LonText.Text) > 255) Then
            MsgBox("The longitude value must be between 0 and 255.  Please enter a valid longitude.")
            LonText.Focus()
            Exit Sub
        End If
        StartDateStr = ""
        ' List indexes are stored rather than values: month 0 is January, date 0 is day 1, and
        ' year 0 is 2000, matching how VisibleChanged fills the lists.
        StartMonth = MonthList.SelectedIndex()
        StartDate = DateList.SelectedIndex()
        StartYear = YearList.SelectedIndex()
        StartHour = TimeList.SelectedIndex()
        ExerciseDTGStartIndex = StartHour

        'Store these input values in the parameter arrays
        ExerWizard1IntParams(1) = StartMonth
        ExerWizard1IntParams(2) = StartDate
        ExerWizard1IntParams(3) = StartYear
        ExerWizard1IntParams(4) = StartHour
        ' Formatting with "##.#" and parsing the result again rounds to one decimal, so 25.46
        ' becomes 25.5.
        ExerWizard1SngParams(1) = Val(Val(LatText.Text).ToString("##.#", System.Globalization.CultureInfo.InvariantCulture))
        ExerWizard1SngParams(2) = Val(Val(LonText.Text).ToString("##.#", System.Globalization.CultureInfo.InvariantCulture))

        'determine the correct number of days in each month
        Select Case (StartMonth + 1)
            Case 1, 3, 5, 7, 8, 10, 12
                NoDaysInMonth = 31
            Case 4, 6, 9, 11
                NoDaysInMonth = 30
            Case 2
                NoDaysInMonth = 28
                ' StartYear is an offset from 2000, which is divisible by 4, so testing the offset
                ' works for the listed years; for example, offset 24 (2024) gives 29 days.
                If (StartYear / 4) = Int(StartYear / 4) Then
                    NoDaysInMonth = 29
                End If
        End Select

        ' Clamps an impossible day to the month's last day. For example, day index 29 in February
        ' 2023 becomes 27 (Feb 28). The parameter array keeps the unclamped index.
        If StartDate > (NoDaysInMonth - 1) Then
            StartDate = NoDaysInMonth - 1
        End If
        ' Str puts a leading space before non-negative numbers, so LTrim is needed. Month 1, date
        ' 4 and year 24 give "2/5/2024", which matches the ParseExact pattern below.
        StartDateStr = LTrim(Str(StartMonth + 1) + "/")
        StartDateStr = StartDateStr & LTrim(Str(StartDate + 1) + "/")
        StartDateStr = StartDateStr & Strings.Right(Str(StartYear + 2000), 4)

        StartDateTime = Date.ParseExact(StartDateStr, "M/d/yyyy", System.Globalization.CultureInfo.InvariantCulture)

        ' ExerciseTimeGrp entries begin with the two-digit LST hour, so "04 LST / 05 LDT)" adds 4
        ' hours to midnight of the start date.
        DateAdjustment = CShort(Val(Strings.Left(ExerciseTimeGrp(StartHour), 2)))  'convert the time selection to an hour adjustment
        ExerciseBeginDate = DateAdd("h", DateAdjustment, StartDateTime)

        ActiveButtonClicked = True
        NewExerciseTrack = True

        _mapMaster.DrawWizardStorm(1)

        ' Closing first runs FormClosing while the moving flag is set, so the wizard stays up and
        ' ExerciseForm2 can take over with the same map connector.
        Me.Close()

        ExerciseForm2.mapConnector = Me.mapConnector
        ExerciseForm2.Show()
        ExerciseForm2.TopMost = True

    End Sub

    '---------------------------------------------------------------------------------------------------------------------------
    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Dim Ans As MsgBoxResult

        Ans = MsgBox("Do you want to exit the Track Wizard?", MsgBoxStyle.YesNo)
        If Ans = vbNo Then Exit Sub

        ' Clearing this flag makes the FormClosing handler hide the wizard when the page closes.
        ExerciseWizardOn = False

        Me.Close()

    End Sub
    '------------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub ExerciseForm1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Dim J As Short
        Dim TempStr As String
        Dim Mo As String = "JanFebMarAprMayJunJulAugSepOctNovDec"
        Dim Mostr As String
        Dim DateStr As String
        Dim YearStr As String
        Dim StartDateTime As Date
        Dim TestDateTime As Date
        Dim UTCOffset As TimeSpan
        Dim LSTTime As Short
        Dim LDTTime As Short

        ' All setup runs only when the form is shown; hiding it does nothing.
        If Not Visible Then

        Else

            Mostr = ""
            DateStr = ""
            YearStr = ""
            TempStr = ""
            SettingCoordinatesMeasurement = False
            ExerciseWizardActivePanel = 1


            'format the top and left location on the form
            Me.Top = 50
            Me.Left = 20

            For J = 1 To 12
                'set the values for all months and then populate the month list box
                Mostr = Mid(Mo, J * 3 - 2, 3)
                MonthList.Items.Add(Mostr)

            Next J


            'set the date list box values and then populate the date list box
            For J = 1 To 31
                DateStr = Str(J)
                DateList.Items.Add(DateStr)
            Next J

            'set the year list box values and then populate the year list box
            For J = 2000 To 2030
                YearStr = Str(J)
                YearList.Items.Add(YearStr)
            Next J

            'find the first standard time hour of the day for the time list
            For J = 3 To 21 Step 6
                LSTTime = (J + ZtoStandardOffset) Mod 24
                If LSTTime < 6 Then
                    LDTTime = LSTTime
                End If
            Next J

            ' January is read as standard time and June as daylight time. Only TimeSpan.Hours is
            ' kept, so any minutes in an offset are dropped.
            StartDateTime = New Date(2009, 1, 1)
            TestDateTime = New Date(2009, 6, 1)
            UTCOffset = LocalTimeZone.GetUtcOffset(TestDateTime)
            ZtoDaylightOffset = CShort(UTCOffset.Hours)
            UTCOffset = LocalTimeZone.GetUtcOffset(StartDateTime)
            ZtoStandardOffset = CShort(UTCOffset.Hours)

            If UseOptionalTimeZone Then
                ZtoDaylightOffset = OptionalTimeZoneDaylightOffset
                ZtoStandardOffset = OptionalTimeZoneStandardOffset
            End If


            ' ----------------------------------------------------------------------------------

            For J = 0 To 3
                Dim LSTHr As Short
                Dim LDTHr As Short

                ' This builds four entries six hours apart. With a start of 4, a daylight offset
                ' of -4 and a standard offset of -5, the entries are 04/05, 10/11, 16/17 and
                ' 22/23. Right("0"&…,2) pads each hour to two digits.
                LSTHr = (LDTTime + (J * 6)) Mod 24
                LDTHr = (LSTHr + (ZtoDaylightOffset - ZtoStandardOffset)) Mod 24

                TempStr = "  " & Strings.Right("0" & LTrim(Str(LSTHr)), 2) & " LST / " & Strings.Right("0" & LTrim(Str(LDTHr)), 2) & " LDT)"
                TimeList.Items.Add(TempStr)
                ' The trimmed text is stored so that Next can read the hour from its first two
                ' characters.
                ExerciseTimeGrp(J) = Trim(TempStr)
            Next

            'Retrieve the last values entered in each combo box.
            MonthList.SelectedIndex = ExerWizard1IntParams(1)
            DateList.SelectedIndex = ExerWizard1IntParams(2)
            YearList.SelectedIndex = ExerWizard1IntParams(3)
            TimeList.SelectedIndex = ExerWizard1IntParams(4)
            LatText.Text = Str(ExerWizard1SngParams(1))
            ' Longitude is shown as a rounded absolute value, so a negative value stored from a
            ' map click appears without its sign.
            LonText.Text = Math.Abs(Math.Round(ExerWizard1SngParams(2), 1)).ToString(System.Globalization.CultureInfo.InvariantCulture)

            ExerciseForm4FirstTimeThru = True
            ' The map is refreshed only when the wizard is first entered, not on returns from
            ' later pages.
            If Not ExerciseWizardOn Then
                Ellaza.StormMap.Refresh()
                ExerciseWizardOn = True
            End If
            ActiveButtonClicked = False
            Call PlotExerciseWizard()

            ' Cleared once the page is set up, so a later plain close hides the wizard again.
            MovingBetweenExerWizardForms = False

        End If

    End Sub
    '------------------------------------------------------------------------------------------------------------------------------------
    Private Sub _mapMaster_MapLocationClicked(ByVal whereClicked As LatLonPoint) Handles _mapMaster.MapLocationClicked

        ' The shared map raises clicks even when this page is hidden, so these are ignored.
        If Me.Visible = False Then
        Else

            LatText.Text = Math.Round(_mapMaster.LastClickedPosition.Lat, 1).ToString(System.Globalization.CultureInfo.InvariantCulture)
            ' The text box shows the absolute longitude, while the parameter array below keeps the
            ' signed value.
            LonText.Text = Math.Abs(Math.Round(Math.Abs(_mapMaster.LastClickedPosition.Lon), 1)).ToString(System.Globalization.CultureInfo.InvariantCulture)
            ExerWizard1SngParams(1) = Math.Round(_mapMaster.LastClickedPosition.Lat, 1)
            ExerWizard1SngParams(2) = Math.Round(_mapMaster.LastClickedPosition.Lon, 1)

            mapConnector.DrawWizardStorm(1)

        End If
    End Sub

    ''' <summary>
    ''' Selects the whole value on focus, so typing replaces it rather than appending.
    ''' </summary>
    Private Sub LatText_GotFocus(sender As Object, e As EventArgs) Handles LatText.GotFocus
        LatText.SelectionStart = 0
        LatText.SelectionLength = LatText.Text.Length
    End Sub

    Private Sub LonText_GotFocus(sender As Object, e As EventArgs) Handles LonText.GotFocus
        LonText.SelectionStart = 0
        LonText.SelectionLength = LonText.Text.Length
    End Sub


End Class
