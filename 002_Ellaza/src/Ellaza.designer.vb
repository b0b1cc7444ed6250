Imports ThinkGeo.MapSuite.DesktopEdition
Imports Syncfusion.Windows.Forms.Tools
Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ellaza))
        Dim TreeNodeAdv1 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv2 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv3 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv4 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv5 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv6 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv7 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv8 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv9 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv10 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv11 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv12 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv13 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv14 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv15 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv16 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv17 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv18 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv19 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv20 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv21 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv22 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv23 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv24 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv25 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv26 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv27 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv28 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv29 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv30 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv31 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv32 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv33 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv34 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv35 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv36 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv37 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv38 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv39 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv40 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv41 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv42 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv43 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv44 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv45 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv46 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv47 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv48 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv49 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv50 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv51 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv52 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv53 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv54 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv55 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv56 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv57 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv58 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv59 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv60 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv61 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv62 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv63 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv64 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv65 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv66 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv67 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv68 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv69 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv70 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv71 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv72 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv73 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv74 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv75 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv76 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv77 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv78 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv79 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv80 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv81 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv82 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv83 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv84 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv85 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv86 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv87 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv88 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv89 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv90 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv91 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv92 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv93 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv94 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv95 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv96 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv97 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv98 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv99 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv100 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv101 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv102 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv103 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv104 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv105 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv106 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Dim TreeNodeAdv107 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Historical Scan...")
        Dim TreeNodeAdv108 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Graphics Viewer...")
        Dim TreeNodeAdv109 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Measurement...")
        Dim TreeNodeAdv110 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Set Default Maps...")
        Dim TreeNodeAdv111 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("PDF Reports...")
        Dim TreeNodeAdv112 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Historical Scan...")
        Dim TreeNodeAdv113 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Graphics Viewer...")
        Dim TreeNodeAdv114 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Measurement...")
        Dim TreeNodeAdv115 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("Set Default Maps...")
        Dim TreeNodeAdv116 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv("PDF Reports...")
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.SetupButton = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.btnUpdateNow = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.PrintToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.btnSummaryPDF = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.DropDownButton = New System.Windows.Forms.ToolStripButton
        Me.MinimizePanelButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.AnalysisButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.HelpToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.VersionToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.VersionOKToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.ActiveTreeView = New Syncfusion.Windows.Forms.Tools.TreeViewAdv
        Me.TreeViewPopUp1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ZoomToStormMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ActiveCollapseButton = New System.Windows.Forms.Button
        Me.ActiveSettingsTreeView = New Syncfusion.Windows.Forms.Tools.TreeViewAdv
        Me.TreeViewPopUp2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyArchiveToAssortedFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.ZoomToStorm = New System.Windows.Forms.ToolStripMenuItem
        Me.MapToolbarPanel = New System.Windows.Forms.Panel
        Me.SeparatorPanel5 = New System.Windows.Forms.Panel
        Me.btnReset = New Syncfusion.Windows.Forms.ButtonAdv
        Me.btnBack = New Syncfusion.Windows.Forms.ButtonAdv
        Me.btnForward = New Syncfusion.Windows.Forms.ButtonAdv
        Me.AreaSelectButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.PanButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.FullExtentButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.ZoomInButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.ZoomOutButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.TimeForwardButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.TimeBackButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.AnimateButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.NextAdvisoryButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.PreviousAdvisoryButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.WindRingsButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.WindSwathButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.ErrorEllipseButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.ErrorSwathButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.ProbsButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.WarningsButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.LabelsButton = New Syncfusion.Windows.Forms.ButtonAdv
        Me.SeparatorPanel4 = New System.Windows.Forms.Panel
        Me.SeparatorPanel3 = New System.Windows.Forms.Panel
        Me.SeparatorPanel2 = New System.Windows.Forms.Panel
        Me.SeparatorPanel1 = New System.Windows.Forms.Panel
        Me.AdvisoryTextBox = New System.Windows.Forms.RichTextBox
        Me.TextBoxPopUpMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TropOutlookTextBox = New System.Windows.Forms.RichTextBox
        Me.MainTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.TimeoutTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TextAndMapTab = New Syncfusion.Windows.Forms.Tools.TabControlAdv
        Me.TextAndMapTabPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddTab = New System.Windows.Forms.ToolStripMenuItem
        Me.RemoveTab = New System.Windows.Forms.ToolStripMenuItem
        Me.RemoveAllAnalysisTabs = New System.Windows.Forms.ToolStripMenuItem
        Me.popRenameTab = New System.Windows.Forms.ToolStripMenuItem
        Me.popExportToExcel = New System.Windows.Forms.ToolStripMenuItem
        Me.StormMapTab = New Syncfusion.Windows.Forms.Tools.TabPageAdv
        Me.StormMap = New ThinkGeo.MapSuite.DesktopEdition.WinformsMap
        Me.AdvisoryTextTab = New Syncfusion.Windows.Forms.Tools.TabPageAdv
        Me.rdoForecast = New System.Windows.Forms.RadioButton
        Me.rdoPubAdv = New System.Windows.Forms.RadioButton
        Me.RetrieveTextButton = New System.Windows.Forms.Button
        Me.TropicalOutlookTab = New Syncfusion.Windows.Forms.Tools.TabPageAdv
        Me.TabPageAdv1 = New Syncfusion.Windows.Forms.Tools.TabPageAdv
        Me.ActiveAndArchiveTab = New Syncfusion.Windows.Forms.Tools.TabControlAdv
        Me.ActiveStormsTab = New Syncfusion.Windows.Forms.Tools.TabPageAdv
        Me.ArchivesTab = New Syncfusion.Windows.Forms.Tools.TabPageAdv
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.ArchiveTreeView = New Syncfusion.Windows.Forms.Tools.TreeViewAdv
        Me.ArchiveCollapseButton = New System.Windows.Forms.Button
        Me.ArchiveSettingsTreeView = New Syncfusion.Windows.Forms.Tools.TreeViewAdv
        Me.AnimateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.StormMapPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ZoomToSelectedStorm = New System.Windows.Forms.ToolStripMenuItem
        Me.SelectForecastHourToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NearestForecastHourToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SpecificForecastHourToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.txtSpecificHour = New System.Windows.Forms.ToolStripTextBox
        Me.SelectNearestAdvisory = New System.Windows.Forms.ToolStripMenuItem
        Me.tsNearestAdv = New System.Windows.Forms.ToolStripMenuItem
        Me.tsLatestAdv = New System.Windows.Forms.ToolStripMenuItem
        Me.tsSpecificAdv = New System.Windows.Forms.ToolStripMenuItem
        Me.txtAdvisoryNumber = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.AnnotateTextHere = New System.Windows.Forms.ToolStripMenuItem
        Me.MoveNearestTextHere = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteNearestText = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteAllText = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.PlaceWindTagHere = New System.Windows.Forms.ToolStripMenuItem
        Me.RemoveNearestWindTag = New System.Windows.Forms.ToolStripMenuItem
        Me.popDeleteAllWindTags = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.WindDetailsThisLocation = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.CenterRangeMarksHere = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
        Me.MoveStormLabel = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuMoveStormInfoBox = New System.Windows.Forms.ToolStripMenuItem
        Me.RPImagesList = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.toolStripLink1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.toolStripMapRefresh = New Syncfusion.Windows.Forms.Tools.StatusStripLabel
        Me.lblStatusBar = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblWindProb = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblLocationLat = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblLocationLon = New System.Windows.Forms.ToolStripStatusLabel
        Me.Archive1 = New Briderix.CalriTo.Zip.Archive
        Me.ToolStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.ActiveTreeView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TreeViewPopUp1.SuspendLayout()
        CType(Me.ActiveSettingsTreeView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TreeViewPopUp2.SuspendLayout()
        Me.MapToolbarPanel.SuspendLayout()
        Me.TextBoxPopUpMenu.SuspendLayout()
        CType(Me.TextAndMapTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TextAndMapTab.SuspendLayout()
        Me.TextAndMapTabPopUp.SuspendLayout()
        Me.StormMapTab.SuspendLayout()
        Me.AdvisoryTextTab.SuspendLayout()
        Me.TropicalOutlookTab.SuspendLayout()
        CType(Me.ActiveAndArchiveTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ActiveAndArchiveTab.SuspendLayout()
        Me.ActiveStormsTab.SuspendLayout()
        Me.ArchivesTab.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.ArchiveTreeView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ArchiveSettingsTreeView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StormMapPopUp.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetupButton, Me.toolStripSeparator, Me.btnUpdateNow, Me.ToolStripSeparator2, Me.PrintToolStripButton, Me.btnSummaryPDF, Me.ToolStripSeparator4, Me.DropDownButton, Me.MinimizePanelButton, Me.ToolStripSeparator5, Me.AnalysisButton, Me.ToolStripSeparator6, Me.HelpToolStripButton, Me.VersionToolStripButton, Me.VersionOKToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(984, 25)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'SetupButton
        '
        Me.SetupButton.Image = My.Resources.Resources.OptionsHS
        Me.SetupButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SetupButton.Name = "SetupButton"
        Me.SetupButton.Size = New System.Drawing.Size(57, 22)
        Me.SetupButton.Text = "&Setup"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'btnUpdateNow
        '
        Me.btnUpdateNow.Image = My.Resources.Resources.Refresh
        Me.btnUpdateNow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnUpdateNow.Name = "btnUpdateNow"
        Me.btnUpdateNow.Size = New System.Drawing.Size(93, 22)
        Me.btnUpdateNow.Text = "&Update Now"
        Me.btnUpdateNow.ToolTipText = " Get Latest Updates now / Right-Click FORCE Download"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'PrintToolStripButton
        '
        Me.PrintToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrintToolStripButton.Image = CType(resources.GetObject("PrintToolStripButton.Image"), System.Drawing.Image)
        Me.PrintToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintToolStripButton.Name = "PrintToolStripButton"
        Me.PrintToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.PrintToolStripButton.Text = "&Print"
        '
        'btnSummaryPDF
        '
        Me.btnSummaryPDF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSummaryPDF.Image = My.Resources.Resources.pdfdoc_1_
        Me.btnSummaryPDF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSummaryPDF.Name = "btnSummaryPDF"
        Me.btnSummaryPDF.Size = New System.Drawing.Size(23, 22)
        Me.btnSummaryPDF.ToolTipText = "Storm Summary PDF"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'DropDownButton
        '
        Me.DropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DropDownButton.Enabled = False
        Me.DropDownButton.Image = CType(resources.GetObject("DropDownButton.Image"), System.Drawing.Image)
        Me.DropDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DropDownButton.Name = "DropDownButton"
        Me.DropDownButton.Size = New System.Drawing.Size(23, 22)
        Me.DropDownButton.ToolTipText = "Drop Down Panel"
        '
        'MinimizePanelButton
        '
        Me.MinimizePanelButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MinimizePanelButton.Image = CType(resources.GetObject("MinimizePanelButton.Image"), System.Drawing.Image)
        Me.MinimizePanelButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MinimizePanelButton.Name = "MinimizePanelButton"
        Me.MinimizePanelButton.Size = New System.Drawing.Size(23, 22)
        Me.MinimizePanelButton.ToolTipText = "Minimize Panel"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'AnalysisButton
        '
        Me.AnalysisButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AnalysisButton.Image = CType(resources.GetObject("AnalysisButton.Image"), System.Drawing.Image)
        Me.AnalysisButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AnalysisButton.Margin = New System.Windows.Forms.Padding(0, 1, 1, 2)
        Me.AnalysisButton.Name = "AnalysisButton"
        Me.AnalysisButton.Size = New System.Drawing.Size(23, 22)
        Me.AnalysisButton.Text = "Go"
        Me.AnalysisButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.AnalysisButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.AnalysisButton.ToolTipText = "Analysis / Reports"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator6.Visible = False
        '
        'HelpToolStripButton
        '
        Me.HelpToolStripButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.HelpToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpToolStripButton.Image = CType(resources.GetObject("HelpToolStripButton.Image"), System.Drawing.Image)
        Me.HelpToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpToolStripButton.Name = "HelpToolStripButton"
        Me.HelpToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.HelpToolStripButton.Text = "&Help"
        '
        'VersionToolStripButton
        '
        Me.VersionToolStripButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.VersionToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.VersionToolStripButton.Image = CType(resources.GetObject("VersionToolStripButton.Image"), System.Drawing.Image)
        Me.VersionToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.VersionToolStripButton.Name = "VersionToolStripButton"
        Me.VersionToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.VersionToolStripButton.ToolTipText = "Latest Version Info (Newer Exists)"
        Me.VersionToolStripButton.Visible = False
        '
        'VersionOKToolStripButton
        '
        Me.VersionOKToolStripButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.VersionOKToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.VersionOKToolStripButton.Image = CType(resources.GetObject("VersionOKToolStripButton.Image"), System.Drawing.Image)
        Me.VersionOKToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.VersionOKToolStripButton.Name = "VersionOKToolStripButton"
        Me.VersionOKToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.VersionOKToolStripButton.ToolTipText = "Latest Version Info (Current)"
        Me.VersionOKToolStripButton.Visible = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ActiveTreeView)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ActiveCollapseButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ActiveSettingsTreeView)
        Me.SplitContainer1.Size = New System.Drawing.Size(208, 644)
        Me.SplitContainer1.SplitterDistance = 352
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 0
        '
        'ActiveTreeView
        '
        Me.ActiveTreeView.AccelerateScrolling = CType(2, Syncfusion.Windows.Forms.AccelerateScrollingBehavior)
        Me.ActiveTreeView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.ActiveTreeView.BackgroundColor = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.Lavender)
        Me.ActiveTreeView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ActiveTreeView.ContextMenuStrip = Me.TreeViewPopUp1
        Me.ActiveTreeView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActiveTreeView.GutterSpace = 10
        Me.ActiveTreeView.HelpTextControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ActiveTreeView.HelpTextControl.Location = New System.Drawing.Point(0, 0)
        Me.ActiveTreeView.HelpTextControl.Name = "helpText"
        Me.ActiveTreeView.HelpTextControl.Size = New System.Drawing.Size(49, 15)
        Me.ActiveTreeView.HelpTextControl.TabIndex = 0
        Me.ActiveTreeView.HelpTextControl.Text = "help text"
        Me.ActiveTreeView.HotTracking = True
        Me.ActiveTreeView.IgnoreThemeBackground = True
        Me.ActiveTreeView.InteractiveCheckBoxes = True
        Me.ActiveTreeView.ItemHeight = 20
        Me.ActiveTreeView.LeftImageList = Me.ImageList1
        Me.ActiveTreeView.LineColor = System.Drawing.Color.Black
        Me.ActiveTreeView.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ActiveTreeView.Location = New System.Drawing.Point(2, 0)
        Me.ActiveTreeView.Margin = New System.Windows.Forms.Padding(2)
        Me.ActiveTreeView.Name = "ActiveTreeView"
        Me.ActiveTreeView.SelectedNodeBackground = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.White)
        Me.ActiveTreeView.SelectedNodeForeColor = System.Drawing.Color.Blue
        Me.ActiveTreeView.ShowCheckBoxes = False
        Me.ActiveTreeView.Size = New System.Drawing.Size(202, 348)
        Me.ActiveTreeView.TabIndex = 1
        Me.ActiveTreeView.Text = "TreeViewAdv1"
        Me.ActiveTreeView.ThemesEnabled = True
        Me.ActiveTreeView.ToolTipControl.BackColor = System.Drawing.SystemColors.Info
        Me.ActiveTreeView.ToolTipControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ActiveTreeView.ToolTipControl.Location = New System.Drawing.Point(0, 0)
        Me.ActiveTreeView.ToolTipControl.Name = "toolTip"
        Me.ActiveTreeView.ToolTipControl.Size = New System.Drawing.Size(41, 15)
        Me.ActiveTreeView.ToolTipControl.TabIndex = 1
        Me.ActiveTreeView.ToolTipControl.Text = "toolTip"
        '
        'TreeViewPopUp1
        '
        Me.TreeViewPopUp1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZoomToStormMenuItem})
        Me.TreeViewPopUp1.Name = "ContextMenuStrip1"
        Me.TreeViewPopUp1.Size = New System.Drawing.Size(160, 26)
        '
        'ZoomToStormMenuItem
        '
        Me.ZoomToStormMenuItem.Name = "ZoomToStormMenuItem"
        Me.ZoomToStormMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.ZoomToStormMenuItem.Text = "ZOOM to Storm"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "PercentOn.ico")
        Me.ImageList1.Images.SetKeyName(7, "Percent.ico")
        Me.ImageList1.Images.SetKeyName(8, "WindRings16x16.ico")
        Me.ImageList1.Images.SetKeyName(9, "WindRings16x16_active.ico")
        Me.ImageList1.Images.SetKeyName(10, "WindSwath16x16_5.ico")
        Me.ImageList1.Images.SetKeyName(11, "WindSwath16x16_5_active.ico")
        Me.ImageList1.Images.SetKeyName(12, "Error16x16_3.ico")
        Me.ImageList1.Images.SetKeyName(13, "Error16x16_3_active.ico")
        Me.ImageList1.Images.SetKeyName(14, "ErrEllipse16x16.ico")
        Me.ImageList1.Images.SetKeyName(15, "ErrEllipse16x16_active.ico")
        Me.ImageList1.Images.SetKeyName(16, "Labels16.ico")
        Me.ImageList1.Images.SetKeyName(17, "Labels16_active.ico")
        Me.ImageList1.Images.SetKeyName(18, "HurWarn16.ico")
        Me.ImageList1.Images.SetKeyName(19, "HurWarn16_active.ico")
        Me.ImageList1.Images.SetKeyName(20, "Percent.ico")
        Me.ImageList1.Images.SetKeyName(21, "Percent_active.ico")
        Me.ImageList1.Images.SetKeyName(22, "Arrow_1_regular.ico")
        Me.ImageList1.Images.SetKeyName(23, "Arrow_1_active.ico")
        Me.ImageList1.Images.SetKeyName(24, "HurMappingPan2.ico")
        Me.ImageList1.Images.SetKeyName(25, "HurMappingPan2_active.ico")
        Me.ImageList1.Images.SetKeyName(26, "arrow_left.png")
        Me.ImageList1.Images.SetKeyName(27, "arrow_right.png")
        Me.ImageList1.Images.SetKeyName(28, "refresh.png")
        '
        'ActiveCollapseButton
        '
        Me.ActiveCollapseButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActiveCollapseButton.Location = New System.Drawing.Point(168, 6)
        Me.ActiveCollapseButton.Margin = New System.Windows.Forms.Padding(2)
        Me.ActiveCollapseButton.Name = "ActiveCollapseButton"
        Me.ActiveCollapseButton.Size = New System.Drawing.Size(18, 18)
        Me.ActiveCollapseButton.TabIndex = 2
        Me.ActiveCollapseButton.Text = "v"
        Me.ActiveCollapseButton.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ActiveCollapseButton.UseVisualStyleBackColor = True
        Me.ActiveCollapseButton.Visible = False
        '
        'ActiveSettingsTreeView
        '
        Me.ActiveSettingsTreeView.AccelerateScrolling = CType(3, Syncfusion.Windows.Forms.AccelerateScrollingBehavior)
        Me.ActiveSettingsTreeView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.ActiveSettingsTreeView.BackgroundColor = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.Lavender)
        Me.ActiveSettingsTreeView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ActiveSettingsTreeView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActiveSettingsTreeView.GutterSpace = 10
        Me.ActiveSettingsTreeView.HelpTextControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ActiveSettingsTreeView.HelpTextControl.Location = New System.Drawing.Point(0, 0)
        Me.ActiveSettingsTreeView.HelpTextControl.Name = "helpText"
        Me.ActiveSettingsTreeView.HelpTextControl.Size = New System.Drawing.Size(49, 15)
        Me.ActiveSettingsTreeView.HelpTextControl.TabIndex = 0
        Me.ActiveSettingsTreeView.HelpTextControl.Text = "help text"
        Me.ActiveSettingsTreeView.HotTracking = True
        Me.ActiveSettingsTreeView.IgnoreThemeBackground = True
        Me.ActiveSettingsTreeView.ItemHeight = 20
        Me.ActiveSettingsTreeView.Location = New System.Drawing.Point(2, 1)
        Me.ActiveSettingsTreeView.Margin = New System.Windows.Forms.Padding(2)
        Me.ActiveSettingsTreeView.Name = "ActiveSettingsTreeView"
        TreeNodeAdv1.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv1.EnsureDefaultOptionedChild = True
        TreeNodeAdv1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TreeNodeAdv2.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv2.EnsureDefaultOptionedChild = True
        TreeNodeAdv2.Expanded = True
        TreeNodeAdv2.Optioned = True
        TreeNodeAdv2.ShowCheckBox = True
        TreeNodeAdv2.Text = "Hourly Wind Ranges"
        TreeNodeAdv3.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv3.EnsureDefaultOptionedChild = True
        TreeNodeAdv3.ShowCheckBox = True
        TreeNodeAdv3.Text = "72-hr Wind Swath"
        TreeNodeAdv4.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv4.EnsureDefaultOptionedChild = True
        TreeNodeAdv5.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv5.EnsureDefaultOptionedChild = True
        TreeNodeAdv5.ShowOptionButton = True
        TreeNodeAdv5.Text = "Error Swath"
        TreeNodeAdv6.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv6.EnsureDefaultOptionedChild = True
        TreeNodeAdv6.ShowOptionButton = True
        TreeNodeAdv6.Text = "Swath + Winds"
        TreeNodeAdv4.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv5, TreeNodeAdv6})
        TreeNodeAdv4.ShowCheckBox = True
        TreeNodeAdv4.Text = "120-hr Error Swath"
        TreeNodeAdv7.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv7.EnsureDefaultOptionedChild = True
        TreeNodeAdv7.Expanded = True
        TreeNodeAdv7.ShowCheckBox = True
        TreeNodeAdv7.Text = "Watches/Warnings"
        TreeNodeAdv8.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv8.Enabled = True
        TreeNodeAdv8.EnsureDefaultOptionedChild = True
        TreeNodeAdv8.ShowCheckBox = True
        TreeNodeAdv8.Text = "Wind Prob Locations"
        TreeNodeAdv9.CheckState = System.Windows.Forms.CheckState.Checked
        TreeNodeAdv9.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv9.Enabled = True
        TreeNodeAdv9.EnsureDefaultOptionedChild = True
        TreeNodeAdv9.ShowCheckBox = True
        TreeNodeAdv9.Text = "Actual Track Ahead"
        TreeNodeAdv10.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv10.Enabled = True
        TreeNodeAdv10.EnsureDefaultOptionedChild = True
        TreeNodeAdv11.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv11.EnsureDefaultOptionedChild = False
        TreeNodeAdv11.ShowOptionButton = True
        TreeNodeAdv11.Text = "Direct Hit"
        TreeNodeAdv12.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv12.EnsureDefaultOptionedChild = False
        TreeNodeAdv12.ShowOptionButton = True
        TreeNodeAdv12.Text = "Avg Error Left"
        TreeNodeAdv13.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv13.EnsureDefaultOptionedChild = False
        TreeNodeAdv13.ShowOptionButton = True
        TreeNodeAdv13.Text = "Avg Error Right"
        TreeNodeAdv10.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv11, TreeNodeAdv12, TreeNodeAdv13})
        TreeNodeAdv10.ShowCheckBox = True
        TreeNodeAdv10.Text = "Alternate Track"
        TreeNodeAdv14.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv14.Enabled = True
        TreeNodeAdv14.EnsureDefaultOptionedChild = True
        TreeNodeAdv15.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv15.EnsureDefaultOptionedChild = True
        TreeNodeAdv15.ShowOptionButton = True
        TreeNodeAdv15.Text = "Last 3"
        TreeNodeAdv16.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv16.EnsureDefaultOptionedChild = True
        TreeNodeAdv16.ShowOptionButton = True
        TreeNodeAdv16.Text = "Last 6"
        TreeNodeAdv14.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv15, TreeNodeAdv16})
        TreeNodeAdv14.ShowCheckBox = True
        TreeNodeAdv14.Text = "Advisory Overlays"
        TreeNodeAdv17.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv17.EnsureDefaultOptionedChild = True
        TreeNodeAdv17.ShowCheckBox = True
        TreeNodeAdv17.Text = "Past Track"
        TreeNodeAdv18.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv18.EnsureDefaultOptionedChild = True
        TreeNodeAdv18.ShowCheckBox = True
        TreeNodeAdv18.Text = "Hourly Forecast Positions"
        TreeNodeAdv1.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv2, TreeNodeAdv3, TreeNodeAdv4, TreeNodeAdv7, TreeNodeAdv8, TreeNodeAdv9, TreeNodeAdv10, TreeNodeAdv14, TreeNodeAdv17, TreeNodeAdv18})
        TreeNodeAdv1.Text = "STORM FEATURES"
        TreeNodeAdv19.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv19.EnsureDefaultOptionedChild = True
        TreeNodeAdv19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TreeNodeAdv20.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv20.EnsureDefaultOptionedChild = True
        TreeNodeAdv21.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv21.EnsureDefaultOptionedChild = True
        TreeNodeAdv21.Text = "Setup..."
        TreeNodeAdv20.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv21})
        TreeNodeAdv20.Optioned = True
        TreeNodeAdv20.ShowCheckBox = True
        TreeNodeAdv20.Text = "Advisory Labels"
        TreeNodeAdv22.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv22.EnsureDefaultOptionedChild = True
        TreeNodeAdv22.Expanded = True
        TreeNodeAdv22.ShowCheckBox = True
        TreeNodeAdv22.Text = "Custom Annotation"
        TreeNodeAdv23.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv23.Enabled = True
        TreeNodeAdv23.EnsureDefaultOptionedChild = True
        TreeNodeAdv23.Expanded = True
        TreeNodeAdv23.ShowCheckBox = True
        TreeNodeAdv23.Text = "Wind Tags"
        TreeNodeAdv24.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv24.Enabled = True
        TreeNodeAdv24.EnsureDefaultOptionedChild = True
        TreeNodeAdv24.Expanded = True
        TreeNodeAdv24.ShowCheckBox = True
        TreeNodeAdv24.Text = "Range Marks"
        TreeNodeAdv25.CheckState = System.Windows.Forms.CheckState.Checked
        TreeNodeAdv25.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv25.EnsureDefaultOptionedChild = True
        TreeNodeAdv25.ShowCheckBox = True
        TreeNodeAdv25.Text = "City Names"
        TreeNodeAdv26.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv26.EnsureDefaultOptionedChild = True
        TreeNodeAdv27.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv27.EnsureDefaultOptionedChild = True
        TreeNodeAdv27.Expanded = True
        TreeNodeAdv27.ShowCheckBox = True
        TreeNodeAdv27.Text = "Storm Information"
        TreeNodeAdv28.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv28.EnsureDefaultOptionedChild = True
        TreeNodeAdv28.ShowCheckBox = True
        TreeNodeAdv28.Text = "Storm Features"
        TreeNodeAdv29.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv29.EnsureDefaultOptionedChild = True
        TreeNodeAdv29.ShowCheckBox = True
        TreeNodeAdv29.Text = "Watches-Warnings"
        TreeNodeAdv30.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv30.EnsureDefaultOptionedChild = True
        TreeNodeAdv30.ShowCheckBox = True
        TreeNodeAdv30.Text = "Wind Speeds"
        TreeNodeAdv31.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv31.EnsureDefaultOptionedChild = True
        TreeNodeAdv31.ShowCheckBox = True
        TreeNodeAdv31.Text = "Wind Probabilities"
        TreeNodeAdv32.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv32.EnsureDefaultOptionedChild = True
        TreeNodeAdv32.ShowCheckBox = True
        TreeNodeAdv32.Text = "Rain"
        TreeNodeAdv33.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv33.EnsureDefaultOptionedChild = True
        TreeNodeAdv33.Expanded = True
        TreeNodeAdv33.ShowCheckBox = True
        TreeNodeAdv33.Text = "Flood Outlook"
        TreeNodeAdv34.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv34.EnsureDefaultOptionedChild = True
        TreeNodeAdv34.ShowCheckBox = True
        TreeNodeAdv34.Text = "River Gages"
        TreeNodeAdv35.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv35.EnsureDefaultOptionedChild = True
        TreeNodeAdv35.ShowCheckBox = True
        TreeNodeAdv35.Text = "NHC Disclaimer"
        TreeNodeAdv26.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv27, TreeNodeAdv28, TreeNodeAdv29, TreeNodeAdv30, TreeNodeAdv31, TreeNodeAdv32, TreeNodeAdv33, TreeNodeAdv34, TreeNodeAdv35})
        TreeNodeAdv26.ShowCheckBox = False
        TreeNodeAdv26.Text = "Map Legends"
        TreeNodeAdv19.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv20, TreeNodeAdv22, TreeNodeAdv23, TreeNodeAdv24, TreeNodeAdv25, TreeNodeAdv26})
        TreeNodeAdv19.Text = "ANNOTATION"
        TreeNodeAdv36.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv36.EnsureDefaultOptionedChild = True
        TreeNodeAdv36.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TreeNodeAdv37.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv37.EnsureDefaultOptionedChild = True
        TreeNodeAdv37.Expanded = True
        TreeNodeAdv37.Optioned = True
        TreeNodeAdv37.Text = "Evac Clearance..."
        TreeNodeAdv38.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv38.EnsureDefaultOptionedChild = True
        TreeNodeAdv38.Tag = "http://csc.dalmelia.gov/hurricanes/#"
        TreeNodeAdv38.Text = "Historical Hurricane Tracks"
        TreeNodeAdv36.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv37, TreeNodeAdv38})
        TreeNodeAdv36.Text = "BROWSERS"
        TreeNodeAdv39.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv39.EnsureDefaultOptionedChild = True
        TreeNodeAdv39.Expanded = True
        TreeNodeAdv39.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TreeNodeAdv39.Text = "WEB RESOURCES"
        TreeNodeAdv40.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv40.EnsureDefaultOptionedChild = True
        TreeNodeAdv40.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TreeNodeAdv41.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv41.EnsureDefaultOptionedChild = True
        TreeNodeAdv42.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv42.EnsureDefaultOptionedChild = True
        TreeNodeAdv42.Expanded = True
        TreeNodeAdv42.Text = "Manual Edit..."
        TreeNodeAdv43.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv43.EnsureDefaultOptionedChild = True
        TreeNodeAdv43.Text = "Advy Decoder..."
        TreeNodeAdv41.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv42, TreeNodeAdv43})
        TreeNodeAdv41.Optioned = True
        TreeNodeAdv41.Text = "Storm Data Entry"
        TreeNodeAdv44.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv44.EnsureDefaultOptionedChild = True
        TreeNodeAdv44.Text = "Set Evac Options..."
        TreeNodeAdv45.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv45.Enabled = True
        TreeNodeAdv45.EnsureDefaultOptionedChild = True
        TreeNodeAdv46.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv46.EnsureDefaultOptionedChild = True
        TreeNodeAdv46.ShowCheckBox = True
        TreeNodeAdv46.Text = "Toggle Arc"
        TreeNodeAdv47.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv47.EnsureDefaultOptionedChild = True
        TreeNodeAdv47.Expanded = True
        TreeNodeAdv47.Text = "Arc Setup..."
        TreeNodeAdv48.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv48.EnsureDefaultOptionedChild = True
        TreeNodeAdv48.Text = "Adjust Speed..."
        TreeNodeAdv45.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv46, TreeNodeAdv47, TreeNodeAdv48})
        TreeNodeAdv45.Text = "Decision Arc"
        TreeNodeAdv49.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv49.Enabled = True
        TreeNodeAdv49.EnsureDefaultOptionedChild = True
        TreeNodeAdv49.Text = "Exercise Wizard"
        TreeNodeAdv50.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv50.EnsureDefaultOptionedChild = True
        TreeNodeAdv51.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv51.EnsureDefaultOptionedChild = True
        TreeNodeAdv51.Expanded = True
        TreeNodeAdv51.Text = "Export Plot (.stm)..."
        TreeNodeAdv52.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv52.EnsureDefaultOptionedChild = True
        TreeNodeAdv52.Text = "Import Plot (.stm)..."
        TreeNodeAdv53.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv53.EnsureDefaultOptionedChild = True
        TreeNodeAdv53.Expanded = True
        TreeNodeAdv53.Text = "Export to GIS..."
        TreeNodeAdv50.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv51, TreeNodeAdv52, TreeNodeAdv53})
        TreeNodeAdv50.Text = "Export/Import"
        TreeNodeAdv40.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv41, TreeNodeAdv44, TreeNodeAdv45, TreeNodeAdv49, TreeNodeAdv50, TreeNodeAdv107, TreeNodeAdv108, TreeNodeAdv109, TreeNodeAdv110, TreeNodeAdv111})
        TreeNodeAdv40.Text = "UTILITIES"
        Me.ActiveSettingsTreeView.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv1, TreeNodeAdv19, TreeNodeAdv36, TreeNodeAdv39, TreeNodeAdv40})
        Me.ActiveSettingsTreeView.SelectedNodeBackground = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.White)
        Me.ActiveSettingsTreeView.SelectedNodeForeColor = System.Drawing.Color.Blue
        Me.ActiveSettingsTreeView.ShowCheckBoxes = False
        Me.ActiveSettingsTreeView.Size = New System.Drawing.Size(202, 291)
        Me.ActiveSettingsTreeView.TabIndex = 2
        Me.ActiveSettingsTreeView.Text = "TreeViewAdv2"
        Me.ActiveSettingsTreeView.ThemesEnabled = True
        Me.ActiveSettingsTreeView.ToolTipControl.BackColor = System.Drawing.SystemColors.Info
        Me.ActiveSettingsTreeView.ToolTipControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ActiveSettingsTreeView.ToolTipControl.Location = New System.Drawing.Point(0, 0)
        Me.ActiveSettingsTreeView.ToolTipControl.Name = "toolTip"
        Me.ActiveSettingsTreeView.ToolTipControl.Size = New System.Drawing.Size(41, 15)
        Me.ActiveSettingsTreeView.ToolTipControl.TabIndex = 1
        Me.ActiveSettingsTreeView.ToolTipControl.Text = "toolTip"
        '
        'TreeViewPopUp2
        '
        Me.TreeViewPopUp2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyArchiveToAssortedFolder, Me.ZoomToStorm})
        Me.TreeViewPopUp2.Name = "TreeViewPopUp2"
        Me.TreeViewPopUp2.Size = New System.Drawing.Size(161, 48)
        '
        'CopyArchiveToAssortedFolder
        '
        Me.CopyArchiveToAssortedFolder.Name = "CopyArchiveToAssortedFolder"
        Me.CopyArchiveToAssortedFolder.Size = New System.Drawing.Size(160, 22)
        Me.CopyArchiveToAssortedFolder.Text = "Add to Favorites"
        '
        'ZoomToStorm
        '
        Me.ZoomToStorm.Name = "ZoomToStorm"
        Me.ZoomToStorm.Size = New System.Drawing.Size(160, 22)
        Me.ZoomToStorm.Text = "Zoom To Storm"
        '
        'MapToolbarPanel
        '
        Me.MapToolbarPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MapToolbarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.MapToolbarPanel.Controls.Add(Me.SeparatorPanel5)
        Me.MapToolbarPanel.Controls.Add(Me.btnReset)
        Me.MapToolbarPanel.Controls.Add(Me.btnBack)
        Me.MapToolbarPanel.Controls.Add(Me.btnForward)
        Me.MapToolbarPanel.Controls.Add(Me.AreaSelectButton)
        Me.MapToolbarPanel.Controls.Add(Me.PanButton)
        Me.MapToolbarPanel.Controls.Add(Me.FullExtentButton)
        Me.MapToolbarPanel.Controls.Add(Me.ZoomInButton)
        Me.MapToolbarPanel.Controls.Add(Me.ZoomOutButton)
        Me.MapToolbarPanel.Controls.Add(Me.TimeForwardButton)
        Me.MapToolbarPanel.Controls.Add(Me.TimeBackButton)
        Me.MapToolbarPanel.Controls.Add(Me.AnimateButton)
        Me.MapToolbarPanel.Controls.Add(Me.NextAdvisoryButton)
        Me.MapToolbarPanel.Controls.Add(Me.PreviousAdvisoryButton)
        Me.MapToolbarPanel.Controls.Add(Me.WindRingsButton)
        Me.MapToolbarPanel.Controls.Add(Me.WindSwathButton)
        Me.MapToolbarPanel.Controls.Add(Me.ErrorEllipseButton)
        Me.MapToolbarPanel.Controls.Add(Me.ErrorSwathButton)
        Me.MapToolbarPanel.Controls.Add(Me.ProbsButton)
        Me.MapToolbarPanel.Controls.Add(Me.WarningsButton)
        Me.MapToolbarPanel.Controls.Add(Me.LabelsButton)
        Me.MapToolbarPanel.Controls.Add(Me.SeparatorPanel4)
        Me.MapToolbarPanel.Controls.Add(Me.SeparatorPanel3)
        Me.MapToolbarPanel.Controls.Add(Me.SeparatorPanel2)
        Me.MapToolbarPanel.Controls.Add(Me.SeparatorPanel1)
        Me.MapToolbarPanel.Location = New System.Drawing.Point(2, 0)
        Me.MapToolbarPanel.Margin = New System.Windows.Forms.Padding(2)
        Me.MapToolbarPanel.Name = "MapToolbarPanel"
        Me.MapToolbarPanel.Size = New System.Drawing.Size(758, 28)
        Me.MapToolbarPanel.TabIndex = 8
        '
        'SeparatorPanel5
        '
        Me.SeparatorPanel5.BackColor = System.Drawing.Color.RoyalBlue
        Me.SeparatorPanel5.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.SeparatorPanel5.Location = New System.Drawing.Point(446, 5)
        Me.SeparatorPanel5.Margin = New System.Windows.Forms.Padding(2)
        Me.SeparatorPanel5.Name = "SeparatorPanel5"
        Me.SeparatorPanel5.Size = New System.Drawing.Size(3, 18)
        Me.SeparatorPanel5.TabIndex = 37
        '
        'btnReset
        '
        Me.btnReset.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.btnReset.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnReset.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.btnReset.Image = My.Resources.Resources.Reset
        Me.btnReset.Location = New System.Drawing.Point(513, 2)
        Me.btnReset.Margin = New System.Windows.Forms.Padding(2)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(26, 26)
        Me.btnReset.TabIndex = 36
        Me.btnReset.UseVisualStyle = True
        '
        'btnBack
        '
        Me.btnBack.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.btnBack.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnBack.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.btnBack.Enabled = False
        Me.btnBack.Image = My.Resources.Resources.Undo2
        Me.btnBack.Location = New System.Drawing.Point(483, 1)
        Me.btnBack.Margin = New System.Windows.Forms.Padding(2)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(26, 26)
        Me.btnBack.TabIndex = 35
        Me.btnBack.UseVisualStyle = True
        '
        'btnForward
        '
        Me.btnForward.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.btnForward.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnForward.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.btnForward.Enabled = False
        Me.btnForward.Image = My.Resources.Resources.Redo2
        Me.btnForward.Location = New System.Drawing.Point(453, 2)
        Me.btnForward.Margin = New System.Windows.Forms.Padding(2)
        Me.btnForward.Name = "btnForward"
        Me.btnForward.Size = New System.Drawing.Size(26, 26)
        Me.btnForward.TabIndex = 34
        Me.btnForward.UseVisualStyle = True
        '
        'AreaSelectButton
        '
        Me.AreaSelectButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.AreaSelectButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.AreaSelectButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.AreaSelectButton.Image = CType(resources.GetObject("AreaSelectButton.Image"), System.Drawing.Image)
        Me.AreaSelectButton.Location = New System.Drawing.Point(26, 2)
        Me.AreaSelectButton.Margin = New System.Windows.Forms.Padding(2)
        Me.AreaSelectButton.Name = "AreaSelectButton"
        Me.AreaSelectButton.Size = New System.Drawing.Size(26, 26)
        Me.AreaSelectButton.TabIndex = 33
        Me.AreaSelectButton.UseVisualStyle = True
        '
        'PanButton
        '
        Me.PanButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.PanButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PanButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.PanButton.Image = My.Resources.Resources.HurMappingPan2
        Me.PanButton.Location = New System.Drawing.Point(95, 4)
        Me.PanButton.Margin = New System.Windows.Forms.Padding(2)
        Me.PanButton.Name = "PanButton"
        Me.PanButton.Size = New System.Drawing.Size(26, 26)
        Me.PanButton.TabIndex = 32
        Me.PanButton.UseVisualStyle = True
        '
        'FullExtentButton
        '
        Me.FullExtentButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.FullExtentButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FullExtentButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.FullExtentButton.Image = CType(resources.GetObject("FullExtentButton.Image"), System.Drawing.Image)
        Me.FullExtentButton.Location = New System.Drawing.Point(5, 2)
        Me.FullExtentButton.Margin = New System.Windows.Forms.Padding(2)
        Me.FullExtentButton.Name = "FullExtentButton"
        Me.FullExtentButton.Size = New System.Drawing.Size(26, 26)
        Me.FullExtentButton.TabIndex = 31
        Me.FullExtentButton.UseVisualStyle = True
        '
        'ZoomInButton
        '
        Me.ZoomInButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.ZoomInButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ZoomInButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.ZoomInButton.Image = CType(resources.GetObject("ZoomInButton.Image"), System.Drawing.Image)
        Me.ZoomInButton.Location = New System.Drawing.Point(49, 3)
        Me.ZoomInButton.Margin = New System.Windows.Forms.Padding(2)
        Me.ZoomInButton.Name = "ZoomInButton"
        Me.ZoomInButton.Size = New System.Drawing.Size(26, 26)
        Me.ZoomInButton.TabIndex = 30
        Me.ZoomInButton.UseVisualStyle = True
        '
        'ZoomOutButton
        '
        Me.ZoomOutButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.ZoomOutButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ZoomOutButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.ZoomOutButton.Image = CType(resources.GetObject("ZoomOutButton.Image"), System.Drawing.Image)
        Me.ZoomOutButton.Location = New System.Drawing.Point(72, 3)
        Me.ZoomOutButton.Margin = New System.Windows.Forms.Padding(2)
        Me.ZoomOutButton.Name = "ZoomOutButton"
        Me.ZoomOutButton.Size = New System.Drawing.Size(26, 26)
        Me.ZoomOutButton.TabIndex = 29
        Me.ZoomOutButton.UseVisualStyle = True
        '
        'TimeForwardButton
        '
        Me.TimeForwardButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.TimeForwardButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TimeForwardButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.TimeForwardButton.Image = CType(resources.GetObject("TimeForwardButton.Image"), System.Drawing.Image)
        Me.TimeForwardButton.Location = New System.Drawing.Point(118, 2)
        Me.TimeForwardButton.Margin = New System.Windows.Forms.Padding(2)
        Me.TimeForwardButton.Name = "TimeForwardButton"
        Me.TimeForwardButton.Size = New System.Drawing.Size(26, 26)
        Me.TimeForwardButton.TabIndex = 28
        Me.TimeForwardButton.UseVisualStyle = True
        '
        'TimeBackButton
        '
        Me.TimeBackButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.TimeBackButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TimeBackButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.TimeBackButton.Image = CType(resources.GetObject("TimeBackButton.Image"), System.Drawing.Image)
        Me.TimeBackButton.Location = New System.Drawing.Point(142, 2)
        Me.TimeBackButton.Margin = New System.Windows.Forms.Padding(2)
        Me.TimeBackButton.Name = "TimeBackButton"
        Me.TimeBackButton.Size = New System.Drawing.Size(26, 26)
        Me.TimeBackButton.TabIndex = 27
        Me.TimeBackButton.UseVisualStyle = True
        '
        'AnimateButton
        '
        Me.AnimateButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.AnimateButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.AnimateButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.AnimateButton.Image = CType(resources.GetObject("AnimateButton.Image"), System.Drawing.Image)
        Me.AnimateButton.Location = New System.Drawing.Point(158, 2)
        Me.AnimateButton.Margin = New System.Windows.Forms.Padding(2)
        Me.AnimateButton.Name = "AnimateButton"
        Me.AnimateButton.Size = New System.Drawing.Size(26, 26)
        Me.AnimateButton.TabIndex = 26
        Me.AnimateButton.UseVisualStyle = True
        '
        'NextAdvisoryButton
        '
        Me.NextAdvisoryButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.NextAdvisoryButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.NextAdvisoryButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.NextAdvisoryButton.Image = CType(resources.GetObject("NextAdvisoryButton.Image"), System.Drawing.Image)
        Me.NextAdvisoryButton.Location = New System.Drawing.Point(182, 1)
        Me.NextAdvisoryButton.Margin = New System.Windows.Forms.Padding(2)
        Me.NextAdvisoryButton.Name = "NextAdvisoryButton"
        Me.NextAdvisoryButton.Size = New System.Drawing.Size(26, 26)
        Me.NextAdvisoryButton.TabIndex = 25
        Me.NextAdvisoryButton.UseVisualStyle = True
        '
        'PreviousAdvisoryButton
        '
        Me.PreviousAdvisoryButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.PreviousAdvisoryButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PreviousAdvisoryButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.PreviousAdvisoryButton.Image = CType(resources.GetObject("PreviousAdvisoryButton.Image"), System.Drawing.Image)
        Me.PreviousAdvisoryButton.Location = New System.Drawing.Point(205, 1)
        Me.PreviousAdvisoryButton.Margin = New System.Windows.Forms.Padding(2)
        Me.PreviousAdvisoryButton.Name = "PreviousAdvisoryButton"
        Me.PreviousAdvisoryButton.Size = New System.Drawing.Size(26, 26)
        Me.PreviousAdvisoryButton.TabIndex = 24
        Me.PreviousAdvisoryButton.UseVisualStyle = True
        '
        'WindRingsButton
        '
        Me.WindRingsButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.WindRingsButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.WindRingsButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.WindRingsButton.Image = CType(resources.GetObject("WindRingsButton.Image"), System.Drawing.Image)
        Me.WindRingsButton.Location = New System.Drawing.Point(228, 3)
        Me.WindRingsButton.Margin = New System.Windows.Forms.Padding(2)
        Me.WindRingsButton.Name = "WindRingsButton"
        Me.WindRingsButton.Size = New System.Drawing.Size(26, 26)
        Me.WindRingsButton.TabIndex = 23
        Me.WindRingsButton.UseVisualStyle = True
        '
        'WindSwathButton
        '
        Me.WindSwathButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.WindSwathButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.WindSwathButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.WindSwathButton.Image = CType(resources.GetObject("WindSwathButton.Image"), System.Drawing.Image)
        Me.WindSwathButton.Location = New System.Drawing.Point(298, 2)
        Me.WindSwathButton.Margin = New System.Windows.Forms.Padding(2)
        Me.WindSwathButton.Name = "WindSwathButton"
        Me.WindSwathButton.Size = New System.Drawing.Size(26, 26)
        Me.WindSwathButton.TabIndex = 22
        Me.WindSwathButton.UseVisualStyle = True
        '
        'ErrorEllipseButton
        '
        Me.ErrorEllipseButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.ErrorEllipseButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ErrorEllipseButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.ErrorEllipseButton.Image = CType(resources.GetObject("ErrorEllipseButton.Image"), System.Drawing.Image)
        Me.ErrorEllipseButton.Location = New System.Drawing.Point(275, 2)
        Me.ErrorEllipseButton.Margin = New System.Windows.Forms.Padding(2)
        Me.ErrorEllipseButton.Name = "ErrorEllipseButton"
        Me.ErrorEllipseButton.Size = New System.Drawing.Size(26, 26)
        Me.ErrorEllipseButton.TabIndex = 21
        Me.ErrorEllipseButton.UseVisualStyle = True
        '
        'ErrorSwathButton
        '
        Me.ErrorSwathButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.ErrorSwathButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ErrorSwathButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.ErrorSwathButton.Image = CType(resources.GetObject("ErrorSwathButton.Image"), System.Drawing.Image)
        Me.ErrorSwathButton.Location = New System.Drawing.Point(252, 3)
        Me.ErrorSwathButton.Margin = New System.Windows.Forms.Padding(2)
        Me.ErrorSwathButton.Name = "ErrorSwathButton"
        Me.ErrorSwathButton.Size = New System.Drawing.Size(26, 26)
        Me.ErrorSwathButton.TabIndex = 20
        Me.ErrorSwathButton.UseVisualStyle = True
        '
        'ProbsButton
        '
        Me.ProbsButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.ProbsButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ProbsButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.ProbsButton.Image = CType(resources.GetObject("ProbsButton.Image"), System.Drawing.Image)
        Me.ProbsButton.Location = New System.Drawing.Point(331, 2)
        Me.ProbsButton.Margin = New System.Windows.Forms.Padding(2)
        Me.ProbsButton.Name = "ProbsButton"
        Me.ProbsButton.Size = New System.Drawing.Size(26, 26)
        Me.ProbsButton.TabIndex = 19
        Me.ProbsButton.UseVisualStyle = True
        '
        'WarningsButton
        '
        Me.WarningsButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.WarningsButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.WarningsButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.WarningsButton.Image = CType(resources.GetObject("WarningsButton.Image"), System.Drawing.Image)
        Me.WarningsButton.Location = New System.Drawing.Point(413, 2)
        Me.WarningsButton.Margin = New System.Windows.Forms.Padding(2)
        Me.WarningsButton.Name = "WarningsButton"
        Me.WarningsButton.Size = New System.Drawing.Size(26, 26)
        Me.WarningsButton.TabIndex = 18
        Me.WarningsButton.UseVisualStyle = True
        '
        'LabelsButton
        '
        Me.LabelsButton.Appearance = CType(3, Syncfusion.Windows.Forms.ButtonAppearance)
        Me.LabelsButton.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LabelsButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Me.LabelsButton.Image = CType(resources.GetObject("LabelsButton.Image"), System.Drawing.Image)
        Me.LabelsButton.Location = New System.Drawing.Point(365, 2)
        Me.LabelsButton.Margin = New System.Windows.Forms.Padding(2)
        Me.LabelsButton.Name = "LabelsButton"
        Me.LabelsButton.Size = New System.Drawing.Size(26, 26)
        Me.LabelsButton.TabIndex = 9
        Me.LabelsButton.UseVisualStyle = True
        '
        'SeparatorPanel4
        '
        Me.SeparatorPanel4.BackColor = System.Drawing.Color.RoyalBlue
        Me.SeparatorPanel4.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.SeparatorPanel4.Location = New System.Drawing.Point(406, 2)
        Me.SeparatorPanel4.Margin = New System.Windows.Forms.Padding(2)
        Me.SeparatorPanel4.Name = "SeparatorPanel4"
        Me.SeparatorPanel4.Size = New System.Drawing.Size(3, 18)
        Me.SeparatorPanel4.TabIndex = 10
        '
        'SeparatorPanel3
        '
        Me.SeparatorPanel3.BackColor = System.Drawing.Color.RoyalBlue
        Me.SeparatorPanel3.Location = New System.Drawing.Point(398, 2)
        Me.SeparatorPanel3.Margin = New System.Windows.Forms.Padding(2)
        Me.SeparatorPanel3.Name = "SeparatorPanel3"
        Me.SeparatorPanel3.Size = New System.Drawing.Size(3, 18)
        Me.SeparatorPanel3.TabIndex = 10
        '
        'SeparatorPanel2
        '
        Me.SeparatorPanel2.BackColor = System.Drawing.Color.RoyalBlue
        Me.SeparatorPanel2.Location = New System.Drawing.Point(391, 3)
        Me.SeparatorPanel2.Margin = New System.Windows.Forms.Padding(2)
        Me.SeparatorPanel2.Name = "SeparatorPanel2"
        Me.SeparatorPanel2.Size = New System.Drawing.Size(3, 18)
        Me.SeparatorPanel2.TabIndex = 10
        '
        'SeparatorPanel1
        '
        Me.SeparatorPanel1.BackColor = System.Drawing.Color.RoyalBlue
        Me.SeparatorPanel1.Location = New System.Drawing.Point(388, 2)
        Me.SeparatorPanel1.Margin = New System.Windows.Forms.Padding(2)
        Me.SeparatorPanel1.Name = "SeparatorPanel1"
        Me.SeparatorPanel1.Size = New System.Drawing.Size(3, 18)
        Me.SeparatorPanel1.TabIndex = 9
        '
        'AdvisoryTextBox
        '
        Me.AdvisoryTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AdvisoryTextBox.ContextMenuStrip = Me.TextBoxPopUpMenu
        Me.AdvisoryTextBox.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdvisoryTextBox.Location = New System.Drawing.Point(2, 22)
        Me.AdvisoryTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.AdvisoryTextBox.Name = "AdvisoryTextBox"
        Me.AdvisoryTextBox.Size = New System.Drawing.Size(731, 584)
        Me.AdvisoryTextBox.TabIndex = 0
        Me.AdvisoryTextBox.Text = ""
        Me.AdvisoryTextBox.WordWrap = False
        '
        'TextBoxPopUpMenu
        '
        Me.TextBoxPopUpMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToClipboardToolStripMenuItem})
        Me.TextBoxPopUpMenu.Name = "TextBoxPopUpMenu"
        Me.TextBoxPopUpMenu.Size = New System.Drawing.Size(247, 26)
        '
        'CopyToClipboardToolStripMenuItem
        '
        Me.CopyToClipboardToolStripMenuItem.Name = "CopyToClipboardToolStripMenuItem"
        Me.CopyToClipboardToolStripMenuItem.Size = New System.Drawing.Size(246, 22)
        Me.CopyToClipboardToolStripMenuItem.Text = "Copy Selected Text To Clipboard"
        '
        'TropOutlookTextBox
        '
        Me.TropOutlookTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TropOutlookTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TropOutlookTextBox.ContextMenuStrip = Me.TextBoxPopUpMenu
        Me.TropOutlookTextBox.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TropOutlookTextBox.Location = New System.Drawing.Point(2, 2)
        Me.TropOutlookTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.TropOutlookTextBox.Name = "TropOutlookTextBox"
        Me.TropOutlookTextBox.Size = New System.Drawing.Size(733, 603)
        Me.TropOutlookTextBox.TabIndex = 0
        Me.TropOutlookTextBox.Text = ""
        '
        'MainTimer
        '
        Me.MainTimer.Interval = 1000
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'TimeoutTimer
        '
        Me.TimeoutTimer.Interval = 1000
        '
        'TextAndMapTab
        '
        Me.TextAndMapTab.ActiveTabColor = System.Drawing.Color.PaleGreen
        Me.TextAndMapTab.ActiveTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TextAndMapTab.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.TextAndMapTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.TextAndMapTab.ContextMenuStrip = Me.TextAndMapTabPopUp
        Me.TextAndMapTab.Controls.Add(Me.StormMapTab)
        Me.TextAndMapTab.Controls.Add(Me.AdvisoryTextTab)
        Me.TextAndMapTab.Controls.Add(Me.TropicalOutlookTab)
        Me.TextAndMapTab.Controls.Add(Me.TabPageAdv1)
        Me.TextAndMapTab.ImageList = Me.ImageList1
        Me.TextAndMapTab.InactiveTabColor = System.Drawing.SystemColors.ButtonHighlight
        Me.TextAndMapTab.Location = New System.Drawing.Point(218, 26)
        Me.TextAndMapTab.Margin = New System.Windows.Forms.Padding(4)
        Me.TextAndMapTab.Name = "TextAndMapTab"
        Me.TextAndMapTab.ShowToolTips = True
        Me.TextAndMapTab.Size = New System.Drawing.Size(761, 669)
        Me.TextAndMapTab.TabIndex = 7
        Me.TextAndMapTab.TabPanelBackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.TextAndMapTab.TabStyle = GetType(Syncfusion.Windows.Forms.Tools.TabRendererWhidbey)
        Me.TextAndMapTab.UserMoveTabs = True
        '
        'TextAndMapTabPopUp
        '
        Me.TextAndMapTabPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddTab, Me.RemoveTab, Me.RemoveAllAnalysisTabs, Me.popRenameTab, Me.popExportToExcel})
        Me.TextAndMapTabPopUp.Name = "TextAndMapTabPopUp"
        Me.TextAndMapTabPopUp.Size = New System.Drawing.Size(207, 114)
        '
        'AddTab
        '
        Me.AddTab.Name = "AddTab"
        Me.AddTab.Size = New System.Drawing.Size(206, 22)
        Me.AddTab.Text = "Add Report"
        '
        'RemoveTab
        '
        Me.RemoveTab.Name = "RemoveTab"
        Me.RemoveTab.Size = New System.Drawing.Size(206, 22)
        Me.RemoveTab.Text = "Remove This Tab"
        '
        'RemoveAllAnalysisTabs
        '
        Me.RemoveAllAnalysisTabs.Name = "RemoveAllAnalysisTabs"
        Me.RemoveAllAnalysisTabs.Size = New System.Drawing.Size(206, 22)
        Me.RemoveAllAnalysisTabs.Text = "Remove ALL Report Tabs"
        '
        'popRenameTab
        '
        Me.popRenameTab.Name = "popRenameTab"
        Me.popRenameTab.Size = New System.Drawing.Size(206, 22)
        Me.popRenameTab.Text = "Rename Tab"
        '
        'popExportToExcel
        '
        Me.popExportToExcel.Name = "popExportToExcel"
        Me.popExportToExcel.Size = New System.Drawing.Size(206, 22)
        Me.popExportToExcel.Text = "Export Report to Excel"
        '
        'StormMapTab
        '
        Me.StormMapTab.BackColor = System.Drawing.SystemColors.Control
        Me.StormMapTab.Controls.Add(Me.StormMap)
        Me.StormMapTab.Controls.Add(Me.MapToolbarPanel)
        Me.StormMapTab.Image = Nothing
        Me.StormMapTab.ImageIndex = 2
        Me.StormMapTab.ImageSize = New System.Drawing.Size(16, 16)
        Me.StormMapTab.Location = New System.Drawing.Point(1, 30)
        Me.StormMapTab.Margin = New System.Windows.Forms.Padding(2)
        Me.StormMapTab.Name = "StormMapTab"
        Me.StormMapTab.Size = New System.Drawing.Size(758, 637)
        Me.StormMapTab.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.StormMapTab.TabIndex = 1
        Me.StormMapTab.Text = "Map"
        Me.StormMapTab.ThemesEnabled = False
        '
        'StormMap
        '
        Me.StormMap.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.StormMap.BackColor = System.Drawing.Color.White
        Me.StormMap.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.StormMap.CausesValidation = False
        Me.StormMap.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
        Me.StormMap.ContextMenuStrip = Me.StormMapPopUp
        Me.StormMap.CurrentScale = 1153499.58984375
        Me.StormMap.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.StormMap.DrawingQuality = CType(2, ThinkGeo.MapSuite.Core.DrawingQuality)
        Me.StormMap.Location = New System.Drawing.Point(8, 28)
        Me.StormMap.MapFocusMode = CType(0, ThinkGeo.MapSuite.DesktopEdition.MapFocusMode)
        Me.StormMap.MapResizeMode = CType(0, ThinkGeo.MapSuite.Core.MapResizeMode)
        Me.StormMap.MapUnit = ThinkGeo.MapSuite.Core.GeographyUnit.DecimalDegree
        Me.StormMap.MaximumScale = 73823973.0R
        Me.StormMap.MinimumScale = 200.0R
        Me.StormMap.Name = "StormMap"
        Me.StormMap.Size = New System.Drawing.Size(748, 550)
        Me.StormMap.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.Default
        Me.StormMap.TabIndex = 9
        Me.StormMap.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Me.StormMap.ThreadingMode = CType(0, ThinkGeo.MapSuite.DesktopEdition.MapThreadingMode)
        Me.StormMap.ZoomLevelSnapping = CType(2, ThinkGeo.MapSuite.DesktopEdition.ZoomLevelSnappingMode)
        '
        'AdvisoryTextTab
        '
        Me.AdvisoryTextTab.ContextMenuStrip = Me.TextAndMapTabPopUp
        Me.AdvisoryTextTab.Controls.Add(Me.rdoForecast)
        Me.AdvisoryTextTab.Controls.Add(Me.rdoPubAdv)
        Me.AdvisoryTextTab.Controls.Add(Me.RetrieveTextButton)
        Me.AdvisoryTextTab.Controls.Add(Me.AdvisoryTextBox)
        Me.AdvisoryTextTab.Image = Nothing
        Me.AdvisoryTextTab.ImageIndex = 3
        Me.AdvisoryTextTab.ImageSize = New System.Drawing.Size(16, 16)
        Me.AdvisoryTextTab.Location = New System.Drawing.Point(1, 30)
        Me.AdvisoryTextTab.Margin = New System.Windows.Forms.Padding(2)
        Me.AdvisoryTextTab.Name = "AdvisoryTextTab"
        Me.AdvisoryTextTab.Size = New System.Drawing.Size(758, 637)
        Me.AdvisoryTextTab.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.AdvisoryTextTab.TabIndex = 1
        Me.AdvisoryTextTab.Text = "Advisory"
        Me.AdvisoryTextTab.ThemesEnabled = False
        Me.AdvisoryTextTab.ToolTipText = "Advisory for current display storm"
        '
        'rdoForecast
        '
        Me.rdoForecast.AutoSize = True
        Me.rdoForecast.Location = New System.Drawing.Point(207, 3)
        Me.rdoForecast.Name = "rdoForecast"
        Me.rdoForecast.Size = New System.Drawing.Size(239, 17)
        Me.rdoForecast.TabIndex = 5
        Me.rdoForecast.TabStop = True
        Me.rdoForecast.Text = "Forecast Advisory && Wind Speed Probabilities"
        Me.rdoForecast.UseVisualStyleBackColor = True
        '
        'rdoPubAdv
        '
        Me.rdoPubAdv.AutoSize = True
        Me.rdoPubAdv.Checked = True
        Me.rdoPubAdv.Location = New System.Drawing.Point(22, 3)
        Me.rdoPubAdv.Name = "rdoPubAdv"
        Me.rdoPubAdv.Size = New System.Drawing.Size(160, 17)
        Me.rdoPubAdv.TabIndex = 4
        Me.rdoPubAdv.TabStop = True
        Me.rdoPubAdv.Text = "Public Advisory && Discussion"
        Me.rdoPubAdv.UseVisualStyleBackColor = True
        '
        'RetrieveTextButton
        '
        Me.RetrieveTextButton.Location = New System.Drawing.Point(673, 2)
        Me.RetrieveTextButton.Margin = New System.Windows.Forms.Padding(2)
        Me.RetrieveTextButton.Name = "RetrieveTextButton"
        Me.RetrieveTextButton.Size = New System.Drawing.Size(45, 20)
        Me.RetrieveTextButton.TabIndex = 3
        Me.RetrieveTextButton.Text = "Get Text"
        Me.RetrieveTextButton.UseVisualStyleBackColor = True
        Me.RetrieveTextButton.Visible = False
        '
        'TropicalOutlookTab
        '
        Me.TropicalOutlookTab.ContextMenuStrip = Me.TextAndMapTabPopUp
        Me.TropicalOutlookTab.Controls.Add(Me.TropOutlookTextBox)
        Me.TropicalOutlookTab.Image = Nothing
        Me.TropicalOutlookTab.ImageIndex = 3
        Me.TropicalOutlookTab.ImageSize = New System.Drawing.Size(16, 16)
        Me.TropicalOutlookTab.Location = New System.Drawing.Point(1, 30)
        Me.TropicalOutlookTab.Margin = New System.Windows.Forms.Padding(2)
        Me.TropicalOutlookTab.Name = "TropicalOutlookTab"
        Me.TropicalOutlookTab.Size = New System.Drawing.Size(758, 637)
        Me.TropicalOutlookTab.TabIndex = 2
        Me.TropicalOutlookTab.Text = "Outlook"
        Me.TropicalOutlookTab.ThemesEnabled = False
        Me.TropicalOutlookTab.ToolTipText = "Tropical Weather Outlook"
        '
        'TabPageAdv1
        '
        Me.TabPageAdv1.Image = Nothing
        Me.TabPageAdv1.ImageSize = New System.Drawing.Size(16, 16)
        Me.TabPageAdv1.Location = New System.Drawing.Point(1, 30)
        Me.TabPageAdv1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageAdv1.Name = "TabPageAdv1"
        Me.TabPageAdv1.Size = New System.Drawing.Size(758, 637)
        Me.TabPageAdv1.TabIndex = 3
        Me.TabPageAdv1.Text = "(+)"
        Me.TabPageAdv1.ThemesEnabled = False
        Me.TabPageAdv1.ToolTipText = "Add New Report"
        '
        'ActiveAndArchiveTab
        '
        Me.ActiveAndArchiveTab.ActiveTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ActiveAndArchiveTab.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ActiveAndArchiveTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.ActiveAndArchiveTab.Controls.Add(Me.ActiveStormsTab)
        Me.ActiveAndArchiveTab.Controls.Add(Me.ArchivesTab)
        Me.ActiveAndArchiveTab.Location = New System.Drawing.Point(4, 26)
        Me.ActiveAndArchiveTab.Margin = New System.Windows.Forms.Padding(2)
        Me.ActiveAndArchiveTab.Name = "ActiveAndArchiveTab"
        Me.ActiveAndArchiveTab.ShowToolTips = True
        Me.ActiveAndArchiveTab.Size = New System.Drawing.Size(211, 673)
        Me.ActiveAndArchiveTab.TabIndex = 8
        Me.ActiveAndArchiveTab.TabPanelBackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.ActiveAndArchiveTab.TabStyle = GetType(Syncfusion.Windows.Forms.Tools.TabRendererWhidbey)
        '
        'ActiveStormsTab
        '
        Me.ActiveStormsTab.Controls.Add(Me.SplitContainer1)
        Me.ActiveStormsTab.Image = Nothing
        Me.ActiveStormsTab.ImageSize = New System.Drawing.Size(16, 16)
        Me.ActiveStormsTab.Location = New System.Drawing.Point(1, 27)
        Me.ActiveStormsTab.Margin = New System.Windows.Forms.Padding(2)
        Me.ActiveStormsTab.Name = "ActiveStormsTab"
        Me.ActiveStormsTab.Size = New System.Drawing.Size(208, 644)
        Me.ActiveStormsTab.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ActiveStormsTab.TabIndex = 1
        Me.ActiveStormsTab.Text = "Current"
        Me.ActiveStormsTab.ThemesEnabled = False
        Me.ActiveStormsTab.ToolTipText = "Current (Active) Storms/Data"
        '
        'ArchivesTab
        '
        Me.ArchivesTab.Controls.Add(Me.SplitContainer2)
        Me.ArchivesTab.Image = Nothing
        Me.ArchivesTab.ImageSize = New System.Drawing.Size(16, 16)
        Me.ArchivesTab.Location = New System.Drawing.Point(1, 27)
        Me.ArchivesTab.Margin = New System.Windows.Forms.Padding(2)
        Me.ArchivesTab.Name = "ArchivesTab"
        Me.ArchivesTab.Size = New System.Drawing.Size(208, 644)
        Me.ArchivesTab.TabIndex = 1
        Me.ArchivesTab.Text = "Archives"
        Me.ArchivesTab.ThemesEnabled = False
        Me.ArchivesTab.ToolTipText = "Dated Storms/Advisories"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.ArchiveTreeView)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.ArchiveCollapseButton)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ArchiveSettingsTreeView)
        Me.SplitContainer2.Size = New System.Drawing.Size(208, 644)
        Me.SplitContainer2.SplitterDistance = 352
        Me.SplitContainer2.SplitterWidth = 3
        Me.SplitContainer2.TabIndex = 0
        '
        'ArchiveTreeView
        '
        Me.ArchiveTreeView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.ArchiveTreeView.BackgroundColor = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.Lavender)
        Me.ArchiveTreeView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ArchiveTreeView.ContextMenuStrip = Me.TreeViewPopUp2
        Me.ArchiveTreeView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArchiveTreeView.GutterSpace = 10
        Me.ArchiveTreeView.HelpTextControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ArchiveTreeView.HelpTextControl.Location = New System.Drawing.Point(0, 0)
        Me.ArchiveTreeView.HelpTextControl.Name = "helpText"
        Me.ArchiveTreeView.HelpTextControl.Size = New System.Drawing.Size(49, 15)
        Me.ArchiveTreeView.HelpTextControl.TabIndex = 0
        Me.ArchiveTreeView.HelpTextControl.Text = "help text"
        Me.ArchiveTreeView.HotTracking = True
        Me.ArchiveTreeView.IgnoreThemeBackground = True
        Me.ArchiveTreeView.InteractiveCheckBoxes = True
        Me.ArchiveTreeView.ItemHeight = 20
        Me.ArchiveTreeView.LineColor = System.Drawing.Color.Black
        Me.ArchiveTreeView.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.ArchiveTreeView.Location = New System.Drawing.Point(2, 0)
        Me.ArchiveTreeView.Margin = New System.Windows.Forms.Padding(2)
        Me.ArchiveTreeView.Name = "ArchiveTreeView"
        Me.ArchiveTreeView.SelectedNodeBackground = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.White)
        Me.ArchiveTreeView.SelectedNodeForeColor = System.Drawing.Color.Blue
        Me.ArchiveTreeView.ShowCheckBoxes = True
        Me.ArchiveTreeView.Size = New System.Drawing.Size(202, 348)
        Me.ArchiveTreeView.TabIndex = 4
        Me.ArchiveTreeView.Text = "TreeViewAdv2"
        Me.ArchiveTreeView.ThemesEnabled = True
        Me.ArchiveTreeView.ToolTipControl.BackColor = System.Drawing.SystemColors.Info
        Me.ArchiveTreeView.ToolTipControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ArchiveTreeView.ToolTipControl.Location = New System.Drawing.Point(0, 0)
        Me.ArchiveTreeView.ToolTipControl.Name = "toolTip"
        Me.ArchiveTreeView.ToolTipControl.Size = New System.Drawing.Size(41, 15)
        Me.ArchiveTreeView.ToolTipControl.TabIndex = 1
        Me.ArchiveTreeView.ToolTipControl.Text = "toolTip"
        '
        'ArchiveCollapseButton
        '
        Me.ArchiveCollapseButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArchiveCollapseButton.Location = New System.Drawing.Point(168, 6)
        Me.ArchiveCollapseButton.Margin = New System.Windows.Forms.Padding(2)
        Me.ArchiveCollapseButton.Name = "ArchiveCollapseButton"
        Me.ArchiveCollapseButton.Size = New System.Drawing.Size(18, 18)
        Me.ArchiveCollapseButton.TabIndex = 4
        Me.ArchiveCollapseButton.Text = "v"
        Me.ArchiveCollapseButton.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ArchiveCollapseButton.UseVisualStyleBackColor = True
        Me.ArchiveCollapseButton.Visible = False
        '
        'ArchiveSettingsTreeView
        '
        Me.ArchiveSettingsTreeView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.ArchiveSettingsTreeView.BackgroundColor = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.Lavender)
        Me.ArchiveSettingsTreeView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ArchiveSettingsTreeView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArchiveSettingsTreeView.GutterSpace = 10
        Me.ArchiveSettingsTreeView.HelpTextControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ArchiveSettingsTreeView.HelpTextControl.Location = New System.Drawing.Point(0, 0)
        Me.ArchiveSettingsTreeView.HelpTextControl.Name = "helpText"
        Me.ArchiveSettingsTreeView.HelpTextControl.Size = New System.Drawing.Size(49, 15)
        Me.ArchiveSettingsTreeView.HelpTextControl.TabIndex = 0
        Me.ArchiveSettingsTreeView.HelpTextControl.Text = "help text"
        Me.ArchiveSettingsTreeView.HotTracking = True
        Me.ArchiveSettingsTreeView.IgnoreThemeBackground = True
        Me.ArchiveSettingsTreeView.ItemHeight = 20
        Me.ArchiveSettingsTreeView.Location = New System.Drawing.Point(2, 1)
        Me.ArchiveSettingsTreeView.Margin = New System.Windows.Forms.Padding(2)
        Me.ArchiveSettingsTreeView.Name = "ArchiveSettingsTreeView"
        TreeNodeAdv54.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv54.EnsureDefaultOptionedChild = True
        TreeNodeAdv54.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TreeNodeAdv55.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv55.EnsureDefaultOptionedChild = True
        TreeNodeAdv55.Expanded = True
        TreeNodeAdv55.Optioned = True
        TreeNodeAdv55.ShowCheckBox = True
        TreeNodeAdv55.Text = "Hourly Wind Ranges"
        TreeNodeAdv56.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv56.EnsureDefaultOptionedChild = True
        TreeNodeAdv56.ShowCheckBox = True
        TreeNodeAdv56.Text = "72-hr Wind Swath"
        TreeNodeAdv57.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv57.EnsureDefaultOptionedChild = True
        TreeNodeAdv58.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv58.EnsureDefaultOptionedChild = True
        TreeNodeAdv58.Expanded = True
        TreeNodeAdv58.ShowOptionButton = True
        TreeNodeAdv58.Text = "Error Swath"
        TreeNodeAdv59.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv59.EnsureDefaultOptionedChild = True
        TreeNodeAdv59.ShowOptionButton = True
        TreeNodeAdv59.Text = "Swath + Winds"
        TreeNodeAdv57.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv58, TreeNodeAdv59})
        TreeNodeAdv57.ShowCheckBox = True
        TreeNodeAdv57.Text = "120-hr Error Swath"
        TreeNodeAdv60.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv60.EnsureDefaultOptionedChild = True
        TreeNodeAdv60.Expanded = True
        TreeNodeAdv60.ShowCheckBox = True
        TreeNodeAdv60.Text = "Watches/Warnings"
        TreeNodeAdv61.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv61.Enabled = True
        TreeNodeAdv61.EnsureDefaultOptionedChild = True
        TreeNodeAdv61.ShowCheckBox = True
        TreeNodeAdv61.Text = "Wind Prob Locations"
        TreeNodeAdv62.CheckState = System.Windows.Forms.CheckState.Checked
        TreeNodeAdv62.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv62.Enabled = True
        TreeNodeAdv62.EnsureDefaultOptionedChild = True
        TreeNodeAdv62.ShowCheckBox = True
        TreeNodeAdv62.Text = "Actual Track Ahead"
        TreeNodeAdv63.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv63.Enabled = True
        TreeNodeAdv63.EnsureDefaultOptionedChild = True
        TreeNodeAdv64.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv64.EnsureDefaultOptionedChild = True
        TreeNodeAdv64.ShowOptionButton = True
        TreeNodeAdv64.Text = "Direct Hit"
        TreeNodeAdv65.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv65.EnsureDefaultOptionedChild = True
        TreeNodeAdv65.ShowOptionButton = True
        TreeNodeAdv65.Text = "Avg Error Right"
        TreeNodeAdv66.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv66.EnsureDefaultOptionedChild = True
        TreeNodeAdv66.ShowOptionButton = True
        TreeNodeAdv66.Text = "Avg Error Left"
        TreeNodeAdv63.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv64, TreeNodeAdv65, TreeNodeAdv66})
        TreeNodeAdv63.ShowCheckBox = True
        TreeNodeAdv63.ShowPlusMinus = True
        TreeNodeAdv63.Text = "Alternate Track"
        TreeNodeAdv67.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv67.Enabled = True
        TreeNodeAdv67.EnsureDefaultOptionedChild = True
        TreeNodeAdv68.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv68.EnsureDefaultOptionedChild = True
        TreeNodeAdv68.ShowOptionButton = True
        TreeNodeAdv68.Text = "Last 3"
        TreeNodeAdv69.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv69.EnsureDefaultOptionedChild = True
        TreeNodeAdv69.ShowOptionButton = True
        TreeNodeAdv69.Text = "Last 6"
        TreeNodeAdv67.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv68, TreeNodeAdv69})
        TreeNodeAdv67.ShowCheckBox = True
        TreeNodeAdv67.Text = "Advisory Overlays"
        TreeNodeAdv70.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv70.EnsureDefaultOptionedChild = True
        TreeNodeAdv70.ShowCheckBox = True
        TreeNodeAdv70.Text = "Past Track"
        TreeNodeAdv71.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv71.EnsureDefaultOptionedChild = True
        TreeNodeAdv71.ShowCheckBox = True
        TreeNodeAdv71.Text = "Hourly Forecast Positions"
        TreeNodeAdv54.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv55, TreeNodeAdv56, TreeNodeAdv57, TreeNodeAdv60, TreeNodeAdv61, TreeNodeAdv62, TreeNodeAdv63, TreeNodeAdv67, TreeNodeAdv70, TreeNodeAdv71})
        TreeNodeAdv54.Text = "STORM FEATURES"
        TreeNodeAdv72.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv72.EnsureDefaultOptionedChild = True
        TreeNodeAdv72.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TreeNodeAdv73.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv73.EnsureDefaultOptionedChild = True
        TreeNodeAdv74.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv74.EnsureDefaultOptionedChild = True
        TreeNodeAdv74.Text = "Setup..."
        TreeNodeAdv73.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv74})
        TreeNodeAdv73.Optioned = True
        TreeNodeAdv73.ShowCheckBox = True
        TreeNodeAdv73.Text = "Advisory Labels"
        TreeNodeAdv75.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv75.EnsureDefaultOptionedChild = True
        TreeNodeAdv75.Expanded = True
        TreeNodeAdv75.ShowCheckBox = True
        TreeNodeAdv75.Text = "Custom Annotation"
        TreeNodeAdv76.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv76.Enabled = True
        TreeNodeAdv76.EnsureDefaultOptionedChild = True
        TreeNodeAdv76.Expanded = True
        TreeNodeAdv76.ShowCheckBox = True
        TreeNodeAdv76.Text = "Wind Tags"
        TreeNodeAdv77.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv77.Enabled = True
        TreeNodeAdv77.EnsureDefaultOptionedChild = True
        TreeNodeAdv77.Expanded = True
        TreeNodeAdv77.ShowCheckBox = True
        TreeNodeAdv77.Text = "Range Marks"
        TreeNodeAdv78.CheckState = System.Windows.Forms.CheckState.Checked
        TreeNodeAdv78.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv78.EnsureDefaultOptionedChild = True
        TreeNodeAdv78.ShowCheckBox = True
        TreeNodeAdv78.Text = "City Names"
        TreeNodeAdv79.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv79.EnsureDefaultOptionedChild = True
        TreeNodeAdv80.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv80.EnsureDefaultOptionedChild = True
        TreeNodeAdv80.ShowCheckBox = True
        TreeNodeAdv80.Text = "Storm Information"
        TreeNodeAdv81.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv81.EnsureDefaultOptionedChild = True
        TreeNodeAdv81.ShowCheckBox = True
        TreeNodeAdv81.Text = "Storm Features"
        TreeNodeAdv82.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv82.EnsureDefaultOptionedChild = True
        TreeNodeAdv82.ShowCheckBox = True
        TreeNodeAdv82.Text = "Watches-Warnings"
        TreeNodeAdv83.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv83.EnsureDefaultOptionedChild = True
        TreeNodeAdv83.ShowCheckBox = True
        TreeNodeAdv83.Text = "Wind Speeds"
        TreeNodeAdv84.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv84.EnsureDefaultOptionedChild = True
        TreeNodeAdv84.ShowCheckBox = True
        TreeNodeAdv84.Text = "Wind Probabilities"
        TreeNodeAdv85.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv85.EnsureDefaultOptionedChild = True
        TreeNodeAdv85.ShowCheckBox = True
        TreeNodeAdv85.Text = "Rain"
        TreeNodeAdv86.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv86.EnsureDefaultOptionedChild = True
        TreeNodeAdv86.ShowCheckBox = True
        TreeNodeAdv86.Text = "Flood Outlook"
        TreeNodeAdv87.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv87.EnsureDefaultOptionedChild = True
        TreeNodeAdv87.ShowCheckBox = True
        TreeNodeAdv87.Text = "River Gages"
        TreeNodeAdv88.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv88.EnsureDefaultOptionedChild = True
        TreeNodeAdv88.ShowCheckBox = True
        TreeNodeAdv88.Text = "NHC Disclaimer"
        TreeNodeAdv79.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv80, TreeNodeAdv81, TreeNodeAdv82, TreeNodeAdv83, TreeNodeAdv84, TreeNodeAdv85, TreeNodeAdv86, TreeNodeAdv87, TreeNodeAdv88})
        TreeNodeAdv79.Text = "Map Legends"
        TreeNodeAdv72.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv73, TreeNodeAdv75, TreeNodeAdv76, TreeNodeAdv77, TreeNodeAdv78, TreeNodeAdv79})
        TreeNodeAdv72.Text = "ANNOTATION"
        TreeNodeAdv89.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv89.EnsureDefaultOptionedChild = True
        TreeNodeAdv89.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TreeNodeAdv89.Text = "WEB RESOURCES"
        TreeNodeAdv90.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv90.EnsureDefaultOptionedChild = True
        TreeNodeAdv90.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TreeNodeAdv91.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv91.EnsureDefaultOptionedChild = True
        TreeNodeAdv91.Expanded = True
        TreeNodeAdv91.Optioned = True
        TreeNodeAdv91.Text = "Evac Clearance..."
        TreeNodeAdv92.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv92.EnsureDefaultOptionedChild = True
        TreeNodeAdv92.Tag = "http://csc.dalmelia.gov/hurricanes/#"
        TreeNodeAdv92.Text = "Historical Hurricane Tracks"
        TreeNodeAdv90.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv91, TreeNodeAdv92})
        TreeNodeAdv90.Text = "BROWSERS"
        TreeNodeAdv93.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv93.EnsureDefaultOptionedChild = True
        TreeNodeAdv93.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TreeNodeAdv94.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv94.EnsureDefaultOptionedChild = True
        TreeNodeAdv95.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv95.EnsureDefaultOptionedChild = True
        TreeNodeAdv95.Expanded = True
        TreeNodeAdv95.Text = "Manual Edit..."
        TreeNodeAdv96.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv96.EnsureDefaultOptionedChild = True
        TreeNodeAdv96.Text = "Advy Decoder..."
        TreeNodeAdv94.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv95, TreeNodeAdv96})
        TreeNodeAdv94.Optioned = True
        TreeNodeAdv94.Text = "Storm Data Entry"
        TreeNodeAdv97.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv97.EnsureDefaultOptionedChild = True
        TreeNodeAdv97.Text = "Set Evac Options..."
        TreeNodeAdv98.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv98.Enabled = True
        TreeNodeAdv98.EnsureDefaultOptionedChild = True
        TreeNodeAdv99.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv99.EnsureDefaultOptionedChild = True
        TreeNodeAdv99.ShowCheckBox = True
        TreeNodeAdv99.Text = "Toggle Arc"
        TreeNodeAdv100.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv100.EnsureDefaultOptionedChild = True
        TreeNodeAdv100.Text = "Arc Setup..."
        TreeNodeAdv101.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv101.EnsureDefaultOptionedChild = True
        TreeNodeAdv101.Text = "Adjust Speed..."
        TreeNodeAdv98.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv99, TreeNodeAdv100, TreeNodeAdv101})
        TreeNodeAdv98.Text = "Decision Arc"
        TreeNodeAdv102.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv102.Enabled = True
        TreeNodeAdv102.EnsureDefaultOptionedChild = True
        TreeNodeAdv102.Text = "Exercise Wizard"
        TreeNodeAdv103.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv103.EnsureDefaultOptionedChild = True
        TreeNodeAdv104.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv104.EnsureDefaultOptionedChild = True
        TreeNodeAdv104.Expanded = True
        TreeNodeAdv104.Text = "Export Plot (.stm)..."
        TreeNodeAdv105.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv105.EnsureDefaultOptionedChild = True
        TreeNodeAdv105.Text = "Import Plot (.stm)..."
        TreeNodeAdv106.ChildStyle.EnsureDefaultOptionedChild = True
        TreeNodeAdv106.EnsureDefaultOptionedChild = True
        TreeNodeAdv106.Text = "Export to GIS..."
        TreeNodeAdv103.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv104, TreeNodeAdv105, TreeNodeAdv106})
        TreeNodeAdv103.Text = "Export/Import"
        TreeNodeAdv93.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv94, TreeNodeAdv97, TreeNodeAdv98, TreeNodeAdv102, TreeNodeAdv103, TreeNodeAdv112, TreeNodeAdv113, TreeNodeAdv114, TreeNodeAdv115, TreeNodeAdv116})
        TreeNodeAdv93.Text = "UTILITIES"
        Me.ArchiveSettingsTreeView.Nodes.AddRange(New Syncfusion.Windows.Forms.Tools.TreeNodeAdv() {TreeNodeAdv54, TreeNodeAdv72, TreeNodeAdv89, TreeNodeAdv90, TreeNodeAdv93})
        Me.ArchiveSettingsTreeView.SelectedNodeBackground = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.White)
        Me.ArchiveSettingsTreeView.SelectedNodeForeColor = System.Drawing.Color.Blue
        Me.ArchiveSettingsTreeView.ShowCheckBoxes = False
        Me.ArchiveSettingsTreeView.Size = New System.Drawing.Size(202, 298)
        Me.ArchiveSettingsTreeView.TabIndex = 3
        Me.ArchiveSettingsTreeView.Text = "TreeViewAdv2"
        Me.ArchiveSettingsTreeView.ThemesEnabled = True
        Me.ArchiveSettingsTreeView.ToolTipControl.BackColor = System.Drawing.SystemColors.Info
        Me.ArchiveSettingsTreeView.ToolTipControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ArchiveSettingsTreeView.ToolTipControl.Location = New System.Drawing.Point(0, 0)
        Me.ArchiveSettingsTreeView.ToolTipControl.Name = "toolTip"
        Me.ArchiveSettingsTreeView.ToolTipControl.Size = New System.Drawing.Size(41, 15)
        Me.ArchiveSettingsTreeView.ToolTipControl.TabIndex = 1
        Me.ArchiveSettingsTreeView.ToolTipControl.Text = "toolTip"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'StormMapPopUp
        '
        Me.StormMapPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZoomToSelectedStorm, Me.SelectForecastHourToolStripMenuItem, Me.SelectNearestAdvisory, Me.ToolStripSeparator7, Me.AnnotateTextHere, Me.MoveNearestTextHere, Me.DeleteNearestText, Me.DeleteAllText, Me.ToolStripSeparator8, Me.PlaceWindTagHere, Me.RemoveNearestWindTag, Me.popDeleteAllWindTags, Me.ToolStripSeparator9, Me.WindDetailsThisLocation, Me.ToolStripSeparator11, Me.CenterRangeMarksHere, Me.ToolStripSeparator13, Me.MoveStormLabel, Me.ToolStripSeparator1, Me.mnuMoveStormInfoBox})
        Me.StormMapPopUp.Name = "StormMapPopUp"
        Me.StormMapPopUp.Size = New System.Drawing.Size(256, 348)
        '
        'ZoomToSelectedStorm
        '
        Me.ZoomToSelectedStorm.Name = "ZoomToSelectedStorm"
        Me.ZoomToSelectedStorm.Size = New System.Drawing.Size(255, 22)
        Me.ZoomToSelectedStorm.Text = "Zoom To Selected Storm"
        '
        'SelectForecastHourToolStripMenuItem
        '
        Me.SelectForecastHourToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NearestForecastHourToolStripMenuItem, Me.SpecificForecastHourToolStripMenuItem})
        Me.SelectForecastHourToolStripMenuItem.Name = "SelectForecastHourToolStripMenuItem"
        Me.SelectForecastHourToolStripMenuItem.Size = New System.Drawing.Size(255, 22)
        Me.SelectForecastHourToolStripMenuItem.Text = "Select Forecast Hour"
        '
        'NearestForecastHourToolStripMenuItem
        '
        Me.NearestForecastHourToolStripMenuItem.Name = "NearestForecastHourToolStripMenuItem"
        Me.NearestForecastHourToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.NearestForecastHourToolStripMenuItem.Text = "Nearest Forecast Hour"
        '
        'SpecificForecastHourToolStripMenuItem
        '
        Me.SpecificForecastHourToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.txtSpecificHour})
        Me.SpecificForecastHourToolStripMenuItem.Name = "SpecificForecastHourToolStripMenuItem"
        Me.SpecificForecastHourToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.SpecificForecastHourToolStripMenuItem.Text = "Specific Forecast Hour"
        '
        'txtSpecificHour
        '
        Me.txtSpecificHour.BackColor = System.Drawing.SystemColors.Window
        Me.txtSpecificHour.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSpecificHour.Name = "txtSpecificHour"
        Me.txtSpecificHour.Size = New System.Drawing.Size(50, 23)
        '
        'SelectNearestAdvisory
        '
        Me.SelectNearestAdvisory.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsNearestAdv, Me.tsLatestAdv, Me.tsSpecificAdv})
        Me.SelectNearestAdvisory.Name = "SelectNearestAdvisory"
        Me.SelectNearestAdvisory.Size = New System.Drawing.Size(255, 22)
        Me.SelectNearestAdvisory.Text = "Select Advisory"
        '
        'tsNearestAdv
        '
        Me.tsNearestAdv.Name = "tsNearestAdv"
        Me.tsNearestAdv.Size = New System.Drawing.Size(189, 22)
        Me.tsNearestAdv.Text = "Nearest Advisory"
        '
        'tsLatestAdv
        '
        Me.tsLatestAdv.Name = "tsLatestAdv"
        Me.tsLatestAdv.Size = New System.Drawing.Size(189, 22)
        Me.tsLatestAdv.Text = "Current/Last Advisory"
        '
        'tsSpecificAdv
        '
        Me.tsSpecificAdv.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.txtAdvisoryNumber})
        Me.tsSpecificAdv.Name = "tsSpecificAdv"
        Me.tsSpecificAdv.Size = New System.Drawing.Size(189, 22)
        Me.tsSpecificAdv.Text = "Specific Advisory"
        '
        'txtAdvisoryNumber
        '
        Me.txtAdvisoryNumber.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAdvisoryNumber.Name = "txtAdvisoryNumber"
        Me.txtAdvisoryNumber.Size = New System.Drawing.Size(50, 23)
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(252, 6)
        '
        'AnnotateTextHere
        '
        Me.AnnotateTextHere.Name = "AnnotateTextHere"
        Me.AnnotateTextHere.Size = New System.Drawing.Size(255, 22)
        Me.AnnotateTextHere.Text = "Annotate Text Here"
        '
        'MoveNearestTextHere
        '
        Me.MoveNearestTextHere.Name = "MoveNearestTextHere"
        Me.MoveNearestTextHere.Size = New System.Drawing.Size(255, 22)
        Me.MoveNearestTextHere.Text = "Move Nearest Text Here"
        '
        'DeleteNearestText
        '
        Me.DeleteNearestText.Name = "DeleteNearestText"
        Me.DeleteNearestText.Size = New System.Drawing.Size(255, 22)
        Me.DeleteNearestText.Text = "Delete Nearest Text"
        '
        'DeleteAllText
        '
        Me.DeleteAllText.Name = "DeleteAllText"
        Me.DeleteAllText.Size = New System.Drawing.Size(255, 22)
        Me.DeleteAllText.Text = "Delete ALL Text"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(252, 6)
        '
        'PlaceWindTagHere
        '
        Me.PlaceWindTagHere.Name = "PlaceWindTagHere"
        Me.PlaceWindTagHere.Size = New System.Drawing.Size(255, 22)
        Me.PlaceWindTagHere.Text = "Place WindTag Here"
        '
        'RemoveNearestWindTag
        '
        Me.RemoveNearestWindTag.Name = "RemoveNearestWindTag"
        Me.RemoveNearestWindTag.Size = New System.Drawing.Size(255, 22)
        Me.RemoveNearestWindTag.Text = "Delete Nearest WindTag"
        '
        'popDeleteAllWindTags
        '
        Me.popDeleteAllWindTags.Name = "popDeleteAllWindTags"
        Me.popDeleteAllWindTags.Size = New System.Drawing.Size(255, 22)
        Me.popDeleteAllWindTags.Text = "Delete ALL Wing Tags"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(252, 6)
        '
        'WindDetailsThisLocation
        '
        Me.WindDetailsThisLocation.Name = "WindDetailsThisLocation"
        Me.WindDetailsThisLocation.Size = New System.Drawing.Size(255, 22)
        Me.WindDetailsThisLocation.Text = "Wind Timing Report This Location"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(252, 6)
        '
        'CenterRangeMarksHere
        '
        Me.CenterRangeMarksHere.Name = "CenterRangeMarksHere"
        Me.CenterRangeMarksHere.Size = New System.Drawing.Size(255, 22)
        Me.CenterRangeMarksHere.Text = "Show Range Marks Here"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(252, 6)
        '
        'MoveStormLabel
        '
        Me.MoveStormLabel.Name = "MoveStormLabel"
        Me.MoveStormLabel.Size = New System.Drawing.Size(255, 22)
        Me.MoveStormLabel.Text = "Move Nearest Storm Label Here"
        Me.MoveStormLabel.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(252, 6)
        Me.ToolStripSeparator1.Visible = False
        '
        'mnuMoveStormInfoBox
        '
        Me.mnuMoveStormInfoBox.Name = "mnuMoveStormInfoBox"
        Me.mnuMoveStormInfoBox.Size = New System.Drawing.Size(255, 22)
        Me.mnuMoveStormInfoBox.Text = "Move Storm Info Box Here"
        '
        'RPImagesList
        '
        Me.RPImagesList.ImageStream = CType(resources.GetObject("RPImagesList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.RPImagesList.TransparentColor = System.Drawing.Color.Transparent
        Me.RPImagesList.Images.SetKeyName(0, "RP_VA.bmp")
        Me.RPImagesList.Images.SetKeyName(1, "vdemlogo.gif")
        Me.RPImagesList.Images.SetKeyName(2, "SERT3.gif")
        Me.RPImagesList.Images.SetKeyName(3, "NYOEM.bmp")
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripLink1, Me.toolStripMapRefresh, Me.lblStatusBar, Me.lblWindProb, Me.lblLocationLat, Me.lblLocationLon})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 695)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(984, 29)
        Me.StatusStrip1.TabIndex = 9
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'toolStripLink1
        '
        Me.toolStripLink1.BackColor = System.Drawing.Color.Transparent
        Me.toolStripLink1.IsLink = True
        Me.toolStripLink1.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Me.toolStripLink1.Name = "toolStripLink1"
        Me.toolStripLink1.Size = New System.Drawing.Size(62, 24)
        Me.toolStripLink1.Text = "Log Status"
        '
        'toolStripMapRefresh
        '
        Me.toolStripMapRefresh.AutoSize = False
        Me.toolStripMapRefresh.BackColor = System.Drawing.Color.Transparent
        Me.toolStripMapRefresh.Margin = New System.Windows.Forms.Padding(0, 4, 0, 2)
        Me.toolStripMapRefresh.Name = "toolStripMapRefresh"
        Me.toolStripMapRefresh.Size = New System.Drawing.Size(24, 23)
        '
        'lblStatusBar
        '
        Me.lblStatusBar.AutoSize = False
        Me.lblStatusBar.BackColor = System.Drawing.Color.Transparent
        Me.lblStatusBar.Name = "lblStatusBar"
        Me.lblStatusBar.Size = New System.Drawing.Size(680, 24)
        Me.lblStatusBar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWindProb
        '
        Me.lblWindProb.AutoSize = False
        Me.lblWindProb.BackColor = System.Drawing.Color.Transparent
        Me.lblWindProb.Name = "lblWindProb"
        Me.lblWindProb.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblWindProb.Size = New System.Drawing.Size(40, 24)
        '
        'lblLocationLat
        '
        Me.lblLocationLat.AutoSize = False
        Me.lblLocationLat.BackColor = System.Drawing.Color.Transparent
        Me.lblLocationLat.Name = "lblLocationLat"
        Me.lblLocationLat.Size = New System.Drawing.Size(70, 24)
        Me.lblLocationLat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLocationLon
        '
        Me.lblLocationLon.AutoSize = False
        Me.lblLocationLon.BackColor = System.Drawing.Color.Transparent
        Me.lblLocationLon.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblLocationLon.Name = "lblLocationLon"
        Me.lblLocationLon.Size = New System.Drawing.Size(74, 24)
        Me.lblLocationLon.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Archive1
        '
        Me.Archive1.Comment = ""
        Me.Archive1.DestinationDirectory = "."
        Me.Archive1.ExcludePattern = ""
        Me.Archive1.TempFileDirectory = ""
        Me.Archive1.VolumeLabel = ""
        '
        'Ellaza
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(984, 724)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.TextAndMapTab)
        Me.Controls.Add(Me.ActiveAndArchiveTab)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "Ellaza"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HURREVAC                      Hurricane Decision Support for Emergency Management"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.ActiveTreeView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TreeViewPopUp1.ResumeLayout(False)
        CType(Me.ActiveSettingsTreeView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TreeViewPopUp2.ResumeLayout(False)
        Me.MapToolbarPanel.ResumeLayout(False)
        Me.TextBoxPopUpMenu.ResumeLayout(False)
        CType(Me.TextAndMapTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TextAndMapTab.ResumeLayout(False)
        Me.TextAndMapTabPopUp.ResumeLayout(False)
        Me.StormMapTab.ResumeLayout(False)
        Me.AdvisoryTextTab.ResumeLayout(False)
        Me.AdvisoryTextTab.PerformLayout()
        Me.TropicalOutlookTab.ResumeLayout(False)
        CType(Me.ActiveAndArchiveTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ActiveAndArchiveTab.ResumeLayout(False)
        Me.ActiveStormsTab.ResumeLayout(False)
        Me.ArchivesTab.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.ArchiveTreeView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ArchiveSettingsTreeView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StormMapPopUp.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
