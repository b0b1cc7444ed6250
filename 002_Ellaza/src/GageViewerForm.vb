Public Class GageViewerForm
    ''' <summary>
    ''' Disposed before a reload and in Dispose.
    ''' </summary>
    Dim MyImage As Bitmap
    Dim OrigFormHeight As Integer
    Dim OrigFormWidth As Integer
    Dim OrigMapHeight As Integer
    Dim OrigMapWidth As Integer

    Private Sub GageViewerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'If first time through and already have a jpg in picture box, dispose of it
        If Not MyImage Is Nothing Then MyImage.Dispose()
        GagePictureBox.SizeMode = PictureBoxSizeMode.StretchImage
        'open the jpg from the file
        MyImage = New Bitmap(IO.File.OpenRead(GageViewerFileToLoad))

        GagePictureBox.Image = MyImage
        ' Always set size mode to  stretch because otherwise load needs to know the original size of the previous file
        ' and a little guess work is needed.  It may be good to add a load to map to keep it open but make it active
        OrigFormHeight = Me.Height
        OrigFormWidth = Me.Width

        ' Captured at load, before any button resizes anything; OriginalSizeMapButton_Click
        ' restores these values.
        OrigMapHeight = GagePictureBox.Height
        OrigMapWidth = GagePictureBox.Width
        Me.Top = RiverGageForm.Bottom
        Me.Left = RiverGageForm.Left
        Ellaza.TopMost = False   'only want storms to be on top
    End Sub

    Private Sub FullSizeMapButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FullSizeMapButton.Click
        ' AutoSize resizes the box to the bitmap, so the box size read below is the image's own
        ' size.
        GagePictureBox.SizeMode = PictureBoxSizeMode.AutoSize
        ' The 36 and 92 margins must match those in ScaleToFitMapButton_Click so the frame around
        ' the picture stays the same between views.
        Me.Width = GagePictureBox.Width + 36
        Me.Height = GagePictureBox.Height + 92
    End Sub

    Private Sub OriginalSizeMapButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OriginalSizeMapButton.Click
        Me.Width = OrigFormWidth
        Me.Height = OrigFormHeight

        GagePictureBox.Height = OrigMapHeight
        GagePictureBox.Width = OrigMapWidth
        GagePictureBox.SizeMode = PictureBoxSizeMode.StretchImage
    End Sub

    Private Sub ScaleToFitMapButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScaleToFitMapButton.Click
        GagePictureBox.Height = Me.Height - 92
        GagePictureBox.Width = Me.Width - 36
        GagePictureBox.SizeMode = PictureBoxSizeMode.StretchImage
        'make map fill the space - this causes the flicker and stuff
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Both settings are made before ShowDialog so the print form knows what to print.
        PrintCalledFromFloatingReport = False
        PrintSelection = TypeOfPrint.PrintRiverGageMap
        PrintForm.ShowDialog()

    End Sub
End Class
