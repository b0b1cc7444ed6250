' Declares the fields, controls and disposal logic for a Windows Forms manual-entry dialog that
' derives from HurrevacBaseForm. The constructor builds the controls, and Dispose releases the
' designer's component container before the base form cleans up. The form-level fields hold text
' for the entry boxes plus original, edited and test date/time values, with the test position
' arrays and wind-range multipliers shared between the form's methods.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ManualEntryForm
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' InitializeComponent must run first, because the WithEvents control fields stay Nothing until
    ''' it assigns them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for an explicit Dispose call, not finalization, and components
        ' can be Nothing when no designer component needed a container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in every case, so the form's own resources are released even when
        ' components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers with Handles clauses attach to these controls automatically
    ''' whenever a field is assigned.
    ''' </summary>
    Friend WithEvents WarningsButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents WestPacLabel As System.Windows.Forms.Label
    Friend WithEvents ManualDataEntryTimer As System.Windows.Forms.Timer
    Friend WithEvents SpecialOptionsButton As System.Windows.Forms.Button
    Friend WithEvents CleanUpButton As System.Windows.Forms.Button
    Friend WithEvents MoveTrackButton As System.Windows.Forms.Button
    Friend WithEvents AdvyTextButton As System.Windows.Forms.Button
    Friend WithEvents WindProbsButton As System.Windows.Forms.Button

    Dim LoadingComboBoxItems As Boolean
    Dim DontDoAgain As Boolean
    Dim BoxesFilled As Boolean
    ''' <summary>
    ''' VB array bounds are inclusive upper indexes, so each of these arrays holds 8 entries (0 to
    ''' 7) and the Range arrays below hold 24 (0 to 23).
    ''' </summary>
    Dim LatBox(7) As String
    Dim LonBox(7) As String
    Dim EWText(7) As String
    Dim MaxWindBox(7) As String
    Dim Range34Box(23) As String
    Dim Range50Box(23) As String
    Dim Range64Box(23) As String
    Dim PressBox As String
    Dim ThisControlName As String
    Dim OrigTime As Integer
    Dim OrigDate As Integer
    Dim OrigMonth As Integer
    Dim OrigYear As Integer
    Dim OriginalFilePath As String
    Dim OriginalFileRecord As Integer
    Dim EditTime As Integer
    Dim EditDate As Integer
    Dim EditMonth As Integer
    Dim EditYear As Integer
    Dim CurrentContainer As GroupBox
    ''' <summary>
    ''' Declared with upper bound 8, so each holds 9 values (0 to 8), one more than the
    ''' LatBox/LonBox arrays.
    ''' </summary>
    Dim TestLat(8) As Single
    Dim TestLon(8) As Single
    Dim SpeedOK As Boolean
    Private NewRecord As Short
    Private TestAdvyNum As Integer
    Private TestAdvyType As Integer
    Private TestYear As Integer
    Private TestMonth As Integer
    Private TestDate As Integer
    Private TestTime As Integer
    Private TestRecordNumber As Integer
    Private OrigWindRangeMultiplier As Single
    Private WindRangeMultiplier As Single
    Private SEWindRangeMultiplier As Single
    Private SWWindRangeMultiplier As Single
    Private NWWindRangeMultiplier As Single
    ''' <summary>
    ''' Starts False on a new form instance.
    ''' </summary>
    Private dataIsDirty As Boolean = False
    Private previousAdvNumber As Integer

End Class
