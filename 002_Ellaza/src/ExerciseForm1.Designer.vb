<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExerciseForm1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExerciseForm1))
        Me.MonthList = New System.Windows.Forms.ComboBox()
        Me.DateList = New System.Windows.Forms.ComboBox()
        Me.YearList = New System.Windows.Forms.ComboBox()
        Me.TimeList = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.LatText = New System.Windows.Forms.TextBox()
        Me.LonText = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NextBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'MonthList
        '
        Me.MonthList.FormattingEnabled = True
        Me.MonthList.Location = New System.Drawing.Point(12, 27)
        Me.MonthList.Name = "MonthList"
        Me.MonthList.Size = New System.Drawing.Size(55, 21)
        Me.MonthList.TabIndex = 0
        '
        'DateList
        '
        Me.DateList.FormattingEnabled = True
        Me.DateList.Location = New System.Drawing.Point(76, 27)
        Me.DateList.Name = "DateList"
        Me.DateList.Size = New System.Drawing.Size(50, 21)
        Me.DateList.TabIndex = 1
        '
        'YearList
        '
        Me.YearList.FormattingEnabled = True
        Me.YearList.Location = New System.Drawing.Point(135, 27)
        Me.YearList.Name = "YearList"
        Me.YearList.Size = New System.Drawing.Size(56, 21)
        Me.YearList.TabIndex = 2
        '
        'TimeList
        '
        Me.TimeList.FormattingEnabled = True
        Me.TimeList.Location = New System.Drawing.Point(202, 27)
        Me.TimeList.Name = "TimeList"
        Me.TimeList.Size = New System.Drawing.Size(152, 21)
        Me.TimeList.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(310, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "STEP 1 - Pick the Date / Time of the FIRST Advisory"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(377, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(276, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Select the Location of Storm at FIRST Advisory"
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(12, 68)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(98, 30)
        Me.CancelBtn.TabIndex = 6
        Me.CancelBtn.Text = "&Cancel Wizard"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'LatText
        '
        Me.LatText.HideSelection = False
        Me.LatText.Location = New System.Drawing.Point(556, 27)
        Me.LatText.Name = "LatText"
        Me.LatText.Size = New System.Drawing.Size(42, 20)
        Me.LatText.TabIndex = 7
        '
        'LonText
        '
        Me.LonText.HideSelection = False
        Me.LonText.Location = New System.Drawing.Point(608, 27)
        Me.LonText.Name = "LonText"
        Me.LonText.Size = New System.Drawing.Size(46, 20)
        Me.LonText.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(552, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Latitude"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(605, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Longitude"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(376, 26)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(176, 26)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Click on the map to enter location, or manually enter in boxes --------->"
        '
        'NextBtn
        '
        Me.NextBtn.Location = New System.Drawing.Point(545, 74)
        Me.NextBtn.Name = "NextBtn"
        Me.NextBtn.Size = New System.Drawing.Size(107, 24)
        Me.NextBtn.TabIndex = 12
        Me.NextBtn.Text = "&Next  Step ----->"
        Me.NextBtn.UseVisualStyleBackColor = True
        '
        'ExerciseForm1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(660, 102)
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
        Me.Name = "ExerciseForm1"
        Me.Text = "Exercise Track Creation Wizard  (Step 1)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MonthList As System.Windows.Forms.ComboBox
    Friend WithEvents DateList As System.Windows.Forms.ComboBox
    Friend WithEvents YearList As System.Windows.Forms.ComboBox
    Friend WithEvents TimeList As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents LatText As System.Windows.Forms.TextBox
    Friend WithEvents LonText As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NextBtn As System.Windows.Forms.Button
End Class
