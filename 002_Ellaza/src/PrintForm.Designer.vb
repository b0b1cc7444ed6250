<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PrintWhatOption2 = New System.Windows.Forms.RadioButton
        Me.PrintWhatOption1 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ReportExtent2 = New System.Windows.Forms.RadioButton
        Me.ReportExtent1 = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.optCSV = New System.Windows.Forms.RadioButton
        Me.PrintOutput2 = New System.Windows.Forms.RadioButton
        Me.PrintOutput1 = New System.Windows.Forms.RadioButton
        Me.PrintPreviewButton = New System.Windows.Forms.Button
        Me.OKButton = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog
        Me.PageSetupButton = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PrintWhatOption2)
        Me.GroupBox1.Controls.Add(Me.PrintWhatOption1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(132, 76)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Print What"
        '
        'PrintWhatOption2
        '
        Me.PrintWhatOption2.AutoSize = True
        Me.PrintWhatOption2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrintWhatOption2.Location = New System.Drawing.Point(13, 46)
        Me.PrintWhatOption2.Name = "PrintWhatOption2"
        Me.PrintWhatOption2.Size = New System.Drawing.Size(76, 17)
        Me.PrintWhatOption2.TabIndex = 1
        Me.PrintWhatOption2.TabStop = True
        Me.PrintWhatOption2.Text = "Storm Map"
        Me.PrintWhatOption2.UseVisualStyleBackColor = True
        '
        'PrintWhatOption1
        '
        Me.PrintWhatOption1.AutoSize = True
        Me.PrintWhatOption1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrintWhatOption1.Location = New System.Drawing.Point(13, 20)
        Me.PrintWhatOption1.Name = "PrintWhatOption1"
        Me.PrintWhatOption1.Size = New System.Drawing.Size(118, 17)
        Me.PrintWhatOption1.TabIndex = 0
        Me.PrintWhatOption1.TabStop = True
        Me.PrintWhatOption1.Text = "Current Report Text"
        Me.PrintWhatOption1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ReportExtent2)
        Me.GroupBox2.Controls.Add(Me.ReportExtent1)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(159, 13)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(149, 76)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Current Report Extent"
        '
        'ReportExtent2
        '
        Me.ReportExtent2.AutoSize = True
        Me.ReportExtent2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportExtent2.Location = New System.Drawing.Point(14, 45)
        Me.ReportExtent2.Name = "ReportExtent2"
        Me.ReportExtent2.Size = New System.Drawing.Size(100, 17)
        Me.ReportExtent2.TabIndex = 1
        Me.ReportExtent2.TabStop = True
        Me.ReportExtent2.Text = "Print Entire Text"
        Me.ReportExtent2.UseVisualStyleBackColor = True
        '
        'ReportExtent1
        '
        Me.ReportExtent1.AutoSize = True
        Me.ReportExtent1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportExtent1.Location = New System.Drawing.Point(14, 19)
        Me.ReportExtent1.Name = "ReportExtent1"
        Me.ReportExtent1.Size = New System.Drawing.Size(119, 17)
        Me.ReportExtent1.TabIndex = 0
        Me.ReportExtent1.TabStop = True
        Me.ReportExtent1.Text = "Print Selected Lines"
        Me.ReportExtent1.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.optCSV)
        Me.GroupBox4.Controls.Add(Me.PrintOutput2)
        Me.GroupBox4.Controls.Add(Me.PrintOutput1)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(12, 95)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(294, 41)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Print Output..."
        '
        'optCSV
        '
        Me.optCSV.AutoSize = True
        Me.optCSV.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCSV.Location = New System.Drawing.Point(207, 18)
        Me.optCSV.Name = "optCSV"
        Me.optCSV.Size = New System.Drawing.Size(81, 17)
        Me.optCSV.TabIndex = 2
        Me.optCSV.TabStop = True
        Me.optCSV.Text = "To CSV File"
        Me.optCSV.UseVisualStyleBackColor = True
        '
        'PrintOutput2
        '
        Me.PrintOutput2.AutoSize = True
        Me.PrintOutput2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrintOutput2.Location = New System.Drawing.Point(101, 19)
        Me.PrintOutput2.Name = "PrintOutput2"
        Me.PrintOutput2.Size = New System.Drawing.Size(57, 17)
        Me.PrintOutput2.TabIndex = 1
        Me.PrintOutput2.TabStop = True
        Me.PrintOutput2.Text = "To File"
        Me.PrintOutput2.UseVisualStyleBackColor = True
        '
        'PrintOutput1
        '
        Me.PrintOutput1.AutoSize = True
        Me.PrintOutput1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrintOutput1.Location = New System.Drawing.Point(13, 19)
        Me.PrintOutput1.Name = "PrintOutput1"
        Me.PrintOutput1.Size = New System.Drawing.Size(71, 17)
        Me.PrintOutput1.TabIndex = 0
        Me.PrintOutput1.TabStop = True
        Me.PrintOutput1.Text = "To Printer"
        Me.PrintOutput1.UseVisualStyleBackColor = True
        '
        'PrintPreviewButton
        '
        Me.PrintPreviewButton.Location = New System.Drawing.Point(12, 183)
        Me.PrintPreviewButton.Name = "PrintPreviewButton"
        Me.PrintPreviewButton.Size = New System.Drawing.Size(130, 22)
        Me.PrintPreviewButton.TabIndex = 5
        Me.PrintPreviewButton.Text = "Print Preview...."
        Me.PrintPreviewButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton.Location = New System.Drawing.Point(253, 159)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(53, 36)
        Me.OKButton.TabIndex = 6
        Me.OKButton.Text = "&OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel.Location = New System.Drawing.Point(159, 160)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(72, 35)
        Me.Cancel.TabIndex = 7
        Me.Cancel.Text = "&Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'PageSetupButton
        '
        Me.PageSetupButton.Location = New System.Drawing.Point(13, 155)
        Me.PageSetupButton.Name = "PageSetupButton"
        Me.PageSetupButton.Size = New System.Drawing.Size(128, 22)
        Me.PageSetupButton.TabIndex = 8
        Me.PageSetupButton.Text = "Page / Print Setup..."
        Me.PageSetupButton.UseVisualStyleBackColor = True
        '
        'PrintForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(321, 209)
        Me.Controls.Add(Me.PageSetupButton)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.PrintPreviewButton)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Print Options"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PrintWhatOption1 As System.Windows.Forms.RadioButton
    Friend WithEvents PrintWhatOption2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ReportExtent2 As System.Windows.Forms.RadioButton
    Friend WithEvents ReportExtent1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents PrintOutput2 As System.Windows.Forms.RadioButton
    Friend WithEvents PrintOutput1 As System.Windows.Forms.RadioButton
    Friend WithEvents PrintPreviewButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PageSetupButton As System.Windows.Forms.Button
    Friend WithEvents optCSV As System.Windows.Forms.RadioButton
End Class
