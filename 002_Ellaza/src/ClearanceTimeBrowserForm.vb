''' <summary>
''' Shows clearance-time text in a window aligned with the main Ellaza form and sends it to
''' printing. On load it sets SettingClearanceTimeLocation and turns off Ellaza's TopMost, and
''' closing clears that flag. Printing writes the text box to clrtime.txt and then opens PrintForm.
''' </summary>
Public Class ClearanceTimeBrowserForm

    Private Sub ClearanceTimeBrowserForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = My.Forms.Ellaza.Top
        Me.Left = 0
        SettingClearanceTimeLocation = True
        My.Forms.Ellaza.TopMost = False
    End Sub

    Private Sub ClearanceTimeBrowserForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SettingClearanceTimeLocation = False
    End Sub

    Private Sub ClearanceTimeBrowserForm_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' Height is floored at 200 and width fixed at 425, so at 200 the buttons sit at 125 and
        ' the text box is 105 high.
        If Me.Height < 200 Then Me.Height = 200
        PrintButton.Top = Me.Height - 75
        CloseButton.Top = Me.Height - 75
        ClrTimeTextBox.Height = Me.Height - 95
        ClrTimeTextBox.Width = 395
        Me.Width = 425
        Label1.Top = Me.Height - 80
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub PrintButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintButton.Click
        PrintSelection = TypeOfPrint.PrintClrTimeText
        ClrTimeTextFile = Folders.EvacDataDirectory + "\clrtime.txt"
        Try
            ClrTimeTextBox.SaveFile(ClrTimeTextFile, RichTextBoxStreamType.PlainText)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Print", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Returning here keeps PrintForm from opening when clrtime.txt could not be written.
            Return
        End Try
        My.Forms.PrintForm.ShowDialog()
    End Sub
End Class
