''' <summary>
''' Lets the user set the forward speed used for the decision arc, prefilled with the custom speed
''' when enabled or else the advisory default; OK stores it and enables the override unless it
''' exceeds 60, and Cancel changes nothing.
''' </summary>
Public Class DecArcSpeedForm

    Private Sub DecArcSpeedForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DecArcCustomSpeedOn Then
            AssumedSpeedText.Text = Str(DecArcCustomSpeed)
        Else
            AssumedSpeedText.Text = Str(DefaultDecArcSpeed)
        End If
        AssumedSpeedLabel.Text = "Decision Arc Speed assumed from Advisory = " & Str(DefaultDecArcSpeed) & " kts"
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' Non-numeric text gives 0, and CInt rounds before Abs, so "-45.6" is stored as 46.
        Dim enteredSpeed As Integer = Math.Abs(CInt(Val(AssumedSpeedText.Text)))
        If enteredSpeed > 60 Then
            MsgBox("No forward speeds greater than 60kt!")
        Else
            DecArcCustomSpeedOn = True
            DecArcCustomSpeed = enteredSpeed
            DialogResult = DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub


End Class
