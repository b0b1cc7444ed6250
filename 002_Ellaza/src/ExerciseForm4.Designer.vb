<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExerciseForm4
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExerciseForm4))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.NextAdvyBtn = New System.Windows.Forms.Button
        Me.PrevAdvyBtn = New System.Windows.Forms.Button
        Me.AdvisoryLabel = New System.Windows.Forms.Label
        Me.NextStepBtn = New System.Windows.Forms.Button
        Me.PrevStepBtn = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RotateRightBtn = New System.Windows.Forms.Button
        Me.RotateLeftBtn = New System.Windows.Forms.Button
        Me.BendRightBtn = New System.Windows.Forms.Button
        Me.BendLeftBtn = New System.Windows.Forms.Button
        Me.ContractBtn = New System.Windows.Forms.Button
        Me.StretchBtn = New System.Windows.Forms.Button
        Me.ResetBtn = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.LonText6 = New System.Windows.Forms.Label
        Me.LonText5 = New System.Windows.Forms.Label
        Me.LonText4 = New System.Windows.Forms.Label
        Me.LonText3 = New System.Windows.Forms.Label
        Me.LonText2 = New System.Windows.Forms.Label
        Me.LonText1 = New System.Windows.Forms.Label
        Me.LonText0 = New System.Windows.Forms.Label
        Me.LatText6 = New System.Windows.Forms.Label
        Me.LatText5 = New System.Windows.Forms.Label
        Me.LatText4 = New System.Windows.Forms.Label
        Me.LatText3 = New System.Windows.Forms.Label
        Me.LatText2 = New System.Windows.Forms.Label
        Me.LatText1 = New System.Windows.Forms.Label
        Me.LatText0 = New System.Windows.Forms.Label
        Me.MovementLabel6 = New System.Windows.Forms.Label
        Me.MovementLabel5 = New System.Windows.Forms.Label
        Me.MovementLabel4 = New System.Windows.Forms.Label
        Me.MovementLabel3 = New System.Windows.Forms.Label
        Me.MovementLabel2 = New System.Windows.Forms.Label
        Me.MovementLabel1 = New System.Windows.Forms.Label
        Me.MovementLabel0 = New System.Windows.Forms.Label
        Me.CatList6 = New System.Windows.Forms.ComboBox
        Me.CatList5 = New System.Windows.Forms.ComboBox
        Me.CatList4 = New System.Windows.Forms.ComboBox
        Me.CatList3 = New System.Windows.Forms.ComboBox
        Me.CatList2 = New System.Windows.Forms.ComboBox
        Me.CatList1 = New System.Windows.Forms.ComboBox
        Me.CatList0 = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(449, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Step 4 - Adjust FORECAST positions at each advisory to create desired threat"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(471, 39)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'NextAdvyBtn
        '
        Me.NextAdvyBtn.Location = New System.Drawing.Point(660, 27)
        Me.NextAdvyBtn.Name = "NextAdvyBtn"
        Me.NextAdvyBtn.Size = New System.Drawing.Size(122, 30)
        Me.NextAdvyBtn.TabIndex = 7
        Me.NextAdvyBtn.Tag = ""
        Me.NextAdvyBtn.Text = "Ne&xt Advisory"
        Me.NextAdvyBtn.UseVisualStyleBackColor = True
        '
        'PrevAdvyBtn
        '
        Me.PrevAdvyBtn.Location = New System.Drawing.Point(524, 27)
        Me.PrevAdvyBtn.Name = "PrevAdvyBtn"
        Me.PrevAdvyBtn.Size = New System.Drawing.Size(122, 30)
        Me.PrevAdvyBtn.TabIndex = 6
        Me.PrevAdvyBtn.Tag = ""
        Me.PrevAdvyBtn.Text = "Pre&vious Advisory"
        Me.PrevAdvyBtn.UseVisualStyleBackColor = True
        '
        'AdvisoryLabel
        '
        Me.AdvisoryLabel.AutoSize = True
        Me.AdvisoryLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdvisoryLabel.Location = New System.Drawing.Point(499, 9)
        Me.AdvisoryLabel.Name = "AdvisoryLabel"
        Me.AdvisoryLabel.Size = New System.Drawing.Size(90, 13)
        Me.AdvisoryLabel.TabIndex = 8
        Me.AdvisoryLabel.Text = "Advisory Label"
        '
        'NextStepBtn
        '
        Me.NextStepBtn.Location = New System.Drawing.Point(699, 173)
        Me.NextStepBtn.Name = "NextStepBtn"
        Me.NextStepBtn.Size = New System.Drawing.Size(87, 24)
        Me.NextStepBtn.TabIndex = 18
        Me.NextStepBtn.Text = "&Next Step --->"
        Me.NextStepBtn.UseVisualStyleBackColor = True
        '
        'PrevStepBtn
        '
        Me.PrevStepBtn.Location = New System.Drawing.Point(592, 173)
        Me.PrevStepBtn.Name = "PrevStepBtn"
        Me.PrevStepBtn.Size = New System.Drawing.Size(102, 24)
        Me.PrevStepBtn.TabIndex = 17
        Me.PrevStepBtn.Text = "<--- &Previous Step"
        Me.PrevStepBtn.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(451, 167)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(98, 30)
        Me.CancelBtn.TabIndex = 16
        Me.CancelBtn.Text = "&Cancel Wizard"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RotateRightBtn)
        Me.GroupBox1.Controls.Add(Me.RotateLeftBtn)
        Me.GroupBox1.Controls.Add(Me.BendRightBtn)
        Me.GroupBox1.Controls.Add(Me.BendLeftBtn)
        Me.GroupBox1.Controls.Add(Me.ContractBtn)
        Me.GroupBox1.Controls.Add(Me.StretchBtn)
        Me.GroupBox1.Controls.Add(Me.ResetBtn)
        Me.GroupBox1.Location = New System.Drawing.Point(496, 71)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(290, 84)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Adjustments to Forecast Track"
        '
        'RotateRightBtn
        '
        Me.RotateRightBtn.Location = New System.Drawing.Point(203, 48)
        Me.RotateRightBtn.Name = "RotateRightBtn"
        Me.RotateRightBtn.Size = New System.Drawing.Size(77, 24)
        Me.RotateRightBtn.TabIndex = 21
        Me.RotateRightBtn.Text = "Rotate Right"
        Me.RotateRightBtn.UseVisualStyleBackColor = True
        '
        'RotateLeftBtn
        '
        Me.RotateLeftBtn.Location = New System.Drawing.Point(203, 18)
        Me.RotateLeftBtn.Name = "RotateLeftBtn"
        Me.RotateLeftBtn.Size = New System.Drawing.Size(77, 24)
        Me.RotateLeftBtn.TabIndex = 21
        Me.RotateLeftBtn.Text = "Rotate Left"
        Me.RotateLeftBtn.UseVisualStyleBackColor = True
        '
        'BendRightBtn
        '
        Me.BendRightBtn.Location = New System.Drawing.Point(129, 48)
        Me.BendRightBtn.Name = "BendRightBtn"
        Me.BendRightBtn.Size = New System.Drawing.Size(68, 24)
        Me.BendRightBtn.TabIndex = 20
        Me.BendRightBtn.Text = "Bend Right"
        Me.BendRightBtn.UseVisualStyleBackColor = True
        '
        'BendLeftBtn
        '
        Me.BendLeftBtn.Location = New System.Drawing.Point(129, 18)
        Me.BendLeftBtn.Name = "BendLeftBtn"
        Me.BendLeftBtn.Size = New System.Drawing.Size(68, 24)
        Me.BendLeftBtn.TabIndex = 20
        Me.BendLeftBtn.Text = "Bend Left"
        Me.BendLeftBtn.UseVisualStyleBackColor = True
        '
        'ContractBtn
        '
        Me.ContractBtn.Location = New System.Drawing.Point(61, 48)
        Me.ContractBtn.Name = "ContractBtn"
        Me.ContractBtn.Size = New System.Drawing.Size(62, 24)
        Me.ContractBtn.TabIndex = 20
        Me.ContractBtn.Text = "Contract"
        Me.ContractBtn.UseVisualStyleBackColor = True
        '
        'StretchBtn
        '
        Me.StretchBtn.Location = New System.Drawing.Point(61, 18)
        Me.StretchBtn.Name = "StretchBtn"
        Me.StretchBtn.Size = New System.Drawing.Size(62, 24)
        Me.StretchBtn.TabIndex = 1
        Me.StretchBtn.Text = "Stretch"
        Me.StretchBtn.UseVisualStyleBackColor = True
        '
        'ResetBtn
        '
        Me.ResetBtn.Location = New System.Drawing.Point(6, 29)
        Me.ResetBtn.Name = "ResetBtn"
        Me.ResetBtn.Size = New System.Drawing.Size(44, 29)
        Me.ResetBtn.TabIndex = 0
        Me.ResetBtn.Text = "Reset"
        Me.ResetBtn.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LonText6)
        Me.GroupBox2.Controls.Add(Me.LonText5)
        Me.GroupBox2.Controls.Add(Me.LonText4)
        Me.GroupBox2.Controls.Add(Me.LonText3)
        Me.GroupBox2.Controls.Add(Me.LonText2)
        Me.GroupBox2.Controls.Add(Me.LonText1)
        Me.GroupBox2.Controls.Add(Me.LonText0)
        Me.GroupBox2.Controls.Add(Me.LatText6)
        Me.GroupBox2.Controls.Add(Me.LatText5)
        Me.GroupBox2.Controls.Add(Me.LatText4)
        Me.GroupBox2.Controls.Add(Me.LatText3)
        Me.GroupBox2.Controls.Add(Me.LatText2)
        Me.GroupBox2.Controls.Add(Me.LatText1)
        Me.GroupBox2.Controls.Add(Me.LatText0)
        Me.GroupBox2.Controls.Add(Me.MovementLabel6)
        Me.GroupBox2.Controls.Add(Me.MovementLabel5)
        Me.GroupBox2.Controls.Add(Me.MovementLabel4)
        Me.GroupBox2.Controls.Add(Me.MovementLabel3)
        Me.GroupBox2.Controls.Add(Me.MovementLabel2)
        Me.GroupBox2.Controls.Add(Me.MovementLabel1)
        Me.GroupBox2.Controls.Add(Me.MovementLabel0)
        Me.GroupBox2.Controls.Add(Me.CatList6)
        Me.GroupBox2.Controls.Add(Me.CatList5)
        Me.GroupBox2.Controls.Add(Me.CatList4)
        Me.GroupBox2.Controls.Add(Me.CatList3)
        Me.GroupBox2.Controls.Add(Me.CatList2)
        Me.GroupBox2.Controls.Add(Me.CatList1)
        Me.GroupBox2.Controls.Add(Me.CatList0)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 71)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(430, 126)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Forecast Positions"
        '
        'LonText6
        '
        Me.LonText6.AutoSize = True
        Me.LonText6.Location = New System.Drawing.Point(377, 63)
        Me.LonText6.Name = "LonText6"
        Me.LonText6.Size = New System.Drawing.Size(0, 13)
        Me.LonText6.TabIndex = 44
        '
        'LonText5
        '
        Me.LonText5.AutoSize = True
        Me.LonText5.Location = New System.Drawing.Point(330, 63)
        Me.LonText5.Name = "LonText5"
        Me.LonText5.Size = New System.Drawing.Size(0, 13)
        Me.LonText5.TabIndex = 43
        '
        'LonText4
        '
        Me.LonText4.AutoSize = True
        Me.LonText4.Location = New System.Drawing.Point(284, 63)
        Me.LonText4.Name = "LonText4"
        Me.LonText4.Size = New System.Drawing.Size(0, 13)
        Me.LonText4.TabIndex = 42
        '
        'LonText3
        '
        Me.LonText3.AutoSize = True
        Me.LonText3.Location = New System.Drawing.Point(236, 63)
        Me.LonText3.Name = "LonText3"
        Me.LonText3.Size = New System.Drawing.Size(0, 13)
        Me.LonText3.TabIndex = 41
        '
        'LonText2
        '
        Me.LonText2.AutoSize = True
        Me.LonText2.Location = New System.Drawing.Point(187, 63)
        Me.LonText2.Name = "LonText2"
        Me.LonText2.Size = New System.Drawing.Size(0, 13)
        Me.LonText2.TabIndex = 40
        '
        'LonText1
        '
        Me.LonText1.AutoSize = True
        Me.LonText1.Location = New System.Drawing.Point(139, 63)
        Me.LonText1.Name = "LonText1"
        Me.LonText1.Size = New System.Drawing.Size(0, 13)
        Me.LonText1.TabIndex = 39
        '
        'LonText0
        '
        Me.LonText0.AutoSize = True
        Me.LonText0.Location = New System.Drawing.Point(93, 63)
        Me.LonText0.Name = "LonText0"
        Me.LonText0.Size = New System.Drawing.Size(0, 13)
        Me.LonText0.TabIndex = 38
        '
        'LatText6
        '
        Me.LatText6.AutoSize = True
        Me.LatText6.Location = New System.Drawing.Point(377, 39)
        Me.LatText6.Name = "LatText6"
        Me.LatText6.Size = New System.Drawing.Size(0, 13)
        Me.LatText6.TabIndex = 37
        '
        'LatText5
        '
        Me.LatText5.AutoSize = True
        Me.LatText5.Location = New System.Drawing.Point(330, 39)
        Me.LatText5.Name = "LatText5"
        Me.LatText5.Size = New System.Drawing.Size(0, 13)
        Me.LatText5.TabIndex = 36
        '
        'LatText4
        '
        Me.LatText4.AutoSize = True
        Me.LatText4.Location = New System.Drawing.Point(284, 39)
        Me.LatText4.Name = "LatText4"
        Me.LatText4.Size = New System.Drawing.Size(0, 13)
        Me.LatText4.TabIndex = 35
        '
        'LatText3
        '
        Me.LatText3.AutoSize = True
        Me.LatText3.Location = New System.Drawing.Point(236, 39)
        Me.LatText3.Name = "LatText3"
        Me.LatText3.Size = New System.Drawing.Size(0, 13)
        Me.LatText3.TabIndex = 34
        '
        'LatText2
        '
        Me.LatText2.AutoSize = True
        Me.LatText2.Location = New System.Drawing.Point(187, 39)
        Me.LatText2.Name = "LatText2"
        Me.LatText2.Size = New System.Drawing.Size(0, 13)
        Me.LatText2.TabIndex = 33
        '
        'LatText1
        '
        Me.LatText1.AutoSize = True
        Me.LatText1.Location = New System.Drawing.Point(139, 39)
        Me.LatText1.Name = "LatText1"
        Me.LatText1.Size = New System.Drawing.Size(0, 13)
        Me.LatText1.TabIndex = 33
        '
        'LatText0
        '
        Me.LatText0.AutoSize = True
        Me.LatText0.Location = New System.Drawing.Point(93, 39)
        Me.LatText0.Name = "LatText0"
        Me.LatText0.Size = New System.Drawing.Size(0, 13)
        Me.LatText0.TabIndex = 32
        '
        'MovementLabel6
        '
        Me.MovementLabel6.AutoSize = True
        Me.MovementLabel6.Location = New System.Drawing.Point(386, 104)
        Me.MovementLabel6.Name = "MovementLabel6"
        Me.MovementLabel6.Size = New System.Drawing.Size(19, 13)
        Me.MovementLabel6.TabIndex = 31
        Me.MovementLabel6.Text = "10"
        '
        'MovementLabel5
        '
        Me.MovementLabel5.AutoSize = True
        Me.MovementLabel5.Location = New System.Drawing.Point(340, 105)
        Me.MovementLabel5.Name = "MovementLabel5"
        Me.MovementLabel5.Size = New System.Drawing.Size(19, 13)
        Me.MovementLabel5.TabIndex = 31
        Me.MovementLabel5.Text = "10"
        '
        'MovementLabel4
        '
        Me.MovementLabel4.AutoSize = True
        Me.MovementLabel4.Location = New System.Drawing.Point(293, 105)
        Me.MovementLabel4.Name = "MovementLabel4"
        Me.MovementLabel4.Size = New System.Drawing.Size(19, 13)
        Me.MovementLabel4.TabIndex = 31
        Me.MovementLabel4.Text = "10"
        '
        'MovementLabel3
        '
        Me.MovementLabel3.AutoSize = True
        Me.MovementLabel3.Location = New System.Drawing.Point(246, 105)
        Me.MovementLabel3.Name = "MovementLabel3"
        Me.MovementLabel3.Size = New System.Drawing.Size(19, 13)
        Me.MovementLabel3.TabIndex = 31
        Me.MovementLabel3.Text = "10"
        '
        'MovementLabel2
        '
        Me.MovementLabel2.AutoSize = True
        Me.MovementLabel2.Location = New System.Drawing.Point(198, 105)
        Me.MovementLabel2.Name = "MovementLabel2"
        Me.MovementLabel2.Size = New System.Drawing.Size(19, 13)
        Me.MovementLabel2.TabIndex = 31
        Me.MovementLabel2.Text = "10"
        '
        'MovementLabel1
        '
        Me.MovementLabel1.AutoSize = True
        Me.MovementLabel1.Location = New System.Drawing.Point(148, 105)
        Me.MovementLabel1.Name = "MovementLabel1"
        Me.MovementLabel1.Size = New System.Drawing.Size(19, 13)
        Me.MovementLabel1.TabIndex = 31
        Me.MovementLabel1.Text = "10"
        '
        'MovementLabel0
        '
        Me.MovementLabel0.AutoSize = True
        Me.MovementLabel0.Location = New System.Drawing.Point(100, 105)
        Me.MovementLabel0.Name = "MovementLabel0"
        Me.MovementLabel0.Size = New System.Drawing.Size(19, 13)
        Me.MovementLabel0.TabIndex = 30
        Me.MovementLabel0.Text = "10"
        '
        'CatList6
        '
        Me.CatList6.FormattingEnabled = True
        Me.CatList6.Location = New System.Drawing.Point(380, 81)
        Me.CatList6.Name = "CatList6"
        Me.CatList6.Size = New System.Drawing.Size(36, 21)
        Me.CatList6.TabIndex = 29
        '
        'CatList5
        '
        Me.CatList5.FormattingEnabled = True
        Me.CatList5.Location = New System.Drawing.Point(333, 81)
        Me.CatList5.Name = "CatList5"
        Me.CatList5.Size = New System.Drawing.Size(36, 21)
        Me.CatList5.TabIndex = 29
        '
        'CatList4
        '
        Me.CatList4.FormattingEnabled = True
        Me.CatList4.Location = New System.Drawing.Point(287, 81)
        Me.CatList4.Name = "CatList4"
        Me.CatList4.Size = New System.Drawing.Size(36, 21)
        Me.CatList4.TabIndex = 29
        '
        'CatList3
        '
        Me.CatList3.FormattingEnabled = True
        Me.CatList3.Location = New System.Drawing.Point(239, 81)
        Me.CatList3.Name = "CatList3"
        Me.CatList3.Size = New System.Drawing.Size(36, 21)
        Me.CatList3.TabIndex = 29
        '
        'CatList2
        '
        Me.CatList2.FormattingEnabled = True
        Me.CatList2.Location = New System.Drawing.Point(190, 81)
        Me.CatList2.Name = "CatList2"
        Me.CatList2.Size = New System.Drawing.Size(36, 21)
        Me.CatList2.TabIndex = 29
        '
        'CatList1
        '
        Me.CatList1.FormattingEnabled = True
        Me.CatList1.Location = New System.Drawing.Point(142, 81)
        Me.CatList1.Name = "CatList1"
        Me.CatList1.Size = New System.Drawing.Size(36, 21)
        Me.CatList1.TabIndex = 29
        '
        'CatList0
        '
        Me.CatList0.FormattingEnabled = True
        Me.CatList0.Location = New System.Drawing.Point(96, 81)
        Me.CatList0.Name = "CatList0"
        Me.CatList0.Size = New System.Drawing.Size(36, 21)
        Me.CatList0.TabIndex = 28
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 104)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(86, 13)
        Me.Label7.TabIndex = 27
        Me.Label7.Text = "Movement (mph)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(93, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(333, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "12Hour    24Hour    36Hour     48Hour    72Hour    96Hour    120Hour"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 84)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(43, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "SS Cat."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 63)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Longitude"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Latitude"
        '
        'ExerciseForm4
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(794, 209)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.NextStepBtn)
        Me.Controls.Add(Me.PrevStepBtn)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.AdvisoryLabel)
        Me.Controls.Add(Me.NextAdvyBtn)
        Me.Controls.Add(Me.PrevAdvyBtn)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExerciseForm4"
        Me.Text = "Exercise Track Creation Wizard  (Step 4)"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NextAdvyBtn As System.Windows.Forms.Button
    Friend WithEvents PrevAdvyBtn As System.Windows.Forms.Button
    Friend WithEvents AdvisoryLabel As System.Windows.Forms.Label
    Friend WithEvents NextStepBtn As System.Windows.Forms.Button
    Friend WithEvents PrevStepBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ResetBtn As System.Windows.Forms.Button
    Friend WithEvents ContractBtn As System.Windows.Forms.Button
    Friend WithEvents StretchBtn As System.Windows.Forms.Button
    Friend WithEvents BendRightBtn As System.Windows.Forms.Button
    Friend WithEvents BendLeftBtn As System.Windows.Forms.Button
    Friend WithEvents RotateRightBtn As System.Windows.Forms.Button
    Friend WithEvents RotateLeftBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CatList6 As System.Windows.Forms.ComboBox
    Friend WithEvents CatList5 As System.Windows.Forms.ComboBox
    Friend WithEvents CatList3 As System.Windows.Forms.ComboBox
    Friend WithEvents CatList2 As System.Windows.Forms.ComboBox
    Friend WithEvents CatList1 As System.Windows.Forms.ComboBox
    Friend WithEvents CatList0 As System.Windows.Forms.ComboBox
    Friend WithEvents MovementLabel3 As System.Windows.Forms.Label
    Friend WithEvents MovementLabel2 As System.Windows.Forms.Label
    Friend WithEvents MovementLabel1 As System.Windows.Forms.Label
    Friend WithEvents MovementLabel0 As System.Windows.Forms.Label
    Friend WithEvents MovementLabel6 As System.Windows.Forms.Label
    Friend WithEvents MovementLabel5 As System.Windows.Forms.Label
    Friend WithEvents MovementLabel4 As System.Windows.Forms.Label
    Friend WithEvents CatList4 As System.Windows.Forms.ComboBox
    Friend WithEvents LatText6 As System.Windows.Forms.Label
    Friend WithEvents LatText5 As System.Windows.Forms.Label
    Friend WithEvents LatText4 As System.Windows.Forms.Label
    Friend WithEvents LatText3 As System.Windows.Forms.Label
    Friend WithEvents LatText2 As System.Windows.Forms.Label
    Friend WithEvents LatText1 As System.Windows.Forms.Label
    Friend WithEvents LatText0 As System.Windows.Forms.Label
    Friend WithEvents LonText6 As System.Windows.Forms.Label
    Friend WithEvents LonText5 As System.Windows.Forms.Label
    Friend WithEvents LonText4 As System.Windows.Forms.Label
    Friend WithEvents LonText3 As System.Windows.Forms.Label
    Friend WithEvents LonText2 As System.Windows.Forms.Label
    Friend WithEvents LonText1 As System.Windows.Forms.Label
    Friend WithEvents LonText0 As System.Windows.Forms.Label
End Class
