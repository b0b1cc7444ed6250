''' <summary>
''' Copies the main form's current storm map extent into the standard or local default-map setting,
''' and places itself at the top-left corner on load.
''' </summary>
Public Class SetDefaultMapsForm
    Private Sub FullSizeMapButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FullSizeMapButton.Click
        ' Reads the extent at click time, so whatever view the map shows then replaces the
        ' previous standard default.
        MapStandardExtent = My.Forms.Ellaza.StormMap.CurrentExtent
    End Sub

    Private Sub LocalMapButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocalMapButton.Click
        ' Same capture as above, but stores the view as the local default.
        MapLocalExtent = My.Forms.Ellaza.StormMap.CurrentExtent
    End Sub

    Private Sub SetDefaultMapsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Top and Left of zero put the dialog at its parent area's top-left corner.
        Me.Top = 0
        Me.Left = 0
        ' Clears TopMost on Ellaza so this TopMost dialog alone stays in front.
        My.Forms.Ellaza.TopMost = False

    End Sub

    Private Sub ExitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Me.Close()
    End Sub

End Class
