<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EvacScenarioSelectForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EvacScenarioSelectForm))
        Me.ContinueButton = New System.Windows.Forms.Button()
        Me.CancelItButton = New System.Windows.Forms.Button()
        Me.EvacSelectGrid = New System.Windows.Forms.DataGridView()
        Me.OverlayArcCheckBox = New System.Windows.Forms.CheckBox()
        Me.StateList = New System.Windows.Forms.ListBox()
        Me.StateLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.EvacSelectGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContinueButton
        '
        Me.ContinueButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ContinueButton.Location = New System.Drawing.Point(719, 316)
        Me.ContinueButton.Name = "ContinueButton"
        Me.ContinueButton.Size = New System.Drawing.Size(75, 23)
        Me.ContinueButton.TabIndex = 2
        Me.ContinueButton.Text = "&Continue"
        Me.ContinueButton.UseVisualStyleBackColor = True
        '
        'CancelItButton
        '
        Me.CancelItButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelItButton.Location = New System.Drawing.Point(622, 316)
        Me.CancelItButton.Name = "CancelItButton"
        Me.CancelItButton.Size = New System.Drawing.Size(78, 22)
        Me.CancelItButton.TabIndex = 3
        Me.CancelItButton.Text = "C&ancel"
        Me.CancelItButton.UseVisualStyleBackColor = True
        '
        'EvacSelectGrid
        '
        Me.EvacSelectGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EvacSelectGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.EvacSelectGrid.Location = New System.Drawing.Point(167, 26)
        Me.EvacSelectGrid.Name = "EvacSelectGrid"
        Me.EvacSelectGrid.ReadOnly = True
        Me.EvacSelectGrid.Size = New System.Drawing.Size(628, 278)
        Me.EvacSelectGrid.TabIndex = 1
        '
        'OverlayArcCheckBox
        '
        Me.OverlayArcCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OverlayArcCheckBox.AutoSize = True
        Me.OverlayArcCheckBox.Location = New System.Drawing.Point(15, 320)
        Me.OverlayArcCheckBox.Name = "OverlayArcCheckBox"
        Me.OverlayArcCheckBox.Size = New System.Drawing.Size(137, 17)
        Me.OverlayArcCheckBox.TabIndex = 4
        Me.OverlayArcCheckBox.Text = "Overlay w/previous Arc"
        Me.OverlayArcCheckBox.UseVisualStyleBackColor = True
        '
        'StateList
        '
        Me.StateList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Top), System.Windows.Forms.AnchorStyles)
        Me.StateList.BackColor = System.Drawing.Color.White
        Me.StateList.FormattingEnabled = True
        Me.StateList.IntegralHeight = False
        Me.StateList.Location = New System.Drawing.Point(11, 26)
        Me.StateList.Name = "StateList"
        Me.StateList.Size = New System.Drawing.Size(150, 278)
        Me.StateList.Sorted = True
        Me.StateList.TabIndex = 5
        '
        'StateLabel
        '
        Me.StateLabel.AutoSize = True
        Me.StateLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StateLabel.Location = New System.Drawing.Point(12, 9)
        Me.StateLabel.Name = "StateLabel"
        Me.StateLabel.Size = New System.Drawing.Size(37, 13)
        Me.StateLabel.TabIndex = 6
        Me.StateLabel.Text = "State"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(167, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Scenario"
        '
        'EvacScenarioSelectForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(808, 346)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.StateLabel)
        Me.Controls.Add(Me.StateList)
        Me.Controls.Add(Me.OverlayArcCheckBox)
        Me.Controls.Add(Me.EvacSelectGrid)
        Me.Controls.Add(Me.CancelItButton)
        Me.Controls.Add(Me.ContinueButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EvacScenarioSelectForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Location & Evacuation Type"
        Me.TopMost = True
        CType(Me.EvacSelectGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ContinueButton As System.Windows.Forms.Button
    Friend WithEvents CancelItButton As System.Windows.Forms.Button
    Friend WithEvents EvacSelectGrid As System.Windows.Forms.DataGridView
    Friend WithEvents OverlayArcCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StateList As System.Windows.Forms.ListBox
    Friend WithEvents StateLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
