#Region "Imports Statements"

Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Threading
Imports System.Windows.Forms.DataVisualization
#End Region

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

#Region "Form Events: Load, Closing, Activate, Zoom"
    Private Sub CheckForPluginUpdates()

        Dim remotefile As String
        Dim evacstringdate As String
        Dim evacdate As Date
        Dim messagestring As String
        Dim remotepath As String = PrimaryWebSiteURL & "/EvacData"
        Dim filepath As String
        Dim unzipFailed As Boolean

        Dim StatesAlreadyDoneArrayList As New ArrayList

        ' Downloads one zip per state. A state is marked done only after its zip is present and
        ' unzips, so a failure is tried again for the next county of that state. A
        ' county whose file is current does not mark its state.
        For Each EvacData As EvacDataInfo In AvailableEvacData
            If EvacData.County Is Nothing Then Continue For
            If EvacData.County.Trim.Length < 5 Then Continue For
            ' Year holds a date as MMDDYYYY; for example, 06152009 becomes 06/15/2009, which is
            ' parsed as month/day/year in every culture.
            If EvacData.Year.Trim.Length <> 8 Then Continue For

            If StatesAlreadyDoneArrayList.Contains(EvacData.StateAbbrev) Then Continue For

            evacstringdate = EvacData.Year.Substring(0, 2) & "/" & EvacData.Year.Substring(2, 2) & "/" & EvacData.Year.Substring(4, 4)
            evacdate = Date.ParseExact(evacstringdate, "MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture)
            remotefile = remotepath & "/" & EvacData.StateAbbrev & "/"


            ' With no local .ctt for the county, the state's zip is fetched unconditionally.
            If System.IO.File.Exists(CurrentUserFolders.HurrevacAppDataDirectory & "\evacdata\" & EvacData.County & ".ctt") = True Then

                Dim cttfile As New IO.FileInfo(CurrentUserFolders.HurrevacAppDataDirectory & "\evacdata\" & EvacData.County & ".ctt")
                ' evacdate is midnight of that day, so a file written any time on the date itself
                ' counts as current.
                If cttfile.LastWriteTime < evacdate Then   ' existing file is older than the file in the AVL file on the web data site
                    remotefile = remotepath & "/" & EvacData.StateAbbrev & "/" & EvacData.StateAbbrev & "evac.zip"
                    filepath = Folders.EvacDataDirectory & "\" & EvacData.StateAbbrev & "evac.zip"

                    DownloadFile(remotefile, filepath)

                    If System.IO.File.Exists(filepath) Then

                        unzipFailed = False
                        UnzipThisFile(filepath, Folders.EvacDataDirectory, unzipFailed)
                        If Not unzipFailed Then
                            LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Unzipped " & filepath)
                            StatesAlreadyDoneArrayList.Add(EvacData.StateAbbrev)
                        Else
                            LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Failed to unzip " & filepath)
                        End If

                    Else
                        messagestring = "The file " & EvacData.StateAbbrev & "evac.zip failed to download."
                        MsgBox(messagestring)

                    End If
                End If
            Else

                remotefile = remotepath & "/" & EvacData.StateAbbrev & "/" & EvacData.StateAbbrev & "evac.zip"
                filepath = Folders.EvacDataDirectory & "\" & EvacData.StateAbbrev & "evac.zip"

                DownloadFile(remotefile, filepath)

                If System.IO.File.Exists(filepath) Then

                    unzipFailed = False
                    UnzipThisFile(filepath, Folders.EvacDataDirectory, unzipFailed)
                    If Not unzipFailed Then
                        LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Unzipped " & filepath)
                        StatesAlreadyDoneArrayList.Add(EvacData.StateAbbrev)
                    Else
                        LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Failed to unzip " & filepath)
                    End If
                Else
                    messagestring = "The file " & EvacData.StateAbbrev & "evac.zip failed to download."
                    MsgBox(messagestring)

                End If
            End If
        Next
        ' The evacuation data and risk profiles unzipped here are read as at the start.
        If StatesAlreadyDoneArrayList.Count > 0 Then
            DefaultSetup_EvacData()
            RiskProfile.CheckForRiskProfiles()
            RPNamesAddedAlready = False
        End If
    End Sub

    Private Sub ComputeAlternateDirectHit()

        Dim SumLat, SumLon As Single

        Dim Timehrs As Single
        Dim Speedkts, Direction As Single

        Dim OldLat, OldLon As Single
        Dim ccos, c As Single
        Dim MidLat, PercentChange As Single
        Dim NewDist As Single
        Dim ArrDist As Single
        Dim LastFcstPos As LatLon
        Dim Pt(8) As LatLon
        Dim TargetOffset As LatLon
        Dim ArrayDist(36) As Single
        Dim NumFcstHours As Short
        Dim TimeDiff As Short
        Dim j As Short
        Dim success As Boolean
        Dim i As Short
        Dim StormNum As Short
        Dim K As Short

        ' This sets the current point, per the timer, to actual point 0, which is the
        ' current location., Somewhere in the loading process, I set this to 3, so the
        ' point where the storm after 12 hours is placed here as where it is right now.
        StormNum = CurrentStormThisRecord

        ' The target is the mean of the first five edge points of the selected county; the
        ' direct-hit track aims from the current position toward it.
        For K = 1 To 5
            SumLat = SumLat + EdgeCoordsArray(SelectedCounty).Lat(K - 1)
            SumLon = SumLon + EdgeCoordsArray(SelectedCounty).Lon(K - 1)
        Next

        LastFcstPos.Lat = SumLat / 5

        LastFcstPos.Lon = SumLon / 5


        TargetOffset.Lat = LastFcstPos.Lat - FcstLat(0)

        TargetOffset.Lon = LastFcstPos.Lon - FcstLon(0)

        ' Keeps the Atan argument finite when the target lies due north or south.
        If TargetOffset.Lon = 0 Then TargetOffset.Lon = 0.1

        If TargetOffset.Lon < 0 Then
            j = 270
        Else
            j = 90
        End If

        ' Direction is in tens of degrees, and the +18 turns it by 180 degrees. With j at 90 or
        ' 270 the result always lies in 0 to 36, the bounds of ArrayDist; a Single index is
        ' rounded to the nearest whole slot.
        Direction = j + Math.Atan(TargetOffset.Lat / TargetOffset.Lon) * 180 / PI
        Direction = Direction / 10
        Direction = Direction + 18
        If Direction > 36 Then Direction = Direction - 36


        ' The target latitude is capped at the 72 hour forecast latitude before the midpoint for
        ' the longitude ratio is taken.
        If LastFcstPos.Lat > FcstLat(72) Then LastFcstPos.Lat = FcstLat(72)

        MidLat = (FcstLat(0) + LastFcstPos.Lat) / 2

        GetLonLatRatio(MidLat)


        ' Stretch table indexed by direction in tens of degrees: 1 at north and south (0, 18, 36),
        ' rising linearly to 1 / LonToLatRatio at east and west (9, 27). For a ratio of 0.8 the
        ' step is 0.25 / 9, about 0.0278, so ArrayDist(9) is 1.25 and ArrayDist(3) about 1.083.
        PercentChange = (1 / LonToLatRatio - 1) / 9
        ArrayDist(0) = 1
        ArrayDist(36) = 1
        ArrayDist(18) = 1
        For i = 1 To 9
            ArrayDist(i) = 1 + i * PercentChange
            ArrayDist(36 - i) = 1 + i * PercentChange
            ArrayDist(18 - i) = 1 + i * PercentChange
            ArrayDist(18 + i) = 1 + i * PercentChange
        Next i


        ' First put the actual location and set the iteration counter.
        ' Then set the values for the other points

        Pt(1).Lat = FcstLat(0)
        Pt(1).Lon = FcstLon(0)

        ' The speed array in the distance calculation represents miles/minute

        If Has5DayFcst Then
            NumFcstHours = 8
        Else
            NumFcstHours = 6
        End If


        For K = 2 To NumFcstHours
            ' Must use timediff for longer forecasting hours, otherwise the computed
            ' distance between a hurricane''s forcast positions is too big

            TimeDiff = ForecastedHours(K) - ForecastedHours(K - 1)

            success = False

            Speedkts = StormSpeed(ForecastedHours(K) - 1)

            Timehrs = TimeDiff

            ArrDist = Speedkts * Timehrs

            ' Runs at most twice. The first pass places the point, measures how far it actually
            ' landed, and scales ArrDist by Speedkts over the achieved speed; the second pass
            ' recomputes the point with that scale and exits. With zero speed only the first pass
            ' runs.
            Do
                ' Longitudes are positive west, so moving east subtracts. Dividing nautical miles
                ' by 60 gives degrees of latitude.
                Pt(K).Lon = Pt(K - 1).Lon - Math.Sin(Direction * 10 * RADIANFACTOR) * (ArrDist / 60) * ArrayDist(Direction)

                If Pt(K).Lon < 0 Then Pt(K).Lon = 0

                Pt(K).Lat = Pt(K - 1).Lat + Math.Cos(Direction * 10 * RADIANFACTOR) * (ArrDist / 60)

                If Pt(K).Lat < 0 Then Pt(K).Lat = 0

                If success Then Exit Do

                OldLat = Math.Abs(Pt(K - 1).Lat - Pt(K).Lat)

                OldLon = Math.Abs(Pt(K - 1).Lon - Pt(K).Lon) * LonToLatRatio

                If OldLon = 0 Then OldLon = 0.0001
                ' Hypotenuse from the angle: for 3 degrees north and 4 scaled degrees east, cos(c)
                ' is 0.8 and NewDist is 5 degrees, or 300 before dividing by the hours.
                c = Math.Atan(OldLat / OldLon)
                ccos = Math.Cos(c)

                If ccos <> 0 Then
                    NewDist = OldLon / ccos   ' new distance between points in degrees lat
                    NewDist = NewDist * 60   ' new distance between points in miles


                End If

                NewDist = NewDist / TimeDiff

                If Speedkts = 0 Then Exit Do

                ArrDist = ArrDist * (Speedkts / NewDist)
                success = True

            Loop

        Next

        ' Pt is local, so Pt(7) and Pt(8) stay 0 when there is no 5-day forecast, and the 96 and
        ' 120 hour fields get 0.
        Advisory1(StormNum).F12HrLat = Pt(2).Lat
        Advisory1(StormNum).F12HrLon = Pt(2).Lon

        Advisory1(StormNum).F24HrLat = Pt(3).Lat
        Advisory1(StormNum).F24HrLon = Pt(3).Lon

        Advisory1(StormNum).F36HrLat = Pt(4).Lat
        Advisory1(StormNum).F36HrLon = Pt(4).Lon

        Advisory1(StormNum).F48HrLat = Pt(5).Lat
        Advisory1(StormNum).F48HrLon = Pt(5).Lon

        Advisory1(StormNum).F72HrLat = Pt(6).Lat
        Advisory1(StormNum).F72HrLon = Pt(6).Lon

        Advisory1(StormNum).F96HrLat = Pt(7).Lat
        Advisory1(StormNum).F96HrLon = Pt(7).Lon

        Advisory1(StormNum).F120HrLat = Pt(8).Lat
        Advisory1(StormNum).F120HrLon = Pt(8).Lon

    End Sub

    Private Sub ComputeAvgError()

        Dim Distance As Single
        Dim Direction As Single
        Dim dir As Short
        Dim NumFcstHours As Short
        Dim AvgDirection As Single
        Dim hour As Short
        Dim ErrorInNM As Single
        Dim AvgSpeed As Single
        Dim TotalTimeHrs As Short
        Dim MidLat As Single
        Dim Multiplier As Single
        Dim ArrayDist(36) As Single
        Dim k As Short
        Dim j As Short
        Dim LatLeft, LonLeft As Single
        Dim VertDownDir As Single
        Dim HorizDownDir As Single

        Dim HorizDownDirDeg As Single


        Dim EdgeSide As Short

        Dim DistToMovePts As Single

        ' This routine computes the parallel lines on either side of the track lines
        ' This adjusts for typical turns that the storm track allows for

        Try

            ' Read in hourly error; convert your error to miles


            ErrorInNM = BasinHrlyError * 60

            Multiplier = 0.009666666F

            ' EdgeSide 1 builds the left edge and 2 the right. Any exception ends the routine
            ' silently, keeping the points already set.
            For EdgeSide = 1 To 2

                AvgErrorTrack(1).LatLeft = FcstLat(0)
                AvgErrorTrack(1).LonLeft = FcstLon(0)
                AvgErrorTrack(1).LatRight = FcstLat(0)
                AvgErrorTrack(1).LonRight = FcstLon(0)


                If Has5DayFcst Then
                    NumFcstHours = 8
                Else
                    NumFcstHours = 6
                End If


                For hour = 2 To NumFcstHours

                    AvgSpeed = 0

                    ' Sums the hourly speeds over the leg, so AvgSpeed holds the leg length in
                    ' nautical miles rather than an average. For example, 12 hours at 10 knots
                    ' gives 120, and AvgSpeed / 60 is 2 degrees of latitude.
                    For j = ForecastedHours(hour - 1) To ForecastedHours(hour) - 1

                        AvgSpeed = AvgSpeed + StormSpeed(j)

                    Next

                    ' If the error in whatever number of hours is 225 Nm and the average speed
                    ' is 30 then the time in between those two forecasts, in hours,
                    ' is 225 / 30 = 7.5 hours

                    TotalTimeHrs = ForecastedHours(hour) - ForecastedHours(hour - 1)
                    ' Error over travel, turned into an angle below: a ratio of 1 gives 45
                    ' degrees. A leg with zero speed gives an infinite ratio and a 90 degree turn.
                    Distance = TotalTimeHrs * ErrorInNM / AvgSpeed

                    AvgDirection = Math.Atan(Distance) * 180 / 3.1416

                    ' This establishes the shift of the lines due to storm maneuvers

                    If EdgeSide = 1 Then DistToMovePts = -AvgDirection
                    ' The left edge turns by minus the angle and the right edge by plus it; both
                    ' are divided by 10 below to match the direction units.
                    If EdgeSide = 2 Then DistToMovePts = AvgDirection

                    ' NumFcstHours is reused here as the forecast hour used to index FcstLat. The
                    ' For limit above was fixed when the loop began, so this does not change how
                    ' many legs run, and it is reset at the top of the next EdgeSide pass.
                    NumFcstHours = ForecastedHours(hour)

                    ' The sixth point is always the 72 hour forecast.
                    If hour = 6 Then NumFcstHours = 72


                    ' This computes the average latitude between the last forecast location
                    ' and the new forecast location

                    MidLat = (FcstLat(NumFcstHours) + FcstLat(ForecastedHours(hour - 1))) / 2

                    GetLonLatRatio(MidLat)


                    ' When the forecast does not move over the leg, the block below is skipped,
                    ' and Direction and HorizDownDir keep their values from the previous leg.
                    LatLeft = FcstLat(NumFcstHours) - FcstLat(ForecastedHours(hour - 1))
                    LonLeft = FcstLon(NumFcstHours) - FcstLon(ForecastedHours(hour - 1))

                    LatLeft = LatLeft * (1 / LonToLatRatio) * 0.92


                    ' These lines test whether the zero point

                    If LatLeft = 0 And LonLeft = 0 Then
                        ' Do NOTHING
                    Else
                        If LonLeft = 0 Then LonLeft = 0.0001
                        If LonLeft < 0 Then
                            dir = 90
                        Else
                            dir = 270
                        End If

                        VertDownDir = dir + Math.Atan(LatLeft / LonLeft) * 180 / 3.1416
                        HorizDownDir = VertDownDir / 10
                        Direction = HorizDownDir + DistToMovePts / 10

                        If Direction > 36 Then Direction = Direction - 36
                        If Direction < 0 Then Direction = 36 + Direction

                    End If

                    Select Case EdgeSide
                        Case 1

                            ' Latitude must be advanced first, because the longitude stretch below
                            ' is rebuilt for the edge point's new latitude.
                            AvgErrorTrack(hour).LatLeft = _
                                AvgErrorTrack(hour - 1).LatLeft + Math.Cos(Direction * 10 * RADIANFACTOR) * (AvgSpeed / 60)

                            GetLonLatRatio(AvgErrorTrack(hour).LatLeft)


                            Multiplier = (1 / LonToLatRatio - 1) / 9
                            ArrayDist(0) = 1
                            ArrayDist(36) = 1
                            ArrayDist(18) = 1
                            For k = 1 To 9
                                ArrayDist(k) = 1 + k * Multiplier
                                ArrayDist(36 - k) = 1 + k * Multiplier
                                ArrayDist(18 - k) = 1 + k * Multiplier
                                ArrayDist(18 + k) = 1 + k * Multiplier
                            Next k

                            ' Alternate sign just to move this line to the left
                            ' Changed the hour sign from - to plus
                            ' THe ArrayDist(Direction) MUST be the Direction computed in the Arraydist routine
                            ' which is the NEW direction, NOT the OldDirection.
                            AvgErrorTrack(hour).LonLeft = _
                                AvgErrorTrack(hour - 1).LonLeft - Math.Sin(Direction * 10 * RADIANFACTOR) * (AvgSpeed / 60) * ArrayDist(Direction)
                        Case 2

                            AvgErrorTrack(hour).LatRight = _
                                 AvgErrorTrack(hour - 1).LatRight + Math.Cos(Direction * 10 * RADIANFACTOR) * (AvgSpeed / 60)

                            GetLonLatRatio(AvgErrorTrack(hour).LatRight)


                            Multiplier = (1 / LonToLatRatio - 1) / 9
                            ArrayDist(0) = 1
                            ArrayDist(36) = 1
                            ArrayDist(18) = 1
                            For k = 1 To 9
                                ArrayDist(k) = 1 + k * Multiplier
                                ArrayDist(36 - k) = 1 + k * Multiplier
                                ArrayDist(18 - k) = 1 + k * Multiplier
                                ArrayDist(18 + k) = 1 + k * Multiplier
                            Next k

                            AvgErrorTrack(hour).LonRight = _
                               AvgErrorTrack(hour - 1).LonRight - Math.Sin(Direction * 10 * RADIANFACTOR) * (AvgSpeed / 60) * ArrayDist(Direction)

                    End Select

                Next hour
            Next EdgeSide


            'Now compute and plot the butterfly edges of the average error at 72 hours

            Dim SpecialCp As Single
            Dim ArrDist As Single
            Dim LatDistance, LonDistance As Single
            Dim Theta1 As Single

            ' First compute the distance between the two 72 hour points

            '*** Doesn't matter whether 6 or 8

            LatDistance = Math.Abs(FcstLat(72) - AvgErrorTrack(6).LatRight)

            ' The butterfly radius is the gap between the 72 hour forecast point and the right
            ' edge at that hour, in nautical miles.
            GetLonLatRatio(FcstLat(72))

            LonDistance = Math.Abs(FcstLon(72) - AvgErrorTrack(6).LonRight) * LonToLatRatio

            If LonDistance = 0 Then LonDistance = 0.0001
            Theta1 = Math.Atan(LatDistance / LonDistance)

            ' Now find the hypotenuse
            SpecialCp = Math.Cos(Theta1)
            If SpecialCp <> 0 Then
                ArrDist = LonDistance / SpecialCp
                ArrDist = ArrDist * 60
            End If

            ' Now we need three directions, the 3 o'clock (18) the 4.5 and 7.5.  Note in this
            ' Program 3 to 4.5 is -1.5, which will be represented as 34.5;  1.5 to 3 is just +1.5
            ' The latter case matches the 4.5 and 34.5 because go at equal distances

            If HorizDownDir > 36 Then HorizDownDir = HorizDownDir - 36
            If HorizDownDir < 0 Then HorizDownDir = 36 + HorizDownDir

            ' Now set the two end points from which the lines will start at the.
            ' These two points are separated by 7.5 degrees.

            HorizDownDirDeg = HorizDownDir - 4.5
            If HorizDownDirDeg < 0 Then HorizDownDirDeg = 36 + HorizDownDirDeg
            Direction = HorizDownDir + 4.5
            If Direction > 36 Then Direction = Direction - 36


            ' The three end points lie at that radius around the 72 hour point: along HorizDownDir
            ' from the last leg, and 4.5 units (45 degrees) either side of it.
            AvgErrorEndPoint(1).Lat = FcstLat(72) + Math.Cos(Direction * 10 * RADIANFACTOR) * (ArrDist / 60)
            ' ArrayDist here is the table left from the last right-edge leg.
            AvgErrorEndPoint(1).Lon = _
                FcstLon(72) - Math.Sin(Direction * 10 * RADIANFACTOR) * (ArrDist / 60) * ArrayDist(Direction)

            AvgErrorEndPoint(2).Lat = FcstLat(72) + Math.Cos(HorizDownDir * 10 * RADIANFACTOR) * (ArrDist / 60)
            AvgErrorEndPoint(2).Lon = _
                FcstLon(72) - Math.Sin(HorizDownDir * 10 * RADIANFACTOR) * (ArrDist / 60) * ArrayDist(HorizDownDir)

            AvgErrorEndPoint(3).Lat = FcstLat(72) + Math.Cos(HorizDownDirDeg * 10 * RADIANFACTOR) * (ArrDist / 60)
            AvgErrorEndPoint(3).Lon = _
                FcstLon(72) - Math.Sin(HorizDownDirDeg * 10 * RADIANFACTOR) * (ArrDist / 60) * ArrayDist(HorizDownDirDeg)


        Catch ex As Exception

        End Try

    End Sub

    Private Sub ComputeYearlyPlot(ByVal Basn As Integer, ByVal PlotYear As Integer)

        Dim BasinDirectory As String = ""


        Dim fname As String = ""
        Dim BasinFile As String = ""
        Dim Ln As String = ""
        Dim i, k, Q As Short
        Dim Longitude, Latitude As Single
        Dim MaxWind As Short
        Dim NewAdvNumber As Boolean
        Dim EndOfFileReached As Boolean
        Dim YN, Ptr As Short
        Dim Yr10s As Short
        Dim HurrCnt As Short
        Dim PastDateTimeGroup As String


        Dim CntNumber, AdvYear As Short

        Dim FileRecord As String = ""
        Dim FileString As String = ""
        Dim StormTitle As String = ""
        Dim YearString As String = ""


        ' Slots 0 to 100, each with fixes 0 to 150. Storms and fixes are stored from 1, so slot 0
        ' and fix 0 stay unused.
        ReDim YearlyPlot(100)

        For i = 0 To 100
            ReDim YearlyPlot(i).PastDTG(0 To 150)
            ReDim YearlyPlot(i).PastLat(0 To 150)
            ReDim YearlyPlot(i).PastLon(0 To 150)
            ReDim YearlyPlot(i).PastMaxWind(0 To 150)
        Next

        YearlyPlotYear = PlotYear   ' Year to be plotted

        Try


            While True

                Select Case Basn

                    Case 1

                        BasinDirectory = Folders.STMFileDirectoryATL      ' e.g. "C:\STMFiles\atl\"
                        HistoricScanBasinFirstYear = 1851

                        HistoricScanBasinLastYear = 2008
                        BasinFile = "atl.trk"

                    Case 2

                        BasinDirectory = Folders.STMFileDirectoryEPC      ' e.g. "C:\STMFiles\atl\"
                        HistoricScanBasinFirstYear = 1949
                        HistoricScanBasinLastYear = 1998
                        BasinFile = "epc.trk"


                End Select

                YearlyPlotTempBasin = Basn

                ' Years outside the basin's range skip that basin without opening a file.
                If YearlyPlotYear >= HistoricScanBasinFirstYear And YearlyPlotYear <= HistoricScanBasinLastYear Then

                    Yr10s = Int(YearlyPlotYear / 10)

                    ' One file per decade: 1987 gives Int(198.7) = 198 and the name 1980satl.trk.
                    fname = BasinDirectory & "\" & LTrim(Str(Yr10s)) & "0s" & BasinFile

                    FileOpen(1, fname, OpenMode.Input)
                    i = 0

                    While True

                        ' LineInput throws at end of file, so a file without an END line ends in
                        ' the Catch below.
                        FileRecord = LineInput(1)
                        FileString = UCase(Trim(FileRecord))
                        If FileString = "END" Then Exit While
                        AdvYear = Val(Mid(FileRecord, 13, 4))
                        CntNumber = Val(Mid(FileRecord, 20, 2))
                        StormTitle = Mid(FileRecord, 36, 10)
                        YearString = Mid(FileRecord, 7, 5)

                        NewAdvNumber = False
                        EndOfFileReached = False

                        ' Here we look if the new year equals the year in the file
                        If AdvYear = YearlyPlotYear Then
                            NewAdvNumber = True
                            HurrCnt = HurrCnt + 1
                            If HurrCnt > 100 Then
                                HurrCnt = 100  ' To be safe, since HurrCnt is defined as a short;  The value should only
                                '        go to 100
                                Exit While

                            End If
                        Else
                            EndOfFileReached = True

                        End If

                        k = 0

                        ' This is only a provisional bound; it is replaced by the real fix count
                        ' after the day lines.
                        If Not EndOfFileReached Then
                            YearlyPlot(HurrCnt).NumPastPosits = CntNumber * 4

                            If YearlyPlot(HurrCnt).NumPastPosits > 150 Then YearlyPlot(HurrCnt).NumPastPosits = 150

                            YearlyPlot(HurrCnt).StormTitle = StormTitle
                            YearlyPlot(HurrCnt).AdvyYear = PlotYear
                        End If

                        For Q = 1 To CntNumber

                            FileRecord = LineInput(1)

                            ' Day lines of a storm from another year are still read, which keeps
                            ' the reader on the next header.
                            If EndOfFileReached = True Then Continue For

                            For YN = 0 To 3

                                ' Each day line holds up to four six-hourly fixes, 17 columns
                                ' apart. Latitude and longitude are in tenths, so 253 and 0805
                                ' become 25.3 and 80.5. A zero or blank position ends that line's
                                ' fixes.
                                Latitude = Val(Mid(FileRecord, 13 + 17 * YN, 3)) / 10
                                Longitude = Val(Mid(FileRecord, 16 + 17 * YN, 4)) / 10
                                MaxWind = Val(Mid(FileRecord, 21 + 17 * YN, 3))

                                If Latitude > 0 And Longitude > 0 Then
                                    k = k + 1
                                    ' counts number of positions

                                    If k > 150 Then        'To be safe, make sure k never goes above 150
                                        ' Fixes past the 150th are read but dropped.
                                        k = 150
                                        Exit For
                                    End If
                                Else
                                    Exit For
                                End If

                                ' Date field, two-digit year and hour; for example, YN 2 in 2005
                                ' gives /05 12.
                                PastDateTimeGroup = Mid(FileRecord, 7, 5) & "/" & _
                                Strings.Right(Trim(Str(PlotYear)), 2) & " " & _
                                                    Strings.Right("0" & (LTrim(Str(YN * 6))), 2)
                                YearlyPlot(HurrCnt).PastDTG(k) = PastDateTimeGroup
                                YearlyPlot(HurrCnt).PastLat(k) = Latitude
                                YearlyPlot(HurrCnt).PastLon(k) = Longitude
                                YearlyPlot(HurrCnt).PastMaxWind(k) = MaxWind

                            Next
                        Next

                        ' Each storm block ends with one more line, which is read and discarded.
                        Ln = LineInput(1)
                        If Not EndOfFileReached Then YearlyPlot(HurrCnt).NumPastPosits = k

                    End While
                    FileClose()

                End If

                ' After the Atlantic pass HurrCnt carries on, so Eastern Pacific storms follow the
                ' Atlantic ones in YearlyPlot and the 100 storm cap is shared.
                If Basn = 1 Then
                    NumberArchiveATLStorms = HurrCnt
                    Basn = 2      ' Have completed the Atlantic basin
                    Continue While
                Else
                    Exit While
                End If
            End While

            NumberArchiveEPCStorms = HurrCnt - NumberArchiveATLStorms
            NumberArchiveStorms = NumberArchiveEPCStorms + NumberArchiveATLStorms

            For i = 1 To NumberArchiveStorms

                ArchiveStormStats(i).AdvisoryHighlightDisplayed = False    ' don't show yellow advisory line if all true

                If i > NumberArchiveATLStorms Then
                    ArchiveStormStats(i).Basin = "EPC"
                Else
                    ArchiveStormStats(i).Basin = "ATL"
                End If

                Select Case ArchiveStormStats(i).Basin
                    Case "ATL"
                        ArchiveStormStats(i).BasinID = StormBasin.Atlantic
                    Case "EPC"
                        ArchiveStormStats(i).BasinID = StormBasin.EastPac
                    Case "CPC"
                        ArchiveStormStats(i).BasinID = StormBasin.CentPac
                    Case "WPC"
                        ArchiveStormStats(i).BasinID = StormBasin.WestPac
                    Case "SPC"
                        ArchiveStormStats(i).BasinID = StormBasin.SouthPac
                End Select


                ArchiveStormStats(i).StormName = YearlyPlot(i).StormTitle
                ArchiveStormStats(i).NumberOfAdvisories = YearlyPlot(i).NumPastPosits


                ' NOTE THAT NUMBER OF BASIN PAST POINTS = NUMBER OF ARCHIVE ADVISORIES

                For Ptr = 1 To ArchiveStormStats(i).NumberOfAdvisories

                    ArchiveAdvisoryStats(i, Ptr).AdvisoryNumber = Str(Ptr)
                    ArchiveAdvisoryStats(i, Ptr).MaxWindKts = YearlyPlot(i).PastMaxWind(Ptr)
                    ArchiveAdvisoryStats(i, Ptr).DateTimeZ = YearlyPlot(i).PastDTG(Ptr)
                    ArchiveAdvisoryStats(i, Ptr).PastPoints.Lat = YearlyPlot(i).PastLat(Ptr)
                    ArchiveAdvisoryStats(i, Ptr).PastPoints.Lon = YearlyPlot(i).PastLon(Ptr)

                Next

                ArchiveStormStats(i).StormSelected = False
                ArchiveStormStats(i).STMFileName = "yearlyplot"
            Next

            FileClose()

            PreviousArchiveYearFileLoaded = fname
            YearOfThisArchiveFile = Trim(Str(PlotYear))

            ArchiveLabelsWanted.YearlyPlotLegend = True

        Catch ex As Exception
            ' FileClose with no arguments releases file number 1 before the alert.
            Dim strInfo As String = " An error has occurred in loading " & fname
            FileClose()
            TimedAlert(strInfo)

        End Try
    End Sub

#End Region
End Class
