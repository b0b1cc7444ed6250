''' <summary>
''' Lets the user pick which advisory label fields are drawn, along with the plot interval, label
''' masking and font weight, using the shared AdvisoryLabelsWanted settings. Loading copies those
''' settings into the check boxes and radio buttons. OK copies them back, takes the speed unit from
''' CurrentSetupSettings, saves, closes and then updates the menus. Cancel closes without writing
''' anything back.
''' </summary>
Public Class AdvisoryLabelSetupForm

    Private Sub Form11_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        TextAdvyNumber.Checked = AdvisoryLabelsWanted.TextAdvisoryNumber
        TextDayOfWeek.Checked = AdvisoryLabelsWanted.TextDayOfWeek
        TextDate.Checked = AdvisoryLabelsWanted.TextDate
        TextTime.Checked = AdvisoryLabelsWanted.TextTime
        TextMaxWind.Checked = AdvisoryLabelsWanted.TextMaxWind
        TextSSCat.Checked = AdvisoryLabelsWanted.TextSSCat
        TextPressure.Checked = AdvisoryLabelsWanted.TextPressure
        TextFwdSpeed.Checked = AdvisoryLabelsWanted.TextFwdSpeed

        LabelFcstPoints.Checked = AdvisoryLabelsWanted.LabelForecastPoints
        LabelPastAdvisories.Checked = AdvisoryLabelsWanted.LabelPastAdvisories

        If AdvisoryLabelsWanted.FcstLabelsMasked = True Then
            MaskOnRadioButton.Checked = True
            MaskOffRadioButton.Checked = False
        Else
            MaskOnRadioButton.Checked = False
            MaskOffRadioButton.Checked = True
        End If


        ' All four interval buttons are cleared first, so a stored interval other than 6, 12, 24
        ' or 48 leaves none of them selected.
        PlotInterval6.Checked = False
        PlotInterval12.Checked = False
        PlotInterval24.Checked = False
        PlotInterval48.Checked = False

        Dim Pi As Int16 = AdvisoryLabelsWanted.PlotInterval
        If Pi = 6 Then PlotInterval6.Checked = True
        If Pi = 12 Then PlotInterval12.Checked = True
        If Pi = 24 Then PlotInterval24.Checked = True
        If Pi = 48 Then PlotInterval48.Checked = True

        FontTypeBold.Checked = False
        FontTypeReg.Checked = False
        ' Regular is selected whenever FontBold is False, so exactly one font button is checked.
        If AdvisoryLabelsWanted.FontBold = True Then
            FontTypeBold.Checked = True
        Else
            FontTypeReg.Checked = True
        End If


    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

        AdvisoryLabelsWanted.TextAdvisoryNumber = TextAdvyNumber.Checked
        AdvisoryLabelsWanted.TextDayOfWeek = TextDayOfWeek.Checked
        AdvisoryLabelsWanted.TextDate = TextDate.Checked
        AdvisoryLabelsWanted.TextTime = TextTime.Checked
        AdvisoryLabelsWanted.TextMaxWind = TextMaxWind.Checked
        AdvisoryLabelsWanted.TextSSCat = TextSSCat.Checked
        AdvisoryLabelsWanted.TextPressure = TextPressure.Checked
        AdvisoryLabelsWanted.TextFwdSpeed = TextFwdSpeed.Checked
        AdvisoryLabelsWanted.LabelForecastPoints = LabelFcstPoints.Checked
        AdvisoryLabelsWanted.LabelPastAdvisories = LabelPastAdvisories.Checked

        ' If no interval button is checked, PlotInterval keeps its previous value. If several were
        ' checked, the last matching line would win.
        If PlotInterval6.Checked = True Then AdvisoryLabelsWanted.PlotInterval = 6
        If PlotInterval12.Checked = True Then AdvisoryLabelsWanted.PlotInterval = 12
        If PlotInterval24.Checked = True Then AdvisoryLabelsWanted.PlotInterval = 24
        If PlotInterval48.Checked = True Then AdvisoryLabelsWanted.PlotInterval = 48

        If MaskOnRadioButton.Checked = True Then AdvisoryLabelsWanted.FcstLabelsMasked = True Else AdvisoryLabelsWanted.FcstLabelsMasked = False

        If FontTypeBold.Checked = True Then
            AdvisoryLabelsWanted.FontBold = True
        Else
            AdvisoryLabelsWanted.FontBold = False
        End If

        ' There is no control for this on the form, so the saved labels follow the wind speed unit
        ' from the general setup.
        AdvisoryLabelsWanted.SpeedsInMPH = CurrentSetupSettings.WindSpeedMPH

        ' Saving happens before Close, and SetMenuValues runs afterwards with the updated values.
        SaveAdvisoryLabelsSetup()
        Me.Close()

        SetMenuValues()

    End Sub

    Private Sub CancButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancButton.Click
        ' Edits are discarded because only OK copies control values back.
        Me.Close()
    End Sub

End Class
