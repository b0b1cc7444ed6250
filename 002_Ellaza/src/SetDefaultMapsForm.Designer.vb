<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetDefaultMapsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetDefaultMapsForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FullSizeMapButton = New System.Windows.Forms.Button()
        Me.LocalMapButton = New System.Windows.Forms.Button()
        Me.MapSelectButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ExitButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(342, 26)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "By clicking on the buttons below...you can set your Default Full Size " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and Default L" & _
            "ocal Maps  to the CURRENTLY DISPLAYED  Storm Map"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 109)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(278, 26)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "You can EASILY ACCESS these maps by clicking on the " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "icon  which is shown at the" & _
            " TOP OF THE TOOLBAR..."
        '
        'FullSizeMapButton
        '
        Me.FullSizeMapButton.Location = New System.Drawing.Point(20, 38)
        Me.FullSizeMapButton.Name = "FullSizeMapButton"
        Me.FullSizeMapButton.Size = New System.Drawing.Size(316, 25)
        Me.FullSizeMapButton.TabIndex = 2
        Me.FullSizeMapButton.Text = "Set Default FULL SIZE Map  to current display"
        Me.FullSizeMapButton.UseVisualStyleBackColor = True
        '
        'LocalMapButton
        '
        Me.LocalMapButton.Location = New System.Drawing.Point(20, 69)
        Me.LocalMapButton.Name = "LocalMapButton"
        Me.LocalMapButton.Size = New System.Drawing.Size(316, 23)
        Me.LocalMapButton.TabIndex = 3
        Me.LocalMapButton.Text = "Set Default LOCAL Map to current display"
        Me.LocalMapButton.UseVisualStyleBackColor = True
        '
        'MapSelectButton
        '
        Me.MapSelectButton.Image = CType(resources.GetObject("MapSelectButton.Image"), System.Drawing.Image)
        Me.MapSelectButton.Location = New System.Drawing.Point(104, 155)
        Me.MapSelectButton.Name = "MapSelectButton"
        Me.MapSelectButton.Size = New System.Drawing.Size(31, 26)
        Me.MapSelectButton.TabIndex = 4
        Me.MapSelectButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 155)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 26)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "LEFT-Click for" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "FULL-SIZE Map"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(146, 155)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 26)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "RIGHT-Click for" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "LOCAL Map"
        '
        'ExitButton
        '
        Me.ExitButton.Location = New System.Drawing.Point(293, 155)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(62, 26)
        Me.ExitButton.TabIndex = 7
        Me.ExitButton.Text = "E&xit"
        Me.ExitButton.UseVisualStyleBackColor = True
        '
        'SetDefaultMapsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(367, 190)
        Me.Controls.Add(Me.ExitButton)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.MapSelectButton)
        Me.Controls.Add(Me.LocalMapButton)
        Me.Controls.Add(Me.FullSizeMapButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetDefaultMapsForm"
        Me.Text = "Set Default Maps"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FullSizeMapButton As System.Windows.Forms.Button
    Friend WithEvents LocalMapButton As System.Windows.Forms.Button
    Friend WithEvents MapSelectButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ExitButton As System.Windows.Forms.Button
End Class
