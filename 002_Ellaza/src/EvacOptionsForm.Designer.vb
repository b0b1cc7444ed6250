<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EvacOptionsForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EvacOptionsForm))
        Me.EvacOptionsGrid = New System.Windows.Forms.DataGridView
        Me.ApplyToAllBtn = New System.Windows.Forms.Button
        Me.ApplyToSelectedBtn = New System.Windows.Forms.Button
        Me.EvacOptionsOKBtn = New System.Windows.Forms.Button
        Me.EvacOptionsCancelBtn = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.SSCat5Option = New System.Windows.Forms.RadioButton
        Me.SSCat4Option = New System.Windows.Forms.RadioButton
        Me.SSCat3Option = New System.Windows.Forms.RadioButton
        Me.SSCat2Option = New System.Windows.Forms.RadioButton
        Me.SSCat1Option = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TouristOption3 = New System.Windows.Forms.RadioButton
        Me.TouristOption2 = New System.Windows.Forms.RadioButton
        Me.TouristOption1 = New System.Windows.Forms.RadioButton
        Me.TouristOption0 = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ResponseOption3 = New System.Windows.Forms.RadioButton
        Me.ResponseOption2 = New System.Windows.Forms.RadioButton
        Me.ResponseOption1 = New System.Windows.Forms.RadioButton
        Me.ResponseOption0 = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.BufferCombo = New System.Windows.Forms.ComboBox
        Me.BufferYesOption = New System.Windows.Forms.RadioButton
        Me.BufferNoOption = New System.Windows.Forms.RadioButton
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.AlertLocationLabel = New System.Windows.Forms.Label
        Me.SetAlertButton = New System.Windows.Forms.Button
        Me.AlertOnOffCheck = New System.Windows.Forms.CheckBox
        CType(Me.EvacOptionsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'EvacOptionsGrid
        '
        Me.EvacOptionsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.EvacOptionsGrid.Location = New System.Drawing.Point(12, 12)
        Me.EvacOptionsGrid.Name = "EvacOptionsGrid"
        Me.EvacOptionsGrid.Size = New System.Drawing.Size(482, 128)
        Me.EvacOptionsGrid.TabIndex = 0
        '
        'ApplyToAllBtn
        '
        Me.ApplyToAllBtn.Location = New System.Drawing.Point(510, 15)
        Me.ApplyToAllBtn.Name = "ApplyToAllBtn"
        Me.ApplyToAllBtn.Size = New System.Drawing.Size(122, 28)
        Me.ApplyToAllBtn.TabIndex = 1
        Me.ApplyToAllBtn.Text = "&Apply To ALL"
        Me.ApplyToAllBtn.UseVisualStyleBackColor = True
        '
        'ApplyToSelectedBtn
        '
        Me.ApplyToSelectedBtn.Location = New System.Drawing.Point(510, 49)
        Me.ApplyToSelectedBtn.Name = "ApplyToSelectedBtn"
        Me.ApplyToSelectedBtn.Size = New System.Drawing.Size(122, 28)
        Me.ApplyToSelectedBtn.TabIndex = 2
        Me.ApplyToSelectedBtn.Text = "Apply To &Selected"
        Me.ApplyToSelectedBtn.UseVisualStyleBackColor = True
        '
        'EvacOptionsOKBtn
        '
        Me.EvacOptionsOKBtn.Location = New System.Drawing.Point(579, 113)
        Me.EvacOptionsOKBtn.Name = "EvacOptionsOKBtn"
        Me.EvacOptionsOKBtn.Size = New System.Drawing.Size(53, 34)
        Me.EvacOptionsOKBtn.TabIndex = 3
        Me.EvacOptionsOKBtn.Text = "&OK"
        Me.EvacOptionsOKBtn.UseVisualStyleBackColor = True
        '
        'EvacOptionsCancelBtn
        '
        Me.EvacOptionsCancelBtn.Location = New System.Drawing.Point(510, 113)
        Me.EvacOptionsCancelBtn.Name = "EvacOptionsCancelBtn"
        Me.EvacOptionsCancelBtn.Size = New System.Drawing.Size(58, 34)
        Me.EvacOptionsCancelBtn.TabIndex = 4
        Me.EvacOptionsCancelBtn.Text = "&Cancel"
        Me.EvacOptionsCancelBtn.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SSCat5Option)
        Me.GroupBox1.Controls.Add(Me.SSCat4Option)
        Me.GroupBox1.Controls.Add(Me.SSCat3Option)
        Me.GroupBox1.Controls.Add(Me.SSCat2Option)
        Me.GroupBox1.Controls.Add(Me.SSCat1Option)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 145)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(481, 42)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Saffir-Simpson Category  ( defaults to max NHC forecast for this advisory)"
        '
        'SSCat5Option
        '
        Me.SSCat5Option.AutoSize = True
        Me.SSCat5Option.Location = New System.Drawing.Point(384, 19)
        Me.SSCat5Option.Name = "SSCat5Option"
        Me.SSCat5Option.Size = New System.Drawing.Size(75, 17)
        Me.SSCat5Option.TabIndex = 4
        Me.SSCat5Option.TabStop = True
        Me.SSCat5Option.Text = "SS Cat 5"
        Me.SSCat5Option.UseVisualStyleBackColor = True
        '
        'SSCat4Option
        '
        Me.SSCat4Option.AutoSize = True
        Me.SSCat4Option.Location = New System.Drawing.Point(296, 19)
        Me.SSCat4Option.Name = "SSCat4Option"
        Me.SSCat4Option.Size = New System.Drawing.Size(75, 17)
        Me.SSCat4Option.TabIndex = 3
        Me.SSCat4Option.TabStop = True
        Me.SSCat4Option.Text = "SS Cat 4"
        Me.SSCat4Option.UseVisualStyleBackColor = True
        '
        'SSCat3Option
        '
        Me.SSCat3Option.AutoSize = True
        Me.SSCat3Option.Location = New System.Drawing.Point(206, 19)
        Me.SSCat3Option.Name = "SSCat3Option"
        Me.SSCat3Option.Size = New System.Drawing.Size(75, 17)
        Me.SSCat3Option.TabIndex = 2
        Me.SSCat3Option.TabStop = True
        Me.SSCat3Option.Text = "SS Cat 3"
        Me.SSCat3Option.UseVisualStyleBackColor = True
        '
        'SSCat2Option
        '
        Me.SSCat2Option.AutoSize = True
        Me.SSCat2Option.Location = New System.Drawing.Point(115, 19)
        Me.SSCat2Option.Name = "SSCat2Option"
        Me.SSCat2Option.Size = New System.Drawing.Size(75, 17)
        Me.SSCat2Option.TabIndex = 1
        Me.SSCat2Option.TabStop = True
        Me.SSCat2Option.Text = "SS Cat 2"
        Me.SSCat2Option.UseVisualStyleBackColor = True
        '
        'SSCat1Option
        '
        Me.SSCat1Option.AutoSize = True
        Me.SSCat1Option.Location = New System.Drawing.Point(24, 19)
        Me.SSCat1Option.Name = "SSCat1Option"
        Me.SSCat1Option.Size = New System.Drawing.Size(75, 17)
        Me.SSCat1Option.TabIndex = 0
        Me.SSCat1Option.TabStop = True
        Me.SSCat1Option.Text = "SS Cat 1"
        Me.SSCat1Option.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TouristOption3)
        Me.GroupBox2.Controls.Add(Me.TouristOption2)
        Me.GroupBox2.Controls.Add(Me.TouristOption1)
        Me.GroupBox2.Controls.Add(Me.TouristOption0)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 193)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(480, 45)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Tourist Occupancy"
        '
        'TouristOption3
        '
        Me.TouristOption3.AutoSize = True
        Me.TouristOption3.Location = New System.Drawing.Point(347, 19)
        Me.TouristOption3.Name = "TouristOption3"
        Me.TouristOption3.Size = New System.Drawing.Size(109, 17)
        Me.TouristOption3.TabIndex = 3
        Me.TouristOption3.TabStop = True
        Me.TouristOption3.Text = "Worst/Extreme"
        Me.TouristOption3.UseVisualStyleBackColor = True
        '
        'TouristOption2
        '
        Me.TouristOption2.AutoSize = True
        Me.TouristOption2.Location = New System.Drawing.Point(253, 19)
        Me.TouristOption2.Name = "TouristOption2"
        Me.TouristOption2.Size = New System.Drawing.Size(51, 17)
        Me.TouristOption2.TabIndex = 2
        Me.TouristOption2.TabStop = True
        Me.TouristOption2.Text = "High"
        Me.TouristOption2.UseVisualStyleBackColor = True
        '
        'TouristOption1
        '
        Me.TouristOption1.AutoSize = True
        Me.TouristOption1.Location = New System.Drawing.Point(141, 19)
        Me.TouristOption1.Name = "TouristOption1"
        Me.TouristOption1.Size = New System.Drawing.Size(68, 17)
        Me.TouristOption1.TabIndex = 1
        Me.TouristOption1.TabStop = True
        Me.TouristOption1.Text = "Medium"
        Me.TouristOption1.UseVisualStyleBackColor = True
        '
        'TouristOption0
        '
        Me.TouristOption0.AutoSize = True
        Me.TouristOption0.Location = New System.Drawing.Point(35, 19)
        Me.TouristOption0.Name = "TouristOption0"
        Me.TouristOption0.Size = New System.Drawing.Size(48, 17)
        Me.TouristOption0.TabIndex = 0
        Me.TouristOption0.TabStop = True
        Me.TouristOption0.Text = "Low"
        Me.TouristOption0.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ResponseOption3)
        Me.GroupBox3.Controls.Add(Me.ResponseOption2)
        Me.GroupBox3.Controls.Add(Me.ResponseOption1)
        Me.GroupBox3.Controls.Add(Me.ResponseOption0)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(12, 244)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(479, 42)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Response"
        '
        'ResponseOption3
        '
        Me.ResponseOption3.AutoSize = True
        Me.ResponseOption3.Location = New System.Drawing.Point(347, 16)
        Me.ResponseOption3.Name = "ResponseOption3"
        Me.ResponseOption3.Size = New System.Drawing.Size(52, 17)
        Me.ResponseOption3.TabIndex = 3
        Me.ResponseOption3.TabStop = True
        Me.ResponseOption3.Text = "Slow"
        Me.ResponseOption3.UseVisualStyleBackColor = True
        '
        'ResponseOption2
        '
        Me.ResponseOption2.AutoSize = True
        Me.ResponseOption2.Location = New System.Drawing.Point(253, 16)
        Me.ResponseOption2.Name = "ResponseOption2"
        Me.ResponseOption2.Size = New System.Drawing.Size(68, 17)
        Me.ResponseOption2.TabIndex = 2
        Me.ResponseOption2.TabStop = True
        Me.ResponseOption2.Text = "Medium"
        Me.ResponseOption2.UseVisualStyleBackColor = True
        '
        'ResponseOption1
        '
        Me.ResponseOption1.AutoSize = True
        Me.ResponseOption1.Location = New System.Drawing.Point(141, 16)
        Me.ResponseOption1.Name = "ResponseOption1"
        Me.ResponseOption1.Size = New System.Drawing.Size(58, 17)
        Me.ResponseOption1.TabIndex = 1
        Me.ResponseOption1.TabStop = True
        Me.ResponseOption1.Text = "Rapid"
        Me.ResponseOption1.UseVisualStyleBackColor = True
        '
        'ResponseOption0
        '
        Me.ResponseOption0.AutoSize = True
        Me.ResponseOption0.Location = New System.Drawing.Point(35, 16)
        Me.ResponseOption0.Name = "ResponseOption0"
        Me.ResponseOption0.Size = New System.Drawing.Size(82, 17)
        Me.ResponseOption0.TabIndex = 0
        Me.ResponseOption0.TabStop = True
        Me.ResponseOption0.Text = "Immediate"
        Me.ResponseOption0.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(504, 158)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(130, 52)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Note: Forcing SS Cat to " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "other values will be only " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "temporary and will revert " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "w" & _
            "hen advisory is changed"
        '
        'BufferCombo
        '
        Me.BufferCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BufferCombo.FormattingEnabled = True
        Me.BufferCombo.Location = New System.Drawing.Point(27, 15)
        Me.BufferCombo.Name = "BufferCombo"
        Me.BufferCombo.Size = New System.Drawing.Size(51, 21)
        Me.BufferCombo.TabIndex = 9
        '
        'BufferYesOption
        '
        Me.BufferYesOption.AutoSize = True
        Me.BufferYesOption.Location = New System.Drawing.Point(165, 16)
        Me.BufferYesOption.Name = "BufferYesOption"
        Me.BufferYesOption.Size = New System.Drawing.Size(44, 17)
        Me.BufferYesOption.TabIndex = 11
        Me.BufferYesOption.TabStop = True
        Me.BufferYesOption.Text = "Use"
        Me.BufferYesOption.UseVisualStyleBackColor = True
        '
        'BufferNoOption
        '
        Me.BufferNoOption.AutoSize = True
        Me.BufferNoOption.Location = New System.Drawing.Point(223, 16)
        Me.BufferNoOption.Name = "BufferNoOption"
        Me.BufferNoOption.Size = New System.Drawing.Size(81, 17)
        Me.BufferNoOption.TabIndex = 12
        Me.BufferNoOption.TabStop = True
        Me.BufferNoOption.Text = "Do Not Use"
        Me.BufferNoOption.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(515, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(114, 26)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Use Setup | Plugins to" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "add or remove Options"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.BufferCombo)
        Me.GroupBox4.Controls.Add(Me.BufferYesOption)
        Me.GroupBox4.Controls.Add(Me.BufferNoOption)
        Me.GroupBox4.ForeColor = System.Drawing.Color.Black
        Me.GroupBox4.Location = New System.Drawing.Point(12, 292)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(482, 44)
        Me.GroupBox4.TabIndex = 14
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Optional Safety Buffer (SB) in hours"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(84, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Hours"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.AlertLocationLabel)
        Me.GroupBox5.Controls.Add(Me.SetAlertButton)
        Me.GroupBox5.Controls.Add(Me.AlertOnOffCheck)
        Me.GroupBox5.ForeColor = System.Drawing.Color.Black
        Me.GroupBox5.Location = New System.Drawing.Point(12, 342)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(482, 44)
        Me.GroupBox5.TabIndex = 15
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Decision Time ALERT  - "
        '
        'AlertLocationLabel
        '
        Me.AlertLocationLabel.AutoSize = True
        Me.AlertLocationLabel.Location = New System.Drawing.Point(224, 21)
        Me.AlertLocationLabel.Name = "AlertLocationLabel"
        Me.AlertLocationLabel.Size = New System.Drawing.Size(57, 13)
        Me.AlertLocationLabel.TabIndex = 2
        Me.AlertLocationLabel.Text = "Location..."
        '
        'SetAlertButton
        '
        Me.SetAlertButton.Location = New System.Drawing.Point(90, 16)
        Me.SetAlertButton.Name = "SetAlertButton"
        Me.SetAlertButton.Size = New System.Drawing.Size(119, 22)
        Me.SetAlertButton.TabIndex = 1
        Me.SetAlertButton.Text = "Set Location / Type..."
        Me.SetAlertButton.UseVisualStyleBackColor = True
        '
        'AlertOnOffCheck
        '
        Me.AlertOnOffCheck.AutoSize = True
        Me.AlertOnOffCheck.Location = New System.Drawing.Point(18, 19)
        Me.AlertOnOffCheck.Name = "AlertOnOffCheck"
        Me.AlertOnOffCheck.Size = New System.Drawing.Size(65, 17)
        Me.AlertOnOffCheck.TabIndex = 0
        Me.AlertOnOffCheck.Text = "On / Off"
        Me.AlertOnOffCheck.UseVisualStyleBackColor = True
        '
        'EvacOptionsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(636, 398)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.EvacOptionsCancelBtn)
        Me.Controls.Add(Me.EvacOptionsOKBtn)
        Me.Controls.Add(Me.ApplyToSelectedBtn)
        Me.Controls.Add(Me.ApplyToAllBtn)
        Me.Controls.Add(Me.EvacOptionsGrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(652, 450)
        Me.MinimizeBox = False
        Me.Name = "EvacOptionsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Evacuation Options"
        CType(Me.EvacOptionsGrid, System.ComponentModel.ISupportInitialize).EndInit()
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
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EvacOptionsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ApplyToAllBtn As System.Windows.Forms.Button
    Friend WithEvents ApplyToSelectedBtn As System.Windows.Forms.Button
    Friend WithEvents EvacOptionsOKBtn As System.Windows.Forms.Button
    Friend WithEvents EvacOptionsCancelBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SSCat3Option As System.Windows.Forms.RadioButton
    Friend WithEvents SSCat2Option As System.Windows.Forms.RadioButton
    Friend WithEvents SSCat1Option As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents SSCat5Option As System.Windows.Forms.RadioButton
    Friend WithEvents SSCat4Option As System.Windows.Forms.RadioButton
    Friend WithEvents TouristOption2 As System.Windows.Forms.RadioButton
    Friend WithEvents TouristOption1 As System.Windows.Forms.RadioButton
    Friend WithEvents TouristOption0 As System.Windows.Forms.RadioButton
    Friend WithEvents TouristOption3 As System.Windows.Forms.RadioButton
    Friend WithEvents ResponseOption3 As System.Windows.Forms.RadioButton
    Friend WithEvents ResponseOption2 As System.Windows.Forms.RadioButton
    Friend WithEvents ResponseOption1 As System.Windows.Forms.RadioButton
    Friend WithEvents ResponseOption0 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BufferCombo As System.Windows.Forms.ComboBox
    Friend WithEvents BufferYesOption As System.Windows.Forms.RadioButton
    Friend WithEvents BufferNoOption As System.Windows.Forms.RadioButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents AlertOnOffCheck As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SetAlertButton As System.Windows.Forms.Button
    Friend WithEvents AlertLocationLabel As System.Windows.Forms.Label
End Class
