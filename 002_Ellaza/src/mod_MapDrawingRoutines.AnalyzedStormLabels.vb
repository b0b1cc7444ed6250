' Lays out text labels for a storm's past advisory positions and its forecast points on the storm
' map, so that they stay clear of the track, the map edge and each other. The visible map is
' divided into a grid of cells 18 pixels wide and 15 tall. Cells near the track, at the edge, or
' over white pixels of the rendered map are marked as blocked. Each cell then records whether a
' label of the measured text width can start there, be centred there or end there. Past advisories
' and then forecast points are thinned by plot interval and view width, and each point kept takes
' the nearest open cell more than 0.2 away, with one label per grid row across both passes. The
' results go to PastLabelData and FcstLabelData, and the module's shared label counters are
' updated.
Option Explicit On
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Windows.Forms
Imports System.Convert
Imports System.Drawing.Printing


Partial Module mod_MapDrawingRoutines

    ''' <summary>
    ''' Reads shared module state (the StormMap control, AdvisoryLabelsWanted,
    ''' AnalyzedStorm_WantedItems, Advisory1, FcstLat, FcstLon, CurrentStormThisRecord, Has5DayFcst)
    ''' and writes the label counters and label data arrays. It reads the map's current extent and a
    ''' fresh bitmap of the map, so the layout matches whatever the map shows at the moment of the
    ''' call.
    ''' </summary>
    Public Sub DrawAnalyzedStormLabels()
        ' One grid row is 15 pixels tall and one column is 18 pixels wide; every conversion
        ' between pixels, degrees and cell indices below uses these two sizes.
        Dim CellHeight As Short = 15
        Dim CellWidth As Short = 18

        Dim NumberPastAdvisories As Short
        Dim NumberPastLabelsThisRecord As Short
        Dim NumberFcstLabelsThisRecord As Short

        Dim ColIndex As Short
        Dim RowIndex As Short
        Dim CheckColIndex As Short
        Dim CheckRowIndex As Short
        Dim NumberOfCols As Short
        Dim NumberOfRows As Short
        Dim TrackColIndex As Short
        Dim TrackRowIndex As Short
        Dim StartColIndex As Short
        Dim EndColIndex As Short

        Dim BestLeftColIndex As Short
        Dim BestLeftRowIndex As Short
        Dim BestMiddleColIndex As Short
        Dim BestMiddleRowIndex As Short
        Dim BestRightColIndex As Short
        Dim BestRightRowIndex As Short

        Dim BestLeftLabelLat As Single
        Dim BestLeftLabelLon As Single
        Dim BestLeftLabelTrackLat As Single
        Dim BestLeftLabelTrackLon As Single
        Dim BestMiddleLabelLat As Single
        Dim BestMiddleLabelLon As Single
        Dim BestMiddleLabelTrackLat As Single
        Dim BestMiddleLabelTrackLon As Single
        Dim BestRightLabelLat As Single
        Dim BestRightLabelLon As Single
        Dim BestRightLabelTrackLat As Single
        Dim BestRightLabelTrackLon As Single

        Dim BestLeftLabelDistance As Single
        Dim BestMiddleLabelDistance As Single
        Dim BestRightLabelDistance As Single

        Dim LabelLat As Single
        Dim LabelLon As Single
        Dim LabelTrackLat As Single
        Dim LabelTrackLon As Single
        Dim LabelRowIndex As Short
        Dim LabelLatOffset As Object
        Dim LabelLonOffset As Object
        Dim LatShift As Single
        Dim LonShift As Single
        Dim LatitudeOffset As Single
        Dim LongitudeOffset As Single
        Dim TempReal As Single
        Dim TempDouble As Double

        Dim TopLatitude As Single
        Dim BottomLatitude As Single
        Dim LeftLongitude As Single
        Dim RightLongitude As Single
        Dim CurrentLatitude As Single
        Dim CurrentLongitude As Single
        Dim PreviousLatitude As Single
        Dim PreviousLongitude As Single
        Dim NextLatitude As Single
        Dim NextLongitude As Single
        Dim LatitudeStep As Single
        Dim LongitudeStep As Single

        Dim ModifiedLatitudeIncrement As Single
        Dim ModifiedTrackLatitudeIncrement As Single
        Dim LatitudeIncrement As Single
        Dim ModifiedLongitudeIncrement As Single
        Dim ModifiedTrackLongitudeIncrement As Single
        Dim LongitudeIncrement As Single

        Dim LabelPixelWidth As Short
        Dim LabelLonWidth As Single
        Dim LabelCellWidth As Short

        Dim PrevFcstLat As Single
        Dim PrevFcstLon As Single
        Dim FirstFcstLat As Single
        Dim DoFiveDayPoint As Boolean
        Dim PlotLabel As Boolean
        Dim PastHourDay As Short
        Dim HourDay As Single
        Dim CurrentColor As Short
        Dim AdvisoryHour As Short
        Dim WidthLimit As Short
        Dim FcstHourOffset As Short
        Dim BestFcstLabelCount As Short
        Dim TempFcstIndex As Short
        Dim FcstHourOffsets As String
        Dim TempTextString As String
        Dim TempPrevText As String
        Dim TempText As String
        Dim TempText1 As String
        Dim TempText2 As String
        Dim PastCharFont As System.Drawing.Font

        Dim EdgeBufferSize As Short
        Dim BufferSize As Short
        Dim ThreshholdDistance As Single
        Dim NewIndex As Short
        Dim OldIndex As Short
        Dim MapHeight As Short
        Dim MapWidth As Short
        Dim PlotInterval As Short


        ' With an edge buffer of 0, only the last column and the last row are flagged as edge
        ' cells. A track buffer of 3 marks a 7 by 7 block of cells around each sampled track
        ' point.
        EdgeBufferSize = 0
        BufferSize = 3

        ' Map pixel sizes are held as Short, so the map must stay within 32767 pixels on each
        ' side.
        MapHeight = CShort(My.Forms.Ellaza.StormMap.Height)
        MapWidth = CShort(My.Forms.Ellaza.StormMap.Width)
        ' The plot interval steps forecast indices and scales HourDay.
        PlotInterval = AdvisoryLabelsWanted.PlotInterval
        NumberPastAdvisories = AdvisoryLabelsWanted.PlotInterval \ 6
        ' A candidate cell must be more than this distance from the point it labels, so that a
        ' label never sits right on top of its own storm position.
        ThreshholdDistance = 0.2

        'first delete non-visible labels

        Try
            For OldIndex = 1 To NumberOfPastLabels
            Next OldIndex
            ' Clearing the displayed flag and both past counters makes the placement pass below
            ' number past labels from 1 again. That numbering is how PastLabelData slots are
            ' matched to labels.
            LabelsDisplayed.PastAdvyLabels = False
            NumberOfPastLabels = 0
            NumberPastLabels = 0
            For OldIndex = 1 To NumberOfPastLabelLines
            Next OldIndex
            NumberOfPastLabelLines = 0
            ' When the analysis display is off, the method returns here, before the forecast
            ' counters in the next block are cleared.
            If Not AnalysisDisplayIsOn Then Exit Sub

        Catch ex As Exception
        End Try
        Try
            For OldIndex = 1 To NumberOfFcstLabels
            Next OldIndex
            ' Same reset for forecast labels, so FcstLabelData slots are again numbered from 1 in
            ' this call.
            LabelsDisplayed.FcstLabels = False
            NumberOfFcstLabels = 0
            NumberFcstLabels = 0
            For OldIndex = 1 To NumberOfFcstLabelLines
            Next OldIndex
            NumberOfFcstLabelLines = 0
            If Not AnalysisDisplayIsOn Then Exit Sub

        Catch ex As Exception
        End Try

        'due to projection complexities, player lat/lons must be projected and pixel loactions calculated
        'the following few lines of code set the coordinates used for this conversion
        Try

            ' Grid of cells indexed (column, row), both starting at 1. ReDim gives bounds from 0,
            ' and index 0 is never used.
            Dim AnalyzedStormLabels(,) As AdvisoryLabelsGrid
            ' One flag per grid row. Once a past or forecast label is placed in a row, every later
            ' search skips that whole row.
            Dim ValidPastLabelPlacement() As Object

            ' Vertical span of the current view in map units (degrees), top edge minus bottom
            ' edge.
            LatitudeHeight = CSng(My.Forms.Ellaza.StormMap.CurrentExtent.UpperLeftPoint.Y - My.Forms.Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y)
            ' Pixels per degree and its inverse. For example, a 600 pixel map showing 30 degrees
            ' gives 20 pixels per degree, 0.05 degrees per pixel, and 15 * 0.05 = 0.75 degrees per
            ' grid row.
            ModifiedLatitudeIncrement = CSng(MapHeight / LatitudeHeight)
            ModifiedTrackLatitudeIncrement = CSng(LatitudeHeight / MapHeight)
            LatitudeIncrement = CSng(CellHeight * ModifiedTrackLatitudeIncrement)
            TopLatitude = CSng(My.Forms.Ellaza.StormMap.CurrentExtent.UpperLeftPoint.Y)
            BottomLatitude = CSng(My.Forms.Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y)
            LeftLongitude = CSng(My.Forms.Ellaza.StormMap.CurrentExtent.UpperLeftPoint.X)
            RightLongitude = CSng(My.Forms.Ellaza.StormMap.CurrentExtent.LowerRightPoint.X)
            ' Abs keeps the width positive whichever way the X coordinates run. The same pixel and
            ' degree conversions are then made along the longitude axis, with 18 pixels per
            ' column.
            LongitudeWidth = CSng(System.Math.Abs(My.Forms.Ellaza.StormMap.CurrentExtent.UpperLeftPoint.X - My.Forms.Ellaza.StormMap.CurrentExtent.UpperRightPoint.X))
            ModifiedLongitudeIncrement = CSng(MapWidth / LongitudeWidth)
            ModifiedTrackLongitudeIncrement = CSng(LongitudeWidth / MapWidth)
            LongitudeIncrement = CSng(CellWidth * ModifiedTrackLongitudeIncrement)
            ' CShort rounds to the nearest whole number (ties to even) rather than truncating. For
            ' example, 600 / 15 gives 40 rows and 610 / 15 = 40.67 gives 41 rows.
            NumberOfRows = CShort(MapHeight / CellHeight)
            NumberOfCols = CShort(MapWidth / CellWidth)
            ReDim AnalyzedStormLabels(NumberOfCols, NumberOfRows)

            'this row is necessary for each row so that more than one storm is avoided, needs to be as big as the largest storm track buffer size
            ReDim ValidPastLabelPlacement(NumberOfRows)

            For ColIndex = 1 To NumberOfCols
                For RowIndex = 1 To NumberOfRows

                    'if inside edge, mark as in edge buffer zone
                    If ColIndex <= EdgeBufferSize Or ColIndex >= NumberOfCols - EdgeBufferSize Then
                        AnalyzedStormLabels(ColIndex, RowIndex).IsInEdgeBufferZone = True
                    End If
                    ' set all rows in buffer zone to begin with
                    If RowIndex <= EdgeBufferSize Or RowIndex >= NumberOfRows - EdgeBufferSize Then
                        AnalyzedStormLabels(ColIndex, RowIndex).IsInEdgeBufferZone = True
                    End If

                    'store for use later
                    AnalyzedStormLabels(ColIndex, RowIndex).Lat = TopLatitude - (RowIndex - 1) * LatitudeIncrement
                    AnalyzedStormLabels(ColIndex, RowIndex).Lon = LeftLongitude + (ColIndex - 1) * LongitudeIncrement
                    ' Pixel offsets of the same top-left corner. The white-space test samples the
                    ' bitmap at this point.
                    AnalyzedStormLabels(ColIndex, RowIndex).YPixelPosition = CShort((RowIndex - 1) * CellHeight)
                    AnalyzedStormLabels(ColIndex, RowIndex).XPixelPosition = CShort((ColIndex - 1) * CellWidth)
                Next RowIndex
            Next ColIndex

            'now loop through past and forecast labels and mark squares that are in the buffer zone - radius of large square
            Dim HalfSquareLength As Single
            'look at past and forecast advisories,mark squares withing half buffer zone of cover circle
            HalfSquareLength = 0.5
            Dim BufferZone As System.Drawing.RectangleF
            BufferZone = New System.Drawing.RectangleF(1, 1, 0.1, 0.1)
            Dim MovingRadius As System.Drawing.Region
            MovingRadius = New System.Drawing.Region(BufferZone)
            Dim LocalPastAdvisoryIndex As Short

            LocalPastAdvisoryIndex = 1

            ' Walks the track one segment at a time, from each past advisory to the next. With
            ' only one advisory in the record, this loop does not run.
            For OldIndex = 1 To CurrentStormThisRecord - 1
                PreviousLatitude = Advisory1(OldIndex).InitLat
                ' Stored longitudes are negated to match the map's X axis; every use of InitLon
                ' and FcstLon below applies the same sign flip.
                PreviousLongitude = -Advisory1(OldIndex).InitLon
                NextLatitude = Advisory1(OldIndex + 1).InitLat
                NextLongitude = -Advisory1(OldIndex + 1).InitLon
                'check between past advisory points
                'dont include last segment
                LatitudeStep = (NextLatitude - PreviousLatitude) / 3
                ' Each segment is sampled at its start and at one third and two thirds of the way
                ' along (NewIndex 0 to 2). Its end point is the start of the next segment, and the
                ' final point, the current advisory, is covered as index 0 of the forecast loop.
                LongitudeStep = (NextLongitude - PreviousLongitude) / 3
                For NewIndex = 0 To 2
                    CurrentLatitude = PreviousLatitude + NewIndex * LatitudeStep
                    CurrentLongitude = PreviousLongitude + NewIndex * LongitudeStep
                    ' The bounds tests are strict, so a point lying exactly on the view edge does
                    ' not mark any cells.
                    If CurrentLatitude < TopLatitude And CurrentLatitude > BottomLatitude Then
                        If CurrentLongitude > LeftLongitude And CurrentLongitude < RightLongitude Then
                            ' Int gives the 0-based cell offset, so +1 centres the 7x7 block on
                            ' the cell that holds the point. For example, a point 2.1 degrees
                            ' below the top with a 0.75-degree increment gives Int(2.8) + 1 =
                            ' row 3, the row the point lies in.
                            TrackRowIndex = CShort(Int((TopLatitude - CurrentLatitude) / LatitudeIncrement) + 1)
                            TrackColIndex = CShort(Int((CurrentLongitude - LeftLongitude) / LongitudeIncrement) + 1)
                            ' Marks the block from 3 cells before to 3 cells after the point's
                            ' cell in both directions. The two inner tests clip the block at the
                            ' grid bounds, so points near an edge mark a partial block.
                            For CheckColIndex = TrackColIndex - BufferSize To TrackColIndex + BufferSize
                                For CheckRowIndex = TrackRowIndex - BufferSize To TrackRowIndex + BufferSize
                                    If CheckRowIndex > 0 And CheckRowIndex <= NumberOfRows Then
                                        If CheckColIndex > 0 And CheckColIndex <= NumberOfCols Then
                                            AnalyzedStormLabels(CheckColIndex, CheckRowIndex).IsInTrackBufferZone = True
                                        End If
                                    End If
                                Next CheckRowIndex
                            Next CheckColIndex
                        End If
                    End If
                Next NewIndex
            Next OldIndex

            'now do forecast adivsories, if exist
            For OldIndex = 0 To 120
                ' Index 0 is the current advisory position and indices 1 to 120 are read from the
                ' forecast arrays. All 121 entries are checked here whatever Has5DayFcst says, and
                ' entries outside the view are skipped.
                If OldIndex = 0 Then
                    CurrentLatitude = Advisory1(CurrentStormThisRecord).InitLat
                    CurrentLongitude = -Advisory1(CurrentStormThisRecord).InitLon
                Else
                    CurrentLatitude = FcstLat(OldIndex)
                    CurrentLongitude = -FcstLon(OldIndex)
                End If
                If CurrentLatitude < TopLatitude And CurrentLatitude > BottomLatitude Then
                    If CurrentLongitude > LeftLongitude And CurrentLongitude < RightLongitude Then
                        TrackRowIndex = CShort(Int((TopLatitude - CurrentLatitude) / LatitudeIncrement) + 1)
                        TrackColIndex = CShort(Int((CurrentLongitude - LeftLongitude) / LongitudeIncrement) + 1)
                        For CheckColIndex = TrackColIndex - BufferSize To TrackColIndex + BufferSize
                            For CheckRowIndex = TrackRowIndex - BufferSize To TrackRowIndex + BufferSize
                                If CheckRowIndex > 0 And CheckRowIndex <= NumberOfRows Then
                                    If CheckColIndex > 0 And CheckColIndex <= NumberOfCols Then
                                        AnalyzedStormLabels(CheckColIndex, CheckRowIndex).IsInTrackBufferZone = True
                                    End If
                                End If
                            Next CheckRowIndex
                        Next CheckColIndex
                    End If
                End If
            Next OldIndex

            'now mark squares that are in white space
            Dim DisplayGraphic As System.Drawing.Graphics
            Dim DisplayImage As System.Drawing.Bitmap
            Dim XPixel As Short
            Dim YPixel As Short
            ' The bitmap is taken at the control's full size, so every cell's top-left pixel lies
            ' inside it.
            DisplayImage = My.Forms.Ellaza.StormMap.GetBitmap(My.Forms.Ellaza.StormMap.Width, My.Forms.Ellaza.StormMap.Height)

            For ColIndex = 1 To NumberOfCols
                ' Stops one row short because each white hit also marks the row below; this keeps
                ' RowIndex + 1 within the grid.
                For RowIndex = 1 To NumberOfRows - 1
                    XPixel = AnalyzedStormLabels(ColIndex, RowIndex).XPixelPosition
                    YPixel = AnalyzedStormLabels(ColIndex, RowIndex).YPixelPosition
                    Dim PixelColor As System.Drawing.Color
                    ' Only one pixel, the cell's top-left corner, is sampled per cell.
                    PixelColor = DisplayImage.GetPixel(XPixel, YPixel)
                    'White
                    If PixelColor = System.Drawing.Color.FromArgb(255, 255, 255, 255) Then
                        AnalyzedStormLabels(ColIndex, RowIndex).IsOccupiedByWhiteSpace = True
                        ' A white sample blocks its own cell and the one directly below, so a
                        ' single white pixel closes two rows of that column to labels.
                        AnalyzedStormLabels(ColIndex, RowIndex + 1).IsOccupiedByWhiteSpace = True
                    End If
                Next RowIndex
            Next ColIndex
            ' This graphics object is used only to measure text width and is disposed right after.
            DisplayGraphic = Graphics.FromImage(DisplayImage)

            'measure the width of a label
            TempTextString = ""
            If AdvisoryLabelsWanted.FontBold Then
                PastCharFont = New System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Bold)
            Else
                PastCharFont = New System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Regular)
            End If
            ' The width is measured from the text that GetInitAdvyStats gives for advisory 1, and
            ' that one width is used for every past and forecast label below.
            GetInitAdvyStats(1, TempTextString)
            Dim TextSize As System.Drawing.SizeF
            TextSize = DisplayGraphic.MeasureString(TempTextString, PastCharFont)
            DisplayGraphic.Dispose()
            DisplayImage.Dispose()
            MovingRadius.Dispose()
            ' For example, a label measuring 90 pixels spans CShort(90 / 18) = 5 columns, while
            ' 100 pixels gives 5.56, which rounds to 6. LabelLonWidth is the same width in
            ' degrees, used to shift the middle and right placements.
            LabelPixelWidth = CShort(TextSize.Width)
            LabelLonWidth = LabelPixelWidth / ModifiedLongitudeIncrement
            LabelCellWidth = CShort(LabelPixelWidth / CellWidth)

            'now determine if each centertocorner can accept a label
            For ColIndex = 1 To NumberOfCols
                ' Each cell is tested as the anchor of three placements in its own row only. LEFT
                ' spans the anchor and the LabelCellWidth columns to its right, MIDDLE spans
                ' LabelCellWidth \ 2 columns on each side, and RIGHT spans LabelCellWidth columns
                ' to its left. For example, with a width of 5 at column 10, the spans are 10 to
                ' 15, 8 to 12 and 5 to 10.
                For RowIndex = 1 To NumberOfRows
                    'check if stormlabel cell can be assigned the CenterTOLeftCorner position
                    AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptLEFT = True
                    AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptLEFT = True
                    AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptLEFT = True

                    StartColIndex = ColIndex
                    'puts the center of the label first
                    EndColIndex = ColIndex + LabelCellWidth
                    ' A span reaching the last column is rejected without scanning; the last
                    ' column is also an edge cell.
                    If EndColIndex > NumberOfCols - 1 Then
                        AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptLEFT = False
                    Else
                        'for each cell loop through all around cells to make sure none are taken
                        'if one is taken, set param to false
                        For CheckColIndex = StartColIndex To EndColIndex
                            ' The first edge, track or white cell found in the span rejects the
                            ' anchor, and the GoTo leaves the scan at once. An anchor stays True
                            ' only if every cell in its span passed all three tests.
                            If AnalyzedStormLabels(CheckColIndex, RowIndex).IsInEdgeBufferZone = True Then
                                AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptLEFT = False
                                GoTo NextStormLabelTypeStartHere
                            End If

                            If AnalyzedStormLabels(CheckColIndex, RowIndex).IsInTrackBufferZone = True Then
                                AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptLEFT = False
                                GoTo NextStormLabelTypeStartHere
                            End If

                            If AnalyzedStormLabels(CheckColIndex, RowIndex).IsOccupiedByWhiteSpace = True Then
                                AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptLEFT = False
                                GoTo NextStormLabelTypeStartHere
                            End If

                        Next CheckColIndex
                    End If
NextStormLabelTypeStartHere:

                    'next check CenterTOMiddleCorner
                    AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptMIDDLE = True
                    AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptMIDDLE = True
                    AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptMIDDLE = True

                    ' Integer division makes the centred span 2 * (LabelCellWidth \ 2) + 1 columns
                    ' wide. Widths 4 and 5 both give 5 columns.
                    StartColIndex = CShort(ColIndex - LabelCellWidth \ 2)
                    EndColIndex = CShort(ColIndex + LabelCellWidth \ 2)
                    ' A span that would start before column 1 is rejected before any cell is read,
                    ' which also keeps the index in range.
                    If StartColIndex < 1 Then
                        AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptMIDDLE = False
                    ElseIf EndColIndex > NumberOfCols - 1 Then
                        AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptMIDDLE = False
                    Else
                        'for each cell loop through all around cells to make sure none are taken
                        'if one is taken, set param to false
                        For CheckColIndex = StartColIndex To EndColIndex
                            If AnalyzedStormLabels(CheckColIndex, RowIndex).IsInEdgeBufferZone = True Then
                                AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptMIDDLE = False
                                GoTo NextStormLabelTypeStartHere1
                            End If

                            If AnalyzedStormLabels(CheckColIndex, RowIndex).IsInTrackBufferZone = True Then
                                AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptMIDDLE = False
                                GoTo NextStormLabelTypeStartHere1
                            End If

                            If AnalyzedStormLabels(CheckColIndex, RowIndex).IsOccupiedByWhiteSpace = True Then
                                AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptMIDDLE = False
                                GoTo NextStormLabelTypeStartHere1
                            End If

                        Next CheckColIndex
                    End If
NextStormLabelTypeStartHere1:


                    'center to right

                    AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptRIGHT = True
                    AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptRIGHT = True
                    AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptRIGHT = True

                    ' The anchor is the span's right end, so the label text lies entirely to the
                    ' left of the anchor cell.
                    StartColIndex = ColIndex - LabelCellWidth
                    EndColIndex = ColIndex
                    If StartColIndex < 1 Then
                        AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptRIGHT = False
                    ElseIf EndColIndex > NumberOfCols - 1 Then
                        AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptRIGHT = False
                    Else
                        'for each cell loop through all around cells to make sure none are taken
                        'if one is taken, set param to false
                        For CheckColIndex = StartColIndex To EndColIndex
                            If AnalyzedStormLabels(CheckColIndex, RowIndex).IsInEdgeBufferZone = True Then
                                AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptRIGHT = False
                                GoTo NextStormLabelTypeStartHere2
                            End If

                            If AnalyzedStormLabels(CheckColIndex, RowIndex).IsInTrackBufferZone = True Then
                                AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptRIGHT = False
                                GoTo NextStormLabelTypeStartHere2
                            End If

                            If AnalyzedStormLabels(CheckColIndex, RowIndex).IsOccupiedByWhiteSpace = True Then
                                AnalyzedStormLabels(ColIndex, RowIndex).CanAcceptRIGHT = False
                                GoTo NextStormLabelTypeStartHere2
                            End If

                        Next CheckColIndex
                    End If
NextStormLabelTypeStartHere2:

                Next RowIndex
            Next ColIndex

            'now check each pastlabel against the linked list indes ie plot last 121 hours
            'to fill every other label do mod 0,2,4,6


            If AdvisoryLabelsWanted.LabelPastAdvisories = False Then GoTo DoForecastLabels


            ' With all advisory labels off, the code goes to AdvisoryLabelsNotOn, which still
            ' copies the past count (0 after the reset). When only past labels are off, even that
            ' copy is skipped.
            If AdvisoryLabelsWanted.AdvisoryLabelsOn = False Then GoTo AdvisoryLabelsNotOn

            ' A briefing display skips the whole past pass, but still reaches the count copy at
            ' AdvisoryLabelsNotOn.
            If AdvisoryLabelsWanted.LabelPastAdvisories = True AndAlso AnalyzedStorm_WantedItems.BriefingDisplay = False Then
                If PastCharFont IsNot Nothing Then PastCharFont.Dispose()
                If AdvisoryLabelsWanted.FontBold Then
                    PastCharFont = New Drawing.Font("Arial", 8, Drawing.FontStyle.Bold)
                Else
                    PastCharFont = New Drawing.Font("Arial", 8, Drawing.FontStyle.Regular)
                End If
                ' Considers advisories 1 to CurrentStormThisRecord in track order. Because the row
                ' flags are shared, earlier advisories get first choice of rows.
                For NewIndex = 1 To CurrentStormThisRecord
                    ' Only advisories with AdvyType of 2 or less, plus the current one, are
                    ' counted. The thinning below works on this running count, not on NewIndex.
                    If Advisory1(NewIndex).AdvyType <= 2 Or NewIndex = CurrentStormThisRecord Then
                        NumberPastLabelsThisRecord = NumberPastLabelsThisRecord + 1
                        'set linked list explicitly to ensure that missing advisories near top/bottom do not cause repeats

                        If NewIndex = CurrentStormThisRecord Then
                            ' The current advisory is labelled here only when forecast labels are
                            ' off, because the forecast pass labels index 0, the current position,
                            ' itself.
                            If AdvisoryLabelsWanted.LabelForecastPoints = False Then PlotLabel = True Else PlotLabel = False
                        Else
                            PlotLabel = False
                            ' Thinning tiers: every qualifying advisory when the view is under 30
                            ' degrees wide with a 6-hour interval; every 2nd under 60 degrees with
                            ' interval 12 or less; every 4th under 120 degrees with 24 or less;
                            ' every 8th under 240 degrees with 48 or less. For example, with
                            ' interval 12 and a 50-degree view, counts 2, 4 and 6 are labelled and
                            ' count 3 is skipped.
                            If LongitudeWidth < 30 Then
                                If PlotInterval = 6 Then
                                    PlotLabel = True
                                    GoTo EndofLONGdegree
                                End If
                            End If
                            If NumberPastLabelsThisRecord / 2 = Int(NumberPastLabelsThisRecord / 2) Then
                                If PlotInterval <= 12 Then
                                    If LongitudeWidth < 60 Then
                                        PlotLabel = True
                                        GoTo EndofLONGdegree
                                    End If
                                End If
                            End If
                            If NumberPastLabelsThisRecord / 4 = Int(NumberPastLabelsThisRecord / 4) Then
                                If PlotInterval <= 24 Then
                                    If LongitudeWidth < 120 Then
                                        PlotLabel = True
                                        GoTo EndofLONGdegree
                                    End If
                                End If
                            End If
                            If NumberPastLabelsThisRecord / 8 = Int(NumberPastLabelsThisRecord / 8) Then
                                If PlotInterval <= 48 Then
                                    If LongitudeWidth < 240 Then
                                        PlotLabel = True
                                    End If
                                End If
                            Else
                                ' A count that is not a multiple of 8 is skipped here. A multiple
                                ' of 8 that fails the tests falls through with PlotLabel
                                ' False.
                                GoTo DontLabel
                            End If
                        End If
EndofLONGdegree:
                        ' Besides this assignment, only the forecast tiers below write WidthLimit.
                        WidthLimit = 240
                        If Not PlotLabel Then GoTo DontLabel
                        ' These bounds tests are not strict, unlike the track-buffer marking, so a
                        ' point exactly on the view edge can still get a label.
                        If Advisory1(NewIndex).InitLat > TopLatitude Or Advisory1(NewIndex).InitLat < BottomLatitude Then GoTo DontLabel
                        If (-Advisory1(NewIndex).InitLon) > RightLongitude Or (-Advisory1(NewIndex).InitLon) < LeftLongitude Then GoTo DontLabel

                        ' Fetches this advisory's label text into TempTextString; the placement
                        ' below does not depend on it.
                        GetInitAdvyStats(NewIndex, TempTextString)

                        ' 10000 marks "no candidate yet" for each placement. A distance of that
                        ' size cannot occur within one map view.
                        BestLeftLabelDistance = 10000
                        BestMiddleLabelDistance = 10000
                        BestRightLabelDistance = 10000
                        ' Scans columns from left to right and rows from bottom to top. A
                        ' candidate replaces the best only when strictly closer, so on a tie the
                        ' one found first wins.
                        For CheckColIndex = 1 To NumberOfCols
                            For CheckRowIndex = NumberOfRows To 1 Step -1
                                If AnalyzedStormLabels(CheckColIndex, CheckRowIndex).CanAcceptLEFT And ValidPastLabelPlacement(CheckRowIndex) = False Then
                                    ' Distance is the plain Euclidean distance in degrees between
                                    ' the advisory and the cell's top-left corner. Latitude and
                                    ' longitude are not scaled against each other, and every
                                    ' placement measures from the same anchor corner.
                                    LatitudeOffset = System.Math.Abs(Advisory1(NewIndex).InitLat - AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lat)
                                    LongitudeOffset = System.Math.Abs(-Advisory1(NewIndex).InitLon - AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lon)
                                    TempDouble = System.Math.Pow(LatitudeOffset, 2) + System.Math.Pow(LongitudeOffset, 2)
                                    TempReal = CSng(System.Math.Sqrt(TempDouble))
                                    'Get the closest label position to the storm that is
                                    'a non-zero distance away from the storm
                                    If TempReal < BestLeftLabelDistance And TempReal > ThreshholdDistance Then
                                        BestLeftLabelDistance = TempReal
                                        BestLeftColIndex = CheckColIndex
                                        BestLeftRowIndex = CheckRowIndex
                                        BestLeftLabelLat = AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lat
                                        BestLeftLabelLon = AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lon
                                        BestLeftLabelTrackLat = BestLeftLabelLat
                                        BestLeftLabelTrackLon = BestLeftLabelLon
                                    End If
                                End If
                                If AnalyzedStormLabels(CheckColIndex, CheckRowIndex).CanAcceptMIDDLE And ValidPastLabelPlacement(CheckRowIndex) = False Then
                                    LatitudeOffset = System.Math.Abs(Advisory1(NewIndex).InitLat - AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lat)
                                    LongitudeOffset = System.Math.Abs(-Advisory1(NewIndex).InitLon - AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lon)
                                    TempDouble = System.Math.Pow(LatitudeOffset, 2) + System.Math.Pow(LongitudeOffset, 2)
                                    TempReal = CSng(System.Math.Sqrt(TempDouble))
                                    'Get the closest label position to the storm that is
                                    'a non-zero distance away from the storm
                                    If TempReal < BestMiddleLabelDistance And TempReal > ThreshholdDistance Then
                                        BestMiddleLabelDistance = TempReal
                                        BestMiddleColIndex = CheckColIndex
                                        BestMiddleRowIndex = CheckRowIndex
                                        BestMiddleLabelLat = AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lat
                                        ' A middle label's stored longitude is its left edge, half
                                        ' a label width left of the anchor. The track point is set
                                        ' back to the anchor cell's own longitude.
                                        BestMiddleLabelLon = AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lon - LabelLonWidth / 2
                                        BestMiddleLabelTrackLat = BestMiddleLabelLat
                                        BestMiddleLabelTrackLon = BestMiddleLabelLon + LabelLonWidth / 2
                                    End If
                                End If
                                If AnalyzedStormLabels(CheckColIndex, CheckRowIndex).CanAcceptRIGHT And ValidPastLabelPlacement(CheckRowIndex) = False Then
                                    LatitudeOffset = System.Math.Abs(Advisory1(NewIndex).InitLat - AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lat)
                                    LongitudeOffset = System.Math.Abs(-Advisory1(NewIndex).InitLon - AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lon)
                                    TempDouble = System.Math.Pow(LatitudeOffset, 2) + System.Math.Pow(LongitudeOffset, 2)
                                    TempReal = CSng(System.Math.Sqrt(TempDouble))
                                    'Get the closest label position to the storm that is
                                    'a non-zero distance away from the storm
                                    If TempReal < BestRightLabelDistance And TempReal > ThreshholdDistance Then
                                        BestRightLabelDistance = TempReal
                                        BestRightColIndex = CheckColIndex
                                        BestRightRowIndex = CheckRowIndex
                                        BestRightLabelLat = AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lat
                                        ' A right-anchored label starts a full label width left of
                                        ' the anchor cell, and its track point stays at the
                                        ' anchor.
                                        BestRightLabelLon = AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lon - LabelLonWidth
                                        BestRightLabelTrackLat = BestRightLabelLat
                                        BestRightLabelTrackLon = BestRightLabelLon + LabelLonWidth
                                    End If
                                End If
                            Next CheckRowIndex
                        Next CheckColIndex
                        ' When no cell in any free row can take any placement, the advisory gets
                        ' no label and no PastLabelData slot is used.
                        If BestLeftLabelDistance = 10000 And BestMiddleLabelDistance = 10000 And BestRightLabelDistance = 10000 Then GoTo DontLabel
                        LabelLon = BestLeftLabelLon
                        LabelLat = BestLeftLabelLat
                        LabelTrackLon = BestLeftLabelTrackLon
                        LabelTrackLat = BestLeftLabelTrackLat
                        LabelRowIndex = BestLeftRowIndex
                        ' Taking 0.3 off the left distance before comparing favours LEFT. For
                        ' example, left 1.0 (0.7 after the cut), middle 0.8 and right 0.9 keeps
                        ' LEFT; left 1.2 (0.9), middle 0.8 and right 0.85 picks MIDDLE, because
                        ' right is not below middle.
                        BestLeftLabelDistance = CSng(BestLeftLabelDistance - 0.3)
                        ' Horizontal offset for this placement: one column for LEFT, minus one
                        ' column for RIGHT, and 0 for MIDDLE. The vertical test below can also
                        ' reset it to 0.
                        LabelLonOffset = LongitudeIncrement
                        If BestRightLabelDistance < BestLeftLabelDistance And BestRightLabelDistance < BestMiddleLabelDistance Then
                            LabelLon = BestRightLabelLon
                            LabelLat = BestRightLabelLat
                            LabelTrackLon = BestRightLabelTrackLon
                            LabelTrackLat = BestRightLabelTrackLat
                            LabelRowIndex = BestRightRowIndex
                            LabelLonOffset = -LongitudeIncrement
                        End If

                        ' Checked after RIGHT, so MIDDLE wins whenever it is strictly below both
                        ' the reduced left distance and the right distance.
                        If BestMiddleLabelDistance < BestLeftLabelDistance And BestMiddleLabelDistance < BestRightLabelDistance Then
                            LabelLon = BestMiddleLabelLon
                            LabelLat = BestMiddleLabelLat
                            LabelTrackLon = BestMiddleLabelTrackLon
                            LabelTrackLat = BestMiddleLabelTrackLat
                            LabelRowIndex = BestMiddleRowIndex
                            LabelLonOffset = 0
                        End If

                        ' Reserves the whole row, so no later past or forecast label is placed
                        ' anywhere in it.
                        ValidPastLabelPlacement(LabelRowIndex) = True


                        ' Slots are numbered in placement order within this call. A stored move
                        ' therefore applies to whichever label is placed at that position in the
                        ' sequence.
                        NumberOfPastLabels = NumberOfPastLabels + 1
                        ' A location stored as moved replaces the computed one. The track point is
                        ' shifted by the same amount so it keeps its place relative to the label.
                        ' The flag is then cleared, so the move is used once.
                        If PastLabelData(NumberOfPastLabels).LocationChanged = True Then
                            LonShift = PastLabelData(NumberOfPastLabels).MovedToLocation.Lon - LabelLon
                            LatShift = PastLabelData(NumberOfPastLabels).MovedToLocation.Lat - LabelLat
                            LabelLon = PastLabelData(NumberOfPastLabels).MovedToLocation.Lon
                            LabelLat = PastLabelData(NumberOfPastLabels).MovedToLocation.Lat
                            LabelTrackLat = LabelTrackLat + LatShift
                            LabelTrackLon = LabelTrackLon + LonShift
                            PastLabelData(NumberOfPastLabels).LocationChanged = False
                        End If
                        ' The final position, moved or not, is saved as the label's original
                        ' location.
                        PastLabelData(NumberOfPastLabels).OriginalLocation.Lon = LabelLon
                        PastLabelData(NumberOfPastLabels).OriginalLocation.Lat = LabelLat
                        ' The font is disposed before each replacement so that only one instance
                        ' is held. The last one is disposed in Finally.
                        If PastCharFont IsNot Nothing Then PastCharFont.Dispose()
                        If AdvisoryLabelsWanted.FontBold Then
                            PastCharFont = New Drawing.Font("Arial", 8, Drawing.FontStyle.Bold)
                        Else
                            PastCharFont = New Drawing.Font("Arial", 8, Drawing.FontStyle.Regular)
                        End If
                        PastHourDay = 0

                        CurrentColor = 0
                        ' When the advisory lies more than 0.6 of a row above or below the track
                        ' point, the vertical offset is a full row if the advisory is higher and 0
                        ' if it is lower. Otherwise it is half a row and the horizontal offset is
                        ' cleared. For example, with 0.75-degree rows the limit is 0.45: a gap of
                        ' 1.0 with the advisory lower gives 0, and a gap of 0.3 gives 0.375.
                        If System.Math.Abs(Advisory1(NewIndex).InitLat - LabelTrackLat) > LatitudeIncrement * 0.6 Then
                            'how far apart
                            If Advisory1(NewIndex).InitLat > LabelTrackLat Then
                                LabelLatOffset = LatitudeIncrement
                            Else
                                LabelLatOffset = 0
                            End If
                        Else
                            LabelLatOffset = LatitudeIncrement / 2
                            LabelLonOffset = 0
                        End If


                        ' One connecting line is counted for each past label placed.
                        NumberOfPastLabelLines = NumberOfPastLabelLines + 1

                    End If
DontLabel:
                Next NewIndex
            End If
AdvisoryLabelsNotOn:
            ' Copies the count of past labels placed into the second shared counter.
            NumberPastLabels = NumberOfPastLabels

' The Exit Sub in the next step still runs the Finally block, so the measuring font is disposed.
DoForecastLabels:

            'now check each fcstlabel against the linked list indes ie plot last 121 hours
            'to fill every other label do mod 0,2,4,6
            If AdvisoryLabelsWanted.LabelForecastPoints = False Then Exit Sub
            ' The text and index values set here are only working values for the forecast pass
            ' below.
            TempFcstIndex = 0
            TempPrevText = " "
            TempText = " "
            TempText1 = ""
            TempText2 = ""

            ' The hour is taken from the last two characters of the advisory date-time string; a
            ' non-numeric value gives 0. Value n selects characters 2n+1 and 2n+2 of the
            ' 48-character table. Beyond n = 23, Mid returns an empty string and Val gives 0.
            AdvisoryHour = CShort(Val(Right(Advisory1(CurrentStormThisRecord).AdvyDateTimeZString, 2)))
            FcstHourOffsets = "030405000102030405000102030405000102030405000102"
            FcstHourOffset = CShort(Val(Mid(FcstHourOffsets, AdvisoryHour * 2 + 1, 2)))
            ' Counts forecast points that pass the duplicate and view checks; it drives HourDay
            ' below.
            BestFcstLabelCount = 0

            ' With all labels off, the forecast counter copy is skipped and NumberFcstLabels stays
            ' 0 from the reset.
            If AdvisoryLabelsWanted.AdvisoryLabelsOn = False Then GoTo DontDoForecast

            If AdvisoryLabelsWanted.LabelForecastPoints = False Then GoTo DontDoForecast

            ' The first pass is diverted to index 0, the current position. After it is labelled or
            ' skipped, the code jumps back with the start index restored, so the step sequence is
            ' unchanged. For example, PlotInterval 12 and FcstHourOffset 2 give indices 0, 7, 19,
            ' 31 … 115.
            For NewIndex = CShort(PlotInterval - (3 + FcstHourOffset)) To 117 - FcstHourOffset Step PlotInterval
                If NewIndex = PlotInterval - (3 + FcstHourOffset) Then
                    DoFiveDayPoint = True
                    NewIndex = 0
                    PlotLabel = True
                End If
traverseLoopandDoFive:
                ' A negative start index (PlotInterval less than 3 + FcstHourOffset) is skipped.
                ' Index 0 was still handled, because the check at the loop head runs first.
                If NewIndex < 0 Then GoTo NextMapPoint
                'the following checks is for 5-day advisories
                If NewIndex > 69 Then
                    ' Indices above 69 are used only when a five-day forecast is present.
                    If Has5DayFcst = False Then GoTo NextMapPoint
                End If
                ' A point with exactly the same position as the last accepted one is skipped.
                ' PrevFcstLat and PrevFcstLon start at 0, so the first point is compared with (0,
                ' 0).
                If FcstLon(NewIndex) = PrevFcstLon And FcstLat(NewIndex) = PrevFcstLat Then GoTo NextMapPoint

                If -FcstLon(NewIndex) > RightLongitude Or -FcstLon(NewIndex) < LeftLongitude Then GoTo NextMapPoint
                If FcstLat(NewIndex) > TopLatitude Or FcstLat(NewIndex) < BottomLatitude Then GoTo NextMapPoint
                ' The previous position is updated only for points inside the view, before
                ' thinning, so a thinned point still counts as the last one seen.
                PrevFcstLon = FcstLon(NewIndex)
                PrevFcstLat = FcstLat(NewIndex)


                ' This overrides the True set when index 0 was diverted, so the current position
                ' goes through the same thinning, with HourDay equal to PlotInterval.
                PlotLabel = False
                BestFcstLabelCount = BestFcstLabelCount + 1
                If BestFcstLabelCount = 1 Then FirstFcstLat = FcstLat(NewIndex)
                ' HourDay comes from the count of accepted points, not from NewIndex. For example,
                ' PlotInterval 12 at the third accepted point gives 36. Points skipped below have
                ' already been counted, so later hours keep advancing.
                HourDay = PlotInterval * BestFcstLabelCount
                If AnalyzedStorm_WantedItems.BriefingDisplayTypeLessSpecific = True Then
                    ' The less specific briefing display drops the 72, 96 and 120-hour points.
                    ' They are already counted, so the hours after them keep their values.
                    If HourDay = 72 OrElse HourDay = 96 OrElse HourDay = 120 Then GoTo NextMapPoint
                End If

                ' This uses the same thinning table as past labels, with the width limit of each
                ' tier.
                If HourDay / 6 = Int(HourDay / 6) Then
                    ' Unlike the past pass, a point that fails every tier falls through to
                    ' EndofDegree with PlotLabel False and is skipped there.
                    WidthLimit = 30
                    If PlotInterval <= 6 Then
                        If LongitudeWidth < WidthLimit Then
                            PlotLabel = True
                            GoTo EndofDegree
                        End If
                    End If
                End If
                If HourDay / 12 = Int(HourDay / 12) Then
                    WidthLimit = 60
                    If PlotInterval <= 12 Then
                        If LongitudeWidth < WidthLimit Then
                            PlotLabel = True
                            GoTo EndofDegree
                        End If
                    End If
                End If
                ' For example, with interval 12 and an 80-degree view, HourDay 12 fails the 6 and
                ' 12-hour tiers on width and is not a multiple of 24, so it is dropped. HourDay 24
                ' passes this tier because 80 < 120, so every other point is labelled.
                If HourDay / 24 = Int(HourDay / 24) Then
                    WidthLimit = 120
                    If PlotInterval <= 24 Then
                        If LongitudeWidth < WidthLimit Then
                            PlotLabel = True
                            GoTo EndofDegree
                        End If
                    End If
                End If
                If HourDay / 48 = Int(HourDay / 48) Then
                    WidthLimit = 240
                    If PlotInterval <= 48 Then
                        If LongitudeWidth < WidthLimit Then
                            PlotLabel = True
                        End If
                    End If
                End If
EndofDegree:
                WidthLimit = 240
                If Not PlotLabel Then GoTo NextMapPoint

                ' Fetches the text for this forecast index into TempText1 and keeps a copy in
                ' TempPrevText.
                GetAdvyStatsThisHour(NewIndex, TempText1)
                TempPrevText = TempText1
                BestLeftLabelDistance = 10000
                BestMiddleLabelDistance = 10000
                BestRightLabelDistance = 10000
                For CheckColIndex = 1 To NumberOfCols
                    For CheckRowIndex = NumberOfRows To 1 Step -1
                        ' This is the same nearest-cell search as in the past pass. It reads the
                        ' same row flags, so rows already taken by past labels are excluded.
                        If AnalyzedStormLabels(CheckColIndex, CheckRowIndex).CanAcceptLEFT And ValidPastLabelPlacement(CheckRowIndex) = False Then
                            LatitudeOffset = System.Math.Abs(FcstLat(NewIndex) - AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lat)
                            LongitudeOffset = System.Math.Abs(-FcstLon(NewIndex) - AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lon)
                            TempDouble = System.Math.Pow(LatitudeOffset, 2) + System.Math.Pow(LongitudeOffset, 2)
                            TempReal = CSng(System.Math.Sqrt(TempDouble))
                            'Get the closest label position to the storm that is
                            'a non-zero distance away from the storm
                            If TempReal < BestLeftLabelDistance And TempReal > ThreshholdDistance Then
                                BestLeftLabelDistance = TempReal
                                BestLeftColIndex = CheckColIndex
                                BestLeftRowIndex = CheckRowIndex
                                BestLeftLabelLat = AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lat
                                BestLeftLabelLon = AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lon
                                BestLeftLabelTrackLat = BestLeftLabelLat
                                BestLeftLabelTrackLon = BestLeftLabelLon
                            End If
                        End If
                        If AnalyzedStormLabels(CheckColIndex, CheckRowIndex).CanAcceptMIDDLE And ValidPastLabelPlacement(CheckRowIndex) = False Then
                            LatitudeOffset = System.Math.Abs(FcstLat(NewIndex) - AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lat)
                            LongitudeOffset = System.Math.Abs(-FcstLon(NewIndex) - AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lon)
                            TempDouble = System.Math.Pow(LatitudeOffset, 2) + System.Math.Pow(LongitudeOffset, 2)
                            TempReal = CSng(System.Math.Sqrt(TempDouble))
                            'Get the closest label position to the storm that is
                            'a non-zero distance away from the storm
                            If TempReal < BestMiddleLabelDistance And TempReal > ThreshholdDistance Then
                                BestMiddleLabelDistance = TempReal
                                BestMiddleColIndex = CheckColIndex
                                BestMiddleRowIndex = CheckRowIndex
                                BestMiddleLabelLat = AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lat
                                BestMiddleLabelLon = AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lon - LabelLonWidth / 2
                                BestMiddleLabelTrackLat = BestMiddleLabelLat
                                BestMiddleLabelTrackLon = BestMiddleLabelLon + LabelLonWidth / 2
                            End If
                        End If
                        If AnalyzedStormLabels(CheckColIndex, CheckRowIndex).CanAcceptRIGHT And ValidPastLabelPlacement(CheckRowIndex) = False Then
                            LatitudeOffset = System.Math.Abs(FcstLat(NewIndex) - AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lat)
                            LongitudeOffset = System.Math.Abs(-FcstLon(NewIndex) - AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lon)
                            TempDouble = System.Math.Pow(LatitudeOffset, 2) + System.Math.Pow(LongitudeOffset, 2)
                            TempReal = CSng(System.Math.Sqrt(TempDouble))
                            'Get the closest label position to the storm that is
                            'a non-zero distance away from the storm
                            If TempReal < BestRightLabelDistance And TempReal > ThreshholdDistance Then
                                BestRightLabelDistance = TempReal
                                BestRightColIndex = CheckColIndex
                                BestRightRowIndex = CheckRowIndex
                                BestRightLabelLat = AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lat
                                BestRightLabelLon = AnalyzedStormLabels(CheckColIndex, CheckRowIndex).Lon - LabelLonWidth
                                BestRightLabelTrackLat = BestRightLabelLat
                                BestRightLabelTrackLon = BestRightLabelLon + LabelLonWidth
                            End If
                        End If
                    Next CheckRowIndex
                Next CheckColIndex


                ' A point with no candidate is skipped without using an FcstLabelData slot.
                ' BestFcstLabelCount has already counted it, however.
                If BestLeftLabelDistance = 10000 And BestMiddleLabelDistance = 10000 And BestRightLabelDistance = 10000 Then GoTo NextMapPoint
                LabelLon = BestLeftLabelLon
                LabelLat = BestLeftLabelLat
                LabelTrackLon = BestLeftLabelTrackLon
                LabelTrackLat = BestLeftLabelTrackLat
                LabelRowIndex = BestLeftRowIndex
                ' The same 0.3 bias towards LEFT applies as in the past pass, with the same order:
                ' RIGHT is tested, then MIDDLE may override.
                BestLeftLabelDistance = CSng(BestLeftLabelDistance - 0.3)
                LabelLonOffset = LongitudeIncrement
                If BestRightLabelDistance < BestLeftLabelDistance And BestRightLabelDistance < BestMiddleLabelDistance Then
                    LabelLon = BestRightLabelLon
                    LabelLat = BestRightLabelLat
                    LabelTrackLon = BestRightLabelTrackLon
                    LabelTrackLat = BestRightLabelTrackLat
                    LabelRowIndex = BestRightRowIndex
                    LabelLonOffset = -LongitudeIncrement
                End If

                If BestMiddleLabelDistance < BestLeftLabelDistance And BestMiddleLabelDistance < BestRightLabelDistance Then
                    LabelLon = BestMiddleLabelLon
                    LabelLat = BestMiddleLabelLat
                    LabelTrackLon = BestMiddleLabelTrackLon
                    LabelTrackLat = BestMiddleLabelTrackLat
                    LabelRowIndex = BestMiddleRowIndex
                    LabelLonOffset = 0
                End If

                ' Reserves the row against every later forecast label.
                ValidPastLabelPlacement(LabelRowIndex) = True

                NumberFcstLabelsThisRecord = NumberFcstLabelsThisRecord + 1
                ' Forecast slots are numbered in placement order, so a stored move applies by
                ' sequence position, as for past labels.
                NumberOfFcstLabels = NumberOfFcstLabels + 1
                If FcstLabelData(NumberOfFcstLabels).LocationChanged = True Then
                    LonShift = FcstLabelData(NumberOfFcstLabels).MovedToLocation.Lon - LabelLon
                    LatShift = FcstLabelData(NumberOfFcstLabels).MovedToLocation.Lat - LabelLat
                    LabelLon = FcstLabelData(NumberOfFcstLabels).MovedToLocation.Lon
                    LabelLat = FcstLabelData(NumberOfFcstLabels).MovedToLocation.Lat
                    LabelTrackLat = LabelTrackLat + LatShift
                    LabelTrackLon = LabelTrackLon + LonShift
                    FcstLabelData(NumberOfFcstLabels).LocationChanged = False
                End If
                ' Stores the final position as the label's original location.
                FcstLabelData(NumberOfFcstLabels).OriginalLocation.Lon = LabelLon
                FcstLabelData(NumberOfFcstLabels).OriginalLocation.Lat = LabelLat

                If PastCharFont IsNot Nothing Then PastCharFont.Dispose()
                If AdvisoryLabelsWanted.FontBold = True Then
                    PastCharFont = New System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Bold)
                Else
                    PastCharFont = New System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Regular)
                End If

                If AdvisoryLabelsWanted.FcstLabelsMasked Then
                Else
                End If


                Dim dt As New DataTable()
                Dim col As DataColumn
                col = New DataColumn("Fcst")
                col.DataType = System.Type.GetType("System.String")
                dt.Columns.Add(col)

                Dim row As DataRow
                row = dt.NewRow()
                row.Item("Fcst") = TempPrevText

                dt.Rows.Add(row)


                ' Same vertical offset rule as for past labels, measured from the forecast point's
                ' latitude.
                If System.Math.Abs(FcstLat(NewIndex) - LabelTrackLat) > LatitudeIncrement * 0.6 Then
                    'how far apart
                    If FcstLat(NewIndex) > LabelTrackLat Then
                        LabelLatOffset = LatitudeIncrement
                    Else
                        LabelLatOffset = 0
                    End If
                Else
                    LabelLatOffset = LatitudeIncrement / 2
                    LabelLonOffset = 0
                End If


                ' One connecting line is counted for each forecast label placed.
                NumberOfFcstLabelLines = NumberOfFcstLabelLines + 1
NextMapPoint:
                ' After the diverted index 0 pass, NewIndex is set back to the loop start and
                ' control re-enters the body at traverseLoopandDoFive instead of going to Next.
                ' The start index is thus processed without being stepped past. The flag is
                ' cleared first, so this happens once.
                If DoFiveDayPoint = True Then
                    DoFiveDayPoint = False
                    NewIndex = CShort(PlotInterval - (3 + FcstHourOffset))
                    ' When the start index is itself 0, index 0 is seen twice. The second time,
                    ' the duplicate check skips it if the first pass accepted it, and the view
                    ' check rejects it again otherwise.
                    GoTo traverseLoopandDoFive
                End If
            Next NewIndex
            ' Copies the count of forecast labels placed into the second shared counter.
            NumberFcstLabels = NumberOfFcstLabels
' An exception anywhere in the layout is caught and ignored, so counters and label data keep
' whatever values they had reached.
DontDoForecast:
        Catch ex As Exception
        Finally
            ' Disposes the last font created on every exit path through this block, including the
            ' early Exit Sub.
            If PastCharFont IsNot Nothing Then PastCharFont.Dispose()
        End Try

    End Sub

End Module
