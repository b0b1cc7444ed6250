' Builds the analyzed-storm display on the storm map and keeps the shared display-state counters
' and flags in A_PublicSubs in step with it. LoadStormShape_Analyzed pauses the main timer and
' shows a wait cursor. It then calls the plotting routines chosen by the AnalyzedStorm_WantedItems
' flags, adds to the AnalyzedStorm_DisplayedItems counters, draws labels, wind rings and ellipses,
' and builds a one-row name/stats table before restoring the timer. RemoveAllStormShapes sets
' those counters back to zero and clears the flags, so a later load counts from scratch.
' PlaceScanTargetArea swaps the red scan box for a new one. TurnOnOffLatLonHacks derives pixels
' per degree from the map extent and samples a bitmap snapshot at whole-degree intersections.
Partial Module mod_MapDrawingRoutines

    ''' <summary>
    ''' ThisStorm indexes StormStats. When that storm is not selected, control jumps to
    ''' StormShapeDone, so the wind rings, the label table and the timer restore still run for it.
    ''' </summary>
    Sub LoadStormShape_Analyzed(ByVal ThisStorm As Short, ByVal ThisAdvy As Short)
        'Show this storm as the Current Storm
        Dim TurnBackOnNow As Boolean = False
        Dim NumberFcstHours As Short, FcstPointIndex As Short
        Dim FcstHour As Short
        Dim BackupColor As Color
        Dim ErrorEllipse As Boolean
        Dim ScreenLongLatRatio As Single
        Dim TextY As Single, TextX As Single
        Dim NumberLatHackLines As Short
        Dim i As Short, Thiscolor As Color
        Dim col As DataColumn
        Dim col2 As DataColumn
        Dim StormRecord As Integer, DrawRecord As Short
        Dim StormTable As DataTable
        Dim WriteFcstLine As Boolean, WriteCurrentStormLine As Boolean, CheckBold As Boolean
        Dim DrawSpace As Short
        Dim DrawString As String
        Dim OldScreenUnitsPerLatitude As Single
        Dim OldScreenUnitsPerLongitude As Single
        Dim ParallelTrackLine As Boolean
        Dim AlternateTrack_Str As String
        ' Degrees per pixel, using the LatitudeHeight and LongitudeWidth last set by
        ' TurnOnOffLatLonHacks; for example, 20 degrees over an 800-pixel-high map gives 0.025.
        ' This is the inverse of the ratio that routine computes.
        OldScreenUnitsPerLatitude = A_PublicSubs.LatitudeHeight / Ellaza.StormMap.Height
        OldScreenUnitsPerLongitude = A_PublicSubs.LongitudeWidth / Ellaza.StormMap.Width
        Dim PenSize As Single, SizeX As Single, SizeY As Single, ShapeWidth As Single, ShapeHeight As Single
        Dim ThisRow As DataRow
        Dim Value As String, sValue As String
        Dim RecordSpacing As Integer
        Dim Pen As Pen
        Dim DashBrush As SolidBrush
        Dim GEEllipseFudgeFactor As Single
        Dim LabelSize As Single
        Dim PenPoint As Pen
        Dim LabelFont As Font
        Dim FcstLabelBackBrush As SolidBrush
        Dim FcstLabelFudgeFactor As Single
        Dim ThisField As String
        Dim StartingFcstAdvyRecord As Integer, MaxFcstAdvyTime As Integer, MaxRecord As Integer, MaxDrawRecord As Integer
        Dim MaxFcstIndex As Short
        Dim StormField As String
        Dim StartingRecord As Integer
        Dim LastRecord As Integer
        'for forecast labels, shape lines (and for some strange reason, the shape itself)
        'have to be plotted each individual time, rather than overlaying the previous line
        'which with transparency results in a different color (darker color) line.  So if there is
        'a transparency to a shape, you have to go from the most previous forecast backwards one by one
        'compared to transparent lines for the current storm, works just fine of course - whatever.....
        'Draw Rectangle that will contain the names of the Analyzed Storm and the Records
        Dim SwitchCol As Short, SwitchColorAdvyNumber As Short, FcstLabel As String
        Dim Thispen As Pen
        'If this storm is not stopped, then Get the current record,
        'otherwise get the last record
        'you want to have for every record, the stats for that record in which the hour is most recently what
        'is in the lastOBS from the last storm
        Dim TextColor As Color
        'have to go from oldest to newest
        Dim Advy As Short
        Dim FcstColor As Color
        Dim BeginBrush As SolidBrush
        Dim BrushWidth As Single
        Dim PlayBackWasOn As Boolean
        Dim FcstPoint As Short
        Dim FcstPointColor As Color
        Dim FcstPointSize As Single
        Dim StartingFcstAdvy As Integer
        Dim Switchcolor As Short
        Dim AdvyColor As Color
        Dim StartPointColor As Color
        Dim BeginningPointBrush As SolidBrush
        Dim Lon As Single, Lat As Single
        Dim FcstBeginBrush As SolidBrush
        Dim FcstBeginBrushSize As Single
        Dim AdvyPen As Pen
        Dim FcstFont As Font
        Dim LastFcstHours As Integer
        Dim LastFcstAdvy As Integer, CurrentStormTotalRecords As Integer

        'ScreenWidth is 100 times % of page of last 120hr forecast point.
        PlayBackWasOn = Ellaza.MainTimer.Enabled = True
        Ellaza.MainTimer.Enabled = False
        Ellaza.WaitCursorOn()
        DrawRecord = 0
        DrawSpace = 0
        ' CInt rounds the quotient before it is stored in a Single. For example, ScreenWidth 40
        ' gives 2.5, which rounds to 2 under banker's rounding. A zero ScreenWidth makes the
        ' quotient infinite, and CInt then throws an overflow. The value is replaced at the
        ' overlay step before it is used there.
        FcstBeginBrushSize = CInt(100 / A_PublicSubs.ScreenWidth)
        'remove Analysis stuff so you can load the Analysis either instead of the seasonal tracks
        'or along with it on a separate date step
        StormRecord = ThisStorm
        'Now remove any old representation of this storm, regardless if you are showing it
        'as an analysis or regular track
        'get the advy number
        'Now load this storms shape if it is wanted
        'this call will be to call the ANALYSIS routine
        If A_PublicSubs.StormStats(StormRecord).StormSelected = False Then
            ' An unselected storm skips all plotting, yet it is still marked displayed and
            ' analyzed at StormShapeDone.
            GoTo StormShapeDone
        End If
        ' The extended average error is plotted only once StormStoppedThisHour passes 72. It is
        ' also plotted whenever the error ellipse is wanted, not only the extended swath.
        If A_PublicSubs.AnalyzedStorm_WantedItems.ErrorSwathEXT = True Or A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipse = True Then
            If A_PublicSubs.StormStoppedThisHour > 72 Then
                PlotAvgErrorExtended(A_PublicSubs.activeStorms.SelectedStorm)
            End If
        End If
        ' The error ellipse also brings in the ordinary average-error plot. Both calls use
        ' activeStorms.SelectedStorm rather than ThisStorm.
        If A_PublicSubs.AnalyzedStorm_WantedItems.ErrorSwath = True Or A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipse = True Then
            PlotAvgError(A_PublicSubs.activeStorms.SelectedStorm)
        End If
        If A_PublicSubs.AnalyzedStorm_WantedItems.WindSwath = True Then
            PlotForecastWindSwath()
        End If
        A_PublicSubs.StormStats(StormRecord).StormDisplayed = True
        If A_PublicSubs.AnalyzedStorm_WantedItems.BriefingDisplay = False Then
            ' Or does not short-circuit in Visual Basic, so MaxWind(FcstHour) is read even when
            ' FcstHour is above 72, and the index must be valid either way. In briefing mode the
            ' symbol is flagged without these checks.
            If A_PublicSubs.MaxWind(A_PublicSubs.FcstHour) < 34 Or A_PublicSubs.FcstHour > 72 Then
                A_PublicSubs.AnalyzedStorm_DisplayedItems.StormSymbol = True
            End If
        Else
            A_PublicSubs.AnalyzedStorm_DisplayedItems.StormSymbol = True
        End If

        If A_PublicSubs.CurrentStormTotalRecords > 1 And A_PublicSubs.AnalyzedStorm_WantedItems.BriefingDisplay = False Then
            ' One track line is counted for each record from 2 through the current record; for
            ' example, current record 5 adds 4. With the current record at 1 the loop does not
            ' run. The counter accumulates until RemoveAllStormShapes resets it.
            StartingRecord = 2            'always want to start with second record, so if you
            'moving BackWards in time, then skip letting track line grow
            LastRecord = A_PublicSubs.CurrentStormThisRecord
            'keep total track to see whether you are 36 hrs of a storm
            For RecordSpacing = StartingRecord To LastRecord
                A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_Lines = A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_Lines + 1
            Next
        End If
        If A_PublicSubs.AnalyzedStorm_WantedItems.FutureTrackAhead = True Then
            'have to outline progressive tracks with either thick light black border
            If A_PublicSubs.CurrentStormTotalRecords > 1 Then
                LastRecord = A_PublicSubs.CurrentStormTotalRecords
                ' Runs from the current record to the last one. Record 1 falls into the empty
                ' branch, and each other record creates and disposes a dashed blue pen within the
                ' same pass. The flag is set only when the storm has more than one record.
                For RecordSpacing = A_PublicSubs.CurrentStormThisRecord To LastRecord
                    If RecordSpacing = 1 Then
                    Else
                        Pen = New Pen(Color.Blue, 1)
                        Pen.DashStyle = Drawing2D.DashStyle.Dash
                        Pen.Dispose()
                    End If
                Next
                A_PublicSubs.AnalyzedStorm_DisplayedItems.FutureTrackAhead = True
            End If
        End If
        If A_PublicSubs.AnalyzedStorm_WantedItems.FutureTrackAhead = True Then
            If A_PublicSubs.CurrentStormTotalRecords > 1 Then
                LastRecord = A_PublicSubs.CurrentStormTotalRecords
                For RecordSpacing = A_PublicSubs.CurrentStormThisRecord + 1 To LastRecord
                    ' Thresholds are tested from highest down, so 70 kt matches the first case
                    ' (red), 55 kt yellow, 40 kt the current 34-kt color, and 30 kt transparent.
                    Select Case A_PublicSubs.Advisory1(RecordSpacing).InitMaxWind
                        Case Is >= 64
                            Thiscolor = Color.Red
                        Case Is >= 50
                            Thiscolor = Color.Yellow
                        Case Is >= 34
                            Thiscolor = A_PublicSubs.Current34KtColor
                        Case Else
                            Thiscolor = Color.Transparent
                    End Select
                    SizeX = 0.07
                Next
                A_PublicSubs.AnalyzedStorm_DisplayedItems.FutureTrackAhead = True
            End If
        End If
        FcstPointSize = 0.2
        If A_PublicSubs.AnalyzedStorm_WantedItems.BriefingDisplay = False Then
            'have to make sure that analysis swath for BACK advys are not re-intensified.
            For Advy = 1 To A_PublicSubs.CurrentStormThisRecord
                Select Case A_PublicSubs.Advisory1(Advy).InitMaxWind
                    Case Is >= 64
                        Thiscolor = Color.Red
                    Case Is >= 50
                        Thiscolor = Color.Yellow
                    Case Is >= 34
                        Thiscolor = A_PublicSubs.Current34KtColor
                    Case Else
                        Thiscolor = Color.Transparent
                End Select
                LabelSize = 0.07
                'Set Analyzed Storm track items to all points
                A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_Points = A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_Points + 1
            Next
            If A_PublicSubs.AnalyzedStorm_WantedItems.AdvisoryOverlays = True Then
                ' Walks backward from the advisory before the current one. Advisories with
                ' AdvyType above 2 are skipped without being counted. NumberFcstHours starts at
                ' zero and counts accepted advisories, so with 2 overlays wanted the loop exits
                ' when a third is accepted. With the current record at 1 the loop never runs.
                For Advy = A_PublicSubs.CurrentStormThisRecord - 1 To 1 Step -1
                    If Advy < 1 Then Exit For
                    If A_PublicSubs.Advisory1(Advy).AdvyType > 2 Then Continue For
                    NumberFcstHours = NumberFcstHours + 1
                    If NumberFcstHours > A_PublicSubs.AnalyzedStorm_WantedItems.NumberOfAnalyzedStorm_AdvyOverlays Then Exit For
                    For FcstPoint = 1 To 7
                        ' A slot is treated as empty only when both coordinates are zero; a point
                        ' with just one zero coordinate is kept.
                        If A_PublicSubs.Advisory1(Advy).FcstPoint(FcstPoint).Lon = 0 And A_PublicSubs.Advisory1(Advy).FcstPoint(FcstPoint).Lat = 0 Then
                            Continue For
                        End If
                        ' For example, FcstPoint 1 with InitFcstOffset 0 gives hour 4.
                        FcstHour = FcstPoint + 3 + A_PublicSubs.InitFcstOffset
                        'All 96 hour points have same color in analysis
                        FcstPointSize = 0.05
                        ' The overlay's rank picks its color: the first accepted advisory
                        ' (NumberFcstHours 1) is orange, and the sixth is dark goldenrod. A
                        ' seventh or later matches no case and keeps the previous color.
                        Select Case NumberFcstHours - 1
                            Case 0
                                FcstColor = Color.Orange
                            Case 1
                                FcstColor = Color.DarkBlue
                            Case 2
                                FcstColor = Color.DarkRed
                            Case 3
                                FcstColor = Color.DarkGreen
                            Case 4
                                FcstColor = Color.DarkKhaki
                            Case 5
                                FcstColor = Color.DarkGoldenrod
                        End Select
                        FcstBeginBrushSize = FcstPointSize
                        ' Counted once per non-empty forecast point of each accepted advisory.
                        A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_AdvyOverlays = A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_AdvyOverlays + 1
                        ' After the loop, Lon and Lat hold the last non-empty point, which anchors
                        ' the advisory label below. If all seven points are empty, they keep the
                        ' previous advisory's values, or zero on the first pass.
                        Lon = A_PublicSubs.Advisory1(Advy).FcstPoint(FcstPoint).Lon
                        Lat = A_PublicSubs.Advisory1(Advy).FcstPoint(FcstPoint).Lat
                    Next
                    'Now have to add advisory numbers about initial track advisory of each forecast
                    'start with advy 1 (base advy)
                    'forecast points have lats and lons
                    PenPoint = New Pen(Color.White)
                    LabelFont = New Font("Arial", 10, FontStyle.Bold)
                    ' The label goes at the negated longitude. Str puts a leading space before a
                    ' non-negative number, so 12 is written as " 12".
                    TextLabelHere(-Lon, Lat, Str(A_PublicSubs.Advisory1(Advy).AdvyNumber), -6, -2, 30, 0, Color.Black, False, PenPoint, LabelFont, "", 0)
                    ' The pen and font are created and disposed once per labelled advisory.
                    PenPoint.Dispose()
                    LabelFont.Dispose()
                    For FcstPoint = 1 To 7
                        If A_PublicSubs.Advisory1(Advy).FcstPoint(FcstPoint).Lon = 0 And A_PublicSubs.Advisory1(Advy).FcstPoint(FcstPoint).Lat = 0 Then
                            Continue For
                        End If
                        FcstPointColor = FcstColor
                    Next
                Next
            End If
        End If
        'End of Not Briefing
        For FcstPoint = 1 To 120
            ' Each of the 120 points gets an hour offset by 3 plus InitFcstOffset, and the rules
            ' below classify it by that hour. With offset 0, point 2 (hour 5) stays a small black
            ' line point. Point 3 (hour 6) becomes bold at 0.03. Point 9 (hour 12) becomes a
            ' forecast point at 0.1. Point 57 (hour 60) stays bold, because 60 is excluded from
            ' the 12-hour rule.
            FcstHour = FcstPoint + 3 + A_PublicSubs.InitFcstOffset
            FcstPointSize = 0.015
            WriteCurrentStormLine = True
            WriteFcstLine = False
            CheckBold = False
            ' The / operator returns a Double, so this is true only for exact multiples of 6; 13/6
            ' is 2.1667, which does not equal CInt's 2.
            If FcstHour / 6 = CInt(FcstHour / 6) Then
                FcstPointSize = 0.03
                CheckBold = True
                WriteCurrentStormLine = False
                WriteFcstLine = False
            End If
            If (FcstHour / 12 = CInt(FcstHour / 12)) Then
                Select Case FcstHour
                    Case 60, 84, 108
                    Case Else
                        FcstPointSize = 0.1
                        WriteFcstLine = True
                        WriteCurrentStormLine = False
                        CheckBold = False
                End Select
            End If
            ' Points before InitFcstOffset are forced to bold, overriding the hour rules. With an
            ' offset of 0 or 1 no point qualifies.
            If FcstPoint > 0 And FcstPoint < A_PublicSubs.InitFcstOffset Then
                FcstPointSize = 0.03
                CheckBold = True
                WriteCurrentStormLine = False
                WriteFcstLine = False
            End If
            ' In the less specific briefing mode, only the 12-hour forecast points reach the
            ' counter.
            If A_PublicSubs.AnalyzedStorm_WantedItems.BriefingDisplay = True Then
                If A_PublicSubs.AnalyzedStorm_WantedItems.BriefingDisplayTypeLessSpecific = True Then
                    If WriteFcstLine = False Then
                        GoTo NextFcstPoint
                    End If
                End If
            End If
            ' Past point 69, every point is light gray and plain line points are skipped. Up to
            ' 69, bold and forecast points are white and line points black. Every point falls into
            ' one of these cases, because WriteCurrentStormLine is cleared only where CheckBold or
            ' WriteFcstLine is set.
            If FcstPoint > 69 Then
                Thiscolor = Color.LightGray
                If WriteCurrentStormLine = True Then
                    GoTo NextFcstPoint
                End If
            Else
                If CheckBold = True Or WriteFcstLine = True Then
                    Thiscolor = Color.White
                End If
                If WriteCurrentStormLine = True Then
                    Thiscolor = Color.Black
                End If
            End If
            PenSize = FcstPointSize
            ' Counts only the points not skipped by the GoTo jumps.
            A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_FcstPoints = A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_FcstPoints + 1
NextFcstPoint:
        Next
        'Place Warnings 
        If A_PublicSubs.WarningsWantedOn = True Then
            PlotWarnings()
        End If
        'Load up current forecast hour shape too, if wanted
        ComputeFcstHours()
        DrawAnalyzedStormLabels()
        ' This wrapper calls DrawAnalyzedStormLabels again, so the label routine runs twice here.
        DrawAnalyzedStormFcstLabels()
' Reached both after plotting and from the unselected-storm jump. It marks active shapes loaded
' and archive shapes not loaded.
StormShapeDone:
        A_PublicSubs.StormStats(StormRecord).StormDisplayed = True
        A_PublicSubs.StormStats(StormRecord).AnalyzeDisplayIsON = True
        A_PublicSubs.ActiveStormShapesAreLoaded = True
        A_PublicSubs.ArchiveStormShapesAreLoaded = False
        If A_PublicSubs.AnalyzedStorm_WantedItems.WindRingEllipse = True Then
            ' Each wind routine is called twice, first with True and then with False, before its
            ' displayed flag is set.
            DrawWindRings(2, True)
            DrawWindRings(2, False)
            A_PublicSubs.AnalyzedStorm_DisplayedItems.WindRingEllipse = True
        End If
        If A_PublicSubs.AnalyzedStorm_WantedItems.WindDonutEllipse = True Then
            DrawWindEllipse(True)
            DrawWindEllipse(False)
            A_PublicSubs.AnalyzedStorm_DisplayedItems.WindDonutEllipse = True
        End If
        If TurnBackOnNow = True Then
        End If
        'Now write the Current Storm data into the label
        StormTable = New DataTable
        ' Two string columns, Name and Stats, holding the single summary row built below.
        col = New DataColumn("Name")
        col2 = New DataColumn("Stats")
        col.DataType = System.Type.GetType("System.String")
        col2.DataType = System.Type.GetType("System.String")
        StormTable.Columns.Add(col)
        StormTable.Columns.Add(col2)
        ThisRow = StormTable.NewRow()
        Dim CurrentStormInfo_Str As String = " "
        Dim StormSummary_Str As String = " "
        ' Both strings start as a single space; whatever GetAnalyzedStormLabeling leaves in them
        ' goes into the row.
        GetAnalyzedStormLabeling(StormRecord, A_PublicSubs.CurrentStormThisRecord, CurrentStormInfo_Str, StormSummary_Str)
        If AlternateTrackOn = True Then
            AlternateTrack_Str = ""
            Select Case AlternateTrack
                Case A_PublicSubs.AlternateTrackType.atDirectHit
                    AlternateTrack_Str = "DirectHit"
                Case A_PublicSubs.AlternateTrackType.atErrorLeft
                    AlternateTrack_Str = "ErrorLEFT"
                Case A_PublicSubs.AlternateTrackType.atErrorRight
                    AlternateTrack_Str = "ErrorRIGHT"
            End Select
            ' The Name gets the trimmed info plus a slash and the track tag, for example
            ' "Storm/ErrorLEFT", and Stats gets the tag on its first line. An AlternateTrack value
            ' matching no case leaves the tag empty, so Name ends in a slash.
            CurrentStormInfo_Str = Trim(CurrentStormInfo_Str) & "/" & AlternateTrack_Str
            StormSummary_Str = AlternateTrack_Str & vbCrLf & StormSummary_Str
        End If
        ThisRow("Name") = CurrentStormInfo_Str
        ThisRow("Stats") = StormSummary_Str
        StormTable.Rows.Add(ThisRow)
        ' The storm label counts as displayed only when the info legend is wanted and placed near
        ' the storm.
        If A_PublicSubs.LabelsWanted.StormInfoLegend = True And A_PublicSubs.StormInfoLabelLocation.ScreenLocation = A_PublicSubs.ScreenLocation.NearStorm Then
            A_PublicSubs.AnalyzedStorm_DisplayedItems.StormLabel = True
        End If
        If A_PublicSubs.ProbabilitiesOn = True Then
            PlotWindProbabilities()
        End If
        ' Puts the timer back the way it was found at entry.
        If PlayBackWasOn Then
            Ellaza.MainTimer.Enabled = True
        Else
            Ellaza.MainTimer.Enabled = False
        End If
        Ellaza.WaitCursorOff()
    End Sub

    ''' <summary>
    ''' Takes down any earlier scan box, then draws a new one centered on HistoricScanPlacement
    ''' unless all areas are being scanned or the placement has a zero coordinate. Failures in
    ''' either step are swallowed.
    ''' </summary>
    Sub PlaceScanTargetArea()
        Try
            ' The layer key is rebuilt from the fill color, border color and width 2, matching the
            ' DrawFilledBox call below.
            If ScanTargetRectangleShapeIsOn = True Then
                ScanTargetRectangleShapeIsOn = False
                ' The box is the only shape DrawFilledBox draws red-bordered and transparent.
                MapLinesOverlay().Layers.Remove("Area" & Color.Transparent.ToArgb() & "_" & Color.Red.ToArgb() & "_2")
                Ellaza.StormMap.Refresh()
            End If
        Catch ex As Exception

        End Try
        ' Scanning all areas counts as placed without drawing a box.
        If A_PublicSubs.HistoricScanAllAreas = True Then
            A_PublicSubs.HistoricScanAreaPlaced = True
            Exit Sub
        End If
        ' A zero latitude or longitude is treated as no placement, and nothing is drawn.
        If A_PublicSubs.HistoricScanPlacement.Lat = 0 Or A_PublicSubs.HistoricScanPlacement.Lon = 0 Then
            Exit Sub
        End If
        Try
            Dim AreaColor As System.Drawing.Color = Color.Transparent
            Dim backgroundBrush As SolidBrush = New SolidBrush(AreaColor)
            ' Half-extents: a width of 600 gives 600/60/2 = 5, so the box spans 10 units across,
            ' centered on the placement.
            Dim HistorySizeX As Single = HistoricScanAreaWidth / 60 / 2 ' hist scan is this many degss arc wide
            Dim HistorySizeY As Single = HistoricScanAreaHeight / 60 / 2 ' hist scan is this many degss arc high
            ' Corners are passed as upper-left (west, north) then lower-right (east, south), with
            ' a width-2 red border and a transparent fill.
            DrawFilledBox(HistoricScanPlacement.Lon - HistorySizeX, HistoricScanPlacement.Lat + HistorySizeY, HistoricScanPlacement.Lon + HistorySizeX, HistoricScanPlacement.Lat - HistorySizeY, 2, Color.Red, AreaColor)
            ScanTargetRectangleShapeIsOn = True
            A_PublicSubs.HistoricScanAreaPlaced = True
            Ellaza.StormMap.Refresh()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clears only shared state, not map layers. It zeroes every AnalyzedStorm_DisplayedItems
    ''' counter and flag that LoadStormShape_Analyzed sets, and clears the legend flags. It also
    ''' clears LabelsWanted.HistoricScanLegend, a wanted flag rather than a displayed one.
    ''' StormSelected and AnalyzeDisplayIsON are left as they are.
    ''' </summary>
    Sub RemoveAllStormShapes()
        Dim Storm As Short
        Dim i As Short, StormNumber As Integer, BrushColor As Color
        Dim BrushWidth As Single, BrushFillColor As Color

        A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_Points = 0
        A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_Lines = 0
        A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_FcstLines = 0
        A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_FcstPoints = 0
        A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_34KtSwaths = 0
        A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_50KtSwaths = 0
        A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_64KtSwaths = 0
        A_PublicSubs.AnalyzedStorm_DisplayedItems.ErrorSwath = False
        A_PublicSubs.AnalyzedStorm_DisplayedItems.WindSwath = False
        A_PublicSubs.AnalyzedStorm_DisplayedItems.ErrorSwathEXT = False
        A_PublicSubs.AnalyzedStorm_DisplayedItems.StormSymbol = False
        A_PublicSubs.AnalyzedStorm_DisplayedItems.StormLabel = False
        A_PublicSubs.AnalyzedStorm_DisplayedItems.ErrorSwath = False
        A_PublicSubs.AnalyzedStorm_DisplayedItems.ErrorEllipse = False
        A_PublicSubs.AnalyzedStorm_DisplayedItems.ErrorEllipsePlus34 = False
        A_PublicSubs.AnalyzedStorm_DisplayedItems.ErrorSwathPlus34 = False
        A_PublicSubs.AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_FcstLabels = 0
        A_PublicSubs.AnalyzedStorm_DisplayedItems.WindRingEllipse = False
        A_PublicSubs.AnalyzedStorm_DisplayedItems.WindDonutEllipse = False
        'No Labels are then displayed now
        ArchiveYearLabelOn = False
        A_PublicSubs.LabelsDisplayed.WarningsLegend = False
        A_PublicSubs.LabelsDisplayed.QPFLegend = False
        A_PublicSubs.LabelsDisplayed.ProbabilitiesLegend = False
        A_PublicSubs.LabelsDisplayed.StormInfoLegend = False
        A_PublicSubs.LabelsWanted.HistoricScanLegend = False
        A_PublicSubs.LabelsDisplayed.HistoricScanLegend = False

        A_PublicSubs.LabelsDisplayed.DecisionArcLegend = False
        A_PublicSubs.LabelsDisplayed.FloodOutlookLegend = False
        A_PublicSubs.LabelsDisplayed.RiversLegend = False

        A_PublicSubs.LabelsDisplayed.StormInfoBanner = False
        A_PublicSubs.HistoricPlotOn = False
        A_PublicSubs.AnalysisDisplayIsOn = False
        A_PublicSubs.ScanTargetRectangleShapeIsOn = False
        A_PublicSubs.OtherDisplayedItems.MEOWs = False
        'set all storms off - particularly if you went from analysis to initial analysis
        For StormNumber = 1 To NumberActiveStorms
            A_PublicSubs.StormStats(StormNumber).StormDisplayed = False
        Next

    End Sub

    ''' <summary>
    ''' Resets the hack and designator counters. When turning on, it counts whole-degree grid
    ''' intersections inside the view. It then rebuilds the designator tables, and it refreshes the
    ''' map on both paths.
    ''' </summary>
    Sub TurnOnOffLatLonHacks(ByVal HacksOn As Boolean)
        Dim bm_img As Bitmap
        Dim ThiSStorm As Short
        Dim Lonstart As Short
        Dim Latstart As Short
        Dim LatIncrement As Single
        Dim Lon As Double, Lat As Double
        Dim LonEnd As Double, LatEnd As Double
        Dim y As Integer, x As Integer, Px As Color
        Dim ThisHeight As Integer, ThisWidth As Integer
        Dim ScreenUnitsPerLatitude As Single, ScreenUnitsPerLongitude As Single
        Dim i As Short
        LatIncrement = 0.05
        ' Longitude bounds come from the lower corners and the latitude bounds from the left edge
        ' of the current extent.
        Lon = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X
        Lat = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
        LonEnd = Ellaza.StormMap.CurrentExtent.LowerRightPoint.X
        LatEnd = Ellaza.StormMap.CurrentExtent.UpperLeftPoint.Y
        'If Hacksontext checked then get coordinates of screen points for drawing lines
        bm_img = Ellaza.StormMap.GetBitmap(Ellaza.StormMap.Width, Ellaza.StormMap.Height)
        ThisHeight = Ellaza.StormMap.Height
        ' Writes the shared LatitudeHeight, which LoadStormShape_Analyzed divides by the map
        ' height.
        LatitudeHeight = Ellaza.StormMap.CurrentExtent.UpperLeftPoint.Y - Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
        ' Pixels per degree; for example, 800 pixels over 20 degrees gives 40.
        ScreenUnitsPerLatitude = ThisHeight / LatitudeHeight
        ThisWidth = Ellaza.StormMap.Width
        ' Abs keeps the width positive regardless of the sign of the corner X values.
        LongitudeWidth = Math.Abs(Ellaza.StormMap.CurrentExtent.UpperRightPoint.X - Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X)
        ScreenUnitsPerLongitude = ThisWidth / LongitudeWidth
        Try
            For i = 1 To NumberLonHackLines
            Next
            ' Both hack counters restart at zero before any recount.
            NumberLonHackLines = 0
            For i = 1 To NumberLatHackLines
            Next
            NumberLatHackLines = 0
            For i = 1 To NumberOfNHCDesignatorShapes
            Next
            ' Turning off skips the grid pass and goes straight to cleanup.
            If HacksOn = False Then
                GoTo EndTryHacks
            End If
        Catch ex As Exception
            If HacksOn = False Then
                GoTo EndTryHacks
            End If
        End Try
        ' Views 30 or more degrees wide skip the grid sampling.
        If Math.Abs(Lon - LonEnd) >= 30 Then
            GoTo EndTryHacks
        End If
        Try
            ' CShort rounds to whole degrees with banker's rounding; for example, -85.6 becomes
            ' -86.
            For Lonstart = CShort(Lon) To CShort(LonEnd)
                For Latstart = CShort(Lat) To CShort(LatEnd)
                    ' Pixel row measured down from the top edge; for example, top 30, latitude 25
                    ' and 40 pixels per degree give row 200. Assigning to an Integer rounds the
                    ' result.
                    y = (Ellaza.StormMap.CurrentExtent.UpperLeftPoint.Y - Latstart) * ScreenUnitsPerLatitude
                    x = (Lonstart - Ellaza.StormMap.CurrentExtent.UpperLeftPoint.X) * ScreenUnitsPerLongitude
                    ' Only strictly interior pixels are sampled; intersections on row or column 0
                    ' or beyond the size are skipped.
                    If y > 0 And y < ThisHeight Then
                        If x > 0 And x < ThisWidth Then
                            Px = bm_img.GetPixel(x, y)
                            ' An intersection whose pixel has exactly this opaque color is skipped
                            ' and not counted.
                            If Px = Color.FromArgb(255, 204, 255, 204) Then
                                Continue For
                            End If
                        Else
                            Continue For
                        End If
                    Else
                        Continue For
                    End If
                    ' Both counters advance together, once per intersection that passed every
                    ' check.
                    NumberLatHackLines = NumberLatHackLines + 1
                    NumberLonHackLines = NumberLonHackLines + 1
                Next Latstart
            Next Lonstart
        Catch ex As Exception
        End Try
DoLatHacks:
        'Now write NHC designators on the screen
EndTryHacks:
        ' Runs on every path, including turning off, so the snapshot is released.
        bm_img.Dispose()
        Try
            ' Incremented after the reset on both paths, so turning off leaves the latitude count
            ' at 1.
            NumberLatHackLines = NumberLatHackLines + 1
            Ellaza.StormMap.Refresh()
            ' Four one-column string tables follow, each holding one row: NHC, CPHC, JTWC, and NHC
            ' again.
            Dim NHCTable As DataTable = New DataTable
            Dim NHCcol As DataColumn = New DataColumn("NaEllaza")
            NHCcol.DataType = System.Type.GetType("System.String")
            NHCTable.Columns.Add(NHCcol)
            Dim ThisRow3 As DataRow = NHCTable.NewRow()
            ThisRow3("NaEllaza") = "NHC"
            NHCTable.Rows.Add(ThisRow3)

            Dim CPHCTable As DataTable = New DataTable
            Dim CPHCcol As DataColumn = New DataColumn("NaEllaza")
            CPHCcol.DataType = System.Type.GetType("System.String")
            CPHCTable.Columns.Add(CPHCcol)
            Dim ThisRowCPHC As DataRow = CPHCTable.NewRow()
            ThisRowCPHC("NaEllaza") = "CPHC"
            CPHCTable.Rows.Add(ThisRowCPHC)

            Dim JTWCTable As DataTable = New DataTable
            Dim JTWCcol As DataColumn = New DataColumn("NaEllaza")
            JTWCcol.DataType = System.Type.GetType("System.String")
            JTWCTable.Columns.Add(JTWCcol)
            Dim ThisRowJTWC As DataRow = JTWCTable.NewRow()
            ThisRowJTWC("NaEllaza") = "JTWC"
            JTWCTable.Rows.Add(ThisRowJTWC)

            Dim CorpusChristiTable As DataTable = New DataTable
            Dim CorpusChristicol As DataColumn = New DataColumn("NaEllaza")
            CorpusChristicol.DataType = System.Type.GetType("System.String")
            CorpusChristiTable.Columns.Add(CorpusChristicol)
            Dim ThisRow0 As DataRow = CorpusChristiTable.NewRow()
            ThisRow0("NaEllaza") = "NHC"
            CorpusChristiTable.Rows.Add(ThisRow0)

            NumberOfNHCDesignatorShapes = 0
            ' Leaves the designator count at 4 each time this block runs.
            For ThisMapRecord As Short = 1 To 4
                NumberOfNHCDesignatorShapes = NumberOfNHCDesignatorShapes + 1
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only forwards to DrawAnalyzedStormLabels.
    ''' </summary>
    Private Sub DrawAnalyzedStormFcstLabels()
        DrawAnalyzedStormLabels()
    End Sub

End Module
