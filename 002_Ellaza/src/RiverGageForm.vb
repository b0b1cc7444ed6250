''' <summary>
''' Draws one river gage's observed and forecast stages, flood-category lines and basin rainfall
''' bars into a bitmap shown in RiverPicture. It can also cover that picture with a text box listing
''' the gage's crests, low waters or impacts. Every graph draw goes through DoRiverGraph, which
''' reads the gage at SelectedRiverGage, calls GetGageTimes to fill the two tables of label times,
''' and then picks a vertical scale from the spread of the data. The Up and Down buttons step
''' ForceHackIncrement along a fixed table of foot increments and redraw. DoRiverGraph writes back
''' ComputedHackIncrement and ScaleExpansion, so the buttons know where the data-derived step sits.
''' All layout is in percent units, XPos and YPos, which Load sets before the first draw.
''' </summary>
Public Class RiverGageForm
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' XPos and YPos are one percent of RiverPicture's width and height; nearly every coordinate in
    ''' the graph is a multiple of them.
    ''' </summary>
    Private XPos As Single, DALMELIAImageLoc As Long, Label1Loc As Long, DownBtnLoc As Long
    Private UpBtnLoc As Long, CloseBtnLoc As Long, GraphBtnLoc As Long, ImpactsBtnLoc As Long
    Private PrintBtnLoc As Long, CrestsBtnLoc As Long, MapBtnLoc As Long
    ''' <summary>
    ''' Label strings by hour: ObsDataDTG(h) is h hours before the latest observation time and
    ''' FcstDataDTG(h) is h hours after it, both filled by GetGageTimes on each draw.
    ''' </summary>
    Private FcstDataDTG(120) As String, ObsDataDTG(36) As String
    ''' <summary>
    ''' ForceHackIncrement is the vertical step in feet being drawn, with zero meaning "adopt the
    ''' computed step"; ComputedHackIncrement is the step DoRiverGraph derived from the data, and
    ''' Down refuses to go finer than it.
    ''' </summary>
    Private ForceHackIncrement As Single, ComputedHackIncrement As Single
    ''' <summary>
    ''' LastRiverGage is the gage drawn last, so switching gages resets the scale; ScaleExpansion is
    ''' the 0 to 11 index into the step table that the Up and Down handlers share.
    ''' </summary>
    Private LastRiverGage As Integer, YPos As Single, ScaleExpansion As Integer
    Private DefaultTextXPos As Single, DefaultTextYPos As Single
    ''' <summary>
    ''' Corners of the plot box in pixels, set on every draw to 7% and 92% of the picture width and
    ''' 16% and 78% of its height.
    ''' </summary>
    Private BoxUprLeftX As Single
    Private BoxUprLeftY As Single
    Private BoxLwrRightX As Single
    ''' <summary>
    ''' ActiveButton is set to 1, 2 or 3 when the graph, impacts or crests view is chosen.
    ''' </summary>
    Private BoxLwrRightY As Single, ActiveButton As Integer
    ''' <summary>
    ''' LoadingGageGraph stops DoRiverGraph from re-entering while a draw is running; LoadingNow is
    ''' true only while Load runs.
    ''' </summary>
    Dim LoadingGageGraph, LoadingNow As Boolean

    Private Sub RiverGageForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LoadingNow = True
        ' With a medium screen font the form grows by 25% in width and 15% in height, before the
        ' percent units below are read from the picture size.
        If mapDraw_ThinkGeoV6.IsScreenFontMedium() Then
            Me.Width = CInt(Me.Width * 1.25)
            Me.Height = CInt(Me.Height * 1.15)
        End If


        ForceHackIncrement = 0
        Me.Top = 0 : Me.Left = 0 : ActiveButton = 1

        RiverPicture.BackColor = System.Drawing.Color.White
        RiverPicture.ForeColor = System.Drawing.Color.Black

        ' These units must be set before DoRiverGraph, which multiplies them into every position
        ' it draws.
        XPos = CSng(RiverPicture.Width / 100) : YPos = CSng(RiverPicture.Height / 100)

        UpBtn.Enabled = True : DownBtn.Enabled = True

        DefaultTextXPos = XPos * 5 : DefaultTextYPos = YPos * 5

        DoRiverGraph()
        LoadingNow = False


        Ellaza.TopMost = False
        Me.Text = "River Gage: " + RiverGage(SelectedRiverGage).Location.Trim + " (" + RiverGage(SelectedRiverGage).ID.Trim + ")"

    End Sub

    Private Sub ImpactsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactsBtn.Click
        ' The impacts and crests views are plain text, so the scale buttons stay off until
        ' GraphBtn turns them back on.
        ActiveButton = 2
        UpBtn.Enabled = False : DownBtn.Enabled = False
        Me.Width = 800
        DoImpactsInfo()

    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        Me.Close()

    End Sub

    Private Sub CrestsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CrestsBtn.Click
        ActiveButton = 3 : UpBtn.Enabled = False : DownBtn.Enabled = False
        Me.Width = 800
        DoCrestsInfo()
    End Sub

    Private Sub DownBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownBtn.Click
        ' The current step is kept so that a refused move can be undone.
        Dim SaveForceHackIncrement As Single
        SaveForceHackIncrement = ForceHackIncrement
        ScaleExpansion -= 1
        If ScaleExpansion < 0 Then ScaleExpansion = 0 : Beep()

        ' Index n gives the same step as in UpBtn, whose table is written for n - 1: index 1 is
        ' 0.2 ft, 3 is 1.0 ft, and 11 or above is 9.0 ft.
        Select Case ScaleExpansion
            Case 0 : ForceHackIncrement = 0.0
            Case 1 : ForceHackIncrement = 0.2
            Case 2 : ForceHackIncrement = 0.5
            Case 3 : ForceHackIncrement = 1.0
            Case 4 : ForceHackIncrement = 2.0
            Case 5 : ForceHackIncrement = 3.0
            Case 6 : ForceHackIncrement = 4.0
            Case 7 : ForceHackIncrement = 5.0
            Case 8 : ForceHackIncrement = 6.0
            Case 9 : ForceHackIncrement = 7.0
            Case 10 : ForceHackIncrement = 8.0
            Case 11 : ForceHackIncrement = 9.0
            Case Else : ForceHackIncrement = 9.0
        End Select
        ' A step finer than the data-derived one is refused. For example, with
        ' ComputedHackIncrement 2.0 the index sits at 4, Down gives index 3 and 1.0 ft, and so the
        ' old 2.0 ft and index 4 are restored with a beep.
        If ForceHackIncrement < ComputedHackIncrement Then ForceHackIncrement = SaveForceHackIncrement : ScaleExpansion += 1 : Beep()
        DoRiverGraph()

    End Sub


    Private Sub UpBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpBtn.Click
        ScaleExpansion += 1
        ' Up stops at index 11 (9.0 ft) without a beep and makes no comparison with
        ' ComputedHackIncrement.
        If ScaleExpansion > 11 Then ScaleExpansion = 11
        Select Case ScaleExpansion - 1
            Case 0 : ForceHackIncrement = 0.2
            Case 1 : ForceHackIncrement = 0.5
            Case 2 : ForceHackIncrement = 1.0
            Case 3 : ForceHackIncrement = 2.0
            Case 4 : ForceHackIncrement = 3.0
            Case 5 : ForceHackIncrement = 4.0
            Case 6 : ForceHackIncrement = 5.0
            Case 7 : ForceHackIncrement = 6.0
            Case 8 : ForceHackIncrement = 7.0
            Case 9 : ForceHackIncrement = 8.0
            Case 10 : ForceHackIncrement = 9.0
            Case Else : ForceHackIncrement = 9.0
        End Select
        DoRiverGraph()

    End Sub

    Private Sub MapBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MapBtn.Click
        ' DoRiverGraph places this gage's map path in GageViewerFileToLoad and hides this button
        ' when no such file exists.
        If GageViewerForm.Visible Then GageViewerForm.Close()
        GageViewerForm.Show()
        GageViewerForm.TopMost = True

    End Sub

    Private Sub PrintBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintBtn.Click
        ' The print dialog is modal, so this form waits until it closes; PrintSelection tells it
        ' to print the river gage graph.
        PrintCalledFromFloatingReport = False : PrintSelection = TypeOfPrint.PrintRiverGageGraph : PrintForm.ShowDialog()

    End Sub

    Private Sub GraphBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphBtn.Click

        ActiveButton = 1
        UpBtn.Enabled = True
        DownBtn.Enabled = True

        ' The form returns to its graph width here after the impacts and crests views widened it
        ' to 800.
        Me.Width = 689
        DoRiverGraph()

    End Sub

    Private Sub CopyToClipboardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToClipboardToolStripMenuItem.Click
        ' Copies only the text selected in the crests or impacts box.
        GageInfoTextBox.Copy()

    End Sub

    ''' <summary>
    ''' Redraws the whole graph for SelectedRiverGage into a new bitmap: grid, legend, scale labels,
    ''' flood lines, stage circles, rain bars, time labels and staleness warnings. Any exception is
    ''' shown in a message box instead of being passed to the caller.
    ''' </summary>
    Private Sub DoRiverGraph()
        ' The guard is set inside the Try and cleared in Finally, so a failed draw does not block
        ' the next one.
        If LoadingGageGraph Then Exit Sub
        If Not LocationSpeedDone Then ComputeLocationSpeed()

        Dim GraphTitle As String = String.Empty
        ' Hides the text overlay that the impacts and crests views put over the picture.
        GageInfoTextBox.Visible = False

        Try


            LoadingGageGraph = True


            With RiverPicture

                .BorderStyle = BorderStyle.Fixed3D
                Dim hCtr As Integer = 0
                Dim vCtr As Integer = 0

                Dim pWidth As Integer = .Width
                Dim pHeight As Integer = .Height

                Dim graphicsWidth As Integer = pWidth
                Dim graphicsHeight As Integer = pHeight

                ' The bitmap matches the picture's size and is assigned to Image before drawing,
                ' so every later stroke lands in that same bitmap object.
                Dim objBitmap As New Bitmap(graphicsWidth, graphicsHeight)

                Dim objGraphics As Graphics = Graphics.FromImage(objBitmap)

                Dim graphBoxX As Integer = CInt(.Width * 0.12)
                Dim graphBoxY As Integer = CInt(.Height * 0.12)
                Dim graphBoxWidth As Integer = CInt(.Width * 0.9)
                Dim graphBoxHeight As Integer = CInt(.Height * 0.8)

                'determine the width & height of the graph box
                Dim boxWidth As Integer = graphBoxWidth - graphBoxX
                Dim boxHeight As Integer = graphBoxHeight - graphBoxY

                'PEN various colors and weights for the graph lines and fonts
                Dim blackPen As New Pen(Color.Black, 1)
                Dim bluePen As New Pen(Color.Blue, 1)
                Dim redPen As New Pen(Color.Red, 1)
                Dim lightGrayPen As New Pen(Color.LightGray, 1)

                Dim rect As New Rectangle(graphBoxX, graphBoxY, boxWidth, boxHeight)
                Dim vRect As New Rectangle(hCtr, vCtr, graphicsWidth, graphicsHeight)

                Dim arialTitleFont As New Font("Arial", 10, FontStyle.Bold)
                Dim arialFont As New Font("Arial", 8, FontStyle.Regular)

                Dim TitleFontHeight_InPixels As Single = arialTitleFont.Height
                Dim FontHeight_InPixels As Single = arialFont.Height

                objGraphics.Clear(Color.White)
                .Image = objBitmap

                Dim FileToLoad__Renamed As String = ""

                'Find GageViewer file for this gage
                Dim MapToDisplay As String = ""
                ' The map button shows only when "<ID>.jpg" exists in the maps folder, because Dir
                ' returns an empty string for a missing file.
                FileToLoad__Renamed = RiverGage(SelectedRiverGage).ID + ".jpg"
                GageViewerFileToLoad = Folders.MapsFileDirectory + "\" + FileToLoad__Renamed
                MapToDisplay = Dir(GageViewerFileToLoad)
                If MapToDisplay.Trim.Length > 0 Then
                    MapBtn.Visible = True
                Else
                    MapBtn.Visible = False
                End If

                Dim Tw As Single, Twc As Single
                Dim QS As Short

                'WE WANT TO FIND, FIRST, OUT IF THER IS ANY FORECAST data at all...

                'ANALYZE THE INCOMING DATA FOR ORDER AND USEABILITY ;
                'determine the upper and lower forecast value for the gage (within reason) TW = Min.    TWC = MAX
                'Also look at observed data for a case where the obs might be lower or higher than the forecast

                Dim GageNoVal As Boolean, thisGage As Short = SelectedRiverGage
                ' A forecast counts as missing when its first 20 values add up to zero; GageNoVal
                ' then switches the layout to observed-only. Twc is reused later as a bar width.
                For QS = 1 To 20
                    Twc += RiverGage(thisGage).FcstData(QS)
                Next QS
                If Twc = 0 Then GageNoVal = True

                Dim BarFound As Boolean
                BarFound = False : QS = 0
                ' Rain bars are drawn only when any of the first five observed or forecast rain
                ' values is positive.
                Do While QS <= 4
                    If RiverGage(thisGage).RainObs(QS) > 0 Then BarFound = True : Exit Do
                    If RiverGage(thisGage).RainFcst(QS) > 0 Then BarFound = True : Exit Do
                    QS += 1
                Loop

                'If it's a different site, redo the incremental expansion routine
                If Not LastRiverGage = SelectedRiverGage Then ForceHackIncrement = 0 : ScaleExpansion = 0


                BoxUprLeftX = XPos * 7
                BoxUprLeftY = YPos * 16
                BoxLwrRightX = XPos * 92
                BoxLwrRightY = YPos * 78

                Dim offset As Single, MaxTimeHoursForDisplay As Short
                ' Offset moves the time labels and the legend 12% of the picture height below the
                ' box.
                offset = YPos * 12


                'VERTICAL BOX LINES
                MaxTimeHoursForDisplay = 13
                ' From here on graphicsWidth and graphicsHeight hold the box size, which boxRect
                ' uses as well.
                graphicsWidth = CInt(BoxLwrRightX - (BoxUprLeftX))
                Dim barWidthX_Daily As Single = graphicsWidth / MaxTimeHoursForDisplay

                ' The pen starts black, but its color is reset for each line below.
                Dim lightGray As New Pen(Color.Black, 1)
                lightGray.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid

                Dim day As Short
                For day = 1 To MaxTimeHoursForDisplay - 1
                    Dim xposition As Single = BoxUprLeftX + (day * barWidthX_Daily)
                    Dim LineColor As Color = Color.LightGray

                    'MAKE the solic line at the forecast/obs junction bolder
                    If Not GageNoVal And day = 3 Then LineColor = Color.Gray
                    If GageNoVal And day = 12 Then LineColor = Color.Gray
                    lightGray.Color = LineColor
                    objGraphics.DrawLine(lightGray, xposition, BoxLwrRightY, xposition, BoxUprLeftY)
                Next day

                'HORIZONTAL BOX LINES
                MaxTimeHoursForDisplay = 5
                graphicsHeight = CInt(BoxLwrRightY - BoxUprLeftY)
                Dim barWidthY As Single = graphicsHeight / MaxTimeHoursForDisplay

                For day = 1 To MaxTimeHoursForDisplay - 1
                    Dim yposition As Single = BoxUprLeftY + (day * barWidthY)
                    lightGray.Color = Color.LightGray
                    objGraphics.DrawLine(lightGray, BoxLwrRightX, yposition, BoxUprLeftX, yposition)
                Next day
                'REMOVE ANY BROKEN LINES

                LastRiverGage = SelectedRiverGage
                Dim DTGField As String = ""
                Dim TimeString As String = ""
                Dim ObsRainDate As String = ""
                Dim CumulativeRainfall As Single
                Dim TempDateTime As DateTime, LocalDateTimeFromZulu As DateTime
                Dim LocalDateString As String

                'Observed & Forecast information and latest date
                DTGField = RiverGage(thisGage).ObsDataLatestDTG

                ' The latest observation time is the first five DTG characters with the current
                ' year appended, plus the last two characters as hours. For example, "03/15" and
                ' "12" give noon on 15 March of this year.
                TempDateTime = CDate(Strings.Left(DTGField, 5) + "/" + LTrim(Str(Year(Now))))
                Dim DTGHours As Short = CShort(Val(Strings.Right(DTGField, 2)))
                Dim LatestOBS_DTG_AsLocalDateTime As DateTime = DateAdd("h", DTGHours, TempDateTime)


                ' The current time is shifted back by ZtoDaylightOffset hours before the
                ' difference is taken; that hour count drives the staleness warnings at the end.
                Dim NowDate_Time As DateTime = DateAdd("h", -ZtoDaylightOffset, Now)

                Dim DiffHoursFromNow As Integer = 0
                DiffHoursFromNow = CInt(DateDiff("h", LatestOBS_DTG_AsLocalDateTime, NowDate_Time))

                ' GetGageTimes must run before any label here reads ObsDataDTG or FcstDataDTG.
                GetGageTimes(DTGField)
                'write the rain obs/forecast station ID below the graph
                TimeString = RTrim(RiverGage(thisGage).Location) + "    (" + RiverGage(thisGage).ID + ")"
                objGraphics.DrawString(TimeString, arialTitleFont, Brushes.Black, CSng(BoxUprLeftX + XPos), YPos * 1.0!)

                ' MSL figures are the stage plus the gage zero, so a flood stage of 15 with a gage
                ' zero of 100 shows 115 MSL.
                TimeString = "FLOOD = " + Str(RiverGage(thisGage).FloodStage) + " ft (" + Str(RiverGage(thisGage).FloodStage + RiverGage(thisGage).MSL) + " MSL)"
                objGraphics.DrawString(TimeString, arialFont, Brushes.Black, BoxUprLeftX + (XPos * 62), YPos * 2.0!)

                TimeString = "LATEST Stage =" + Str(RiverGage(thisGage).ObsData(0)) + " ft  (" + Str(RiverGage(thisGage).ObsData(0) + _
                                RiverGage(thisGage).MSL) + " MSL)"
                ' ObsDataDTG entries are "MM/DD HH" plus a zone initial, so Left 5 is the date and
                ' Right 4 is a space, the hour and the initial. The date is split and rejoined, so
                ' "03/15" stays "03/15".
                ObsRainDate = Strings.Left(ObsDataDTG(0), 5)
                TimeString = TimeString + "           AT " + Strings.Left(ObsRainDate, 2) + "/" + Strings.Right(ObsRainDate, 2) + _
                                "  " + Strings.Right(ObsDataDTG(0), 4)

                objGraphics.DrawString(TimeString, arialFont, Brushes.Black, BoxUprLeftX + XPos, (YPos * 9))

                TimeString = "Gage Zero = " + Str(RiverGage(thisGage).MSL) + " ft MSL  "
                objGraphics.DrawString(TimeString, arialFont, Brushes.Black, BoxUprLeftX + (XPos * 63), (YPos * 9))

                TimeString = "FT."
                objGraphics.DrawString(TimeString, arialFont, Brushes.Black, CSng(XPos * 1.5), BoxUprLeftY + (YPos * 3))

                TimeString = "MSL"
                objGraphics.DrawString(TimeString, arialFont, Brushes.Black, (BoxLwrRightX + XPos), BoxUprLeftY + (YPos * 3))

                'draw boxes around observed & forecast rainfall
                Dim boxRect As New Rectangle(CInt(BoxUprLeftX), CInt(BoxUprLeftY), graphicsWidth, graphicsHeight)
                objGraphics.DrawRectangle(blackPen, boxRect)
                TimeString = "Observed                      NWS Forecast                          Flood                Moderate Flood                 Major Flood"
                ' With the medium font the graph is wider, so the legend words are spaced further
                ' apart to sit over their swatches.
                If mapDraw_ThinkGeoV6.IsScreenFontMedium() Then TimeString = "Observed                                     NWS Forecast                                         Flood                               Moderate Flood                                Major Flood"
                objGraphics.DrawString(TimeString, arialFont, Brushes.Black, CSng((XPos * 2)), CSng(BoxLwrRightY + (YPos * 0.7) + offset))

                Dim Count As Short
                Dim HorzCtr As Short, HoursOffset As Short, HourCtr As Short
                Dim VertCtr As Single
                Dim nX As Single = 0, nY As Single = 0
                Dim nW As Single = 0, nH As Single = 0


                'Draw legends: observed, forecast, flood level and moderate flood levels
                bluePen.Color = Color.Blue : bluePen.Width = 3
                ' Four blue circles at 11.7% to 16.8% of the width sit under "Observed", and four
                ' green ones at 35.7% to 40.8% sit under "NWS Forecast".
                For Count = 1 To 4
                    nX = CSng((XPos * 10) + (Count * XPos * 1.7)) : nY = (BoxLwrRightY + (YPos * 4)) + offset - 2 : nW = CSng(YPos * 1.3) : nH = CSng(YPos * 1.3)

                    objGraphics.DrawEllipse(bluePen, nX, nY, nW, nH)
                Next Count

                bluePen.Color = Color.LightGreen
                For Count = 1 To 4
                    nX = CSng((XPos * 34) + (Count * XPos * 1.7)) : nY = (BoxLwrRightY + (YPos * 4)) + offset - 2 : nW = CSng(YPos * 1.3) : nH = CSng(YPos * 1.3)
                    objGraphics.DrawEllipse(bluePen, nX, nY, nW, nH)
                Next Count

                'Major flooding level first (Red)
                bluePen.Width = 3
                ' Line swatches are drawn at 93–97% for major flood, 75–79% for moderate flood and
                ' 53–57% in black for flood. They take the river gage colors that
                ' mapDraw_ThinkGeoV6 defines, converted through their HTML form into
                ' System.Drawing colors.
                bluePen.Color = ColorTranslator.FromHtml(ThinkGeo.MapSuite.Core.GeoColor.ToHtml(mapDraw_ThinkGeoV6.RIVER_GAGES_MAJOR_FLOODING_COLOR))
                objGraphics.DrawLine(bluePen, XPos * 93, (BoxLwrRightY + (YPos * 4)) + offset, XPos * 97, (BoxLwrRightY + (YPos * 4)) + offset)

                'moderate flooding (Brown)
                bluePen.Color = A_PublicSubs.RiverGageColorMODERATEFLOOD
                bluePen.Color = ColorTranslator.FromHtml(ThinkGeo.MapSuite.Core.GeoColor.ToHtml(mapDraw_ThinkGeoV6.RIVER_GAGES_MODERATE_FLOODING_COLOR))
                objGraphics.DrawLine(bluePen, XPos * 75, (BoxLwrRightY + (YPos * 4)) + offset, XPos * 79, (BoxLwrRightY + (YPos * 4)) + offset)

                bluePen.Color = Color.Black
                objGraphics.DrawLine(bluePen, XPos * 53, (BoxLwrRightY + (YPos * 4)) + offset, XPos * 57, (BoxLwrRightY + (YPos * 4)) + offset)

                bluePen.Width = 1

                'vertical figures
                Dim TopOFScale As Single = 10000
                Dim BottomOfScale As Single = -1000

                If RiverGage(thisGage).ValidData = False Then
                Else
                    ' Observed index 0 is not scanned here. Zero and negative stages are left out
                    ' of the minimum but still count toward the maximum, and a positive
                    ' FloodCats(1) below all the data becomes the minimum.
                    For QS = 1 To 36
                        'LOWER SHOULD NEVER BE A ZERO EXCEPT IN RARE CASE
                        If RiverGage(thisGage).ObsData(QS) < TopOFScale And RiverGage(thisGage).ObsData(QS) > 0 Then TopOFScale = RiverGage(thisGage).ObsData(QS)
                        If RiverGage(thisGage).ObsData(QS) > BottomOfScale Then BottomOfScale = RiverGage(thisGage).ObsData(QS)
                    Next
                    If RiverGage(thisGage).FloodCats(1) > 0 And RiverGage(thisGage).FloodCats(1) < TopOFScale Then TopOFScale = RiverGage(thisGage).FloodCats(1)

                    If GageNoVal = False Then
                        For QS = 1 To 20
                            If RiverGage(thisGage).FcstData(QS) < TopOFScale And RiverGage(thisGage).FcstData(QS) > 0 Then TopOFScale = RiverGage(thisGage).FcstData(QS)
                            If RiverGage(thisGage).FcstData(QS) > BottomOfScale Then BottomOfScale = RiverGage(thisGage).FcstData(QS)
                        Next QS
                    End If
                End If                     'FOR GAGES WHERE THE MINIMUM HAS NOT BEEN GENERATED YET

                ' With no positive stage found, the range falls back to 1 through 10 ft.
                If TopOFScale = 10000 Then TopOFScale = 1 : BottomOfScale = 10
                Dim VerticalRange_O_Differences As Short
                VerticalRange_O_Differences = CShort(TopOFScale)
                Dim TempAns As Single, TempAnsPos As Single

                ' TopOFScale ends as the lowest positive stage and BottomOfScale as the highest,
                ' so this is the spread of the data in feet, to the hundredth as the Case ranges are.
                TempAnsPos = CSng(Math.Round(BottomOfScale - TopOFScale, 2))

                ' For example, a spread from 4.3 to 11.8 ft gives 7.5, which selects a step of 2.0
                ' that is doubled below to 4.0.
                Select Case TempAnsPos
                    Case 0 To 1.0 : TempAns = 0.2
                    Case 1.01 To 2.5 : TempAns = 0.5
                    Case 2.51 To 5 : TempAns = 1.0
                    Case 5.01 To 10 : TempAns = 2.0
                    Case 10.01 To 15 : TempAns = 3.0
                    Case 15.01 To 20 : TempAns = 4.0
                    Case 20.01 To 25 : TempAns = 5.0
                    Case 25.01 To 30 : TempAns = 6.0
                    Case 30.01 To 35 : TempAns = 7.0
                    Case 35.01 To 40 : TempAns = 8.0
                    Case 40.01 To 45 : TempAns = 9.0
                    Case Else : TempAns = 9.0
                End Select

                'Recognize that now we are working in nearest foot & 5 foot increments.. double all of the above increments
                TempAns = TempAns * 2 : ComputedHackIncrement = TempAns    'This is used to determine whether the up/down scale changer has collided into a legitimate notch...

                ' On a fresh scale (the first draw, or after a change of gage) the button index is
                ' aligned with the computed step, which then becomes the forced step. A doubled
                ' step missing from this list, such as 10.0, lands at index 11.
                If ForceHackIncrement = 0 Then
                    Select Case ComputedHackIncrement
                        Case 0.0 : ScaleExpansion = 0
                        Case 0.2 : ScaleExpansion = 1
                        Case 0.4 : ScaleExpansion = 2
                        Case 1.0 : ScaleExpansion = 3
                        Case 2.0 : ScaleExpansion = 4
                        Case 3.0 : ScaleExpansion = 5
                        Case 4.0 : ScaleExpansion = 6
                        Case 5.0 : ScaleExpansion = 7
                        Case 6.0 : ScaleExpansion = 8
                        Case 7.0 : ScaleExpansion = 9
                        Case 8.0 : ScaleExpansion = 10
                        Case 9.0 : ScaleExpansion = 11
                        Case Else : ScaleExpansion = 11
                    End Select
                    ForceHackIncrement = ComputedHackIncrement
                End If


                Dim AverageRange As Single
                AverageRange = (BottomOfScale + TopOFScale) / 2

                ' The midpoint of the minimum and maximum, less half a step, is rounded to a whole
                ' number; the floor is two steps below that and the ceiling five steps above the
                ' floor. Tracing the example: (11.8 + 4.3) / 2 = 8.05, less 2.0 gives 6.05, which
                ' rounds to 6. The floor is then 6 - 8 = -2, the ceiling -2 + 20 = 18, and the
                ' labels read 14, 10, 6 and 2.
                Dim DeltaRange As Single = CShort(AverageRange - (TempAns / 2))

                Dim floor As Single, ceiling As Single, i As Short
                floor = DeltaRange - (2 * TempAns)
                ' The floor always comes from the computed step, so a forced step only moves the
                ' ceiling; a forced 6.0 over a floor of -2 gives a ceiling of 28.
                If Not (ForceHackIncrement = ComputedHackIncrement) Then TempAns = ForceHackIncrement

                ceiling = floor + (5 * TempAns)

                ' Four labels sit at the inner grid lines, in stage feet on the left and in MSL on
                ' the right, each raised 3% of the height above its line.
                For Count = 1 To 4
                    TimeString = Format(ceiling - (Count * TempAns), "##.0")
                    objGraphics.DrawString(TimeString, arialFont, Brushes.Black, CSng(XPos * 1.5), BoxUprLeftY + (Count * barWidthY) - CSng((YPos * 3)))

                    TimeString = Format(ceiling + RiverGage(thisGage).MSL - (Count * TempAns), "###.0")
                    objGraphics.DrawString(TimeString, arialFont, Brushes.Black, CSng((BoxLwrRightX + XPos)), BoxUprLeftY + (Count * barWidthY) - CSng((YPos * 3)))

                Next

                Dim scaleFactU As Single
                ' This is pixels per foot. A level's Y is the box top plus (ceiling - level) times
                ' this, so a flood stage of 12 with ceiling 18 and floor -2 sits 6/20 of the way
                ' down the box.
                scaleFactU = Math.Abs(BoxUprLeftY - BoxLwrRightY) / (ceiling - floor)

                'Just like the 100 year 24hr scale line...Add the flood value to the chart as well

                bluePen.Color = Color.Black
                ' Each category line is drawn only when its level lies strictly between floor and
                ' ceiling.
                If RiverGage(thisGage).FloodStage < ceiling And RiverGage(thisGage).FloodStage > floor Then
                    Dim FloodYValue As Single
                    FloodYValue = (BoxUprLeftY) + ((ceiling - (RiverGage(thisGage).FloodStage)) * scaleFactU)
                    objGraphics.DrawLine(bluePen, CSng(BoxUprLeftX), FloodYValue, CSng(BoxLwrRightX), FloodYValue)
                End If

                'Moderate flooding  (Brown)
                bluePen.Color = ColorTranslator.FromHtml(ThinkGeo.MapSuite.Core.GeoColor.ToHtml(mapDraw_ThinkGeoV6.RIVER_GAGES_MODERATE_FLOODING_COLOR))
                If RiverGage(thisGage).FloodCats(2) < ceiling And RiverGage(thisGage).FloodCats(2) > floor Then
                    Dim FloodYValue As Single
                    FloodYValue = (BoxUprLeftY) + ((ceiling - (RiverGage(thisGage).FloodCats(2))) * scaleFactU)
                    objGraphics.DrawLine(bluePen, CSng(BoxUprLeftX), FloodYValue, CSng(BoxLwrRightX), FloodYValue)
                End If

                'heavy flooding (Red)
                bluePen.Width += 1
                bluePen.Color = ColorTranslator.FromHtml(ThinkGeo.MapSuite.Core.GeoColor.ToHtml(mapDraw_ThinkGeoV6.RIVER_GAGES_MAJOR_FLOODING_COLOR))
                If RiverGage(thisGage).FloodCats(3) < ceiling And RiverGage(thisGage).FloodCats(3) > floor Then
                    Dim FloodYValue As Single
                    FloodYValue = (BoxUprLeftY) + ((ceiling - (RiverGage(thisGage).FloodCats(3))) * scaleFactU)
                    objGraphics.DrawLine(bluePen, CSng(BoxUprLeftX), FloodYValue, CSng(BoxLwrRightX), FloodYValue)
                End If
                bluePen.Width -= 1

                'Updating 100 yr to flood category
                Dim yr100Value As Single = RiverGage(thisGage).FloodCats(4) - RiverGage(thisGage).MSL 'twenty four hour 100 year NOW FLOODCATS 4
                ' FloodCats(4) is turned from an MSL elevation into a stage by subtracting the
                ' gage zero; if that result is negative, the raw value is used as the stage
                ' instead. The line appears only above the major category and inside the scale, as
                ' 12 dashes each half a column long.
                If yr100Value < 0 Then yr100Value = RiverGage(thisGage).FloodCats(4)
                If yr100Value > 0 And yr100Value > RiverGage(thisGage).FloodCats(3) And yr100Value < ceiling And yr100Value > floor Then
                    Dim yposition As Single = (BoxUprLeftY) + ((ceiling - yr100Value) * scaleFactU)
                    Dim lineCtr As Short
                    For lineCtr = 0 To 11
                        Dim PosInO1 As Single = (lineCtr * barWidthX_Daily)
                        Dim PosInO2 As Single = CSng((lineCtr + 0.5) * barWidthX_Daily)
                        objGraphics.DrawLine(bluePen, CSng(BoxUprLeftX + PosInO1), CSng(yposition), CSng(BoxUprLeftX + PosInO2), CSng(yposition))
                    Next
                    TimeString = "100yr" : objGraphics.DrawString(TimeString, arialFont, Brushes.Gray, (BoxLwrRightX - (XPos * 5)), yposition - CSng((YPos * 3)))
                End If

                bluePen.Width = 1

                'BASIN RAINFALL (5 pixels ea)
                Dim barWidthXforRain As Single = Math.Abs(BoxLwrRightX - BoxUprLeftX) / 156
                If GageNoVal Then barWidthXforRain = Math.Abs(BoxLwrRightX - BoxUprLeftX) / 39


                ' This has the same value as scaleFactU, in pixels per foot.
                Dim barWidthY_PerFt As Single = Math.Abs(BoxLwrRightY - BoxUprLeftY) / (ceiling - floor)
                If BarFound Then
                    If GageNoVal = False Then
                        bluePen.Color = Color.Gray

                        ' Four gray lines split the first row into fifths, each worth .20 inch.
                        ' They span units 0 to 60 when a forecast exists and units 12 to 36 when
                        ' it does not.
                        For Count = 1 To 4
                            Dim Y_Pos_Of_Gray As Single : Y_Pos_Of_Gray = BoxUprLeftY + (Count * barWidthY / 5)
                            objGraphics.DrawLine(bluePen, BoxUprLeftX + (barWidthXforRain * 0), Y_Pos_Of_Gray, BoxUprLeftX + (barWidthXforRain * 60), Y_Pos_Of_Gray)
                        Next Count
                        TimeString = "Basin Average Rainfall" : objGraphics.DrawString(TimeString, arialFont, Brushes.Gray, BoxUprLeftX + (barWidthXforRain * 62), CSng(BoxUprLeftY + (0.5 * barWidthY / 5)))
                        TimeString = ".20 inch increments" : objGraphics.DrawString(TimeString, arialFont, Brushes.Gray, BoxUprLeftX + (barWidthXforRain * 62), CSng(BoxUprLeftY + (2.5 * barWidthY / 5)))

                    Else
                        bluePen.Color = Color.LightGray

                        For Count = 1 To 4
                            Dim Y_Pos_Of_Gray As Single : Y_Pos_Of_Gray = BoxUprLeftY + (Count * barWidthY / 5)
                            objGraphics.DrawLine(bluePen, BoxUprLeftX + (barWidthXforRain * 12), Y_Pos_Of_Gray, BoxUprLeftX + (barWidthXforRain * 36), Y_Pos_Of_Gray)
                        Next Count
                        bluePen.Color = Color.Gray
                        TimeString = "Basin Average Rainfall" : objGraphics.DrawString(TimeString, arialFont, Brushes.Gray, BoxUprLeftX + (barWidthXforRain * 3), CSng(BoxUprLeftY + (0.5 * barWidthY / 5)))
                        TimeString = ".20 inch increments" : objGraphics.DrawString(TimeString, arialFont, Brushes.Gray, BoxUprLeftX + (barWidthXforRain * 3), CSng(BoxUprLeftY + (2.5 * barWidthY / 5)))

                    End If


                End If                                   'if gap was & gage set to no value

                'DRAW OBSERVED CIRCLES THEN FCST CIRCLES & possible bar charts
                If RiverGage(thisGage).ValidData = False Then
                    TimeString = "NO RIVER GAGE DATA"
                Else
                    bluePen.Color = Color.Blue : bluePen.Width = 3

                    ' Observed stages are drawn oldest first, so ObsData(35) falls at unit 1 and
                    ' ObsData(0) at unit 36. Only positive stages are plotted, and each circle's
                    ' bounding box, not its center, starts at the value.
                    For QS = 35 To 0 Step -1
                        HorzCtr += 1
                        If RiverGage(thisGage).ObsData(QS) > 0 Then
                            nX = BoxUprLeftX + (barWidthXforRain * HorzCtr) : nY = (BoxLwrRightY - ((RiverGage(thisGage).ObsData(QS) - floor) * barWidthY_PerFt)) : nW = CSng(YPos * 1.3) : nH = CSng(YPos * 1.3)
                            objGraphics.DrawEllipse(bluePen, nX, nY, nW, nH)
                        End If
                    Next QS

                    'forecast changes the data 
                    bluePen.Color = Color.LightGreen : bluePen.Width = 3
                    For QS = 1 To 20
                        ' Forecast value QS falls at 36 + 6·QS + FcstDataDTGHrsOffset units, which
                        ' is every six units from unit 42 when the offset is zero.
                        HoursOffset = (HorzCtr + (QS * 6)) + RiverGage(thisGage).FcstDataDTGHrsOffset
                        If RiverGage(thisGage).FcstData(QS) > 0 Then
                            nX = BoxUprLeftX + (barWidthXforRain * HoursOffset) : nY = (BoxLwrRightY - ((RiverGage(thisGage).FcstData(QS) - floor) * barWidthY_PerFt)) : nW = CSng(YPos * 1.3) : nH = CSng(YPos * 1.3)
                            objGraphics.DrawEllipse(bluePen, nX, nY, nW, nH)
                        End If
                    Next QS

                    'BAR GRAPH Section TOP PART

                    If BarFound Then

                        'draw bars
                        HorzCtr = 0
                        ' Observed rain values RainObs(1..4) pair with QS 12, 18, 24 and 30. Each
                        ' bar starts at QS + 3 + ObsRainDTGHrsOffset units, is 3 units wide, and
                        ' hangs down from the first grid line.
                        Tw = barWidthXforRain * 3
                        bluePen.Color = Color.Blue
                        For QS = 12 To 30 Step 6
                            HorzCtr += 1
                            nX = BoxUprLeftX + (barWidthXforRain * (QS + 3 + RiverGage(thisGage).ObsRainDTGHrsOffset)) : Twc = Tw
                            ' A bar that would start left of the box is pinned to its left edge
                            ' and given zero width.
                            If nX < BoxUprLeftX Then nX = BoxUprLeftX : Twc = 0
                            nY = BoxUprLeftY + (1.0! * barWidthY)
                            nH = (RiverGage(thisGage).RainObs(HorzCtr) * barWidthY)
                            If RiverGage(thisGage).RainObs(HorzCtr) > 0 Then objGraphics.DrawRectangle(bluePen, nX, nY, Twc, nH)
                        Next QS


                        ' Forecast rain bars RainFcst(1..4) are drawn at QS 36 to 54 only when a
                        ' forecast exists.
                        If GageNoVal = False Then
                            HorzCtr = 0 : Tw = barWidthXforRain * 3
                            For QS = 36 To 54 Step 6
                                HorzCtr += 1
                                nX = BoxUprLeftX + (barWidthXforRain * (QS + 3 + RiverGage(thisGage).FcstRainDTGHrsOffset))
                                nY = BoxUprLeftY + (1.0! * barWidthY) : nH = RiverGage(thisGage).RainFcst(HorzCtr) * barWidthY
                                If RiverGage(thisGage).RainFcst(HorzCtr) > 0 Then objGraphics.DrawRectangle(bluePen, nX, nY, Tw, nH)
                            Next QS
                        End If

                    End If

                End If                     'can never have one without the other because rainfall gage is sometimes tied to a river gage. on the other hand, no gage, no baR.

                'NOW WRITE IN THE DTGS & notification that for gages where there is no forecast
                'that NO forecast is given (i.e. neverwood) rather than noting that there is "no rainfall"

                Dim TimeI As String = ""
                bluePen.Color = Color.Gray
                ' VertCtr places the two-line time labels below the box, using offset plus 1% of
                ' the height.
                VertCtr = offset + (1 * YPos)
                If GageNoVal = False Then
                    If Not GageNoVal Then
                        'NEED TO DETERMINE ITERATION OF LIST FOR OBSERVED
                        For QS = 24 To 0 Step -12

                            HourCtr += 1 : TimeI = Strings.Right(ObsDataDTG(QS), 4)
                            'THIS If IS ADDED TO ADD THE DAY TO THE GRAPH
                            ObsRainDate = Strings.Left(ObsDataDTG(QS), 5)

                            objGraphics.DrawString(TimeI, arialFont, Brushes.Gray, BoxUprLeftX + (HourCtr * barWidthX_Daily) - CSng((XPos * 2)), (BoxLwrRightY - CSng((YPos * 12))) + VertCtr)
                            objGraphics.DrawString(ObsRainDate, arialFont, Brushes.Gray, CSng(BoxUprLeftX + (HourCtr * barWidthX_Daily) - (XPos * 2.5)), CSng(BoxLwrRightY - (YPos * 6.4) + VertCtr))
                        Next QS

                        For QS = 12 To 108 Step 12

                            HourCtr += 1 : TimeI = Strings.Right(FcstDataDTG(QS), 4)
                            ObsRainDate = Strings.Left(FcstDataDTG(QS), 5)

                            objGraphics.DrawString(TimeI, arialFont, Brushes.Gray, BoxUprLeftX + (HourCtr * barWidthX_Daily) - CSng((XPos * 2)), (BoxLwrRightY - CSng((YPos * 12))) + VertCtr)
                            objGraphics.DrawString(ObsRainDate, arialFont, Brushes.Gray, CSng(BoxUprLeftX + (HourCtr * barWidthX_Daily) - (XPos * 2.5)), CSng(BoxLwrRightY - (YPos * 6.4) + VertCtr))

                        Next

                    End If
                Else
                    'No forecast
                    For QS = 33 To 0 Step -3

                        HourCtr += 1 : TimeI = Strings.Right(ObsDataDTG(QS), 4)
                        'THIS If IS ADDED TO ADD THE DAY TO THE GRAPH
                        ObsRainDate = Strings.Left(ObsDataDTG(QS), 5)

                        objGraphics.DrawString(TimeI, arialFont, Brushes.Gray, BoxUprLeftX + (HourCtr * barWidthX_Daily) - CSng((XPos * 2)), (BoxLwrRightY - CSng((YPos * 12))) + VertCtr)
                        objGraphics.DrawString(ObsRainDate, arialFont, Brushes.Gray, CSng(BoxUprLeftX + (HourCtr * barWidthX_Daily) - (XPos * 2.5)), CSng(BoxLwrRightY - (YPos * 6.4) + VertCtr))
                    Next QS
                    If RiverGage(thisGage).ValidData Then TimeString = "No Forecast  (only observed river levels)"
                    ' When the data is not valid, TimeString still holds "NO RIVER GAGE DATA" from
                    ' above, so that message is drawn here instead.
                    objGraphics.DrawString(TimeString, arialFont, Brushes.Gray, XPos * 55, YPos * 71)
                End If

                'FALL THROUGH PROBLEM
                bluePen.Color = Color.Black
                ' Differences of 31 to 71 whole hours get the caution note, and 72 or more get the
                ' outdated note. The absolute value makes a latest time ahead of the shifted clock
                ' count the same as one behind it.
                If Math.Abs(DiffHoursFromNow) > 30 And Math.Abs(DiffHoursFromNow) < 72 Then TimeString = "CAUTION (data 1  to  3 DAYS old)" : objGraphics.DrawString(TimeString, arialFont, Brushes.Red, XPos * 9, YPos * 71)
                If Math.Abs(DiffHoursFromNow) >= 72 Then TimeString = "DATA IS OUTDATED" : objGraphics.DrawString(TimeString, arialFont, Brushes.Red, XPos * 35, YPos * 33)

            End With

        Catch ex As Exception
            MsgBox("There was an error creating the river graph: " + ex.Message)
        Finally
            LoadingGageGraph = False
        End Try

    End Sub

    ''' <summary>
    ''' Lays the text box exactly over the picture and fills it with the gage's non-blank
    ''' Crests(1..5), followed by its non-blank LowWaters(1..5). Courier New is a fixed-width font,
    ''' so columns in those lines stay aligned.
    ''' </summary>
    Sub DoCrestsInfo()
        Dim picwidth As Integer, picheight As Integer
        picwidth = RiverPicture.Width
        picheight = RiverPicture.Height

        GageInfoTextBox.Width = picwidth
        GageInfoTextBox.Height = picheight
        GageInfoTextBox.Top = RiverPicture.Top
        GageInfoTextBox.Left = RiverPicture.Left
        GageInfoTextBox.Visible = True
        GageInfoTextBox.Clear()

        Dim blackPen As New Pen(Color.Black, 1)
        Dim arialboldFont As New Font("Courier New", 8, FontStyle.Bold)
        Dim arialFont As New Font("Courier New", 8, FontStyle.Regular)
        Dim Count As Short
        Dim TempText As String = ""
        GageInfoTextBox.Font = arialboldFont
        TempText = UCase(RTrim(RiverGage(SelectedRiverGage).Location) + " (" + RiverGage(SelectedRiverGage).ID + ")" + "      Crests  / Lows")
        TempText = TempText + vbCrLf + vbCrLf

        For Count = 1 To 5
            If Not Trim(RiverGage(SelectedRiverGage).Crests(Count)) = "" Then TempText = TempText + RiverGage(SelectedRiverGage).Crests(Count) : TempText = TempText + vbCrLf
        Next Count
        TempText = TempText + vbCrLf + vbCrLf
        TempText = TempText + "LOW WATERS" + vbCrLf + vbCrLf
        For Count = 1 To 5
            If Not Trim(RiverGage(SelectedRiverGage).LowWaters(Count)) = "" Then TempText = TempText + RiverGage(SelectedRiverGage).LowWaters(Count) : TempText = TempText + vbCrLf
        Next Count
        GageInfoTextBox.Text = TempText


    End Sub

    ''' <summary>
    ''' Uses the same overlay as DoCrestsInfo, filled with the heading and the gage's non-blank
    ''' Impacts(1..8).
    ''' </summary>
    Private Sub DoImpactsInfo()
        Dim picwidth As Integer, picheight As Integer
        picwidth = RiverPicture.Width
        picheight = RiverPicture.Height

        GageInfoTextBox.Width = picwidth
        GageInfoTextBox.Height = picheight
        GageInfoTextBox.Top = RiverPicture.Top
        GageInfoTextBox.Left = RiverPicture.Left
        GageInfoTextBox.Visible = True
        GageInfoTextBox.Clear()

        Dim blackPen As New Pen(Color.Black, 1)
        Dim arialboldFont As New Font("Courier New", 8, FontStyle.Bold)
        Dim arialFont As New Font("Courier New", 8, FontStyle.Regular)
        Dim Count As Short
        Dim TempText As String = ""
        GageInfoTextBox.Font = arialboldFont

        TempText = UCase(RTrim(RiverGage(SelectedRiverGage).Location) + " (" + RiverGage(SelectedRiverGage).ID + ")" + "      Impacts")
        TempText = TempText + vbCrLf + vbCrLf


        For Count = 1 To 8
            If Not Trim(RiverGage(SelectedRiverGage).Impacts(Count)) = "" Then TempText = TempText + RiverGage(SelectedRiverGage).Impacts(Count) : TempText = TempText + vbCrLf
        Next Count
        GageInfoTextBox.Text = TempText


    End Sub

    ''' <summary>
    ''' Converts a Z (UTC) time to local time and a formatted string, both returned through ByRef
    ''' arguments. It returns with both untouched when the input is the default DateTime.
    ''' </summary>
    Private Sub GetZToLocalTimeConversion(ByVal ThisDateTimeZ As DateTime, ByVal FormatWanted As String, ByRef ThisLocalDateTime As DateTime, ByRef ThisLocalDateTimeString As String)
        'IF FORMAT OF THE SECOND VALUE IS "A" THEN WRITE THE ANSWER IS IN AS PART OF A STRING

        Dim Debug As String = " "
        Dim ThisOffset As Short = 0
        Dim ThisOffsetMins As Short = 0
        Dim ThisYear As Short
        Dim ThisMonth As Short
        Dim ThisDay As Short
        Dim ThisHour As Short
        Dim ThisStandardTimeZoneName As String
        Dim ThisDaylightTimeZoneName As String

        'If TimeZone Is NOTHING then use the system Local timezone
        ThisStandardTimeZoneName = If(A_PublicSubs.UserSelectedTimeZone Is Nothing, A_PublicSubs.LocalTimeZone.StandardName, A_PublicSubs.UserSelectedTimeZone.StandardName)
        ThisDaylightTimeZoneName = If(A_PublicSubs.UserSelectedTimeZone Is Nothing, A_PublicSubs.LocalTimeZone.DaylightName, A_PublicSubs.UserSelectedTimeZone.DaylightName)

        Dim ThisTZN_First As String, ThisDaylightTZN_First As String
        Dim ThisMinute As String = " "

        'Use standardtimezone if outtide of daylight time.
        If ThisDateTimeZ = Nothing Then Exit Sub

        Dim StandardTimeZoneName As String, DaylightTimeZoneName As String
        StandardTimeZoneName = UCase(Mid(ThisStandardTimeZoneName, 1, 1))
        DaylightTimeZoneName = UCase(Mid(ThisDaylightTimeZoneName, 1, 1))

        Dim ThisZDateTime As String, ThisDate As Date, thisLocalDate As Date
        ThisZDateTime = ThisDateTimeZ
        Dim ThisDateTimeString As String = ""
        Dim InDaylightSavings As Boolean

        ' The DST flag and the UTC offset always come from LocalTimeZone, and only whole hours of
        ' the offset are kept, so an offset of 5:30 gives 5. When UseOptionalTimeZone is set, the
        ' configured daylight or standard offset replaces it, chosen by that DST flag.
        InDaylightSavings = A_PublicSubs.LocalTimeZone.IsDaylightSavingTime(ThisDateTimeZ)
        Dim OffSet As TimeSpan

        OffSet = A_PublicSubs.LocalTimeZone.GetUtcOffset(ThisDateTimeZ)
        ThisOffset = OffSet.Hours
        If A_PublicSubs.UseOptionalTimeZone Then
            If InDaylightSavings Then
                ThisOffset = A_PublicSubs.OptionalTimeZoneDaylightOffset
            Else
                ThisOffset = A_PublicSubs.OptionalTimeZoneStandardOffset
            End If
        End If
        ThisLocalDateTime = DateAdd("h", ThisOffset, ThisDateTimeZ)

        ThisMonth = CShort(Month(ThisLocalDateTime))

        ThisDay = CShort(ThisLocalDateTime.Day())

        ThisYear = CShort(Strings.Right(Str(Year(ThisLocalDateTime)), 2))
        ThisHour = CShort(Hour(ThisLocalDateTime))

        'If present param then select statement else default to MMDDHRS
        FormatWanted = UCase(FormatWanted)
        If FormatWanted = "MM/DD/YY HRS" Then ThisLocalDateTimeString = Strings.Right("0" + Trim(Str(CShort(ThisMonth))), 2) + "/" + Strings.Right("0" + Trim(Str(ThisDay)), 2) + "/" + ThisYear + " " + Strings.Right("0" + Trim(Str(ThisHour)), 2) + StandardTimeZoneName
        If FormatWanted = "MM/DD/YY HR" Then ThisLocalDateTimeString = Strings.Right("0" + Trim(Str(CShort(ThisMonth))), 2) + "/" + Strings.Right("0" + Trim(Str(ThisDay)), 2) + "/" + ThisYear + " " + Strings.Right("0" + Trim(Str(ThisHour)), 2)
        If FormatWanted = "MM/DD HRS" Then ThisLocalDateTimeString = Strings.Right("0" + Trim(Str(CShort(ThisMonth))), 2) + "/" + Strings.Right("0" + Trim(Str(ThisDay)), 2) + " " + Strings.Right("0" + Trim(Str(ThisHour)), 2) + StandardTimeZoneName
        If FormatWanted = "MM/DD HR" Then ThisLocalDateTimeString = Strings.Right("0" + Trim(Str(CShort(ThisMonth))), 2) + "/" + Strings.Right("0" + Trim(Str(ThisDay)), 2) + " " + Strings.Right("0" + Trim(Str(ThisHour)), 2)

    End Sub
    ''' <summary>
    ''' Builds a base time from the first six DTG characters plus the current year, shifted by the
    ''' hours in the last two characters. It then fills ObsDataDTG(h) with the base minus h hours
    ''' and FcstDataDTG(h) with the base plus h hours, each through GetZToLocalTimeConversion as
    ''' "MM/DD HRS". Index 0 of both tables is the base time itself.
    ''' </summary>
    Private Sub GetGageTimes(ByVal DTG As String)
        Dim DataStart As String = ""
        Dim DataStartDTG As Date
        Dim BaseDateTime As DateTime
        Dim BaseOffset As Short
        Dim HourCounter As Short
        Dim ThisLocalDateTime As DateTime
        Dim TempDateTime As String = ""

        DataStart = (Strings.Left(DTG, 6) + LTrim(Str(Year(Now))))
        DataStartDTG = CDate(DataStart)
        'Force the tseries to the nearest grid
        BaseOffset = CShort(Val(Strings.Right(DTG, 2)))
        For HourCounter = 0 To 36
            BaseDateTime = DateAdd("h", BaseOffset - HourCounter, DataStartDTG)
            GetZToLocalTimeConversion(BaseDateTime, "MM/DD HRS", ThisLocalDateTime, TempDateTime)
            ObsDataDTG(HourCounter) = TempDateTime
        Next

        For HourCounter = 0 To 120
            BaseDateTime = DateAdd("h", BaseOffset + HourCounter, DataStartDTG)
            GetZToLocalTimeConversion(BaseDateTime, "MM/DD HRS", ThisLocalDateTime, TempDateTime)
            FcstDataDTG(HourCounter) = TempDateTime
        Next

    End Sub

End Class
