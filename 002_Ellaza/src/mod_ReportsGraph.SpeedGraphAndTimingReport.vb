' Draws a storm's pressure, maximum wind and forward-speed history and forecast into a PictureBox,
' and fills the single-location wind timing grid report. LoadLocationSpeedGraph renders onto a new
' bitmap that replaces the PictureBox image. It reads the shared Stats, Advisory1 and
' CurrentStormThisRecord data, and clamps some Stats values in place. DisposeGraphItems releases
' that Sub's drawing objects in its Finally. ReportWindTimingSingleLocList finds its grid and
' labels on either the floating form or a tab page, computes timing, then loads the grid.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Drawing.Color
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports Syncfusion.Windows.Forms
Imports System.Drawing.Printing

Partial Module mod_ReportsGraph

    ''' <summary>
    ''' Plots three series on one time axis: central pressure (blue, right scale), maximum wind
    ''' (red, left scale) and forward speed (black, far-left scale). Past records 1 to CurrentStorm
    ''' are joined with solid lines. Forecast records after CurrentStorm are joined six records
    ''' apart with dashed lines. Each x position is leftside + GraphPoint * incr2.
    ''' </summary>
    Public Sub LoadLocationSpeedIntoGraph(ByVal Graph As System.Windows.Forms.PictureBox)
        Dim PressureScale, PressScale, MPHPos, TSpos, DottedPoint, WindBalance As Integer
        Dim CurrentStorm As Short
        Dim EOW As Short
        Dim GraphBitMapImage As System.Drawing.Bitmap
        Dim GraphWidth As Integer
        Dim GraphHeight As Integer
        Dim GraphBorderRectangle As System.Drawing.Rectangle
        Dim GraphBitMapRectangle As System.Drawing.Rectangle
        Dim XPict As Integer
        Dim YPict As Integer
        Dim WidthPict As Integer
        Dim HeightPict As Integer
        Dim GraphWindowWidth As Single
        Dim GraphWindowHeight As Single
        Dim DrawGraph As Graphics
        Dim LeftStart As Integer
        Dim BottomStart As Integer
        Dim RightStart As Integer
        Dim TopStart As Integer
        Dim RectangleGraphWidth As Integer
        Dim RectangleGraphHeight As Integer
        Dim OutLinePen As System.Drawing.Pen
        Dim RedOutLinePen As System.Drawing.Pen
        Dim BlueOutLinePen As System.Drawing.Pen
        Dim GridPen As System.Drawing.Pen
        Dim cDash As System.Drawing.Pen
        Dim cDashBlue As System.Drawing.Pen
        Dim cLine As System.Drawing.Pen
        Dim leftside, rightside, bottomside, topside, mydelta_x, mydelta_y As Single
        Dim NowPic As System.Windows.Forms.PictureBox
        Dim DispMessage As String = ""

        Dim TitleFont As System.Drawing.Font
        Dim TickFont As System.Drawing.Font

        Dim incr3, MTop, MLeft, MRight, MBottom, MCenter, MPictHeight, incr, incr2, TickWidth, TickHeight, yscale1, yscale2 As Single
        Dim xx, yy, sb, sd As Single
        Dim sa As Short

        ' This guard stops a second call from drawing while one is already in progress. The
        ' flag is cleared in the Finally at the end of this Sub, so also after an error.
        If LoadingLocSpeedGraph Then Exit Sub
        ' The speed data is computed at most once, before the busy flag is set and outside the
        ' Try, so an error here leaves the flag false.
        If Not LocationSpeedDone Then ComputeLocationSpeed()
        LoadingLocSpeedGraph = True
        Try
        NowPic = Graph
        NowPic.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        '   Now construct the borders (these will be the numbers above the graph and not drawn on
        '   the actual graph line info itself.
        'first we need to determine the size of the graph (determined enitrely by the size of the picturebox)
        XPict = 0
        YPict = 0
        WidthPict = NowPic.Width
        HeightPict = NowPic.Height
        GraphWidth = WidthPict
        GraphHeight = HeightPict

        ' The bitmap matches the PictureBox size, so resizing the box and calling again redraws at
        ' the new size.
        GraphBitMapImage = New System.Drawing.Bitmap(GraphWidth, GraphHeight)
        DrawGraph = Graphics.FromImage(GraphBitMapImage)

        ' The plot rectangle spans 12%–90% of the width and 12%–80% of the height. For a 500x400
        ' box that is x 60–450 and y 48–320, a 390x272 rectangle. The margins hold the axis
        ' labels, title and legend.
        LeftStart = NowPic.Width * 0.12
        TopStart = NowPic.Height * 0.12
        RightStart = NowPic.Width * 0.9
        BottomStart = NowPic.Height * 0.8
        RectangleGraphWidth = RightStart - LeftStart
        RectangleGraphHeight = BottomStart - TopStart

        TitleFont = New System.Drawing.Font("Courier New", 10, FontStyle.Bold)
        TickFont = New System.Drawing.Font("Courier New", 8, FontStyle.Regular)
        OutLinePen = New System.Drawing.Pen(Drawing.Color.Black, 1)
        BlueOutLinePen = New System.Drawing.Pen(Drawing.Color.Blue, 1)
        RedOutLinePen = New System.Drawing.Pen(Drawing.Color.Red, 1)
        GridPen = New System.Drawing.Pen(Drawing.Color.LightGray, 1)

        GraphBorderRectangle = New System.Drawing.Rectangle(LeftStart, TopStart, RectangleGraphWidth, RectangleGraphHeight)
        GraphBitMapRectangle = New System.Drawing.Rectangle(XPict, YPict, GraphWidth, GraphHeight)

        ' MBottom, the tick font height, sets how far above the plot the two title lines sit. MTop
        ' is not read later.
        MTop = TitleFont.Height
        MBottom = TickFont.Height
        DrawGraph.Clear(Drawing.Color.White)
        DrawGraph.DrawRectangle(OutLinePen, GraphBorderRectangle)
        ' The new bitmap is attached before the old image is disposed, so the PictureBox never
        ' holds a disposed image. The drawing below goes into the same bitmap it now shows.
        Dim OldGraphImage As System.Drawing.Image = NowPic.Image
        NowPic.Image = GraphBitMapImage
        If OldGraphImage IsNot Nothing Then OldGraphImage.Dispose()


        ActiveReportTitle = CurrentReportName


        ' Each series maps a value to a height as (value - base) / span * plot height. Pressure
        ' uses base 900 and span 125. Wind uses base DottedPoint (25) and span WindBalance (150).
        ' Forward speed uses base MPHPos (0) and span TSpos (100).
        PressScale = 900
        PressureScale = 125
        MPHPos = 0
        TSpos = 100
        DottedPoint = 25
        WindBalance = 150
        ' EOW is how many records past CurrentStorm the forecast covers: 72 normally, 120 with a
        ' five-day forecast.
        If Not Has5DayFcst Then
            EOW = 72
        Else
            EOW = 120
        End If
        CurrentStorm = CurrentStormThisRecord

        MLeft = XPict
        MCenter = YPict
        MRight = WidthPict
        MPictHeight = HeightPict
        GraphWindowWidth = GraphWidth
        GraphWindowHeight = GraphHeight

        incr = LonWidth / 10
        incr3 = LonWidth / 15
        yscale1 = GraphWindowHeight / 10
        yscale2 = GraphWindowHeight / 4.5

        leftside = LeftStart
        topside = TopStart
        rightside = RightStart
        bottomside = BottomStart
        mydelta_y = RectangleGraphHeight
        mydelta_x = RectangleGraphWidth

        ' Five horizontal bands and GraphDays vertical columns. Each column holds four GraphPoint
        ' units (incr2), so x = GraphPoint * incr2 reaches the right edge at GraphPoint = 4 *
        ' GraphDays.
        TickHeight = mydelta_y / 5
        TickWidth = mydelta_x / GraphDays
        incr2 = TickWidth / 4

        cDash = New System.Drawing.Pen(Drawing.Color.Black, 1)
        cDash.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        cDashBlue = New System.Drawing.Pen(Drawing.Color.Blue, 1)
        cDashBlue.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        cLine = New System.Drawing.Pen(Drawing.Color.Red, 1)
        cLine.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash

        ' Vertical grid lines are stepped leftward from the right edge. GraphDays - 1 lines split
        ' the plot into GraphDays columns.
        For sa = 1 To GraphDays - 1
            DrawGraph.DrawLine(cDash, rightside - (TickWidth * sa), bottomside, rightside - (TickWidth * sa), topside)
        Next sa

        For sa = 1 To 4
            DrawGraph.DrawLine(cDash, rightside, bottomside - (sa * TickHeight), leftside, bottomside - (sa * TickHeight))
        Next sa

        ' Title line is the storm name and advisory number. The second line, below it, gives the
        ' date and time of the current record.
        DispMessage = RTrim(Advisory1(1).StormName) & "-Advisory #" & LTrim(Str(Advisory1(CurrentStorm).AdvyNumber))

        DrawGraph.DrawString(DispMessage, TitleFont, Drawing.Brushes.Black, LeftStart, TopStart - 2.5 * MBottom)
        DispMessage = "(" & Stats(CurrentStorm).Month & "/" & Stats(CurrentStorm).ThisDate & "/" & Stats(CurrentStorm).Year
        DispMessage = DispMessage & "  " & Stats(CurrentStorm).Time & ") Forecast(dotted lines) " & " and Past(solid lines) Stats"

        DrawGraph.DrawString(DispMessage, TickFont, Drawing.Brushes.Black, LeftStart, TopStart - 1.5 * MBottom)

        ' Wind labels run 25, 55, …, 175 at steps of TickHeight, matching base 25 and span 150.
        ' For example, 100 mph plots at (100-25)/150 = 0.5 of the height, where label 100 would
        ' fall at sa = 2.5.
        For sa = 0 To 5
            DispMessage = Right(" " & LTrim(Str(sa * 30 + 25)), 3)
            DrawGraph.DrawString(DispMessage, TickFont, Drawing.Brushes.Red, leftside - 25, topside + mydelta_y - 10 - (TickHeight * sa))
        Next sa

        DrawGraph.DrawString("Max", TickFont, Drawing.Brushes.Black, leftside - 25, topside + mydelta_y + 5)
        DrawGraph.DrawString("Wind", TickFont, Drawing.Brushes.Black, leftside - 25, topside + mydelta_y + 15)
        DrawGraph.DrawString("(mph)", TickFont, Drawing.Brushes.Black, leftside - 26, topside + mydelta_y + 25)

        ' Forward-speed labels are 0, 20, 40 and 60, one per band. Five bands of 20 give the full
        ' span of 100 used by TSpos.
        For sa = 0 To 3
            DispMessage = LTrim(Str(sa * 20))
            DrawGraph.DrawString(DispMessage, TickFont, Drawing.Brushes.Black, MLeft + 10, topside + mydelta_y - 10 - (TickHeight * sa))
        Next sa

        DrawGraph.DrawString("Fwd.", TickFont, Drawing.Brushes.Black, MLeft + 8, topside + mydelta_y + 5)
        DrawGraph.DrawString("Speed", TickFont, Drawing.Brushes.Black, MLeft + 8, topside + mydelta_y + 15)
        DrawGraph.DrawString("(mph)", TickFont, Drawing.Brushes.Black, MLeft + 7, topside + mydelta_y + 25)


        ' Pressure labels are 900 to 1025 mb in steps of 25, five bands totalling the 125 span.
        ' For example, 1000 mb sits at 100/125 = 0.8 of the height, on the sa = 4 line.
        For sa = 0 To 5
            DispMessage = Right(" " & LTrim(Str(sa * 25 + 900)), 4)
            DrawGraph.DrawString(DispMessage, TickFont, Drawing.Brushes.Blue, rightside + 3, topside + mydelta_y - 10 - (TickHeight * sa))
        Next sa

        DrawGraph.DrawString("Pressure", TickFont, Drawing.Brushes.Black, rightside, topside + mydelta_y + 5)
        DrawGraph.DrawString("(mb.)", TickFont, Drawing.Brushes.Black, rightside + 3, topside + mydelta_y + 15)

        Dim SSFlag As Boolean

        ' Date and time labels are placed under the x axis for every record up to the last
        ' forecast point, CurrentStorm + EOW - 6.
        For sa = 1 To CurrentStorm + EOW - 6
            SSFlag = False

            ' A label is drawn only when GraphPoint is a multiple of 4, i.e. on a grid line.
            ' GraphPoint 0 gets none.
            If Stats(sa).GraphPoint / 4 = Int(Stats(sa).GraphPoint / 4) Then

                ' Past record 52, labels at multiples of 8 are suppressed, leaving only those at
                ' 4, 12, 20 and so on. This halves the label count on long tracks.
                If CurrentStorm > 52 And Stats(sa).GraphPoint / 8 = Int(Stats(sa).GraphPoint / 8) Then SSFlag = True

                If Stats(sa).GraphPoint <> 0 Then

                    DispMessage = Stats(sa).Month & "/" & Stats(sa).ThisDate
                    If Not SSFlag Then DrawGraph.DrawString(DispMessage, TickFont, Drawing.Brushes.Black, leftside + (incr2 * Stats(sa).GraphPoint) - 16, topside + mydelta_y + 4)

                    DispMessage = LTrim(RTrim(Stats(sa).Time))
                    ' The hour and its zone's initial, as the statistics list gives them.
                    DispMessage = Left(DispMessage, 3)
                    If Not SSFlag Then DrawGraph.DrawString(DispMessage, TickFont, Drawing.Brushes.Black, leftside + (incr2 * Stats(sa).GraphPoint) - 8, topside + mydelta_y + 14)
                End If
            End If
        Next sa

        ' The legend row sits 35 pixels below the plot. Widths are in thirtieths of the plot
        ' width. Each entry is a short line in its series color with three dots at 7–9, 18–20 and
        ' 28–30.
        DrawGraph.DrawString("Forward Speed", TickFont, Drawing.Brushes.Black, leftside + mydelta_x / 30, topside + mydelta_y + 35)
        DrawGraph.DrawLine(System.Drawing.Pens.Black, leftside + (mydelta_x / 30 * 7), topside + mydelta_y + 42, leftside + (mydelta_x / 30 * 9), topside + mydelta_y + 42)
        OutLinePen.Width = 2
        DrawGraph.DrawEllipse(OutLinePen, leftside + (mydelta_x / 30 * 7), topside + mydelta_y + 41, 3, 3)
        DrawGraph.DrawEllipse(OutLinePen, leftside + (mydelta_x / 30 * 8), topside + mydelta_y + 41, 3, 3)
        DrawGraph.DrawEllipse(OutLinePen, leftside + (mydelta_x / 30 * 9), topside + mydelta_y + 41, 3, 3)

        DispMessage = "Max(Sustained)Wind"
        DrawGraph.DrawString(DispMessage, TickFont, Drawing.Brushes.Black, leftside + (mydelta_x / 30 * 10), topside + mydelta_y + 35)

        DrawGraph.DrawLine(System.Drawing.Pens.Red, leftside + (mydelta_x / 30 * 18), topside + mydelta_y + 42, leftside + (mydelta_x / 30 * 20), topside + mydelta_y + 42)
        RedOutLinePen.Width = 2
        DrawGraph.DrawEllipse(RedOutLinePen, leftside + (mydelta_x / 30 * 18), topside + mydelta_y + 41, 3, 3)
        DrawGraph.DrawEllipse(RedOutLinePen, leftside + (mydelta_x / 30 * 19), topside + mydelta_y + 41, 3, 3)
        DrawGraph.DrawEllipse(RedOutLinePen, leftside + (mydelta_x / 30 * 20), topside + mydelta_y + 41, 3, 3)

        DrawGraph.DrawString("Central Pressure", TickFont, Drawing.Brushes.Black, leftside + (mydelta_x / 30 * 21), topside + mydelta_y + 35)

        DrawGraph.DrawLine(System.Drawing.Pens.Blue, leftside + (mydelta_x / 30 * 28), topside + mydelta_y + 42, leftside + (mydelta_x / 30 * 30), topside + mydelta_y + 42)
        BlueOutLinePen.Width = 2
        DrawGraph.DrawEllipse(BlueOutLinePen, leftside + (mydelta_x / 30 * 28), topside + mydelta_y + 41, 3, 3)
        DrawGraph.DrawEllipse(BlueOutLinePen, leftside + (mydelta_x / 30 * 29), topside + mydelta_y + 41, 3, 3)
        DrawGraph.DrawEllipse(BlueOutLinePen, leftside + (mydelta_x / 30 * 30), topside + mydelta_y + 41, 3, 3)


        'Draw the Saffir - Simpson GRID for the VMAX
        xx = leftside
        ' Short red markers on the left edge use the same wind mapping as the red line. For
        ' example, 35 mph sits at (35-25)/150 = 1/15 of the plot height above the bottom.
        yy = bottomside - (35 - DottedPoint) / WindBalance * mydelta_y
        DrawGraph.DrawLine(System.Drawing.Pens.Red, xx, yy, xx + 15, yy)
        DrawGraph.DrawString("TS", TickFont, Drawing.Brushes.Red, xx + 20, yy - 6)

        xx = leftside
        yy = bottomside - (75 - DottedPoint) / WindBalance * mydelta_y
        DrawGraph.DrawLine(System.Drawing.Pens.Red, xx, yy, xx + 15, yy)
        DrawGraph.DrawString("SS1", TickFont, Drawing.Brushes.Red, xx + 20, yy - 6)

        xx = leftside
        yy = bottomside - (96 - DottedPoint) / WindBalance * mydelta_y
        DrawGraph.DrawLine(System.Drawing.Pens.Red, xx, yy, xx + 15, yy)
        DrawGraph.DrawString("SS2", TickFont, Drawing.Brushes.Red, xx + 20, yy - 6)

        xx = leftside
        yy = bottomside - (111 - DottedPoint) / WindBalance * mydelta_y
        DrawGraph.DrawLine(System.Drawing.Pens.Red, xx, yy, xx + 15, yy)
        DrawGraph.DrawString("SS3", TickFont, Drawing.Brushes.Red, xx + 20, yy - 6)

        xx = leftside
        yy = bottomside - (131 - DottedPoint) / WindBalance * mydelta_y
        DrawGraph.DrawLine(System.Drawing.Pens.Red, xx, yy, xx + 15, yy)
        DrawGraph.DrawString("SS4", TickFont, Drawing.Brushes.Red, xx + 20, yy - 6)

        xx = leftside
        yy = bottomside - (155 - DottedPoint) / WindBalance * mydelta_y
        DrawGraph.DrawLine(System.Drawing.Pens.Red, xx, yy, xx + 15, yy)
        DrawGraph.DrawString("SS5", TickFont, Drawing.Brushes.Red, xx + 20, yy - 6)

        ' The legend widened these pens to 2. They are reset so the series dots start at width 1.
        BlueOutLinePen.Width = 1
        RedOutLinePen.Width = 1
        OutLinePen.Width = 1
        ' With a single record there is no pair of points to join.
        If CurrentStormTotalRecords = 1 Then GoTo SkipAdditionalLineGraph
        ' Each pass joins record sa to sa+1, so past records 1 through CurrentStorm are connected.
        ' Only the first pass also marks its start point.
        For sa = 1 To CurrentStorm - 1
            xx = leftside + (Stats(sa).GraphPoint * incr2)
            yy = bottomside - ((Stats(sa).Press - PressScale) / PressureScale * mydelta_y)

            sb = leftside + (Stats(sa + 1).GraphPoint * incr2)
            sd = bottomside - ((Stats(sa + 1).Press - PressScale) / PressureScale * mydelta_y)
            DrawGraph.DrawLine(System.Drawing.Pens.Blue, xx, yy, sb, sd)

            If sa = 1 Then DrawGraph.DrawEllipse(BlueOutLinePen, xx - 1, yy - 1, 3, 3)
            DrawGraph.DrawEllipse(BlueOutLinePen, sb - 1, sd - 1, 3, 3)
        Next sa
SkipAdditionalLineGraph:
        ' When the current record is the first, there is no past wind or movement line to draw.
        If CurrentStorm = 1 Then GoTo SkipOfficialLineGraph
        'Draw the MaxWind Reports For each Storm on each line, across the top

        For sa = 1 To CurrentStorm - 1
            xx = leftside + (Stats(sa).GraphPoint * incr2)
            ' Wind below 26 is raised to 26 in Stats itself, so the line never drops under the
            ' base of 25. Later readers of Stats see the clamped value.
            If Stats(sa).MaxWind < DottedPoint + 1 Then Stats(sa).MaxWind = DottedPoint + 1
            yy = bottomside - ((Stats(sa).MaxWind - DottedPoint) / WindBalance * mydelta_y)

            sb = leftside + (Stats(sa + 1).GraphPoint * incr2)
            If Stats(sa + 1).MaxWind < DottedPoint + 1 Then Stats(sa + 1).MaxWind = DottedPoint + 1
            sd = bottomside - ((Stats(sa + 1).MaxWind - DottedPoint) / WindBalance * mydelta_y)
            DrawGraph.DrawLine(System.Drawing.Pens.Red, xx, yy, sb, sd)
            RedOutLinePen.Width = 2
            If sa = 1 Then DrawGraph.DrawEllipse(RedOutLinePen, xx - 1, yy - 1, 3, 3)
            DrawGraph.DrawEllipse(RedOutLinePen, sb - 1, sd - 1, 3, 3)
        Next sa
SkipOfficialLineGraph:
        ' Forecast records are six apart. With EOW 72, sa takes CurrentStorm, +6, …, +66. The
        ' final value is skipped, so 11 dashed segments end at record CurrentStorm + 66.
        For sa = CurrentStorm To CurrentStorm + (EOW - 6) Step 6
            ' Skipping the last step keeps sa + 6 from indexing past the final forecast record.
            If sa <> CurrentStorm + (EOW - 6) Then
                xx = leftside + Stats(sa).GraphPoint * incr2
                If Stats(sa).MaxWind < DottedPoint + 1 Then Stats(sa).MaxWind = DottedPoint + 1
                yy = bottomside - ((Stats(sa).MaxWind - DottedPoint) / WindBalance * mydelta_y)

                sb = leftside + (Stats(sa + 6).GraphPoint * incr2)
                If Stats(sa + 6).MaxWind < DottedPoint + 1 Then Stats(sa + 6).MaxWind = DottedPoint + 1
                sd = bottomside - ((Stats(sa + 6).MaxWind - DottedPoint) / WindBalance * mydelta_y)
                DrawGraph.DrawLine(cLine, xx, yy, sb, sd)
                RedOutLinePen.Width = 1

                DrawGraph.DrawEllipse(RedOutLinePen, sb - 1, sd - 1, 3, 3)
            End If
        Next sa

        ' Forward speed uses the same pairing as the wind line. Speeds below 1 are raised to 1 in
        ' Stats.
        If CurrentStorm = 1 Then GoTo SkipMovementLine
        'For each Storm, draw Movement lines across the bottom

        For sa = 1 To CurrentStorm - 1
            xx = leftside + (Stats(sa).GraphPoint * incr2)
            If Stats(sa).Movement < MPHPos + 1 Then Stats(sa).Movement = MPHPos + 1
            ' Multiplying by 1.1508 turns knots into mph to match the "(mph)" axis. For example,
            ' 10 knots gives 11.508, about 0.115 of the plot height.
            yy = bottomside - ((Stats(sa).Movement * 1.1508 - MPHPos) / TSpos * mydelta_y)

            sb = leftside + (Stats(sa + 1).GraphPoint * incr2)
            If Stats(sa + 1).Movement < MPHPos + 1 Then Stats(sa + 1).Movement = MPHPos + 1
            sd = bottomside - ((Stats(sa + 1).Movement * 1.1508 - MPHPos) / TSpos * mydelta_y)
            DrawGraph.DrawLine(OutLinePen, xx, yy, sb, sd)
            OutLinePen.Width = 1

            DrawGraph.DrawEllipse(OutLinePen, sb - 1, sd - 1, 3, 3)
        Next sa
SkipMovementLine:

        'Draw the 48 or 72 hour forecast advisory Movement and MaxWind From each Storm across the
        'Bottom(converted to hour legends)
        For sa = CurrentStorm To CurrentStorm + (EOW - 6) Step 6
            ' Forecast forward speed is drawn as black dashed segments over the same six-record
            ' steps, without dots.
            If sa <> CurrentStorm + (EOW - 6) Then
                xx = leftside + (Stats(sa).GraphPoint * incr2)
                If Stats(sa).Movement < MPHPos + 1 Then Stats(sa).Movement = MPHPos + 1
                yy = bottomside - ((Stats(sa).Movement * 1.1508 - MPHPos) / TSpos * mydelta_y)

                sb = leftside + (Stats(sa + 6).GraphPoint * incr2)
                If Stats(sa + 6).Movement < MPHPos + 1 Then Stats(sa + 6).Movement = MPHPos + 1
                sd = bottomside - ((Stats(sa + 6).Movement * 1.1508 - MPHPos) / TSpos * mydelta_y)
                DrawGraph.DrawLine(cDash, xx, yy, sb, sd)
            End If
        Next sa

        Finally
            ' The bitmap itself is not disposed, because the PictureBox now holds it. Clearing the
            ' flag here lets the next call draw even after an error.
            DisposeGraphItems(DrawGraph, TitleFont, TickFont, OutLinePen, RedOutLinePen, BlueOutLinePen, GridPen, cDash, cDashBlue, cLine)
            LoadingLocSpeedGraph = False
        End Try
    End Sub

    ''' <summary>
    ''' Entries that are Nothing are skipped. An error early in drawing can leave some pens or fonts
    ''' unassigned.
    ''' </summary>
    Friend Sub DisposeGraphItems(ByVal ParamArray Items() As IDisposable)
        For Each Item As IDisposable In Items
            If Item IsNot Nothing Then Item.Dispose()
        Next Item
    End Sub

    ''' <summary>
    ''' Only indexes 1 to NumberArchiveStorms are cleared. Index 0 of ArchiveStormStats is left
    ''' unchanged.
    ''' </summary>
    Public Sub NoArchiveAnalysisWanted()
        Dim counter As Integer

        For counter = 1 To NumberArchiveStorms
            ArchiveStormStats(counter).ArchiveStormToAnalyze = False
        Next counter


    End Sub
    ''' <summary>
    ''' Fills the eight-column wind timing table for one location, either a lat/lon point or the
    ''' selected county. It also sets the report's headline and title labels.
    ''' </summary>
    Public Sub ReportWindTimingSingleLocList(ByVal ThisTabPage As Syncfusion.Windows.Forms.Tools.TabPageAdv)

        Dim ReportList As New DataGridView
        Dim TotalListWidth As Short
        Dim TypeReportLabel As New Label
        Dim Headerlabel As New Label

        Dim FloatingReportMode As Boolean

        ' Both Floating and Summary take their controls from
        ' FloatingReportForm.
        If Not (CurrentReportLocation = ReportLocation.Floating OrElse CurrentReportLocation = ReportLocation.Summary) Then
            ' Floating and Summary locations take their controls from FloatingReportForm. Every
            ' other location uses ThisTabPage.
            FloatingReportMode = False
        Else
            FloatingReportMode = True
        End If

        ''******************************************
        If FloatingReportMode Then
            ' Controls are found by key. If a key is missing, the fresh unattached control from
            ' the declarations is used, and setting its text shows nothing.
            If FloatingReportForm.Controls.ContainsKey("reportlist") Then ReportList = DirectCast(FloatingReportForm.Controls.Item("reportlist"), DataGridView)
            If FloatingReportForm.Controls.ContainsKey("typeofreportlabel") Then TypeReportLabel = DirectCast(FloatingReportForm.Controls.Item("typeofreportlabel"), Label)
            If FloatingReportForm.Controls.ContainsKey("headlinelabel") Then Headerlabel = DirectCast(FloatingReportForm.Controls.Item("headlinelabel"), Label)
            ' The refresh button carries the selected county number as text in
            ' AccessibleDefaultActionDescription.
            If FloatingReportForm.Controls.ContainsKey("bottombuttonrefresh") Then _
                FloatingReportForm.Controls.Item("bottombuttonrefresh").AccessibleDefaultActionDescription = Trim(Str(SelectedCounty))

        Else
            If ThisTabPage.Controls.ContainsKey("reportlist") Then ReportList = DirectCast(ThisTabPage.Controls.Item("reportlist"), DataGridView)
            If ThisTabPage.Controls.ContainsKey("typeofreportlabel") Then TypeReportLabel = DirectCast(ThisTabPage.Controls.Item("typeofreportlabel"), Label)
            If ThisTabPage.Controls.ContainsKey("headlinelabel") Then Headerlabel = DirectCast(ThisTabPage.Controls.Item("headlinelabel"), Label)
            If ThisTabPage.Controls.ContainsKey("bottombuttonrefresh") Then _
                ThisTabPage.Controls.Item("bottombuttonrefresh").AccessibleDefaultActionDescription = Trim(Str(SelectedCounty))

            ' Only a tab-page report renames its tab.
            ThisTabPage.Text = ReportTabText()

        End If

        ''******************************************

        TotalListWidth = ReportList.Width - 15

        ' Column widths are fractions of the grid width minus 15. They total 0.97, or 0.99 with
        ' the wider last column. For example, with a 615-pixel grid the first column is 600 * 0.16
        ' = 96.
        With ReportList
            .ColumnCount = 8
            .RowCount = 10
            With .ColumnHeadersDefaultCellStyle
                .BackColor = Drawing.Color.White
                .ForeColor = Drawing.Color.Navy
                .Font = New Drawing.Font(ReportList.Font, FontStyle.Regular)
            End With
            With ReportList
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Drawing.Color.Black
                .RowHeadersVisible = False
                .Columns(0).Name = "Date/Time (hr)"
                .Columns(0).Width = TotalListWidth * 0.16
                .Columns(1).Name = "Wind Speed"
                .Columns(1).Width = TotalListWidth * 0.13
                .Columns(2).Name = "From Direction"
                .Columns(2).Width = TotalListWidth * 0.14
                .Columns(3).Name = "34kt distance"
                .Columns(3).Width = TotalListWidth * 0.12
                .Columns(4).Name = "50kt distance"
                .Columns(4).Width = TotalListWidth * 0.12
                .Columns(5).Name = "64kt distance"
                .Columns(5).Width = TotalListWidth * 0.12
                .Columns(6).Name = "Eye distance"
                .Columns(6).Width = TotalListWidth * 0.13
                .Columns(7).Name = "Hour "
                .Columns(7).Width = TotalListWidth * 0.05
                ' When every row, including partly visible ones, is displayed, the Hour column
                ' grows from 5% to 7% of the width.
                If ReportList.DisplayedRowCount(True) = ReportList.RowCount Then .Columns(7).Width = TotalListWidth * 0.07
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .Name = "reportlist"
            End With
        End With
        ' Use either a lat/lon point or a normal location for the wind timing
        If SingleLocIsLatLon Then
            ComputeTimingAtLatLon()
        Else
            ' A county index of -1 falls back to the previously selected county before computing
            ' timing.
            If SelectedCounty = -1 Then SelectedCounty = PreviousSelectedCounty
            ComputeTimingSingleLoc(SelectedCounty)
        End If

        ' The grid is loaded only after the timing computation above has run for the chosen
        ' location.
        LoadSingleLocIntoGrid(ReportList)

        ' The headline comes from GetReportHeadlineLabel. The title is taken from
        ' ActiveReportTitle, which the graph Sub sets from CurrentReportName.
        Headerlabel.Text = GetReportHeadlineLabel()
        TypeReportLabel.Text = ActiveReportTitle

        ' The tab page is left as it is when the report is floating or in the storm summary.
        If CurrentReportLocation < ReportLocation.Floating Then ThisTabPage.ToolTipText = GetReportHeadlineLabel() & CRLF(1) & ActiveReportTitle

    End Sub

End Module
