''' <summary>
''' Modal prompt that, on continue, stores the entered password in shared
''' A_PublicSubs.PermissionString and returns OK, or returns Cancel without changing it.
''' </summary>
Public Class PermitForm

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub ContinueButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContinueButton.Click
        ' For example, " Abc " is stored as "abc".
        A_PublicSubs.PermissionString = Trim(LCase(PasswordTextBox.Text))
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub PermitForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
