''' <summary>
''' Opened by the manual entry form's Move Track button. OK shifts every position of the advisory
''' shown there (the initial position and the 12 to 120 hour forecasts) by the degrees entered,
''' in the same boxes and formats the user types into; saving goes on through that form.
''' </summary>
Public Class MoveStormForm

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim MoveNorth As Single = CSng(Val(NorthTextBox.Text))
        Dim MoveWest As Single = CSng(Val(WestTextBox.Text))

        With ManualEntryForm
            MovePosition(.InitLat, .InitLon, .EWInitBtn, MoveNorth, MoveWest)
            MovePosition(.Fcst12Lat, .Fcst12Lon, .EW12Btn, MoveNorth, MoveWest)
            MovePosition(.Fcst24Lat, .Fcst24Lon, .EW24Btn, MoveNorth, MoveWest)
            MovePosition(.Fcst36Lat, .Fcst36Lon, .EW36Btn, MoveNorth, MoveWest)
            MovePosition(.Fcst48Lat, .Fcst48Lon, .EW48Btn, MoveNorth, MoveWest)
            MovePosition(.Fcst72Lat, .Fcst72Lon, .EW72Btn, MoveNorth, MoveWest)
            MovePosition(.Fcst96Lat, .Fcst96Lon, .EW96Btn, MoveNorth, MoveWest)
            MovePosition(.Fcst120Lat, .Fcst120Lon, .EW120Btn, MoveNorth, MoveWest)
        End With
        ManualDataEntryEdited = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' An empty or zero position (no forecast for that hour) stays as it is. Longitudes are
    ''' entered as degrees east or west (the E/W button), so a move west lowers an east longitude.
    ''' </summary>
    Private Sub MovePosition(ByVal LatBox As MaskedTextBox, ByVal LonBox As MaskedTextBox, ByVal EWBtn As Button, ByVal MoveNorth As Single, ByVal MoveWest As Single)
        If Val(LatBox.Text) = 0 AndAlso Val(LonBox.Text) = 0 Then Exit Sub
        LatBox.Text = Format(Val(LatBox.Text) + MoveNorth, " ##.0")
        If EWBtn.Text = "E" Then
            LonBox.Text = Format(Val(LonBox.Text) - MoveWest, " ###.0")
        Else
            LonBox.Text = Format(Val(LonBox.Text) + MoveWest, " ###.0")
        End If
    End Sub

End Class
