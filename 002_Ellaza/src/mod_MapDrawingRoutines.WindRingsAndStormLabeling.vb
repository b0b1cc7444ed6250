Partial Module mod_MapDrawingRoutines
    Private Sub DrawWindEllipse(ByVal EraseWindEllipse As Boolean)
        'PURPOSE: Draw a Wind 34/50/64 Kt ellipse to represent that associated wind threat
        'If the Forecasr hour overlaps these threats, then the threat ellipse will intersect the hurricane track(s), the FcstEllipse, and partially obsure other plotted weather items. These will
        'draw on the map in order of 34/50/64 kts, at 80% transparency.  
        'If loading a history for a hurricane, the same excersize will be done for all forecast hours in the history
        'Called by NewMapNoScroll and PlotWindThreats routines
        Dim Lcv As Short
        Dim LcvPts As Short
        Dim LastLcvPts As Short
        Dim EllipseColor As Color
        Dim EllipseWidth As Single
        Dim EllipseColorTransparent As Color
        Dim WindLcv As Short

        'Fill the array with latlons to be mapped in order
        Dim EllipsePts(76) As LatLon
        Dim i As Short
        Dim LonShift As Single
        Dim EllipseBrush As SolidBrush
        Dim EllipseBrushTransparent As SolidBrush

        'NEW 3/2003... the brush is NOT filled opaque. Therefore, no ability to let layers shine through each other to some extent.
        'thus, remove the drawpolygon function and just use the drawpolygons
        If Not EraseWindEllipse Then
            Try


                EllipseBrushTransparent = New SolidBrush(Color.FromArgb(120, 255, 255, 255))


                For WindLcv = 1 To 3

                    If WindLcv = 1 Then
                        If MaxWind(FcstHour) >= 50 Then
                            '50 exists... draw it... start at SW quad end
                            LcvPts = 0
                            ' The 34 kt zone is drawn as a donut. The outer 34 kt ring runs 36
                            ' down to 9, then the inner 50 kt ring runs the other way, 9 up to 36
                            ' and on through 1 to 9, then the outer ring finishes 9 down to 0.
                            ' Both rings meet at index 9, so 28 + 28 + 9 + 10 = 75 points land in
                            ' slots 1 to 75. Slot 0 of EllipsePts is never filled.
                            For Lcv = 36 To 9 Step -1
                                LcvPts = LcvPts + 1
                                EllipsePts(LcvPts).Lon = WindEdge34Kt(FcstHour, Lcv).Lon
                                EllipsePts(LcvPts).Lat = WindEdge34Kt(FcstHour, Lcv).Lat
                            Next Lcv

                            '50 kt NE quad
                            For Lcv = 9 To 36
                                LcvPts = LcvPts + 1
                                EllipsePts(LcvPts).Lon = WindEdge50Kt(FcstHour, Lcv).Lon
                                EllipsePts(LcvPts).Lat = WindEdge50Kt(FcstHour, Lcv).Lat
                            Next Lcv

                            '50 kt NW quad
                            For Lcv = 1 To 9
                                LcvPts = LcvPts + 1
                                EllipsePts(LcvPts).Lon = WindEdge50Kt(FcstHour, Lcv).Lon
                                EllipsePts(LcvPts).Lat = WindEdge50Kt(FcstHour, Lcv).Lat
                            Next Lcv

                            '34 kt NNW quad
                            For Lcv = 9 To 0 Step -1
                                LcvPts = LcvPts + 1
                                EllipsePts(LcvPts).Lon = WindEdge34Kt(FcstHour, Lcv).Lon
                                EllipsePts(LcvPts).Lat = WindEdge34Kt(FcstHour, Lcv).Lat
                            Next Lcv
                        ElseIf MaxWind(FcstHour) >= 34 Then
                            '50 not exists, 34 exists, no 64 exists... draw 34
                            LcvPts = 0
                            For Lcv = 36 To 0 Step -1
                                LcvPts = LcvPts + 1
                                EllipsePts(LcvPts).Lon = WindEdge34Kt(FcstHour, Lcv).Lon
                                EllipsePts(LcvPts).Lat = WindEdge34Kt(FcstHour, Lcv).Lat
                            Next Lcv
                        Else
                            'no circle... just use a point
                            LcvPts = 0
                            ' Below the threshold, the zone collapses to three copies of the hour
                            ' 0 forecast position. LcvPts is therefore at least 3 after every
                            ' branch.
                            For Lcv = 2 To 0 Step -1
                                LcvPts = LcvPts + 1
                                EllipsePts(LcvPts).Lon = FcstLon(0)
                                EllipsePts(LcvPts).Lat = FcstLat(0)
                            Next Lcv
                        End If
                    End If

                    If WindLcv = 2 Then
                        '50 Kt ellipse
                        If MaxWind(FcstHour) >= 64 Then
                            LcvPts = 0
                            ' Same donut pattern one level up: the outer 50 kt ring with the 64 kt
                            ' ring traced in reverse inside it. It also totals 75 points and must
                            ' stay within the 0 to 76 bounds of EllipsePts.
                            For Lcv = 36 To 9 Step -1
                                LcvPts = LcvPts + 1
                                EllipsePts(LcvPts).Lon = WindEdge50Kt(FcstHour, Lcv).Lon
                                EllipsePts(LcvPts).Lat = WindEdge50Kt(FcstHour, Lcv).Lat
                            Next Lcv
                            'NE 64 Kt sector
                            For Lcv = 9 To 36
                                LcvPts = LcvPts + 1
                                EllipsePts(LcvPts).Lon = WindEdge64Kt(FcstHour, Lcv).Lon
                                EllipsePts(LcvPts).Lat = WindEdge64Kt(FcstHour, Lcv).Lat
                            Next Lcv
                            'NW 64 Kt sector
                            For Lcv = 1 To 9
                                LcvPts = LcvPts + 1
                                EllipsePts(LcvPts).Lon = WindEdge64Kt(FcstHour, Lcv).Lon
                                EllipsePts(LcvPts).Lat = WindEdge64Kt(FcstHour, Lcv).Lat
                            Next Lcv
                            'W 50 Kt sector
                            For Lcv = 9 To 0 Step -1
                                LcvPts = LcvPts + 1
                                EllipsePts(LcvPts).Lon = WindEdge50Kt(FcstHour, Lcv).Lon
                                EllipsePts(LcvPts).Lat = WindEdge50Kt(FcstHour, Lcv).Lat
                            Next Lcv
                        ElseIf MaxWind(FcstHour) >= 50 Then
                            '64 kt does not exist, 50 exists...draw 50 Kt circle
                            LcvPts = 0
                            For Lcv = 36 To 0 Step -1
                                LcvPts = LcvPts + 1
                                EllipsePts(LcvPts).Lon = WindEdge50Kt(FcstHour, Lcv).Lon
                                EllipsePts(LcvPts).Lat = WindEdge50Kt(FcstHour, Lcv).Lat
                            Next Lcv
                        Else
                            ' 50 kt not exist either... just use a point
                            LcvPts = 0
                            For Lcv = 2 To 0 Step -1
                                LcvPts = LcvPts + 1
                                EllipsePts(LcvPts).Lon = FcstLon(0)
                                EllipsePts(LcvPts).Lat = FcstLat(0)
                            Next Lcv
                        End If
                    End If

                    If WindLcv = 3 Then
                        If MaxWind(FcstHour) >= 64 Then
                            LcvPts = 0
                            For Lcv = 36 To 0 Step -1
                                LcvPts = LcvPts + 1
                                EllipsePts(LcvPts).Lon = WindEdge64Kt(FcstHour, Lcv).Lon
                                EllipsePts(LcvPts).Lat = WindEdge64Kt(FcstHour, Lcv).Lat
                            Next Lcv
                        Else
                            LcvPts = 0
                            For Lcv = 2 To 0 Step -1
                                LcvPts = LcvPts + 1
                                EllipsePts(LcvPts).Lon = FcstLon(0)
                                EllipsePts(LcvPts).Lat = FcstLat(0)
                            Next Lcv
                        End If
                    End If


                    Select Case WindLcv
                        Case 1 'Gold
                            EllipseColor = Current34KtColor
                        Case 2 'Red
                            EllipseColor = Current50KtColor
                        Case 3 'Magenta
                            EllipseColor = Current64KtColor
                    End Select
                    ' Fill alpha 80 of 255, about 31% opaque, so overlapping zones and the track
                    ' show through.
                    EllipseColorTransparent = Color.FromArgb(80, EllipseColor)
                    ' Alpha 0 makes the outline colour fully transparent, so only the fill is
                    ' seen.
                    EllipseColor = Color.FromArgb(0, EllipseColor)


                    If LcvPts = 0 Then
                        ' no ellipse satisfying criteria to be drawn
                    Else


                        For LastLcvPts = 1 To LcvPts
                        Next LastLcvPts


                        'added 6/6/2013
                        EllipseBrushTransparent.Dispose()
                        EllipseBrushTransparent = New SolidBrush(EllipseColorTransparent)

                        ' This flag is what the erase branch checks. It stays set until an erase
                        ' call clears it.
                        AnalyzedStorm_DisplayedItems.WindDonutEllipse = True
                    End If



                Next WindLcv

                'added 11/24/2015 - write  out steotype file if requested
                If Not GISFileToWrite = "" And GISExportFieldType = 4 Then
                    ' 37 slots, but only 0 to 35 are filled, from edge indices 1 to 36, and 36 is
                    ' passed as the count. The same buffer is fully rewritten for each ring.
                    Dim FinalLatLons(36) As LatLon
                    For i = 0 To 35
                        FinalLatLons(i).Lat = WindEdge34Kt(FcstHour, i + 1).Lat
                        FinalLatLons(i).Lon = WindEdge34Kt(FcstHour, i + 1).Lon
                    Next i
                    ' Rings are written in order 34, 50, 64, stopping at the first threshold
                    ' MaxWind does not reach. The fifth argument is True only on the last write
                    ' made for this hour. The fourth is True only for the 64 kt ring. The codes
                    ' "39", "58" and "74" are passed as they stand.
                    If MaxWind(FcstHour) < 50 Then
                        WriteGISToFile(FinalLatLons, 36, "39", False, True)
                        Exit Sub
                    Else
                        WriteGISToFile(FinalLatLons, 36, "39", False, False)
                        For i = 0 To 35
                            FinalLatLons(i).Lat = WindEdge50Kt(FcstHour, i + 1).Lat
                            FinalLatLons(i).Lon = WindEdge50Kt(FcstHour, i + 1).Lon
                        Next i
                        If MaxWind(FcstHour) < 64 Then
                            WriteGISToFile(FinalLatLons, 36, "58", False, True)
                            Exit Sub
                        End If
                        WriteGISToFile(FinalLatLons, 36, "58", False, False)
                        For i = 0 To 35
                            FinalLatLons(i).Lat = WindEdge64Kt(FcstHour, i + 1).Lat
                            FinalLatLons(i).Lon = WindEdge64Kt(FcstHour, i + 1).Lon
                        Next i
                        WriteGISToFile(FinalLatLons, 36, "74", True, True)
                    End If

                End If
            Catch ex As Exception
                ' Any failure, including one in the export, ends up here. Zones handled before the
                ' failure keep the shown flag.
                TimedAlert("There was an error generated in DrawWindEllipses routine")
            Finally
                If EllipseBrushTransparent IsNot Nothing Then EllipseBrushTransparent.Dispose()
            End Try


        Else
            Try
                'erase the wind ellipse
                If AnalyzedStorm_DisplayedItems.WindDonutEllipse Then
                    For WindLcv = 1 To 3
                    Next WindLcv
                End If

                ' Cleared even if it was never set. Errors in the erase branch are swallowed with
                ' no alert.
                AnalyzedStorm_DisplayedItems.WindDonutEllipse = False
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Unlike DrawWindEllipse, every pass fills the full ring for 34, 50 and 64 kt whether or not
    ''' MaxWind reaches that threshold. No donut cut-out is made.
    ''' </summary>
    Private Sub DrawWindRings(ByVal PlotWidth As Single, ByVal EraseWindRings As Boolean)
        'PURPOSE: Draw a Wind 34 or 50 or 64 Kt ellipse
        'to represent that associated wind threat
        'If the Forecast hour overlaps these threats, then the threat ellipse will intersect the hurricane track(s), the FcstEllipse, and partially obscure other plotted weather items. 
        'These will draw on the map in order of 34/50/64 kts
        Dim Lcv As Short
        Dim FirstLcvPts As Short
        Dim LcvPts As Short
        Dim LastLcvPts As Short
        Dim EllipseColor As Color
        Dim EllipseWidth As Single
        Dim EllipseColorTransparent As Color
        Dim WindLcv As Short

        'Fill the array with latlons to be mapped in order
        Dim EllipsePts(36) As LatLon
        Dim i As Short
        Dim LonShift As Single
        Dim EllipseBrush As SolidBrush
        Dim EllipseBrushTransparent As SolidBrush

        'NEW 3/2003... the brush is NOT filled opaque. Therefore, no ability to let layers shine through each other to some extent.
        'thus, remove the drawpolygon function and just use the drawpolygons

        If Not EraseWindRings Then
            Try
                EllipseBrushTransparent = New SolidBrush(Color.FromArgb(120, 255, 255, 255))

                For WindLcv = 1 To 3
                    '34 = 1, 50 = 2, 64 = 3
                    For Lcv = 35 To 0 Step -1
                        If (WindLcv = 1) Then
                            ' Edge index Lcv + 1 lands in slot Lcv, so edge points 1 to 36 fill
                            ' slots 0 to 35.
                            EllipsePts(Lcv).Lon = WindEdge34Kt(FcstHour, Lcv + 1).Lon
                            EllipsePts(Lcv).Lat = WindEdge34Kt(FcstHour, Lcv + 1).Lat
                        End If
                        If (WindLcv = 2) Then
                            EllipsePts(Lcv).Lon = WindEdge50Kt(FcstHour, Lcv + 1).Lon
                            EllipsePts(Lcv).Lat = WindEdge50Kt(FcstHour, Lcv + 1).Lat
                        End If
                        If (WindLcv = 3) Then
                            EllipsePts(Lcv).Lon = WindEdge64Kt(FcstHour, Lcv + 1).Lon
                            EllipsePts(Lcv).Lat = WindEdge64Kt(FcstHour, Lcv + 1).Lat
                        End If
                    Next Lcv
                    'link last and first pt together
                    EllipsePts(36).Lon = EllipsePts(0).Lon
                    EllipsePts(36).Lat = EllipsePts(0).Lat

                    Select Case WindLcv
                        Case 1 'Gold
                            EllipseColor = Current34KtColor
                        Case 2 'Red
                            EllipseColor = Current50KtColor
                        Case 3 'Magenta
                            EllipseColor = Current64KtColor
                    End Select

                    For LcvPts = 1 To 36
                    Next LcvPts


                    'added 6/6/2013
                    AnalyzedStorm_DisplayedItems.WindRingEllipse = True

                Next WindLcv

                'added 11/24/2015 - write  out steotype file if requested
                If Not GISFileToWrite = "" And GISExportFieldType = 4 Then
                    Dim FinalLatLons(36) As LatLon
                    For i = 0 To 35
                        FinalLatLons(i).Lat = WindEdge34Kt(FcstHour, i + 1).Lat
                        FinalLatLons(i).Lon = WindEdge34Kt(FcstHour, i + 1).Lon
                    Next i
                    If MaxWind(FcstHour) < 50 Then
                        WriteGISToFile(FinalLatLons, 36, "39", False, True)
                        Exit Sub
                    Else
                        WriteGISToFile(FinalLatLons, 36, "39", False, False)
                        For i = 0 To 35
                            FinalLatLons(i).Lat = WindEdge50Kt(FcstHour, i + 1).Lat
                            FinalLatLons(i).Lon = WindEdge50Kt(FcstHour, i + 1).Lon
                        Next i
                        If MaxWind(FcstHour) < 64 Then
                            WriteGISToFile(FinalLatLons, 36, "58", False, True)
                            Exit Sub
                        End If
                        WriteGISToFile(FinalLatLons, 36, "58", False, False)
                        For i = 0 To 35
                            FinalLatLons(i).Lat = WindEdge64Kt(FcstHour, i + 1).Lat
                            FinalLatLons(i).Lon = WindEdge64Kt(FcstHour, i + 1).Lon
                        Next i
                        WriteGISToFile(FinalLatLons, 36, "74", True, True)
                    End If

                End If
            Catch ex As Exception
                TimedAlert("There was an error generated in DrawWindRings routine")
            Finally
                If EllipseBrushTransparent IsNot Nothing Then EllipseBrushTransparent.Dispose()
            End Try

        Else
            Try
                'erase the wind Rings
                If AnalyzedStorm_DisplayedItems.WindRingEllipse Then
                    For WindLcv = 1 To 3
                    Next WindLcv
                End If

                AnalyzedStorm_DisplayedItems.WindRingEllipse = False
            Catch ex As Exception
            End Try
        End If
    End Sub
    Private Sub GetActiveStormLabeling(ByVal StormNum As Short, ByVal AdvyIndex As Short, ByRef SmallLabel As String, ByRef LargeLabel As String)
        ' ================================================================================
        ' PURPOSE: This sub gives the caller the ability to call in indexes of active storms
        ' By passing in the current Storm #, and Advisory # for that storm, this sub
        ' returns the details for the condition of the storm at that advisory cycle 
        ' for display as label components and as text strings depicting condition/location
        ' SYNTAX: call GetActiveStormLabeling(CurrentStorm, AdvyRef,SmallLabel,LargeLabel)
        ' RECEIVES: Index of current storm in active storms
        ' Index of current advisory for that storm
        ' RETURNS: Letter referencing this active storm,
        ' Cat #, MaxWind, Press, FwdSpd from that particular advisory to array
        ' Comments Created 2/10/2009
        ' ================================================================================
        Dim StrmType As String = ""
        Dim Letter As String
        Dim LetterPl As String
        Dim AdvyNum As String
        Dim DateTime As String
        Dim DateTimeLabel As String
        Dim MaxWnd As Short
        Dim MaxWndCat As Short
        Dim MaxWndkt As String
        Dim MaxWndmph As String
        Dim ForeSpeed As String
        Dim ForeSped As String
        Dim ForeDir As String
        'Determine Other Storm Characteristics
        Dim CurrentTk As Single
        Dim latStr As String
        Dim lonStr As String
        Letter = "blank"
        AdvyNum = "0"
        DateTime = "0/0/0"
        MaxWnd = 0
        MaxWndkt = "0"
        MaxWndmph = "0"
        ForeSped = "0"
        latStr = "0.0N"
        lonStr = "0.0W"
        Try
            StrmType = StormStats(StormNum).StormType
            'calculate Letter
            Letter = Mid$(StormStats(StormNum).StormName, 1, 1) + LCase$(Mid$(StormStats(StormNum).StormName, 2, Len(StormStats(StormNum).StormName) - 1))
            ' SmallLabel is set here, ahead of the risky steps. If a later step throws, the caller
            ' gets the new SmallLabel but its old LargeLabel.
            SmallLabel = Letter

            'get public advisory stats for concatenation
            AdvyNum = AdvisoryStats(StormNum, AdvyIndex).AdvisoryNumber
            DateTime = AdvisoryStats(StormNum, AdvyIndex).DateTimeZ
            DateTimeLabel = " "
            ' DateTimeLabel starts as one space. Whatever is in it after this call becomes the
            ' second line of LargeLabel.
            GetDateTimeConversion(DateTime, DateTimeLabel)
            MaxWnd = AdvisoryStats(StormNum, AdvyIndex).MaxWindKts
            MaxWndkt = Str(MaxWnd) + "kt" 'short description
            ' 1.1508 mph per knot. 100 kt gives CInt(115.08) = 115. CInt rounds halves to even.
            ' Str puts a leading space before a positive number, so the result is " 115mph".
            MaxWndmph = Str(CInt(MaxWnd * 1.1508)) + "mph" 'short description
            MaxWndCat = StormCat(MaxWnd)


            'Determine Lat/Lon Labeling
            latStr = Str(AdvisoryStats(StormNum, AdvyIndex).PastPoints.Lat) & "N"
            If AdvisoryStats(StormNum, AdvyIndex).PastPoints.Lat < 0 Then
                ' Str would print a minus sign, so the sign is flipped and the hemisphere becomes
                ' S: -12.5 gives " 12.5S".
                latStr = Str(-AdvisoryStats(StormNum, AdvyIndex).PastPoints.Lat) & "S"
            End If
            'TEST FOR LONGITUDES CROSSING THE DATELINE AND TONGUEING OUT TO THE WEST!!!
            lonStr = Str(AdvisoryStats(StormNum, AdvyIndex).PastPoints.Lon) & "W"
            ' Longitudes are held as degrees west, 0 to 360. Past 180 they are shown as east: 200
            ' gives " 160E".
            If AdvisoryStats(StormNum, AdvyIndex).PastPoints.Lon > 180 Then
                lonStr = Str(360 - AdvisoryStats(StormNum, AdvyIndex).PastPoints.Lon) & "E"
            End If

            ' LargeLabel is built only after every value is ready. An exception anywhere above
            ' leaves the caller's string untouched.
            LargeLabel = StrmType + " " + Letter + " Advy " + AdvyNum + vbCrLf + DateTimeLabel
            LargeLabel = LargeLabel + vbCrLf + "Lat" + latStr + " " + lonStr + vbCrLf
            LargeLabel = LargeLabel + "Wind " + MaxWndmph + " Cat" + Str(MaxWndCat)

        Catch ex As Exception
            TimedAlert("There was an error generated in GetActiveStormLabeling")
        End Try

    End Sub
    Private Sub GetAdvyStatsThisHour(ByVal FHour As Short, ByRef FinalLabel As String)
        Dim AdvyType As String = ""

        ' Type codes 3, 4 and 5 become suffixes A, B and C. Any other code adds no suffix.
        Select Case Advisory1(CurrentStormThisRecord).AdvyType
            Case 3
                AdvyType = "A"
            Case 4
                AdvyType = "B"
            Case 5
                AdvyType = "C"
        End Select


        Dim ThisDay, ThisDate, ThisTime As String
        ThisDay = ""
        ThisDate = ""
        ThisTime = ""
        GetShortDayDate(CShort(FHour), ThisDay, ThisDate, ThisTime)
        ' Pads to two digits, keeping only the last two: 7 gives "07", 112 gives "12". LTrim
        ' removes the leading space Str adds.
        AdvisoryLabelComponents.AdvyNum = "Advy# " + Right$("00" + LTrim(Str(Advisory1(CurrentStormThisRecord).AdvyNumber)), 2) + AdvyType + " "
        AdvisoryLabelComponents.DayOfWk = ThisDay + " "
        AdvisoryLabelComponents.ThisDate = ThisDate + " "
        AdvisoryLabelComponents.ThisTime = ThisTime + " "
        If AdvisoryLabelsWanted.SpeedsInMPH Then
            AdvisoryLabelComponents.MaxWnd = LTrim(Str(MaxPublicWindMPH(MaxWind(FHour)))) + "mph "
        Else
            AdvisoryLabelComponents.MaxWnd = LTrim(Str(MaxWind(FHour))) + "kt "
        End If
        AdvisoryLabelComponents.SSCat = "SSCat" + Str(StormCat(MaxWind(FHour))) + " "
        ' Pressure exists only for hour 0. At other hours the piece is empty, so the label has no
        ' pressure even when it is wanted.
        If FHour = 0 Then
            AdvisoryLabelComponents.Press = Str(Advisory1(CurrentStormThisRecord).AdvyPress) + "mb "
        Else
            AdvisoryLabelComponents.Press = ""
        End If
        If AdvisoryLabelsWanted.SpeedsInMPH Then
            ' 10 kt is 11.508 mph, which CInt makes 12. With the "##" format a speed of 0 prints
            ' as nothing, giving "movg mph ".
            AdvisoryLabelComponents.FwdSpd = "movg " + Format(CInt(StormSpeed(FHour) * 1.1508), "##") + "mph "
        Else
            AdvisoryLabelComponents.FwdSpd = "movg " + Format(CInt(StormSpeed(FHour)), "##") + "kt "
        End If
        ' The pieces always join in this fixed order. Each one ends in a space, so the label keeps
        ' a trailing space.
        FinalLabel = ""
        If AdvisoryLabelsWanted.TextAdvisoryNumber Then FinalLabel = FinalLabel + AdvisoryLabelComponents.AdvyNum
        If AdvisoryLabelsWanted.TextDayOfWeek Then FinalLabel = FinalLabel + AdvisoryLabelComponents.DayOfWk
        If AdvisoryLabelsWanted.TextDate Then FinalLabel = FinalLabel + AdvisoryLabelComponents.ThisDate
        If AdvisoryLabelsWanted.TextTime Then FinalLabel = FinalLabel + AdvisoryLabelComponents.ThisTime
        If AdvisoryLabelsWanted.TextMaxWind Then FinalLabel = FinalLabel + AdvisoryLabelComponents.MaxWnd
        If AdvisoryLabelsWanted.TextSSCat Then FinalLabel = FinalLabel + AdvisoryLabelComponents.SSCat
        If AdvisoryLabelsWanted.TextPressure Then FinalLabel = FinalLabel + AdvisoryLabelComponents.Press
        If AdvisoryLabelsWanted.TextFwdSpeed Then FinalLabel = FinalLabel + AdvisoryLabelComponents.FwdSpd


    End Sub
    Private Sub GetAnalyzedStormLabeling(ByVal StormNum As Short, ByVal AdvyIndex As Short, ByRef SmallLabel As String, ByRef LargeLabel As String)
        ' ================================================================================
        ' PURPOSE: This sub gives the caller the ability to call in indexes of the analyzed storms
        ' By passing in the advisory # for that storm, this sub
        ' returns the details for the condition of the storm at that advisory cycle 
        ' for display as label components and as text strings depicting condition/location
        ' SYNTAX: call GetActiveStormLabeling(CurrentStorm, AdvyRef,SmallLabel,LargeLabel)
        ' RECEIVES:  Index of current storm in active storms
        ' Index of current advisory for that storm
        ' RETURNS:   Letter referencing this active storm,
        ' Cat #, MaxWind, Press, FwdSpd from that particular advisory to array
        ' Comments Created 2/10/2009
        ' ================================================================================
        Dim StrmType As String = ""
        Dim Letter As String
        Dim LetterPl As String
        Dim AdvyNum As String
        Dim DateTime As String
        Dim MaxWnd As Short
        Dim MaxWndCat As Short
        Dim MaxWndkt As String
        Dim MaxWndmph As String
        Dim ForeSpeed As String
        Dim ForeSped As String
        Dim ForeDir As String
        'Determine Other Storm Characteristics
        Dim CurrentTk As Single
        Dim latStr As String
        Dim lonStr As String
        Letter = "blank"
        AdvyNum = "0"
        DateTime = "0/0/0"
        MaxWnd = 0
        MaxWndkt = "0"
        MaxWndmph = "0"
        ForeSped = "0"
        latStr = "0.0N"
        lonStr = "0.0W"
        Try
            ' The type comes from the active table or the archive table, depending on
            ' PlotIsForActives. StormNum must be valid for whichever table is used.
            If PlotIsForActives Then
                StrmType = StormStats(StormNum).StormType
            Else
                StrmType = ArchiveStormStats(StormNum).StormType
            End If
            'calculate Letter
            Letter = Mid$(Advisory1(1).StormName, 1, 1) + LCase$(Mid$(Advisory1(1).StormName, 2, Len(Advisory1(1).StormName) - 1))
            SmallLabel = Letter

            'get public advisory stats for concatenation
            AdvyNum = CStr(Advisory1(AdvyIndex).AdvyNumber)
            DateTime = Advisory1(AdvyIndex).AdvyDateTimeZString
            GetDateTimeConversion(DateTime, " ")
            ' The time shown is that of the current forecast hour, not the advisory time read
            ' above.
            DateTime = FcstHourDateTimeString(FcstHour)

            ' Wind and position come from the FcstHour arrays. AdvyIndex only chooses the number,
            ' suffix and advisory time.
            MaxWnd = MaxWind(FcstHour)
            MaxWndkt = Str(MaxWnd) + "kt" 'short description
            MaxWndmph = Str(CInt(MaxWnd * 1.1508)) + "mph" 'short description
            MaxWndCat = StormCat(MaxWnd)


            'Determine Lat/Lon Labeling
            latStr = Format$(FcstLat(FcstHour), "##.#") + " N"
            If FcstLat(FcstHour) < 0 Then
                latStr = Format$(-FcstLat(FcstHour), "##.#") + " S"
            End If
            'TEST FOR LONGITUDES CROSSING THE DATELINE AND TONGUEING OUT TO THE WEST!!!
            lonStr = Format$(FcstLon(FcstHour), "###.#") + " W"
            If FcstLon(FcstHour) > 180 Then
                ' Degrees west past 180 are shown as east: 280 gives "80 E".
                lonStr = Format$(360 - FcstLon(FcstHour), "###.#") + " E"
            End If

            LargeLabel = StrmType + " " + Letter + " Advy " + AdvyNum + Advisory1(AdvyIndex).AdvySuffix + vbCrLf + DateTime
            LargeLabel = LargeLabel + vbCrLf + latStr + " " + lonStr + vbCrLf
            LargeLabel = LargeLabel + "Wind " + MaxWndmph + " Cat" + Str(MaxWndCat)

        Catch ex As Exception
            TimedAlert("There was an error generated in GetAnalyzedStormLabeling")
        End Try

    End Sub


    
End Module
