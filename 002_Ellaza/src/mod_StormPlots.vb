''' <summary>
''' Builds the map geometry for storm forecasts: the average-error area beyond hour 69 as a GDI+
''' Region, outline polygons of the 34-, 50- and 64-kt wind swaths, and average-error outlines for
''' other active storms. SetBasinDataPath loads the per-basin error distances (BasinErrorMiles*) and
''' data folder that the error routines read, so it runs before them; PlotCurrentStormsAvgError
''' calls it once per storm. ComputeForecastWindSwath copies each hour's wind-edge ring into
''' WindSwathPlot and hands each run of hours to CreateWindSwathPolygons, which unions the rings and
''' stores a traced boundary in the GISWindSwath arrays. All routines share module-level state such
''' as TempFcstLat/Lon, BasinHrlyErrorDeg, LonToLatRatio and StormStoppedThisHour, so the order of
''' calls matters.
''' </summary>
Module mod_StormPlots

    Public Sub CreateAvgErrEXTRegion()

        ' PlotReferenceLat/Lon hold the track displacement from ForecastedHours(6) to
        ' ForecastedHours(7); they only orient the four extra points in slots 1764–1767.
        Dim PlotReferenceLat As Single
        Dim DirectionAngle As Single
        Dim StartEllipseAngle As Single
        Dim FourHrlyHour As Short
        Dim QuadrantAngle As Short
        Dim EndEllipseAngle As Single
        Dim TempCoef As Single
        Dim EllipseSegments As Single
        Dim m As Short
        Dim n As Short
        ' Longitude stretch factors indexed by ten-degree ring direction (0–36): 1 at indices 0,
        ' 18 and 36, rising linearly to 1/LonToLatRatio at indices 9 and 27, where the sine term
        ' of the ring is largest.
        Dim FourHrlyTempCoef(36) As Single
        Dim Hour As Short
        Dim EllipseAngle As Single
        Dim PlotReferenceLon As Single

        Try

            'Getting average error ellipses

            For n = 0 To 120
                ' Overwrites the working track copy, hours 0–120, with the current storm's hourly
                ' track; everything below reads TempFcstLat/Lon rather than FcstLat/Lon.
                TempFcstLat(n) = FcstLat(n)
                TempFcstLon(n) = FcstLon(n)
            Next


            ' Fills BasinHrlyErrorDeg for hours 69–120 by linear interpolation between the 72, 96,
            ' 120 and 120-plus-3 error distances, converted to degrees.
            For n = 69 To 120
                ' Once past StormStoppedThisHour the error stops growing: every hour from n to 120
                ' takes the previous hour's value. For n = 69 that is index 68, which this routine
                ' does not fill.
                If n > StormStoppedThisHour Then
                    For m = n To 120
                        BasinHrlyErrorDeg(m) = BasinHrlyErrorDeg(n - 1)
                    Next
                    Exit For
                End If
                If n >= 69 And n <= 93 Then
                    BasinHrlyErrorDeg(n) = BasinErrorMiles72 + Int(BasinErrorMiles96 - BasinErrorMiles72) / 24 * (n - 69)
                ElseIf n >= 94 And n <= 117 Then
                    ' Same pattern for the next segment: hour 94 adds one 24th of the 96-to-120
                    ' difference and hour 117 reaches the 120 value.
                    BasinHrlyErrorDeg(n) = BasinErrorMiles96 + Int(BasinErrorMiles120 - BasinErrorMiles96) / 24 * (n - 93)
                ElseIf n >= 118 And n <= 120 Then
                    ' The last three hours climb to the 120-plus-3 value at hour 120.
                    BasinHrlyErrorDeg(n) = BasinErrorMiles120 + Int(BasinErrorMiles120Plus3 - BasinErrorMiles120) / 3 * (n - 117)
                End If
                ' Converts the distance to degrees at 60 per degree of latitude. This runs only
                ' for hours not frozen by the stop check above.
                BasinHrlyErrorDeg(n) /= 60
            Next

            TempCoef = BasinHrlyError * 60

            Hour = ForecastedHours(7)
            GetLonLatRatio(TempFcstLat(Hour))
            PlotReferenceLat = TempFcstLat(Hour) - TempFcstLat(ForecastedHours(6))
            PlotReferenceLon = TempFcstLon(Hour) - TempFcstLon(ForecastedHours(6))
            ' Rescales the latitude component by 1/LonToLatRatio and the fixed 0.92 factor before
            ' the direction angle is taken from it.
            PlotReferenceLat = PlotReferenceLat * (1 / LonToLatRatio) * 0.92

            ' When the track does not move between the two forecast hours, all four extra points
            ' collapse onto the ForecastedHours(6) position, so the closing figure added later has
            ' no area.
            If PlotReferenceLat = 0 And PlotReferenceLon = 0 Then
                For n = 0 To 3
                    AvgErrPlotEXT(1764 + n).Lat = TempFcstLat(ForecastedHours(6))
                    AvgErrPlotEXT(1764 + n).Lon = TempFcstLon(ForecastedHours(6))

                Next

            Else
                ' A zero longitude difference is replaced by 0.0001 so that the Atan division is
                ' defined; that case then takes the 270 branch.
                If PlotReferenceLon = 0 Then PlotReferenceLon = 0.0001
                If PlotReferenceLon < 0 Then QuadrantAngle = 90 Else QuadrantAngle = 270
                ' Atan returns −90..90 degrees, and adding 90 or 270 picks the half-circle by the
                ' sign of the longitude difference. Example: lat 1, lon −1 gives −45 + 90 = 45;
                ' lat 1, lon 1 gives 45 + 270 = 315.
                DirectionAngle = QuadrantAngle + (Math.Atan(PlotReferenceLat / PlotReferenceLon)) * 180 / 3.1416
                ' Converts to a ten-degree ring index. The end index lies nine steps (90°) after
                ' it and EllipseSegments nine steps before it, both wrapped into 0–36. Example:
                ' 45° gives 4.5, end 13.5 and EllipseSegments 31.5; CInt rounds these to 14 and 32
                ' when indexing.
                StartEllipseAngle = DirectionAngle / 10
                EndEllipseAngle = StartEllipseAngle + 9
                If EndEllipseAngle > 36 Then EndEllipseAngle -= 36
                EllipseSegments = StartEllipseAngle - 9
                If EllipseSegments < 0 Then EllipseSegments = 36 + EllipseSegments

                ' Builds the stretch table described at its declaration for the latitude at
                ' ForecastedHours(7). The same build is repeated per ring below.
                TempCoef = (1 / LonToLatRatio - 1) / 9
                FourHrlyTempCoef(0) = 1
                FourHrlyTempCoef(36) = 1
                FourHrlyTempCoef(18) = 1
                For m = 1 To 9
                    FourHrlyTempCoef(m) = 1 + m * TempCoef
                    FourHrlyTempCoef(36 - m) = 1 + m * TempCoef
                    FourHrlyTempCoef(18 - m) = 1 + m * TempCoef
                    FourHrlyTempCoef(18 + m) = 1 + m * TempCoef
                Next

                'Here we have to do the last 12-hours

                AvgErrPlotEXT(1764).Lat = TempFcstLat(69) + Math.Cos(EllipseSegments * 10 * RADIANFACTOR) * BasinHrlyErrorDeg(69)
                ' Slots 1764–1767 lie just past the 49 rings (49 × 36 = 1764 entries, indices
                ' 0–1763). They hold two points 180° apart, each 90° from the direction index,
                ' taken on the hour-69 ring and on the ring at Hour. The longitude offset uses the
                ' same stretch factor as the rings.
                AvgErrPlotEXT(1764).Lon = TempFcstLon(69) - Math.Sin(EllipseSegments * 10 * RADIANFACTOR) * BasinHrlyErrorDeg(69) * FourHrlyTempCoef(CInt(EllipseSegments))
                AvgErrPlotEXT(1765).Lat = TempFcstLat(69) + Math.Cos(EndEllipseAngle * 10 * RADIANFACTOR) * BasinHrlyErrorDeg(69)
                AvgErrPlotEXT(1765).Lon = TempFcstLon(69) - Math.Sin(EndEllipseAngle * 10 * RADIANFACTOR) * BasinHrlyErrorDeg(69) * FourHrlyTempCoef(CInt(EndEllipseAngle))
                AvgErrPlotEXT(1766).Lat = TempFcstLat(Hour) + Math.Cos(EndEllipseAngle * 10 * RADIANFACTOR) * BasinHrlyErrorDeg(Hour)
                AvgErrPlotEXT(1766).Lon = TempFcstLon(Hour) - Math.Sin(EndEllipseAngle * 10 * RADIANFACTOR) * BasinHrlyErrorDeg(Hour) * FourHrlyTempCoef(CInt(EndEllipseAngle))
                AvgErrPlotEXT(1767).Lat = TempFcstLat(Hour) + Math.Cos(EllipseSegments * 10 * RADIANFACTOR) * BasinHrlyErrorDeg(Hour)
                AvgErrPlotEXT(1767).Lon = TempFcstLon(Hour) - Math.Sin(EllipseSegments * 10 * RADIANFACTOR) * BasinHrlyErrorDeg(Hour) * FourHrlyTempCoef(CInt(EllipseSegments))
            End If

            ' Builds 49 rings of 36 points, ring n filling slots n × 36 to n × 36 + 35.
            For n = 0 To 48
                Hour = n + 70
                FourHrlyHour = Hour + InitFcstOffset
                ' FourHrlyHour is taken from the unclamped Hour, so the centre hour and the error
                ' hour can be clamped differently. Example with InitFcstOffset 3 and n = 46: Hour
                ' 116 gives FourHrlyHour 119, clamped to 117, and Hour is clamped to 114.
                If Hour > 117 - InitFcstOffset Then Hour = 117 - InitFcstOffset
                If FourHrlyHour > 117 Then FourHrlyHour = 117
                GetLonLatRatio(TempFcstLat(Hour))
                GetLonLatRatio(TempFcstLat(Hour))
                ' Rebuilds the stretch table for this ring's centre latitude, since LonToLatRatio
                ' changes with the latitude passed to GetLonLatRatio.
                TempCoef = (1 / LonToLatRatio - 1) / 9
                FourHrlyTempCoef(0) = 1
                FourHrlyTempCoef(36) = 1
                FourHrlyTempCoef(18) = 1
                For m = 1 To 9
                    FourHrlyTempCoef(m) = 1 + m * TempCoef
                    FourHrlyTempCoef(36 - m) = 1 + m * TempCoef
                    FourHrlyTempCoef(18 - m) = 1 + m * TempCoef
                    FourHrlyTempCoef(18 + m) = 1 + m * TempCoef
                Next

                ' EllipseSegments is reused here as a loop counter, after serving as an angle
                ' index above.
                For EllipseSegments = 1 To 36

                    ' Visits directions 8, 7 … 1, then 36, 35 … 9, so each ten-degree direction is
                    ' used once, going backwards. Index 0 is never used because a zero is mapped
                    ' to 36.
                    EllipseAngle = 9 - EllipseSegments
                    If EllipseAngle < 0 Then EllipseAngle = 36 + EllipseAngle
                    If EllipseAngle = 0 Then EllipseAngle = 36
                    ' Without the 34-kt option the radius is the hour's average error. With it,
                    ' the forecast 34-kt extent for this hour and direction is added after the
                    ' same division by 60.
                    If Not DoAvgErrorPlus34Kt Then
                        AvgErrPlotEXT(CInt(n * 36 + EllipseSegments - 1)).Lat = TempFcstLat(Hour) + Math.Cos(EllipseAngle * 10 * RADIANFACTOR) * (BasinHrlyErrorDeg(FourHrlyHour))
                        ' Latitude moves by the cosine of the angle and longitude by the negated
                        ' sine, stretched by the factor for this direction.
                        AvgErrPlotEXT(CInt(n * 36 + EllipseSegments - 1)).Lon = TempFcstLon(Hour) - Math.Sin(EllipseAngle * 10 * RADIANFACTOR) * (BasinHrlyErrorDeg(FourHrlyHour)) * FourHrlyTempCoef(CInt(EllipseAngle))
                    Else
                        AvgErrPlotEXT(CInt(n * 36 + EllipseSegments - 1)).Lat = TempFcstLat(Hour) + Math.Cos(EllipseAngle * 10 * RADIANFACTOR) * (BasinHrlyErrorDeg(FourHrlyHour) + Fcst34Kt(Hour, CInt(EllipseAngle)) / 60)
                        AvgErrPlotEXT(CInt(n * 36 + EllipseSegments - 1)).Lon = TempFcstLon(Hour) - Math.Sin(EllipseAngle * 10 * RADIANFACTOR) * (BasinHrlyErrorDeg(FourHrlyHour) + Fcst34Kt(Hour, CInt(EllipseAngle)) / 60) * FourHrlyTempCoef(CInt(EllipseAngle))
                    End If
                Next
            Next

            'Make straight lines between the ellipse points
            Dim AvgErrEXTRegionAsSurface, _
                AvgErrEXTPoly As Drawing.Drawing2D.GraphicsPath
            ' Region geometry uses float drawing coordinates: X is −Lon × 10 and Y is Lat × 10,
            ' the same mapping CreateWindSwathPolygons uses.
            Dim EllipseZoomFactor As Short = 10
            Dim x As Short
            Dim EllipseCoord1, _
                EllipseCoord2 As PointF
            ' Seeds the region with a 0.1 × 0.1 rectangle at the hour-72 position. The
            ' parameterless Region constructor would give an infinite region, and every later
            ' Union would leave it unchanged.
            Dim AvgErrEXTRect As New RectangleF(-TempFcstLon(72) * EllipseZoomFactor, TempFcstLat(72) * EllipseZoomFactor, 0.1, 0.1)
            Dim AvgErrEXTRegion As New Region(AvgErrEXTRect)

            For x = 0 To 48
                AvgErrEXTPoly = New Drawing.Drawing2D.GraphicsPath
                EllipseCoord1 = New PointF
                EllipseCoord2 = New PointF
                ' Thirty-five segments join the 36 points of a ring in slot order; CloseFigure
                ' then adds the edge from the last point back to the first.
                For EllipseSegments = 1 To 35
                    EllipseCoord1.X = -AvgErrPlotEXT(CInt(x * 36 + EllipseSegments - 1)).Lon * EllipseZoomFactor
                    EllipseCoord1.Y = AvgErrPlotEXT(CInt(x * 36 + EllipseSegments - 1)).Lat * EllipseZoomFactor
                    EllipseCoord2.X = -AvgErrPlotEXT(CInt(x * 36 + EllipseSegments)).Lon * EllipseZoomFactor
                    EllipseCoord2.Y = AvgErrPlotEXT(CInt(x * 36 + EllipseSegments)).Lat * EllipseZoomFactor
                    AvgErrEXTPoly.AddLine(EllipseCoord1, EllipseCoord2)
                Next
                AvgErrEXTPoly.CloseFigure()
                ' Each ring is merged into the growing region, after which its path is no longer
                ' needed and is disposed.
                AvgErrEXTRegion.Union(AvgErrEXTPoly)
                AvgErrEXTPoly.Dispose()
            Next

            ' A separate figure closes the band between the hour-69 points and the points on the
            ' ring at ForecastedHours(7), so no gap is left at the start of the rings.
            AvgErrEXTRegionAsSurface = New Drawing.Drawing2D.GraphicsPath
            Dim LastEllipseCoord1, _
                LastEllipseCoord2, _
                LastEllipseCoord3, _
                LastEllipseCoord4 As PointF
            LastEllipseCoord1 = New PointF
            LastEllipseCoord2 = New PointF
            LastEllipseCoord3 = New PointF
            LastEllipseCoord4 = New PointF

            LastEllipseCoord1.X = -AvgErrPlotEXT(1764).Lon * EllipseZoomFactor
            LastEllipseCoord1.Y = AvgErrPlotEXT(1764).Lat * EllipseZoomFactor
            LastEllipseCoord2.X = -AvgErrPlotEXT(1765).Lon * EllipseZoomFactor
            LastEllipseCoord2.Y = AvgErrPlotEXT(1765).Lat * EllipseZoomFactor
            AvgErrEXTRegionAsSurface.AddLine(LastEllipseCoord1, LastEllipseCoord2)

            LastEllipseCoord3.X = -AvgErrPlotEXT(1766).Lon * EllipseZoomFactor
            LastEllipseCoord3.Y = AvgErrPlotEXT(1766).Lat * EllipseZoomFactor
            AvgErrEXTRegionAsSurface.AddLine(LastEllipseCoord2, LastEllipseCoord3)

            LastEllipseCoord4.X = -AvgErrPlotEXT(1767).Lon * EllipseZoomFactor
            LastEllipseCoord4.Y = AvgErrPlotEXT(1767).Lat * EllipseZoomFactor
            AvgErrEXTRegionAsSurface.AddLine(LastEllipseCoord3, LastEllipseCoord4)

            AvgErrEXTRegionAsSurface.CloseFigure()
            AvgErrEXTRegion.Union(AvgErrEXTRegionAsSurface)
            AvgErrEXTRegionAsSurface.Dispose()
            ' The old region is disposed before the new one replaces it, unless both are the same
            ' object; AverageErrorEXTRegion then holds the new region.
            If AverageErrorEXTRegion IsNot Nothing AndAlso AverageErrorEXTRegion IsNot AvgErrEXTRegion Then AverageErrorEXTRegion.Dispose()
            AverageErrorEXTRegion = AvgErrEXTRegion

        Catch ex As System.Exception

            ' On any error the new region is never assigned, so AverageErrorEXTRegion keeps its
            ' previous value.
            TimedAlert("There was an error generated in CreateAvgErrEXTRegion routine")
        End Try

    End Sub

    ''' <summary>
    ''' Selects the data folder and the error-distance table for a basin. Exercise folders are used
    ''' when LoadedFileFromExerciseFolder is set. South Pacific reuses the West Pacific table, and
    ''' any other value falls back to the Atlantic settings.
    ''' </summary>
    Public Sub SetBasinDataPath(ByVal Basn As Short)

        ' DefaultBasin keeps the value passed in, even when the Case Else fallback settings are
        ' used.
        DefaultBasin = Basn
        Select Case DefaultBasin

            Case StormBasin.Atlantic 'Atlantic
                If LoadedFileFromExerciseFolder Then
                    CurrentDataDir = Folders.ExerciseSTMFileDirectoryATL
                Else
                    CurrentDataDir = HurrDataDir
                End If
                ' BasinHrlyError is a per-basin constant that this module reads once, in
                ' CreateAvgErrEXTRegion.
                BasinHrlyError = 0.0414
                BasinErrorMiles0 = AtlanticFcstError.errTime0
                BasinErrorMiles12 = AtlanticFcstError.errTime12
                BasinErrorMiles24 = AtlanticFcstError.errTime24
                BasinErrorMiles36 = AtlanticFcstError.errTime36
                BasinErrorMiles48 = AtlanticFcstError.errTime48
                BasinErrorMiles72 = AtlanticFcstError.errTime72
                BasinErrorMiles72Plus3 = AtlanticFcstError.errTime72plus3
                BasinErrorMiles96 = AtlanticFcstError.errTime96
                BasinErrorMiles120 = AtlanticFcstError.errTime120
                BasinErrorMiles120Plus3 = AtlanticFcstError.errTime120plus3

            Case StormBasin.EastPac 'Eastern Pacific
                If LoadedFileFromExerciseFolder Then
                    CurrentDataDir = Folders.ExerciseSTMFileDirectoryEPC
                Else
                    CurrentDataDir = HurrEPacDataDir
                End If
                BasinHrlyError = 0.037
                BasinErrorMiles0 = EastPacFcstError.errTime0
                BasinErrorMiles12 = EastPacFcstError.errTime12
                BasinErrorMiles24 = EastPacFcstError.errTime24
                BasinErrorMiles36 = EastPacFcstError.errTime36
                BasinErrorMiles48 = EastPacFcstError.errTime48
                BasinErrorMiles72 = EastPacFcstError.errTime72
                BasinErrorMiles72Plus3 = EastPacFcstError.errTime72plus3
                BasinErrorMiles96 = EastPacFcstError.errTime96
                BasinErrorMiles120 = EastPacFcstError.errTime120
                BasinErrorMiles120Plus3 = EastPacFcstError.errTime120plus3

            Case StormBasin.CentPac 'Central Pacific
                If LoadedFileFromExerciseFolder Then
                    CurrentDataDir = Folders.ExerciseSTMFileDirectoryCPC
                Else
                    CurrentDataDir = HurrCPacDataDir
                End If
                BasinHrlyError = 0.045
                BasinErrorMiles0 = CentPacFcstError.errTime0
                BasinErrorMiles12 = CentPacFcstError.errTime12
                BasinErrorMiles24 = CentPacFcstError.errTime24
                BasinErrorMiles36 = CentPacFcstError.errTime36
                BasinErrorMiles48 = CentPacFcstError.errTime48
                BasinErrorMiles72 = CentPacFcstError.errTime72
                BasinErrorMiles72Plus3 = CentPacFcstError.errTime72plus3
                BasinErrorMiles96 = CentPacFcstError.errTime96
                BasinErrorMiles120 = CentPacFcstError.errTime120
                BasinErrorMiles120Plus3 = CentPacFcstError.errTime120plus3

            Case StormBasin.WestPac 'Western Pacific
                If LoadedFileFromExerciseFolder Then
                    CurrentDataDir = Folders.ExerciseSTMFileDirectoryWPC
                Else
                    CurrentDataDir = HurrWPacDataDir
                End If
                BasinHrlyError = 0.038
                BasinErrorMiles0 = WestPacFcstError.errTime0
                BasinErrorMiles12 = WestPacFcstError.errTime12
                BasinErrorMiles24 = WestPacFcstError.errTime24
                BasinErrorMiles36 = WestPacFcstError.errTime36
                BasinErrorMiles48 = WestPacFcstError.errTime48
                BasinErrorMiles72 = WestPacFcstError.errTime72
                BasinErrorMiles72Plus3 = WestPacFcstError.errTime72plus3
                BasinErrorMiles96 = WestPacFcstError.errTime96
                BasinErrorMiles120 = WestPacFcstError.errTime120
                BasinErrorMiles120Plus3 = WestPacFcstError.errTime120plus3

            Case StormBasin.SouthPac 'Southern Pacific
                If LoadedFileFromExerciseFolder Then
                    CurrentDataDir = Folders.ExerciseSTMFileDirectorySPC
                Else
                    CurrentDataDir = HurrSPacDataDir
                End If

                ' Southern Pacific has its own data folders but takes the West Pacific error
                ' values and the same hourly constant.
                BasinHrlyError = 0.038
                BasinErrorMiles0 = WestPacFcstError.errTime0
                BasinErrorMiles12 = WestPacFcstError.errTime12
                BasinErrorMiles24 = WestPacFcstError.errTime24
                BasinErrorMiles36 = WestPacFcstError.errTime36
                BasinErrorMiles48 = WestPacFcstError.errTime48
                BasinErrorMiles72 = WestPacFcstError.errTime72
                BasinErrorMiles72Plus3 = WestPacFcstError.errTime72plus3
                BasinErrorMiles96 = WestPacFcstError.errTime96
                BasinErrorMiles120 = WestPacFcstError.errTime120
                BasinErrorMiles120Plus3 = WestPacFcstError.errTime120plus3

            ' Any unmatched basin value gets the Atlantic folders and error values.
            Case Else
                If LoadedFileFromExerciseFolder Then
                    CurrentDataDir = Folders.ExerciseSTMFileDirectoryATL
                Else
                    CurrentDataDir = HurrDataDir
                End If
                BasinHrlyError = 0.0414
                BasinErrorMiles0 = AtlanticFcstError.errTime0
                BasinErrorMiles12 = AtlanticFcstError.errTime12
                BasinErrorMiles24 = AtlanticFcstError.errTime24
                BasinErrorMiles36 = AtlanticFcstError.errTime36
                BasinErrorMiles48 = AtlanticFcstError.errTime48
                BasinErrorMiles72 = AtlanticFcstError.errTime72
                BasinErrorMiles72Plus3 = AtlanticFcstError.errTime72plus3
                BasinErrorMiles96 = AtlanticFcstError.errTime96
                BasinErrorMiles120 = AtlanticFcstError.errTime120
                BasinErrorMiles120Plus3 = AtlanticFcstError.errTime120plus3
        End Select


    End Sub


    ''' <summary>
    ''' Works in two stages. First it finds the runs of hours during which MaxWind meets each
    ''' threshold. Then, for each category, it writes every hour's wind-edge ring into WindSwathPlot
    ''' and builds one polygon each time a run's end hour is reached.
    ''' </summary>
    Public Sub ComputeForecastWindSwath()
        Dim Hour As Short
        Dim i As Short
        Dim QuadrantAdder As Short
        ' End-point flags for hours 0–72. A flag is set on the hour a run of the threshold ends.
        Dim Wind34KtEndPoint(72) As Boolean
        Dim Wind50KtEndPoint(72) As Boolean
        Dim Wind64KtEndPoint(72) As Boolean
        Dim Num50KtEdges(20) As Integer
        Dim Num64KtEdges(20) As Integer
        Dim EdgeIndex, _
            StartEdge As Short
        Dim SwathCoordList(36) As LatLon
        Dim i34Kt, _
            i50Kt, _
            i64Kt, _
            NumWindRegions As Short
        Dim k As Short
        Dim Wind34KtFlag, _
            Wind50KtFlag, _
            Wind64KtFlag As Boolean


        Try

            EdgeIndex = 0
            StartEdge = 0

            ' These counters give the row used by CreateWindSwathPolygons, which increments them
            ' before storing, so stored rows start at 1.
            Num34KtPolygonsDone = 0
            Num50KtPolygonsDone = 0
            Num64KtPolygonsDone = 0

            ' A run starts when MaxWind(Hour − 1) first meets the threshold and ends at the first
            ' Hour whose MaxWind falls below it, or at hour 72. Example: 40 kt at hours 0–10 and
            ' 30 kt at hour 11 gives one 34-kt run, with its end point at hour 11.
            For Hour = 1 To 72

                'Check for 34-kt forecast winds
                If MaxWind(Hour - 1) >= 34 Then
                    If Not Wind34KtFlag Then
                        i34Kt += 1
                        Wind34KtFlag = True
                    End If
                    If MaxWind(Hour) < 34 Or Hour = 72 Then
                        Wind34KtEndPoint(Hour) = True
                        Wind34KtFlag = False
                    End If
                End If

                'Check for 50-kt forecast winds
                If MaxWind(Hour - 1) >= 50 Then
                    If Not Wind50KtFlag Then
                        i50Kt += 1
                        Wind50KtFlag = True
                    End If
                    If MaxWind(Hour) < 50 Or Hour = 72 Then
                        Wind50KtEndPoint(Hour) = True
                        Wind50KtFlag = False
                        Num50KtEdges(i50Kt) = i34Kt
                    End If
                End If

                'Check for 64-kt forecast winds
                If MaxWind(Hour - 1) >= 64 Then
                    If Not Wind64KtFlag Then
                        i64Kt += 1
                        Wind64KtFlag = True
                    End If
                    If MaxWind(Hour) < 64 Or Hour = 72 Then
                        Wind64KtEndPoint(Hour) = True
                        Wind64KtFlag = False
                        Num64KtEdges(i64Kt) = i50Kt
                    End If
                End If
            Next

            ' Pass 1 handles 34-kt edges, pass 2 the 50-kt edges and pass 3 the 64-kt edges; each
            ' pass restarts StartEdge at 0.
            For NumWindRegions = 1 To 3

                StartEdge = 0

                For Hour = 0 To 72

                    QuadrantAdder = -1

                    ' Reads wind edges 36 down to 1 into slots 0–35, then copies slot 0 into slot
                    ' 36. The ring stored from slots 1–36 therefore runs edges 35 … 1 and ends
                    ' with edge 36, keeping all 36 points.
                    For k = 35 To 0 Step -1
                        If NumWindRegions = 1 Then
                            QuadrantAdder += 1
                            SwathCoordList(QuadrantAdder).Lon = WindEdge34Kt(Hour, k + 1).Lon
                            SwathCoordList(QuadrantAdder).Lat = WindEdge34Kt(Hour, k + 1).Lat
                        End If

                        If NumWindRegions = 2 Then
                            QuadrantAdder += 1
                            SwathCoordList(QuadrantAdder).Lon = WindEdge50Kt(Hour, k + 1).Lon
                            SwathCoordList(QuadrantAdder).Lat = WindEdge50Kt(Hour, k + 1).Lat
                        End If

                        If NumWindRegions = 3 Then
                            QuadrantAdder += 1
                            SwathCoordList(QuadrantAdder).Lon = WindEdge64Kt(Hour, k + 1).Lon
                            SwathCoordList(QuadrantAdder).Lat = WindEdge64Kt(Hour, k + 1).Lat
                        End If
                    Next k

                    SwathCoordList(36).Lon = SwathCoordList(0).Lon
                    SwathCoordList(36).Lat = SwathCoordList(0).Lat

                    For i = 1 To 36
                        ' Each hour's ring takes 36 slots starting at Hour * 36, which is where
                        ' CreateWindSwathPolygons reads it.
                        WindSwathPlot(Hour * 36 + i - 1).Lat = SwathCoordList(i).Lat
                        WindSwathPlot(Hour * 36 + i - 1).Lon = SwathCoordList(i).Lon
                    Next i

                    ' A ring is written for each hour before this check, so every ring from
                    ' StartEdge through Hour exists when the polygon is built. StartEdge then
                    ' becomes Hour, so the next polygon starts at this end point. Example: end
                    ' points 11 and 40 give calls (0, 11) and (11, 29).
                    If NumWindRegions = 1 Then
                        'Check for hours at which the end points
                        'of the 34-kt wind edges are located.
                        If Wind34KtEndPoint(Hour) Then
                            EdgeIndex = Hour - StartEdge
                            CreateWindSwathPolygons(StartEdge, EdgeIndex, NumWindRegions)
                            StartEdge = Hour
                        End If
                    End If
                    If NumWindRegions = 2 Then
                        'Check for hours at which the end points
                        'of the 50-kt wind edges are located.
                        If Wind50KtEndPoint(Hour) Then
                            EdgeIndex = Hour - StartEdge
                            CreateWindSwathPolygons(StartEdge, EdgeIndex, NumWindRegions)
                            StartEdge = Hour
                        End If
                    End If

                    If NumWindRegions = 3 Then
                        'Check for hours at which the end points
                        'of the 64-kt wind edges are located.

                        If Wind64KtEndPoint(Hour) Then
                            EdgeIndex = Hour - StartEdge
                            CreateWindSwathPolygons(StartEdge, EdgeIndex, NumWindRegions)
                            StartEdge = Hour
                        End If
                    End If

                Next Hour

            Next NumWindRegions

        Catch ex As System.Exception

            TimedAlert("There was an error generated in ComputeForecastWindSwath ")

        End Try

    End Sub

    ''' <summary>
    ''' Unions rings PolygonStartHour through PolygonStartHour + NumberOfHours (NumberOfHours + 1
    ''' rings) into one region. It then picks a reference point and stores the traced boundary as
    ''' the next row of the category's GISWindSwath array.
    ''' </summary>
    Private Sub CreateWindSwathPolygons(ByVal PolygonStartHour As Short, ByVal NumberOfHours As Short, ByVal WindCategory As Short)

        Dim ReferenceLat As Single
        Dim ReferenceLon As Single
        Dim NumPerimeterPoints As Integer
        Dim SwathZoomFactor As Short = 10
        Dim EndWindPolyHour As Short
        Dim RingHour As Short
        Dim k, _
            m, _
            OtherWindCenterHour As Short
        Dim OtherWindCenter As Boolean
        ' The 1 × 1 seed rectangle sits at the start hour's track position and uses the same
        ' scaling as the rings, so the first Union builds on a finite area.
        Dim GISWindCenterRect As New RectangleF(-FcstLon(PolygonStartHour) * SwathZoomFactor, FcstLat(PolygonStartHour) * SwathZoomFactor, 1, 1)
        Dim GISWindSwathRegion As New Region(GISWindCenterRect)

        Try

            EndWindPolyHour = PolygonStartHour + NumberOfHours

            For RingHour = PolygonStartHour To EndWindPolyHour
                Dim GISWindSwathPolygon As New Drawing.Drawing2D.GraphicsPath
                Dim SwathCoordA As New PointF
                Dim SwathCoordB As New PointF
                For m = 1 To 35
                    SwathCoordA.X = -WindSwathPlot(RingHour * 36 + m - 1).Lon * SwathZoomFactor
                    SwathCoordA.Y = WindSwathPlot(RingHour * 36 + m - 1).Lat * SwathZoomFactor
                    SwathCoordB.X = -WindSwathPlot(RingHour * 36 + m).Lon * SwathZoomFactor
                    SwathCoordB.Y = WindSwathPlot(RingHour * 36 + m).Lat * SwathZoomFactor
                    GISWindSwathPolygon.AddLine(SwathCoordA, SwathCoordB)
                Next m
                GISWindSwathPolygon.CloseFigure()
                GISWindSwathRegion.Union(GISWindSwathPolygon)
                GISWindSwathPolygon.Dispose()
            Next RingHour

            OtherWindCenter = False

            ' Searches from the start hour through hour 72 for the first hour that is one of
            ' ForecastedHours(0..8) and whose MaxWind meets the category threshold. That hour's
            ' position becomes the reference point and the category counter is incremented.
            For OtherWindCenterHour = PolygonStartHour To 72
                Dim CheckWindCenter As Boolean = False
                Dim TempCount As Short = 0
                ' The inner loop compares the hour against all nine ForecastedHours entries,
                ' indices 0 to 8.
                Do
                    If OtherWindCenterHour = ForecastedHours(TempCount) Then
                        CheckWindCenter = True
                    End If
                    TempCount += 1
                Loop While TempCount <= 8

                If WindCategory = 1 Then
                    If MaxWind(OtherWindCenterHour) >= 34 And CheckWindCenter Then
                        ReferenceLat = FcstLat(OtherWindCenterHour)
                        ReferenceLon = FcstLon(OtherWindCenterHour)
                        OtherWindCenter = True
                        Num34KtPolygonsDone += 1
                        Exit For
                    End If
                End If

                If WindCategory = 2 Then
                    If MaxWind(OtherWindCenterHour) >= 50 And CheckWindCenter Then
                        ReferenceLat = FcstLat(OtherWindCenterHour)
                        ReferenceLon = FcstLon(OtherWindCenterHour)
                        OtherWindCenter = True
                        Num50KtPolygonsDone += 1
                        Exit For
                    End If
                End If

                If WindCategory = 3 Then
                    If MaxWind(OtherWindCenterHour) >= 64 And CheckWindCenter Then
                        ReferenceLat = FcstLat(OtherWindCenterHour)
                        ReferenceLon = FcstLon(OtherWindCenterHour)
                        OtherWindCenter = True
                        Num64KtPolygonsDone += 1
                        Exit For
                    End If
                End If
            Next OtherWindCenterHour

            ' With no matching hour, nothing is stored and no counter changes; the Finally block
            ' still disposes the region.
            If Not OtherWindCenter Then Exit Sub

            ' Longitude is negated to match the sign used for the region's X coordinates.
            ReferenceLon = -ReferenceLon

            GetBoundaryPoints(ReferenceLat, ReferenceLon, GISWindSwathRegion, NumPerimeterPoints)
            ' NumPerimeterPoints is read after the call as the number of BoundaryArray entries.
            ' When it is zero, three copies of the reference point are written, so a stored
            ' polygon always has at least three points.
            If NumPerimeterPoints = 0 Then
                NumPerimeterPoints = 3
                For m = 0 To CInt(NumPerimeterPoints - 1)
                    BoundaryArray(m).Lat = ReferenceLat
                    BoundaryArray(m).Lon = ReferenceLon
                Next
            End If

            Select Case WindCategory

                Case 1
                    ' The row index is the counter just incremented, and the point count is stored
                    ' beside the points.
                    GISWindSwath34KtPoints(Num34KtPolygonsDone) = CShort(NumPerimeterPoints)
                    For k = 0 To NumPerimeterPoints - 1
                        GISWindSwath34Kt(Num34KtPolygonsDone, k).Lon = BoundaryArray(k).Lon
                        GISWindSwath34Kt(Num34KtPolygonsDone, k).Lat = BoundaryArray(k).Lat
                    Next k


                Case 2
                    GISWindSwath50KtPoints(Num50KtPolygonsDone) = CShort(NumPerimeterPoints)
                    For k = 0 To NumPerimeterPoints - 1
                        GISWindSwath50Kt(Num50KtPolygonsDone, k).Lon = BoundaryArray(k).Lon
                        GISWindSwath50Kt(Num50KtPolygonsDone, k).Lat = BoundaryArray(k).Lat
                    Next k


                Case 3
                    GISWindSwath64KtPoints(Num64KtPolygonsDone) = CShort(NumPerimeterPoints)
                    For k = 0 To NumPerimeterPoints - 1
                        GISWindSwath64Kt(Num64KtPolygonsDone, k).Lon = BoundaryArray(k).Lon
                        GISWindSwath64Kt(Num64KtPolygonsDone, k).Lat = BoundaryArray(k).Lat
                    Next

            End Select

        Catch ex As System.Exception

            TimedAlert("There was an error generated in CreateWindSwathPolygons ")

        Finally
            ' Runs on every exit, including the early Exit Sub and caught errors. Only the copied
            ' boundary points outlive this call.
            GISWindSwathRegion.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' For each storm, this loads its basin settings, rebuilds its hourly track from six forecast
    ''' points, sets StormStoppedThisHour, and traces an average-error outline. StormStoppedThisHour
    ''' is restored after the loop, even after a caught error. The basin settings and the Temp track
    ''' arrays are left as the last storm set them.
    ''' </summary>
    Public Sub PlotCurrentStormsAvgError(ByVal storms As Short)

        Dim i As Short
        Dim StopCoef As Short
        Dim TempCurrentStormPlot As Integer = 0
        TempStormStoppedThisHour = StormStoppedThisHour
        Dim MapLat As Single
        Dim MapLon As Single
        Dim j As Short
        Dim storm As Integer
        Dim AverageForecastLatPad, _
            AverageForecastLonPad As Single


        Try

            'Do average error for other active storms not currently
            'in any viewing mode.
            For storm = 1 To storms

                ' BasinID values outside 1–5 are loaded as basin 1.
                If StormStats(storm).BasinID >= 1 AndAlso StormStats(storm).BasinID <= 5 Then
                    SetBasinDataPath(CShort(StormStats(storm).BasinID))
                Else
                    SetBasinDataPath(1)
                End If

                ' The six forecast points go at hour indices 0, 9, 21, 33, 45 and 69; the hours
                ' between them are filled by interpolation below.
                TempFcstLat(0) = FcstPoints(storm, 0).Lat
                TempFcstLon(0) = FcstPoints(storm, 0).Lon
                TempFcstLat(9) = FcstPoints(storm, 1).Lat
                TempFcstLon(9) = FcstPoints(storm, 1).Lon
                TempFcstLat(21) = FcstPoints(storm, 2).Lat
                TempFcstLon(21) = FcstPoints(storm, 2).Lon
                TempFcstLat(33) = FcstPoints(storm, 3).Lat
                TempFcstLon(33) = FcstPoints(storm, 3).Lon
                TempFcstLat(45) = FcstPoints(storm, 4).Lat
                TempFcstLon(45) = FcstPoints(storm, 4).Lon
                TempFcstLat(69) = FcstPoints(storm, 5).Lat
                TempFcstLon(69) = FcstPoints(storm, 5).Lon

                ' Walks backwards while consecutive forecast points have exactly equal lat and
                ' lon, moving the stop hour to the earlier point each time. Example: points 3, 4
                ' and 5 equal but 2 different gives 45, then 33, then exits with 33. With no
                ' repeats the value stays 69.
                StormStoppedThisHour = 69
                For j = 5 To 1 Step -1
                    If FcstPoints(storm, j).Lat = FcstPoints(storm, j - 1).Lat Then
                        If FcstPoints(storm, j).Lon = FcstPoints(storm, j - 1).Lon Then
                            StopCoef = j - 1
                            Select Case StopCoef
                                Case 0
                                    StormStoppedThisHour = 0
                                Case 1
                                    StormStoppedThisHour = 9
                                Case 2
                                    StormStoppedThisHour = 21
                                Case 3
                                    StormStoppedThisHour = 33
                                Case 4
                                    StormStoppedThisHour = 45
                                Case 5
                                    StormStoppedThisHour = 69
                            End Select
                            Continue For
                        End If
                    End If
                    Exit For
                Next j

                ' Linear fill: the step is the difference divided by the gap, which is 9 hours
                ' here, 12 for the next three gaps and 24 for the last. Example: lat 20 at hour 0
                ' and 21.8 at hour 9 gives a 0.2 step, so hours 1–8 run 20.2 to 21.6.
                AverageForecastLatPad = (TempFcstLat(9) - TempFcstLat(0)) / 9
                AverageForecastLonPad = (TempFcstLon(9) - TempFcstLon(0)) / 9
                For i = 1 To 8
                    TempFcstLat(i) = TempFcstLat(i - 1) + AverageForecastLatPad
                    TempFcstLon(i) = TempFcstLon(i - 1) + AverageForecastLonPad
                Next

                AverageForecastLatPad = (TempFcstLat(21) - TempFcstLat(9)) / 12
                AverageForecastLonPad = (TempFcstLon(21) - TempFcstLon(9)) / 12
                For i = 10 To 20
                    TempFcstLat(i) = TempFcstLat(i - 1) + AverageForecastLatPad
                    TempFcstLon(i) = TempFcstLon(i - 1) + AverageForecastLonPad
                Next

                AverageForecastLatPad = (TempFcstLat(33) - TempFcstLat(21)) / 12
                AverageForecastLonPad = (TempFcstLon(33) - TempFcstLon(21)) / 12
                For i = 22 To 32
                    TempFcstLat(i) = TempFcstLat(i - 1) + AverageForecastLatPad
                    TempFcstLon(i) = TempFcstLon(i - 1) + AverageForecastLonPad
                Next
                AverageForecastLatPad = (TempFcstLat(45) - TempFcstLat(33)) / 12
                AverageForecastLonPad = (TempFcstLon(45) - TempFcstLon(33)) / 12
                For i = 34 To 44
                    TempFcstLat(i) = TempFcstLat(i - 1) + AverageForecastLatPad
                    TempFcstLon(i) = TempFcstLon(i - 1) + AverageForecastLonPad
                Next

                AverageForecastLatPad = (TempFcstLat(69) - TempFcstLat(45)) / 24
                AverageForecastLonPad = (TempFcstLon(69) - TempFcstLon(45)) / 24
                For i = 46 To 68
                    TempFcstLat(i) = TempFcstLat(i - 1) + AverageForecastLatPad
                    TempFcstLon(i) = TempFcstLon(i - 1) + AverageForecastLonPad
                Next

                ' Other storms get the plain error region without the 34-kt addition.
                ' GetBoundaryPoints is then given AverageErrorRegion with the hour-0 position,
                ' longitude negated as elsewhere.
                DoAvgErrorPlus34Kt = False
                CreateAvgErrRegion()
                MapLat = TempFcstLat(0)
                MapLon = -TempFcstLon(0)
                mod_MapRoutines.GetBoundaryPoints(MapLat, MapLon, AverageErrorRegion, TempCurrentStormPlot)

            Next storm
        Catch ex As System.Exception

            TimedAlert("There was an error generated in PlotCurrentStormsAvgError routine")

        End Try

        StormStoppedThisHour = TempStormStoppedThisHour

    End Sub


    ''' <summary>
    ''' Clears every analyzed-storm error and wind display flag. It keeps the current wind display
    ''' mode in LastWindDisplayType before switching to NoWindRings.
    ''' </summary>
    Public Sub TurnOffAnalyzedStormPlots()

        AnalyzedStorm_WantedItems.ErrorEllipse = False
        AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
        AnalyzedStorm_WantedItems.ErrorSwathEXT = False
        AnalyzedStorm_WantedItems.ErrorSwathPlus34 = False
        AnalyzedStorm_WantedItems.ErrorSwath = False
        AnalyzedStorm_WantedItems.ErrorSwath = False
        AnalyzedStorm_WantedItems.WindSwath = False

        AnalyzedStorm_WantedItems.WindRingEllipse = False
        AnalyzedStorm_WantedItems.WindDonutEllipse = False

        LastWindDisplayType = WindDisplayType
        WindDisplayType = WindDisplay.NoWindRings


    End Sub

End Module
