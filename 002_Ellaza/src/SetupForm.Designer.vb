<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetupForm))
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.SetupTabControl = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.InundationMapCountiesListBox = New System.Windows.Forms.CheckedListBox
        Me.InundationMapListBox = New System.Windows.Forms.ListBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GageMapListBox = New System.Windows.Forms.CheckedListBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.chkAutoDetectProxySettings = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.HTTPSCheckBox = New System.Windows.Forms.CheckBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.ProxyPasswordTextBox = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.ProxyUserNameTextBox = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.ProxySettingTextBox = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Label22 = New System.Windows.Forms.Label
        Me.chkWestPac = New System.Windows.Forms.CheckBox
        Me.chkSouthPac = New System.Windows.Forms.CheckBox
        Me.chkCentPac = New System.Windows.Forms.CheckBox
        Me.chkEastPac = New System.Windows.Forms.CheckBox
        Me.chkAtlantic = New System.Windows.Forms.CheckBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.RadioButton8 = New System.Windows.Forms.RadioButton
        Me.RadioButton7 = New System.Windows.Forms.RadioButton
        Me.RadioButton6 = New System.Windows.Forms.RadioButton
        Me.RadioButton5 = New System.Windows.Forms.RadioButton
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.Label16 = New System.Windows.Forms.Label
        Me.AutoStatusCheckBox = New System.Windows.Forms.CheckBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.ClearAllButton = New System.Windows.Forms.Button
        Me.CheckAllButton = New System.Windows.Forms.Button
        Me.Label25 = New System.Windows.Forms.Label
        Me.CountiesListBox = New System.Windows.Forms.CheckedListBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.StatesListBox = New System.Windows.Forms.ListBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.HrsOffsetText = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.DeleteFromListButton = New System.Windows.Forms.Button
        Me.AddToListButton = New System.Windows.Forms.Button
        Me.TimeLineGrid = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ActionTakenText = New System.Windows.Forms.TextBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.RadioButton5a = New System.Windows.Forms.RadioButton
        Me.RadioButton4a = New System.Windows.Forms.RadioButton
        Me.RadioButton3a = New System.Windows.Forms.RadioButton
        Me.RadioButton2a = New System.Windows.Forms.RadioButton
        Me.RadioButton1a = New System.Windows.Forms.RadioButton
        Me.Label27 = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.cboTimeZones = New System.Windows.Forms.ComboBox
        Me.CustomOffsetLabel = New System.Windows.Forms.Label
        Me.CustomAbbrevLabel = New System.Windows.Forms.Label
        Me.CustomOffsetText = New System.Windows.Forms.TextBox
        Me.CustomAbbrevText = New System.Windows.Forms.TextBox
        Me.CustomButton = New System.Windows.Forms.RadioButton
        Me.ListTimeRadioButton = New System.Windows.Forms.RadioButton
        Me.SystemTimeRadioButton = New System.Windows.Forms.RadioButton
        Me.Label31 = New System.Windows.Forms.Label
        Me.tpDefaultMap = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.rdoKTS = New System.Windows.Forms.RadioButton
        Me.rdoMPH = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblLocalLR = New System.Windows.Forms.Label
        Me.lblLocalUL = New System.Windows.Forms.Label
        Me.btnLocalDefault = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblFullLR = New System.Windows.Forms.Label
        Me.lblFullUL = New System.Windows.Forms.Label
        Me.btnFullSizeDefault = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SetupTimer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnExport = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnDefaultUserSettings = New System.Windows.Forms.Button
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tsStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.btnClose = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtInterval = New System.Windows.Forms.TextBox
        Me.optNautical = New System.Windows.Forms.RadioButton
        Me.optStatute = New System.Windows.Forms.RadioButton
        Me.Label13 = New System.Windows.Forms.Label
        Me.SetupTabControl.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.TimeLineGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.tpDefaultMap.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SetupTabControl
        '
        Me.SetupTabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SetupTabControl.Controls.Add(Me.TabPage1)
        Me.SetupTabControl.Controls.Add(Me.TabPage2)
        Me.SetupTabControl.Controls.Add(Me.TabPage3)
        Me.SetupTabControl.Controls.Add(Me.TabPage5)
        Me.SetupTabControl.Controls.Add(Me.TabPage6)
        Me.SetupTabControl.Controls.Add(Me.TabPage4)
        Me.SetupTabControl.Controls.Add(Me.tpDefaultMap)
        Me.SetupTabControl.Location = New System.Drawing.Point(3, 0)
        Me.SetupTabControl.Name = "SetupTabControl"
        Me.SetupTabControl.SelectedIndex = 0
        Me.SetupTabControl.Size = New System.Drawing.Size(517, 431)
        Me.SetupTabControl.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Transparent
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Label26)
        Me.TabPage1.Controls.Add(Me.InundationMapCountiesListBox)
        Me.TabPage1.Controls.Add(Me.InundationMapListBox)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.GageMapListBox)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(509, 405)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Plug-Ins"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(273, 251)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(215, 139)
        Me.Label15.TabIndex = 20
        Me.Label15.Text = resources.GetString("Label15.Text")
        Me.Label15.Visible = False
        '
        'Label26
        '
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(21, 20)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(467, 55)
        Me.Label26.TabIndex = 19
        Me.Label26.Text = resources.GetString("Label26.Text")
        '
        'InundationMapCountiesListBox
        '
        Me.InundationMapCountiesListBox.CheckOnClick = True
        Me.InundationMapCountiesListBox.FormattingEnabled = True
        Me.InundationMapCountiesListBox.Location = New System.Drawing.Point(273, 90)
        Me.InundationMapCountiesListBox.Name = "InundationMapCountiesListBox"
        Me.InundationMapCountiesListBox.Size = New System.Drawing.Size(215, 139)
        Me.InundationMapCountiesListBox.Sorted = True
        Me.InundationMapCountiesListBox.TabIndex = 18
        Me.InundationMapCountiesListBox.Visible = False
        '
        'InundationMapListBox
        '
        Me.InundationMapListBox.FormattingEnabled = True
        Me.InundationMapListBox.IntegralHeight = False
        Me.InundationMapListBox.Location = New System.Drawing.Point(21, 90)
        Me.InundationMapListBox.Name = "InundationMapListBox"
        Me.InundationMapListBox.Size = New System.Drawing.Size(200, 139)
        Me.InundationMapListBox.Sorted = True
        Me.InundationMapListBox.TabIndex = 17
        Me.InundationMapListBox.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(24, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(143, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "DALMELIA River Gage Maps"
        '
        'GageMapListBox
        '
        Me.GageMapListBox.CheckOnClick = True
        Me.GageMapListBox.FormattingEnabled = True
        Me.GageMapListBox.Location = New System.Drawing.Point(24, 91)
        Me.GageMapListBox.Name = "GageMapListBox"
        Me.GageMapListBox.Size = New System.Drawing.Size(245, 229)
        Me.GageMapListBox.Sorted = True
        Me.GageMapListBox.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(273, 75)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(118, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Counties / Parishes"
        Me.Label6.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(21, 75)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(185, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Surge / Evacuation Zone Maps"
        Me.Label5.Visible = False
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.Transparent
        Me.TabPage2.Controls.Add(Me.chkAutoDetectProxySettings)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.Label33)
        Me.TabPage2.Controls.Add(Me.HTTPSCheckBox)
        Me.TabPage2.Controls.Add(Me.Label32)
        Me.TabPage2.Controls.Add(Me.ProxyPasswordTextBox)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.ProxyUserNameTextBox)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.ProxySettingTextBox)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(509, 405)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Connection"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'chkAutoDetectProxySettings
        '
        Me.chkAutoDetectProxySettings.AutoSize = True
        Me.chkAutoDetectProxySettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoDetectProxySettings.Location = New System.Drawing.Point(24, 72)
        Me.chkAutoDetectProxySettings.Name = "chkAutoDetectProxySettings"
        Me.chkAutoDetectProxySettings.Size = New System.Drawing.Size(228, 17)
        Me.chkAutoDetectProxySettings.TabIndex = 21
        Me.chkAutoDetectProxySettings.Text = "Automatically Detect Proxy Settings"
        Me.chkAutoDetectProxySettings.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(21, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(459, 43)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(44, 334)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(420, 39)
        Me.Label33.TabIndex = 19
        Me.Label33.Text = resources.GetString("Label33.Text")
        '
        'HTTPSCheckBox
        '
        Me.HTTPSCheckBox.AutoSize = True
        Me.HTTPSCheckBox.Location = New System.Drawing.Point(26, 343)
        Me.HTTPSCheckBox.Name = "HTTPSCheckBox"
        Me.HTTPSCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.HTTPSCheckBox.TabIndex = 18
        Me.HTTPSCheckBox.UseVisualStyleBackColor = True
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(21, 316)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(223, 13)
        Me.Label32.TabIndex = 17
        Me.Label32.Text = "HTTPS Secure Downloads (if needed)"
        '
        'ProxyPasswordTextBox
        '
        Me.ProxyPasswordTextBox.Location = New System.Drawing.Point(240, 279)
        Me.ProxyPasswordTextBox.Name = "ProxyPasswordTextBox"
        Me.ProxyPasswordTextBox.Size = New System.Drawing.Size(222, 20)
        Me.ProxyPasswordTextBox.TabIndex = 9
        Me.ProxyPasswordTextBox.UseSystemPasswordChar = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(21, 282)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(202, 13)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "HTTP Proxy Password (if required)"
        '
        'ProxyUserNameTextBox
        '
        Me.ProxyUserNameTextBox.Location = New System.Drawing.Point(240, 244)
        Me.ProxyUserNameTextBox.Name = "ProxyUserNameTextBox"
        Me.ProxyUserNameTextBox.Size = New System.Drawing.Size(222, 20)
        Me.ProxyUserNameTextBox.TabIndex = 6
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(22, 247)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(204, 13)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "HTTP Proxy Username (if required)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(21, 112)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(184, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "HTTP Proxy Setting (if needed)"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(21, 132)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(432, 39)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = resources.GetString("Label8.Text")
        '
        'ProxySettingTextBox
        '
        Me.ProxySettingTextBox.Location = New System.Drawing.Point(240, 109)
        Me.ProxySettingTextBox.Name = "ProxySettingTextBox"
        Me.ProxySettingTextBox.Size = New System.Drawing.Size(222, 20)
        Me.ProxySettingTextBox.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(21, 180)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(458, 39)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = resources.GetString("Label7.Text")
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label22)
        Me.TabPage3.Controls.Add(Me.chkWestPac)
        Me.TabPage3.Controls.Add(Me.chkSouthPac)
        Me.TabPage3.Controls.Add(Me.chkCentPac)
        Me.TabPage3.Controls.Add(Me.chkEastPac)
        Me.TabPage3.Controls.Add(Me.chkAtlantic)
        Me.TabPage3.Controls.Add(Me.Label21)
        Me.TabPage3.Controls.Add(Me.Label2)
        Me.TabPage3.Controls.Add(Me.Panel1)
        Me.TabPage3.Controls.Add(Me.Label16)
        Me.TabPage3.Controls.Add(Me.AutoStatusCheckBox)
        Me.TabPage3.Controls.Add(Me.Label14)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(509, 405)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Download Schedule"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(19, 301)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(475, 86)
        Me.Label22.TabIndex = 12
        Me.Label22.Text = resources.GetString("Label22.Text")
        '
        'chkWestPac
        '
        Me.chkWestPac.AutoSize = True
        Me.chkWestPac.Location = New System.Drawing.Point(408, 270)
        Me.chkWestPac.Name = "chkWestPac"
        Me.chkWestPac.Size = New System.Drawing.Size(86, 17)
        Me.chkWestPac.TabIndex = 11
        Me.chkWestPac.Text = "West Pacific"
        Me.chkWestPac.UseVisualStyleBackColor = True
        '
        'chkSouthPac
        '
        Me.chkSouthPac.AutoSize = True
        Me.chkSouthPac.Location = New System.Drawing.Point(304, 270)
        Me.chkSouthPac.Name = "chkSouthPac"
        Me.chkSouthPac.Size = New System.Drawing.Size(89, 17)
        Me.chkSouthPac.TabIndex = 10
        Me.chkSouthPac.Text = "South Pacific"
        Me.chkSouthPac.UseVisualStyleBackColor = True
        '
        'chkCentPac
        '
        Me.chkCentPac.AutoSize = True
        Me.chkCentPac.Location = New System.Drawing.Point(195, 270)
        Me.chkCentPac.Name = "chkCentPac"
        Me.chkCentPac.Size = New System.Drawing.Size(94, 17)
        Me.chkCentPac.TabIndex = 9
        Me.chkCentPac.Text = "Central Pacific"
        Me.chkCentPac.UseVisualStyleBackColor = True
        '
        'chkEastPac
        '
        Me.chkEastPac.AutoSize = True
        Me.chkEastPac.Location = New System.Drawing.Point(98, 270)
        Me.chkEastPac.Name = "chkEastPac"
        Me.chkEastPac.Size = New System.Drawing.Size(82, 17)
        Me.chkEastPac.TabIndex = 8
        Me.chkEastPac.Text = "East Pacific"
        Me.chkEastPac.UseVisualStyleBackColor = True
        '
        'chkAtlantic
        '
        Me.chkAtlantic.AutoSize = True
        Me.chkAtlantic.Checked = True
        Me.chkAtlantic.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAtlantic.Location = New System.Drawing.Point(22, 270)
        Me.chkAtlantic.Name = "chkAtlantic"
        Me.chkAtlantic.Size = New System.Drawing.Size(61, 17)
        Me.chkAtlantic.TabIndex = 7
        Me.chkAtlantic.Text = "Atlantic"
        Me.chkAtlantic.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(19, 245)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(146, 13)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = "Default Basin Selections"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(19, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(462, 53)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RadioButton8)
        Me.Panel1.Controls.Add(Me.RadioButton7)
        Me.Panel1.Controls.Add(Me.RadioButton6)
        Me.Panel1.Controls.Add(Me.RadioButton5)
        Me.Panel1.Controls.Add(Me.RadioButton4)
        Me.Panel1.Controls.Add(Me.RadioButton3)
        Me.Panel1.Controls.Add(Me.RadioButton2)
        Me.Panel1.Controls.Add(Me.RadioButton1)
        Me.Panel1.Location = New System.Drawing.Point(19, 162)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(462, 27)
        Me.Panel1.TabIndex = 4
        '
        'RadioButton8
        '
        Me.RadioButton8.AutoSize = True
        Me.RadioButton8.Location = New System.Drawing.Point(417, 3)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.Size = New System.Drawing.Size(43, 17)
        Me.RadioButton8.TabIndex = 7
        Me.RadioButton8.Text = "3 hr"
        Me.RadioButton8.UseVisualStyleBackColor = True
        '
        'RadioButton7
        '
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Location = New System.Drawing.Point(368, 3)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Size = New System.Drawing.Size(43, 17)
        Me.RadioButton7.TabIndex = 6
        Me.RadioButton7.Text = "2 hr"
        Me.RadioButton7.UseVisualStyleBackColor = True
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(307, 3)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(55, 17)
        Me.RadioButton6.TabIndex = 5
        Me.RadioButton6.Text = "1 hour"
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(245, 3)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(56, 17)
        Me.RadioButton5.TabIndex = 4
        Me.RadioButton5.Text = "30 min"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(183, 3)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(56, 17)
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.Text = "20 min"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(121, 3)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(56, 17)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.Text = "15 min"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Location = New System.Drawing.Point(59, 3)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(56, 17)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "10 min"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(3, 3)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(50, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "5 min"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(19, 136)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(200, 13)
        Me.Label16.TabIndex = 3
        Me.Label16.Text = "Automatic Status Check Schedule"
        '
        'AutoStatusCheckBox
        '
        Me.AutoStatusCheckBox.AutoSize = True
        Me.AutoStatusCheckBox.Checked = True
        Me.AutoStatusCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoStatusCheckBox.Location = New System.Drawing.Point(185, 97)
        Me.AutoStatusCheckBox.Name = "AutoStatusCheckBox"
        Me.AutoStatusCheckBox.Size = New System.Drawing.Size(228, 17)
        Me.AutoStatusCheckBox.TabIndex = 2
        Me.AutoStatusCheckBox.Text = "Automatically check for new storm updates"
        Me.AutoStatusCheckBox.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(19, 97)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(143, 13)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Automatic Status Check"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.ClearAllButton)
        Me.TabPage5.Controls.Add(Me.CheckAllButton)
        Me.TabPage5.Controls.Add(Me.Label25)
        Me.TabPage5.Controls.Add(Me.CountiesListBox)
        Me.TabPage5.Controls.Add(Me.Label24)
        Me.TabPage5.Controls.Add(Me.StatesListBox)
        Me.TabPage5.Controls.Add(Me.Label23)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(509, 405)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Local Defaults"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'ClearAllButton
        '
        Me.ClearAllButton.Enabled = False
        Me.ClearAllButton.Location = New System.Drawing.Point(352, 126)
        Me.ClearAllButton.Name = "ClearAllButton"
        Me.ClearAllButton.Size = New System.Drawing.Size(132, 26)
        Me.ClearAllButton.TabIndex = 6
        Me.ClearAllButton.Text = "&Clear All This State"
        Me.ClearAllButton.UseVisualStyleBackColor = True
        '
        'CheckAllButton
        '
        Me.CheckAllButton.Enabled = False
        Me.CheckAllButton.Location = New System.Drawing.Point(351, 94)
        Me.CheckAllButton.Name = "CheckAllButton"
        Me.CheckAllButton.Size = New System.Drawing.Size(133, 26)
        Me.CheckAllButton.TabIndex = 5
        Me.CheckAllButton.Text = "Check &All This State"
        Me.CheckAllButton.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(178, 68)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(114, 13)
        Me.Label25.TabIndex = 4
        Me.Label25.Text = "Counties/Parishes "
        '
        'CountiesListBox
        '
        Me.CountiesListBox.CheckOnClick = True
        Me.CountiesListBox.FormattingEnabled = True
        Me.CountiesListBox.Location = New System.Drawing.Point(181, 84)
        Me.CountiesListBox.Name = "CountiesListBox"
        Me.CountiesListBox.Size = New System.Drawing.Size(150, 304)
        Me.CountiesListBox.Sorted = True
        Me.CountiesListBox.TabIndex = 3
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(21, 68)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(114, 13)
        Me.Label24.TabIndex = 2
        Me.Label24.Text = "State - (selections)"
        '
        'StatesListBox
        '
        Me.StatesListBox.FormattingEnabled = True
        Me.StatesListBox.Location = New System.Drawing.Point(24, 84)
        Me.StatesListBox.Name = "StatesListBox"
        Me.StatesListBox.Size = New System.Drawing.Size(150, 303)
        Me.StatesListBox.Sorted = True
        Me.StatesListBox.TabIndex = 1
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(21, 16)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(467, 39)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "Local Defaults are applied when you generate a report for 'Local Areas Only', or " & _
            "filter an existing report with the LOCALS ONLY button.  "
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox4)
        Me.TabPage6.Controls.Add(Me.DeleteFromListButton)
        Me.TabPage6.Controls.Add(Me.AddToListButton)
        Me.TabPage6.Controls.Add(Me.TimeLineGrid)
        Me.TabPage6.Controls.Add(Me.ActionTakenText)
        Me.TabPage6.Controls.Add(Me.Label30)
        Me.TabPage6.Controls.Add(Me.Panel3)
        Me.TabPage6.Controls.Add(Me.Label27)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(509, 405)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Timeline"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label29)
        Me.GroupBox4.Controls.Add(Me.HrsOffsetText)
        Me.GroupBox4.Controls.Add(Me.Label28)
        Me.GroupBox4.Location = New System.Drawing.Point(392, 89)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(111, 85)
        Me.GroupBox4.TabIndex = 13
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Offset"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(55, 61)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(46, 13)
        Me.Label29.TabIndex = 10
        Me.Label29.Text = "HOURS"
        '
        'HrsOffsetText
        '
        Me.HrsOffsetText.Location = New System.Drawing.Point(8, 58)
        Me.HrsOffsetText.Name = "HrsOffsetText"
        Me.HrsOffsetText.Size = New System.Drawing.Size(41, 20)
        Me.HrsOffsetText.TabIndex = 9
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(6, 16)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(103, 39)
        Me.Label28.TabIndex = 8
        Me.Label28.Text = "Time Offset in whole" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "hours ( negative for" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "hours before event )"
        '
        'DeleteFromListButton
        '
        Me.DeleteFromListButton.Location = New System.Drawing.Point(362, 370)
        Me.DeleteFromListButton.Name = "DeleteFromListButton"
        Me.DeleteFromListButton.Size = New System.Drawing.Size(137, 24)
        Me.DeleteFromListButton.TabIndex = 12
        Me.DeleteFromListButton.Text = "&Delete Selected Item"
        Me.DeleteFromListButton.UseVisualStyleBackColor = True
        '
        'AddToListButton
        '
        Me.AddToListButton.Location = New System.Drawing.Point(449, 183)
        Me.AddToListButton.Name = "AddToListButton"
        Me.AddToListButton.Size = New System.Drawing.Size(51, 24)
        Me.AddToListButton.TabIndex = 11
        Me.AddToListButton.Text = "&Add"
        Me.AddToListButton.UseVisualStyleBackColor = True
        '
        'TimeLineGrid
        '
        Me.TimeLineGrid.AllowUserToAddRows = False
        Me.TimeLineGrid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.ButtonFace
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TimeLineGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.TimeLineGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TimeLineGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4})
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle19.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle19.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle19.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.TimeLineGrid.DefaultCellStyle = DataGridViewCellStyle19
        Me.TimeLineGrid.Location = New System.Drawing.Point(11, 217)
        Me.TimeLineGrid.MultiSelect = False
        Me.TimeLineGrid.Name = "TimeLineGrid"
        Me.TimeLineGrid.ReadOnly = True
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle20.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle20.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TimeLineGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle20
        Me.TimeLineGrid.RowHeadersVisible = False
        Me.TimeLineGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.TimeLineGrid.Size = New System.Drawing.Size(488, 147)
        Me.TimeLineGrid.TabIndex = 10
        '
        'Column1
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.BottomLeft
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column1.HeaderText = "Storm Event"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 120
        '
        'Column2
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.BottomCenter
        Me.Column2.DefaultCellStyle = DataGridViewCellStyle2
        Me.Column2.HeaderText = "Offset (hours)"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 48
        '
        'Column3
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.BottomLeft
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column3.HeaderText = "Action to be taken"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 298
        '
        'Column4
        '
        Me.Column4.HeaderText = ""
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Visible = False
        Me.Column4.Width = 28
        '
        'ActionTakenText
        '
        Me.ActionTakenText.Location = New System.Drawing.Point(108, 186)
        Me.ActionTakenText.Name = "ActionTakenText"
        Me.ActionTakenText.Size = New System.Drawing.Size(332, 20)
        Me.ActionTakenText.TabIndex = 9
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(12, 189)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(94, 13)
        Me.Label30.TabIndex = 8
        Me.Label30.Text = "Action to be taken"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.RadioButton5a)
        Me.Panel3.Controls.Add(Me.RadioButton4a)
        Me.Panel3.Controls.Add(Me.RadioButton3a)
        Me.Panel3.Controls.Add(Me.RadioButton2a)
        Me.Panel3.Controls.Add(Me.RadioButton1a)
        Me.Panel3.Location = New System.Drawing.Point(11, 101)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(383, 81)
        Me.Panel3.TabIndex = 4
        '
        'RadioButton5a
        '
        Me.RadioButton5a.AutoSize = True
        Me.RadioButton5a.Location = New System.Drawing.Point(19, 46)
        Me.RadioButton5a.Name = "RadioButton5a"
        Me.RadioButton5a.Size = New System.Drawing.Size(350, 17)
        Me.RadioButton5a.TabIndex = 4
        Me.RadioButton5a.TabStop = True
        Me.RadioButton5a.Text = "Evac Decision Time (only available for counties with clearance times)"
        Me.RadioButton5a.UseVisualStyleBackColor = True
        '
        'RadioButton4a
        '
        Me.RadioButton4a.AutoSize = True
        Me.RadioButton4a.Location = New System.Drawing.Point(331, 14)
        Me.RadioButton4a.Name = "RadioButton4a"
        Me.RadioButton4a.Size = New System.Drawing.Size(43, 17)
        Me.RadioButton4a.TabIndex = 3
        Me.RadioButton4a.TabStop = True
        Me.RadioButton4a.Text = "Eye"
        Me.RadioButton4a.UseVisualStyleBackColor = True
        '
        'RadioButton3a
        '
        Me.RadioButton3a.AutoSize = True
        Me.RadioButton3a.Location = New System.Drawing.Point(219, 14)
        Me.RadioButton3a.Name = "RadioButton3a"
        Me.RadioButton3a.Size = New System.Drawing.Size(93, 17)
        Me.RadioButton3a.TabIndex = 2
        Me.RadioButton3a.TabStop = True
        Me.RadioButton3a.Text = "64 kt (74 mph)"
        Me.RadioButton3a.UseVisualStyleBackColor = True
        '
        'RadioButton2a
        '
        Me.RadioButton2a.AutoSize = True
        Me.RadioButton2a.Location = New System.Drawing.Point(122, 14)
        Me.RadioButton2a.Name = "RadioButton2a"
        Me.RadioButton2a.Size = New System.Drawing.Size(93, 17)
        Me.RadioButton2a.TabIndex = 1
        Me.RadioButton2a.TabStop = True
        Me.RadioButton2a.Text = "50 kt (58 mph)"
        Me.RadioButton2a.UseVisualStyleBackColor = True
        '
        'RadioButton1a
        '
        Me.RadioButton1a.AutoSize = True
        Me.RadioButton1a.Location = New System.Drawing.Point(19, 14)
        Me.RadioButton1a.Name = "RadioButton1a"
        Me.RadioButton1a.Size = New System.Drawing.Size(93, 17)
        Me.RadioButton1a.TabIndex = 0
        Me.RadioButton1a.TabStop = True
        Me.RadioButton1a.Text = "34 kt (39 mph)"
        Me.RadioButton1a.UseVisualStyleBackColor = True
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(15, 8)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(486, 78)
        Me.Label27.TabIndex = 3
        Me.Label27.Text = resources.GetString("Label27.Text")
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.cboTimeZones)
        Me.TabPage4.Controls.Add(Me.CustomOffsetLabel)
        Me.TabPage4.Controls.Add(Me.CustomAbbrevLabel)
        Me.TabPage4.Controls.Add(Me.CustomOffsetText)
        Me.TabPage4.Controls.Add(Me.CustomAbbrevText)
        Me.TabPage4.Controls.Add(Me.CustomButton)
        Me.TabPage4.Controls.Add(Me.ListTimeRadioButton)
        Me.TabPage4.Controls.Add(Me.SystemTimeRadioButton)
        Me.TabPage4.Controls.Add(Me.Label31)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(509, 405)
        Me.TabPage4.TabIndex = 6
        Me.TabPage4.Text = "Time Zone"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'cboTimeZones
        '
        Me.cboTimeZones.Enabled = False
        Me.cboTimeZones.FormattingEnabled = True
        Me.cboTimeZones.Location = New System.Drawing.Point(53, 122)
        Me.cboTimeZones.Name = "cboTimeZones"
        Me.cboTimeZones.Size = New System.Drawing.Size(406, 21)
        Me.cboTimeZones.TabIndex = 22
        '
        'CustomOffsetLabel
        '
        Me.CustomOffsetLabel.AutoSize = True
        Me.CustomOffsetLabel.Location = New System.Drawing.Point(102, 204)
        Me.CustomOffsetLabel.Name = "CustomOffsetLabel"
        Me.CustomOffsetLabel.Size = New System.Drawing.Size(139, 13)
        Me.CustomOffsetLabel.TabIndex = 27
        Me.CustomOffsetLabel.Text = "Time Offset from GMT(UTC)"
        '
        'CustomAbbrevLabel
        '
        Me.CustomAbbrevLabel.AutoSize = True
        Me.CustomAbbrevLabel.Location = New System.Drawing.Point(102, 178)
        Me.CustomAbbrevLabel.Name = "CustomAbbrevLabel"
        Me.CustomAbbrevLabel.Size = New System.Drawing.Size(163, 13)
        Me.CustomAbbrevLabel.TabIndex = 26
        Me.CustomAbbrevLabel.Text = "Abbreviation (Maximum 5 Letters)"
        '
        'CustomOffsetText
        '
        Me.CustomOffsetText.Enabled = False
        Me.CustomOffsetText.Location = New System.Drawing.Point(53, 201)
        Me.CustomOffsetText.Name = "CustomOffsetText"
        Me.CustomOffsetText.Size = New System.Drawing.Size(40, 20)
        Me.CustomOffsetText.TabIndex = 25
        '
        'CustomAbbrevText
        '
        Me.CustomAbbrevText.Enabled = False
        Me.CustomAbbrevText.Location = New System.Drawing.Point(53, 177)
        Me.CustomAbbrevText.MaxLength = 5
        Me.CustomAbbrevText.Name = "CustomAbbrevText"
        Me.CustomAbbrevText.Size = New System.Drawing.Size(40, 20)
        Me.CustomAbbrevText.TabIndex = 24
        '
        'CustomButton
        '
        Me.CustomButton.AutoSize = True
        Me.CustomButton.Location = New System.Drawing.Point(24, 154)
        Me.CustomButton.Name = "CustomButton"
        Me.CustomButton.Size = New System.Drawing.Size(114, 17)
        Me.CustomButton.TabIndex = 23
        Me.CustomButton.TabStop = True
        Me.CustomButton.Text = "Custom Time Zone"
        Me.CustomButton.UseVisualStyleBackColor = True
        '
        'ListTimeRadioButton
        '
        Me.ListTimeRadioButton.AutoSize = True
        Me.ListTimeRadioButton.Location = New System.Drawing.Point(24, 99)
        Me.ListTimeRadioButton.Name = "ListTimeRadioButton"
        Me.ListTimeRadioButton.Size = New System.Drawing.Size(121, 17)
        Me.ListTimeRadioButton.TabIndex = 21
        Me.ListTimeRadioButton.TabStop = True
        Me.ListTimeRadioButton.Text = "Selected Time Zone"
        Me.ListTimeRadioButton.UseVisualStyleBackColor = True
        '
        'SystemTimeRadioButton
        '
        Me.SystemTimeRadioButton.AutoSize = True
        Me.SystemTimeRadioButton.Location = New System.Drawing.Point(24, 76)
        Me.SystemTimeRadioButton.Name = "SystemTimeRadioButton"
        Me.SystemTimeRadioButton.Size = New System.Drawing.Size(113, 17)
        Me.SystemTimeRadioButton.TabIndex = 20
        Me.SystemTimeRadioButton.TabStop = True
        Me.SystemTimeRadioButton.Text = "System Time Zone"
        Me.SystemTimeRadioButton.UseVisualStyleBackColor = True
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(21, 14)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(471, 26)
        Me.Label31.TabIndex = 0
        Me.Label31.Text = "By default, Hurrevac's Time Zone is taken automatically from your system time zon" & _
            "e setting.  To use a different time zone, select from the options below."
        '
        'tpDefaultMap
        '
        Me.tpDefaultMap.Controls.Add(Me.GroupBox1)
        Me.tpDefaultMap.Controls.Add(Me.GroupBox5)
        Me.tpDefaultMap.Controls.Add(Me.Label4)
        Me.tpDefaultMap.Controls.Add(Me.Label19)
        Me.tpDefaultMap.Controls.Add(Me.PictureBox2)
        Me.tpDefaultMap.Controls.Add(Me.Label20)
        Me.tpDefaultMap.Controls.Add(Me.Label18)
        Me.tpDefaultMap.Controls.Add(Me.PictureBox1)
        Me.tpDefaultMap.Controls.Add(Me.Label17)
        Me.tpDefaultMap.Controls.Add(Me.GroupBox3)
        Me.tpDefaultMap.Controls.Add(Me.GroupBox2)
        Me.tpDefaultMap.Location = New System.Drawing.Point(4, 22)
        Me.tpDefaultMap.Name = "tpDefaultMap"
        Me.tpDefaultMap.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDefaultMap.Size = New System.Drawing.Size(509, 405)
        Me.tpDefaultMap.TabIndex = 7
        Me.tpDefaultMap.Text = "Default Map"
        Me.tpDefaultMap.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rdoKTS)
        Me.GroupBox5.Controls.Add(Me.rdoMPH)
        Me.GroupBox5.Location = New System.Drawing.Point(15, 301)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(299, 45)
        Me.GroupBox5.TabIndex = 9
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Wind Speed Setting"
        '
        'rdoKTS
        '
        Me.rdoKTS.AutoSize = True
        Me.rdoKTS.Location = New System.Drawing.Point(129, 19)
        Me.rdoKTS.Name = "rdoKTS"
        Me.rdoKTS.Size = New System.Drawing.Size(52, 17)
        Me.rdoKTS.TabIndex = 1
        Me.rdoKTS.TabStop = True
        Me.rdoKTS.Text = "Knots"
        Me.rdoKTS.UseVisualStyleBackColor = True
        '
        'rdoMPH
        '
        Me.rdoMPH.AutoSize = True
        Me.rdoMPH.Location = New System.Drawing.Point(16, 18)
        Me.rdoMPH.Name = "rdoMPH"
        Me.rdoMPH.Size = New System.Drawing.Size(64, 17)
        Me.rdoMPH.TabIndex = 0
        Me.rdoMPH.TabStop = True
        Me.rdoMPH.Text = "M. P. H."
        Me.rdoMPH.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(21, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(471, 47)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(248, 266)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(155, 13)
        Me.Label19.TabIndex = 7
        Me.Label19.Text = "button on the Hurrevac toolbar."
        '
        'PictureBox2
        '
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBox2.Enabled = False
        Me.PictureBox2.Image = My.Resources.Resources.AlignTableCellMiddleLeftJustHS
        Me.PictureBox2.Location = New System.Drawing.Point(231, 265)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(18, 18)
        Me.PictureBox2.TabIndex = 6
        Me.PictureBox2.TabStop = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(21, 266)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(214, 13)
        Me.Label20.TabIndex = 5
        Me.Label20.Text = "To access the Local map, right-click on the "
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(264, 150)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(155, 13)
        Me.Label18.TabIndex = 4
        Me.Label18.Text = "button on the Hurrevec toolbar."
        '
        'PictureBox1
        '
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBox1.Enabled = False
        Me.PictureBox1.Image = My.Resources.Resources.AlignTableCellMiddleLeftJustHS
        Me.PictureBox1.Location = New System.Drawing.Point(248, 149)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(18, 18)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(21, 150)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(231, 13)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "To access the Full Extent map, left-click on the "
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblLocalLR)
        Me.GroupBox3.Controls.Add(Me.lblLocalUL)
        Me.GroupBox3.Controls.Add(Me.btnLocalDefault)
        Me.GroupBox3.Location = New System.Drawing.Point(15, 173)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(477, 84)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Set Local Map Default"
        '
        'lblLocalLR
        '
        Me.lblLocalLR.AutoSize = True
        Me.lblLocalLR.Location = New System.Drawing.Point(237, 25)
        Me.lblLocalLR.Name = "lblLocalLR"
        Me.lblLocalLR.Size = New System.Drawing.Size(45, 13)
        Me.lblLocalLR.TabIndex = 4
        Me.lblLocalLR.Text = "Label15"
        '
        'lblLocalUL
        '
        Me.lblLocalUL.AutoSize = True
        Me.lblLocalUL.Location = New System.Drawing.Point(29, 25)
        Me.lblLocalUL.Name = "lblLocalUL"
        Me.lblLocalUL.Size = New System.Drawing.Size(45, 13)
        Me.lblLocalUL.TabIndex = 3
        Me.lblLocalUL.Text = "Label15"
        '
        'btnLocalDefault
        '
        Me.btnLocalDefault.Location = New System.Drawing.Point(157, 44)
        Me.btnLocalDefault.Name = "btnLocalDefault"
        Me.btnLocalDefault.Size = New System.Drawing.Size(162, 25)
        Me.btnLocalDefault.TabIndex = 0
        Me.btnLocalDefault.Text = "Set to Current Display"
        Me.btnLocalDefault.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblFullLR)
        Me.GroupBox2.Controls.Add(Me.lblFullUL)
        Me.GroupBox2.Controls.Add(Me.btnFullSizeDefault)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 58)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(477, 84)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Set Full Extent Map Default"
        '
        'lblFullLR
        '
        Me.lblFullLR.AutoSize = True
        Me.lblFullLR.Location = New System.Drawing.Point(237, 25)
        Me.lblFullLR.Name = "lblFullLR"
        Me.lblFullLR.Size = New System.Drawing.Size(45, 13)
        Me.lblFullLR.TabIndex = 2
        Me.lblFullLR.Text = "Label15"
        '
        'lblFullUL
        '
        Me.lblFullUL.AutoSize = True
        Me.lblFullUL.Location = New System.Drawing.Point(29, 25)
        Me.lblFullUL.Name = "lblFullUL"
        Me.lblFullUL.Size = New System.Drawing.Size(45, 13)
        Me.lblFullUL.TabIndex = 1
        Me.lblFullUL.Text = "Label15"
        '
        'btnFullSizeDefault
        '
        Me.btnFullSizeDefault.Location = New System.Drawing.Point(157, 44)
        Me.btnFullSizeDefault.Name = "btnFullSizeDefault"
        Me.btnFullSizeDefault.Size = New System.Drawing.Size(162, 25)
        Me.btnFullSizeDefault.TabIndex = 0
        Me.btnFullSizeDefault.Text = "Set to Current Display"
        Me.btnFullSizeDefault.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(355, 433)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(78, 26)
        Me.btnApply.TabIndex = 1
        Me.btnApply.Text = "&Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(440, 433)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(76, 26)
        Me.CancelBtn.TabIndex = 2
        Me.CancelBtn.Text = "&Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(3, 433)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(78, 26)
        Me.btnExport.TabIndex = 3
        Me.btnExport.Text = "&Export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(87, 433)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(78, 26)
        Me.btnImport.TabIndex = 4
        Me.btnImport.Text = "&Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnDefaultUserSettings
        '
        Me.btnDefaultUserSettings.Enabled = False
        Me.btnDefaultUserSettings.Location = New System.Drawing.Point(171, 433)
        Me.btnDefaultUserSettings.Name = "btnDefaultUserSettings"
        Me.btnDefaultUserSettings.Size = New System.Drawing.Size(36, 26)
        Me.btnDefaultUserSettings.TabIndex = 5
        Me.btnDefaultUserSettings.Text = "Default &User Settings"
        Me.btnDefaultUserSettings.UseVisualStyleBackColor = True
        Me.btnDefaultUserSettings.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 464)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(522, 22)
        Me.StatusStrip1.TabIndex = 6
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tsStatus
        '
        Me.tsStatus.Name = "tsStatus"
        Me.tsStatus.Size = New System.Drawing.Size(0, 17)
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(271, 433)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(78, 26)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "Clo&se"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.optNautical)
        Me.GroupBox1.Controls.Add(Me.optStatute)
        Me.GroupBox1.Controls.Add(Me.txtInterval)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 352)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(477, 47)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Range Marks"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(13, 22)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(80, 13)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Interval in Miles"
        '
        'txtInterval
        '
        Me.txtInterval.Location = New System.Drawing.Point(99, 19)
        Me.txtInterval.Name = "txtInterval"
        Me.txtInterval.Size = New System.Drawing.Size(62, 20)
        Me.txtInterval.TabIndex = 5
        '
        'optNautical
        '
        Me.optNautical.AutoSize = True
        Me.optNautical.Checked = True
        Me.optNautical.Location = New System.Drawing.Point(382, 20)
        Me.optNautical.Name = "optNautical"
        Me.optNautical.Size = New System.Drawing.Size(64, 17)
        Me.optNautical.TabIndex = 7
        Me.optNautical.TabStop = True
        Me.optNautical.Text = "Nautical"
        Me.optNautical.UseVisualStyleBackColor = True
        '
        'optStatute
        '
        Me.optStatute.AutoSize = True
        Me.optStatute.Location = New System.Drawing.Point(312, 20)
        Me.optStatute.Name = "optStatute"
        Me.optStatute.Size = New System.Drawing.Size(59, 17)
        Me.optStatute.TabIndex = 6
        Me.optStatute.Text = "Statute"
        Me.optStatute.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(221, 22)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(71, 13)
        Me.Label13.TabIndex = 8
        Me.Label13.Text = "Mileage Type"
        '
        'SetupForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(522, 486)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnDefaultUserSettings)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.SetupTabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "SetupForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Hurrevac Setup Form"
        Me.TopMost = True
        Me.SetupTabControl.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.TimeLineGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.tpDefaultMap.ResumeLayout(False)
        Me.tpDefaultMap.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SetupTabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents InundationMapCountiesListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents HTTPSCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents AutoStatusCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents ClearAllButton As System.Windows.Forms.Button
    Friend WithEvents CheckAllButton As System.Windows.Forms.Button
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents DeleteFromListButton As System.Windows.Forms.Button
    Friend WithEvents AddToListButton As System.Windows.Forms.Button
    Friend WithEvents TimeLineGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ActionTakenText As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton5a As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4a As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3a As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2a As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1a As System.Windows.Forms.RadioButton
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SetupTimer1 As System.Windows.Forms.Timer
    Friend WithEvents btnExport As System.Windows.Forms.Button
End Class
