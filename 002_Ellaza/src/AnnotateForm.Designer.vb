<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnnotateForm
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.AnnotationTextBox = New System.Windows.Forms.TextBox
        Me.SizeGroupBox = New System.Windows.Forms.GroupBox
        Me.SmallRadioButton = New System.Windows.Forms.RadioButton
        Me.MediumRadioButton = New System.Windows.Forms.RadioButton
        Me.LargeRadioButton = New System.Windows.Forms.RadioButton
        Me.ColorGroupBox = New System.Windows.Forms.GroupBox
        Me.BlackRadioButton = New System.Windows.Forms.RadioButton
        Me.BlueRadioButton = New System.Windows.Forms.RadioButton
        Me.RedRadioButton = New System.Windows.Forms.RadioButton
        Me.BoldCheckBox = New System.Windows.Forms.CheckBox
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.SizeGroupBox.SuspendLayout()
        Me.ColorGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Text:"
        '
        'AnnotationTextBox
        '
        Me.AnnotationTextBox.Location = New System.Drawing.Point(12, 27)
        Me.AnnotationTextBox.Name = "AnnotationTextBox"
        Me.AnnotationTextBox.Size = New System.Drawing.Size(296, 20)
        Me.AnnotationTextBox.TabIndex = 1
        '
        'SizeGroupBox
        '
        Me.SizeGroupBox.Controls.Add(Me.SmallRadioButton)
        Me.SizeGroupBox.Controls.Add(Me.MediumRadioButton)
        Me.SizeGroupBox.Controls.Add(Me.LargeRadioButton)
        Me.SizeGroupBox.Location = New System.Drawing.Point(12, 56)
        Me.SizeGroupBox.Name = "SizeGroupBox"
        Me.SizeGroupBox.Size = New System.Drawing.Size(140, 92)
        Me.SizeGroupBox.TabIndex = 2
        Me.SizeGroupBox.TabStop = False
        Me.SizeGroupBox.Text = "Size"
        '
        'SmallRadioButton
        '
        Me.SmallRadioButton.AutoSize = True
        Me.SmallRadioButton.Location = New System.Drawing.Point(10, 19)
        Me.SmallRadioButton.Name = "SmallRadioButton"
        Me.SmallRadioButton.Size = New System.Drawing.Size(50, 17)
        Me.SmallRadioButton.TabIndex = 0
        Me.SmallRadioButton.Text = "Small"
        Me.SmallRadioButton.UseVisualStyleBackColor = True
        '
        'MediumRadioButton
        '
        Me.MediumRadioButton.AutoSize = True
        Me.MediumRadioButton.Checked = True
        Me.MediumRadioButton.Location = New System.Drawing.Point(10, 42)
        Me.MediumRadioButton.Name = "MediumRadioButton"
        Me.MediumRadioButton.Size = New System.Drawing.Size(62, 17)
        Me.MediumRadioButton.TabIndex = 1
        Me.MediumRadioButton.TabStop = True
        Me.MediumRadioButton.Text = "Medium"
        Me.MediumRadioButton.UseVisualStyleBackColor = True
        '
        'LargeRadioButton
        '
        Me.LargeRadioButton.AutoSize = True
        Me.LargeRadioButton.Location = New System.Drawing.Point(10, 65)
        Me.LargeRadioButton.Name = "LargeRadioButton"
        Me.LargeRadioButton.Size = New System.Drawing.Size(52, 17)
        Me.LargeRadioButton.TabIndex = 2
        Me.LargeRadioButton.Text = "Large"
        Me.LargeRadioButton.UseVisualStyleBackColor = True
        '
        'ColorGroupBox
        '
        Me.ColorGroupBox.Controls.Add(Me.BlackRadioButton)
        Me.ColorGroupBox.Controls.Add(Me.BlueRadioButton)
        Me.ColorGroupBox.Controls.Add(Me.RedRadioButton)
        Me.ColorGroupBox.Location = New System.Drawing.Point(168, 56)
        Me.ColorGroupBox.Name = "ColorGroupBox"
        Me.ColorGroupBox.Size = New System.Drawing.Size(140, 92)
        Me.ColorGroupBox.TabIndex = 3
        Me.ColorGroupBox.TabStop = False
        Me.ColorGroupBox.Text = "Color"
        '
        'BlackRadioButton
        '
        Me.BlackRadioButton.AutoSize = True
        Me.BlackRadioButton.Checked = True
        Me.BlackRadioButton.Location = New System.Drawing.Point(10, 19)
        Me.BlackRadioButton.Name = "BlackRadioButton"
        Me.BlackRadioButton.Size = New System.Drawing.Size(52, 17)
        Me.BlackRadioButton.TabIndex = 0
        Me.BlackRadioButton.TabStop = True
        Me.BlackRadioButton.Text = "Black"
        Me.BlackRadioButton.UseVisualStyleBackColor = True
        '
        'BlueRadioButton
        '
        Me.BlueRadioButton.AutoSize = True
        Me.BlueRadioButton.Location = New System.Drawing.Point(10, 42)
        Me.BlueRadioButton.Name = "BlueRadioButton"
        Me.BlueRadioButton.Size = New System.Drawing.Size(46, 17)
        Me.BlueRadioButton.TabIndex = 1
        Me.BlueRadioButton.Text = "Blue"
        Me.BlueRadioButton.UseVisualStyleBackColor = True
        '
        'RedRadioButton
        '
        Me.RedRadioButton.AutoSize = True
        Me.RedRadioButton.Location = New System.Drawing.Point(10, 65)
        Me.RedRadioButton.Name = "RedRadioButton"
        Me.RedRadioButton.Size = New System.Drawing.Size(45, 17)
        Me.RedRadioButton.TabIndex = 2
        Me.RedRadioButton.Text = "Red"
        Me.RedRadioButton.UseVisualStyleBackColor = True
        '
        'BoldCheckBox
        '
        Me.BoldCheckBox.AutoSize = True
        Me.BoldCheckBox.Location = New System.Drawing.Point(12, 158)
        Me.BoldCheckBox.Name = "BoldCheckBox"
        Me.BoldCheckBox.Size = New System.Drawing.Size(47, 17)
        Me.BoldCheckBox.TabIndex = 4
        Me.BoldCheckBox.Text = "Bold"
        Me.BoldCheckBox.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(152, 184)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 5
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(233, 184)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 6
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'AnnotateForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(320, 217)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.BoldCheckBox)
        Me.Controls.Add(Me.ColorGroupBox)
        Me.Controls.Add(Me.SizeGroupBox)
        Me.Controls.Add(Me.AnnotationTextBox)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AnnotateForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Annotate Text Here"
        Me.SizeGroupBox.ResumeLayout(False)
        Me.SizeGroupBox.PerformLayout()
        Me.ColorGroupBox.ResumeLayout(False)
        Me.ColorGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AnnotationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SizeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SmallRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MediumRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LargeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ColorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents BlackRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents BlueRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents RedRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents BoldCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
