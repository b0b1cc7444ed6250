<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExerciseForm5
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExerciseForm5))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.StormNameText = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.SaveBtn = New System.Windows.Forms.Button()
        Me.PrevStepBtn = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(220, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Step 5 -   Enter a name for this storm "
        '
        'StormNameText
        '
        Me.StormNameText.Location = New System.Drawing.Point(238, 6)
        Me.StormNameText.Name = "StormNameText"
        Me.StormNameText.Size = New System.Drawing.Size(139, 20)
        Me.StormNameText.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(316, 19)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "The storm file will be saved in the Exercise Folder under Archives."
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(12, 112)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(92, 30)
        Me.CancelBtn.TabIndex = 3
        Me.CancelBtn.Text = "&Cancel Wizard"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'SaveBtn
        '
        Me.SaveBtn.Location = New System.Drawing.Point(292, 118)
        Me.SaveBtn.Name = "SaveBtn"
        Me.SaveBtn.Size = New System.Drawing.Size(101, 24)
        Me.SaveBtn.TabIndex = 20
        Me.SaveBtn.Text = "&Finish"
        Me.SaveBtn.UseVisualStyleBackColor = True
        '
        'PrevStepBtn
        '
        Me.PrevStepBtn.Location = New System.Drawing.Point(177, 118)
        Me.PrevStepBtn.Name = "PrevStepBtn"
        Me.PrevStepBtn.Size = New System.Drawing.Size(102, 24)
        Me.PrevStepBtn.TabIndex = 19
        Me.PrevStepBtn.Text = "<--- &Previous Step"
        Me.PrevStepBtn.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 61)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(316, 48)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "The file will not include such display enhancements as NHC Wind Probabilities or " & _
            "Warnings. You may add these if you wish using the Manual Data Entry feature unde" & _
            "r Utilities option."
        '
        'ExerciseForm5
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(402, 151)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.SaveBtn)
        Me.Controls.Add(Me.PrevStepBtn)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.StormNameText)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExerciseForm5"
        Me.Text = "Exercise Track Creation Wizard  (Step 5)"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents StormNameText As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents SaveBtn As System.Windows.Forms.Button
    Friend WithEvents PrevStepBtn As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
