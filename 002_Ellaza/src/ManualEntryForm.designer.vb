Partial Class ManualEntryForm
    Inherits HurrevacBaseForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ManualEntryForm))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.AdvyTimeCombo = New System.Windows.Forms.ComboBox
        Me.AdvyDateCombo = New System.Windows.Forms.ComboBox
        Me.AdvyMonthCombo = New System.Windows.Forms.ComboBox
        Me.AdvyYearCombo = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.AdvisoryNumberCombo = New System.Windows.Forms.ComboBox
        Me.StormNameLabel = New System.Windows.Forms.Label
        Me.FilenameLabel = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.EW120Btn = New System.Windows.Forms.Button
        Me.EW96Btn = New System.Windows.Forms.Button
        Me.EW72Btn = New System.Windows.Forms.Button
        Me.EW48Btn = New System.Windows.Forms.Button
        Me.EW36Btn = New System.Windows.Forms.Button
        Me.EW24Btn = New System.Windows.Forms.Button
        Me.EW12Btn = New System.Windows.Forms.Button
        Me.EWInitBtn = New System.Windows.Forms.Button
        Me.CurrentPress = New System.Windows.Forms.MaskedTextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Fcst120Lon = New System.Windows.Forms.MaskedTextBox
        Me.Fcst96Lon = New System.Windows.Forms.MaskedTextBox
        Me.Fcst72Lon = New System.Windows.Forms.MaskedTextBox
        Me.Fcst48Lon = New System.Windows.Forms.MaskedTextBox
        Me.Fcst36Lon = New System.Windows.Forms.MaskedTextBox
        Me.Fcst24Lon = New System.Windows.Forms.MaskedTextBox
        Me.Fcst12Lon = New System.Windows.Forms.MaskedTextBox
        Me.InitLon = New System.Windows.Forms.MaskedTextBox
        Me.Fcst120Lat = New System.Windows.Forms.MaskedTextBox
        Me.Fcst96Lat = New System.Windows.Forms.MaskedTextBox
        Me.Fcst72Lat = New System.Windows.Forms.MaskedTextBox
        Me.Fcst48Lat = New System.Windows.Forms.MaskedTextBox
        Me.Fcst36Lat = New System.Windows.Forms.MaskedTextBox
        Me.Fcst24Lat = New System.Windows.Forms.MaskedTextBox
        Me.Fcst12Lat = New System.Windows.Forms.MaskedTextBox
        Me.InitLat = New System.Windows.Forms.MaskedTextBox
        Me.Fcst120HrLabel = New System.Windows.Forms.Label
        Me.Fcst96HrLabel = New System.Windows.Forms.Label
        Me.Fcst72HrLabel = New System.Windows.Forms.Label
        Me.Fcst48HrLabel = New System.Windows.Forms.Label
        Me.Fcst36HrLabel = New System.Windows.Forms.Label
        Me.Fcst24HrLabel = New System.Windows.Forms.Label
        Me.Fcst12HrLabel = New System.Windows.Forms.Label
        Me.InitPositLabel = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.MaxWind120 = New System.Windows.Forms.MaskedTextBox
        Me.MaxWind96 = New System.Windows.Forms.MaskedTextBox
        Me.MaxWind72 = New System.Windows.Forms.MaskedTextBox
        Me.MaxWind48 = New System.Windows.Forms.MaskedTextBox
        Me.MaxWind36 = New System.Windows.Forms.MaskedTextBox
        Me.MaxWind24 = New System.Windows.Forms.MaskedTextBox
        Me.MaxWind12 = New System.Windows.Forms.MaskedTextBox
        Me.MaxWindInit = New System.Windows.Forms.MaskedTextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.WestPacLabel = New System.Windows.Forms.Label
        Me.F72Hr34KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F72Hr34KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F72Hr34KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F72Hr34KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.F48Hr34KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F48Hr34KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F48Hr34KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F48Hr34KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.F36Hr34KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F36Hr34KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F36Hr34KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F36Hr34KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.F24Hr34KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F24Hr34KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F24Hr34KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F24Hr34KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.F12Hr34KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F12Hr34KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F12Hr34KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F12Hr34KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.Init34KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.Init34KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.Init34KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Init34KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.F72Hr50KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F72Hr50KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F72Hr50KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F72Hr50KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.F48Hr50KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F48Hr50KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F48Hr50KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F48Hr50KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.F36Hr50KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F36Hr50KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F36Hr50KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F36Hr50KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.F24Hr50KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F24Hr50KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F24Hr50KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F24Hr50KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.F12Hr50KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F12Hr50KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F12Hr50KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F12Hr50KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.Init50KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.Init50KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.Init50KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Init50KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.F72Hr64KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F72Hr64KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F72Hr64KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F72Hr64KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.F48Hr64KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F48Hr64KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F48Hr64KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F48Hr64KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.F36Hr64KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F36Hr64KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F36Hr64KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F36Hr64KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.F24Hr64KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F24Hr64KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F24Hr64KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F24Hr64KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.F12Hr64KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.F12Hr64KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.F12Hr64KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.F12Hr64KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.Init64KtRangeNW = New System.Windows.Forms.MaskedTextBox
        Me.Init64KtRangeSW = New System.Windows.Forms.MaskedTextBox
        Me.Init64KtRangeSE = New System.Windows.Forms.MaskedTextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Init64KtRangeNE = New System.Windows.Forms.MaskedTextBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.DeleteAdvyButton = New System.Windows.Forms.Button
        Me.NewStormButton = New System.Windows.Forms.Button
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.FillOutBoxesButton = New System.Windows.Forms.Button
        Me.RestoreBoxesButton = New System.Windows.Forms.Button
        Me.ClearBoxesButton = New System.Windows.Forms.Button
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.WarningsButton = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.SaveButton = New System.Windows.Forms.Button
        Me.ManualDataEntryTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SpecialOptionsButton = New System.Windows.Forms.Button
        Me.CleanUpButton = New System.Windows.Forms.Button
        Me.MoveTrackButton = New System.Windows.Forms.Button
        Me.AdvyTextButton = New System.Windows.Forms.Button
        Me.WindProbsButton = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(210, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Hurricane Center Advisory Name + Number"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.AdvyTimeCombo)
        Me.Panel1.Controls.Add(Me.AdvyDateCombo)
        Me.Panel1.Controls.Add(Me.AdvyMonthCombo)
        Me.Panel1.Controls.Add(Me.AdvyYearCombo)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.AdvisoryNumberCombo)
        Me.Panel1.Controls.Add(Me.StormNameLabel)
        Me.Panel1.Controls.Add(Me.FilenameLabel)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(24, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(674, 67)
        Me.Panel1.TabIndex = 1
        '
        'AdvyTimeCombo
        '
        Me.AdvyTimeCombo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdvyTimeCombo.FormattingEnabled = True
        Me.AdvyTimeCombo.Location = New System.Drawing.Point(489, 38)
        Me.AdvyTimeCombo.Name = "AdvyTimeCombo"
        Me.AdvyTimeCombo.Size = New System.Drawing.Size(169, 21)
        Me.AdvyTimeCombo.TabIndex = 10
        '
        'AdvyDateCombo
        '
        Me.AdvyDateCombo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdvyDateCombo.FormattingEnabled = True
        Me.AdvyDateCombo.Location = New System.Drawing.Point(428, 37)
        Me.AdvyDateCombo.Name = "AdvyDateCombo"
        Me.AdvyDateCombo.Size = New System.Drawing.Size(44, 21)
        Me.AdvyDateCombo.TabIndex = 9
        '
        'AdvyMonthCombo
        '
        Me.AdvyMonthCombo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdvyMonthCombo.FormattingEnabled = True
        Me.AdvyMonthCombo.Location = New System.Drawing.Point(368, 37)
        Me.AdvyMonthCombo.Name = "AdvyMonthCombo"
        Me.AdvyMonthCombo.Size = New System.Drawing.Size(52, 21)
        Me.AdvyMonthCombo.TabIndex = 8
        '
        'AdvyYearCombo
        '
        Me.AdvyYearCombo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdvyYearCombo.FormattingEnabled = True
        Me.AdvyYearCombo.Location = New System.Drawing.Point(299, 37)
        Me.AdvyYearCombo.Name = "AdvyYearCombo"
        Me.AdvyYearCombo.Size = New System.Drawing.Size(61, 21)
        Me.AdvyYearCombo.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(302, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(341, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Year               Month          Date          Time Issued    ( << = schedul" & _
            "ed )"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(365, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(194, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "ZULU (Z)  Time of Issuance of Advisory"
        '
        'AdvisoryNumberCombo
        '
        Me.AdvisoryNumberCombo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdvisoryNumberCombo.FormattingEnabled = True
        Me.AdvisoryNumberCombo.Location = New System.Drawing.Point(195, 38)
        Me.AdvisoryNumberCombo.Name = "AdvisoryNumberCombo"
        Me.AdvisoryNumberCombo.Size = New System.Drawing.Size(56, 21)
        Me.AdvisoryNumberCombo.TabIndex = 1
        '
        'StormNameLabel
        '
        Me.StormNameLabel.AutoSize = True
        Me.StormNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StormNameLabel.Location = New System.Drawing.Point(108, 43)
        Me.StormNameLabel.Name = "StormNameLabel"
        Me.StormNameLabel.Size = New System.Drawing.Size(71, 13)
        Me.StormNameLabel.TabIndex = 3
        Me.StormNameLabel.Text = "StormName"
        '
        'FilenameLabel
        '
        Me.FilenameLabel.AutoSize = True
        Me.FilenameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FilenameLabel.Location = New System.Drawing.Point(14, 43)
        Me.FilenameLabel.Name = "FilenameLabel"
        Me.FilenameLabel.Size = New System.Drawing.Size(57, 13)
        Me.FilenameLabel.TabIndex = 2
        Me.FilenameLabel.Text = "Filename"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(241, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Disk Filename         Storm Name           Advisory #"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.EW120Btn)
        Me.GroupBox1.Controls.Add(Me.EW96Btn)
        Me.GroupBox1.Controls.Add(Me.EW72Btn)
        Me.GroupBox1.Controls.Add(Me.EW48Btn)
        Me.GroupBox1.Controls.Add(Me.EW36Btn)
        Me.GroupBox1.Controls.Add(Me.EW24Btn)
        Me.GroupBox1.Controls.Add(Me.EW12Btn)
        Me.GroupBox1.Controls.Add(Me.EWInitBtn)
        Me.GroupBox1.Controls.Add(Me.CurrentPress)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Fcst120Lon)
        Me.GroupBox1.Controls.Add(Me.Fcst96Lon)
        Me.GroupBox1.Controls.Add(Me.Fcst72Lon)
        Me.GroupBox1.Controls.Add(Me.Fcst48Lon)
        Me.GroupBox1.Controls.Add(Me.Fcst36Lon)
        Me.GroupBox1.Controls.Add(Me.Fcst24Lon)
        Me.GroupBox1.Controls.Add(Me.Fcst12Lon)
        Me.GroupBox1.Controls.Add(Me.InitLon)
        Me.GroupBox1.Controls.Add(Me.Fcst120Lat)
        Me.GroupBox1.Controls.Add(Me.Fcst96Lat)
        Me.GroupBox1.Controls.Add(Me.Fcst72Lat)
        Me.GroupBox1.Controls.Add(Me.Fcst48Lat)
        Me.GroupBox1.Controls.Add(Me.Fcst36Lat)
        Me.GroupBox1.Controls.Add(Me.Fcst24Lat)
        Me.GroupBox1.Controls.Add(Me.Fcst12Lat)
        Me.GroupBox1.Controls.Add(Me.InitLat)
        Me.GroupBox1.Controls.Add(Me.Fcst120HrLabel)
        Me.GroupBox1.Controls.Add(Me.Fcst96HrLabel)
        Me.GroupBox1.Controls.Add(Me.Fcst72HrLabel)
        Me.GroupBox1.Controls.Add(Me.Fcst48HrLabel)
        Me.GroupBox1.Controls.Add(Me.Fcst36HrLabel)
        Me.GroupBox1.Controls.Add(Me.Fcst24HrLabel)
        Me.GroupBox1.Controls.Add(Me.Fcst12HrLabel)
        Me.GroupBox1.Controls.Add(Me.InitPositLabel)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(8, 81)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(180, 293)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Eye Positions"
        '
        'EW120Btn
        '
        Me.EW120Btn.Location = New System.Drawing.Point(145, 219)
        Me.EW120Btn.Name = "EW120Btn"
        Me.EW120Btn.Size = New System.Drawing.Size(23, 21)
        Me.EW120Btn.TabIndex = 34
        Me.EW120Btn.TabStop = False
        Me.EW120Btn.Text = "W"
        Me.EW120Btn.UseVisualStyleBackColor = True
        '
        'EW96Btn
        '
        Me.EW96Btn.Location = New System.Drawing.Point(145, 192)
        Me.EW96Btn.Name = "EW96Btn"
        Me.EW96Btn.Size = New System.Drawing.Size(23, 21)
        Me.EW96Btn.TabIndex = 33
        Me.EW96Btn.TabStop = False
        Me.EW96Btn.Text = "W"
        Me.EW96Btn.UseVisualStyleBackColor = True
        '
        'EW72Btn
        '
        Me.EW72Btn.Location = New System.Drawing.Point(145, 166)
        Me.EW72Btn.Name = "EW72Btn"
        Me.EW72Btn.Size = New System.Drawing.Size(23, 21)
        Me.EW72Btn.TabIndex = 32
        Me.EW72Btn.TabStop = False
        Me.EW72Btn.Text = "W"
        Me.EW72Btn.UseVisualStyleBackColor = True
        '
        'EW48Btn
        '
        Me.EW48Btn.Location = New System.Drawing.Point(145, 140)
        Me.EW48Btn.Name = "EW48Btn"
        Me.EW48Btn.Size = New System.Drawing.Size(23, 21)
        Me.EW48Btn.TabIndex = 31
        Me.EW48Btn.TabStop = False
        Me.EW48Btn.Text = "W"
        Me.EW48Btn.UseVisualStyleBackColor = True
        '
        'EW36Btn
        '
        Me.EW36Btn.Location = New System.Drawing.Point(145, 114)
        Me.EW36Btn.Name = "EW36Btn"
        Me.EW36Btn.Size = New System.Drawing.Size(23, 21)
        Me.EW36Btn.TabIndex = 30
        Me.EW36Btn.TabStop = False
        Me.EW36Btn.Text = "W"
        Me.EW36Btn.UseVisualStyleBackColor = True
        '
        'EW24Btn
        '
        Me.EW24Btn.Location = New System.Drawing.Point(145, 88)
        Me.EW24Btn.Name = "EW24Btn"
        Me.EW24Btn.Size = New System.Drawing.Size(23, 21)
        Me.EW24Btn.TabIndex = 29
        Me.EW24Btn.TabStop = False
        Me.EW24Btn.Text = "W"
        Me.EW24Btn.UseVisualStyleBackColor = True
        '
        'EW12Btn
        '
        Me.EW12Btn.Location = New System.Drawing.Point(145, 62)
        Me.EW12Btn.Name = "EW12Btn"
        Me.EW12Btn.Size = New System.Drawing.Size(23, 21)
        Me.EW12Btn.TabIndex = 28
        Me.EW12Btn.TabStop = False
        Me.EW12Btn.Text = "W"
        Me.EW12Btn.UseVisualStyleBackColor = True
        '
        'EWInitBtn
        '
        Me.EWInitBtn.Location = New System.Drawing.Point(145, 37)
        Me.EWInitBtn.Name = "EWInitBtn"
        Me.EWInitBtn.Size = New System.Drawing.Size(23, 21)
        Me.EWInitBtn.TabIndex = 27
        Me.EWInitBtn.TabStop = False
        Me.EWInitBtn.Text = "W"
        Me.EWInitBtn.UseVisualStyleBackColor = True
        '
        'CurrentPress
        '
        Me.CurrentPress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentPress.Location = New System.Drawing.Point(105, 257)
        Me.CurrentPress.Name = "CurrentPress"
        Me.CurrentPress.Size = New System.Drawing.Size(39, 20)
        Me.CurrentPress.TabIndex = 17
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(6, 251)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 26)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "Central Pressure" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "In Millibars (MB)"
        '
        'Fcst120Lon
        '
        Me.Fcst120Lon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fcst120Lon.Location = New System.Drawing.Point(105, 219)
        Me.Fcst120Lon.Name = "Fcst120Lon"
        Me.Fcst120Lon.Size = New System.Drawing.Size(39, 20)
        Me.Fcst120Lon.TabIndex = 16
        '
        'Fcst96Lon
        '
        Me.Fcst96Lon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fcst96Lon.Location = New System.Drawing.Point(105, 193)
        Me.Fcst96Lon.Name = "Fcst96Lon"
        Me.Fcst96Lon.Size = New System.Drawing.Size(39, 20)
        Me.Fcst96Lon.TabIndex = 14
        '
        'Fcst72Lon
        '
        Me.Fcst72Lon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fcst72Lon.Location = New System.Drawing.Point(105, 167)
        Me.Fcst72Lon.Name = "Fcst72Lon"
        Me.Fcst72Lon.Size = New System.Drawing.Size(39, 20)
        Me.Fcst72Lon.TabIndex = 12
        '
        'Fcst48Lon
        '
        Me.Fcst48Lon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fcst48Lon.Location = New System.Drawing.Point(105, 141)
        Me.Fcst48Lon.Name = "Fcst48Lon"
        Me.Fcst48Lon.Size = New System.Drawing.Size(39, 20)
        Me.Fcst48Lon.TabIndex = 10
        '
        'Fcst36Lon
        '
        Me.Fcst36Lon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fcst36Lon.Location = New System.Drawing.Point(105, 115)
        Me.Fcst36Lon.Name = "Fcst36Lon"
        Me.Fcst36Lon.Size = New System.Drawing.Size(39, 20)
        Me.Fcst36Lon.TabIndex = 8
        '
        'Fcst24Lon
        '
        Me.Fcst24Lon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fcst24Lon.Location = New System.Drawing.Point(105, 89)
        Me.Fcst24Lon.Name = "Fcst24Lon"
        Me.Fcst24Lon.Size = New System.Drawing.Size(39, 20)
        Me.Fcst24Lon.TabIndex = 6
        '
        'Fcst12Lon
        '
        Me.Fcst12Lon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fcst12Lon.Location = New System.Drawing.Point(105, 63)
        Me.Fcst12Lon.Name = "Fcst12Lon"
        Me.Fcst12Lon.Size = New System.Drawing.Size(39, 20)
        Me.Fcst12Lon.TabIndex = 4
        '
        'InitLon
        '
        Me.InitLon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InitLon.Location = New System.Drawing.Point(105, 38)
        Me.InitLon.Name = "InitLon"
        Me.InitLon.Size = New System.Drawing.Size(39, 20)
        Me.InitLon.TabIndex = 2
        '
        'Fcst120Lat
        '
        Me.Fcst120Lat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fcst120Lat.Location = New System.Drawing.Point(68, 219)
        Me.Fcst120Lat.Name = "Fcst120Lat"
        Me.Fcst120Lat.Size = New System.Drawing.Size(31, 20)
        Me.Fcst120Lat.TabIndex = 15
        '
        'Fcst96Lat
        '
        Me.Fcst96Lat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fcst96Lat.Location = New System.Drawing.Point(68, 193)
        Me.Fcst96Lat.Name = "Fcst96Lat"
        Me.Fcst96Lat.Size = New System.Drawing.Size(31, 20)
        Me.Fcst96Lat.TabIndex = 13
        '
        'Fcst72Lat
        '
        Me.Fcst72Lat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fcst72Lat.Location = New System.Drawing.Point(68, 167)
        Me.Fcst72Lat.Name = "Fcst72Lat"
        Me.Fcst72Lat.Size = New System.Drawing.Size(31, 20)
        Me.Fcst72Lat.TabIndex = 11
        '
        'Fcst48Lat
        '
        Me.Fcst48Lat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fcst48Lat.Location = New System.Drawing.Point(68, 141)
        Me.Fcst48Lat.Name = "Fcst48Lat"
        Me.Fcst48Lat.Size = New System.Drawing.Size(31, 20)
        Me.Fcst48Lat.TabIndex = 9
        '
        'Fcst36Lat
        '
        Me.Fcst36Lat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fcst36Lat.Location = New System.Drawing.Point(68, 115)
        Me.Fcst36Lat.Name = "Fcst36Lat"
        Me.Fcst36Lat.Size = New System.Drawing.Size(31, 20)
        Me.Fcst36Lat.TabIndex = 7
        '
        'Fcst24Lat
        '
        Me.Fcst24Lat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fcst24Lat.Location = New System.Drawing.Point(68, 89)
        Me.Fcst24Lat.Name = "Fcst24Lat"
        Me.Fcst24Lat.Size = New System.Drawing.Size(31, 20)
        Me.Fcst24Lat.TabIndex = 5
        '
        'Fcst12Lat
        '
        Me.Fcst12Lat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fcst12Lat.Location = New System.Drawing.Point(68, 63)
        Me.Fcst12Lat.Name = "Fcst12Lat"
        Me.Fcst12Lat.Size = New System.Drawing.Size(31, 20)
        Me.Fcst12Lat.TabIndex = 3
        '
        'InitLat
        '
        Me.InitLat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InitLat.Location = New System.Drawing.Point(68, 38)
        Me.InitLat.Name = "InitLat"
        Me.InitLat.Size = New System.Drawing.Size(31, 20)
        Me.InitLat.TabIndex = 1
        '
        'Fcst120HrLabel
        '
        Me.Fcst120HrLabel.AutoSize = True
        Me.Fcst120HrLabel.Location = New System.Drawing.Point(6, 222)
        Me.Fcst120HrLabel.Name = "Fcst120HrLabel"
        Me.Fcst120HrLabel.Size = New System.Drawing.Size(45, 13)
        Me.Fcst120HrLabel.TabIndex = 8
        Me.Fcst120HrLabel.Text = "Label6"
        '
        'Fcst96HrLabel
        '
        Me.Fcst96HrLabel.AutoSize = True
        Me.Fcst96HrLabel.Location = New System.Drawing.Point(6, 196)
        Me.Fcst96HrLabel.Name = "Fcst96HrLabel"
        Me.Fcst96HrLabel.Size = New System.Drawing.Size(45, 13)
        Me.Fcst96HrLabel.TabIndex = 7
        Me.Fcst96HrLabel.Text = "Label6"
        '
        'Fcst72HrLabel
        '
        Me.Fcst72HrLabel.AutoSize = True
        Me.Fcst72HrLabel.Location = New System.Drawing.Point(6, 170)
        Me.Fcst72HrLabel.Name = "Fcst72HrLabel"
        Me.Fcst72HrLabel.Size = New System.Drawing.Size(45, 13)
        Me.Fcst72HrLabel.TabIndex = 6
        Me.Fcst72HrLabel.Text = "Label6"
        '
        'Fcst48HrLabel
        '
        Me.Fcst48HrLabel.AutoSize = True
        Me.Fcst48HrLabel.Location = New System.Drawing.Point(6, 144)
        Me.Fcst48HrLabel.Name = "Fcst48HrLabel"
        Me.Fcst48HrLabel.Size = New System.Drawing.Size(45, 13)
        Me.Fcst48HrLabel.TabIndex = 5
        Me.Fcst48HrLabel.Text = "Label6"
        '
        'Fcst36HrLabel
        '
        Me.Fcst36HrLabel.AutoSize = True
        Me.Fcst36HrLabel.Location = New System.Drawing.Point(6, 118)
        Me.Fcst36HrLabel.Name = "Fcst36HrLabel"
        Me.Fcst36HrLabel.Size = New System.Drawing.Size(45, 13)
        Me.Fcst36HrLabel.TabIndex = 4
        Me.Fcst36HrLabel.Text = "Label6"
        '
        'Fcst24HrLabel
        '
        Me.Fcst24HrLabel.AutoSize = True
        Me.Fcst24HrLabel.Location = New System.Drawing.Point(6, 92)
        Me.Fcst24HrLabel.Name = "Fcst24HrLabel"
        Me.Fcst24HrLabel.Size = New System.Drawing.Size(45, 13)
        Me.Fcst24HrLabel.TabIndex = 3
        Me.Fcst24HrLabel.Text = "Label6"
        '
        'Fcst12HrLabel
        '
        Me.Fcst12HrLabel.AutoSize = True
        Me.Fcst12HrLabel.Location = New System.Drawing.Point(6, 66)
        Me.Fcst12HrLabel.Name = "Fcst12HrLabel"
        Me.Fcst12HrLabel.Size = New System.Drawing.Size(45, 13)
        Me.Fcst12HrLabel.TabIndex = 2
        Me.Fcst12HrLabel.Text = "Label6"
        '
        'InitPositLabel
        '
        Me.InitPositLabel.AutoSize = True
        Me.InitPositLabel.Location = New System.Drawing.Point(6, 41)
        Me.InitPositLabel.Name = "InitPositLabel"
        Me.InitPositLabel.Size = New System.Drawing.Size(45, 13)
        Me.InitPositLabel.TabIndex = 1
        Me.InitPositLabel.Text = "Label6"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(6, 19)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(131, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Valid Time     Lat.       Lon."
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.MaxWind120)
        Me.GroupBox2.Controls.Add(Me.MaxWind96)
        Me.GroupBox2.Controls.Add(Me.MaxWind72)
        Me.GroupBox2.Controls.Add(Me.MaxWind48)
        Me.GroupBox2.Controls.Add(Me.MaxWind36)
        Me.GroupBox2.Controls.Add(Me.MaxWind24)
        Me.GroupBox2.Controls.Add(Me.MaxWind12)
        Me.GroupBox2.Controls.Add(Me.MaxWindInit)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(194, 81)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(70, 293)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "MaxWind*"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(2, 251)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(62, 26)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "*Sustained" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "( not gusts )"
        '
        'MaxWind120
        '
        Me.MaxWind120.Location = New System.Drawing.Point(17, 219)
        Me.MaxWind120.Name = "MaxWind120"
        Me.MaxWind120.Size = New System.Drawing.Size(36, 20)
        Me.MaxWind120.TabIndex = 8
        '
        'MaxWind96
        '
        Me.MaxWind96.Location = New System.Drawing.Point(17, 193)
        Me.MaxWind96.Name = "MaxWind96"
        Me.MaxWind96.Size = New System.Drawing.Size(36, 20)
        Me.MaxWind96.TabIndex = 7
        '
        'MaxWind72
        '
        Me.MaxWind72.Location = New System.Drawing.Point(17, 167)
        Me.MaxWind72.Name = "MaxWind72"
        Me.MaxWind72.Size = New System.Drawing.Size(36, 20)
        Me.MaxWind72.TabIndex = 6
        '
        'MaxWind48
        '
        Me.MaxWind48.Location = New System.Drawing.Point(17, 141)
        Me.MaxWind48.Name = "MaxWind48"
        Me.MaxWind48.Size = New System.Drawing.Size(36, 20)
        Me.MaxWind48.TabIndex = 5
        '
        'MaxWind36
        '
        Me.MaxWind36.Location = New System.Drawing.Point(17, 115)
        Me.MaxWind36.Name = "MaxWind36"
        Me.MaxWind36.Size = New System.Drawing.Size(36, 20)
        Me.MaxWind36.TabIndex = 4
        '
        'MaxWind24
        '
        Me.MaxWind24.Location = New System.Drawing.Point(17, 89)
        Me.MaxWind24.Name = "MaxWind24"
        Me.MaxWind24.Size = New System.Drawing.Size(36, 20)
        Me.MaxWind24.TabIndex = 3
        '
        'MaxWind12
        '
        Me.MaxWind12.Location = New System.Drawing.Point(16, 63)
        Me.MaxWind12.Name = "MaxWind12"
        Me.MaxWind12.Size = New System.Drawing.Size(36, 20)
        Me.MaxWind12.TabIndex = 2
        '
        'MaxWindInit
        '
        Me.MaxWindInit.Location = New System.Drawing.Point(16, 38)
        Me.MaxWindInit.Name = "MaxWindInit"
        Me.MaxWindInit.Size = New System.Drawing.Size(36, 20)
        Me.MaxWindInit.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(14, 19)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(34, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Knots"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GroupBox3.Controls.Add(Me.WestPacLabel)
        Me.GroupBox3.Controls.Add(Me.F72Hr34KtRangeNW)
        Me.GroupBox3.Controls.Add(Me.F72Hr34KtRangeSW)
        Me.GroupBox3.Controls.Add(Me.F72Hr34KtRangeSE)
        Me.GroupBox3.Controls.Add(Me.F72Hr34KtRangeNE)
        Me.GroupBox3.Controls.Add(Me.F48Hr34KtRangeNW)
        Me.GroupBox3.Controls.Add(Me.F48Hr34KtRangeSW)
        Me.GroupBox3.Controls.Add(Me.F48Hr34KtRangeSE)
        Me.GroupBox3.Controls.Add(Me.F48Hr34KtRangeNE)
        Me.GroupBox3.Controls.Add(Me.F36Hr34KtRangeNW)
        Me.GroupBox3.Controls.Add(Me.F36Hr34KtRangeSW)
        Me.GroupBox3.Controls.Add(Me.F36Hr34KtRangeSE)
        Me.GroupBox3.Controls.Add(Me.F36Hr34KtRangeNE)
        Me.GroupBox3.Controls.Add(Me.F24Hr34KtRangeNW)
        Me.GroupBox3.Controls.Add(Me.F24Hr34KtRangeSW)
        Me.GroupBox3.Controls.Add(Me.F24Hr34KtRangeSE)
        Me.GroupBox3.Controls.Add(Me.F24Hr34KtRangeNE)
        Me.GroupBox3.Controls.Add(Me.F12Hr34KtRangeNW)
        Me.GroupBox3.Controls.Add(Me.F12Hr34KtRangeSW)
        Me.GroupBox3.Controls.Add(Me.F12Hr34KtRangeSE)
        Me.GroupBox3.Controls.Add(Me.F12Hr34KtRangeNE)
        Me.GroupBox3.Controls.Add(Me.Init34KtRangeNW)
        Me.GroupBox3.Controls.Add(Me.Init34KtRangeSW)
        Me.GroupBox3.Controls.Add(Me.Init34KtRangeSE)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Init34KtRangeNE)
        Me.GroupBox3.Location = New System.Drawing.Point(270, 81)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(145, 292)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "34 Kt Wind Range (n.m.)"
        '
        'WestPacLabel
        '
        Me.WestPacLabel.AutoSize = True
        Me.WestPacLabel.Location = New System.Drawing.Point(11, 238)
        Me.WestPacLabel.Name = "WestPacLabel"
        Me.WestPacLabel.Size = New System.Drawing.Size(121, 39)
        Me.WestPacLabel.TabIndex = 25
        Me.WestPacLabel.Text = "NOTE - Latitudes are in " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "degrees South for the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "South Pacific"
        '
        'F72Hr34KtRangeNW
        '
        Me.F72Hr34KtRangeNW.Location = New System.Drawing.Point(108, 167)
        Me.F72Hr34KtRangeNW.Name = "F72Hr34KtRangeNW"
        Me.F72Hr34KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F72Hr34KtRangeNW.TabIndex = 24
        '
        'F72Hr34KtRangeSW
        '
        Me.F72Hr34KtRangeSW.Location = New System.Drawing.Point(74, 167)
        Me.F72Hr34KtRangeSW.Name = "F72Hr34KtRangeSW"
        Me.F72Hr34KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F72Hr34KtRangeSW.TabIndex = 23
        '
        'F72Hr34KtRangeSE
        '
        Me.F72Hr34KtRangeSE.Location = New System.Drawing.Point(40, 167)
        Me.F72Hr34KtRangeSE.Name = "F72Hr34KtRangeSE"
        Me.F72Hr34KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F72Hr34KtRangeSE.TabIndex = 22
        '
        'F72Hr34KtRangeNE
        '
        Me.F72Hr34KtRangeNE.Location = New System.Drawing.Point(6, 167)
        Me.F72Hr34KtRangeNE.Name = "F72Hr34KtRangeNE"
        Me.F72Hr34KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F72Hr34KtRangeNE.TabIndex = 21
        '
        'F48Hr34KtRangeNW
        '
        Me.F48Hr34KtRangeNW.Location = New System.Drawing.Point(108, 141)
        Me.F48Hr34KtRangeNW.Name = "F48Hr34KtRangeNW"
        Me.F48Hr34KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F48Hr34KtRangeNW.TabIndex = 20
        '
        'F48Hr34KtRangeSW
        '
        Me.F48Hr34KtRangeSW.Location = New System.Drawing.Point(74, 141)
        Me.F48Hr34KtRangeSW.Name = "F48Hr34KtRangeSW"
        Me.F48Hr34KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F48Hr34KtRangeSW.TabIndex = 19
        '
        'F48Hr34KtRangeSE
        '
        Me.F48Hr34KtRangeSE.Location = New System.Drawing.Point(40, 141)
        Me.F48Hr34KtRangeSE.Name = "F48Hr34KtRangeSE"
        Me.F48Hr34KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F48Hr34KtRangeSE.TabIndex = 18
        '
        'F48Hr34KtRangeNE
        '
        Me.F48Hr34KtRangeNE.Location = New System.Drawing.Point(6, 141)
        Me.F48Hr34KtRangeNE.Name = "F48Hr34KtRangeNE"
        Me.F48Hr34KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F48Hr34KtRangeNE.TabIndex = 17
        '
        'F36Hr34KtRangeNW
        '
        Me.F36Hr34KtRangeNW.Location = New System.Drawing.Point(108, 115)
        Me.F36Hr34KtRangeNW.Name = "F36Hr34KtRangeNW"
        Me.F36Hr34KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F36Hr34KtRangeNW.TabIndex = 16
        '
        'F36Hr34KtRangeSW
        '
        Me.F36Hr34KtRangeSW.Location = New System.Drawing.Point(74, 115)
        Me.F36Hr34KtRangeSW.Name = "F36Hr34KtRangeSW"
        Me.F36Hr34KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F36Hr34KtRangeSW.TabIndex = 15
        '
        'F36Hr34KtRangeSE
        '
        Me.F36Hr34KtRangeSE.Location = New System.Drawing.Point(40, 115)
        Me.F36Hr34KtRangeSE.Name = "F36Hr34KtRangeSE"
        Me.F36Hr34KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F36Hr34KtRangeSE.TabIndex = 14
        '
        'F36Hr34KtRangeNE
        '
        Me.F36Hr34KtRangeNE.Location = New System.Drawing.Point(6, 115)
        Me.F36Hr34KtRangeNE.Name = "F36Hr34KtRangeNE"
        Me.F36Hr34KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F36Hr34KtRangeNE.TabIndex = 13
        '
        'F24Hr34KtRangeNW
        '
        Me.F24Hr34KtRangeNW.Location = New System.Drawing.Point(108, 89)
        Me.F24Hr34KtRangeNW.Name = "F24Hr34KtRangeNW"
        Me.F24Hr34KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F24Hr34KtRangeNW.TabIndex = 12
        '
        'F24Hr34KtRangeSW
        '
        Me.F24Hr34KtRangeSW.Location = New System.Drawing.Point(74, 89)
        Me.F24Hr34KtRangeSW.Name = "F24Hr34KtRangeSW"
        Me.F24Hr34KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F24Hr34KtRangeSW.TabIndex = 11
        '
        'F24Hr34KtRangeSE
        '
        Me.F24Hr34KtRangeSE.Location = New System.Drawing.Point(40, 89)
        Me.F24Hr34KtRangeSE.Name = "F24Hr34KtRangeSE"
        Me.F24Hr34KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F24Hr34KtRangeSE.TabIndex = 10
        '
        'F24Hr34KtRangeNE
        '
        Me.F24Hr34KtRangeNE.Location = New System.Drawing.Point(6, 89)
        Me.F24Hr34KtRangeNE.Name = "F24Hr34KtRangeNE"
        Me.F24Hr34KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F24Hr34KtRangeNE.TabIndex = 9
        '
        'F12Hr34KtRangeNW
        '
        Me.F12Hr34KtRangeNW.Location = New System.Drawing.Point(108, 64)
        Me.F12Hr34KtRangeNW.Name = "F12Hr34KtRangeNW"
        Me.F12Hr34KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F12Hr34KtRangeNW.TabIndex = 8
        '
        'F12Hr34KtRangeSW
        '
        Me.F12Hr34KtRangeSW.Location = New System.Drawing.Point(74, 64)
        Me.F12Hr34KtRangeSW.Name = "F12Hr34KtRangeSW"
        Me.F12Hr34KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F12Hr34KtRangeSW.TabIndex = 7
        '
        'F12Hr34KtRangeSE
        '
        Me.F12Hr34KtRangeSE.Location = New System.Drawing.Point(40, 64)
        Me.F12Hr34KtRangeSE.Name = "F12Hr34KtRangeSE"
        Me.F12Hr34KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F12Hr34KtRangeSE.TabIndex = 6
        '
        'F12Hr34KtRangeNE
        '
        Me.F12Hr34KtRangeNE.Location = New System.Drawing.Point(6, 64)
        Me.F12Hr34KtRangeNE.Name = "F12Hr34KtRangeNE"
        Me.F12Hr34KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F12Hr34KtRangeNE.TabIndex = 5
        '
        'Init34KtRangeNW
        '
        Me.Init34KtRangeNW.Location = New System.Drawing.Point(108, 38)
        Me.Init34KtRangeNW.Name = "Init34KtRangeNW"
        Me.Init34KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.Init34KtRangeNW.TabIndex = 4
        '
        'Init34KtRangeSW
        '
        Me.Init34KtRangeSW.Location = New System.Drawing.Point(74, 38)
        Me.Init34KtRangeSW.Name = "Init34KtRangeSW"
        Me.Init34KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.Init34KtRangeSW.TabIndex = 3
        '
        'Init34KtRangeSE
        '
        Me.Init34KtRangeSE.Location = New System.Drawing.Point(40, 38)
        Me.Init34KtRangeSE.Name = "Init34KtRangeSE"
        Me.Init34KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.Init34KtRangeSE.TabIndex = 2
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 18)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(127, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "NE      SE       SW     NW"
        '
        'Init34KtRangeNE
        '
        Me.Init34KtRangeNE.Location = New System.Drawing.Point(6, 38)
        Me.Init34KtRangeNE.Name = "Init34KtRangeNE"
        Me.Init34KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.Init34KtRangeNE.TabIndex = 1
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.GroupBox4.Controls.Add(Me.F72Hr50KtRangeNW)
        Me.GroupBox4.Controls.Add(Me.F72Hr50KtRangeSW)
        Me.GroupBox4.Controls.Add(Me.F72Hr50KtRangeSE)
        Me.GroupBox4.Controls.Add(Me.F72Hr50KtRangeNE)
        Me.GroupBox4.Controls.Add(Me.F48Hr50KtRangeNW)
        Me.GroupBox4.Controls.Add(Me.F48Hr50KtRangeSW)
        Me.GroupBox4.Controls.Add(Me.F48Hr50KtRangeSE)
        Me.GroupBox4.Controls.Add(Me.F48Hr50KtRangeNE)
        Me.GroupBox4.Controls.Add(Me.F36Hr50KtRangeNW)
        Me.GroupBox4.Controls.Add(Me.F36Hr50KtRangeSW)
        Me.GroupBox4.Controls.Add(Me.F36Hr50KtRangeSE)
        Me.GroupBox4.Controls.Add(Me.F36Hr50KtRangeNE)
        Me.GroupBox4.Controls.Add(Me.F24Hr50KtRangeNW)
        Me.GroupBox4.Controls.Add(Me.F24Hr50KtRangeSW)
        Me.GroupBox4.Controls.Add(Me.F24Hr50KtRangeSE)
        Me.GroupBox4.Controls.Add(Me.F24Hr50KtRangeNE)
        Me.GroupBox4.Controls.Add(Me.F12Hr50KtRangeNW)
        Me.GroupBox4.Controls.Add(Me.F12Hr50KtRangeSW)
        Me.GroupBox4.Controls.Add(Me.F12Hr50KtRangeSE)
        Me.GroupBox4.Controls.Add(Me.F12Hr50KtRangeNE)
        Me.GroupBox4.Controls.Add(Me.Init50KtRangeNW)
        Me.GroupBox4.Controls.Add(Me.Init50KtRangeSW)
        Me.GroupBox4.Controls.Add(Me.Init50KtRangeSE)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Init50KtRangeNE)
        Me.GroupBox4.Location = New System.Drawing.Point(421, 82)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(145, 292)
        Me.GroupBox4.TabIndex = 5
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "50 Kt Wind Range (n.m.)"
        '
        'F72Hr50KtRangeNW
        '
        Me.F72Hr50KtRangeNW.Location = New System.Drawing.Point(108, 167)
        Me.F72Hr50KtRangeNW.Name = "F72Hr50KtRangeNW"
        Me.F72Hr50KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F72Hr50KtRangeNW.TabIndex = 24
        '
        'F72Hr50KtRangeSW
        '
        Me.F72Hr50KtRangeSW.Location = New System.Drawing.Point(74, 167)
        Me.F72Hr50KtRangeSW.Name = "F72Hr50KtRangeSW"
        Me.F72Hr50KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F72Hr50KtRangeSW.TabIndex = 23
        '
        'F72Hr50KtRangeSE
        '
        Me.F72Hr50KtRangeSE.Location = New System.Drawing.Point(40, 167)
        Me.F72Hr50KtRangeSE.Name = "F72Hr50KtRangeSE"
        Me.F72Hr50KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F72Hr50KtRangeSE.TabIndex = 22
        '
        'F72Hr50KtRangeNE
        '
        Me.F72Hr50KtRangeNE.Location = New System.Drawing.Point(6, 167)
        Me.F72Hr50KtRangeNE.Name = "F72Hr50KtRangeNE"
        Me.F72Hr50KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F72Hr50KtRangeNE.TabIndex = 21
        '
        'F48Hr50KtRangeNW
        '
        Me.F48Hr50KtRangeNW.Location = New System.Drawing.Point(108, 141)
        Me.F48Hr50KtRangeNW.Name = "F48Hr50KtRangeNW"
        Me.F48Hr50KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F48Hr50KtRangeNW.TabIndex = 20
        '
        'F48Hr50KtRangeSW
        '
        Me.F48Hr50KtRangeSW.Location = New System.Drawing.Point(74, 141)
        Me.F48Hr50KtRangeSW.Name = "F48Hr50KtRangeSW"
        Me.F48Hr50KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F48Hr50KtRangeSW.TabIndex = 19
        '
        'F48Hr50KtRangeSE
        '
        Me.F48Hr50KtRangeSE.Location = New System.Drawing.Point(40, 141)
        Me.F48Hr50KtRangeSE.Name = "F48Hr50KtRangeSE"
        Me.F48Hr50KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F48Hr50KtRangeSE.TabIndex = 18
        '
        'F48Hr50KtRangeNE
        '
        Me.F48Hr50KtRangeNE.Location = New System.Drawing.Point(6, 141)
        Me.F48Hr50KtRangeNE.Name = "F48Hr50KtRangeNE"
        Me.F48Hr50KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F48Hr50KtRangeNE.TabIndex = 17
        '
        'F36Hr50KtRangeNW
        '
        Me.F36Hr50KtRangeNW.Location = New System.Drawing.Point(108, 115)
        Me.F36Hr50KtRangeNW.Name = "F36Hr50KtRangeNW"
        Me.F36Hr50KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F36Hr50KtRangeNW.TabIndex = 16
        '
        'F36Hr50KtRangeSW
        '
        Me.F36Hr50KtRangeSW.Location = New System.Drawing.Point(74, 115)
        Me.F36Hr50KtRangeSW.Name = "F36Hr50KtRangeSW"
        Me.F36Hr50KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F36Hr50KtRangeSW.TabIndex = 15
        '
        'F36Hr50KtRangeSE
        '
        Me.F36Hr50KtRangeSE.Location = New System.Drawing.Point(40, 115)
        Me.F36Hr50KtRangeSE.Name = "F36Hr50KtRangeSE"
        Me.F36Hr50KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F36Hr50KtRangeSE.TabIndex = 14
        '
        'F36Hr50KtRangeNE
        '
        Me.F36Hr50KtRangeNE.Location = New System.Drawing.Point(6, 115)
        Me.F36Hr50KtRangeNE.Name = "F36Hr50KtRangeNE"
        Me.F36Hr50KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F36Hr50KtRangeNE.TabIndex = 13
        '
        'F24Hr50KtRangeNW
        '
        Me.F24Hr50KtRangeNW.Location = New System.Drawing.Point(108, 89)
        Me.F24Hr50KtRangeNW.Name = "F24Hr50KtRangeNW"
        Me.F24Hr50KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F24Hr50KtRangeNW.TabIndex = 12
        '
        'F24Hr50KtRangeSW
        '
        Me.F24Hr50KtRangeSW.Location = New System.Drawing.Point(74, 89)
        Me.F24Hr50KtRangeSW.Name = "F24Hr50KtRangeSW"
        Me.F24Hr50KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F24Hr50KtRangeSW.TabIndex = 11
        '
        'F24Hr50KtRangeSE
        '
        Me.F24Hr50KtRangeSE.Location = New System.Drawing.Point(40, 89)
        Me.F24Hr50KtRangeSE.Name = "F24Hr50KtRangeSE"
        Me.F24Hr50KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F24Hr50KtRangeSE.TabIndex = 10
        '
        'F24Hr50KtRangeNE
        '
        Me.F24Hr50KtRangeNE.Location = New System.Drawing.Point(6, 89)
        Me.F24Hr50KtRangeNE.Name = "F24Hr50KtRangeNE"
        Me.F24Hr50KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F24Hr50KtRangeNE.TabIndex = 9
        '
        'F12Hr50KtRangeNW
        '
        Me.F12Hr50KtRangeNW.Location = New System.Drawing.Point(108, 64)
        Me.F12Hr50KtRangeNW.Name = "F12Hr50KtRangeNW"
        Me.F12Hr50KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F12Hr50KtRangeNW.TabIndex = 8
        '
        'F12Hr50KtRangeSW
        '
        Me.F12Hr50KtRangeSW.Location = New System.Drawing.Point(74, 64)
        Me.F12Hr50KtRangeSW.Name = "F12Hr50KtRangeSW"
        Me.F12Hr50KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F12Hr50KtRangeSW.TabIndex = 7
        '
        'F12Hr50KtRangeSE
        '
        Me.F12Hr50KtRangeSE.Location = New System.Drawing.Point(40, 64)
        Me.F12Hr50KtRangeSE.Name = "F12Hr50KtRangeSE"
        Me.F12Hr50KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F12Hr50KtRangeSE.TabIndex = 6
        '
        'F12Hr50KtRangeNE
        '
        Me.F12Hr50KtRangeNE.Location = New System.Drawing.Point(6, 64)
        Me.F12Hr50KtRangeNE.Name = "F12Hr50KtRangeNE"
        Me.F12Hr50KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F12Hr50KtRangeNE.TabIndex = 5
        '
        'Init50KtRangeNW
        '
        Me.Init50KtRangeNW.Location = New System.Drawing.Point(108, 38)
        Me.Init50KtRangeNW.Name = "Init50KtRangeNW"
        Me.Init50KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.Init50KtRangeNW.TabIndex = 4
        '
        'Init50KtRangeSW
        '
        Me.Init50KtRangeSW.Location = New System.Drawing.Point(74, 38)
        Me.Init50KtRangeSW.Name = "Init50KtRangeSW"
        Me.Init50KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.Init50KtRangeSW.TabIndex = 3
        '
        'Init50KtRangeSE
        '
        Me.Init50KtRangeSE.Location = New System.Drawing.Point(40, 38)
        Me.Init50KtRangeSE.Name = "Init50KtRangeSE"
        Me.Init50KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.Init50KtRangeSE.TabIndex = 2
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 18)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(127, 13)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "NE      SE       SW     NW"
        '
        'Init50KtRangeNE
        '
        Me.Init50KtRangeNE.Location = New System.Drawing.Point(6, 38)
        Me.Init50KtRangeNE.Name = "Init50KtRangeNE"
        Me.Init50KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.Init50KtRangeNE.TabIndex = 1
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox5.Controls.Add(Me.F72Hr64KtRangeNW)
        Me.GroupBox5.Controls.Add(Me.F72Hr64KtRangeSW)
        Me.GroupBox5.Controls.Add(Me.F72Hr64KtRangeSE)
        Me.GroupBox5.Controls.Add(Me.F72Hr64KtRangeNE)
        Me.GroupBox5.Controls.Add(Me.F48Hr64KtRangeNW)
        Me.GroupBox5.Controls.Add(Me.F48Hr64KtRangeSW)
        Me.GroupBox5.Controls.Add(Me.F48Hr64KtRangeSE)
        Me.GroupBox5.Controls.Add(Me.F48Hr64KtRangeNE)
        Me.GroupBox5.Controls.Add(Me.F36Hr64KtRangeNW)
        Me.GroupBox5.Controls.Add(Me.F36Hr64KtRangeSW)
        Me.GroupBox5.Controls.Add(Me.F36Hr64KtRangeSE)
        Me.GroupBox5.Controls.Add(Me.F36Hr64KtRangeNE)
        Me.GroupBox5.Controls.Add(Me.F24Hr64KtRangeNW)
        Me.GroupBox5.Controls.Add(Me.F24Hr64KtRangeSW)
        Me.GroupBox5.Controls.Add(Me.F24Hr64KtRangeSE)
        Me.GroupBox5.Controls.Add(Me.F24Hr64KtRangeNE)
        Me.GroupBox5.Controls.Add(Me.F12Hr64KtRangeNW)
        Me.GroupBox5.Controls.Add(Me.F12Hr64KtRangeSW)
        Me.GroupBox5.Controls.Add(Me.F12Hr64KtRangeSE)
        Me.GroupBox5.Controls.Add(Me.F12Hr64KtRangeNE)
        Me.GroupBox5.Controls.Add(Me.Init64KtRangeNW)
        Me.GroupBox5.Controls.Add(Me.Init64KtRangeSW)
        Me.GroupBox5.Controls.Add(Me.Init64KtRangeSE)
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Controls.Add(Me.Init64KtRangeNE)
        Me.GroupBox5.Location = New System.Drawing.Point(572, 82)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(145, 292)
        Me.GroupBox5.TabIndex = 6
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "64 Kt Wind Range (n.m.)"
        '
        'F72Hr64KtRangeNW
        '
        Me.F72Hr64KtRangeNW.Location = New System.Drawing.Point(108, 167)
        Me.F72Hr64KtRangeNW.Name = "F72Hr64KtRangeNW"
        Me.F72Hr64KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F72Hr64KtRangeNW.TabIndex = 24
        '
        'F72Hr64KtRangeSW
        '
        Me.F72Hr64KtRangeSW.Location = New System.Drawing.Point(74, 167)
        Me.F72Hr64KtRangeSW.Name = "F72Hr64KtRangeSW"
        Me.F72Hr64KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F72Hr64KtRangeSW.TabIndex = 23
        '
        'F72Hr64KtRangeSE
        '
        Me.F72Hr64KtRangeSE.Location = New System.Drawing.Point(40, 167)
        Me.F72Hr64KtRangeSE.Name = "F72Hr64KtRangeSE"
        Me.F72Hr64KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F72Hr64KtRangeSE.TabIndex = 22
        '
        'F72Hr64KtRangeNE
        '
        Me.F72Hr64KtRangeNE.Location = New System.Drawing.Point(6, 167)
        Me.F72Hr64KtRangeNE.Name = "F72Hr64KtRangeNE"
        Me.F72Hr64KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F72Hr64KtRangeNE.TabIndex = 21
        '
        'F48Hr64KtRangeNW
        '
        Me.F48Hr64KtRangeNW.Location = New System.Drawing.Point(108, 141)
        Me.F48Hr64KtRangeNW.Name = "F48Hr64KtRangeNW"
        Me.F48Hr64KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F48Hr64KtRangeNW.TabIndex = 20
        '
        'F48Hr64KtRangeSW
        '
        Me.F48Hr64KtRangeSW.Location = New System.Drawing.Point(74, 141)
        Me.F48Hr64KtRangeSW.Name = "F48Hr64KtRangeSW"
        Me.F48Hr64KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F48Hr64KtRangeSW.TabIndex = 19
        '
        'F48Hr64KtRangeSE
        '
        Me.F48Hr64KtRangeSE.Location = New System.Drawing.Point(40, 141)
        Me.F48Hr64KtRangeSE.Name = "F48Hr64KtRangeSE"
        Me.F48Hr64KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F48Hr64KtRangeSE.TabIndex = 18
        '
        'F48Hr64KtRangeNE
        '
        Me.F48Hr64KtRangeNE.Location = New System.Drawing.Point(6, 141)
        Me.F48Hr64KtRangeNE.Name = "F48Hr64KtRangeNE"
        Me.F48Hr64KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F48Hr64KtRangeNE.TabIndex = 17
        '
        'F36Hr64KtRangeNW
        '
        Me.F36Hr64KtRangeNW.Location = New System.Drawing.Point(108, 115)
        Me.F36Hr64KtRangeNW.Name = "F36Hr64KtRangeNW"
        Me.F36Hr64KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F36Hr64KtRangeNW.TabIndex = 16
        '
        'F36Hr64KtRangeSW
        '
        Me.F36Hr64KtRangeSW.Location = New System.Drawing.Point(74, 115)
        Me.F36Hr64KtRangeSW.Name = "F36Hr64KtRangeSW"
        Me.F36Hr64KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F36Hr64KtRangeSW.TabIndex = 15
        '
        'F36Hr64KtRangeSE
        '
        Me.F36Hr64KtRangeSE.Location = New System.Drawing.Point(40, 115)
        Me.F36Hr64KtRangeSE.Name = "F36Hr64KtRangeSE"
        Me.F36Hr64KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F36Hr64KtRangeSE.TabIndex = 14
        '
        'F36Hr64KtRangeNE
        '
        Me.F36Hr64KtRangeNE.Location = New System.Drawing.Point(6, 115)
        Me.F36Hr64KtRangeNE.Name = "F36Hr64KtRangeNE"
        Me.F36Hr64KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F36Hr64KtRangeNE.TabIndex = 13
        '
        'F24Hr64KtRangeNW
        '
        Me.F24Hr64KtRangeNW.Location = New System.Drawing.Point(108, 89)
        Me.F24Hr64KtRangeNW.Name = "F24Hr64KtRangeNW"
        Me.F24Hr64KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F24Hr64KtRangeNW.TabIndex = 12
        '
        'F24Hr64KtRangeSW
        '
        Me.F24Hr64KtRangeSW.Location = New System.Drawing.Point(74, 89)
        Me.F24Hr64KtRangeSW.Name = "F24Hr64KtRangeSW"
        Me.F24Hr64KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F24Hr64KtRangeSW.TabIndex = 11
        '
        'F24Hr64KtRangeSE
        '
        Me.F24Hr64KtRangeSE.Location = New System.Drawing.Point(40, 89)
        Me.F24Hr64KtRangeSE.Name = "F24Hr64KtRangeSE"
        Me.F24Hr64KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F24Hr64KtRangeSE.TabIndex = 10
        '
        'F24Hr64KtRangeNE
        '
        Me.F24Hr64KtRangeNE.Location = New System.Drawing.Point(6, 89)
        Me.F24Hr64KtRangeNE.Name = "F24Hr64KtRangeNE"
        Me.F24Hr64KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F24Hr64KtRangeNE.TabIndex = 9
        '
        'F12Hr64KtRangeNW
        '
        Me.F12Hr64KtRangeNW.Location = New System.Drawing.Point(108, 64)
        Me.F12Hr64KtRangeNW.Name = "F12Hr64KtRangeNW"
        Me.F12Hr64KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.F12Hr64KtRangeNW.TabIndex = 8
        '
        'F12Hr64KtRangeSW
        '
        Me.F12Hr64KtRangeSW.Location = New System.Drawing.Point(74, 64)
        Me.F12Hr64KtRangeSW.Name = "F12Hr64KtRangeSW"
        Me.F12Hr64KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.F12Hr64KtRangeSW.TabIndex = 7
        '
        'F12Hr64KtRangeSE
        '
        Me.F12Hr64KtRangeSE.Location = New System.Drawing.Point(40, 64)
        Me.F12Hr64KtRangeSE.Name = "F12Hr64KtRangeSE"
        Me.F12Hr64KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.F12Hr64KtRangeSE.TabIndex = 6
        '
        'F12Hr64KtRangeNE
        '
        Me.F12Hr64KtRangeNE.Location = New System.Drawing.Point(6, 64)
        Me.F12Hr64KtRangeNE.Name = "F12Hr64KtRangeNE"
        Me.F12Hr64KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.F12Hr64KtRangeNE.TabIndex = 5
        '
        'Init64KtRangeNW
        '
        Me.Init64KtRangeNW.Location = New System.Drawing.Point(108, 38)
        Me.Init64KtRangeNW.Name = "Init64KtRangeNW"
        Me.Init64KtRangeNW.Size = New System.Drawing.Size(28, 20)
        Me.Init64KtRangeNW.TabIndex = 4
        '
        'Init64KtRangeSW
        '
        Me.Init64KtRangeSW.Location = New System.Drawing.Point(74, 38)
        Me.Init64KtRangeSW.Name = "Init64KtRangeSW"
        Me.Init64KtRangeSW.Size = New System.Drawing.Size(28, 20)
        Me.Init64KtRangeSW.TabIndex = 3
        '
        'Init64KtRangeSE
        '
        Me.Init64KtRangeSE.Location = New System.Drawing.Point(40, 38)
        Me.Init64KtRangeSE.Name = "Init64KtRangeSE"
        Me.Init64KtRangeSE.Size = New System.Drawing.Size(28, 20)
        Me.Init64KtRangeSE.TabIndex = 2
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(7, 18)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(127, 13)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "NE      SE       SW     NW"
        '
        'Init64KtRangeNE
        '
        Me.Init64KtRangeNE.Location = New System.Drawing.Point(6, 38)
        Me.Init64KtRangeNE.Name = "Init64KtRangeNE"
        Me.Init64KtRangeNE.Size = New System.Drawing.Size(28, 20)
        Me.Init64KtRangeNE.TabIndex = 1
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.DeleteAdvyButton)
        Me.GroupBox6.Controls.Add(Me.NewStormButton)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 380)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(180, 72)
        Me.GroupBox6.TabIndex = 7
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Storm File Options :"
        '
        'DeleteAdvyButton
        '
        Me.DeleteAdvyButton.Location = New System.Drawing.Point(32, 43)
        Me.DeleteAdvyButton.Name = "DeleteAdvyButton"
        Me.DeleteAdvyButton.Size = New System.Drawing.Size(112, 21)
        Me.DeleteAdvyButton.TabIndex = 1
        Me.DeleteAdvyButton.Text = "Delete Advisory"
        Me.DeleteAdvyButton.UseVisualStyleBackColor = True
        '
        'NewStormButton
        '
        Me.NewStormButton.Location = New System.Drawing.Point(32, 17)
        Me.NewStormButton.Name = "NewStormButton"
        Me.NewStormButton.Size = New System.Drawing.Size(112, 21)
        Me.NewStormButton.TabIndex = 0
        Me.NewStormButton.Text = "Create &New Storm"
        Me.NewStormButton.UseVisualStyleBackColor = True
        Me.NewStormButton.Visible = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.FillOutBoxesButton)
        Me.GroupBox7.Controls.Add(Me.RestoreBoxesButton)
        Me.GroupBox7.Controls.Add(Me.ClearBoxesButton)
        Me.GroupBox7.Location = New System.Drawing.Point(194, 380)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(220, 72)
        Me.GroupBox7.TabIndex = 8
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Input Boxes - Edit Options"
        '
        'FillOutBoxesButton
        '
        Me.FillOutBoxesButton.Location = New System.Drawing.Point(8, 43)
        Me.FillOutBoxesButton.Name = "FillOutBoxesButton"
        Me.FillOutBoxesButton.Size = New System.Drawing.Size(199, 21)
        Me.FillOutBoxesButton.TabIndex = 2
        Me.FillOutBoxesButton.Text = "Fill Remaining Blank Boxes with Last"
        Me.FillOutBoxesButton.UseVisualStyleBackColor = True
        '
        'RestoreBoxesButton
        '
        Me.RestoreBoxesButton.Location = New System.Drawing.Point(112, 17)
        Me.RestoreBoxesButton.Name = "RestoreBoxesButton"
        Me.RestoreBoxesButton.Size = New System.Drawing.Size(96, 21)
        Me.RestoreBoxesButton.TabIndex = 1
        Me.RestoreBoxesButton.Text = "&Restore Boxes"
        Me.RestoreBoxesButton.UseVisualStyleBackColor = True
        '
        'ClearBoxesButton
        '
        Me.ClearBoxesButton.Location = New System.Drawing.Point(8, 17)
        Me.ClearBoxesButton.Name = "ClearBoxesButton"
        Me.ClearBoxesButton.Size = New System.Drawing.Size(96, 21)
        Me.ClearBoxesButton.TabIndex = 0
        Me.ClearBoxesButton.Text = "Clear &Boxes"
        Me.ClearBoxesButton.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.WarningsButton)
        Me.GroupBox8.Location = New System.Drawing.Point(423, 380)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(142, 71)
        Me.GroupBox8.TabIndex = 9
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Other Items"
        '
        'WarningsButton
        '
        Me.WarningsButton.Location = New System.Drawing.Point(9, 24)
        Me.WarningsButton.Name = "WarningsButton"
        Me.WarningsButton.Size = New System.Drawing.Size(124, 29)
        Me.WarningsButton.TabIndex = 0
        Me.WarningsButton.Text = "Enter / Edit &Warnings"
        Me.WarningsButton.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelBtn.Location = New System.Drawing.Point(572, 398)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(64, 40)
        Me.CancelBtn.TabIndex = 10
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'SaveButton
        '
        Me.SaveButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaveButton.Location = New System.Drawing.Point(646, 397)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(71, 41)
        Me.SaveButton.TabIndex = 11
        Me.SaveButton.Text = "Save"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'SpecialOptionsButton
        '
        Me.SpecialOptionsButton.Location = New System.Drawing.Point(790, 241)
        Me.SpecialOptionsButton.Name = "SpecialOptionsButton"
        Me.SpecialOptionsButton.Size = New System.Drawing.Size(19, 21)
        Me.SpecialOptionsButton.TabIndex = 12
        Me.SpecialOptionsButton.Text = "&O"
        Me.SpecialOptionsButton.UseVisualStyleBackColor = True
        '
        'CleanUpButton
        '
        Me.CleanUpButton.Location = New System.Drawing.Point(792, 268)
        Me.CleanUpButton.Name = "CleanUpButton"
        Me.CleanUpButton.Size = New System.Drawing.Size(17, 19)
        Me.CleanUpButton.TabIndex = 13
        Me.CleanUpButton.Text = "&U"
        Me.CleanUpButton.UseVisualStyleBackColor = True
        '
        'MoveTrackButton
        '
        Me.MoveTrackButton.Location = New System.Drawing.Point(794, 293)
        Me.MoveTrackButton.Name = "MoveTrackButton"
        Me.MoveTrackButton.Size = New System.Drawing.Size(15, 18)
        Me.MoveTrackButton.TabIndex = 14
        Me.MoveTrackButton.Text = "&M"
        Me.MoveTrackButton.UseVisualStyleBackColor = True
        '
        'AdvyTextButton
        '
        Me.AdvyTextButton.Location = New System.Drawing.Point(794, 317)
        Me.AdvyTextButton.Name = "AdvyTextButton"
        Me.AdvyTextButton.Size = New System.Drawing.Size(16, 17)
        Me.AdvyTextButton.TabIndex = 15
        Me.AdvyTextButton.Text = "&A"
        Me.AdvyTextButton.UseVisualStyleBackColor = True
        '
        'WindProbsButton
        '
        Me.WindProbsButton.Location = New System.Drawing.Point(761, 378)
        Me.WindProbsButton.Name = "WindProbsButton"
        Me.WindProbsButton.Size = New System.Drawing.Size(44, 20)
        Me.WindProbsButton.TabIndex = 16
        Me.WindProbsButton.Text = "&P"
        Me.WindProbsButton.UseVisualStyleBackColor = True
        '
        'ManualEntryForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(720, 456)
        Me.Controls.Add(Me.WindProbsButton)
        Me.Controls.Add(Me.AdvyTextButton)
        Me.Controls.Add(Me.MoveTrackButton)
        Me.Controls.Add(Me.CleanUpButton)
        Me.Controls.Add(Me.SpecialOptionsButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(736, 494)
        Me.Name = "ManualEntryForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "HURREVAC Manual Data Entry / Edit                          Use Official Hurricane " & _
            "Center Forecast Data"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
