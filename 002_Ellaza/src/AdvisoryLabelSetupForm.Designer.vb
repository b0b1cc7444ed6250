<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvisoryLabelSetupForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdvisoryLabelSetupForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextFwdSpeed = New System.Windows.Forms.CheckBox()
        Me.TextPressure = New System.Windows.Forms.CheckBox()
        Me.TextSSCat = New System.Windows.Forms.CheckBox()
        Me.TextMaxWind = New System.Windows.Forms.CheckBox()
        Me.TextTime = New System.Windows.Forms.CheckBox()
        Me.TextDate = New System.Windows.Forms.CheckBox()
        Me.TextDayOfWeek = New System.Windows.Forms.CheckBox()
        Me.TextAdvyNumber = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PlotInterval48 = New System.Windows.Forms.RadioButton()
        Me.PlotInterval24 = New System.Windows.Forms.RadioButton()
        Me.PlotInterval12 = New System.Windows.Forms.RadioButton()
        Me.PlotInterval6 = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.FontTypeBold = New System.Windows.Forms.RadioButton()
        Me.FontTypeReg = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.LabelPastAdvisories = New System.Windows.Forms.CheckBox()
        Me.LabelFcstPoints = New System.Windows.Forms.CheckBox()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.MaskOffRadioButton = New System.Windows.Forms.RadioButton()
        Me.MaskOnRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextFwdSpeed)
        Me.GroupBox1.Controls.Add(Me.TextPressure)
        Me.GroupBox1.Controls.Add(Me.TextSSCat)
        Me.GroupBox1.Controls.Add(Me.TextMaxWind)
        Me.GroupBox1.Controls.Add(Me.TextTime)
        Me.GroupBox1.Controls.Add(Me.TextDate)
        Me.GroupBox1.Controls.Add(Me.TextDayOfWeek)
        Me.GroupBox1.Controls.Add(Me.TextAdvyNumber)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(125, 245)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Label Text"
        '
        'TextFwdSpeed
        '
        Me.TextFwdSpeed.AutoSize = True
        Me.TextFwdSpeed.Location = New System.Drawing.Point(15, 210)
        Me.TextFwdSpeed.Name = "TextFwdSpeed"
        Me.TextFwdSpeed.Size = New System.Drawing.Size(98, 17)
        Me.TextFwdSpeed.TabIndex = 1
        Me.TextFwdSpeed.Text = "Forward Speed"
        Me.TextFwdSpeed.UseVisualStyleBackColor = True
        '
        'TextPressure
        '
        Me.TextPressure.AutoSize = True
        Me.TextPressure.Location = New System.Drawing.Point(15, 184)
        Me.TextPressure.Name = "TextPressure"
        Me.TextPressure.Size = New System.Drawing.Size(67, 17)
        Me.TextPressure.TabIndex = 1
        Me.TextPressure.Text = "Pressure"
        Me.TextPressure.UseVisualStyleBackColor = True
        '
        'TextSSCat
        '
        Me.TextSSCat.AutoSize = True
        Me.TextSSCat.Location = New System.Drawing.Point(15, 158)
        Me.TextSSCat.Name = "TextSSCat"
        Me.TextSSCat.Size = New System.Drawing.Size(90, 17)
        Me.TextSSCat.TabIndex = 1
        Me.TextSSCat.Text = "S/S Category"
        Me.TextSSCat.UseVisualStyleBackColor = True
        '
        'TextMaxWind
        '
        Me.TextMaxWind.AutoSize = True
        Me.TextMaxWind.Location = New System.Drawing.Point(15, 132)
        Me.TextMaxWind.Name = "TextMaxWind"
        Me.TextMaxWind.Size = New System.Drawing.Size(74, 17)
        Me.TextMaxWind.TabIndex = 1
        Me.TextMaxWind.Text = "Max Wind"
        Me.TextMaxWind.UseVisualStyleBackColor = True
        '
        'TextTime
        '
        Me.TextTime.AutoSize = True
        Me.TextTime.Location = New System.Drawing.Point(15, 106)
        Me.TextTime.Name = "TextTime"
        Me.TextTime.Size = New System.Drawing.Size(49, 17)
        Me.TextTime.TabIndex = 1
        Me.TextTime.Text = "Time"
        Me.TextTime.UseVisualStyleBackColor = True
        '
        'TextDate
        '
        Me.TextDate.AutoSize = True
        Me.TextDate.Location = New System.Drawing.Point(15, 80)
        Me.TextDate.Name = "TextDate"
        Me.TextDate.Size = New System.Drawing.Size(49, 17)
        Me.TextDate.TabIndex = 1
        Me.TextDate.Text = "Date"
        Me.TextDate.UseVisualStyleBackColor = True
        '
        'TextDayOfWeek
        '
        Me.TextDayOfWeek.AutoSize = True
        Me.TextDayOfWeek.Location = New System.Drawing.Point(15, 54)
        Me.TextDayOfWeek.Name = "TextDayOfWeek"
        Me.TextDayOfWeek.Size = New System.Drawing.Size(91, 17)
        Me.TextDayOfWeek.TabIndex = 1
        Me.TextDayOfWeek.Text = "Day Of Week"
        Me.TextDayOfWeek.UseVisualStyleBackColor = True
        '
        'TextAdvyNumber
        '
        Me.TextAdvyNumber.AutoSize = True
        Me.TextAdvyNumber.Location = New System.Drawing.Point(15, 28)
        Me.TextAdvyNumber.Name = "TextAdvyNumber"
        Me.TextAdvyNumber.Size = New System.Drawing.Size(106, 17)
        Me.TextAdvyNumber.TabIndex = 1
        Me.TextAdvyNumber.Text = "Advisory Number"
        Me.TextAdvyNumber.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PlotInterval48)
        Me.GroupBox2.Controls.Add(Me.PlotInterval24)
        Me.GroupBox2.Controls.Add(Me.PlotInterval12)
        Me.GroupBox2.Controls.Add(Me.PlotInterval6)
        Me.GroupBox2.Location = New System.Drawing.Point(153, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(96, 112)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Plot Interval *"
        '
        'PlotInterval48
        '
        Me.PlotInterval48.AutoSize = True
        Me.PlotInterval48.Location = New System.Drawing.Point(16, 88)
        Me.PlotInterval48.Name = "PlotInterval48"
        Me.PlotInterval48.Size = New System.Drawing.Size(68, 17)
        Me.PlotInterval48.TabIndex = 4
        Me.PlotInterval48.TabStop = True
        Me.PlotInterval48.Text = "48 Hours"
        Me.PlotInterval48.UseVisualStyleBackColor = True
        '
        'PlotInterval24
        '
        Me.PlotInterval24.AutoSize = True
        Me.PlotInterval24.Location = New System.Drawing.Point(16, 65)
        Me.PlotInterval24.Name = "PlotInterval24"
        Me.PlotInterval24.Size = New System.Drawing.Size(68, 17)
        Me.PlotInterval24.TabIndex = 2
        Me.PlotInterval24.TabStop = True
        Me.PlotInterval24.Text = "24 Hours"
        Me.PlotInterval24.UseVisualStyleBackColor = True
        '
        'PlotInterval12
        '
        Me.PlotInterval12.AutoSize = True
        Me.PlotInterval12.Location = New System.Drawing.Point(16, 42)
        Me.PlotInterval12.Name = "PlotInterval12"
        Me.PlotInterval12.Size = New System.Drawing.Size(68, 17)
        Me.PlotInterval12.TabIndex = 1
        Me.PlotInterval12.TabStop = True
        Me.PlotInterval12.Text = "12 Hours"
        Me.PlotInterval12.UseVisualStyleBackColor = True
        '
        'PlotInterval6
        '
        Me.PlotInterval6.AutoSize = True
        Me.PlotInterval6.Location = New System.Drawing.Point(16, 19)
        Me.PlotInterval6.Name = "PlotInterval6"
        Me.PlotInterval6.Size = New System.Drawing.Size(62, 17)
        Me.PlotInterval6.TabIndex = 0
        Me.PlotInterval6.TabStop = True
        Me.PlotInterval6.Text = "6 Hours"
        Me.PlotInterval6.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.FontTypeBold)
        Me.GroupBox3.Controls.Add(Me.FontTypeReg)
        Me.GroupBox3.Location = New System.Drawing.Point(153, 190)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(96, 67)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Font Type"
        '
        'FontTypeBold
        '
        Me.FontTypeBold.AutoSize = True
        Me.FontTypeBold.Location = New System.Drawing.Point(16, 41)
        Me.FontTypeBold.Name = "FontTypeBold"
        Me.FontTypeBold.Size = New System.Drawing.Size(46, 17)
        Me.FontTypeBold.TabIndex = 1
        Me.FontTypeBold.TabStop = True
        Me.FontTypeBold.Text = "Bold"
        Me.FontTypeBold.UseVisualStyleBackColor = True
        '
        'FontTypeReg
        '
        Me.FontTypeReg.AutoSize = True
        Me.FontTypeReg.Location = New System.Drawing.Point(16, 18)
        Me.FontTypeReg.Name = "FontTypeReg"
        Me.FontTypeReg.Size = New System.Drawing.Size(62, 17)
        Me.FontTypeReg.TabIndex = 0
        Me.FontTypeReg.TabStop = True
        Me.FontTypeReg.Text = "Regular"
        Me.FontTypeReg.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.LabelPastAdvisories)
        Me.GroupBox4.Controls.Add(Me.LabelFcstPoints)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 263)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(125, 68)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Label Which Points?"
        '
        'LabelPastAdvisories
        '
        Me.LabelPastAdvisories.AutoSize = True
        Me.LabelPastAdvisories.Location = New System.Drawing.Point(15, 42)
        Me.LabelPastAdvisories.Name = "LabelPastAdvisories"
        Me.LabelPastAdvisories.Size = New System.Drawing.Size(98, 17)
        Me.LabelPastAdvisories.TabIndex = 4
        Me.LabelPastAdvisories.Text = "Past Advisories"
        Me.LabelPastAdvisories.UseVisualStyleBackColor = True
        '
        'LabelFcstPoints
        '
        Me.LabelFcstPoints.AutoSize = True
        Me.LabelFcstPoints.Location = New System.Drawing.Point(15, 19)
        Me.LabelFcstPoints.Name = "LabelFcstPoints"
        Me.LabelFcstPoints.Size = New System.Drawing.Size(99, 17)
        Me.LabelFcstPoints.TabIndex = 4
        Me.LabelFcstPoints.Text = "Forecast Points"
        Me.LabelFcstPoints.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(183, 372)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(66, 26)
        Me.OKButton.TabIndex = 5
        Me.OKButton.Text = "&OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancButton
        '
        Me.CancButton.Location = New System.Drawing.Point(12, 372)
        Me.CancButton.Name = "CancButton"
        Me.CancButton.Size = New System.Drawing.Size(99, 26)
        Me.CancButton.TabIndex = 6
        Me.CancButton.Text = "&Cancel"
        Me.CancButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(15, 343)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(230, 26)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "* NOTE - the shorter the Plot Interval, the more " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "you will need to Zoom In to s" & _
    "ee all of the labels"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.MaskOffRadioButton)
        Me.GroupBox6.Controls.Add(Me.MaskOnRadioButton)
        Me.GroupBox6.Location = New System.Drawing.Point(153, 130)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(96, 57)
        Me.GroupBox6.TabIndex = 7
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Forecast Labels"
        '
        'MaskOffRadioButton
        '
        Me.MaskOffRadioButton.AutoSize = True
        Me.MaskOffRadioButton.Location = New System.Drawing.Point(17, 34)
        Me.MaskOffRadioButton.Name = "MaskOffRadioButton"
        Me.MaskOffRadioButton.Size = New System.Drawing.Size(70, 17)
        Me.MaskOffRadioButton.TabIndex = 1
        Me.MaskOffRadioButton.TabStop = True
        Me.MaskOffRadioButton.Text = "NO Mask"
        Me.MaskOffRadioButton.UseVisualStyleBackColor = True
        '
        'MaskOnRadioButton
        '
        Me.MaskOnRadioButton.AutoSize = True
        Me.MaskOnRadioButton.Location = New System.Drawing.Point(17, 15)
        Me.MaskOnRadioButton.Name = "MaskOnRadioButton"
        Me.MaskOnRadioButton.Size = New System.Drawing.Size(63, 17)
        Me.MaskOnRadioButton.TabIndex = 0
        Me.MaskOnRadioButton.TabStop = True
        Me.MaskOnRadioButton.Text = "Masked"
        Me.MaskOnRadioButton.UseVisualStyleBackColor = True
        '
        'AdvisoryLabelSetupForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(267, 400)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CancButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AdvisoryLabelSetupForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Storm Labels Setup"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextTime As System.Windows.Forms.CheckBox
    Friend WithEvents TextDate As System.Windows.Forms.CheckBox
    Friend WithEvents TextDayOfWeek As System.Windows.Forms.CheckBox
    Friend WithEvents TextAdvyNumber As System.Windows.Forms.CheckBox
    Friend WithEvents TextFwdSpeed As System.Windows.Forms.CheckBox
    Friend WithEvents TextPressure As System.Windows.Forms.CheckBox
    Friend WithEvents TextSSCat As System.Windows.Forms.CheckBox
    Friend WithEvents TextMaxWind As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents PlotInterval48 As System.Windows.Forms.RadioButton
    Friend WithEvents PlotInterval24 As System.Windows.Forms.RadioButton
    Friend WithEvents PlotInterval12 As System.Windows.Forms.RadioButton
    Friend WithEvents PlotInterval6 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents FontTypeBold As System.Windows.Forms.RadioButton
    Friend WithEvents FontTypeReg As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelPastAdvisories As System.Windows.Forms.CheckBox
    Friend WithEvents LabelFcstPoints As System.Windows.Forms.CheckBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents MaskOffRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MaskOnRadioButton As System.Windows.Forms.RadioButton
End Class
