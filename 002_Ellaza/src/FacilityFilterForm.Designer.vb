<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FacilityFilterForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FacilityFilterForm))
        Me.JurisdictionListBox = New System.Windows.Forms.CheckedListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OwnerListBox = New System.Windows.Forms.CheckedListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FacilityTypeListBox = New System.Windows.Forms.CheckedListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.UseSelectedButton = New System.Windows.Forms.RadioButton()
        Me.UseAllButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.FloodAffectedCheckBox = New System.Windows.Forms.CheckBox()
        Me.WindAffectedCheckBox = New System.Windows.Forms.CheckBox()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.SelectAllJurisdictions = New System.Windows.Forms.CheckBox()
        Me.SelectAllOwners = New System.Windows.Forms.CheckBox()
        Me.SelectAllTypes = New System.Windows.Forms.CheckBox()
        Me.SelectNYCMetro = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'JurisdictionListBox
        '
        Me.JurisdictionListBox.CheckOnClick = True
        Me.JurisdictionListBox.FormattingEnabled = True
        Me.JurisdictionListBox.Location = New System.Drawing.Point(22, 84)
        Me.JurisdictionListBox.Name = "JurisdictionListBox"
        Me.JurisdictionListBox.Size = New System.Drawing.Size(140, 304)
        Me.JurisdictionListBox.Sorted = True
        Me.JurisdictionListBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(22, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Jurisdiction"
        '
        'OwnerListBox
        '
        Me.OwnerListBox.CheckOnClick = True
        Me.OwnerListBox.FormattingEnabled = True
        Me.OwnerListBox.Location = New System.Drawing.Point(187, 84)
        Me.OwnerListBox.Name = "OwnerListBox"
        Me.OwnerListBox.Size = New System.Drawing.Size(192, 304)
        Me.OwnerListBox.Sorted = True
        Me.OwnerListBox.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(184, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Owner"
        '
        'FacilityTypeListBox
        '
        Me.FacilityTypeListBox.CheckOnClick = True
        Me.FacilityTypeListBox.FormattingEnabled = True
        Me.FacilityTypeListBox.Location = New System.Drawing.Point(387, 84)
        Me.FacilityTypeListBox.Name = "FacilityTypeListBox"
        Me.FacilityTypeListBox.Size = New System.Drawing.Size(140, 304)
        Me.FacilityTypeListBox.Sorted = True
        Me.FacilityTypeListBox.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(394, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Facility Type"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.UseSelectedButton)
        Me.GroupBox1.Controls.Add(Me.UseAllButton)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(25, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(448, 49)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Filter Choices"
        '
        'UseSelectedButton
        '
        Me.UseSelectedButton.AutoSize = True
        Me.UseSelectedButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UseSelectedButton.Location = New System.Drawing.Point(191, 21)
        Me.UseSelectedButton.Name = "UseSelectedButton"
        Me.UseSelectedButton.Size = New System.Drawing.Size(236, 20)
        Me.UseSelectedButton.TabIndex = 1
        Me.UseSelectedButton.TabStop = True
        Me.UseSelectedButton.Text = "List SELECTED using filters (below)"
        Me.UseSelectedButton.UseVisualStyleBackColor = True
        '
        'UseAllButton
        '
        Me.UseAllButton.AutoSize = True
        Me.UseAllButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UseAllButton.Location = New System.Drawing.Point(27, 21)
        Me.UseAllButton.Name = "UseAllButton"
        Me.UseAllButton.Size = New System.Drawing.Size(128, 20)
        Me.UseAllButton.TabIndex = 0
        Me.UseAllButton.TabStop = True
        Me.UseAllButton.Text = "List ALL Facilities"
        Me.UseAllButton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.FloodAffectedCheckBox)
        Me.GroupBox2.Controls.Add(Me.WindAffectedCheckBox)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(94, 414)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(308, 46)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Hazard Type"
        '
        'FloodAffectedCheckBox
        '
        Me.FloodAffectedCheckBox.AutoSize = True
        Me.FloodAffectedCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FloodAffectedCheckBox.Location = New System.Drawing.Point(172, 20)
        Me.FloodAffectedCheckBox.Name = "FloodAffectedCheckBox"
        Me.FloodAffectedCheckBox.Size = New System.Drawing.Size(115, 20)
        Me.FloodAffectedCheckBox.TabIndex = 1
        Me.FloodAffectedCheckBox.Text = "Surge Affected"
        Me.FloodAffectedCheckBox.UseVisualStyleBackColor = True
        '
        'WindAffectedCheckBox
        '
        Me.WindAffectedCheckBox.AutoSize = True
        Me.WindAffectedCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindAffectedCheckBox.Location = New System.Drawing.Point(31, 20)
        Me.WindAffectedCheckBox.Name = "WindAffectedCheckBox"
        Me.WindAffectedCheckBox.Size = New System.Drawing.Size(110, 20)
        Me.WindAffectedCheckBox.TabIndex = 0
        Me.WindAffectedCheckBox.Text = "Wind Affected"
        Me.WindAffectedCheckBox.UseVisualStyleBackColor = True
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(384, 466)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(89, 31)
        Me.ApplyButton.TabIndex = 8
        Me.ApplyButton.Text = "&APPLY"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(22, 465)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(87, 32)
        Me.CancelBtn.TabIndex = 9
        Me.CancelBtn.Text = "&CANCEL"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'SelectAllJurisdictions
        '
        Me.SelectAllJurisdictions.AutoSize = True
        Me.SelectAllJurisdictions.Location = New System.Drawing.Point(18, 393)
        Me.SelectAllJurisdictions.Name = "SelectAllJurisdictions"
        Me.SelectAllJurisdictions.Size = New System.Drawing.Size(70, 17)
        Me.SelectAllJurisdictions.TabIndex = 10
        Me.SelectAllJurisdictions.Text = "Select All"
        Me.SelectAllJurisdictions.UseVisualStyleBackColor = True
        '
        'SelectAllOwners
        '
        Me.SelectAllOwners.AutoSize = True
        Me.SelectAllOwners.Location = New System.Drawing.Point(233, 393)
        Me.SelectAllOwners.Name = "SelectAllOwners"
        Me.SelectAllOwners.Size = New System.Drawing.Size(70, 17)
        Me.SelectAllOwners.TabIndex = 11
        Me.SelectAllOwners.Text = "Select All"
        Me.SelectAllOwners.UseVisualStyleBackColor = True
        '
        'SelectAllTypes
        '
        Me.SelectAllTypes.AutoSize = True
        Me.SelectAllTypes.Location = New System.Drawing.Point(422, 393)
        Me.SelectAllTypes.Name = "SelectAllTypes"
        Me.SelectAllTypes.Size = New System.Drawing.Size(70, 17)
        Me.SelectAllTypes.TabIndex = 12
        Me.SelectAllTypes.Text = "Select All"
        Me.SelectAllTypes.UseVisualStyleBackColor = True
        '
        'SelectNYCMetro
        '
        Me.SelectNYCMetro.AutoSize = True
        Me.SelectNYCMetro.Location = New System.Drawing.Point(94, 394)
        Me.SelectNYCMetro.Name = "SelectNYCMetro"
        Me.SelectNYCMetro.Size = New System.Drawing.Size(78, 17)
        Me.SelectNYCMetro.TabIndex = 13
        Me.SelectNYCMetro.Text = "NYC Metro"
        Me.SelectNYCMetro.UseVisualStyleBackColor = True
        '
        'FacilityFilterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(542, 500)
        Me.Controls.Add(Me.SelectNYCMetro)
        Me.Controls.Add(Me.SelectAllTypes)
        Me.Controls.Add(Me.SelectAllOwners)
        Me.Controls.Add(Me.SelectAllJurisdictions)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.FacilityTypeListBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.OwnerListBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.JurisdictionListBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FacilityFilterForm"
        Me.Text = "Facilities Filter "
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents JurisdictionListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OwnerListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FacilityTypeListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents UseAllButton As System.Windows.Forms.RadioButton
    Friend WithEvents UseSelectedButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents FloodAffectedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents WindAffectedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SelectAllJurisdictions As System.Windows.Forms.CheckBox
    Friend WithEvents SelectAllOwners As System.Windows.Forms.CheckBox
    Friend WithEvents SelectAllTypes As System.Windows.Forms.CheckBox
    Friend WithEvents SelectNYCMetro As System.Windows.Forms.CheckBox
End Class
