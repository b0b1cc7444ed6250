<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WarningsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WarningsForm))
        Me.AreasGroupBox = New System.Windows.Forms.GroupBox()
        Me.CentPacButton = New System.Windows.Forms.RadioButton()
        Me.EastPacButton = New System.Windows.Forms.RadioButton()
        Me.MexicoButton = New System.Windows.Forms.RadioButton()
        Me.CaribbeanButton = New System.Windows.Forms.RadioButton()
        Me.USBaysButton = New System.Windows.Forms.RadioButton()
        Me.USCoastButton = New System.Windows.Forms.RadioButton()
        Me.TypeGroupBox = New System.Windows.Forms.GroupBox()
        Me.TropStmWatchButton = New System.Windows.Forms.RadioButton()
        Me.TropStmWarnButton = New System.Windows.Forms.RadioButton()
        Me.HurWatchButton = New System.Windows.Forms.RadioButton()
        Me.HurWarnButton = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FromList = New System.Windows.Forms.ListBox()
        Me.ToList = New System.Windows.Forms.ListBox()
        Me.WatchWarnList = New System.Windows.Forms.ListBox()
        Me.AddToListBtn = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DeleteBtn = New System.Windows.Forms.Button()
        Me.ClearBtn = New System.Windows.Forms.Button()
        Me.RestoreBtn = New System.Windows.Forms.Button()
        Me.UseLastBtn = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.AreasGroupBox.SuspendLayout()
        Me.TypeGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'AreasGroupBox
        '
        Me.AreasGroupBox.Controls.Add(Me.CentPacButton)
        Me.AreasGroupBox.Controls.Add(Me.EastPacButton)
        Me.AreasGroupBox.Controls.Add(Me.MexicoButton)
        Me.AreasGroupBox.Controls.Add(Me.CaribbeanButton)
        Me.AreasGroupBox.Controls.Add(Me.USBaysButton)
        Me.AreasGroupBox.Controls.Add(Me.USCoastButton)
        Me.AreasGroupBox.Location = New System.Drawing.Point(12, 10)
        Me.AreasGroupBox.Name = "AreasGroupBox"
        Me.AreasGroupBox.Size = New System.Drawing.Size(555, 62)
        Me.AreasGroupBox.TabIndex = 0
        Me.AreasGroupBox.TabStop = False
        Me.AreasGroupBox.Text = "Areas"
        '
        'CentPacButton
        '
        Me.CentPacButton.AutoSize = True
        Me.CentPacButton.Location = New System.Drawing.Point(482, 19)
        Me.CentPacButton.Name = "CentPacButton"
        Me.CentPacButton.Size = New System.Drawing.Size(58, 30)
        Me.CentPacButton.TabIndex = 5
        Me.CentPacButton.TabStop = True
        Me.CentPacButton.Text = "Central" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Pacific"
        Me.CentPacButton.UseVisualStyleBackColor = True
        '
        'EastPacButton
        '
        Me.EastPacButton.AutoSize = True
        Me.EastPacButton.Location = New System.Drawing.Point(404, 19)
        Me.EastPacButton.Name = "EastPacButton"
        Me.EastPacButton.Size = New System.Drawing.Size(57, 30)
        Me.EastPacButton.TabIndex = 4
        Me.EastPacButton.TabStop = True
        Me.EastPacButton.Text = "East" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Pacific"
        Me.EastPacButton.UseVisualStyleBackColor = True
        '
        'MexicoButton
        '
        Me.MexicoButton.AutoSize = True
        Me.MexicoButton.Location = New System.Drawing.Point(284, 19)
        Me.MexicoButton.Name = "MexicoButton"
        Me.MexicoButton.Size = New System.Drawing.Size(104, 30)
        Me.MexicoButton.TabIndex = 3
        Me.MexicoButton.TabStop = True
        Me.MexicoButton.Text = "Mexico + Central" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and S. America"
        Me.MexicoButton.UseVisualStyleBackColor = True
        '
        'CaribbeanButton
        '
        Me.CaribbeanButton.AutoSize = True
        Me.CaribbeanButton.Location = New System.Drawing.Point(190, 19)
        Me.CaribbeanButton.Name = "CaribbeanButton"
        Me.CaribbeanButton.Size = New System.Drawing.Size(78, 30)
        Me.CaribbeanButton.TabIndex = 2
        Me.CaribbeanButton.TabStop = True
        Me.CaribbeanButton.Text = "Bahamas +" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Caribbean"
        Me.CaribbeanButton.UseVisualStyleBackColor = True
        '
        'USBaysButton
        '
        Me.USBaysButton.AutoSize = True
        Me.USBaysButton.Location = New System.Drawing.Point(104, 19)
        Me.USBaysButton.Name = "USBaysButton"
        Me.USBaysButton.Size = New System.Drawing.Size(75, 30)
        Me.USBaysButton.TabIndex = 1
        Me.USBaysButton.TabStop = True
        Me.USBaysButton.Text = "US Bays +" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sounds"
        Me.USBaysButton.UseVisualStyleBackColor = True
        '
        'USCoastButton
        '
        Me.USCoastButton.AutoSize = True
        Me.USCoastButton.Location = New System.Drawing.Point(19, 26)
        Me.USCoastButton.Name = "USCoastButton"
        Me.USCoastButton.Size = New System.Drawing.Size(70, 17)
        Me.USCoastButton.TabIndex = 0
        Me.USCoastButton.TabStop = True
        Me.USCoastButton.Text = "US Coast"
        Me.USCoastButton.UseVisualStyleBackColor = True
        '
        'TypeGroupBox
        '
        Me.TypeGroupBox.Controls.Add(Me.TropStmWatchButton)
        Me.TypeGroupBox.Controls.Add(Me.TropStmWarnButton)
        Me.TypeGroupBox.Controls.Add(Me.HurWatchButton)
        Me.TypeGroupBox.Controls.Add(Me.HurWarnButton)
        Me.TypeGroupBox.Location = New System.Drawing.Point(12, 92)
        Me.TypeGroupBox.Name = "TypeGroupBox"
        Me.TypeGroupBox.Size = New System.Drawing.Size(144, 156)
        Me.TypeGroupBox.TabIndex = 1
        Me.TypeGroupBox.TabStop = False
        Me.TypeGroupBox.Text = "Type ...."
        '
        'TropStmWatchButton
        '
        Me.TropStmWatchButton.AutoSize = True
        Me.TropStmWatchButton.Location = New System.Drawing.Point(15, 121)
        Me.TropStmWatchButton.Name = "TropStmWatchButton"
        Me.TropStmWatchButton.Size = New System.Drawing.Size(112, 17)
        Me.TropStmWatchButton.TabIndex = 2
        Me.TropStmWatchButton.TabStop = True
        Me.TropStmWatchButton.Text = "Trop.Storm Watch"
        Me.TropStmWatchButton.UseVisualStyleBackColor = True
        '
        'TropStmWarnButton
        '
        Me.TropStmWarnButton.AutoSize = True
        Me.TropStmWarnButton.Location = New System.Drawing.Point(15, 90)
        Me.TropStmWarnButton.Name = "TropStmWarnButton"
        Me.TropStmWarnButton.Size = New System.Drawing.Size(120, 17)
        Me.TropStmWarnButton.TabIndex = 2
        Me.TropStmWarnButton.TabStop = True
        Me.TropStmWarnButton.Text = "Trop.Storm Warning"
        Me.TropStmWarnButton.UseVisualStyleBackColor = True
        '
        'HurWatchButton
        '
        Me.HurWatchButton.AutoSize = True
        Me.HurWatchButton.Location = New System.Drawing.Point(15, 59)
        Me.HurWatchButton.Name = "HurWatchButton"
        Me.HurWatchButton.Size = New System.Drawing.Size(106, 17)
        Me.HurWatchButton.TabIndex = 2
        Me.HurWatchButton.TabStop = True
        Me.HurWatchButton.Text = "Hurricane Watch"
        Me.HurWatchButton.UseVisualStyleBackColor = True
        '
        'HurWarnButton
        '
        Me.HurWarnButton.AutoSize = True
        Me.HurWarnButton.Location = New System.Drawing.Point(15, 28)
        Me.HurWarnButton.Name = "HurWarnButton"
        Me.HurWarnButton.Size = New System.Drawing.Size(114, 17)
        Me.HurWarnButton.TabIndex = 2
        Me.HurWarnButton.TabStop = True
        Me.HurWarnButton.Text = "Hurricane Warning"
        Me.HurWarnButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(199, 82)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(229, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "From ....                                   To ...."
        '
        'FromList
        '
        Me.FromList.FormattingEnabled = True
        Me.FromList.Location = New System.Drawing.Point(162, 100)
        Me.FromList.Name = "FromList"
        Me.FromList.Size = New System.Drawing.Size(196, 147)
        Me.FromList.TabIndex = 3
        '
        'ToList
        '
        Me.ToList.FormattingEnabled = True
        Me.ToList.Location = New System.Drawing.Point(364, 101)
        Me.ToList.Name = "ToList"
        Me.ToList.Size = New System.Drawing.Size(203, 147)
        Me.ToList.TabIndex = 4
        '
        'WatchWarnList
        '
        Me.WatchWarnList.FormattingEnabled = True
        Me.WatchWarnList.Location = New System.Drawing.Point(162, 271)
        Me.WatchWarnList.Name = "WatchWarnList"
        Me.WatchWarnList.Size = New System.Drawing.Size(405, 160)
        Me.WatchWarnList.TabIndex = 5
        '
        'AddToListBtn
        '
        Me.AddToListBtn.Location = New System.Drawing.Point(12, 271)
        Me.AddToListBtn.Name = "AddToListBtn"
        Me.AddToListBtn.Size = New System.Drawing.Size(144, 31)
        Me.AddToListBtn.TabIndex = 6
        Me.AddToListBtn.Text = "&Add to List  >>>>>"
        Me.AddToListBtn.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(266, 254)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(190, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "List of Watches and Warnings  :"
        '
        'DeleteBtn
        '
        Me.DeleteBtn.Location = New System.Drawing.Point(12, 313)
        Me.DeleteBtn.Name = "DeleteBtn"
        Me.DeleteBtn.Size = New System.Drawing.Size(144, 33)
        Me.DeleteBtn.TabIndex = 8
        Me.DeleteBtn.Text = "&Delete Selected Item"
        Me.DeleteBtn.UseVisualStyleBackColor = True
        '
        'ClearBtn
        '
        Me.ClearBtn.Location = New System.Drawing.Point(12, 357)
        Me.ClearBtn.Name = "ClearBtn"
        Me.ClearBtn.Size = New System.Drawing.Size(144, 31)
        Me.ClearBtn.TabIndex = 9
        Me.ClearBtn.Text = "Delete All Items"
        Me.ClearBtn.UseVisualStyleBackColor = True
        '
        'RestoreBtn
        '
        Me.RestoreBtn.Location = New System.Drawing.Point(12, 400)
        Me.RestoreBtn.Name = "RestoreBtn"
        Me.RestoreBtn.Size = New System.Drawing.Size(144, 30)
        Me.RestoreBtn.TabIndex = 10
        Me.RestoreBtn.Text = "&Restore Original Items"
        Me.RestoreBtn.UseVisualStyleBackColor = True
        '
        'UseLastBtn
        '
        Me.UseLastBtn.Location = New System.Drawing.Point(12, 439)
        Me.UseLastBtn.Name = "UseLastBtn"
        Me.UseLastBtn.Size = New System.Drawing.Size(144, 28)
        Me.UseLastBtn.TabIndex = 11
        Me.UseLastBtn.Text = "Use &Previous Advy"
        Me.UseLastBtn.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelBtn.Location = New System.Drawing.Point(364, 437)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(80, 30)
        Me.CancelBtn.TabIndex = 12
        Me.CancelBtn.Text = "&Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKBtn.Location = New System.Drawing.Point(462, 437)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(104, 30)
        Me.OKBtn.TabIndex = 13
        Me.OKBtn.Text = "&OK / Save"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(166, 439)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(182, 26)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Note - In case of overlapping areas..." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "highest category i" & _
            "n area will show"
        '
        'WarningsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(581, 478)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.OKBtn)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.UseLastBtn)
        Me.Controls.Add(Me.RestoreBtn)
        Me.Controls.Add(Me.ClearBtn)
        Me.Controls.Add(Me.DeleteBtn)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.AddToListBtn)
        Me.Controls.Add(Me.WatchWarnList)
        Me.Controls.Add(Me.ToList)
        Me.Controls.Add(Me.FromList)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TypeGroupBox)
        Me.Controls.Add(Me.AreasGroupBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WarningsForm"
        Me.Text = "Warnings and Watches"
        Me.AreasGroupBox.ResumeLayout(False)
        Me.AreasGroupBox.PerformLayout()
        Me.TypeGroupBox.ResumeLayout(False)
        Me.TypeGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AreasGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents USBaysButton As System.Windows.Forms.RadioButton
    Friend WithEvents USCoastButton As System.Windows.Forms.RadioButton
    Friend WithEvents EastPacButton As System.Windows.Forms.RadioButton
    Friend WithEvents MexicoButton As System.Windows.Forms.RadioButton
    Friend WithEvents CaribbeanButton As System.Windows.Forms.RadioButton
    Friend WithEvents CentPacButton As System.Windows.Forms.RadioButton
    Friend WithEvents TypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TropStmWatchButton As System.Windows.Forms.RadioButton
    Friend WithEvents TropStmWarnButton As System.Windows.Forms.RadioButton
    Friend WithEvents HurWatchButton As System.Windows.Forms.RadioButton
    Friend WithEvents HurWarnButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FromList As System.Windows.Forms.ListBox
    Friend WithEvents ToList As System.Windows.Forms.ListBox
    Friend WithEvents WatchWarnList As System.Windows.Forms.ListBox
    Friend WithEvents AddToListBtn As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DeleteBtn As System.Windows.Forms.Button
    Friend WithEvents ClearBtn As System.Windows.Forms.Button
    Friend WithEvents RestoreBtn As System.Windows.Forms.Button
    Friend WithEvents UseLastBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
