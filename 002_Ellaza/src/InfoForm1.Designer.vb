<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InfoForm1
    Inherits HurrevacBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InfoForm1))
        Me.Label1 = New System.Windows.Forms.Label
        Me.TimeForwardButton = New System.Windows.Forms.Button
        Me.TimeBackButton = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.DontRemindCheckBox = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(374, 78)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'TimeForwardButton
        '
        Me.TimeForwardButton.Image = CType(resources.GetObject("TimeForwardButton.Image"), System.Drawing.Image)
        Me.TimeForwardButton.Location = New System.Drawing.Point(15, 97)
        Me.TimeForwardButton.Name = "TimeForwardButton"
        Me.TimeForwardButton.Size = New System.Drawing.Size(25, 25)
        Me.TimeForwardButton.TabIndex = 8
        Me.TimeForwardButton.UseVisualStyleBackColor = True
        '
        'TimeBackButton
        '
        Me.TimeBackButton.Image = CType(resources.GetObject("TimeBackButton.Image"), System.Drawing.Image)
        Me.TimeBackButton.Location = New System.Drawing.Point(150, 97)
        Me.TimeBackButton.Name = "TimeBackButton"
        Me.TimeBackButton.Size = New System.Drawing.Size(25, 25)
        Me.TimeBackButton.TabIndex = 9
        Me.TimeBackButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(46, 105)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Forward 1 Hour"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(181, 105)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Backward 1 Hour"
        '
        'DontRemindCheckBox
        '
        Me.DontRemindCheckBox.AutoSize = True
        Me.DontRemindCheckBox.Location = New System.Drawing.Point(15, 129)
        Me.DontRemindCheckBox.Name = "DontRemindCheckBox"
        Me.DontRemindCheckBox.Size = New System.Drawing.Size(188, 17)
        Me.DontRemindCheckBox.TabIndex = 12
        Me.DontRemindCheckBox.Text = "Don't remind me again this session"
        Me.DontRemindCheckBox.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(336, 117)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(63, 28)
        Me.Button1.TabIndex = 13
        Me.Button1.Text = "Close"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'InfoForm1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(411, 151)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.DontRemindCheckBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TimeBackButton)
        Me.Controls.Add(Me.TimeForwardButton)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InfoForm1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Ellaza  Info"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TimeForwardButton As System.Windows.Forms.Button
    Friend WithEvents TimeBackButton As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DontRemindCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
