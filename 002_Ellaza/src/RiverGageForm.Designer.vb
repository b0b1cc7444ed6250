<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RiverGageForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RiverGageForm))
        Me.TextBoxPopUpMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GageInfoTextBox = New System.Windows.Forms.RichTextBox()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.PrintBtn = New System.Windows.Forms.Button()
        Me.MapBtn = New System.Windows.Forms.Button()
        Me.CrestsBtn = New System.Windows.Forms.Button()
        Me.ImpactsBtn = New System.Windows.Forms.Button()
        Me.DownBtn = New System.Windows.Forms.Button()
        Me.UpBtn = New System.Windows.Forms.Button()
        Me.GraphBtn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DALMELIAPicture = New System.Windows.Forms.PictureBox()
        Me.RiverPicture = New System.Windows.Forms.PictureBox()
        Me.TextBoxPopUpMenu.SuspendLayout()
        CType(Me.DALMELIAPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RiverPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextBoxPopUpMenu
        '
        Me.TextBoxPopUpMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToClipboardToolStripMenuItem})
        Me.TextBoxPopUpMenu.Name = "TextBoxPopUpMenu"
        Me.TextBoxPopUpMenu.Size = New System.Drawing.Size(297, 28)
        '
        'CopyToClipboardToolStripMenuItem
        '
        Me.CopyToClipboardToolStripMenuItem.Name = "CopyToClipboardToolStripMenuItem"
        Me.CopyToClipboardToolStripMenuItem.Size = New System.Drawing.Size(296, 24)
        Me.CopyToClipboardToolStripMenuItem.Text = "Copy Selected Text To Clipboard"
        '
        'GageInfoTextBox
        '
        Me.GageInfoTextBox.ContextMenuStrip = Me.TextBoxPopUpMenu
        Me.GageInfoTextBox.Location = New System.Drawing.Point(275, 320)
        Me.GageInfoTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.GageInfoTextBox.Name = "GageInfoTextBox"
        Me.GageInfoTextBox.Size = New System.Drawing.Size(61, 16)
        Me.GageInfoTextBox.TabIndex = 11
        Me.GageInfoTextBox.Text = ""
        '
        'CloseBtn
        '
        Me.CloseBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseBtn.Location = New System.Drawing.Point(813, 289)
        Me.CloseBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(80, 31)
        Me.CloseBtn.TabIndex = 10
        Me.CloseBtn.Text = "&Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'PrintBtn
        '
        Me.PrintBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrintBtn.Location = New System.Drawing.Point(813, 258)
        Me.PrintBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.PrintBtn.Name = "PrintBtn"
        Me.PrintBtn.Size = New System.Drawing.Size(80, 27)
        Me.PrintBtn.TabIndex = 9
        Me.PrintBtn.Text = "&Print"
        Me.PrintBtn.UseVisualStyleBackColor = True
        '
        'MapBtn
        '
        Me.MapBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MapBtn.Location = New System.Drawing.Point(813, 222)
        Me.MapBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.MapBtn.Name = "MapBtn"
        Me.MapBtn.Size = New System.Drawing.Size(79, 27)
        Me.MapBtn.TabIndex = 8
        Me.MapBtn.Text = "&Map"
        Me.MapBtn.UseVisualStyleBackColor = True
        '
        'CrestsBtn
        '
        Me.CrestsBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CrestsBtn.Location = New System.Drawing.Point(813, 191)
        Me.CrestsBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.CrestsBtn.Name = "CrestsBtn"
        Me.CrestsBtn.Size = New System.Drawing.Size(80, 27)
        Me.CrestsBtn.TabIndex = 7
        Me.CrestsBtn.Text = "C&rests"
        Me.CrestsBtn.UseVisualStyleBackColor = True
        '
        'ImpactsBtn
        '
        Me.ImpactsBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImpactsBtn.Location = New System.Drawing.Point(813, 160)
        Me.ImpactsBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.ImpactsBtn.Name = "ImpactsBtn"
        Me.ImpactsBtn.Size = New System.Drawing.Size(80, 27)
        Me.ImpactsBtn.TabIndex = 6
        Me.ImpactsBtn.Text = "&Impacts"
        Me.ImpactsBtn.UseVisualStyleBackColor = True
        '
        'DownBtn
        '
        Me.DownBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DownBtn.Image = CType(resources.GetObject("DownBtn.Image"), System.Drawing.Image)
        Me.DownBtn.Location = New System.Drawing.Point(856, 123)
        Me.DownBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.DownBtn.Name = "DownBtn"
        Me.DownBtn.Size = New System.Drawing.Size(37, 34)
        Me.DownBtn.TabIndex = 5
        Me.DownBtn.UseVisualStyleBackColor = True
        '
        'UpBtn
        '
        Me.UpBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpBtn.Image = CType(resources.GetObject("UpBtn.Image"), System.Drawing.Image)
        Me.UpBtn.Location = New System.Drawing.Point(813, 123)
        Me.UpBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.UpBtn.Name = "UpBtn"
        Me.UpBtn.Size = New System.Drawing.Size(37, 34)
        Me.UpBtn.TabIndex = 4
        Me.UpBtn.UseVisualStyleBackColor = True
        '
        'GraphBtn
        '
        Me.GraphBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GraphBtn.Location = New System.Drawing.Point(813, 91)
        Me.GraphBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.GraphBtn.Name = "GraphBtn"
        Me.GraphBtn.Size = New System.Drawing.Size(80, 28)
        Me.GraphBtn.TabIndex = 3
        Me.GraphBtn.Text = "Graph"
        Me.GraphBtn.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(813, 49)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 34)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "   DALMELIA" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "NWS Data"
        '
        'DALMELIAPicture
        '
        Me.DALMELIAPicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DALMELIAPicture.Image = CType(resources.GetObject("DALMELIAPicture.Image"), System.Drawing.Image)
        Me.DALMELIAPicture.Location = New System.Drawing.Point(829, 9)
        Me.DALMELIAPicture.Margin = New System.Windows.Forms.Padding(4)
        Me.DALMELIAPicture.Name = "DALMELIAPicture"
        Me.DALMELIAPicture.Size = New System.Drawing.Size(32, 32)
        Me.DALMELIAPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.DALMELIAPicture.TabIndex = 1
        Me.DALMELIAPicture.TabStop = False
        '
        'RiverPicture
        '
        Me.RiverPicture.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RiverPicture.Location = New System.Drawing.Point(12, 9)
        Me.RiverPicture.Margin = New System.Windows.Forms.Padding(4)
        Me.RiverPicture.Name = "RiverPicture"
        Me.RiverPicture.Size = New System.Drawing.Size(789, 311)
        Me.RiverPicture.TabIndex = 0
        Me.RiverPicture.TabStop = False
        '
        'RiverGageForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(897, 334)
        Me.Controls.Add(Me.GageInfoTextBox)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.PrintBtn)
        Me.Controls.Add(Me.MapBtn)
        Me.Controls.Add(Me.CrestsBtn)
        Me.Controls.Add(Me.ImpactsBtn)
        Me.Controls.Add(Me.DownBtn)
        Me.Controls.Add(Me.UpBtn)
        Me.Controls.Add(Me.GraphBtn)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DALMELIAPicture)
        Me.Controls.Add(Me.RiverPicture)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RiverGageForm"
        Me.Text = "River Gages "
        Me.TopMost = True
        Me.TextBoxPopUpMenu.ResumeLayout(False)
        CType(Me.DALMELIAPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RiverPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RiverPicture As System.Windows.Forms.PictureBox
    Friend WithEvents DALMELIAPicture As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GraphBtn As System.Windows.Forms.Button
    Friend WithEvents UpBtn As System.Windows.Forms.Button
    Friend WithEvents DownBtn As System.Windows.Forms.Button
    Friend WithEvents ImpactsBtn As System.Windows.Forms.Button
    Friend WithEvents CrestsBtn As System.Windows.Forms.Button
    Friend WithEvents MapBtn As System.Windows.Forms.Button
    Friend WithEvents PrintBtn As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents GageInfoTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents TextBoxPopUpMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
