<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InfoForm2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InfoForm2))
        Me.Label1 = New System.Windows.Forms.Label
        Me.LatestVersionLabel = New System.Windows.Forms.Label
        Me.ThisVersionLabel = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.NewVersionURL = New System.Windows.Forms.LinkLabel
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(163, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "The latest version of Hurrevac is "
        '
        'LatestVersionLabel
        '
        Me.LatestVersionLabel.AutoSize = True
        Me.LatestVersionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LatestVersionLabel.Location = New System.Drawing.Point(214, 13)
        Me.LatestVersionLabel.Name = "LatestVersionLabel"
        Me.LatestVersionLabel.Size = New System.Drawing.Size(45, 13)
        Me.LatestVersionLabel.TabIndex = 1
        Me.LatestVersionLabel.Text = "Label2"
        '
        'ThisVersionLabel
        '
        Me.ThisVersionLabel.AutoSize = True
        Me.ThisVersionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ThisVersionLabel.Location = New System.Drawing.Point(214, 34)
        Me.ThisVersionLabel.Name = "ThisVersionLabel"
        Me.ThisVersionLabel.Size = New System.Drawing.Size(45, 13)
        Me.ThisVersionLabel.TabIndex = 3
        Me.ThisVersionLabel.Text = "Label3"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(13, 34)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(195, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "The installed version on this computer is"
        '
        'NewVersionURL
        '
        Me.NewVersionURL.AutoSize = True
        Me.NewVersionURL.Location = New System.Drawing.Point(13, 114)
        Me.NewVersionURL.Name = "NewVersionURL"
        Me.NewVersionURL.Size = New System.Drawing.Size(198, 13)
        Me.NewVersionURL.TabIndex = 5
        Me.NewVersionURL.TabStop = True
        Me.NewVersionURL.Text = "Click here to download the latest version"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(269, 106)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(44, 28)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "&Close"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(272, 26)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Unless you are notified by Email of a specific reason" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for updat" & _
            "ing, having the latest version is NOT mandatory"
        '
        'InfoForm2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(325, 146)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.NewVersionURL)
        Me.Controls.Add(Me.ThisVersionLabel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LatestVersionLabel)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InfoForm2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Hurrevac Version Information"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LatestVersionLabel As System.Windows.Forms.Label
    Friend WithEvents ThisVersionLabel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NewVersionURL As System.Windows.Forms.LinkLabel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
