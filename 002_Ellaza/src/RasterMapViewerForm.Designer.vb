<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RasterMapViewerForm
    Inherits HurrevacBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        If Not (MyImage Is Nothing) Then
            MyImage.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RasterMapViewerForm))
        Me.MapsPictureBox = New System.Windows.Forms.PictureBox()
        Me.OriginalSizeMapButton = New System.Windows.Forms.Button()
        Me.ScaleToFitMapButton = New System.Windows.Forms.Button()
        Me.PrintButton = New System.Windows.Forms.Button()
        Me.MapsCombo = New System.Windows.Forms.ComboBox()
        Me.BackButton = New System.Windows.Forms.Button()
        Me.ForwardButton = New System.Windows.Forms.Button()
        Me.FileButton = New System.Windows.Forms.Button()
        Me.OpenMapFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ExpandButton = New System.Windows.Forms.Button()
        Me.UpButton = New System.Windows.Forms.Button()
        Me.DownButton = New System.Windows.Forms.Button()
        Me.LeftButton = New System.Windows.Forms.Button()
        Me.RightButton = New System.Windows.Forms.Button()
        CType(Me.MapsPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MapsPictureBox
        '
        Me.MapsPictureBox.Location = New System.Drawing.Point(3, 3)
        Me.MapsPictureBox.Name = "MapsPictureBox"
        Me.MapsPictureBox.Size = New System.Drawing.Size(657, 374)
        Me.MapsPictureBox.TabIndex = 0
        Me.MapsPictureBox.TabStop = False
        '
        'OriginalSizeMapButton
        '
        Me.OriginalSizeMapButton.Location = New System.Drawing.Point(82, 6)
        Me.OriginalSizeMapButton.Name = "OriginalSizeMapButton"
        Me.OriginalSizeMapButton.Size = New System.Drawing.Size(81, 24)
        Me.OriginalSizeMapButton.TabIndex = 1
        Me.OriginalSizeMapButton.Text = "&Original Size"
        Me.OriginalSizeMapButton.UseVisualStyleBackColor = True
        '
        'ScaleToFitMapButton
        '
        Me.ScaleToFitMapButton.Location = New System.Drawing.Point(177, 8)
        Me.ScaleToFitMapButton.Name = "ScaleToFitMapButton"
        Me.ScaleToFitMapButton.Size = New System.Drawing.Size(75, 23)
        Me.ScaleToFitMapButton.TabIndex = 3
        Me.ScaleToFitMapButton.Text = "&Scale to Fit"
        Me.ScaleToFitMapButton.UseVisualStyleBackColor = True
        '
        'PrintButton
        '
        Me.PrintButton.Location = New System.Drawing.Point(595, 8)
        Me.PrintButton.Name = "PrintButton"
        Me.PrintButton.Size = New System.Drawing.Size(50, 22)
        Me.PrintButton.TabIndex = 4
        Me.PrintButton.Text = "&Print"
        Me.PrintButton.UseVisualStyleBackColor = True
        '
        'MapsCombo
        '
        Me.MapsCombo.FormattingEnabled = True
        Me.MapsCombo.Location = New System.Drawing.Point(268, 9)
        Me.MapsCombo.Name = "MapsCombo"
        Me.MapsCombo.Size = New System.Drawing.Size(182, 21)
        Me.MapsCombo.TabIndex = 5
        '
        'BackButton
        '
        Me.BackButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BackButton.Location = New System.Drawing.Point(460, 7)
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Size = New System.Drawing.Size(23, 24)
        Me.BackButton.TabIndex = 6
        Me.BackButton.Text = "<"
        Me.BackButton.UseVisualStyleBackColor = True
        '
        'ForwardButton
        '
        Me.ForwardButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForwardButton.Location = New System.Drawing.Point(487, 7)
        Me.ForwardButton.Name = "ForwardButton"
        Me.ForwardButton.Size = New System.Drawing.Size(23, 24)
        Me.ForwardButton.TabIndex = 7
        Me.ForwardButton.Text = ">"
        Me.ForwardButton.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ForwardButton.UseVisualStyleBackColor = True
        '
        'FileButton
        '
        Me.FileButton.Location = New System.Drawing.Point(544, 8)
        Me.FileButton.Name = "FileButton"
        Me.FileButton.Size = New System.Drawing.Size(45, 22)
        Me.FileButton.TabIndex = 8
        Me.FileButton.Text = "&File..."
        Me.FileButton.UseVisualStyleBackColor = True
        '
        'OpenMapFileDialog
        '
        Me.OpenMapFileDialog.FileName = "OpenFileDialog1"
        '
        'Panel1
        '
        Me.Panel1.AutoScrollMargin = New System.Drawing.Size(10, 10)
        Me.Panel1.AutoSize = True
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel1.Controls.Add(Me.MapsPictureBox)
        Me.Panel1.Location = New System.Drawing.Point(12, 46)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(663, 380)
        Me.Panel1.TabIndex = 9
        '
        'ExpandButton
        '
        Me.ExpandButton.Location = New System.Drawing.Point(12, 7)
        Me.ExpandButton.Name = "ExpandButton"
        Me.ExpandButton.Size = New System.Drawing.Size(55, 23)
        Me.ExpandButton.TabIndex = 10
        Me.ExpandButton.Text = "Full Size"
        Me.ExpandButton.UseVisualStyleBackColor = True
        '
        'UpButton
        '
        Me.UpButton.Location = New System.Drawing.Point(706, 7)
        Me.UpButton.Name = "UpButton"
        Me.UpButton.Size = New System.Drawing.Size(43, 21)
        Me.UpButton.TabIndex = 11
        Me.UpButton.Text = "Up"
        Me.UpButton.UseVisualStyleBackColor = True
        '
        'DownButton
        '
        Me.DownButton.Location = New System.Drawing.Point(755, 7)
        Me.DownButton.Name = "DownButton"
        Me.DownButton.Size = New System.Drawing.Size(43, 21)
        Me.DownButton.TabIndex = 12
        Me.DownButton.Text = "Down"
        Me.DownButton.UseVisualStyleBackColor = True
        '
        'LeftButton
        '
        Me.LeftButton.Location = New System.Drawing.Point(804, 7)
        Me.LeftButton.Name = "LeftButton"
        Me.LeftButton.Size = New System.Drawing.Size(43, 20)
        Me.LeftButton.TabIndex = 13
        Me.LeftButton.Text = "Left"
        Me.LeftButton.UseVisualStyleBackColor = True
        '
        'RightButton
        '
        Me.RightButton.Location = New System.Drawing.Point(853, 7)
        Me.RightButton.Name = "RightButton"
        Me.RightButton.Size = New System.Drawing.Size(42, 20)
        Me.RightButton.TabIndex = 14
        Me.RightButton.Text = "Right"
        Me.RightButton.UseVisualStyleBackColor = True
        '
        'RasterMapViewerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(686, 440)
        Me.Controls.Add(Me.RightButton)
        Me.Controls.Add(Me.LeftButton)
        Me.Controls.Add(Me.DownButton)
        Me.Controls.Add(Me.UpButton)
        Me.Controls.Add(Me.ExpandButton)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.FileButton)
        Me.Controls.Add(Me.ForwardButton)
        Me.Controls.Add(Me.BackButton)
        Me.Controls.Add(Me.MapsCombo)
        Me.Controls.Add(Me.PrintButton)
        Me.Controls.Add(Me.ScaleToFitMapButton)
        Me.Controls.Add(Me.OriginalSizeMapButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "RasterMapViewerForm"
        Me.Text = "Ellaza  Graphics Viewer"
        Me.TopMost = True
        CType(Me.MapsPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MapsPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents OriginalSizeMapButton As System.Windows.Forms.Button
    Friend WithEvents ScaleToFitMapButton As System.Windows.Forms.Button
    Friend WithEvents PrintButton As System.Windows.Forms.Button
    Friend WithEvents MapsCombo As System.Windows.Forms.ComboBox
    Friend WithEvents BackButton As System.Windows.Forms.Button
    Friend WithEvents ForwardButton As System.Windows.Forms.Button
    Friend WithEvents FileButton As System.Windows.Forms.Button
    Friend WithEvents OpenMapFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ExpandButton As System.Windows.Forms.Button
    Friend WithEvents UpButton As System.Windows.Forms.Button
    Friend WithEvents DownButton As System.Windows.Forms.Button
    Friend WithEvents LeftButton As System.Windows.Forms.Button
    Friend WithEvents RightButton As System.Windows.Forms.Button
End Class
