<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MeasurementForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MeasurementForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LatFromText = New System.Windows.Forms.TextBox()
        Me.LonFromText = New System.Windows.Forms.TextBox()
        Me.LatToText = New System.Windows.Forms.TextBox()
        Me.LonToText = New System.Windows.Forms.TextBox()
        Me.BearingToText = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SegNauticalText = New System.Windows.Forms.TextBox()
        Me.SegStatuteText = New System.Windows.Forms.TextBox()
        Me.TotStatuteText = New System.Windows.Forms.TextBox()
        Me.TotNauticalText = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.ExitButton = New System.Windows.Forms.Button()
        Me.EndLineButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(295, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Lat             Lon                      Lat          Lon      " & _
            "           Bearing"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(148, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Nautical      Statute"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(117, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Segment Length (miles)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 94)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(108, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Total Distance (miles)"
        '
        'LatFromText
        '
        Me.LatFromText.Location = New System.Drawing.Point(15, 25)
        Me.LatFromText.Name = "LatFromText"
        Me.LatFromText.Size = New System.Drawing.Size(46, 20)
        Me.LatFromText.TabIndex = 4
        '
        'LonFromText
        '
        Me.LonFromText.Location = New System.Drawing.Point(67, 25)
        Me.LonFromText.Name = "LonFromText"
        Me.LonFromText.Size = New System.Drawing.Size(44, 20)
        Me.LonFromText.TabIndex = 5
        '
        'LatToText
        '
        Me.LatToText.Location = New System.Drawing.Point(151, 25)
        Me.LatToText.Name = "LatToText"
        Me.LatToText.Size = New System.Drawing.Size(40, 20)
        Me.LatToText.TabIndex = 6
        '
        'LonToText
        '
        Me.LonToText.Location = New System.Drawing.Point(197, 25)
        Me.LonToText.Name = "LonToText"
        Me.LonToText.Size = New System.Drawing.Size(47, 20)
        Me.LonToText.TabIndex = 7
        '
        'BearingToText
        '
        Me.BearingToText.Location = New System.Drawing.Point(266, 25)
        Me.BearingToText.Name = "BearingToText"
        Me.BearingToText.Size = New System.Drawing.Size(99, 20)
        Me.BearingToText.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(117, 28)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(26, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "--->"
        '
        'SegNauticalText
        '
        Me.SegNauticalText.Location = New System.Drawing.Point(151, 65)
        Me.SegNauticalText.Name = "SegNauticalText"
        Me.SegNauticalText.Size = New System.Drawing.Size(46, 20)
        Me.SegNauticalText.TabIndex = 10
        '
        'SegStatuteText
        '
        Me.SegStatuteText.Location = New System.Drawing.Point(207, 65)
        Me.SegStatuteText.Name = "SegStatuteText"
        Me.SegStatuteText.Size = New System.Drawing.Size(48, 20)
        Me.SegStatuteText.TabIndex = 11
        '
        'TotStatuteText
        '
        Me.TotStatuteText.Location = New System.Drawing.Point(207, 90)
        Me.TotStatuteText.Name = "TotStatuteText"
        Me.TotStatuteText.Size = New System.Drawing.Size(48, 20)
        Me.TotStatuteText.TabIndex = 12
        '
        'TotNauticalText
        '
        Me.TotNauticalText.Location = New System.Drawing.Point(151, 90)
        Me.TotNauticalText.Name = "TotNauticalText"
        Me.TotNauticalText.Size = New System.Drawing.Size(45, 20)
        Me.TotNauticalText.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(12, 117)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(173, 26)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Click once to start/end segment ...." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "then click End Line to finish"
        '
        'ClearButton
        '
        Me.ClearButton.Location = New System.Drawing.Point(301, 63)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(63, 25)
        Me.ClearButton.TabIndex = 15
        Me.ClearButton.Text = "&Clear"
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'ExitButton
        '
        Me.ExitButton.Location = New System.Drawing.Point(302, 94)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(61, 31)
        Me.ExitButton.TabIndex = 16
        Me.ExitButton.Text = "E&XIT"
        Me.ExitButton.UseVisualStyleBackColor = True
        '
        'EndLineButton
        '
        Me.EndLineButton.Location = New System.Drawing.Point(191, 120)
        Me.EndLineButton.Name = "EndLineButton"
        Me.EndLineButton.Size = New System.Drawing.Size(64, 23)
        Me.EndLineButton.TabIndex = 17
        Me.EndLineButton.Text = "End Line"
        Me.EndLineButton.UseVisualStyleBackColor = True
        '
        'MeasurementForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(377, 148)
        Me.Controls.Add(Me.EndLineButton)
        Me.Controls.Add(Me.ExitButton)
        Me.Controls.Add(Me.ClearButton)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TotNauticalText)
        Me.Controls.Add(Me.TotStatuteText)
        Me.Controls.Add(Me.SegStatuteText)
        Me.Controls.Add(Me.SegNauticalText)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.BearingToText)
        Me.Controls.Add(Me.LonToText)
        Me.Controls.Add(Me.LatToText)
        Me.Controls.Add(Me.LonFromText)
        Me.Controls.Add(Me.LatFromText)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MeasurementForm"
        Me.Text = "Coordinates and Measurement"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LatFromText As System.Windows.Forms.TextBox
    Friend WithEvents LonFromText As System.Windows.Forms.TextBox
    Friend WithEvents LatToText As System.Windows.Forms.TextBox
    Friend WithEvents LonToText As System.Windows.Forms.TextBox
    Friend WithEvents BearingToText As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SegNauticalText As System.Windows.Forms.TextBox
    Friend WithEvents SegStatuteText As System.Windows.Forms.TextBox
    Friend WithEvents TotStatuteText As System.Windows.Forms.TextBox
    Friend WithEvents TotNauticalText As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents ExitButton As System.Windows.Forms.Button
    Friend WithEvents EndLineButton As System.Windows.Forms.Button
End Class
