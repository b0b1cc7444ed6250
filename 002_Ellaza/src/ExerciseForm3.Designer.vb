<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExerciseForm3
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExerciseForm3))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.AdvisoryLabel = New System.Windows.Forms.Label()
        Me.PrevAdvyBtn = New System.Windows.Forms.Button()
        Me.NextAdvyBtn = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LatText = New System.Windows.Forms.TextBox()
        Me.LonText = New System.Windows.Forms.TextBox()
        Me.SSCatList = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ImpliedMotionLabel = New System.Windows.Forms.Label()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.PrevStepBtn = New System.Windows.Forms.Button()
        Me.NextStepBtn = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(427, 26)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Step 3 - Adjust advisory positions to create desired track of storm, and enter st" & _
            "orm strength (Saffir-Simpson Category) at each position"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(443, 26)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "The advisories needed during the time frame you specified are shown on the map.  " & _
            "They are spaced along a straight-line track at 6-hourly intervals.  You may adju" & _
            "st track as desired."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(468, 39)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'AdvisoryLabel
        '
        Me.AdvisoryLabel.AutoSize = True
        Me.AdvisoryLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdvisoryLabel.Location = New System.Drawing.Point(475, 9)
        Me.AdvisoryLabel.Name = "AdvisoryLabel"
        Me.AdvisoryLabel.Size = New System.Drawing.Size(90, 13)
        Me.AdvisoryLabel.TabIndex = 3
        Me.AdvisoryLabel.Text = "Advisory Label"
        '
        'PrevAdvyBtn
        '
        Me.PrevAdvyBtn.Location = New System.Drawing.Point(511, 26)
        Me.PrevAdvyBtn.Name = "PrevAdvyBtn"
        Me.PrevAdvyBtn.Size = New System.Drawing.Size(122, 30)
        Me.PrevAdvyBtn.TabIndex = 4
        Me.PrevAdvyBtn.Tag = ""
        Me.PrevAdvyBtn.Text = "Pre&vious Advisory"
        Me.PrevAdvyBtn.UseVisualStyleBackColor = True
        '
        'NextAdvyBtn
        '
        Me.NextAdvyBtn.Location = New System.Drawing.Point(647, 26)
        Me.NextAdvyBtn.Name = "NextAdvyBtn"
        Me.NextAdvyBtn.Size = New System.Drawing.Size(122, 30)
        Me.NextAdvyBtn.TabIndex = 5
        Me.NextAdvyBtn.Tag = ""
        Me.NextAdvyBtn.Text = "Ne&xt Advisory"
        Me.NextAdvyBtn.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(510, 67)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(30, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "LAT."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(586, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "LON."
        '
        'LatText
        '
        Me.LatText.Location = New System.Drawing.Point(540, 62)
        Me.LatText.Name = "LatText"
        Me.LatText.Size = New System.Drawing.Size(39, 20)
        Me.LatText.TabIndex = 8
        '
        'LonText
        '
        Me.LonText.Location = New System.Drawing.Point(619, 62)
        Me.LonText.Name = "LonText"
        Me.LonText.Size = New System.Drawing.Size(47, 20)
        Me.LonText.TabIndex = 9
        '
        'SSCatList
        '
        Me.SSCatList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSCatList.FormattingEnabled = True
        Me.SSCatList.Location = New System.Drawing.Point(730, 62)
        Me.SSCatList.Name = "SSCatList"
        Me.SSCatList.Size = New System.Drawing.Size(39, 21)
        Me.SSCatList.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(685, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "SS CAT"
        '
        'ImpliedMotionLabel
        '
        Me.ImpliedMotionLabel.AutoSize = True
        Me.ImpliedMotionLabel.Location = New System.Drawing.Point(511, 90)
        Me.ImpliedMotionLabel.Name = "ImpliedMotionLabel"
        Me.ImpliedMotionLabel.Size = New System.Drawing.Size(75, 13)
        Me.ImpliedMotionLabel.TabIndex = 12
        Me.ImpliedMotionLabel.Text = "Implied Motion"
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(12, 135)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(98, 30)
        Me.CancelBtn.TabIndex = 13
        Me.CancelBtn.Text = "&Cancel Wizard"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'PrevStepBtn
        '
        Me.PrevStepBtn.Location = New System.Drawing.Point(540, 141)
        Me.PrevStepBtn.Name = "PrevStepBtn"
        Me.PrevStepBtn.Size = New System.Drawing.Size(112, 24)
        Me.PrevStepBtn.TabIndex = 14
        Me.PrevStepBtn.Text = "<--- &Previous Step"
        Me.PrevStepBtn.UseVisualStyleBackColor = True
        '
        'NextStepBtn
        '
        Me.NextStepBtn.Location = New System.Drawing.Point(662, 141)
        Me.NextStepBtn.Name = "NextStepBtn"
        Me.NextStepBtn.Size = New System.Drawing.Size(107, 24)
        Me.NextStepBtn.TabIndex = 15
        Me.NextStepBtn.Text = "&Next Step --->"
        Me.NextStepBtn.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(568, 125)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(160, 13)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "When finished with all advisories"
        '
        'ExerciseForm3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(781, 172)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.NextStepBtn)
        Me.Controls.Add(Me.PrevStepBtn)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.ImpliedMotionLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.SSCatList)
        Me.Controls.Add(Me.LonText)
        Me.Controls.Add(Me.LatText)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.NextAdvyBtn)
        Me.Controls.Add(Me.PrevAdvyBtn)
        Me.Controls.Add(Me.AdvisoryLabel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ExerciseForm3"
        Me.Text = "Exercise Track Creation Wizard  (Step 3)"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents AdvisoryLabel As System.Windows.Forms.Label
    Friend WithEvents PrevAdvyBtn As System.Windows.Forms.Button
    Friend WithEvents NextAdvyBtn As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LatText As System.Windows.Forms.TextBox
    Friend WithEvents LonText As System.Windows.Forms.TextBox
    Friend WithEvents SSCatList As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ImpliedMotionLabel As System.Windows.Forms.Label
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents PrevStepBtn As System.Windows.Forms.Button
    Friend WithEvents NextStepBtn As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
