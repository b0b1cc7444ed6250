' Closes the info dialog from its button and copies the check box state into the shared reminder
' flag.
Imports Briderix.CalriTo.Zip
Imports System.Drawing.Drawing2D

Imports HurrevacWebServices.HurrevacWebServices

Public Class InfoForm1
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    Private Sub DontRemindCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DontRemindCheckBox.CheckedChanged
        If (DontRemindCheckBox.Checked) Then
            ' The flag follows every change of the box, so clearing it again turns the reminder
            ' back on.
            DontRemindMeHowErrorEllipseWorks = True
        Else
            DontRemindMeHowErrorEllipseWorks = False
        End If
    End Sub
End Class
