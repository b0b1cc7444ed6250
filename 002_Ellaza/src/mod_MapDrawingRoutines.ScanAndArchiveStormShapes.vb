' Draws hurricane tracks, advisory points and labels onto the storm map for a historic scan, an
' analyzed archive storm, and a river layer. Each drawing routine first records whether the main
' timer is running and turns it off, then puts it back to that state once drawing is done. The
' routines also set and read module-wide state as they go: plot arrays, the displayed-item flags
' and counters, and the loaded-shape flags. Stored longitudes are positive, and they are negated
' when a shape is drawn so that they fall west of the prime meridian.
Imports System.Drawing.Drawing2D
Imports System.Math

Partial Module mod_MapDrawingRoutines

    ''' <summary>
    ''' Wraps a centre point and radius in an ellipse shape and passes it to DrawArea with a pen
    ''' width of 1. The text tag it sends has the form "CIRCLE lat lon radius".
    ''' </summary>
    Public Sub DrawCircleMapShape(ByVal Lat As Single, ByVal Lon As Single, ByVal radius As Single, _
                                     ByVal TransparentVal As Short, ByVal FillColor As System.Drawing.Color, ByVal PenColor As System.Drawing.Color)
        ' TransparentVal is the fill's opacity (0-255); west longitudes are negated for the map.
        DrawArea(New ThinkGeo.MapSuite.Core.EllipseShape(New ThinkGeo.MapSuite.Core.PointShape(-Abs(Lon), Lat), radius), "CIRCLE " & Lat & " " & Lon & " " & radius, 1, PenColor, System.Drawing.Color.FromArgb(TransparentVal, FillColor))
    End Sub
    ''' <summary>
    ''' Draws the track of every storm chosen by the historic scan, using HistoricPlotIndex to find
    ''' each storm's run of rows in HistoricPlotData. It can optionally add advisory dots and date
    ''' and name labels, then finishes by drawing the legend and refreshing the map.
    ''' </summary>
    Public Sub DrawHistoricScan(ByVal DrawAdvisoryPoints As Boolean)

        Dim j As Short, i As Short, i1 As Short, i2 As Short
        Dim Legend As Boolean
        Dim wind As Short, Year As Short
        Dim LabelString As String
        Dim Col As System.Drawing.Color

        ' The timer is switched off while drawing, and its prior state is kept so it can be
        ' restored on both exit paths.
        Dim DrawingTimerEnabledNow As Boolean = Ellaza.MainTimer.Enabled()
        Ellaza.MainTimer.Enabled = False
        Ellaza.WaitCursorOn()
        LabelString = ""
        Dim Lat As Single, Lon As Single
        Legend = False
        Dim LastMonthDate As String
        LastMonthDate = ""
        Dim PosVal As Single
        PosVal = CInt(100 / ScreenWidth)
        ' The previous scan's tracks go first.
        MapLinesOverlay().Layers.Clear()

        ' With no hits, the overlay has just been cleared, so the map stays empty and the method
        ' returns early.
        If HistoricScanSelectedHits = 0 Then
            Ellaza.MainTimer.Enabled = DrawingTimerEnabledNow
            Exit Sub
        End If

        'get to the appropriate lines

        For j = 1 To HistoricScanSelectedHits
            Legend = True
            ' Storm j owns rows BeginLine through BeginLine+Lines-1. For example, BeginLine=10 and
            ' Lines=5 give rows 10 to 14.
            i1 = HistoricPlotIndex(j).BeginLine
            i2 = HistoricPlotIndex(j).BeginLine + HistoricPlotIndex(j).Lines - 1
            ' Each pass draws the segment from row i to row i+1, which is why the loop stops one
            ' row short of i2.
            For i = i1 To i2 - 1

                'skip over blank lines
                If HistoricPlotData(i).Lon = 0 Then GoTo Line10
                'if current line has no lon and next line is blank, is end of wind radii
                If HistoricPlotData(i + 1).Lon = 0 Then GoTo Line10

                ' The segment takes its colour from the wind at its starting row. For example, 55
                ' kt gives yellow and 30 kt gives black.
                If HistoricPlotShowColors Then
                    wind = HistoricPlotData(i).WindSpeed
                    If wind < 34 Then
                        Col = System.Drawing.Color.Black
                    ElseIf wind >= 34 And wind <= 49 Then
                        Col = System.Drawing.Color.Blue
                    ElseIf wind >= 50 And wind <= 63 Then
                        Col = System.Drawing.Color.Yellow
                    ElseIf wind >= 64 Then
                        Col = System.Drawing.Color.Red
                    End If
                Else
                    Col = System.Drawing.Color.Black
                End If
                ' Longitudes are negated here rather than passed through Abs, unlike in
                ' DrawCircleMapShape.
                DrawLine(-HistoricPlotData(i).Lon, HistoricPlotData(i).Lat, -HistoricPlotData(i + 1).Lon, HistoricPlotData(i + 1).Lat, 1, Col)

line10:
            Next

            ' Each dot is coloured by the same wind bands as the track, except that winds under 34
            ' kt give white instead of black. The loop ends at i2-1, so the storm's last row gets
            ' no dot.
            If DrawAdvisoryPoints Then
                For i = i1 To i2 - 1
                    wind = HistoricPlotData(i).WindSpeed
                    If wind >= 64 Then
                        Col = System.Drawing.Color.Red
                    ElseIf wind >= 50 Then
                        Col = System.Drawing.Color.Yellow
                    ElseIf wind >= 34 Then
                        Col = System.Drawing.Color.Blue
                    Else
                        Col = System.Drawing.Color.White
                    End If
                    Dim newbrush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Col)

                    Dim RadiusSize As Single
                    RadiusSize = 0.05
                    ' Rows with a zero longitude are blank separators and are not drawn.
                    If HistoricPlotData(i).Lon <> 0 Then DrawCircleMapShape(HistoricPlotData(i).Lat, HistoricPlotData(i).Lon, RadiusSize, 255, Col, System.Drawing.Color.Black)

                Next i

            End If

            If HistoricalScanSetupSettings.DisplayNameTags Then
                'label the storm
                For i = i1 To i2 - 1
                    ' Only rows with TimeZ "00" or "03" get a date label, so each day is tagged at
                    ' most once or twice.
                    If (HistoricPlotData(i).TimeZ = "00" Or HistoricPlotData(i).TimeZ = "03") Then
                        LabelString = HistoricPlotData(i).MonthDate
                    Else
                        GoTo line9
                    End If
                    If HistoricPlotData(i).Lon <> 0 Then DrawLabel(-HistoricPlotData(i).Lon, HistoricPlotData(i).Lat, LabelString, "ScanNames")
line9:
                Next

                For i = i1 To i2 - 1
                    ' The name and year label goes on every 12th row counted from the storm's
                    ' first row. For example, with i1=100 the labels land on rows 100, 112 and
                    ' 124.
                    If ((i - i1) / 12) = Int((i - i1) / 12) Then
                        LabelString = HistoricPlotIndex(j).StormName & " " _
                            & Trim(Str(HistoricPlotIndex(j).StormYear))
                    Else
                        GoTo line9a

                    End If

                    If HistoricPlotData(i).Lon <> 0 Then DrawLabel(-HistoricPlotData(i).Lon, HistoricPlotData(i).Lat, LabelString, "ScanNames")
line9a:
                Next

            End If

Line8:  Next j
        ' This is reached only after every storm is drawn, and restores the timer to the state it
        ' had on entry.
        Ellaza.MainTimer.Enabled = DrawingTimerEnabledNow

        DoHistoricScanLegend()
        Ellaza.StormMap.Refresh()

    End Sub
    ''' <summary>
    ''' Picks the active or archive loader from PlotIsForActives, set for actives while they are
    ''' shown, then redraws the decay graphic, menus and map items on top.
    ''' </summary>
    Public Sub LoadAllStormShapes(ByVal record As Boolean)

        'reload all layers when adding/deleting actives in order to increase transparency and reset colors
        If activeStorms.Display Then PlotIsForActives = True
        ' PlotIsForActives is forced true while active storms are displayed; otherwise it keeps
        ' whatever value it already had.
        If PlotIsForActives Then
            LoadMultipleStormShapes()
        Else
            LoadMultipleArchiveStormShapes()
        End If

        ' The wind decay graphic is redrawn only when the MEOWs item is wanted.
        If OtherWantedItems.MEOWs Then DoWindDecayGraphic()

        ' Clearing the flag right after SetMenuValues means the menus are rebuilt once per
        ' request, not on every reload.
        If MenuResetNeeded Then
            SetMenuValues()
            MenuResetNeeded = False
        End If

        ' Location and speed are computed after the shapes are loaded and before the map-relative
        ' items are drawn.
        ComputeLocationSpeed()

        'now we can draw the polygons

        DrawMapRelativeItems()
        ' Place names are toggled last, after the other map items are drawn.
        TurnOnOffPlaceNames(OtherWantedItems.PlaceNames)

    End Sub
    ''' <summary>
    ''' Builds the analyzed view of an archive storm. It counts the observed points and lines, the
    ''' future track, earlier advisory forecasts and this advisory's forecast points in the
    ''' AnalyzedStorm_DisplayedItems counters and flags. It then adds warnings, labels, wind rings,
    ''' ellipses and probabilities as requested. ThisStorm selects the ArchiveStormStats entry,
    ''' while the average-error plots use archiveStorms.SelectedStorm().
    ''' </summary>
    Public Sub LoadArchiveStormShape_Analyzed(ByVal ThisStorm As Short, ByVal ThisAdvy As Short)

        Dim AdvyIndex As Short, OverlayCount As Short, FcstHr As Short, PlotInterval As Short
        Dim PointColor As System.Drawing.Color, LineColor As System.Drawing.Color
        Dim LastLat As Single, LastLon As Single
        Dim NameColumn As System.Data.DataColumn, StatsColumn As System.Data.DataColumn
        Dim LabelTable As System.Data.DataTable
        Dim LabelRow As System.Data.DataRow
        Dim IsMinorPoint As Boolean, Is6HourPoint As Boolean, Is12HourPoint As Boolean
        Dim StormIndex As Integer, i As Integer
        Dim NameLabel As String, StatsLabel As String, LabelText As String, TrackType As String
        Dim TimerWasOn As Boolean, AlreadyDisplayed As Boolean
        Dim RadiusSize As Single, PosVal As Single
        Dim ErrorBrush As System.Drawing.SolidBrush, SymbolBrush As System.Drawing.SolidBrush
        Dim PointBrush As System.Drawing.SolidBrush, FuturePointBrush As System.Drawing.SolidBrush
        Dim OverlayBrush As System.Drawing.SolidBrush, FcstBrush As System.Drawing.SolidBrush
        Dim PointRadius As Single, FuturePointRadius As Single, OverlayRadius As Single, FcstRadius As Single
        Dim FutureTrackPen As System.Drawing.Pen, LabelPen As System.Drawing.Pen
        Dim LabelFont As System.Drawing.Font

        ' The timer state is saved here so it can be restored at the end.
        If Ellaza.MainTimer.Enabled Then
            TimerWasOn = True
        Else
            TimerWasOn = False
        End If
        Ellaza.MainTimer.Enabled = False
        Ellaza.WaitCursorOn()

        PosVal = CInt(100 / ScreenWidth)
        StormIndex = ThisStorm

        ' The extended error plot is added only when StormStoppedThisHour exceeds 72. The standard
        ' error plot is always drawn.
        If StormStoppedThisHour > 72 Then PlotAvgErrorExtended(archiveStorms.SelectedStorm())
        PlotAvgError(archiveStorms.SelectedStorm())

        ' The main block runs only for a selected storm. If analyzed points are already counted,
        ' it is skipped as already displayed, but the flags set after the block are still updated.
        If ArchiveStormStats(StormIndex).StormSelected Then
            If AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_Points > 0 Then
                AlreadyDisplayed = True
            Else
                If AnalyzedStorm_WantedItems.WindSwath Then PlotForecastWindSwath()
                ArchiveStormStats(StormIndex).StormDisplayed = True

                If Not AnalyzedStorm_WantedItems.BriefingDisplay Then
                    ' Outside briefing mode, the storm symbol flag is set only when the
                    ' forecast-hour wind is below 34 kt or the forecast hour is past 72, and no
                    ' error ellipse is already shown.
                    If MaxWind(FcstHour) < 34 Or FcstHour > 72 Then
                        If Not AnalyzedStorm_DisplayedItems.ErrorEllipse Then
                            ErrorBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(50, 255, 0, 0))
                            AnalyzedStorm_DisplayedItems.StormSymbol = True
                        End If
                    End If
                Else
                    SymbolBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 0, 0, 0))
                    AnalyzedStorm_DisplayedItems.StormSymbol = True
                End If

                SelectedStorm.CurrentRecord = CShort(CurrentStormThisRecord)
                SelectedArchiveStorm.CurrentRecord = CShort(CurrentStormThisRecord)

                ' Adds one line per pair of consecutive records up to the current one. For
                ' example, CurrentStormThisRecord=5 adds 4 lines.
                If CurrentStormTotalRecords > 1 And Not AnalyzedStorm_WantedItems.BriefingDisplay Then
                    For i = 2 To CurrentStormThisRecord
                        AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_Lines += 1
                    Next
                End If

                ' The future-track flag is set only when the storm has more than one record.
                If AnalyzedStorm_WantedItems.FutureTrackAhead Then
                    If CurrentStormTotalRecords > 1 Then
                        For i = CurrentStormThisRecord To CurrentStormTotalRecords
                            If i <> 1 Then
                                FutureTrackPen = New System.Drawing.Pen(System.Drawing.Color.Blue, 1)
                                FutureTrackPen.DashStyle = DashStyle.Dash
                            End If
                        Next
                        AnalyzedStorm_DisplayedItems.FutureTrackAhead = True
                    End If
                End If

                RadiusSize = 0.2
                If Not AnalyzedStorm_WantedItems.BriefingDisplay Then
                    ' One point is counted for each record up to the current one. Each is coloured
                    ' by its initial max wind: 64 kt or more is red, 50 or more is yellow, 34 or
                    ' more uses Current34KtColor, and anything lower is white.
                    For i = 1 To CurrentStormThisRecord
                        Select Case Advisory1(i).InitMaxWind
                            Case Is >= 64
                                PointColor = System.Drawing.Color.Red
                            Case Is >= 50
                                PointColor = System.Drawing.Color.Yellow
                            Case Is >= 34
                                PointColor = Current34KtColor
                            Case Else
                                PointColor = System.Drawing.Color.White
                        End Select
                        PointBrush = New System.Drawing.SolidBrush(PointColor)
                        PointRadius = 0.05
                        AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_Points += 1
                    Next

                    ' Records after the current one become small blue future-track points with a
                    ' radius of 0.02.
                    If AnalyzedStorm_WantedItems.FutureTrackAhead Then
                        If CurrentStormTotalRecords > 1 Then
                            For i = CurrentStormThisRecord + 1 To CurrentStormTotalRecords
                                FuturePointBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Blue)
                                FuturePointRadius = 0.02
                            Next
                            AnalyzedStorm_DisplayedItems.FutureTrackAhead = True
                        End If
                    End If

                    If AnalyzedStorm_WantedItems.AdvisoryOverlays Then
                        ' Walks backward from the previous advisory, counting only those with
                        ' AdvyType of 2 or less. It stops once OverlayCount passes the requested
                        ' number of overlays.
                        For AdvyIndex = CShort(CurrentStormThisRecord - 1) To 1 Step -1
                            If AdvyIndex < 1 Then Exit For
                            If Advisory1(AdvyIndex).AdvyType <= 2 Then
                                OverlayCount += 1
                                If OverlayCount > AnalyzedStorm_WantedItems.NumberOfAnalyzedStorm_AdvyOverlays Then Exit For

                                ' Each of the 7 forecast points is skipped when both its latitude
                                ' and longitude are 0. OverlayCount 1 to 6 picks the colour; a
                                ' higher count keeps the previous colour.
                                For i = 1 To 7
                                    If Not (Advisory1(AdvyIndex).FcstPoint(i).Lon = 0 And Advisory1(AdvyIndex).FcstPoint(i).Lat = 0) Then
                                        FcstHr = CShort(i + 3 + InitFcstOffset)
                                        RadiusSize = 0.05
                                        Select Case OverlayCount
                                            Case 1
                                                PointColor = System.Drawing.Color.Orange
                                            Case 2
                                                PointColor = System.Drawing.Color.DarkBlue
                                            Case 3
                                                PointColor = System.Drawing.Color.DarkRed
                                            Case 4
                                                PointColor = System.Drawing.Color.DarkGreen
                                            Case 5
                                                PointColor = System.Drawing.Color.DarkKhaki
                                            Case 6
                                                PointColor = System.Drawing.Color.DarkGoldenrod
                                        End Select
                                        OverlayBrush = New System.Drawing.SolidBrush(PointColor)
                                        OverlayRadius = RadiusSize
                                        AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_AdvyOverlays += 1
                                        LastLon = Advisory1(AdvyIndex).FcstPoint(i).Lon
                                        LastLat = Advisory1(AdvyIndex).FcstPoint(i).Lat
                                    End If
                                Next

                                LabelPen = New System.Drawing.Pen(System.Drawing.Color.White)
                                LabelFont = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold)
                                ' The advisory number is placed at the last valid forecast point.
                                ' If none was valid, LastLon and LastLat keep their values from an
                                ' earlier pass.
                                TextLabelHere(-LastLon, LastLat, Str(Advisory1(AdvyIndex).AdvyNumber), -6, -2, 30, 0, System.Drawing.Color.Black, False, LabelPen, LabelFont, "", 0)

                                For i = 1 To 7
                                    If Not (Advisory1(AdvyIndex).FcstPoint(i).Lon = 0 And Advisory1(AdvyIndex).FcstPoint(i).Lat = 0) Then
                                        LineColor = PointColor
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If

                ' Walks forecast steps 1 to 120, where FcstHr is i+3+InitFcstOffset. With an
                ' offset of 0, i=3 gives hour 6, i=9 gives hour 12, and i=57 gives hour 60.
                For i = 1 To 120
                    FcstHr = CShort(i + 3 + InitFcstOffset)
                    RadiusSize = 0.015
                    IsMinorPoint = True
                    Is6HourPoint = False
                    Is12HourPoint = False
                    ' Dividing with / gives a fraction, so this test is true only when FcstHr is
                    ' an exact multiple of 6.
                    If FcstHr / 6 = CInt(FcstHr / 6) Then
                        RadiusSize = 0.03
                        Is6HourPoint = True
                        IsMinorPoint = False
                        Is12HourPoint = False
                    End If
                    ' Twelve-hour points get the largest radius of 0.1, except hours 60, 84 and
                    ' 108, which are skipped entirely.
                    If FcstHr / 12 = CInt(FcstHr / 12) Then
                        Select Case FcstHr
                            Case 60, 84, 108
                                GoTo NextFcstPoint
                        End Select
                        RadiusSize = 0.1
                        Is12HourPoint = True
                        IsMinorPoint = False
                        Is6HourPoint = False
                    End If
                    ' Steps between 1 and InitFcstOffset are always treated as 6-hour points, even
                    ' if they would otherwise be minor.
                    If i > 0 And i < InitFcstOffset Then
                        RadiusSize = 0.03
                        Is6HourPoint = True
                        IsMinorPoint = False
                        Is12HourPoint = False
                    End If
                    ' The less-specific briefing mode keeps only 12-hour points.
                    If AnalyzedStorm_WantedItems.BriefingDisplay Then
                        If AnalyzedStorm_WantedItems.BriefingDisplayTypeLessSpecific Then
                            If Not Is12HourPoint Then GoTo NextFcstPoint
                        End If
                    End If
                    ' Steps past 69 appear only when there is a 5-day forecast, are light gray,
                    ' and drop minor points. Earlier steps are white at 6 or 12 hours and black
                    ' otherwise.
                    If i > 69 Then
                        If Not Has5DayFcst Then GoTo NextFcstPoint
                        PointColor = System.Drawing.Color.LightGray
                        If IsMinorPoint Then GoTo NextFcstPoint
                    Else
                        If Is6HourPoint Or Is12HourPoint Then PointColor = System.Drawing.Color.White
                        If IsMinorPoint Then PointColor = System.Drawing.Color.Black
                    End If
                    FcstBrush = New System.Drawing.SolidBrush(PointColor)
                    FcstRadius = RadiusSize
                    AnalyzedStorm_DisplayedItems.NumberOfAnalyzedStorm_FcstPoints += 1
NextFcstPoint:
                Next

                If WarningsWantedOn Then PlotWarnings()
                ComputeFcstHours()
                DrawAnalyzedStormLabels()
                LabelText = ""
                PlotInterval = AdvisoryLabelsWanted.PlotInterval
                DrawAnalyzedStormFcstLabels()
            End If
        End If

        ' These flags are set whether or not the storm was selected, and mark archive shapes, not
        ' active ones, as loaded.
        ArchiveStormStats(StormIndex).StormDisplayed = True
        ArchiveStormStats(StormIndex).AnalyzeDisplayIsON = True
        ActiveStormShapesAreLoaded = False
        ArchiveStormShapesAreLoaded = True

        ' Each wind overlay is drawn with both True and False before its displayed flag is set.
        If AnalyzedStorm_WantedItems.WindRingEllipse Then
            DrawWindRings(2, True)
            DrawWindRings(2, False)
            AnalyzedStorm_DisplayedItems.WindRingEllipse = True
        End If

        If AnalyzedStorm_WantedItems.WindDonutEllipse Then
            DrawWindEllipse(True)
            DrawWindEllipse(False)
            AnalyzedStorm_DisplayedItems.WindDonutEllipse = True
        End If

        LabelTable = New System.Data.DataTable()
        NameColumn = New System.Data.DataColumn("Name")
        StatsColumn = New System.Data.DataColumn("Stats")
        NameColumn.DataType = System.Type.GetType("System.String")
        StatsColumn.DataType = System.Type.GetType("System.String")
        LabelTable.Columns.Add(NameColumn)
        LabelTable.Columns.Add(StatsColumn)
        ' The label table holds one row with the storm's Name and Stats text for the current
        ' record. Both strings start as a single space.
        LabelRow = LabelTable.NewRow()
        NameLabel = " "
        StatsLabel = " "
        i = CurrentStormThisRecord
        GetAnalyzedStormLabeling(CShort(StormIndex), CShort(i), NameLabel, StatsLabel)

        ' AlternateTrack 3, 1 and 2 map to DirectHit, ErrorLEFT and ErrorRIGHT, and any other
        ' value gives an empty tag.
        If AlternateTrackOn Then
            TrackType = ""
            Select Case AlternateTrack
                Case 3
                    TrackType = "DirectHit"
                Case 1
                    TrackType = "ErrorLEFT"
                Case 2
                    TrackType = "ErrorRIGHT"
            End Select
            ' For example, a name of "ABC" with AlternateTrack 1 becomes "ABC/ErrorLEFT", and the
            ' stats text gets "ErrorLEFT" as its first line.
            NameLabel = Trim(NameLabel) & "/" & TrackType
            StatsLabel = TrackType & vbCrLf & StatsLabel
        End If

        LabelRow("Name") = NameLabel
        LabelRow("Stats") = StatsLabel
        LabelTable.Rows.Add(LabelRow)

        ' The storm label flag is set only when the info legend is wanted and placed near the
        ' storm.
        If LabelsWanted.StormInfoLegend And StormInfoLabelLocation.ScreenLocation = ScreenLocation.NearStorm Then
            AnalyzedStorm_DisplayedItems.StormLabel = True
        End If

        If ProbabilitiesOn Then PlotWindProbabilities()

        ' Puts the timer back to its state on entry, then clears the wait cursor.
        If TimerWasOn Then
            Ellaza.MainTimer.Enabled = True
        Else
            Ellaza.MainTimer.Enabled = False
        End If
        Ellaza.WaitCursorOff()

    End Sub
    ''' <summary>
    ''' Builds the rivers shapefile path under the app data directory, creates two light blue pens,
    ''' and marks the rivers layer as displayed.
    ''' </summary>
    Public Sub LoadRiversLayer()
        Dim objectpath As String
        objectpath = ""
        Try
            objectpath = Folders.HurrevacAppDataDirectory & "\rivers.shp"

            Dim river1 As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.LightBlue, 2)
            Dim river2 As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.LightBlue, 1)


            ' This flag is set inside the Try, so any exception raised before it leaves the flag
            ' unchanged, and the empty Catch discards that exception.
            OtherDisplayedItems.RiversLayers = True


        Catch ex As Exception
        End Try

    End Sub
End Module
