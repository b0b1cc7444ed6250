<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TideGageForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TideGageForm))
        Me.DALMELIATidePicture = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TimeText = New System.Windows.Forms.TextBox
        Me.ObsTideText = New System.Windows.Forms.TextBox
        Me.PredictedTideText = New System.Windows.Forms.TextBox
        Me.ResidualText = New System.Windows.Forms.TextBox
        Me.HigherBtn = New System.Windows.Forms.Button
        Me.LowerBtn = New System.Windows.Forms.Button
        Me.ShorterTFBtn = New System.Windows.Forms.Button
        Me.LongerTFBtn = New System.Windows.Forms.Button
        Me.PrintBtn = New System.Windows.Forms.Button
        Me.CloseBtn = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ObsLabel = New System.Windows.Forms.Label
        Me.TableLabel = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ExerciseOption = New System.Windows.Forms.RadioButton
        Me.SLOSHOption = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.PeakForward = New System.Windows.Forms.Button
        Me.PeakBackward = New System.Windows.Forms.Button
        Me.RefreshDisplay = New System.Windows.Forms.Button
        Me.MOMList = New System.Windows.Forms.ComboBox
        Me.MEOWList = New System.Windows.Forms.ComboBox
        Me.MOMOption = New System.Windows.Forms.RadioButton
        Me.MEOWOption = New System.Windows.Forms.RadioButton
        CType(Me.DALMELIATidePicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DALMELIATidePicture
        '
        Me.DALMELIATidePicture.Location = New System.Drawing.Point(10, 6)
        Me.DALMELIATidePicture.Name = "DALMELIATidePicture"
        Me.DALMELIATidePicture.Size = New System.Drawing.Size(630, 279)
        Me.DALMELIATidePicture.TabIndex = 0
        Me.DALMELIATidePicture.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(10, 291)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(35, 36)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'TimeText
        '
        Me.TimeText.Location = New System.Drawing.Point(102, 306)
        Me.TimeText.Name = "TimeText"
        Me.TimeText.Size = New System.Drawing.Size(77, 20)
        Me.TimeText.TabIndex = 3
        '
        'ObsTideText
        '
        Me.ObsTideText.Location = New System.Drawing.Point(185, 306)
        Me.ObsTideText.Name = "ObsTideText"
        Me.ObsTideText.Size = New System.Drawing.Size(50, 20)
        Me.ObsTideText.TabIndex = 4
        '
        'PredictedTideText
        '
        Me.PredictedTideText.Location = New System.Drawing.Point(248, 306)
        Me.PredictedTideText.Name = "PredictedTideText"
        Me.PredictedTideText.Size = New System.Drawing.Size(46, 20)
        Me.PredictedTideText.TabIndex = 5
        '
        'ResidualText
        '
        Me.ResidualText.Location = New System.Drawing.Point(300, 306)
        Me.ResidualText.Name = "ResidualText"
        Me.ResidualText.Size = New System.Drawing.Size(42, 20)
        Me.ResidualText.TabIndex = 6
        '
        'HigherBtn
        '
        Me.HigherBtn.Image = CType(resources.GetObject("HigherBtn.Image"), System.Drawing.Image)
        Me.HigherBtn.Location = New System.Drawing.Point(361, 302)
        Me.HigherBtn.Name = "HigherBtn"
        Me.HigherBtn.Size = New System.Drawing.Size(29, 24)
        Me.HigherBtn.TabIndex = 7
        Me.HigherBtn.UseVisualStyleBackColor = True
        '
        'LowerBtn
        '
        Me.LowerBtn.Image = CType(resources.GetObject("LowerBtn.Image"), System.Drawing.Image)
        Me.LowerBtn.Location = New System.Drawing.Point(393, 302)
        Me.LowerBtn.Name = "LowerBtn"
        Me.LowerBtn.Size = New System.Drawing.Size(30, 24)
        Me.LowerBtn.TabIndex = 8
        Me.LowerBtn.UseVisualStyleBackColor = True
        '
        'ShorterTFBtn
        '
        Me.ShorterTFBtn.Image = CType(resources.GetObject("ShorterTFBtn.Image"), System.Drawing.Image)
        Me.ShorterTFBtn.Location = New System.Drawing.Point(432, 302)
        Me.ShorterTFBtn.Name = "ShorterTFBtn"
        Me.ShorterTFBtn.Size = New System.Drawing.Size(30, 24)
        Me.ShorterTFBtn.TabIndex = 9
        Me.ShorterTFBtn.UseVisualStyleBackColor = True
        '
        'LongerTFBtn
        '
        Me.LongerTFBtn.Image = CType(resources.GetObject("LongerTFBtn.Image"), System.Drawing.Image)
        Me.LongerTFBtn.Location = New System.Drawing.Point(465, 302)
        Me.LongerTFBtn.Name = "LongerTFBtn"
        Me.LongerTFBtn.Size = New System.Drawing.Size(30, 24)
        Me.LongerTFBtn.TabIndex = 10
        Me.LongerTFBtn.UseVisualStyleBackColor = True
        '
        'PrintBtn
        '
        Me.PrintBtn.Location = New System.Drawing.Point(504, 303)
        Me.PrintBtn.Name = "PrintBtn"
        Me.PrintBtn.Size = New System.Drawing.Size(45, 23)
        Me.PrintBtn.TabIndex = 11
        Me.PrintBtn.Text = "&Print"
        Me.PrintBtn.UseVisualStyleBackColor = True
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(591, 302)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(49, 24)
        Me.CloseBtn.TabIndex = 12
        Me.CloseBtn.Text = "&Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(103, 288)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Selected Time"
        '
        'ObsLabel
        '
        Me.ObsLabel.AutoSize = True
        Me.ObsLabel.Location = New System.Drawing.Point(182, 288)
        Me.ObsLabel.Name = "ObsLabel"
        Me.ObsLabel.Size = New System.Drawing.Size(53, 13)
        Me.ObsLabel.TabIndex = 14
        Me.ObsLabel.Text = "Observed"
        '
        'TableLabel
        '
        Me.TableLabel.AutoSize = True
        Me.TableLabel.Location = New System.Drawing.Point(242, 288)
        Me.TableLabel.Name = "TableLabel"
        Me.TableLabel.Size = New System.Drawing.Size(55, 13)
        Me.TableLabel.TabIndex = 15
        Me.TableLabel.Text = "TideTable"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(297, 288)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Residual"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(376, 288)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(34, 13)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Scale"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(432, 288)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(62, 13)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Time Frame"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ExerciseOption)
        Me.GroupBox1.Controls.Add(Me.SLOSHOption)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 337)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(632, 40)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "SLOSH Options"
        '
        'ExerciseOption
        '
        Me.ExerciseOption.AutoSize = True
        Me.ExerciseOption.Location = New System.Drawing.Point(337, 17)
        Me.ExerciseOption.Name = "ExerciseOption"
        Me.ExerciseOption.Size = New System.Drawing.Size(284, 17)
        Me.ExerciseOption.TabIndex = 1
        Me.ExerciseOption.TabStop = True
        Me.ExerciseOption.Text = "EXERCISE -displays hypothetical MEOW/MOM values"
        Me.ExerciseOption.UseVisualStyleBackColor = True
        '
        'SLOSHOption
        '
        Me.SLOSHOption.AutoSize = True
        Me.SLOSHOption.Location = New System.Drawing.Point(11, 17)
        Me.SLOSHOption.Name = "SLOSHOption"
        Me.SLOSHOption.Size = New System.Drawing.Size(289, 17)
        Me.SLOSHOption.TabIndex = 0
        Me.SLOSHOption.TabStop = True
        Me.SLOSHOption.Text = "NORMAL - displays SLOSH P-surge forecast if available"
        Me.SLOSHOption.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PeakForward)
        Me.GroupBox2.Controls.Add(Me.PeakBackward)
        Me.GroupBox2.Controls.Add(Me.RefreshDisplay)
        Me.GroupBox2.Controls.Add(Me.MOMList)
        Me.GroupBox2.Controls.Add(Me.MEOWList)
        Me.GroupBox2.Controls.Add(Me.MOMOption)
        Me.GroupBox2.Controls.Add(Me.MEOWOption)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 377)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(630, 44)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "EXERCISE Options"
        '
        'PeakForward
        '
        Me.PeakForward.Location = New System.Drawing.Point(563, 15)
        Me.PeakForward.Name = "PeakForward"
        Me.PeakForward.Size = New System.Drawing.Size(58, 20)
        Me.PeakForward.TabIndex = 6
        Me.PeakForward.Text = "Peak-->"
        Me.PeakForward.UseVisualStyleBackColor = True
        '
        'PeakBackward
        '
        Me.PeakBackward.Location = New System.Drawing.Point(508, 15)
        Me.PeakBackward.Name = "PeakBackward"
        Me.PeakBackward.Size = New System.Drawing.Size(53, 20)
        Me.PeakBackward.TabIndex = 5
        Me.PeakBackward.Text = "<--Peak"
        Me.PeakBackward.UseVisualStyleBackColor = True
        '
        'RefreshDisplay
        '
        Me.RefreshDisplay.Location = New System.Drawing.Point(424, 15)
        Me.RefreshDisplay.Name = "RefreshDisplay"
        Me.RefreshDisplay.Size = New System.Drawing.Size(74, 20)
        Me.RefreshDisplay.TabIndex = 4
        Me.RefreshDisplay.Text = "Refresh Plot"
        Me.RefreshDisplay.UseVisualStyleBackColor = True
        '
        'MOMList
        '
        Me.MOMList.FormattingEnabled = True
        Me.MOMList.Location = New System.Drawing.Point(307, 15)
        Me.MOMList.Name = "MOMList"
        Me.MOMList.Size = New System.Drawing.Size(111, 21)
        Me.MOMList.TabIndex = 3
        '
        'MEOWList
        '
        Me.MEOWList.FormattingEnabled = True
        Me.MEOWList.Location = New System.Drawing.Point(82, 16)
        Me.MEOWList.Name = "MEOWList"
        Me.MEOWList.Size = New System.Drawing.Size(148, 21)
        Me.MEOWList.TabIndex = 2
        '
        'MOMOption
        '
        Me.MOMOption.AutoSize = True
        Me.MOMOption.Location = New System.Drawing.Point(248, 19)
        Me.MOMOption.Name = "MOMOption"
        Me.MOMOption.Size = New System.Drawing.Size(56, 17)
        Me.MOMOption.TabIndex = 1
        Me.MOMOption.TabStop = True
        Me.MOMOption.Text = "MOMs"
        Me.MOMOption.UseVisualStyleBackColor = True
        '
        'MEOWOption
        '
        Me.MEOWOption.AutoSize = True
        Me.MEOWOption.Location = New System.Drawing.Point(11, 19)
        Me.MEOWOption.Name = "MEOWOption"
        Me.MEOWOption.Size = New System.Drawing.Size(65, 17)
        Me.MEOWOption.TabIndex = 0
        Me.MEOWOption.TabStop = True
        Me.MEOWOption.Text = "MEOWs"
        Me.MEOWOption.UseVisualStyleBackColor = True
        '
        'TideGageForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(650, 427)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TableLabel)
        Me.Controls.Add(Me.ObsLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.PrintBtn)
        Me.Controls.Add(Me.LongerTFBtn)
        Me.Controls.Add(Me.ShorterTFBtn)
        Me.Controls.Add(Me.LowerBtn)
        Me.Controls.Add(Me.HigherBtn)
        Me.Controls.Add(Me.ResidualText)
        Me.Controls.Add(Me.PredictedTideText)
        Me.Controls.Add(Me.ObsTideText)
        Me.Controls.Add(Me.TimeText)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.DALMELIATidePicture)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "TideGageForm"
        Me.Text = "TideGageForm"
        Me.TopMost = True
        CType(Me.DALMELIATidePicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DALMELIATidePicture As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TimeText As System.Windows.Forms.TextBox
    Friend WithEvents ObsTideText As System.Windows.Forms.TextBox
    Friend WithEvents PredictedTideText As System.Windows.Forms.TextBox
    Friend WithEvents ResidualText As System.Windows.Forms.TextBox
    Friend WithEvents HigherBtn As System.Windows.Forms.Button
    Friend WithEvents LowerBtn As System.Windows.Forms.Button
    Friend WithEvents ShorterTFBtn As System.Windows.Forms.Button
    Friend WithEvents LongerTFBtn As System.Windows.Forms.Button
    Friend WithEvents PrintBtn As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ObsLabel As System.Windows.Forms.Label
    Friend WithEvents TableLabel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ExerciseOption As System.Windows.Forms.RadioButton
    Friend WithEvents SLOSHOption As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents MOMList As System.Windows.Forms.ComboBox
    Friend WithEvents MEOWList As System.Windows.Forms.ComboBox
    Friend WithEvents MOMOption As System.Windows.Forms.RadioButton
    Friend WithEvents MEOWOption As System.Windows.Forms.RadioButton
    Friend WithEvents PeakForward As System.Windows.Forms.Button
    Friend WithEvents PeakBackward As System.Windows.Forms.Button
    Friend WithEvents RefreshDisplay As System.Windows.Forms.Button
End Class
