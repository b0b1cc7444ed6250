<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StormSummaryCreatorForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StormSummaryCreatorForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtEvacReportLocation = New System.Windows.Forms.TextBox()
        Me.txtTimingReportLocation = New System.Windows.Forms.TextBox()
        Me.chkEvacTiming = New System.Windows.Forms.CheckBox()
        Me.chkAdvisoryText = New System.Windows.Forms.CheckBox()
        Me.chkWindTiming = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCreatePDF = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SavePDFDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.btnViewPDF = New System.Windows.Forms.Button()
        Me.lblStormName = New System.Windows.Forms.Label()
        Me.lblAdvisory = New System.Windows.Forms.Label()
        Me.lblPDFCreated = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtEvacReportLocation)
        Me.GroupBox1.Controls.Add(Me.txtTimingReportLocation)
        Me.GroupBox1.Controls.Add(Me.chkEvacTiming)
        Me.GroupBox1.Controls.Add(Me.chkAdvisoryText)
        Me.GroupBox1.Controls.Add(Me.chkWindTiming)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 56)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(454, 127)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Summary Options"
        '
        'txtEvacReportLocation
        '
        Me.txtEvacReportLocation.BackColor = System.Drawing.SystemColors.Control
        Me.txtEvacReportLocation.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEvacReportLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEvacReportLocation.ForeColor = System.Drawing.Color.Blue
        Me.txtEvacReportLocation.Location = New System.Drawing.Point(178, 98)
        Me.txtEvacReportLocation.Name = "txtEvacReportLocation"
        Me.txtEvacReportLocation.ReadOnly = True
        Me.txtEvacReportLocation.Size = New System.Drawing.Size(100, 13)
        Me.txtEvacReportLocation.TabIndex = 7
        Me.txtEvacReportLocation.Text = SELECT_LOC
        '
        'txtTimingReportLocation
        '
        Me.txtTimingReportLocation.BackColor = System.Drawing.SystemColors.Control
        Me.txtTimingReportLocation.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtTimingReportLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTimingReportLocation.ForeColor = System.Drawing.Color.Blue
        Me.txtTimingReportLocation.Location = New System.Drawing.Point(150, 76)
        Me.txtTimingReportLocation.Name = "txtTimingReportLocation"
        Me.txtTimingReportLocation.ReadOnly = True
        Me.txtTimingReportLocation.Size = New System.Drawing.Size(100, 13)
        Me.txtTimingReportLocation.TabIndex = 5
        Me.txtTimingReportLocation.Text = "<select county>"
        '
        'chkEvacTiming
        '
        Me.chkEvacTiming.AutoSize = True
        Me.chkEvacTiming.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEvacTiming.Location = New System.Drawing.Point(15, 97)
        Me.chkEvacTiming.Margin = New System.Windows.Forms.Padding(2)
        Me.chkEvacTiming.Name = "chkEvacTiming"
        Me.chkEvacTiming.Size = New System.Drawing.Size(170, 17)
        Me.chkEvacTiming.TabIndex = 6
        Me.chkEvacTiming.Text = "Include Evacuation Timing for "
        Me.chkEvacTiming.UseVisualStyleBackColor = True
        '
        'chkAdvisoryText
        '
        Me.chkAdvisoryText.AutoSize = True
        Me.chkAdvisoryText.Checked = True
        Me.chkAdvisoryText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAdvisoryText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAdvisoryText.Location = New System.Drawing.Point(15, 26)
        Me.chkAdvisoryText.Margin = New System.Windows.Forms.Padding(2)
        Me.chkAdvisoryText.Name = "chkAdvisoryText"
        Me.chkAdvisoryText.Size = New System.Drawing.Size(128, 17)
        Me.chkAdvisoryText.TabIndex = 3
        Me.chkAdvisoryText.Text = "Include Advisory Text"
        Me.chkAdvisoryText.UseVisualStyleBackColor = True
        '
        'chkWindTiming
        '
        Me.chkWindTiming.AutoSize = True
        Me.chkWindTiming.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWindTiming.Location = New System.Drawing.Point(15, 75)
        Me.chkWindTiming.Margin = New System.Windows.Forms.Padding(2)
        Me.chkWindTiming.Name = "chkWindTiming"
        Me.chkWindTiming.Size = New System.Drawing.Size(141, 17)
        Me.chkWindTiming.TabIndex = 4
        Me.chkWindTiming.Text = "Include Wind Timing for "
        Me.chkWindTiming.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 59)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Local Information"
        '
        'btnCreatePDF
        '
        Me.btnCreatePDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCreatePDF.Location = New System.Drawing.Point(325, 188)
        Me.btnCreatePDF.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCreatePDF.Name = "btnCreatePDF"
        Me.btnCreatePDF.Size = New System.Drawing.Size(80, 21)
        Me.btnCreatePDF.TabIndex = 8
        Me.btnCreatePDF.Text = "Create &PDF"
        Me.btnCreatePDF.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(409, 188)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(56, 21)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "&Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'SavePDFDialog1
        '
        Me.SavePDFDialog1.Filter = """pdf files (*.pdf)|*.pdf|All files (*.*)|*.*"""
        '
        'btnViewPDF
        '
        Me.btnViewPDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnViewPDF.Enabled = False
        Me.btnViewPDF.Location = New System.Drawing.Point(241, 188)
        Me.btnViewPDF.Margin = New System.Windows.Forms.Padding(2)
        Me.btnViewPDF.Name = "btnViewPDF"
        Me.btnViewPDF.Size = New System.Drawing.Size(80, 21)
        Me.btnViewPDF.TabIndex = 9
        Me.btnViewPDF.Text = "&View PDF"
        Me.btnViewPDF.UseVisualStyleBackColor = True
        '
        'lblStormName
        '
        Me.lblStormName.AutoSize = True
        Me.lblStormName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStormName.Location = New System.Drawing.Point(12, 9)
        Me.lblStormName.Name = "lblStormName"
        Me.lblStormName.Size = New System.Drawing.Size(0, 20)
        Me.lblStormName.TabIndex = 10
        '
        'lblAdvisory
        '
        Me.lblAdvisory.AutoSize = True
        Me.lblAdvisory.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdvisory.Location = New System.Drawing.Point(12, 34)
        Me.lblAdvisory.Name = "lblAdvisory"
        Me.lblAdvisory.Size = New System.Drawing.Size(0, 20)
        Me.lblAdvisory.TabIndex = 11
        '
        'lblPDFCreated
        '
        Me.lblPDFCreated.AutoSize = True
        Me.lblPDFCreated.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.lblPDFCreated.Location = New System.Drawing.Point(14, 242)
        Me.lblPDFCreated.Name = "lblPDFCreated"
        Me.lblPDFCreated.Size = New System.Drawing.Size(0, 13)
        Me.lblPDFCreated.TabIndex = 13
        '
        'StormSummaryCreatorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(475, 214)
        Me.Controls.Add(Me.lblPDFCreated)
        Me.Controls.Add(Me.lblAdvisory)
        Me.Controls.Add(Me.lblStormName)
        Me.Controls.Add(Me.btnViewPDF)
        Me.Controls.Add(Me.btnCreatePDF)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "StormSummaryCreatorForm"
        Me.Text = "Generate Storm Summary PDF"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkEvacTiming As System.Windows.Forms.CheckBox
    Friend WithEvents chkAdvisoryText As System.Windows.Forms.CheckBox
    Friend WithEvents chkWindTiming As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCreatePDF As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents SavePDFDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnViewPDF As System.Windows.Forms.Button
    Friend WithEvents lblStormName As System.Windows.Forms.Label
    Friend WithEvents lblAdvisory As System.Windows.Forms.Label
    Friend WithEvents lblPDFCreated As System.Windows.Forms.Label
    Friend WithEvents txtTimingReportLocation As System.Windows.Forms.TextBox
    Friend WithEvents txtEvacReportLocation As System.Windows.Forms.TextBox
End Class
