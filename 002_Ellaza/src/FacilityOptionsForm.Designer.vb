<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FacilityOptionsForm
    Inherits HurrevacBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FacilityOptionsForm))
        Me.FacilityOptionsGridView = New System.Windows.Forms.DataGridView()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ApplyToAllButton = New System.Windows.Forms.Button()
        Me.ApplyToSelectedButton = New System.Windows.Forms.Button()
        Me.CloseTextBox = New System.Windows.Forms.TextBox()
        Me.EvacTextBox = New System.Windows.Forms.TextBox()
        Me.MobilizeTextBox = New System.Windows.Forms.TextBox()
        Me.CloseButton = New System.Windows.Forms.RadioButton()
        Me.EvacButton = New System.Windows.Forms.RadioButton()
        Me.MobilizeButton = New System.Windows.Forms.RadioButton()
        Me.FilterButton = New System.Windows.Forms.Button()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.ResetOriginalButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.FacilityOptionsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'FacilityOptionsGridView
        '
        Me.FacilityOptionsGridView.AllowUserToAddRows = False
        Me.FacilityOptionsGridView.AllowUserToResizeRows = False
        Me.FacilityOptionsGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FacilityOptionsGridView.Location = New System.Drawing.Point(15, 119)
        Me.FacilityOptionsGridView.Name = "FacilityOptionsGridView"
        Me.FacilityOptionsGridView.ReadOnly = True
        Me.FacilityOptionsGridView.Size = New System.Drawing.Size(837, 363)
        Me.FacilityOptionsGridView.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ApplyToAllButton)
        Me.GroupBox2.Controls.Add(Me.ApplyToSelectedButton)
        Me.GroupBox2.Controls.Add(Me.CloseTextBox)
        Me.GroupBox2.Controls.Add(Me.EvacTextBox)
        Me.GroupBox2.Controls.Add(Me.MobilizeTextBox)
        Me.GroupBox2.Controls.Add(Me.CloseButton)
        Me.GroupBox2.Controls.Add(Me.EvacButton)
        Me.GroupBox2.Controls.Add(Me.MobilizeButton)
        Me.GroupBox2.Location = New System.Drawing.Point(18, 36)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(607, 76)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        '
        'ApplyToAllButton
        '
        Me.ApplyToAllButton.Location = New System.Drawing.Point(338, 50)
        Me.ApplyToAllButton.Name = "ApplyToAllButton"
        Me.ApplyToAllButton.Size = New System.Drawing.Size(168, 23)
        Me.ApplyToAllButton.TabIndex = 7
        Me.ApplyToAllButton.Text = "Apply to ALL Facilities Below"
        Me.ApplyToAllButton.UseVisualStyleBackColor = True
        '
        'ApplyToSelectedButton
        '
        Me.ApplyToSelectedButton.Location = New System.Drawing.Point(66, 47)
        Me.ApplyToSelectedButton.Name = "ApplyToSelectedButton"
        Me.ApplyToSelectedButton.Size = New System.Drawing.Size(154, 26)
        Me.ApplyToSelectedButton.TabIndex = 6
        Me.ApplyToSelectedButton.Text = "Apply to Selected Facilities"
        Me.ApplyToSelectedButton.UseVisualStyleBackColor = True
        '
        'CloseTextBox
        '
        Me.CloseTextBox.Location = New System.Drawing.Point(546, 19)
        Me.CloseTextBox.Name = "CloseTextBox"
        Me.CloseTextBox.Size = New System.Drawing.Size(30, 20)
        Me.CloseTextBox.TabIndex = 5
        '
        'EvacTextBox
        '
        Me.EvacTextBox.Location = New System.Drawing.Point(361, 19)
        Me.EvacTextBox.Name = "EvacTextBox"
        Me.EvacTextBox.Size = New System.Drawing.Size(26, 20)
        Me.EvacTextBox.TabIndex = 4
        '
        'MobilizeTextBox
        '
        Me.MobilizeTextBox.Location = New System.Drawing.Point(155, 19)
        Me.MobilizeTextBox.Name = "MobilizeTextBox"
        Me.MobilizeTextBox.Size = New System.Drawing.Size(26, 20)
        Me.MobilizeTextBox.TabIndex = 3
        '
        'CloseButton
        '
        Me.CloseButton.AutoSize = True
        Me.CloseButton.Location = New System.Drawing.Point(412, 22)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(131, 17)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.TabStop = True
        Me.CloseButton.Text = "Close Time Offset (hrs)"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'EvacButton
        '
        Me.EvacButton.AutoSize = True
        Me.EvacButton.Location = New System.Drawing.Point(199, 22)
        Me.EvacButton.Name = "EvacButton"
        Me.EvacButton.Size = New System.Drawing.Size(159, 17)
        Me.EvacButton.TabIndex = 1
        Me.EvacButton.TabStop = True
        Me.EvacButton.Text = "Evacuation Time Offset (hrs)"
        Me.EvacButton.UseVisualStyleBackColor = True
        '
        'MobilizeButton
        '
        Me.MobilizeButton.AutoSize = True
        Me.MobilizeButton.Location = New System.Drawing.Point(6, 24)
        Me.MobilizeButton.Name = "MobilizeButton"
        Me.MobilizeButton.Size = New System.Drawing.Size(143, 17)
        Me.MobilizeButton.TabIndex = 0
        Me.MobilizeButton.TabStop = True
        Me.MobilizeButton.Text = "Mobilize Time Offset (hrs)"
        Me.MobilizeButton.UseVisualStyleBackColor = True
        '
        'FilterButton
        '
        Me.FilterButton.AutoSize = True
        Me.FilterButton.Location = New System.Drawing.Point(15, 488)
        Me.FilterButton.Name = "FilterButton"
        Me.FilterButton.Size = New System.Drawing.Size(64, 31)
        Me.FilterButton.TabIndex = 4
        Me.FilterButton.Text = "Filter..."
        Me.FilterButton.UseVisualStyleBackColor = True
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(760, 488)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(92, 31)
        Me.CloseBtn.TabIndex = 6
        Me.CloseBtn.Text = "&Save  /  Exit"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'ResetOriginalButton
        '
        Me.ResetOriginalButton.Location = New System.Drawing.Point(534, 488)
        Me.ResetOriginalButton.Name = "ResetOriginalButton"
        Me.ResetOriginalButton.Size = New System.Drawing.Size(99, 31)
        Me.ResetOriginalButton.TabIndex = 7
        Me.ResetOriginalButton.Text = "Reset to Original"
        Me.ResetOriginalButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(94, 497)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(202, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Values in parentheses (  ) = change if any"
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(650, 488)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(89, 31)
        Me.CancelBtn.TabIndex = 9
        Me.CancelBtn.Text = "&Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(441, 26)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "To add or subtract hours, enter the value in the box (enter ""-"" to subtract), and " & _
            "select  Apply." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "'Apply to Selecte" & _
            "d Facilities'  is an option for facilities highlighted in blue using CTRL-click."
        '
        'FacilityOptionsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(864, 530)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ResetOriginalButton)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.FilterButton)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.FacilityOptionsGridView)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FacilityOptionsForm"
        Me.Text = "Set (Edit) Facility Options"
        Me.TopMost = True
        CType(Me.FacilityOptionsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FacilityOptionsGridView As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents EvacButton As System.Windows.Forms.RadioButton
    Friend WithEvents MobilizeButton As System.Windows.Forms.RadioButton
    Friend WithEvents CloseTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EvacTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MobilizeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CloseButton As System.Windows.Forms.RadioButton
    Friend WithEvents ApplyToSelectedButton As System.Windows.Forms.Button
    Friend WithEvents ApplyToAllButton As System.Windows.Forms.Button
    Friend WithEvents FilterButton As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents ResetOriginalButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
