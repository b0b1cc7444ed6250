' Declares the designer-generated part of the Ellaza form, which inherits HurrevacBaseForm: its
' teardown, its constructor, the controls it holds and its private state fields. Dispose releases
' the designer's component container first, then the map drawing object, and only then passes
' control to the base form. The constructor calls InitializeComponent before anything else. Every
' control field declared here is Nothing until it is assigned, so code that touches them has to
' run after that call.
Imports System.Drawing.Font
Imports ThinkGeo.MapSuite
Imports Syncfusion.Windows.Forms
Imports Microsoft.VisualBasic

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Both cleanup steps are guarded by disposing, so managed objects are released only on an
        ' explicit Dispose call and not on a finalizer-driven call. The Nothing check covers a
        ' form whose container was never created, where calling Dispose on it would throw a
        ' NullReferenceException.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' _mapMaster is disposed only when disposing is True, and before MyBase.Dispose tears
        ' down the form's controls. It is a field of this form, not a member of components, so it
        ' has to be released here.
        If disposing AndAlso _mapMaster IsNot Nothing Then _mapMaster.Dispose()
        ' The base call comes last and runs whether or not disposing is True, so the base form's
        ' own cleanup always happens after this form's resources have been handled.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents, so handlers elsewhere in this partial class can attach
    ''' to it with Handles clauses. Assigning a new object to one of these fields unhooks the
    ''' handlers from the old instance and hooks them to the new one.
    ''' </summary>
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents SetupButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HelpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnUpdateNow As System.Windows.Forms.ToolStripButton
    Friend WithEvents TropOutlookTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents DropDownButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents MinimizePanelButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AdvisoryTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TreeViewPopUp1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TreeViewPopUp2 As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' MainTimer, TimeoutTimer and AnimateTimer are Windows Forms timers. Their Tick events are
    ''' raised on the UI thread, so a handler can read and change controls without marshalling.
    ''' </summary>
    Friend WithEvents MainTimer As System.Windows.Forms.Timer
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AnalysisButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TimeoutTimer As System.Windows.Forms.Timer
    Friend WithEvents ActiveTreeView As Syncfusion.Windows.Forms.Tools.TreeViewAdv
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ActiveSettingsTreeView As Syncfusion.Windows.Forms.Tools.TreeViewAdv
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents MapToolbarPanel As System.Windows.Forms.Panel
    Friend WithEvents TextAndMapTab As Syncfusion.Windows.Forms.Tools.TabControlAdv
    Friend WithEvents StormMapTab As Syncfusion.Windows.Forms.Tools.TabPageAdv
    Friend WithEvents AdvisoryTextTab As Syncfusion.Windows.Forms.Tools.TabPageAdv
    Friend WithEvents TropicalOutlookTab As Syncfusion.Windows.Forms.Tools.TabPageAdv
    Friend WithEvents ActiveAndArchiveTab As Syncfusion.Windows.Forms.Tools.TabControlAdv
    Friend WithEvents ActiveStormsTab As Syncfusion.Windows.Forms.Tools.TabPageAdv
    Friend WithEvents ArchivesTab As Syncfusion.Windows.Forms.Tools.TabPageAdv
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents ArchiveTreeView As Syncfusion.Windows.Forms.Tools.TreeViewAdv
    Friend WithEvents SeparatorPanel1 As System.Windows.Forms.Panel
    Friend WithEvents SeparatorPanel3 As System.Windows.Forms.Panel
    Friend WithEvents SeparatorPanel2 As System.Windows.Forms.Panel
    Friend WithEvents SeparatorPanel4 As System.Windows.Forms.Panel
    Friend WithEvents AnimateTimer As System.Windows.Forms.Timer
    Friend WithEvents ActiveCollapseButton As System.Windows.Forms.Button
    Friend WithEvents PanButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents AreaSelectButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents MoveNearestTextHere As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteAllText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RPImagesList As System.Windows.Forms.ImageList
    Friend WithEvents TextBoxPopUpMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSummaryPDF As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnBack As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents btnForward As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents btnReset As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MoveStormLabel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatusBar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents toolStripLink1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents toolStripMapRefresh As Syncfusion.Windows.Forms.Tools.StatusStripLabel
    Friend WithEvents rdoForecast As System.Windows.Forms.RadioButton
    Friend WithEvents rdoPubAdv As System.Windows.Forms.RadioButton
    Friend WithEvents SeparatorPanel5 As System.Windows.Forms.Panel
    ''' <summary>
    ''' StormMap is the map control hosted on the form. It is separate from _mapMaster, which is a
    ''' plain field and is disposed explicitly in Dispose.
    ''' </summary>
    Friend WithEvents StormMap As ThinkGeo.MapSuite.DesktopEdition.WinformsMap

    Friend WithEvents lblWindProb As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMoveStormInfoBox As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popRenameTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popExportToExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblLocationLat As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblLocationLon As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ZoomToSelectedStorm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsNearestAdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsSpecificAdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtAdvisoryNumber As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsLatestAdv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectForecastHourToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NearestForecastHourToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpecificForecastHourToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtSpecificHour As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents popDeleteAllWindTags As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' InitializeComponent has to stay the first call here. Any setup added below it can rely on
    ''' the control fields being assigned, and setup placed above it would find them still Nothing.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private HttpError As String
    ''' <summary>
    ''' _mapMaster is declared WithEvents so its events can be handled with Handles clauses. It is
    ''' not added to components, which is why Dispose releases it separately.
    ''' </summary>
    Private WithEvents _mapMaster As mapDraw_ThinkGeoV6

    Private DefaultMapToolBackColor As Color
    Private mouseLocation As System.Windows.Forms.DataGridViewCellEventArgs
    ''' <summary>
    ''' Field initializers such as preLoad = True run after the base constructor and before the
    ''' constructor body. These starting values are therefore already in place when
    ''' InitializeComponent runs. A class-level Dim is Private in a class.
    ''' </summary>
    Dim preLoad As Boolean = True
    Private _drawingHistory As Boolean = False
    Private _wantedItems As A_PublicSubs.ItemsDisplayed
    Private _otherItems As A_PublicSubs.ItemsDisplayed
    Private _userSetDefault As Boolean = False
    Private _archiveStormDefault As A_PublicSubs.ItemsDisplayed
    Private _keyDownWindTag As Boolean = False
    ''' <summary>
    ''' _mapSettings is created with New when the form is constructed, so it starts out as an
    ''' object. By contrast, _basicItemsStorm, _rain, _flood and the other reference fields without
    ''' an initializer start as Nothing.
    ''' </summary>
    Dim _mapSettings As New MapSettings
    Dim _basicItemsStorm As Storm
    Dim _rain As Rain
    ''' <summary>
    ''' The explicit = Nothing on _oldRain and _oldFlood matches the default value, so they start in
    ''' the same state as _oldRiverGages, which has no initializer.
    ''' </summary>
    Dim _oldRain As Rain = Nothing
    Dim _flood As Floods
    Dim _oldFlood As Floods = Nothing
    Dim _riverGages As RiverGageCollection
    Dim _oldRiverGages As RiverGageCollection
    Dim _exWizDisplayHolder As DisplaySettings
    Dim _activeStormsShowing As List(Of String)
    Dim _archiveStormsShowing As List(Of String)
    Dim _exWizOn As Boolean = False
    ''' <summary>
    ''' _modeInterOver uses a type nested inside TrackZoomInWithoutShiftKey. It has no initializer
    ''' and stays Nothing until it is assigned.
    ''' </summary>
    Dim _modeInterOver As TrackZoomInWithoutShiftKey.ModeInteractiveOverlay
    Private _recordHistory As Boolean = False
    Dim _hereMouse As MouseEventArgs
    Private _tabSwitch As Boolean = False
    ''' <summary>
    ''' _inFinalize has no initializer, so it starts as False, the default for Boolean.
    ''' </summary>
    Dim _inFinalize As Boolean
    Dim _archivedTidesFile As String
    ''' <summary>
    ''' _printGraphicsDir starts as String.Empty rather than Nothing, unlike _archivedTidesFile.
    ''' String members such as Length can be called on it without a Nothing check.
    ''' </summary>
    Dim _printGraphicsDir As String = String.Empty
    Private _expandCollapse As Boolean = False
End Class
