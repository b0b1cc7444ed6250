<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HistoricalScanForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HistoricalScanForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.AllAreasCheck = New System.Windows.Forms.CheckBox
        Me.ScanHeightList = New System.Windows.Forms.ComboBox
        Me.ScanWidthList = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.AnywhereOption = New System.Windows.Forms.RadioButton
        Me.InTargetAreaOption = New System.Windows.Forms.RadioButton
        Me.StormCat5Check = New System.Windows.Forms.CheckBox
        Me.StormCat4Check = New System.Windows.Forms.CheckBox
        Me.StormCat3Check = New System.Windows.Forms.CheckBox
        Me.StormCat2Check = New System.Windows.Forms.CheckBox
        Me.StormCat1Check = New System.Windows.Forms.CheckBox
        Me.StormCatTSCheck = New System.Windows.Forms.CheckBox
        Me.AllMonthsCheck = New System.Windows.Forms.CheckBox
        Me.AllYearsCheck = New System.Windows.Forms.CheckBox
        Me.ScanMonthToList = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.ScanMonthFromList = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.ScanYearToList = New System.Windows.Forms.ComboBox
        Me.ScanYearFromList = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.StormNameText = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ResultsList = New System.Windows.Forms.CheckedListBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.ClearAllBtn = New System.Windows.Forms.Button
        Me.MarkAllBtn = New System.Windows.Forms.Button
        Me.ScanSelectedLabel = New System.Windows.Forms.Label
        Me.ScanResultsLabel = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.ScanExecuteBtn = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.StormNameCheck = New System.Windows.Forms.CheckBox
        Me.ColorsCheck = New System.Windows.Forms.CheckBox
        Me.LinesWithBoxesOption = New System.Windows.Forms.RadioButton
        Me.LinesOnlyOption = New System.Windows.Forms.RadioButton
        Me.DisplayTrackBtn = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.AtlanticBasinButton = New System.Windows.Forms.RadioButton
        Me.EastPacBasinButton = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.AllAreasCheck)
        Me.GroupBox1.Controls.Add(Me.ScanHeightList)
        Me.GroupBox1.Controls.Add(Me.ScanWidthList)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 29)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(232, 97)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "1.   Target Area Dimensions"
        '
        'AllAreasCheck
        '
        Me.AllAreasCheck.AutoSize = True
        Me.AllAreasCheck.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllAreasCheck.Location = New System.Drawing.Point(173, 32)
        Me.AllAreasCheck.Name = "AllAreasCheck"
        Me.AllAreasCheck.Size = New System.Drawing.Size(57, 30)
        Me.AllAreasCheck.TabIndex = 5
        Me.AllAreasCheck.Text = "ALL of" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Basin"
        Me.AllAreasCheck.UseVisualStyleBackColor = True
        '
        'ScanHeightList
        '
        Me.ScanHeightList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScanHeightList.FormattingEnabled = True
        Me.ScanHeightList.Location = New System.Drawing.Point(47, 49)
        Me.ScanHeightList.Name = "ScanHeightList"
        Me.ScanHeightList.Size = New System.Drawing.Size(124, 21)
        Me.ScanHeightList.TabIndex = 4
        '
        'ScanWidthList
        '
        Me.ScanWidthList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScanWidthList.FormattingEnabled = True
        Me.ScanWidthList.Location = New System.Drawing.Point(46, 23)
        Me.ScanWidthList.Name = "ScanWidthList"
        Me.ScanWidthList.Size = New System.Drawing.Size(125, 21)
        Me.ScanWidthList.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(6, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(181, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "CLICK on Map to position Area"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Height"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(4, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Width"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.AnywhereOption)
        Me.GroupBox2.Controls.Add(Me.InTargetAreaOption)
        Me.GroupBox2.Controls.Add(Me.StormCat5Check)
        Me.GroupBox2.Controls.Add(Me.StormCat4Check)
        Me.GroupBox2.Controls.Add(Me.StormCat3Check)
        Me.GroupBox2.Controls.Add(Me.StormCat2Check)
        Me.GroupBox2.Controls.Add(Me.StormCat1Check)
        Me.GroupBox2.Controls.Add(Me.StormCatTSCheck)
        Me.GroupBox2.Controls.Add(Me.AllMonthsCheck)
        Me.GroupBox2.Controls.Add(Me.AllYearsCheck)
        Me.GroupBox2.Controls.Add(Me.ScanMonthToList)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.ScanMonthFromList)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.ScanYearToList)
        Me.GroupBox2.Controls.Add(Me.ScanYearFromList)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 132)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(232, 179)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "2.    Set Parameters..."
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(6, 154)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(62, 13)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "Reached in"
        '
        'AnywhereOption
        '
        Me.AnywhereOption.AutoSize = True
        Me.AnywhereOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AnywhereOption.Location = New System.Drawing.Point(158, 152)
        Me.AnywhereOption.Name = "AnywhereOption"
        Me.AnywhereOption.Size = New System.Drawing.Size(72, 17)
        Me.AnywhereOption.TabIndex = 18
        Me.AnywhereOption.TabStop = True
        Me.AnywhereOption.Text = "Anywhere"
        Me.AnywhereOption.UseVisualStyleBackColor = True
        '
        'InTargetAreaOption
        '
        Me.InTargetAreaOption.AutoSize = True
        Me.InTargetAreaOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InTargetAreaOption.Location = New System.Drawing.Point(75, 152)
        Me.InTargetAreaOption.Name = "InTargetAreaOption"
        Me.InTargetAreaOption.Size = New System.Drawing.Size(81, 17)
        Me.InTargetAreaOption.TabIndex = 17
        Me.InTargetAreaOption.TabStop = True
        Me.InTargetAreaOption.Text = "Target Area"
        Me.InTargetAreaOption.UseVisualStyleBackColor = True
        '
        'StormCat5Check
        '
        Me.StormCat5Check.AutoSize = True
        Me.StormCat5Check.Location = New System.Drawing.Point(196, 129)
        Me.StormCat5Check.Name = "StormCat5Check"
        Me.StormCat5Check.Size = New System.Drawing.Size(35, 20)
        Me.StormCat5Check.TabIndex = 16
        Me.StormCat5Check.Text = "5"
        Me.StormCat5Check.UseVisualStyleBackColor = True
        '
        'StormCat4Check
        '
        Me.StormCat4Check.AutoSize = True
        Me.StormCat4Check.Location = New System.Drawing.Point(162, 129)
        Me.StormCat4Check.Name = "StormCat4Check"
        Me.StormCat4Check.Size = New System.Drawing.Size(35, 20)
        Me.StormCat4Check.TabIndex = 15
        Me.StormCat4Check.Text = "4"
        Me.StormCat4Check.UseVisualStyleBackColor = True
        '
        'StormCat3Check
        '
        Me.StormCat3Check.AutoSize = True
        Me.StormCat3Check.Location = New System.Drawing.Point(126, 129)
        Me.StormCat3Check.Name = "StormCat3Check"
        Me.StormCat3Check.Size = New System.Drawing.Size(35, 20)
        Me.StormCat3Check.TabIndex = 14
        Me.StormCat3Check.Text = "3"
        Me.StormCat3Check.UseVisualStyleBackColor = True
        '
        'StormCat2Check
        '
        Me.StormCat2Check.AutoSize = True
        Me.StormCat2Check.Location = New System.Drawing.Point(91, 129)
        Me.StormCat2Check.Name = "StormCat2Check"
        Me.StormCat2Check.Size = New System.Drawing.Size(35, 20)
        Me.StormCat2Check.TabIndex = 13
        Me.StormCat2Check.Text = "2"
        Me.StormCat2Check.UseVisualStyleBackColor = True
        '
        'StormCat1Check
        '
        Me.StormCat1Check.AutoSize = True
        Me.StormCat1Check.Location = New System.Drawing.Point(56, 129)
        Me.StormCat1Check.Name = "StormCat1Check"
        Me.StormCat1Check.Size = New System.Drawing.Size(35, 20)
        Me.StormCat1Check.TabIndex = 12
        Me.StormCat1Check.Text = "1"
        Me.StormCat1Check.UseVisualStyleBackColor = True
        '
        'StormCatTSCheck
        '
        Me.StormCatTSCheck.AutoSize = True
        Me.StormCatTSCheck.Location = New System.Drawing.Point(9, 129)
        Me.StormCatTSCheck.Name = "StormCatTSCheck"
        Me.StormCatTSCheck.Size = New System.Drawing.Size(47, 20)
        Me.StormCatTSCheck.TabIndex = 11
        Me.StormCatTSCheck.Text = "TS"
        Me.StormCatTSCheck.UseVisualStyleBackColor = True
        '
        'AllMonthsCheck
        '
        Me.AllMonthsCheck.AutoSize = True
        Me.AllMonthsCheck.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllMonthsCheck.Location = New System.Drawing.Point(170, 76)
        Me.AllMonthsCheck.Name = "AllMonthsCheck"
        Me.AllMonthsCheck.Size = New System.Drawing.Size(61, 30)
        Me.AllMonthsCheck.TabIndex = 10
        Me.AllMonthsCheck.Text = "ALL" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Months"
        Me.AllMonthsCheck.UseVisualStyleBackColor = True
        '
        'AllYearsCheck
        '
        Me.AllYearsCheck.AutoSize = True
        Me.AllYearsCheck.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllYearsCheck.Location = New System.Drawing.Point(170, 30)
        Me.AllYearsCheck.Name = "AllYearsCheck"
        Me.AllYearsCheck.Size = New System.Drawing.Size(53, 30)
        Me.AllYearsCheck.TabIndex = 9
        Me.AllYearsCheck.Text = "ALL" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Years"
        Me.AllYearsCheck.UseVisualStyleBackColor = True
        '
        'ScanMonthToList
        '
        Me.ScanMonthToList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ScanMonthToList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScanMonthToList.FormattingEnabled = True
        Me.ScanMonthToList.Location = New System.Drawing.Point(100, 80)
        Me.ScanMonthToList.Name = "ScanMonthToList"
        Me.ScanMonthToList.Size = New System.Drawing.Size(63, 21)
        Me.ScanMonthToList.TabIndex = 8
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(79, 83)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(21, 16)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "to"
        '
        'ScanMonthFromList
        '
        Me.ScanMonthFromList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ScanMonthFromList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScanMonthFromList.FormattingEnabled = True
        Me.ScanMonthFromList.Location = New System.Drawing.Point(9, 80)
        Me.ScanMonthFromList.Name = "ScanMonthFromList"
        Me.ScanMonthFromList.Size = New System.Drawing.Size(69, 21)
        Me.ScanMonthFromList.TabIndex = 6
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(79, 38)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(21, 16)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "to"
        '
        'ScanYearToList
        '
        Me.ScanYearToList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ScanYearToList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScanYearToList.FormattingEnabled = True
        Me.ScanYearToList.Location = New System.Drawing.Point(100, 35)
        Me.ScanYearToList.Name = "ScanYearToList"
        Me.ScanYearToList.Size = New System.Drawing.Size(63, 21)
        Me.ScanYearToList.TabIndex = 4
        '
        'ScanYearFromList
        '
        Me.ScanYearFromList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ScanYearFromList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScanYearFromList.FormattingEnabled = True
        Me.ScanYearFromList.Location = New System.Drawing.Point(9, 35)
        Me.ScanYearFromList.Name = "ScanYearFromList"
        Me.ScanYearFromList.Size = New System.Drawing.Size(69, 21)
        Me.ScanYearFromList.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(6, 113)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(180, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Max SS Category Reached by Storm"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(6, 65)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Range of Months"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(6, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Range of Years"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(34, 322)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(164, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "OR...Scan by Storm Name ONLY"
        '
        'StormNameText
        '
        Me.StormNameText.Location = New System.Drawing.Point(52, 338)
        Me.StormNameText.Name = "StormNameText"
        Me.StormNameText.Size = New System.Drawing.Size(123, 20)
        Me.StormNameText.TabIndex = 3
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ResultsList)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.ClearAllBtn)
        Me.GroupBox3.Controls.Add(Me.MarkAllBtn)
        Me.GroupBox3.Controls.Add(Me.ScanSelectedLabel)
        Me.GroupBox3.Controls.Add(Me.ScanResultsLabel)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.ScanExecuteBtn)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(259, 29)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(236, 199)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "3.   Run The Scan"
        '
        'ResultsList
        '
        Me.ResultsList.CheckOnClick = True
        Me.ResultsList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultsList.FormattingEnabled = True
        Me.ResultsList.Location = New System.Drawing.Point(13, 65)
        Me.ResultsList.Name = "ResultsList"
        Me.ResultsList.Size = New System.Drawing.Size(208, 79)
        Me.ResultsList.TabIndex = 8
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(23, 180)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(190, 13)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "Select Items from List Above to Display"
        '
        'ClearAllBtn
        '
        Me.ClearAllBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClearAllBtn.Location = New System.Drawing.Point(126, 150)
        Me.ClearAllBtn.Name = "ClearAllBtn"
        Me.ClearAllBtn.Size = New System.Drawing.Size(63, 22)
        Me.ClearAllBtn.TabIndex = 6
        Me.ClearAllBtn.Text = "&Clear All"
        Me.ClearAllBtn.UseVisualStyleBackColor = True
        '
        'MarkAllBtn
        '
        Me.MarkAllBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MarkAllBtn.Location = New System.Drawing.Point(47, 150)
        Me.MarkAllBtn.Name = "MarkAllBtn"
        Me.MarkAllBtn.Size = New System.Drawing.Size(63, 22)
        Me.MarkAllBtn.TabIndex = 5
        Me.MarkAllBtn.Text = "&Mark All"
        Me.MarkAllBtn.UseVisualStyleBackColor = True
        '
        'ScanSelectedLabel
        '
        Me.ScanSelectedLabel.AutoSize = True
        Me.ScanSelectedLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScanSelectedLabel.Location = New System.Drawing.Point(148, 49)
        Me.ScanSelectedLabel.Name = "ScanSelectedLabel"
        Me.ScanSelectedLabel.Size = New System.Drawing.Size(0, 13)
        Me.ScanSelectedLabel.TabIndex = 3
        '
        'ScanResultsLabel
        '
        Me.ScanResultsLabel.AutoSize = True
        Me.ScanResultsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScanResultsLabel.Location = New System.Drawing.Point(88, 49)
        Me.ScanResultsLabel.Name = "ScanResultsLabel"
        Me.ScanResultsLabel.Size = New System.Drawing.Size(0, 13)
        Me.ScanResultsLabel.TabIndex = 2
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(6, 49)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(76, 13)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Results  --->"
        '
        'ScanExecuteBtn
        '
        Me.ScanExecuteBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScanExecuteBtn.Location = New System.Drawing.Point(62, 21)
        Me.ScanExecuteBtn.Name = "ScanExecuteBtn"
        Me.ScanExecuteBtn.Size = New System.Drawing.Size(112, 24)
        Me.ScanExecuteBtn.TabIndex = 0
        Me.ScanExecuteBtn.Text = "&Execute Scan"
        Me.ScanExecuteBtn.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.StormNameCheck)
        Me.GroupBox4.Controls.Add(Me.ColorsCheck)
        Me.GroupBox4.Controls.Add(Me.LinesWithBoxesOption)
        Me.GroupBox4.Controls.Add(Me.LinesOnlyOption)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(263, 237)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(231, 89)
        Me.GroupBox4.TabIndex = 5
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "4.   Set Display Options..."
        '
        'StormNameCheck
        '
        Me.StormNameCheck.AutoSize = True
        Me.StormNameCheck.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StormNameCheck.Location = New System.Drawing.Point(16, 65)
        Me.StormNameCheck.Name = "StormNameCheck"
        Me.StormNameCheck.Size = New System.Drawing.Size(133, 17)
        Me.StormNameCheck.TabIndex = 3
        Me.StormNameCheck.Text = "Show storm name tags"
        Me.StormNameCheck.UseVisualStyleBackColor = True
        '
        'ColorsCheck
        '
        Me.ColorsCheck.AutoSize = True
        Me.ColorsCheck.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorsCheck.Location = New System.Drawing.Point(16, 45)
        Me.ColorsCheck.Name = "ColorsCheck"
        Me.ColorsCheck.Size = New System.Drawing.Size(155, 17)
        Me.ColorsCheck.TabIndex = 2
        Me.ColorsCheck.Text = "Color lines to show intensity"
        Me.ColorsCheck.UseVisualStyleBackColor = True
        '
        'LinesWithBoxesOption
        '
        Me.LinesWithBoxesOption.AutoSize = True
        Me.LinesWithBoxesOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinesWithBoxesOption.Location = New System.Drawing.Point(106, 21)
        Me.LinesWithBoxesOption.Name = "LinesWithBoxesOption"
        Me.LinesWithBoxesOption.Size = New System.Drawing.Size(112, 17)
        Me.LinesWithBoxesOption.TabIndex = 1
        Me.LinesWithBoxesOption.TabStop = True
        Me.LinesWithBoxesOption.Text = "Lines w/6hr boxes"
        Me.LinesWithBoxesOption.UseVisualStyleBackColor = True
        '
        'LinesOnlyOption
        '
        Me.LinesOnlyOption.AutoSize = True
        Me.LinesOnlyOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinesOnlyOption.Location = New System.Drawing.Point(15, 21)
        Me.LinesOnlyOption.Name = "LinesOnlyOption"
        Me.LinesOnlyOption.Size = New System.Drawing.Size(74, 17)
        Me.LinesOnlyOption.TabIndex = 0
        Me.LinesOnlyOption.TabStop = True
        Me.LinesOnlyOption.Text = "Lines Only"
        Me.LinesOnlyOption.UseVisualStyleBackColor = True
        '
        'DisplayTrackBtn
        '
        Me.DisplayTrackBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisplayTrackBtn.Location = New System.Drawing.Point(390, 331)
        Me.DisplayTrackBtn.Name = "DisplayTrackBtn"
        Me.DisplayTrackBtn.Size = New System.Drawing.Size(104, 28)
        Me.DisplayTrackBtn.TabIndex = 6
        Me.DisplayTrackBtn.Text = "&Display Tracks"
        Me.DisplayTrackBtn.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelBtn.Location = New System.Drawing.Point(263, 332)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(111, 27)
        Me.CancelBtn.TabIndex = 7
        Me.CancelBtn.Text = "Cancel / E&xit"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'AtlanticBasinButton
        '
        Me.AtlanticBasinButton.AutoSize = True
        Me.AtlanticBasinButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AtlanticBasinButton.Location = New System.Drawing.Point(17, 6)
        Me.AtlanticBasinButton.Name = "AtlanticBasinButton"
        Me.AtlanticBasinButton.Size = New System.Drawing.Size(103, 17)
        Me.AtlanticBasinButton.TabIndex = 8
        Me.AtlanticBasinButton.TabStop = True
        Me.AtlanticBasinButton.Text = "Atlantic Basin"
        Me.AtlanticBasinButton.UseVisualStyleBackColor = True
        '
        'EastPacBasinButton
        '
        Me.EastPacBasinButton.AutoSize = True
        Me.EastPacBasinButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EastPacBasinButton.Location = New System.Drawing.Point(128, 6)
        Me.EastPacBasinButton.Name = "EastPacBasinButton"
        Me.EastPacBasinButton.Size = New System.Drawing.Size(128, 17)
        Me.EastPacBasinButton.TabIndex = 9
        Me.EastPacBasinButton.TabStop = True
        Me.EastPacBasinButton.Text = "East Pacific Basin"
        Me.EastPacBasinButton.UseVisualStyleBackColor = True
        '
        'HistoricalScanForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(507, 370)
        Me.Controls.Add(Me.EastPacBasinButton)
        Me.Controls.Add(Me.AtlanticBasinButton)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.DisplayTrackBtn)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.StormNameText)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "HistoricalScanForm"
        Me.Text = "Historical Track Scan Setup"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ScanHeightList As System.Windows.Forms.ComboBox
    Friend WithEvents ScanWidthList As System.Windows.Forms.ComboBox
    Friend WithEvents AllAreasCheck As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ScanYearToList As System.Windows.Forms.ComboBox
    Friend WithEvents ScanYearFromList As System.Windows.Forms.ComboBox
    Friend WithEvents AllYearsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ScanMonthToList As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ScanMonthFromList As System.Windows.Forms.ComboBox
    Friend WithEvents StormCat1Check As System.Windows.Forms.CheckBox
    Friend WithEvents StormCatTSCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AllMonthsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents StormCat5Check As System.Windows.Forms.CheckBox
    Friend WithEvents StormCat4Check As System.Windows.Forms.CheckBox
    Friend WithEvents StormCat3Check As System.Windows.Forms.CheckBox
    Friend WithEvents StormCat2Check As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents AnywhereOption As System.Windows.Forms.RadioButton
    Friend WithEvents InTargetAreaOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents StormNameText As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ScanExecuteBtn As System.Windows.Forms.Button
    Friend WithEvents ScanSelectedLabel As System.Windows.Forms.Label
    Friend WithEvents ScanResultsLabel As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ClearAllBtn As System.Windows.Forms.Button
    Friend WithEvents MarkAllBtn As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ColorsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents LinesWithBoxesOption As System.Windows.Forms.RadioButton
    Friend WithEvents LinesOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents StormNameCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DisplayTrackBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents ResultsList As System.Windows.Forms.CheckedListBox
    Friend WithEvents AtlanticBasinButton As System.Windows.Forms.RadioButton
    Friend WithEvents EastPacBasinButton As System.Windows.Forms.RadioButton
End Class
