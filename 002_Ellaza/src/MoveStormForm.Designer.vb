<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MoveStormForm
    Inherits HurrevacBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.NorthLabel = New System.Windows.Forms.Label
        Me.NorthTextBox = New System.Windows.Forms.TextBox
        Me.WestLabel = New System.Windows.Forms.Label
        Me.WestTextBox = New System.Windows.Forms.TextBox
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'NorthLabel
        '
        Me.NorthLabel.AutoSize = True
        Me.NorthLabel.Location = New System.Drawing.Point(12, 15)
        Me.NorthLabel.Name = "NorthLabel"
        Me.NorthLabel.Size = New System.Drawing.Size(190, 13)
        Me.NorthLabel.TabIndex = 0
        Me.NorthLabel.Text = "Degrees North (negative moves South):"
        '
        'NorthTextBox
        '
        Me.NorthTextBox.Location = New System.Drawing.Point(224, 12)
        Me.NorthTextBox.Name = "NorthTextBox"
        Me.NorthTextBox.Size = New System.Drawing.Size(60, 20)
        Me.NorthTextBox.TabIndex = 1
        Me.NorthTextBox.Text = "0.0"
        '
        'WestLabel
        '
        Me.WestLabel.AutoSize = True
        Me.WestLabel.Location = New System.Drawing.Point(12, 45)
        Me.WestLabel.Name = "WestLabel"
        Me.WestLabel.Size = New System.Drawing.Size(182, 13)
        Me.WestLabel.TabIndex = 2
        Me.WestLabel.Text = "Degrees West (negative moves East):"
        '
        'WestTextBox
        '
        Me.WestTextBox.Location = New System.Drawing.Point(224, 42)
        Me.WestTextBox.Name = "WestTextBox"
        Me.WestTextBox.Size = New System.Drawing.Size(60, 20)
        Me.WestTextBox.TabIndex = 3
        Me.WestTextBox.Text = "0.0"
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(128, 76)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 4
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(209, 76)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 5
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'MoveStormForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(296, 109)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.WestTextBox)
        Me.Controls.Add(Me.WestLabel)
        Me.Controls.Add(Me.NorthTextBox)
        Me.Controls.Add(Me.NorthLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MoveStormForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Move Track"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NorthLabel As System.Windows.Forms.Label
    Friend WithEvents NorthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WestLabel As System.Windows.Forms.Label
    Friend WithEvents WestTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
