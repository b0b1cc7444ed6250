' Holds the controls of a setup form and two event handlers that respond to user input. Toggling
' AutoStatusCheckBox enables or disables Panel1, sets the _changed flag and copies the new checked
' state into CurrentSetupSettings.AutoStatusChanged. Picking a time zone in cboTimeZones stores
' the chosen TimeZoneInfo in UserSelectedTimeZone and builds SelectedTimeZoneAbbrv from the
' initials of that zone's current name. Both handlers write to state outside this class. The time
' zone handler does nothing while LoadingForm is set.
Partial Public Class SetupForm
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events with Handles clauses, as the
    ''' handler for cboTimeZones below does.
    ''' </summary>
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnDefaultUserSettings As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tpDefaultMap As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnLocalDefault As System.Windows.Forms.Button
    Friend WithEvents btnFullSizeDefault As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents HrsOffsetText As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboTimeZones As System.Windows.Forms.ComboBox
    Friend WithEvents CustomOffsetLabel As System.Windows.Forms.Label
    Friend WithEvents CustomAbbrevLabel As System.Windows.Forms.Label
    Friend WithEvents CustomOffsetText As System.Windows.Forms.TextBox
    Friend WithEvents CustomAbbrevText As System.Windows.Forms.TextBox
    Friend WithEvents CustomButton As System.Windows.Forms.RadioButton
    Friend WithEvents ListTimeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SystemTimeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblLocalLR As System.Windows.Forms.Label
    Friend WithEvents lblLocalUL As System.Windows.Forms.Label
    Friend WithEvents lblFullLR As System.Windows.Forms.Label
    Friend WithEvents lblFullUL As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents chkWestPac As System.Windows.Forms.CheckBox
    Friend WithEvents chkSouthPac As System.Windows.Forms.CheckBox
    Friend WithEvents chkCentPac As System.Windows.Forms.CheckBox
    Friend WithEvents chkEastPac As System.Windows.Forms.CheckBox
    Friend WithEvents chkAtlantic As System.Windows.Forms.CheckBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents chkAutoDetectProxySettings As System.Windows.Forms.CheckBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoKTS As System.Windows.Forms.RadioButton
    Friend WithEvents rdoMPH As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents optNautical As System.Windows.Forms.RadioButton
    Friend WithEvents optStatute As System.Windows.Forms.RadioButton
    Friend WithEvents txtInterval As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label

    ''' <summary>
    ''' Keeps Panel1 usable only while the box is checked, and records the new state for the rest of
    ''' the settings.
    ''' </summary>
    Private Sub AutoStatusCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoStatusCheckBox.CheckedChanged
        Panel1.Enabled = AutoStatusCheckBox.Checked
        ' The flag is set on every toggle, so checking and then unchecking the box still counts as
        ' a change.
        _changed = True
        CurrentSetupSettings.AutoStatusChanged = AutoStatusCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Converts the selected zone's display name into a short abbreviation made of the first letter
    ''' of each word in that name.
    ''' </summary>
    Private Sub cboTimeZones_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTimeZones.SelectedValueChanged

        ' While LoadingForm is true, selection changes leave UserSelectedTimeZone and
        ' SelectedTimeZoneAbbrv untouched, so changes made as the form is filled are not recorded.
        If Not LoadingForm Then
            ' Every item in cboTimeZones must be a TimeZoneInfo, or this cast throws
            ' InvalidCastException.
            UserSelectedTimeZone = CType(cboTimeZones.SelectedItem, TimeZoneInfo)
            ' Get the abbreviated, or zoned, name of the current time zone.
            Dim bits() As String
            ' A zone without daylight saving always uses its standard name. Otherwise the name
            ' depends on whether daylight saving is in effect at the current local time.
            If Not UserSelectedTimeZone.SupportsDaylightSavingTime Then
                bits = UserSelectedTimeZone.StandardName.Split(New [Char]() {" "c})
            ElseIf UserSelectedTimeZone.IsDaylightSavingTime(Now) Then
                ' For example, during summer the daylight name "Eastern Daylight Time" is split
                ' into "Eastern", "Daylight" and "Time".
                bits = UserSelectedTimeZone.DaylightName.Split(New [Char]() {" "c})
            Else
                bits = UserSelectedTimeZone.StandardName.Split(New [Char]() {" "c})
            End If
            ' Cleared first so the new abbreviation is not appended to the one from the previous
            ' selection.
            SelectedTimeZoneAbbrv = String.Empty
            For Each s As String In bits
                ' Takes the first character of each word and uppercases it, so "Eastern Daylight
                ' Time" becomes "EDT" and "Eastern Standard Time" becomes "EST".
                SelectedTimeZoneAbbrv &= s.Substring(0, 1).ToUpper
            Next
        End If
    End Sub
End Class
