' Fills report grid rows with text and threshold-based row colors, and computes per-county storm
' statistics in the shared EdgeCoordsArray from the hourly forecast track (FcstLat/FcstLon) and
' the 34/50/64 kt wind-edge tables. ComputeClosestApch finds each county's nearest approach
' distance, hour and bearing. ComputeEffects derives wind begin and end hours and the peak wind
' per threshold, and ComputeErrorSwathStats widens the closest-approach hour into an
' earliest/latest window. ComputeClosestApch and ComputeErrorSwathStats both write ClosestHr, so
' whichever runs later decides its value. All three measure distance in degrees of latitude after
' scaling longitude by LonToLatRatio, and report any exception through TimedAlert instead of
' rethrowing.
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.BorderStyle
Imports Syncfusion.GridExcelConverter
Imports System.Drawing
Partial Module mod_ReportsGraph
  ''' <summary>
  ''' Writes the text, then colors the whole row through DefaultCellStyle, so every cell in the row
  ''' shares the category color. Categories 1 to 3 pick the possible, likely and imminent colors,
  ''' and any other value, including 0, falls back to the possible color.
  ''' </summary>
  Private Sub PutFloodOnGrid(ByVal ThisGrid As Windows.Forms.DataGridView, ByVal ThisRow As Short, ByVal ThisCat As Short, ByVal ThisCol As Short, ByVal Text As String)
    ThisGrid.Rows(ThisRow).Cells(ThisCol).Value = Text
    Select Case ThisCat
      Case 1 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.FLOODS_POSSIBLE_COLOR)
      Case 2 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.FLOODS_LIKELY_COLOR)
      Case 3 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.FLOODS_IMMINENT_COLOR)
      Case Else : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.FLOODS_POSSIBLE_COLOR)
    End Select
  End Sub

  ''' <summary>
  ''' Unlike PutFloodOnGrid, the colors are applied before the cell value is written. Values 1 and 2
  ''' get light cyan and light yellow, 3 through 6 get white text on red, and anything else, such as
  ''' 0 or 7, gets HurrevacListColor.
  ''' </summary>
  Private Sub PutMEOWOnGrid(ByVal ThisGrid As Windows.Forms.DataGridView, ByVal MaxMEOWHere As Short, ByVal ThisRow As Short, ByVal ThisCol As Short, ByVal Text As String)
    Select Case MaxMEOWHere
      Case 1 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = Color.LightCyan
      Case 2 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = Color.LightYellow
      Case 3, 4, 5, 6 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.White : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = Color.Red
      Case Else : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = HurrevacListColor
    End Select
    ThisGrid.Rows(ThisRow).Cells(ThisCol).Value = Text
  End Sub

  ''' <summary>
  ''' Matches only the exact values 34, 50 and 64, so a wind of 45 gets HurrevacListColor rather
  ''' than the 34 kt cyan.
  ''' </summary>
  Private Sub PutOnGrid(ByVal ThisGrid As Windows.Forms.DataGridView, ByVal MaxWindHere As Short, ByVal ThisRow As Short, ByVal ThisCol As Short, ByVal Text As String)
    Select Case MaxWindHere
      Case 34 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = Color.Cyan
      Case 50 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = Color.Yellow
      Case 64 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.White : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = Color.Red
      Case Else : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = HurrevacListColor
    End Select
    ThisGrid.Rows(ThisRow).Cells(ThisCol).Value = Text
  End Sub

  Private Sub PutRainfallOnGrid(ByVal ThisGrid As Windows.Forms.DataGridView, ByVal RainfallTotal As Short, ByVal ThisRow As Short, ByVal ThisCol As Short, ByVal Text As String)
    ' Only a write to column 4 recolors the row; writes to other columns keep whatever row style
    ' is already set.
    If ThisCol = 4 Then
      Select Case RainfallTotal
        ' Buckets are tested in order: a total of 30 fails <=1 and <25 and lands in <50, giving
        ' RAIN_25_COLOR with white text. A total of 0 or below gets RAIN_01_COLOR, and 900 or more
        ' gets RAIN_900_COLOR.
        Case Is <= 1 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.RAIN_01_COLOR)
        Case Is < 25 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.RAIN_10_COLOR)
        Case Is < 50 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.White : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.RAIN_25_COLOR)
        Case Is < 100 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.White : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.RAIN_50_COLOR)
        Case Is < 150 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.White : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.RAIN_100_COLOR)
        Case Is < 200 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.White : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.RAIN_150_COLOR)
        Case Is < 300 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.White : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.RAIN_200_COLOR)
        Case Is < 400 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.White : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.RAIN_300_COLOR)
        Case Is < 500 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.White : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.RAIN_400_COLOR)
        Case Is < 600 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.White : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.RAIN_500_COLOR)
        Case Is < 700 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.White : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.RAIN_600_COLOR)
        Case Is < 800 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.RAIN_700_COLOR)
        Case Is < 900 : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.RAIN_800_COLOR)
        Case Else : ThisGrid.Rows(ThisRow).DefaultCellStyle.ForeColor = Color.Black : ThisGrid.Rows(ThisRow).DefaultCellStyle.BackColor = mapDraw_ThinkGeoV6.WindowsColorFromThinkGeoColor(mapDraw_ThinkGeoV6.RAIN_900_COLOR)
      End Select
    End If
    ThisGrid.Rows(ThisRow).Cells(ThisCol).Value = Text
  End Sub

  ''' <summary>
  ''' With CountyNumber -1 this walks every county from index 0 to NumCountiesWithWindsComputed - 1
  ''' through the Get_Next_County label; any other value processes only that county and returns. For
  ''' each county it keeps the forecast position and edge point with the smallest separation, and
  ''' stores that distance, hour and bearing.
  ''' </summary>
  Private Sub ComputeClosestApch(ByVal CountyNumber As Short)
    Try
      Dim LatDiff As Single, LonDiff As Single, TotDist As Single, AngleRatio As Single, Azimuth As Short
      Dim GivenLat As Single, GivenLon As Single, AzDir As String, ThreatToCounty As Short, HoursToCheck As Short
      ThreatToCounty = 0 : Azimuth = 0 : AzDir = ""
      Dim CurIndex As Short, CurSeg As Short, CurHour As Short, MinDist As Single, ThisDist As Single
      Dim CountyStartIndex As Short, CountyStopIndex As Short, CountyCheckIndex As Short
      Dim NewLat As Single, NewLon As Single, OldLat As Single, OldLon As Single
      ' Scans hours 0 to 72, or 0 to 120 when a five-day forecast is present, so FcstLat and
      ' FcstLon must hold that many entries.
      If Has5DayFcst = False Then
        HoursToCheck = 72
      Else
        HoursToCheck = 120
      End If
      ' Single-county mode jumps past the counter setup straight into the per-county body.
      If CountyNumber <> -1 Then CountyCheckIndex = CountyNumber : GoTo We_Loop_Back_Here
      CountyStopIndex = -1
Get_Next_County:
      CountyStopIndex = CountyStopIndex + 1
      CountyCheckIndex = CountyStopIndex
We_Loop_Back_Here:
      ' MinDist is reset for each county, so each county's results come only from its own minimum.
      MinDist = 10000.0F
      For CurHour = 0 To HoursToCheck
        ' GetLonLatRatio is called with this hour's latitude before LonToLatRatio is read below.
        Call GetLonLatRatio(FcstLat(CurHour))
        For CurSeg = 0 To 4
          GivenLat = EdgeCoordsArray(CountyCheckIndex).Lat(CurSeg)
          GivenLon = EdgeCoordsArray(CountyCheckIndex).Lon(CurSeg)
          LatDiff = Math.Abs(FcstLat(CurHour) - GivenLat)
          LonDiff = Math.Abs(FcstLon(CurHour) - GivenLon) * LonToLatRatio
          ' Avoids dividing by zero in the Atan. With 0.0001 the angle is almost 90 degrees, and
          ' the distance comes out close to LatDiff.
          If LonDiff = 0.0F Then LonDiff = 0.0001
          ' LonDiff / Cos(Atan(LatDiff / LonDiff)) equals the hypotenuse. With LatDiff 0.3 and
          ' LonDiff 0.4, Atan(0.75) is about 0.6435, its cosine is 0.8 and ThisDist is 0.5
          ' degrees.
          AngleRatio = Math.Atan(LatDiff / LonDiff)
          TotDist = Math.Cos(AngleRatio)
          ThisDist = LonDiff / TotDist
          If ThisDist < MinDist Then
            MinDist = ThisDist
            ' Degrees of latitude times 60 gives nautical miles, so 0.5 becomes 30; CShort rounds
            ' to the nearest whole number.
            EdgeCoordsArray(CountyCheckIndex).MinDistance = CShort(MinDist * 60)
            EdgeCoordsArray(CountyCheckIndex).ClosestHr = CurHour
            ComputeAzimuth(GivenLat, GivenLon, Math.Abs(FcstLat(CurHour)), Math.Abs(FcstLon(CurHour)), Azimuth, AzDir)
            ' Builds a six-character field: the bearing right-aligned in three characters, then
            ' the direction in three. An Azimuth of 45 with AzDir "NE" gives " 45 NE". LTrim drops
            ' the leading space that Str adds for positive numbers.
            EdgeCoordsArray(CountyCheckIndex).ClosestDirection = Right("   " + LTrim(Str(Azimuth)), 3) + Right("   " + Trim(AzDir), 3)
          End If
        Next
      Next
      If CountyNumber <> -1 Then Exit Sub
      ' An exception anywhere stops the walk, so later counties keep their previous values.
      If CountyStopIndex < NumCountiesWithWindsComputed - 1 Then GoTo Get_Next_County
    Catch ex As Exception
      TimedAlert("There was an error generated in ComputeClosestApch routine")
    End Try
  End Sub
  ''' <summary>
  ''' For each hour 0 to 72 and each threshold (34, 50, 64 kt), decides whether each county lies
  ''' inside that wind field. It records the first hour in, the first hour out after that, and the
  ''' strongest wind seen. Hour 73, one past the last hour scanned, marks a begin or end hour that
  ''' was never found.
  ''' </summary>
  Private Sub ComputeEffects()
    Dim DistToCheck As Short, AzDir As String, Azimuth As Short, TotDist As Single, AngleRatio As Single
    Dim CurHour As Short, CurSeg As Short
    Dim MaxMeow As Short, ThisMeow As Short
    Dim AngleDiffer As Single, StartAngle As Single, EndAngle As Single, LatDiff As Single, LonDiff As Single
    Dim AngleToUse As Single, ClosestDist As Single, MinDist As Single, ThisLat As Single, ThisLon As Single
    Dim NewLat As Single, NewLon As Single, OldLat As Single, OldLon As Single, CycleMode As Short
    Dim MeowHere As Boolean, WindHere As Boolean, CurVal As Single
    Dim ThisDist As Single, EdgeDist As Single, CurLonLatIndex As Short, MaxWind As Short, MaxDir As Short
    Try
      ' These three counters are only reset here.
      CountiesWith34Kt = 0 : CountiesWith50Kt = 0 : CountiesWith64Kt = 0
      For CurSeg = 0 To NumCountiesWithWindsComputed - 1
        EdgeCoordsArray(CurSeg).BeginHour34Kt = 73
        EdgeCoordsArray(CurSeg).EndHour34Kt = 73
        EdgeCoordsArray(CurSeg).BeginHour50Kt = 73
        EdgeCoordsArray(CurSeg).EndHour50Kt = 73
        EdgeCoordsArray(CurSeg).BeginHour64Kt = 73
        EdgeCoordsArray(CurSeg).EndHour64Kt = 73
        EdgeCoordsArray(CurSeg).MaxWindSpd = 0
      Next

      ' Always scans to hour 72, even when a five-day forecast exists.
      For CurHour = 0 To 72
        For CycleMode = 1 To 3
          Select Case CycleMode
            ' The search box narrows as the threshold rises: 8, 5 and 3 degrees.
            Case 1 : DistToCheck = 8
            Case 2 : DistToCheck = 5
            Case 3 : DistToCheck = 3
          End Select
          For CurSeg = 0 To NumCountiesWithWindsComputed - 1
            ' When local-area timing is on, only default counties are processed.
            If WindTimingLocalAreas = True AndAlso EdgeCoordsArray(CurSeg).DefaultCounty = False Then Continue For
            MeowHere = False : WindHere = False : MaxMeow = 999
            ' A quick prefilter on edge point 1 against the storm center. Counties outside the box
            ' skip both the begin and the end updates for this hour and threshold.
            If Math.Abs(EdgeCoordsArray(CurSeg).Lat(1) - FcstLat(CurHour)) > DistToCheck Then GoTo Get_Next_County
            If Math.Abs(EdgeCoordsArray(CurSeg).Lon(1) - FcstLon(CurHour)) > DistToCheck Then GoTo Get_Next_County
            ClosestDist = 10000.0F
            For CurLonLatIndex = 0 To 4
              ThisLat = EdgeCoordsArray(CurSeg).Lat(CurLonLatIndex)
              ThisLon = EdgeCoordsArray(CurSeg).Lon(CurLonLatIndex)
              NewLat = ThisLat : NewLon = ThisLon
              OldLat = NewLat - FcstLat(CurHour)
              OldLon = NewLon - FcstLon(CurHour)
              ' The ratio is taken at the mean latitude of the storm center and this edge point.
              AngleToUse = (FcstLat(CurHour) + NewLat) / 2
              Call GetLonLatRatio(AngleToUse)
              If OldLon = 0.0F Then OldLon = 0.1
              ' Converts the center-to-point offset into a 10-degree sector index from 1 to 36 for
              ' the wind-edge tables. Due east gives 90, then 9, then 27. Due north (OldLon forced
              ' to 0.1) gives 180, then 36. Due south gives about 0, then 18. Due west gives 270,
              ' 27 and 45, wrapped to 9. CInt rounds half to even, so 13.5 becomes 14.
              If OldLon < 0.0F Then StartAngle = 270 Else StartAngle = 90
              AngleDiffer = StartAngle + Math.Atan(OldLat / OldLon) * 180 / PI
              AngleDiffer = CInt(AngleDiffer / 10)
              AngleDiffer = AngleDiffer + 18
              If AngleDiffer > 36 Then AngleDiffer = AngleDiffer - 36
              Select Case CycleMode
                ' The distance from the center to this threshold's wind edge in that sector is the
                ' wind radius on the county's side.
                Case 1 : LatDiff = Math.Abs(WindEdge34Kt(CurHour, AngleDiffer).Lat - FcstLat(CurHour)) : LonDiff = Math.Abs(WindEdge34Kt(CurHour, AngleDiffer).Lon - FcstLon(CurHour)) * LonToLatRatio
                Case 2 : LatDiff = Math.Abs(WindEdge50Kt(CurHour, AngleDiffer).Lat - FcstLat(CurHour)) : LonDiff = Math.Abs(WindEdge50Kt(CurHour, AngleDiffer).Lon - FcstLon(CurHour)) * LonToLatRatio
                Case 3 : LatDiff = Math.Abs(WindEdge64Kt(CurHour, AngleDiffer).Lat - FcstLat(CurHour)) : LonDiff = Math.Abs(WindEdge64Kt(CurHour, AngleDiffer).Lon - FcstLon(CurHour)) * LonToLatRatio
              End Select
              If LonDiff = 0.0F Then LonDiff = 0.0001
              AngleRatio = Math.Atan(LatDiff / LonDiff)
              TotDist = Math.Cos(AngleRatio)
              EdgeDist = LonDiff / TotDist
              ' An edge closer than 0.0833 degrees (about 5 nautical miles) ends the scan of this
              ' county's points for this hour. Flags set by earlier points still apply.
              If EdgeDist < 0.0833 Then
                Exit For
              End If
              ' The sector of point 0 is the reference. A later point whose sector differs by 15
              ' to 21 (150 to 210 degrees) lies on the opposite side of the center, so the county
              ' is counted as under the wind at distance 0.
              If CurLonLatIndex = 0 Then MaxMeow = Int(AngleDiffer)
              ThisMeow = Int(AngleDiffer)
              If Math.Abs(MaxMeow - ThisMeow) >= 15 And Math.Abs(MaxMeow - ThisMeow) <= 21 Then MeowHere = True : WindHere = True : ClosestDist = 0.0F : CurVal = AngleDiffer
              ' Tracks the point nearest the center, and its sector, as the position for the wind
              ' lookup. Once ClosestDist is 0, no later point replaces CurVal through this test.
              LatDiff = Math.Abs(FcstLat(CurHour) - ThisLat)
              LonDiff = Math.Abs(FcstLon(CurHour) - ThisLon) * LonToLatRatio
              If LonDiff = 0.0F Then LonDiff = 0.0001
              AngleRatio = Math.Atan(LatDiff / LonDiff)
              TotDist = Math.Cos(AngleRatio)
              ThisDist = LonDiff / TotDist
              If ThisDist < ClosestDist Then
                ClosestDist = ThisDist
                CurVal = AngleDiffer
              End If
              ' A point nearer the center than the wind edge in its direction is inside the field.
              If ThisDist < EdgeDist Then MeowHere = True : WindHere = True
            Next
            If WindHere = True Then
              ' Only a strictly larger MaxWind replaces the stored peak, so ties keep the earliest
              ' hour and threshold.
              Call WindHereFromAZRAN(CurVal, ClosestDist, CurHour, MaxWind, MaxDir)
              If MaxWind > EdgeCoordsArray(CurSeg).MaxWindSpd Then
                EdgeCoordsArray(CurSeg).MaxWindSpd = CShort(MaxWind)
                EdgeCoordsArray(CurSeg).MaxWindDir = CShort(MaxDir)
                EdgeCoordsArray(CurSeg).MaxWindHour = CurHour
              End If
              Select Case CycleMode
                ' The begin hour is set once: the first hour the county is in the field.
                Case 1 : If EdgeCoordsArray(CurSeg).BeginHour34Kt = 73 Then EdgeCoordsArray(CurSeg).BeginHour34Kt = CurHour
                Case 2 : If EdgeCoordsArray(CurSeg).BeginHour50Kt = 73 Then EdgeCoordsArray(CurSeg).BeginHour50Kt = CurHour
                Case 3 : If EdgeCoordsArray(CurSeg).BeginHour64Kt = 73 Then EdgeCoordsArray(CurSeg).BeginHour64Kt = CurHour
              End Select
            End If
            If WindHere = False Then
              Select Case CycleMode
                ' The end hour is the first hour out after a begin hour exists. Later re-entries
                ' change neither value.
                Case 1 : If EdgeCoordsArray(CurSeg).BeginHour34Kt <> 73 Then If EdgeCoordsArray(CurSeg).EndHour34Kt = 73 Then EdgeCoordsArray(CurSeg).EndHour34Kt = CurHour
                Case 2 : If EdgeCoordsArray(CurSeg).BeginHour50Kt <> 73 Then If EdgeCoordsArray(CurSeg).EndHour50Kt = 73 Then EdgeCoordsArray(CurSeg).EndHour50Kt = CurHour
                Case 3 : If EdgeCoordsArray(CurSeg).BeginHour64Kt <> 73 Then If EdgeCoordsArray(CurSeg).EndHour64Kt = 73 Then EdgeCoordsArray(CurSeg).EndHour64Kt = CurHour
              End Select
            End If
Get_Next_County:
          Next
        Next
      Next
      ' Caps the peak wind below any threshold never reached. A peak of 58 with a 34 kt begin hour
      ' but none for 50 kt becomes 49. The 34 kt check runs first, so a peak lowered to 33 is not
      ' touched by the later checks.
      For CurSeg = 0 To NumCountiesWithWindsComputed - 1
        If EdgeCoordsArray(CurSeg).BeginHour34Kt = 73 And EdgeCoordsArray(CurSeg).MaxWindSpd >= 34 Then EdgeCoordsArray(CurSeg).MaxWindSpd = 33
        If EdgeCoordsArray(CurSeg).BeginHour50Kt = 73 And EdgeCoordsArray(CurSeg).MaxWindSpd >= 50 Then EdgeCoordsArray(CurSeg).MaxWindSpd = 49
        If EdgeCoordsArray(CurSeg).BeginHour64Kt = 73 And EdgeCoordsArray(CurSeg).MaxWindSpd >= 64 Then EdgeCoordsArray(CurSeg).MaxWindSpd = 63

      Next
      Exit Sub
    Catch ex As Exception
      TimedAlert("There was an error generated in ComputeEffects routine") : Exit Sub
    End Try
  End Sub
  ''' <summary>
  ''' For each county in the error swath, or in the error-plus-34-kt area when DoAvgErrorPlus34Kt is
  ''' set, finds the hour of closest approach over hours 0 to 72. It then spreads that hour into an
  ''' earliest and a latest hour, using BasinHrlyError and the storm speed at that hour.
  ''' </summary>
  Private Sub ComputeErrorSwathStats()
    Dim CurIndex As Short, CurSeg As Short, CurHour As Short, MinDist As Single, ThisDist As Single
    Dim LatDiff As Single, LonDiff As Single, TotDist As Single, AngleRatio As Single
    Dim NewLat As Single, NewLon As Single, OldLat As Single, OldLon As Single, TimeError As Single
    Dim DoThis As Boolean, HoursToUse As Short
    Try
      For CurIndex = 0 To NumCountiesWithWindsComputed - 1
        DoThis = False
        If EdgeCoordsArray(CurIndex).InErrorSwath = True Then DoThis = True
        If EdgeCoordsArray(CurIndex).InErrorPlus34Kt = True AndAlso DoAvgErrorPlus34Kt = True Then DoThis = True
        ' The local-area filter is checked after the flags, so it excludes non-default counties
        ' even when they are flagged.
        If ErrorSwathLocalAreas = True AndAlso EdgeCoordsArray(CurIndex).DefaultCounty = False Then GoTo Get_Next_Index
        If DoThis = False Then GoTo Get_Next_Index
        MinDist = 10000.0F
        ' Uses the same distance formula as ComputeClosestApch, but keeps only ClosestHr.
        For CurHour = 0 To 72
          Call GetLonLatRatio(FcstLat(CurHour))
          For CurSeg = 0 To 4
            LatDiff = Math.Abs(FcstLat(CurHour) - EdgeCoordsArray(CurIndex).Lat(CurSeg))
            LonDiff = Math.Abs(FcstLon(CurHour) - EdgeCoordsArray(CurIndex).Lon(CurSeg)) * LonToLatRatio
            If LonDiff = 0.0F Then LonDiff = 0.0001
            AngleRatio = Math.Atan(LatDiff / LonDiff)
            TotDist = Math.Cos(AngleRatio)
            ThisDist = LonDiff / TotDist
            If ThisDist < MinDist Then
              MinDist = ThisDist
              EdgeCoordsArray(CurIndex).ClosestHr = CurHour
            End If
          Next CurSeg
        Next CurHour
        ' The error grows with the hour and is divided by StormSpeed / 60. BasinHrlyError 0.05 at
        ' hour 48 gives 2.4; a speed of 12 gives 0.2, so HoursToUse is 12 and the window runs from
        ' hour 36 to 60.
        TimeError = BasinHrlyError * EdgeCoordsArray(CurIndex).ClosestHr
        HoursToUse = 0
        ' A zero speed leaves HoursToUse at 0, so both ends equal ClosestHr.
        If StormSpeed(EdgeCoordsArray(CurIndex).ClosestHr) <> 0.0F Then HoursToUse = CShort(TimeError / (StormSpeed(EdgeCoordsArray(CurIndex).ClosestHr) / 60))
        EdgeCoordsArray(CurIndex).ErrorEarliestHr = CShort(EdgeCoordsArray(CurIndex).ClosestHr - HoursToUse)
        ' Both ends are clamped to the 0 to 72 hour range.
        If EdgeCoordsArray(CurIndex).ErrorEarliestHr < 0 Then EdgeCoordsArray(CurIndex).ErrorEarliestHr = 0
        EdgeCoordsArray(CurIndex).ErrorLatestHr = CShort(EdgeCoordsArray(CurIndex).ClosestHr + HoursToUse)
        If EdgeCoordsArray(CurIndex).ErrorLatestHr > 72 Then EdgeCoordsArray(CurIndex).ErrorLatestHr = 72
Get_Next_Index:
      Next CurIndex
    Catch ex As Exception
      TimedAlert("There was an error generated in ComputeErrorSwathStats")
    End Try
  End Sub
End Module
