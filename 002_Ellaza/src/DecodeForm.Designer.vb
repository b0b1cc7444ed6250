<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DecodeForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DecodeForm))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.FAText = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ProbText = New System.Windows.Forms.TextBox
        Me.BrowseFABtn = New System.Windows.Forms.Button
        Me.BrowseProbBtn = New System.Windows.Forms.Button
        Me.DecodeBtn = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(413, 65)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 85)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(230, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "NHC Forecast/Advisory Text location..."
        '
        'FAText
        '
        Me.FAText.Location = New System.Drawing.Point(15, 101)
        Me.FAText.Name = "FAText"
        Me.FAText.Size = New System.Drawing.Size(369, 20)
        Me.FAText.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 148)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(217, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "NHC Wind Probabilities Text location"
        '
        'ProbText
        '
        Me.ProbText.Location = New System.Drawing.Point(15, 164)
        Me.ProbText.Name = "ProbText"
        Me.ProbText.Size = New System.Drawing.Size(369, 20)
        Me.ProbText.TabIndex = 4
        '
        'BrowseFABtn
        '
        Me.BrowseFABtn.Location = New System.Drawing.Point(398, 88)
        Me.BrowseFABtn.Name = "BrowseFABtn"
        Me.BrowseFABtn.Size = New System.Drawing.Size(64, 33)
        Me.BrowseFABtn.TabIndex = 5
        Me.BrowseFABtn.Text = "Browse..."
        Me.BrowseFABtn.UseVisualStyleBackColor = True
        '
        'BrowseProbBtn
        '
        Me.BrowseProbBtn.Location = New System.Drawing.Point(398, 151)
        Me.BrowseProbBtn.Name = "BrowseProbBtn"
        Me.BrowseProbBtn.Size = New System.Drawing.Size(64, 33)
        Me.BrowseProbBtn.TabIndex = 6
        Me.BrowseProbBtn.Text = "Browse..."
        Me.BrowseProbBtn.UseVisualStyleBackColor = True
        '
        'DecodeBtn
        '
        Me.DecodeBtn.Location = New System.Drawing.Point(375, 199)
        Me.DecodeBtn.Name = "DecodeBtn"
        Me.DecodeBtn.Size = New System.Drawing.Size(87, 32)
        Me.DecodeBtn.TabIndex = 7
        Me.DecodeBtn.Text = "&Decode"
        Me.DecodeBtn.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(285, 199)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(61, 32)
        Me.CancelBtn.TabIndex = 8
        Me.CancelBtn.Text = "&Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'DecodeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(474, 243)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.DecodeBtn)
        Me.Controls.Add(Me.BrowseProbBtn)
        Me.Controls.Add(Me.BrowseFABtn)
        Me.Controls.Add(Me.ProbText)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.FAText)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "DecodeForm"
        Me.Text = "NHC / CPHC Forecast/Advisory Text Decoder"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FAText As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ProbText As System.Windows.Forms.TextBox
    Friend WithEvents BrowseFABtn As System.Windows.Forms.Button
    Friend WithEvents BrowseProbBtn As System.Windows.Forms.Button
    Friend WithEvents DecodeBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
