<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExport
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExport))
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.chkDALMELIAMaps = New System.Windows.Forms.CheckBox
    Me.chkZoneMaps = New System.Windows.Forms.CheckBox
    Me.GroupBox2 = New System.Windows.Forms.GroupBox
    Me.chkSecureDownloads = New System.Windows.Forms.CheckBox
    Me.chkProxy = New System.Windows.Forms.CheckBox
    Me.GroupBox3 = New System.Windows.Forms.GroupBox
    Me.chkCheckSchedule = New System.Windows.Forms.CheckBox
    Me.chkAutoStatusCheck = New System.Windows.Forms.CheckBox
    Me.GroupBox4 = New System.Windows.Forms.GroupBox
    Me.chkCounties = New System.Windows.Forms.CheckBox
    Me.GroupBox5 = New System.Windows.Forms.GroupBox
    Me.chkTimelineItems = New System.Windows.Forms.CheckBox
    Me.GroupBox6 = New System.Windows.Forms.GroupBox
    Me.chkSelectedTimeZone = New System.Windows.Forms.CheckBox
    Me.btnCancel = New System.Windows.Forms.Button
    Me.btnExport = New System.Windows.Forms.Button
    Me.btnSelectAll = New System.Windows.Forms.Button
    Me.GroupBox7 = New System.Windows.Forms.GroupBox
    Me.chkLocalMap = New System.Windows.Forms.CheckBox
    Me.chkFullMap = New System.Windows.Forms.CheckBox
    Me.chkDefaultBasins = New System.Windows.Forms.CheckBox
    Me.GroupBox1.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    Me.GroupBox4.SuspendLayout()
    Me.GroupBox5.SuspendLayout()
    Me.GroupBox6.SuspendLayout()
    Me.GroupBox7.SuspendLayout()
    Me.SuspendLayout()
    '
    'GroupBox1
    '
    Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox1.Controls.Add(Me.chkDALMELIAMaps)
    Me.GroupBox1.Controls.Add(Me.chkZoneMaps)
    Me.GroupBox1.Location = New System.Drawing.Point(12, 16)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(265, 81)
    Me.GroupBox1.TabIndex = 1
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "State Plug-Ins"
    '
    'chkDALMELIAMaps
    '
    Me.chkDALMELIAMaps.AutoSize = True
    Me.chkDALMELIAMaps.Location = New System.Drawing.Point(21, 51)
    Me.chkDALMELIAMaps.Name = "chkDALMELIAMaps"
    Me.chkDALMELIAMaps.Size = New System.Drawing.Size(142, 17)
    Me.chkDALMELIAMaps.TabIndex = 2
    Me.chkDALMELIAMaps.Text = "DALMELIA River Gage Maps"
    Me.chkDALMELIAMaps.UseVisualStyleBackColor = True
    '
    'chkZoneMaps
    '
    Me.chkZoneMaps.AutoSize = True
    Me.chkZoneMaps.Location = New System.Drawing.Point(21, 28)
    Me.chkZoneMaps.Name = "chkZoneMaps"
    Me.chkZoneMaps.Size = New System.Drawing.Size(170, 17)
    Me.chkZoneMaps.TabIndex = 1
    Me.chkZoneMaps.Text = "Surge/Evacuation Zone Maps"
    Me.chkZoneMaps.UseVisualStyleBackColor = True
    '
    'GroupBox2
    '
    Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox2.Controls.Add(Me.chkSecureDownloads)
    Me.GroupBox2.Controls.Add(Me.chkProxy)
    Me.GroupBox2.Location = New System.Drawing.Point(12, 107)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(265, 81)
    Me.GroupBox2.TabIndex = 2
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Connection Settings"
    '
    'chkSecureDownloads
    '
    Me.chkSecureDownloads.AutoSize = True
    Me.chkSecureDownloads.Location = New System.Drawing.Point(21, 51)
    Me.chkSecureDownloads.Name = "chkSecureDownloads"
    Me.chkSecureDownloads.Size = New System.Drawing.Size(161, 17)
    Me.chkSecureDownloads.TabIndex = 4
    Me.chkSecureDownloads.Text = "Secure Downloads (HTTPS)"
    Me.chkSecureDownloads.UseVisualStyleBackColor = True
    '
    'chkProxy
    '
    Me.chkProxy.AutoSize = True
    Me.chkProxy.Location = New System.Drawing.Point(21, 28)
    Me.chkProxy.Name = "chkProxy"
    Me.chkProxy.Size = New System.Drawing.Size(84, 17)
    Me.chkProxy.TabIndex = 3
    Me.chkProxy.Text = "HTTP Proxy"
    Me.chkProxy.UseVisualStyleBackColor = True
    '
    'GroupBox3
    '
    Me.GroupBox3.Controls.Add(Me.chkDefaultBasins)
    Me.GroupBox3.Controls.Add(Me.chkCheckSchedule)
    Me.GroupBox3.Controls.Add(Me.chkAutoStatusCheck)
    Me.GroupBox3.Location = New System.Drawing.Point(12, 194)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(265, 101)
    Me.GroupBox3.TabIndex = 3
    Me.GroupBox3.TabStop = False
    Me.GroupBox3.Text = "Download Schedule"
    '
    'chkCheckSchedule
    '
    Me.chkCheckSchedule.AutoSize = True
    Me.chkCheckSchedule.Location = New System.Drawing.Point(21, 51)
    Me.chkCheckSchedule.Name = "chkCheckSchedule"
    Me.chkCheckSchedule.Size = New System.Drawing.Size(138, 17)
    Me.chkCheckSchedule.TabIndex = 5
    Me.chkCheckSchedule.Text = "Status Check Schedule"
    Me.chkCheckSchedule.UseVisualStyleBackColor = True
    '
    'chkAutoStatusCheck
    '
    Me.chkAutoStatusCheck.AutoSize = True
    Me.chkAutoStatusCheck.Location = New System.Drawing.Point(21, 28)
    Me.chkAutoStatusCheck.Name = "chkAutoStatusCheck"
    Me.chkAutoStatusCheck.Size = New System.Drawing.Size(140, 17)
    Me.chkAutoStatusCheck.TabIndex = 4
    Me.chkAutoStatusCheck.Text = "Automatic Status Check"
    Me.chkAutoStatusCheck.UseVisualStyleBackColor = True
    '
    'GroupBox4
    '
    Me.GroupBox4.Controls.Add(Me.chkCounties)
    Me.GroupBox4.Location = New System.Drawing.Point(12, 301)
    Me.GroupBox4.Name = "GroupBox4"
    Me.GroupBox4.Size = New System.Drawing.Size(265, 60)
    Me.GroupBox4.TabIndex = 4
    Me.GroupBox4.TabStop = False
    Me.GroupBox4.Text = "Local Defaults"
    '
    'chkCounties
    '
    Me.chkCounties.AutoSize = True
    Me.chkCounties.Location = New System.Drawing.Point(21, 28)
    Me.chkCounties.Name = "chkCounties"
    Me.chkCounties.Size = New System.Drawing.Size(151, 17)
    Me.chkCounties.TabIndex = 5
    Me.chkCounties.Text = "Seleted Counties/Parishes"
    Me.chkCounties.UseVisualStyleBackColor = True
    '
    'GroupBox5
    '
    Me.GroupBox5.Controls.Add(Me.chkTimelineItems)
    Me.GroupBox5.Location = New System.Drawing.Point(12, 368)
    Me.GroupBox5.Name = "GroupBox5"
    Me.GroupBox5.Size = New System.Drawing.Size(265, 60)
    Me.GroupBox5.TabIndex = 5
    Me.GroupBox5.TabStop = False
    Me.GroupBox5.Text = "Timeline"
    '
    'chkTimelineItems
    '
    Me.chkTimelineItems.AutoSize = True
    Me.chkTimelineItems.Location = New System.Drawing.Point(21, 28)
    Me.chkTimelineItems.Name = "chkTimelineItems"
    Me.chkTimelineItems.Size = New System.Drawing.Size(131, 17)
    Me.chkTimelineItems.TabIndex = 6
    Me.chkTimelineItems.Text = "Include Timeline Items"
    Me.chkTimelineItems.UseVisualStyleBackColor = True
    '
    'GroupBox6
    '
    Me.GroupBox6.Controls.Add(Me.chkSelectedTimeZone)
    Me.GroupBox6.Location = New System.Drawing.Point(12, 434)
    Me.GroupBox6.Name = "GroupBox6"
    Me.GroupBox6.Size = New System.Drawing.Size(265, 58)
    Me.GroupBox6.TabIndex = 6
    Me.GroupBox6.TabStop = False
    Me.GroupBox6.Text = "Time Zone"
    '
    'chkSelectedTimeZone
    '
    Me.chkSelectedTimeZone.AutoSize = True
    Me.chkSelectedTimeZone.Location = New System.Drawing.Point(21, 28)
    Me.chkSelectedTimeZone.Name = "chkSelectedTimeZone"
    Me.chkSelectedTimeZone.Size = New System.Drawing.Size(122, 17)
    Me.chkSelectedTimeZone.TabIndex = 5
    Me.chkSelectedTimeZone.Text = "Selected Time Zone"
    Me.chkSelectedTimeZone.UseVisualStyleBackColor = True
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnCancel.Location = New System.Drawing.Point(202, 594)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(75, 23)
    Me.btnCancel.TabIndex = 7
    Me.btnCancel.Text = "&Cancel"
    Me.btnCancel.UseVisualStyleBackColor = True
    '
    'btnExport
    '
    Me.btnExport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnExport.Location = New System.Drawing.Point(108, 594)
    Me.btnExport.Name = "btnExport"
    Me.btnExport.Size = New System.Drawing.Size(75, 23)
    Me.btnExport.TabIndex = 8
    Me.btnExport.Text = "&Export"
    Me.btnExport.UseVisualStyleBackColor = True
    '
    'btnSelectAll
    '
    Me.btnSelectAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnSelectAll.Location = New System.Drawing.Point(13, 594)
    Me.btnSelectAll.Name = "btnSelectAll"
    Me.btnSelectAll.Size = New System.Drawing.Size(75, 23)
    Me.btnSelectAll.TabIndex = 9
    Me.btnSelectAll.Text = "Select &All"
    Me.btnSelectAll.UseVisualStyleBackColor = True
    '
    'GroupBox7
    '
    Me.GroupBox7.Controls.Add(Me.chkLocalMap)
    Me.GroupBox7.Controls.Add(Me.chkFullMap)
    Me.GroupBox7.Location = New System.Drawing.Point(12, 498)
    Me.GroupBox7.Name = "GroupBox7"
    Me.GroupBox7.Size = New System.Drawing.Size(265, 80)
    Me.GroupBox7.TabIndex = 10
    Me.GroupBox7.TabStop = False
    Me.GroupBox7.Text = "Default Maps"
    '
    'chkLocalMap
    '
    Me.chkLocalMap.AutoSize = True
    Me.chkLocalMap.Location = New System.Drawing.Point(21, 51)
    Me.chkLocalMap.Name = "chkLocalMap"
    Me.chkLocalMap.Size = New System.Drawing.Size(76, 17)
    Me.chkLocalMap.TabIndex = 5
    Me.chkLocalMap.Text = "Local Map"
    Me.chkLocalMap.UseVisualStyleBackColor = True
    '
    'chkFullMap
    '
    Me.chkFullMap.AutoSize = True
    Me.chkFullMap.Location = New System.Drawing.Point(21, 28)
    Me.chkFullMap.Name = "chkFullMap"
    Me.chkFullMap.Size = New System.Drawing.Size(99, 17)
    Me.chkFullMap.TabIndex = 4
    Me.chkFullMap.Text = "Full Extent Map"
    Me.chkFullMap.UseVisualStyleBackColor = True
    '
    'chkDefaultBasins
    '
    Me.chkDefaultBasins.AutoSize = True
    Me.chkDefaultBasins.Location = New System.Drawing.Point(21, 74)
    Me.chkDefaultBasins.Name = "chkDefaultBasins"
    Me.chkDefaultBasins.Size = New System.Drawing.Size(94, 17)
    Me.chkDefaultBasins.TabIndex = 6
    Me.chkDefaultBasins.Text = "Default Basins"
    Me.chkDefaultBasins.UseVisualStyleBackColor = True
    '
    'frmExport
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(292, 631)
    Me.Controls.Add(Me.GroupBox7)
    Me.Controls.Add(Me.btnSelectAll)
    Me.Controls.Add(Me.btnExport)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.GroupBox6)
    Me.Controls.Add(Me.GroupBox5)
    Me.Controls.Add(Me.GroupBox4)
    Me.Controls.Add(Me.GroupBox3)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.GroupBox1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.Name = "frmExport"
    Me.Text = "Select Settings to Export"
    Me.TopMost = True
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
    Me.GroupBox6.PerformLayout()
    Me.GroupBox7.ResumeLayout(False)
    Me.GroupBox7.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents chkZoneMaps As System.Windows.Forms.CheckBox
  Friend WithEvents chkDALMELIAMaps As System.Windows.Forms.CheckBox
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents chkProxy As System.Windows.Forms.CheckBox
  Friend WithEvents chkSecureDownloads As System.Windows.Forms.CheckBox
  Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
  Friend WithEvents chkAutoStatusCheck As System.Windows.Forms.CheckBox
  Friend WithEvents chkCheckSchedule As System.Windows.Forms.CheckBox
  Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
  Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
  Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
  Friend WithEvents chkSelectedTimeZone As System.Windows.Forms.CheckBox
  Friend WithEvents chkCounties As System.Windows.Forms.CheckBox
  Friend WithEvents chkTimelineItems As System.Windows.Forms.CheckBox
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents btnExport As System.Windows.Forms.Button
  Friend WithEvents btnSelectAll As System.Windows.Forms.Button
  Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
  Friend WithEvents chkLocalMap As System.Windows.Forms.CheckBox
  Friend WithEvents chkFullMap As System.Windows.Forms.CheckBox
  Friend WithEvents chkDefaultBasins As System.Windows.Forms.CheckBox
End Class
