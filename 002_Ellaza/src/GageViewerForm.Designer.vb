<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GageViewerForm
    Inherits HurrevacBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        If Not MyImage Is Nothing Then MyImage.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GageViewerForm))
        Me.GagePictureBox = New System.Windows.Forms.PictureBox
        Me.FullSizeMapButton = New System.Windows.Forms.Button
        Me.ScaleToFitMapButton = New System.Windows.Forms.Button
        Me.OriginalSizeMapButton = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        CType(Me.GagePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GagePictureBox
        '
        Me.GagePictureBox.Location = New System.Drawing.Point(12, 42)
        Me.GagePictureBox.Name = "GagePictureBox"
        Me.GagePictureBox.Size = New System.Drawing.Size(505, 344)
        Me.GagePictureBox.TabIndex = 0
        Me.GagePictureBox.TabStop = False
        '
        'FullSizeMapButton
        '
        Me.FullSizeMapButton.Location = New System.Drawing.Point(12, 6)
        Me.FullSizeMapButton.Name = "FullSizeMapButton"
        Me.FullSizeMapButton.Size = New System.Drawing.Size(68, 26)
        Me.FullSizeMapButton.TabIndex = 1
        Me.FullSizeMapButton.Text = "&Full Size "
        Me.FullSizeMapButton.UseVisualStyleBackColor = True
        '
        'ScaleToFitMapButton
        '
        Me.ScaleToFitMapButton.Location = New System.Drawing.Point(186, 6)
        Me.ScaleToFitMapButton.Name = "ScaleToFitMapButton"
        Me.ScaleToFitMapButton.Size = New System.Drawing.Size(108, 26)
        Me.ScaleToFitMapButton.TabIndex = 2
        Me.ScaleToFitMapButton.Text = "&Scale Map To Fit"
        Me.ScaleToFitMapButton.UseVisualStyleBackColor = True
        '
        'OriginalSizeMapButton
        '
        Me.OriginalSizeMapButton.Location = New System.Drawing.Point(90, 6)
        Me.OriginalSizeMapButton.Name = "OriginalSizeMapButton"
        Me.OriginalSizeMapButton.Size = New System.Drawing.Size(83, 26)
        Me.OriginalSizeMapButton.TabIndex = 3
        Me.OriginalSizeMapButton.Text = "&Original Size"
        Me.OriginalSizeMapButton.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(458, 6)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(59, 26)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "&Print"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'GageViewerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(531, 399)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.OriginalSizeMapButton)
        Me.Controls.Add(Me.ScaleToFitMapButton)
        Me.Controls.Add(Me.FullSizeMapButton)
        Me.Controls.Add(Me.GagePictureBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "GageViewerForm"
        Me.Text = "Hurrevac 2010 River Gage Viewer"
        Me.TopMost = True
        CType(Me.GagePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GagePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents FullSizeMapButton As System.Windows.Forms.Button
    Friend WithEvents ScaleToFitMapButton As System.Windows.Forms.Button
    Friend WithEvents OriginalSizeMapButton As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
