''' <summary>
''' Shows a message in TextBox1. TimedAlert shows it modeless and the main form's TimeoutTimer
''' closes it; the report routines show a copy without OK_Button while they run.
''' </summary>
Public Class AnnounceForm

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.Close()
    End Sub

End Class
