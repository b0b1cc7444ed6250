' Computes storm-effect data for reports in three independent ways. The first gathers points from
' the current area's MEOW table that match the selected wind and forward speeds, builds one closed
' region per category and hands each region to GetMaxMEOWInCounties. The second works out, for one
' county and each forecast time, the distance to the storm center and to the 34, 50 and 64 knot
' wind edges, and a wind speed and direction, storing them in PointForecast. The third loads wind
' probability projections for three intensities, interpolates them at selected hours, matches them
' to counties and passes the results to LoadWindProbsAllAffected. The routines share module-level
' state such as EdgeCoordsArray, MEOWGIS, PointForecast, MaxWind and LonToLatRatio.
Option Strict Off
Option Explicit On

Imports ThinkGeo.MapSuite.Core

Partial Module mod_ReportsGraph


    ''' <summary>
    ''' Works category by category, 1 to 6. For each category it collects matching points, in table
    ''' order, into LatLonArray and MEOWGIS. It joins consecutive points into a closed figure, turns
    ''' the figure into a Region and passes that Region with the category number to
    ''' GetMaxMEOWInCounties. Vertex order therefore follows row order in the area table.
    ''' </summary>
    Private Sub ComputeMEOWEffects()
        Dim a, i, k, j As Short
        Dim LatLonArray(1000) As A_PublicSubs.LatLon 'an array of Lat/Long values containing the vertices
        'of the Cone Graphic
        Dim HereRegion As System.Drawing.Region
        Dim LcGraphicsPath As System.Drawing.Drawing2D.GraphicsPath
        Dim Pt1MEOW, Pt2MEOW As System.Drawing.PointF

        Try
            For a = 0 To NumCountiesWithWindsComputed - 1
                ' Clears each county's MaxMEOWCat before the category passes, so values from an
                ' earlier area or speed selection do not carry into this run.
                EdgeCoordsArray(a).MaxMEOWCat = 0
            Next

            Select Case CurrentMEOWArea
                Case AreaOfMEOW.Northeast 'NE
                    ' The table size is enough room for one category, because a category's points
                    ' are a subset of the table. MEOWGIS is refilled from index 0 on each
                    ' category, so it holds the latest category's points at the front.
                    ReDim MEOWGIS(TotalNEMEOWItems - 1)
                    ' A point is used only when its wind speed, forward speed and category all
                    ' match. Categories run in ascending order, so GetMaxMEOWInCounties receives
                    ' category 1 first and 6 last.
                    For i = 1 To 6
                        j = 0
                        For k = 0 To TotalNEMEOWItems - 1
                            If NEMEOWArray(k).MEOWWindSpeed = CurrentMEOWWindSpeed Then
                                If NEMEOWArray(k).MEOWFwdSpeed = CurrentMEOWFwdSpeed Then
                                    If NEMEOWArray(k).MEOWCat = i Then
                                        LatLonArray(j).Lon = NEMEOWArray(k).Lon
                                        LatLonArray(j).Lat = NEMEOWArray(k).Lat
                                        MEOWGIS(j).Lon = NEMEOWArray(k).Lon
                                        MEOWGIS(j).Lat = NEMEOWArray(k).Lat
                                        j = j + 1
                                    End If
                                End If
                            End If
                        Next
                        ' Example: with j = 4, lines P0-P1, P1-P2 and P2-P3 are added, and
                        ' CloseFigure joins P3 back to P0. With j = 1 the inner loop does not run
                        ' and the path has no lines.
                        If j > 0 Then
                            'Convert this into a spatial shape for overlay
                            LcGraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                            Pt1MEOW = New System.Drawing.PointF
                            Pt2MEOW = New System.Drawing.PointF
                            For a = 1 To j - 1
                                ' Longitude maps to X and latitude to Y, so the region is built in
                                ' plain degree coordinates.
                                Pt1MEOW.X = LatLonArray(a - 1).Lon
                                Pt1MEOW.Y = LatLonArray(a - 1).Lat
                                Pt2MEOW.X = LatLonArray(a).Lon
                                Pt2MEOW.Y = LatLonArray(a).Lat
                                LcGraphicsPath.AddLine(Pt1MEOW, Pt2MEOW)
                            Next
                            LcGraphicsPath.CloseFigure()
                            HereRegion = New System.Drawing.Region(LcGraphicsPath)
                            GetMaxMEOWInCounties(HereRegion, i)
                        End If
                    Next
                ' Same steps as the Northeast case, using the Southeast table and its item count.
                Case AreaOfMEOW.Southeast 'SE
                    ReDim MEOWGIS(TotalSEMEOWItems - 1)
                    For i = 1 To 6
                        j = 0
                        For k = 0 To TotalSEMEOWItems - 1
                            If SEMEOWArray(k).MEOWWindSpeed = CurrentMEOWWindSpeed Then
                                If SEMEOWArray(k).MEOWFwdSpeed = CurrentMEOWFwdSpeed Then
                                    If SEMEOWArray(k).MEOWCat = i Then
                                        LatLonArray(j).Lon = SEMEOWArray(k).Lon
                                        LatLonArray(j).Lat = SEMEOWArray(k).Lat
                                        MEOWGIS(j).Lon = SEMEOWArray(k).Lon
                                        MEOWGIS(j).Lat = SEMEOWArray(k).Lat
                                        j = j + 1
                                    End If
                                End If
                            End If
                        Next
                        If j > 0 Then
                            'Convert this into a spatial shape for overlay
                            LcGraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                            Pt1MEOW = New System.Drawing.PointF
                            Pt2MEOW = New System.Drawing.PointF
                            For a = 1 To j - 1
                                Pt1MEOW.X = LatLonArray(a - 1).Lon
                                Pt1MEOW.Y = LatLonArray(a - 1).Lat
                                Pt2MEOW.X = LatLonArray(a).Lon
                                Pt2MEOW.Y = LatLonArray(a).Lat
                                LcGraphicsPath.AddLine(Pt1MEOW, Pt2MEOW)
                            Next
                            LcGraphicsPath.CloseFigure()
                            HereRegion = New System.Drawing.Region(LcGraphicsPath)
                            GetMaxMEOWInCounties(HereRegion, i)
                        End If
                    Next
                ' Same steps again, using the Gulf table and its item count.
                Case AreaOfMEOW.Gulf 'Gulf
                    ReDim MEOWGIS(TotalGulfMEOWItems - 1)
                    For i = 1 To 6
                        j = 0
                        For k = 0 To TotalGulfMEOWItems - 1
                            If GulfMEOWArray(k).MEOWWindSpeed = CurrentMEOWWindSpeed Then
                                If GulfMEOWArray(k).MEOWFwdSpeed = CurrentMEOWFwdSpeed Then
                                    If GulfMEOWArray(k).MEOWCat = i Then
                                        LatLonArray(j).Lon = GulfMEOWArray(k).Lon
                                        LatLonArray(j).Lat = GulfMEOWArray(k).Lat
                                        MEOWGIS(j).Lon = GulfMEOWArray(k).Lon
                                        MEOWGIS(j).Lat = GulfMEOWArray(k).Lat
                                        j = j + 1
                                    End If
                                End If
                            End If
                        Next
                        If j > 0 Then
                            'Convert this into a spatial shape for overlay
                            LcGraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                            Pt1MEOW = New System.Drawing.PointF
                            Pt2MEOW = New System.Drawing.PointF
                            For a = 1 To j - 1
                                Pt1MEOW.X = LatLonArray(a - 1).Lon
                                Pt1MEOW.Y = LatLonArray(a - 1).Lat
                                Pt2MEOW.X = LatLonArray(a).Lon
                                Pt2MEOW.Y = LatLonArray(a).Lat
                                LcGraphicsPath.AddLine(Pt1MEOW, Pt2MEOW)
                            Next
                            LcGraphicsPath.CloseFigure()
                            HereRegion = New System.Drawing.Region(LcGraphicsPath)
                            GetMaxMEOWInCounties(HereRegion, i)
                        End If
                    Next
            End Select

        Catch ex As Exception
            ' An exception in any category ends the whole routine. Later categories are skipped,
            ' and the error is only shown as a timed alert.
            TimedAlert("There was an error generated in ComputeMEOWEffects")
        End Try
    End Sub
    ''' <summary>
    ''' For each forecast time and each wind threshold, checks five boundary points of the county
    ''' and keeps the smallest distances, working in degrees. Degrees are turned into miles by
    ''' multiplying by 60 when stored.
    ''' </summary>
    Private Sub ComputeTimingSingleLoc(ByVal County As Short) 'this routine computes the time that
        'Tropical storm-force winds affect a county
        Dim Lat34 As Single
        Dim dY34 As Single
        Dim AVCosLatHere As Single
        Dim Azimuth34kt As Single
        Dim CountyLat As Single
        Dim CountyLon As Single
        Dim FirstAzimuth, ThisAzimuth, WindDir As Short
        Dim DistToCenter, LaNet34, DistToWindEdge As Single
        Dim StartAzimuth As Short
        Dim v As Short
        Dim AzimuthToCenter, MinimumMilesToCent, MinimumMilesToTS, dX34, LoNet34 As Single
        Dim WindSpd As Short
        Dim SelectedStorm As Storm
        Dim Projected As Boolean
        Dim i As Short
        Dim aa, dCCir34 As Single
        Dim j As Short

        Dim stormInd As Integer
        ' An archive selection is checked after an active one, so it replaces the active storm
        ' when both are selected. If neither is selected, SelectedStorm stays Nothing, and the
        ' first use inside the Try raises an exception that the Catch reports.
        If (activeStorms.Display AndAlso activeStorms.HasSelectedStorm) Then
            stormInd = 1
        Else
            stormInd = 0
        End If
        If stormInd <> 0 Then
            SelectedStorm = activeStorms.SelectedStorm()
        End If

        Dim archiveInd As Integer
        If (archiveStorms.Display AndAlso archiveStorms.HasSelectedStorm) Then
            archiveInd = 1
        Else
            archiveInd = 0
        End If
        If archiveInd <> 0 Then
            SelectedStorm = archiveStorms.SelectedStorm()
        End If

        Try

            ' Forecasts, PointForecast and MaxWind are indexed 0 to 72, so each needs at least 73
            ' entries. The three wind passes below write to the same PointForecast(v).WindSpeed
            ' and WindDirection. WindSpeed keeps the highest value of the three passes.
            For v = 0 To 72 'loop through all forecast times
                For i = 1 To 3 'loop through all wind 'circle' types
                    ' Projected is reset for each threshold pass. It is set later when the center
                    ' lies within the county or inside that threshold's wind area.
                    Projected = False 'address issue of unreported bulge
                    'in 5 day cone that is not formally reported in NHC
                    'Tropical Pacific warnings (updated 8/2006)
                    FirstAzimuth = 999
                    ' Sentinels larger than any degree distance, so the first boundary point
                    ' replaces them.
                    MinimumMilesToTS = 10000
                    MinimumMilesToCent = 10000
                    ' CountyBoundaries is called with j = 0 to 4, five points in all, and returns
                    ' that point's latitude and longitude.
                    For j = 0 To 4 'loop through corners of the rectangle
                        Call CountyBoundaries(County, j, CountyLat, CountyLon)
                        ' Lat34 and LoNet34 are the county point's offset from the forecast
                        ' center, in degrees.
                        Lat34 = CountyLat - SelectedStorm.SelectedAdvisory.Forecasts(v).LatLon.Lat
                        LoNet34 = CountyLon - SelectedStorm.SelectedAdvisory.Forecasts(v).LatLon.Lon
                        AVCosLatHere = (CountyLat + SelectedStorm.SelectedAdvisory.Forecasts(v).LatLon.Lat) / 2
                        ' The mean latitude of the county point and the center (not a cosine,
                        ' despite the name) is passed to GetLonLatRatio before LonToLatRatio is
                        ' used below to scale longitude differences.
                        Call GetLonLatRatio(AVCosLatHere)
                        ' Keeps the Atan division below from dividing by zero when the point is
                        ' due north or south of the center.
                        If LoNet34 = 0 Then
                            LoNet34 = 0.1
                        End If
                        If LoNet34 < 0 Then
                            StartAzimuth = 270
                        Else
                            StartAzimuth = 90
                        End If
                        ' Bearing from the storm point to the county point in degrees. East of the
                        ' center starts at 90 and west at 270. Example: 1 degree north and 1 degree
                        ' east gives Atan(1) = 45 degrees, so 90 + 45 = 135.
                        Azimuth34kt = StartAzimuth + Math.Atan(Lat34 / LoNet34) * 180 / PI
                        ' Turns the bearing into a 10-degree bin index into the wind edge arrays.
                        ' Example: 135 / 10 = 13.5, CInt rounds it to 14, then +18 gives 32, which
                        ' stays because it is not above 35. For 200 degrees, 20 + 18 = 38, so it
                        ' wraps to 3.
                        Azimuth34kt = CInt(Azimuth34kt / 10)
                        Azimuth34kt = Azimuth34kt + 18 'No County is southwest
                        If Azimuth34kt > 35 Then 'of the point
                            Azimuth34kt = Azimuth34kt - 35
                        End If
                        Select Case i 'Find the wind edge closest to this county
                            Case 1
                                ' Offset from the center to the wind edge point in this bin.
                                ' Longitude is scaled by LonToLatRatio so both axes are in
                                ' latitude degrees.
                                dY34 = Math.Abs(SelectedStorm.SelectedAdvisory.Forecasts(v).WindEdge34k(Azimuth34kt).Lat - SelectedStorm.SelectedAdvisory.Forecasts(v).LatLon.Lat)
                                dX34 = Math.Abs(SelectedStorm.SelectedAdvisory.Forecasts(v).WindEdge34k(Azimuth34kt).Lon - SelectedStorm.SelectedAdvisory.Forecasts(v).LatLon.Lon) * LonToLatRatio
                            Case 2
                                dY34 = Math.Abs(SelectedStorm.SelectedAdvisory.Forecasts(v).WindEdge50k(Azimuth34kt).Lat - SelectedStorm.SelectedAdvisory.Forecasts(v).LatLon.Lat)
                                dX34 = Math.Abs(SelectedStorm.SelectedAdvisory.Forecasts(v).WindEdge50k(Azimuth34kt).Lon - SelectedStorm.SelectedAdvisory.Forecasts(v).LatLon.Lon) * LonToLatRatio
                            Case 3
                                dY34 = Math.Abs(SelectedStorm.SelectedAdvisory.Forecasts(v).WindEdge64k(Azimuth34kt).Lat - SelectedStorm.SelectedAdvisory.Forecasts(v).LatLon.Lat)
                                dX34 = Math.Abs(SelectedStorm.SelectedAdvisory.Forecasts(v).WindEdge64k(Azimuth34kt).Lon - SelectedStorm.SelectedAdvisory.Forecasts(v).LatLon.Lon) * LonToLatRatio
                        End Select
                        'Compute distance to wind edge in nm
                        If dX34 = 0 Then
                            ' Keeps the division in the next step from dividing by zero.
                            dX34 = 0.0001
                        End If
                        ' dX / Cos(Atan(dY / dX)) is the straight-line length. Example: dX = 3, dY
                        ' = 4 gives Cos = 0.6, and 3 / 0.6 = 5.
                        aa = Math.Atan(dY34 / dX34)
                        dCCir34 = Math.Cos(aa)
                        LaNet34 = dX34 / dCCir34
                        ' Radii under 0.0833 degrees (0.0833 × 60 ≈ 5 miles in the stored units)
                        ' count as no wind area.
                        If LaNet34 < 0.0833 Then
                            LaNet34 = 0
                        End If
                        ' The bin of the first boundary point is the reference for the
                        ' opposite-side test below.
                        If j = 0 Then
                            FirstAzimuth = Int(Azimuth34kt)
                        End If
                        ThisAzimuth = Int(Azimuth34kt)
                        ' A bin 15 to 21 away from the first bin is 150 to 210 degrees around, so
                        ' the points lie on roughly opposite sides of the center. The center is
                        ' then treated as inside the county: distance zero, and the wind area
                        ' counts as reaching it.
                        If Math.Abs(FirstAzimuth - ThisAzimuth) >= 15 And Math.Abs(FirstAzimuth - ThisAzimuth) <= 21 Then
                            Projected = True
                            MinimumMilesToCent = 0
                            AzimuthToCenter = Azimuth34kt
                        End If
                        ' Distance from the center to the county point, using the same
                        ' straight-line method as the edge radius.
                        dY34 = Math.Abs(SelectedStorm.SelectedAdvisory.Forecasts(v).LatLon.Lat - CountyLat)
                        dX34 = Math.Abs(SelectedStorm.SelectedAdvisory.Forecasts(v).LatLon.Lon - CountyLon) * LonToLatRatio
                        If dX34 = 0 Then
                            dX34 = 0.0001
                        End If
                        aa = Math.Atan(dY34 / dX34)
                        dCCir34 = Math.Cos(aa)
                        DistToCenter = dX34 / dCCir34
                        ' AzimuthToCenter keeps the bearing bin of the nearest point. It is passed
                        ' to WindHereFromAZRAN together with that distance.
                        If DistToCenter < MinimumMilesToCent Then
                            MinimumMilesToCent = DistToCenter
                            AzimuthToCenter = Azimuth34kt
                        End If
                        ' The center distance minus the edge radius is the gap to the wind edge. A
                        ' negative gap means the point is inside the area, so the minimum is
                        ' clamped to 0.
                        DistToWindEdge = DistToCenter - LaNet34
                        If DistToWindEdge < MinimumMilesToTS Then
                            MinimumMilesToTS = DistToWindEdge
                            If MinimumMilesToTS < 0 Then
                                MinimumMilesToTS = 0
                            End If
                        End If
                        If DistToCenter < LaNet34 Then
                            Projected = True 'center within the 34, 50 or 64 knot area
                        End If
                    Next
                    ' Degrees times 60, truncated by Int. Example: 0.52 degrees gives Int(31.2) =
                    ' 31. This is written again on each pass with the same center result.
                    PointForecast(v).MilesToCenter = Int(MinimumMilesToCent * 60)
                    ' Receives the bin and distance of the nearest point. WindSpd and WindDir are
                    ' read afterwards as the wind at the county.
                    Call WindHereFromAZRAN(AzimuthToCenter, MinimumMilesToCent, v, WindSpd, WindDir)
                    Select Case i
                        Case 1
                            PointForecast(v).MilesTo34Kt = Int(MinimumMilesToTS * 60)
                            ' When Projected is set, the edge distance for this threshold is
                            ' forced to 0 and the speed is raised to at least that threshold.
                            If Projected Then
                                PointForecast(v).MilesTo34Kt = 0
                            End If
                            If Projected And WindSpd < 34 Then
                                WindSpd = 34
                            End If
                        Case 2
                            PointForecast(v).MilesTo50Kt = Int(MinimumMilesToTS * 60)
                            If Projected Then
                                PointForecast(v).MilesTo50Kt = 0
                            End If
                            If Projected And WindSpd < 50 Then
                                WindSpd = 50
                            End If
                        Case 3
                            PointForecast(v).MilesTo64Kt = Int(MinimumMilesToTS * 60)
                            If Projected Then
                                PointForecast(v).MilesTo64Kt = 0
                            End If
                            If Projected And WindSpd < 64 Then
                                WindSpd = 64
                            End If
                    End Select

                    ' The cap runs after the threshold floor, so MaxWind(v) wins. Example: a 64
                    ' knot pass raised to 64 with MaxWind(v) = 55 stores 55.
                    If WindSpd > MaxWind(v) Then
                        WindSpd = MaxWind(v)
                    End If

                    ' The first pass overwrites whatever an earlier call left. The 50 and 64 knot
                    ' passes only raise the stored speed.
                    If i = 1 Or WindSpd > PointForecast(v).WindSpeed Then
                        PointForecast(v).WindSpeed = WindSpd
                    End If
                    ' Overwritten on each pass, so the 64 knot pass's direction is the one kept.
                    PointForecast(v).WindDirection = WindDir 'this holds the direction from the storm center
                Next 'next wind opening size
            Next 'next forecast time (v)
        Catch ex As Exception
            TimedAlert("There was an error generated in ComputeTimingSingleLoc routine" & CRLF(2) & "Error: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Picks the projection source, then for each intensity interpolates selected hours and maps
    ''' each hour's probabilities to counties. The three per-hour county arrays are then handed to
    ''' LoadWindProbsAllAffected together.
    ''' </summary>
    Private Sub ComputeWindProbabilitiesAllAffected(ByVal theGrid As DataGridView)
        Dim channelId As String = windProbsDir
        If (archiveWindProbs) Then
            channelId = windProbsDirArchive
        End If
        Dim windProbsAtHour As Dictionary(Of ThinkGeo.MapSuite.Core.PointShape, Double)
        Dim windProbsByLocation As Dictionary(Of String, Double)
        Dim tropicalstormWindProjections() As Dictionary(Of ThinkGeo.MapSuite.Core.PointShape, Double)
        Dim stormWindProjections() As Dictionary(Of ThinkGeo.MapSuite.Core.PointShape, Double)
        Dim hurricaneWindProjections() As Dictionary(Of ThinkGeo.MapSuite.Core.PointShape, Double)
        Dim countyCoords As CountyCoordinatesCollection
        ' Trim makes a whitespace-only setting count as empty, and ToLower makes the "\latest\"
        ' match case-insensitive. Either case uses the loading overload that takes no file path.
        ' Otherwise the three fixed file names are read from the chosen folder.
        If (channelId.Trim().Length = 0 OrElse channelId.ToLower().Contains("\latest\")) Then
            tropicalstormWindProjections = Storm.LoadWindProjections(NHCProduct.WindStrenghKts.TropicalStorm, False, -1)
            stormWindProjections = Storm.LoadWindProjections(NHCProduct.WindStrenghKts.StrongTropicalStorm, False, -1)
            hurricaneWindProjections = Storm.LoadWindProjections(NHCProduct.WindStrenghKts.Hurricane, False, -1)
        Else
            tropicalstormWindProjections = Storm.LoadWindProjections(channelId & "\Latest_34k.csv", NHCProduct.WindStrenghKts.TropicalStorm, False, -1, True)
            stormWindProjections = Storm.LoadWindProjections(channelId & "\Latest_50k.csv", NHCProduct.WindStrenghKts.StrongTropicalStorm, False, -1, True)
            hurricaneWindProjections = Storm.LoadWindProjections(channelId & "\Latest_64k.csv", NHCProduct.WindStrenghKts.Hurricane, False, -1, True)
        End If
        ' Slots 0 to 19 are indexed by the same hour index as the projection arrays. They are
        ' filled with empty dictionaries first, so hours that are not processed are empty rather
        ' than Nothing.
        Dim anyAffectedCountiesTS(19) As Dictionary(Of String, Double)
        Dim anyAffectedCountiesST(19) As Dictionary(Of String, Double)
        Dim anyAffectedCountiesHC(19) As Dictionary(Of String, Double)
        For hr As Integer = 0 To 19
            anyAffectedCountiesTS(hr) = New Dictionary(Of String, Double)()
            anyAffectedCountiesST(hr) = New Dictionary(Of String, Double)()
            anyAffectedCountiesHC(hr) = New Dictionary(Of String, Double)()
        Next
        ' A single county collection is reused for all 21 lookups (7 hours times 3 intensities).
        countyCoords = New CountyCoordinatesCollection()
        ' Step -2 visits 19, 17, …, 1, and the Select keeps only 1, 3, 5, 7, 11, 15 and 19. The
        ' interpolation receives 5 and 0.1 as its fixed arguments.
        For hr As Integer = 19 To 1 Step -2
            Select Case hr
                Case 1, 3, 5, 7, 11, 15, 19
                    windProbsByLocation = New Dictionary(Of String, Double)()
                    windProbsAtHour = Storm.InterpolateWindProjectionsForReports(tropicalstormWindProjections(hr), 5, 0.1D)
                    For Each kvp As KeyValuePair(Of ThinkGeo.MapSuite.Core.PointShape, Double) In windProbsAtHour
                        ' The key is the point's Y and X as text, joined by a space. If two points
                        ' give the same text, the first value is kept.
                        If Not windProbsByLocation.ContainsKey(kvp.Key.Y.ToString() & " " & kvp.Key.X.ToString()) Then
                            windProbsByLocation.Add(kvp.Key.Y.ToString() & " " & kvp.Key.X.ToString(), kvp.Value)
                        End If
                    Next
                    ' Replaces the empty dictionary prepared for this hour.
                    anyAffectedCountiesTS(hr) = FindAllCountiesInWindProbsForecast(countyCoords, windProbsByLocation, NHCProduct.WindStrenghKts.TropicalStorm)
            End Select
        Next
        ' Same hour selection and key building for the 50 knot projections.
        For hr As Integer = 19 To 1 Step -2
            Select Case hr
                Case 1, 3, 5, 7, 11, 15, 19
                    windProbsByLocation = New Dictionary(Of String, Double)()
                    windProbsAtHour = Storm.InterpolateWindProjectionsForReports(stormWindProjections(hr), 5, 0.1D)
                    For Each kvp As KeyValuePair(Of ThinkGeo.MapSuite.Core.PointShape, Double) In windProbsAtHour
                        If Not windProbsByLocation.ContainsKey(kvp.Key.Y.ToString() & " " & kvp.Key.X.ToString()) Then
                            windProbsByLocation.Add(kvp.Key.Y.ToString() & " " & kvp.Key.X.ToString(), kvp.Value)
                        End If
                    Next
                    anyAffectedCountiesST(hr) = FindAllCountiesInWindProbsForecast(countyCoords, windProbsByLocation, NHCProduct.WindStrenghKts.StrongTropicalStorm)
            End Select
        Next
        ' Same again for the 64 knot projections.
        For hr As Integer = 19 To 1 Step -2
            Select Case hr
                Case 1, 3, 5, 7, 11, 15, 19
                    windProbsByLocation = New Dictionary(Of String, Double)()
                    windProbsAtHour = Storm.InterpolateWindProjectionsForReports(hurricaneWindProjections(hr), 5, 0.1D)
                    For Each kvp As KeyValuePair(Of ThinkGeo.MapSuite.Core.PointShape, Double) In windProbsAtHour
                        If Not windProbsByLocation.ContainsKey(kvp.Key.Y.ToString() & " " & kvp.Key.X.ToString()) Then
                            windProbsByLocation.Add(kvp.Key.Y.ToString() & " " & kvp.Key.X.ToString(), kvp.Value)
                        End If
                    Next
                    anyAffectedCountiesHC(hr) = FindAllCountiesInWindProbsForecast(countyCoords, windProbsByLocation, NHCProduct.WindStrenghKts.Hurricane)
            End Select
        Next
        ' The grid is filled from the three arrays, where only the seven selected hours hold
        ' results.
        LoadWindProbsAllAffected(theGrid, anyAffectedCountiesTS, anyAffectedCountiesST, anyAffectedCountiesHC)
    End Sub
End Module
