<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportsSelectionForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportsSelectionForm))
        Me.ReportsList = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MeaningLabel = New System.Windows.Forms.Label()
        Me.CautionaryLabel = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ReportLocation3 = New System.Windows.Forms.RadioButton()
        Me.ReportLocation2 = New System.Windows.Forms.RadioButton()
        Me.ReportLocation1 = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.ReportLabel = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReportsList
        '
        Me.ReportsList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ReportsList.FormattingEnabled = True
        Me.ReportsList.Items.AddRange(New Object() {"Closest Approach Of Storm Center", "Error Swath Affected Areas", "Evacuation Timing All Affected Areas", "Evacuation Timing Local Areas", "Evacuation Timing Single Location", "Facility Timing Details", "Flood Outlook For All Affected Areas", "Rainfall For All Affected Areas", "Storm Statistics", "Storm Statistics Graph", "Wind Decay Affected Areas", "Wind Probabilities All Affected Areas", "Wind Probabilities Local Areas", "Wind Probabilities Single Location", "Wind Probabilities Single Location Graph", "Wind Timing All Affected Areas", "Wind Timing for Local Areas Only", "Wind Timing for Single Location"})
        Me.ReportsList.Location = New System.Drawing.Point(15, 23)
        Me.ReportsList.Name = "ReportsList"
        Me.ReportsList.Size = New System.Drawing.Size(203, 290)
        Me.ReportsList.Sorted = True
        Me.ReportsList.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(167, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Available Analysis / Reports"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(238, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(118, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Meaning Of Report:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(238, 113)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(108, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Cautionary Notes:"
        '
        'MeaningLabel
        '
        Me.MeaningLabel.AutoSize = True
        Me.MeaningLabel.Location = New System.Drawing.Point(241, 46)
        Me.MeaningLabel.Name = "MeaningLabel"
        Me.MeaningLabel.Size = New System.Drawing.Size(0, 13)
        Me.MeaningLabel.TabIndex = 4
        '
        'CautionaryLabel
        '
        Me.CautionaryLabel.AutoSize = True
        Me.CautionaryLabel.Location = New System.Drawing.Point(241, 135)
        Me.CautionaryLabel.Name = "CautionaryLabel"
        Me.CautionaryLabel.Size = New System.Drawing.Size(0, 13)
        Me.CautionaryLabel.TabIndex = 5
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.ReportLocation3)
        Me.Panel1.Controls.Add(Me.ReportLocation2)
        Me.Panel1.Controls.Add(Me.ReportLocation1)
        Me.Panel1.Location = New System.Drawing.Point(15, 339)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(234, 29)
        Me.Panel1.TabIndex = 6
        '
        'ReportLocation3
        '
        Me.ReportLocation3.AutoSize = True
        Me.ReportLocation3.Location = New System.Drawing.Point(163, 3)
        Me.ReportLocation3.Name = "ReportLocation3"
        Me.ReportLocation3.Size = New System.Drawing.Size(62, 17)
        Me.ReportLocation3.TabIndex = 2
        Me.ReportLocation3.TabStop = True
        Me.ReportLocation3.Text = "Floating"
        Me.ReportLocation3.UseVisualStyleBackColor = True
        '
        'ReportLocation2
        '
        Me.ReportLocation2.AutoSize = True
        Me.ReportLocation2.Location = New System.Drawing.Point(78, 3)
        Me.ReportLocation2.Name = "ReportLocation2"
        Me.ReportLocation2.Size = New System.Drawing.Size(81, 17)
        Me.ReportLocation2.TabIndex = 1
        Me.ReportLocation2.TabStop = True
        Me.ReportLocation2.Text = "Current Tab"
        Me.ReportLocation2.UseVisualStyleBackColor = True
        '
        'ReportLocation1
        '
        Me.ReportLocation1.AutoSize = True
        Me.ReportLocation1.Location = New System.Drawing.Point(6, 3)
        Me.ReportLocation1.Name = "ReportLocation1"
        Me.ReportLocation1.Size = New System.Drawing.Size(69, 17)
        Me.ReportLocation1.TabIndex = 0
        Me.ReportLocation1.TabStop = True
        Me.ReportLocation1.Text = "New Tab"
        Me.ReportLocation1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 323)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Report Location"
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton.Location = New System.Drawing.Point(444, 339)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(78, 30)
        Me.OKButton.TabIndex = 8
        Me.OKButton.Text = "&OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelBtn.Location = New System.Drawing.Point(353, 339)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(68, 30)
        Me.CancelBtn.TabIndex = 9
        Me.CancelBtn.Text = "&Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'ReportLabel
        '
        Me.ReportLabel.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.ReportLabel.AutoSize = True
        Me.ReportLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportLabel.ForeColor = System.Drawing.Color.Blue
        Me.ReportLabel.Location = New System.Drawing.Point(218, 9)
        Me.ReportLabel.Name = "ReportLabel"
        Me.ReportLabel.Size = New System.Drawing.Size(0, 13)
        Me.ReportLabel.TabIndex = 10
        '
        'ReportsSelectionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(534, 381)
        Me.Controls.Add(Me.ReportLabel)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.CautionaryLabel)
        Me.Controls.Add(Me.MeaningLabel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ReportsList)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ReportsSelectionForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Analysis / Reports Selection"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ReportsList As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MeaningLabel As System.Windows.Forms.Label
    Friend WithEvents CautionaryLabel As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ReportLocation3 As System.Windows.Forms.RadioButton
    Friend WithEvents ReportLocation2 As System.Windows.Forms.RadioButton
    Friend WithEvents ReportLocation1 As System.Windows.Forms.RadioButton
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents ReportLabel As System.Windows.Forms.Label
End Class
