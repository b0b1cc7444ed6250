Partial Class Ellaza
    Inherits HurrevacBaseForm

    Friend WithEvents ArchiveSettingsTreeView As Syncfusion.Windows.Forms.Tools.TreeViewAdv
    Friend WithEvents ArchiveCollapseButton As System.Windows.Forms.Button
    Friend WithEvents TextAndMapTabPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveAllAnalysisTabs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RetrieveTextButton As System.Windows.Forms.Button
    Friend WithEvents TabPageAdv1 As Syncfusion.Windows.Forms.Tools.TabPageAdv
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents CopyArchiveToAssortedFolder As ToolStripMenuItem
    Friend WithEvents ZoomToStormMenuItem As ToolStripMenuItem
    Friend WithEvents ZoomToStorm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StormMapPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AnnotateTextHere As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteNearestText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CenterRangeMarksHere As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlaceWindTagHere As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveNearestWindTag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents VersionToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents VersionOKToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Archive1 As Briderix.CalriTo.Zip.Archive
    Friend WithEvents WindDetailsThisLocation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelectNearestAdvisory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelsButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents WarningsButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents ProbsButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents ErrorEllipseButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents ErrorSwathButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents WindSwathButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents WindRingsButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents PreviousAdvisoryButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents NextAdvisoryButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents AnimateButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents TimeBackButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents TimeForwardButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents ZoomOutButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents ZoomInButton As Syncfusion.Windows.Forms.ButtonAdv
    Friend WithEvents FullExtentButton As Syncfusion.Windows.Forms.ButtonAdv
End Class
