<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExerciseForm2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExerciseForm2))
        Me.NextBtn = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.LonText = New System.Windows.Forms.TextBox
        Me.LatText = New System.Windows.Forms.TextBox
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TimeList = New System.Windows.Forms.ComboBox
        Me.YearList = New System.Windows.Forms.ComboBox
        Me.DateList = New System.Windows.Forms.ComboBox
        Me.MonthList = New System.Windows.Forms.ComboBox
        Me.PrevBtn = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'NextBtn
        '
        Me.NextBtn.Location = New System.Drawing.Point(545, 74)
        Me.NextBtn.Name = "NextBtn"
        Me.NextBtn.Size = New System.Drawing.Size(107, 24)
        Me.NextBtn.TabIndex = 25
        Me.NextBtn.Text = "&Next  Step ----->"
        Me.NextBtn.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(376, 26)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(176, 26)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Click on the map to enter location, or manually enter in boxes --------->"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(605, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "Longitude"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(552, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Latitude"
        '
        'LonText
        '
        Me.LonText.Location = New System.Drawing.Point(608, 27)
        Me.LonText.Name = "LonText"
        Me.LonText.Size = New System.Drawing.Size(46, 20)
        Me.LonText.TabIndex = 21
        '
        'LatText
        '
        Me.LatText.Location = New System.Drawing.Point(556, 27)
        Me.LatText.Name = "LatText"
        Me.LatText.Size = New System.Drawing.Size(42, 20)
        Me.LatText.TabIndex = 20
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(12, 68)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(98, 30)
        Me.CancelBtn.TabIndex = 19
        Me.CancelBtn.Text = "&Cancel Wizard"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(377, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(271, 13)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Select the Location of Storm at LAST Advisory"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(305, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "STEP 2 - Pick the Date / Time of the LAST Advisory"
        '
        'TimeList
        '
        Me.TimeList.FormattingEnabled = True
        Me.TimeList.Location = New System.Drawing.Point(202, 27)
        Me.TimeList.Name = "TimeList"
        Me.TimeList.Size = New System.Drawing.Size(152, 21)
        Me.TimeList.TabIndex = 16
        '
        'YearList
        '
        Me.YearList.FormattingEnabled = True
        Me.YearList.Location = New System.Drawing.Point(135, 27)
        Me.YearList.Name = "YearList"
        Me.YearList.Size = New System.Drawing.Size(56, 21)
        Me.YearList.TabIndex = 15
        '
        'DateList
        '
        Me.DateList.FormattingEnabled = True
        Me.DateList.Location = New System.Drawing.Point(76, 27)
        Me.DateList.Name = "DateList"
        Me.DateList.Size = New System.Drawing.Size(50, 21)
        Me.DateList.TabIndex = 14
        '
        'MonthList
        '
        Me.MonthList.FormattingEnabled = True
        Me.MonthList.Location = New System.Drawing.Point(12, 27)
        Me.MonthList.Name = "MonthList"
        Me.MonthList.Size = New System.Drawing.Size(55, 21)
        Me.MonthList.TabIndex = 13
        '
        'PrevBtn
        '
        Me.PrevBtn.Location = New System.Drawing.Point(423, 74)
        Me.PrevBtn.Name = "PrevBtn"
        Me.PrevBtn.Size = New System.Drawing.Size(107, 24)
        Me.PrevBtn.TabIndex = 26
        Me.PrevBtn.Text = "<--- &Previous Step"
        Me.PrevBtn.UseVisualStyleBackColor = True
        '
        'ExerciseForm2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(660, 102)
        Me.Controls.Add(Me.PrevBtn)
        Me.Controls.Add(Me.NextBtn)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LonText)
        Me.Controls.Add(Me.LatText)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TimeList)
        Me.Controls.Add(Me.YearList)
        Me.Controls.Add(Me.DateList)
        Me.Controls.Add(Me.MonthList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExerciseForm2"
        Me.Text = "Exercise Track Creation Wizard  (Step 2)"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NextBtn As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LonText As System.Windows.Forms.TextBox
    Friend WithEvents LatText As System.Windows.Forms.TextBox
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TimeList As System.Windows.Forms.ComboBox
    Friend WithEvents YearList As System.Windows.Forms.ComboBox
    Friend WithEvents DateList As System.Windows.Forms.ComboBox
    Friend WithEvents MonthList As System.Windows.Forms.ComboBox
    Friend WithEvents PrevBtn As System.Windows.Forms.Button
End Class
