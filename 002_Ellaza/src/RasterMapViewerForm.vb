''' <summary>
''' Shows raster map images from the maps folder in a picture box and lets the user switch between
''' them, step through numbered series, resize, pan and print. On load it lists .png files whose
''' first two letters are a state code from a fixed list and whose sixth character is S, E or T. An
''' entry gets a county name and map type when its first five characters match a computed county
''' record. Choosing an entry finds the real file and loads it through LoadThisMap, which the file
''' dialog and the forward and back buttons also use. CheckMultiFileButtons counts entries with the
''' same six-character prefix so stepping can cycle through a series. MyImage, CurrentRasterFil and
''' DefaultRasterFil are shared by all these handlers.
''' </summary>
Public Class RasterMapViewerForm
    Inherits HurrevacBaseForm


    ''' <summary>
    ''' The bitmap on display; each loader disposes the previous one when replacing it, which also
    ''' releases the lock GDI+ keeps on a file opened by path.
    ''' </summary>
    Private MyImage As Bitmap
    ''' <summary>
    ''' Form and picture box sizes captured at the end of Load and restored by
    ''' OriginalSizeMapButton_Click.
    ''' </summary>
    Private OrigFormHeight As Integer
    Private OrigFormWidth As Integer
    Private OrigMapHeight As Integer
    Private OrigMapWidth As Integer
    ''' <summary>
    ''' When True, the next SelectedIndexChanged event is swallowed and the flag reset, so one
    ''' selection change skips the reload.
    ''' </summary>
    Private DontDoItAgain As Boolean
    ''' <summary>
    ''' Count of list entries sharing the current map's first six characters; forward and back wrap
    ''' around at this count.
    ''' </summary>
    Private NumberOfLikeMaps As Integer
    Private NumberOfThisMap As Integer
    ''' <summary>
    ''' Number of .png files accepted into the list; it excludes the "NONE" placeholder and bounds
    ''' every scan of MapsCombo.Items.
    ''' </summary>
    Private MapFileCount As Integer
    ''' <summary>
    ''' Map file names relative to MapsDir; DefaultRasterFil is the one Load tries to reselect, and
    ''' every selection or step updates both.
    ''' </summary>
    Private CurrentRasterFil As String
    Private DefaultRasterFil As String
    Private MapsDir As String

    Private Sub RasterMapViewerForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim I As Short
        Dim MapType As String = ""
        Dim MapEntry As String = ""
        Dim MapFilname As String = ""
        Dim MapTypeInitial As String = ""
        Dim Temp As String = ""
        Dim StatePosition As Short
        Dim FoundIt As Boolean
        Dim TempString As String = ""


        MapsDir = Folders.MapsFileDirectory
        ' Add maps to selection box
        MapFileCount = 0
        ' Dir with a pattern starts the enumeration and returns the first match; later calls to
        ' Dir() with no argument return the rest, so the first name is handled here and the others
        ' in the loop below.
        TempString = Dir(MapsDir & "\*.png")
        FoundIt = False

        ' Allow for no current maps in study
        If TempString = "" Then
            MapsCombo.Items.Add("NONE")
            MapsCombo.SelectedIndex = 0
            Exit Sub
        End If

        MapFilname = UCase(Strings.Left(TempString, 2))
        MapTypeInitial = UCase(Mid(TempString, 6, 1))
        StatePosition = InStr("TXOKARLATNMSALGAFLSCNCVAWVKYMDDEPANJNYCTRIMAVTNHMEPRVIHI", MapFilname)
        ' Keeps a name only if its first two letters match a code starting at an odd position in
        ' the list. "TX" gives 1, and (1-1)/2 = 0 is whole, so it is kept; "XO" gives 2, and 0.5
        ' is not whole; no match gives 0, and -0.5 is not whole, so both are skipped.
        If ((StatePosition - 1) / 2) <> Int((StatePosition - 1) / 2) Then
            ' do nothing, this is because the nws creates maps for FCST and OBS  timesteps
        Else
            ' If not S E or T then do nothing
            If InStr("SET", MapTypeInitial) = 0 Then
                GoTo SkipAhead
            End If

            If MapTypeInitial = "S" Then
                ' File of type:   TXS_WINDOW_20050824.png   (or *.bmp)
                MapType = "Surge Map"
            End If
            If MapTypeInitial = "E" Then
                MapType = "Evacuation Zones"
            End If
            If MapTypeInitial = "T" Then
                MapType = "Transp. Routes"
            End If
            ' Counts only accepted files, so MapFileCount equals the number of entries added.
            MapFileCount += 1
            MapEntry = UCase(TempString)

            ' A county whose CountyFIPS equals the first five characters adds " - ", its
            ' two-letter prefix, its county name and the map type to the entry. Otherwise the
            ' entry is only the upper-cased file name. Either way the entry begins with the file
            ' name, which later handlers cut out with Left(..., 12).
            For I = 0 To NumCountiesWithWindsComputed - 1
                If UCase(EdgeCoordsArray(I).CountyFIPS) = UCase(Strings.Left(MapEntry, 5)) Then
                    MapEntry = UCase(TempString) & " - " & Strings.Left(EdgeCoordsArray(I).CountyFIPS, 2) & " " & EdgeCoordsArray(I).CountyName & " " & MapType
                    Exit For
                End If
            Next

            MapsCombo.Items.Add(MapEntry)

        End If
SkipAhead:
        ' Applies the same filter to each remaining file until Dir() returns an empty string.
        Do While True
            TempString = Dir()

            If TempString = "" Then
                Exit Do
            End If

            MapFilname = UCase(Strings.Left(TempString, 2))
            MapTypeInitial = UCase(Mid(TempString, 6, 1))
            StatePosition = InStr("TXOKARLATNMSALGAFLSCNCVAWVKYMDDEPANJNYCTRIMAVTNHMEPRVIHI", MapFilname)
            If ((StatePosition - 1) / 2) <> Int((StatePosition - 1) / 2) Then
                ' do nothing, this is because the nws creates maps for FCST and OBS  timesteps
            Else
                ' If not S E or T then do nothing
                If InStr("SET", MapTypeInitial) = 0 Then
                    GoTo SkipAhead2
                End If

                If MapTypeInitial = "S" Then
                    ' File of type:   TXS_WINDOW_20050824.png   (or *.bmp)
                    MapType = "Surge Map"
                End If
                If MapTypeInitial = "E" Then
                    MapType = "Evacuation Zones"
                End If
                If MapTypeInitial = "T" Then
                    MapType = "Transp. Routes"
                End If
                MapFileCount += 1
                MapEntry = UCase(TempString)
                For I = 0 To NumCountiesWithWindsComputed - 1
                    If UCase(EdgeCoordsArray(I).CountyFIPS) = UCase(Strings.Left(TempString, 5)) Then
                        MapEntry = UCase(TempString) & " - " & Strings.Left(EdgeCoordsArray(I).CountyFIPS, 2) & " " & EdgeCoordsArray(I).CountyName & " " & MapType
                        Exit For
                    End If
                Next

                MapsCombo.Items.Add(MapEntry)
            End If
SkipAhead2:
        Loop

        If MapsCombo.Items.Count = 0 Then
            MapsCombo.Items.Add("NONE")
        End If
        ' Setting SelectedIndex raises MapsCombo_SelectedIndexChanged, which loads the first entry
        ' (or returns at once for "NONE") and sets CurrentRasterFil and DefaultRasterFil to that
        ' file's real name.
        MapsCombo.SelectedIndex = 0

        ' Reselects the first entry whose first five characters match DefaultRasterFil; a change
        ' of index raises the selection handler again and loads that map.
        For I = 0 To MapFileCount - 1
            If UCase(LTrim(Strings.Left(MapsCombo.Items(I), 5))) = UCase(LTrim(Strings.Left(DefaultRasterFil, 5))) Then
                MapsCombo.SelectedIndex = I
                Exit For
            End If
        Next


        ' "NONE" is the only entry when the folder holds no .png map of a listed state and type.
        If InStr(UCase(MapsCombo.Items(0)), "NONE") > 0 Then
            Exit Sub
        End If

        If DefaultRasterFil <> "" Then
            CurrentRasterFil = DefaultRasterFil
        Else
            ' Names are taken as 12 characters: a five-character prefix, the type letter, a
            ' two-digit sequence number and a four-character extension. So Left 12 recovers
            ' "TX001S01.PNG" from an entry such as "TX001S01.PNG - ...".
            MapFilname = Strings.Left(LTrim(MapsCombo.Items(0)), 12)
            CurrentRasterFil = MapFilname

            DefaultRasterFil = MapFilname

        End If

        ' The map is loaded again here even when the selection handler has already loaded it; the
        ' old bitmap is disposed first.
        Temp = MapsDir & "\" & CurrentRasterFil


        CheckMultiFileButtons()

        Me.Text = "Ellaza Graphics Viewer - " & Temp

        If Not (MyImage Is Nothing) Then
            MyImage.Dispose()
        End If

        MapsPictureBox.SizeMode = PictureBoxSizeMode.StretchImage

        MyImage = New Bitmap(IO.Path.GetFullPath(Temp))
        MapsPictureBox.Image = MyImage

        ' Taken after the first image is shown, as the baseline that OriginalSizeMapButton_Click
        ' returns to.
        OrigFormHeight = Me.Height
        OrigFormWidth = Me.Width
        OrigMapHeight = MapsPictureBox.Height
        OrigMapWidth = MapsPictureBox.Width

        Me.Top = 0
        Me.Left = 0
        ' Clearing TopMost on Ellaza stops that window from staying above this viewer.
        Ellaza.TopMost = False

        ' The pan buttons start hidden; only ExpandButton_Click shows them, and only when the
        ' screen caps the form's size.
        UpButton.Visible = False
        DownButton.Visible = False
        LeftButton.Visible = False
        RightButton.Visible = False

        ' The tooltips note that a right-click pans further: 150 pixels instead of 30.
        Dim toolTip1 As New ToolTip()
        toolTip1.SetToolTip(Me.UpButton, "View UP /RightClick=++")
        toolTip1.SetToolTip(Me.DownButton, "View DOWN /RightClick=++")
        toolTip1.SetToolTip(Me.LeftButton, "View LEFT /RightClick=++")
        toolTip1.SetToolTip(Me.RightButton, "View RIGHT /RightClick=++")

    End Sub

    Private Sub OriginalSizeMapButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OriginalSizeMapButton.Click

        ' Returns to the sizes recorded at the end of Load and moves the picture box back to the
        ' origin, undoing any panning.
        Me.Width = OrigFormWidth
        Me.Height = OrigFormHeight
        MapsPictureBox.Height = OrigMapHeight
        MapsPictureBox.Width = OrigMapWidth
        MapsPictureBox.SizeMode = PictureBoxSizeMode.StretchImage


        MapsPictureBox.Top = 0
        MapsPictureBox.Left = 0

        MapsPictureBox.Refresh()

        UpButton.Visible = False
        DownButton.Visible = False
        LeftButton.Visible = False
        RightButton.Visible = False

    End Sub

    Private Sub ScaleToFitMapButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScaleToFitMapButton.Click

        ' Uses the same 92 and 36 pixel margins that ExpandButton_Click adds; a 1000 by 800 form
        ' gives a 964 by 708 box.
        MapsPictureBox.Height = Me.Height - 92
        MapsPictureBox.Width = Me.Width - 36
        MapsPictureBox.SizeMode = PictureBoxSizeMode.StretchImage

        MapsPictureBox.Top = 0
        MapsPictureBox.Left = 0

        MapsPictureBox.Refresh()

        UpButton.Visible = False
        DownButton.Visible = False
        LeftButton.Visible = False
        RightButton.Visible = False

    End Sub
    ''' <summary>
    ''' Counts entries whose first six characters, compared case-insensitively, equal
    ''' CurrentRasterFil's, which means the same prefix and type letter. TX001S01, TX001S02 and
    ''' TX001S03 give 3, and any count above one enables forward and back. NumberOfThisMap holds the
    ''' two-digit number from characters 7 and 8.
    ''' </summary>
    Private Sub CheckMultiFileButtons()
        Dim I As Short
        NumberOfLikeMaps = 0
        NumberOfThisMap = Val(Mid(CurrentRasterFil, 7, 2))
        For I = 0 To MapFileCount - 1

            If UCase(LTrim(Strings.Left(MapsCombo.Items(I), 6))) = UCase(LTrim(Strings.Left(CurrentRasterFil, 6))) Then
                NumberOfLikeMaps += 1
            End If

        Next
        If NumberOfLikeMaps > 1 Then
            ForwardButton.Enabled = True
            BackButton.Enabled = True
        Else
            ForwardButton.Enabled = False
            BackButton.Enabled = False

        End If

    End Sub


    ''' <summary>
    ''' Builds the new bitmap before disposing the old one, so a path that fails to load leaves the
    ''' current image and title in place. Exceptions are swallowed, and blank paths, including a
    ''' cancelled file dialog, return at once.
    ''' </summary>
    Sub LoadThisMap(ByVal ThisMap As String)

        If Trim(ThisMap) = "" Then Exit Sub

        Try

            Dim NewImage As New Bitmap(IO.Path.GetFullPath(ThisMap))
            If Not (MyImage Is Nothing) Then
                MyImage.Dispose()
            End If
            MyImage = NewImage

            MapsPictureBox.Image = MyImage
            Me.Text = "Ellaza Graphics Viewer - " & ThisMap
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    Private Sub MapsCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MapsCombo.SelectedIndexChanged
        Dim RasterFil As String = ""
        Dim ThisMap As String = ""

        If DontDoItAgain = True Then
            DontDoItAgain = False
            Exit Sub
        End If

        ' Cuts the upper-cased file name from the start of the entry.
        RasterFil = LTrim(Strings.Left(MapsCombo.Items(MapsCombo.SelectedIndex), 12))
        If InStr(RasterFil, "NONE") > 0 Then Exit Sub
        ' The entry shows the name upper-cased; the map loads from the file's own name.
        RasterFil = IO.Path.GetFileName(Array.Find(IO.Directory.GetFiles(MapsDir), Function(m) UCase(IO.Path.GetFileName(m)) = RasterFil))

        ' Both are set so a later Load reselects this map and stepping starts from it.
        CurrentRasterFil = RasterFil
        DefaultRasterFil = RasterFil

        ThisMap = MapsDir & "\" & CurrentRasterFil


        ' Runs before the load, so the step buttons match the new map's series even if the image
        ' fails to load.
        CheckMultiFileButtons()

        LoadThisMap(ThisMap)

    End Sub

    Private Sub ForwardButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForwardButton.Click
        Dim ThisMap As String = ""
        Dim RasterFil As String = ""
        Dim NumStr As String = ""
        Dim Num As Short
        Dim ThisTime As Short
        Dim I As Short

        Try

            ' Reads the sequence number from characters 7 and 8 of the selected entry's name and
            ' adds one, wrapping to "01" past NumberOfLikeMaps. This assumes the series runs from
            ' 01 with no gaps; "TX001S03.PNG" with 3 like maps gives 4, which wraps to
            ' "TX001S01.PNG".
            RasterFil = UCase(LTrim(Strings.Left(MapsCombo.Items(MapsCombo.SelectedIndex), 12)))
            Num = Val(Mid(RasterFil, 7, 2))
            ThisTime = Num + 1

            If ThisTime > NumberOfLikeMaps Then
                NumStr = "01"
            Else
                ' Str puts a leading space before positive numbers, hence LTrim; prefixing "00"
                ' and keeping two characters pads the number, so 2 becomes "02".
                NumStr = Strings.Right("00" & LTrim(Str(ThisTime)), 2)
            End If

            RasterFil = Strings.Left(RasterFil, 6) & NumStr & Strings.Right(RasterFil, 4)

            CurrentRasterFil = RasterFil
            DefaultRasterFil = RasterFil

            ThisMap = MapsDir & "\" & CurrentRasterFil

            ' Selecting the matching entry raises the selection handler, which finds the file's
            ' real name and loads it; LoadThisMap then loads the upper-cased path again. If no
            ' entry matches, the selection stays as it was.
            For I = 0 To MapFileCount - 1
                If InStr(UCase(MapsCombo.Items(I)), CurrentRasterFil) > 0 Then
                    MapsCombo.SelectedIndex = I
                    Exit For
                End If
            Next
            LoadThisMap(ThisMap)
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        Dim ThisMap As String = ""
        Dim RasterFil As String = ""
        Dim NumStr As String = ""
        Dim Num As Short
        Dim ThisTime As Short
        Dim I As Short

        Try

            RasterFil = UCase(LTrim(Strings.Left(MapsCombo.Items(MapsCombo.SelectedIndex), 12)))
            Num = Val(Mid(RasterFil, 7, 2))

            ' Stepping back below 1 wraps to the highest number: 01 with 3 like maps gives 03.
            ThisTime = Num - 1
            If ThisTime < 1 Then
                NumStr = Strings.Right("00" & LTrim(Str(NumberOfLikeMaps)), 2)
            Else
                NumStr = Strings.Right("00" & LTrim(Str(ThisTime)), 2)
            End If

            RasterFil = Strings.Left(RasterFil, 6) & NumStr & Strings.Right(RasterFil, 4)

            CurrentRasterFil = RasterFil
            DefaultRasterFil = RasterFil

            ThisMap = MapsDir & "\" & CurrentRasterFil



            For I = 0 To MapFileCount - 1
                If InStr(UCase(MapsCombo.Items(I)), CurrentRasterFil) > 0 Then
                    MapsCombo.SelectedIndex = I
                    Exit For
                End If
            Next

            LoadThisMap(ThisMap)
        Catch ex As Exception
            Exit Sub
        End Try


    End Sub

    Private Sub FileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileButton.Click
        Dim NewMapFil As String = ""
        ' Clearing FileName first means a cancelled dialog leaves it empty, and LoadThisMap
        ' ignores an empty path.
        OpenMapFileDialog.FileName = ""
        OpenMapFileDialog.InitialDirectory = Folders.MapsFileDirectory
        OpenMapFileDialog.Title = "Open A Map Graphic to view"



        OpenMapFileDialog.Filter = "All Formats|*.*|JPEG format|*.jpg|PNG Format|*.png|BMP Format|*.bmp|PCX format|*.pcx"

        OpenMapFileDialog.ShowDialog()

        NewMapFil = OpenMapFileDialog.FileName

        ' A file picked here is not part of a listed series, so stepping is disabled;
        ' CurrentRasterFil stays as it was.
        ForwardButton.Enabled = False
        BackButton.Enabled = False


        LoadThisMap(NewMapFil)


    End Sub

    Private Sub PrintButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintButton.Click

        ' The shared print settings are set before the print dialog opens modally.
        PrintCalledFromFloatingReport = False
        PrintSelection = TypeOfPrint.PrintRasterViewerMap
        PrintForm.ShowDialog()

    End Sub

    Private Sub ExpandButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpandButton.Click
        Dim NewWidth As Integer
        Dim NewHeight As Integer
        Dim SetToDefault As Boolean

        ' AutoSize gives the picture box the image's own pixel size, and the panel is grown to
        ' match.
        MapsPictureBox.SizeMode = PictureBoxSizeMode.AutoSize

        Panel1.Width = MapsPictureBox.Width
        Panel1.Height = MapsPictureBox.Height

        MapsPictureBox.Refresh()

        ' The form size is the image size plus the 36 and 92 pixel margins, capped at the primary
        ' screen; if either side is capped, the pan buttons appear. A 2400 by 1000 image on a 1920
        ' by 1080 screen needs 2436 by 1092, so both sides are capped.
        NewWidth = MapsPictureBox.Width + 36
        NewHeight = MapsPictureBox.Height + 92

        If NewWidth > Screen.PrimaryScreen.Bounds.Width Then
            NewWidth = Screen.PrimaryScreen.Bounds.Width
            SetToDefault = True
        End If

        If NewHeight > Screen.PrimaryScreen.Bounds.Height Then
            NewHeight = Screen.PrimaryScreen.Bounds.Height
            SetToDefault = True
        End If

        Me.Width = NewWidth
        Me.Height = NewHeight

        If SetToDefault = True Then
            UpButton.Visible = True
            DownButton.Visible = True
            LeftButton.Visible = True
            RightButton.Visible = True
        Else
            UpButton.Visible = False
            DownButton.Visible = False
            LeftButton.Visible = False
            RightButton.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Moving the box down 30 pixels shows more of the image's top, and a right-click adds 120
    ''' more, 150 in all; the other three buttons work the same way in their directions.
    ''' </summary>
    Private Sub UpButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UpButton.MouseDown
        MapsPictureBox.Top += 30
        If e.Button = Windows.Forms.MouseButtons.Right Then
            MapsPictureBox.Top += 120
        End If
    End Sub
    Private Sub DownButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DownButton.MouseDown
        MapsPictureBox.Top -= 30
        If e.Button = Windows.Forms.MouseButtons.Right Then
            MapsPictureBox.Top -= 120
        End If
    End Sub
    Private Sub LeftButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LeftButton.MouseDown
        MapsPictureBox.Left += 30
        If e.Button = Windows.Forms.MouseButtons.Right Then
            MapsPictureBox.Left += 120
        End If
    End Sub
    Private Sub RightButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RightButton.MouseDown
        MapsPictureBox.Left -= 30
        If e.Button = Windows.Forms.MouseButtons.Right Then
            MapsPictureBox.Left -= 120
        End If
    End Sub
End Class
