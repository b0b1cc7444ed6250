''' <summary>
''' Runs a coordinate-measuring session on the Ellaza map. While the form is open, the shared
''' SettingCoordinatesMeasurement flag is set, the map cursor becomes a crosshair, and the
''' area-select and pan buttons are disabled; closing reverses all three. The measurement state is
''' held in shared variables: the line count, the CoordinatesMeasurePoints array, TotLenN and
''' TotLenS. Load and ClearAll reset these together with the result text boxes. EndLineButton steps
''' the line count back, redraws and restores the previously saved result texts.
''' </summary>
Public Class MeasurementForm

    ''' <summary>
    ''' Holds the map cursor from before the crosshair, saved in Load so FormClosing can put it
    ''' back.
    ''' </summary>
    Dim PreviousCursor As Cursor
    Dim PreviousMode As Integer

    Private Sub MeasurementForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' ClearAll finishes with the measurement flag set True, so the flag has to be cleared
        ' after it rather than before.
        ClearAll()
        Ellaza.StormMap.Cursor = PreviousCursor
        SettingCoordinatesMeasurement = False
        Ellaza.AreaSelectButton.Enabled = True
        Ellaza.PanButton.Enabled = True

    End Sub

    Public Sub MeasurementForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

    End Sub

    Private Sub MeasurementForm_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress


    End Sub


    Private Sub MeasurementForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Places the form at the left screen edge, level with the top of the main window.
        Me.Top = Ellaza.Top
        Me.Left = 0

        Ellaza.AreaSelectButton.Enabled = False
        Ellaza.PanButton.Enabled = False

        SettingCoordinatesMeasurement = True

        CoordinatesMeasurementLines = 0
        ' The loop zeroes indexes 0 to 10, so the shared point array needs at least eleven
        ' entries.
        For Count As Short = 0 To 10 Step 1
            CoordinatesMeasurePoints(Count).Lat = 0
            CoordinatesMeasurePoints(Count).Lon = 0
        Next Count
        TotLenN = 0
        TotLenS = 0

        LatFromText.Text = ""
        LatToText.Text = ""
        LonFromText.Text = ""
        LonToText.Text = ""
        BearingToText.Text = ""
        SegNauticalText.Text = ""
        SegStatuteText.Text = ""
        TotNauticalText.Text = ""
        TotStatuteText.Text = ""

        PreviousCursor = Ellaza.StormMap.Cursor
        Ellaza.StormMap.Cursor = Cursors.Cross


        ' Turns off the main window's TopMost so it no longer stays above this form.
        Ellaza.TopMost = False

    End Sub

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        ClearAll()

    End Sub

    Private Sub ExitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Me.Close()
    End Sub


    Private Sub ClearAll()

        ' The flag is off while DoCoordinatesMeasurement runs with zero lines and zeroed points,
        ' and it is set again afterwards so the session continues.
        SettingCoordinatesMeasurement = False
        CoordinatesMeasurementLineOn = False
        CoordinatesMeasurementLines = 0
        For Count As Short = 0 To 10 Step 1
            CoordinatesMeasurePoints(Count).Lat = 0
            CoordinatesMeasurePoints(Count).Lon = 0
        Next Count
        DoCoordinatesMeasurement()

        SettingCoordinatesMeasurement = True

        TotLenN = 0
        TotLenS = 0

        LatFromText.Text = ""
        LatToText.Text = ""
        LonFromText.Text = ""
        LonToText.Text = ""
        BearingToText.Text = ""
        SegNauticalText.Text = ""
        SegStatuteText.Text = ""
        TotNauticalText.Text = ""
        TotStatuteText.Text = ""

        Ellaza.StormMap.Refresh()

    End Sub

    Private Sub LatFromText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LatFromText.KeyDown
        Dim Msg As String
        Msg = ""

        Dim MsgAfterMsg As String
        MsgAfterMsg = ""

        ' Pressing R turns on recording of map clicks to latslons.txt. Escape is checked only
        ' while recording is on, and it turns recording off.
        If e.KeyCode = Keys.R Then
            Try
                Msg = "Recording map clicks to latslons.txt file - Esc to end"
                MsgBox(Msg)
                RecordingClicksToLatLonFile = True
            Catch ErrObj As Exception
            End Try
        End If
        If RecordingClicksToLatLonFile Then
            If e.KeyCode = Keys.Escape Then
                Try
                    RecordingClicksToLatLonFile = False
                Catch ErrObj As Exception
                End Try
            End If
        End If

    End Sub

    Private Sub EndLineButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EndLineButton.Click

        ' Drops one line from the count and redraws, then copies back the result texts held in the
        ' shared Previous variables.
        CoordinatesMeasurementLines = CoordinatesMeasurementLines - 1
        DoCoordinatesMeasurement()

        SegNauticalText.Text = PreviousSegNauticalText
        SegStatuteText.Text = PreviousSegStatuteText
        TotNauticalText.Text = PreviousTotNauticalText
        TotStatuteText.Text = PreviousTotStatuteText
        BearingToText.Text = PreviousBearingToText

        ' Point setting stays off until ClearAll or a new Load sets the flag again.
        SettingCoordinatesMeasurement = False
    End Sub

End Class
