''' <summary>
''' Draws an hourly tide graph for the selected gage into a picture box and shows the values for one
''' chosen hour in text boxes below it. The graph shows 48 hours of observed and tide-table heights.
''' It adds harmonic tides computed from 37 constituents out to hour 168, shifted onto the tide
''' table's level. On top of these it shows either stored surge added to the tides or, in exercise
''' mode, a MEOW or MOM peak read from a per-gage file. DoDALMELIATideGraph is the hub: it calls
''' GetGageTimes, GetGageMEOWs, ComputeDALMELIATides and GetSurgeThisGage in that order, then draws
''' everything from scratch. Form fields carry the scale, time frame, cursor hour, peak offset and
''' box corners between calls, and the button, option and click handlers change them and redraw.
''' </summary>
Public Class TideGageForm
    Inherits HurrevacBaseForm
    ''' <summary>
    ''' Set in the Load handler to the picture width divided by 100, and every horizontal layout
    ''' position is a multiple of it, so the graph box spans 7 to 92 of these units. With an
    ''' 800-pixel-wide picture XPos is 8 and the box runs from x 56 to x 736.
    ''' </summary>
    Dim XPos As Single                   ' One hundredth of horizontal width of tide picture in pixels
    Dim Image1Loc As Long
    Dim Label1Loc As Long
    Dim DownBtnLoc As Long
    Dim CloseBtnLoc As Long
    Dim GraphBtnLoc As Long
    Dim ImpactsBtnLoc As Long
    Dim PrintBtnLoc As Long
    Dim CrestsBtnLoc As Long
    Dim MapBtnLoc As Long
    ''' <summary>
    ''' Filled by GetGageTimes with 169 labels, index 0 being the first observation hour. Each label
    ''' has the form "MMDDHH Z", with local month, day and hour and the first letter of the time
    ''' zone name, and the graph splits it into "MM/DD" and "HH Z".
    ''' </summary>
    Dim FcstDataDTG(0 To 168) As String  ' DateTime Group for forecast data window
    ''' <summary>
    ''' Same label layout as FcstDataDTG, covering the 49 observation hours; used for the
    ''' latest-observation text and for the time box when the cursor is before hour 48.
    ''' </summary>
    Dim ObsDataDTG(0 To 48) As String    ' DateTime Group for observed data
    Dim ForceHackIncrement As Single
    Dim ComputedHackIncrement As Single  ' used to help display tide graph Y axis text
    ''' <summary>
    ''' Starts at 6 in the Load handler, and the time-frame buttons move it through 6, 8, 10, 12 and
    ''' 13. The window shown is 13 divisions of this many hours, so the cap of 13 gives 169 hours,
    ''' matching the 0 to 168 indexes of the hourly arrays.
    ''' </summary>
    Dim HorizontalIntervalInHours As Integer                    ' time frame for graph display (hours per grid division)
    ''' <summary>
    ''' Pixel width of one hour, set on every draw as box width over the hours shown. The mouse
    ''' handler divides click offsets by it and returns early while it is still zero.
    ''' </summary>
    Dim HorizontalDataInterval As Single
    ''' <summary>
    ''' Compared with SelectedDALMELIATideGage at the start of each draw. A mismatch means the gage
    ''' changed, which clears the MEOW and MOM lists, recomputes the closest approach and resets the
    ''' cursor. It is also the gage restored when the selected one has no data.
    ''' </summary>
    Dim LastDALMELIATideGage As Integer                ' Last DALMELIA Tide Gage Accessed
    Dim HurrevacTidalPredictionThisGage(0 To 168) As Single
    ''' <summary>
    ''' Multiplies the grid step chosen from the data range. A larger scale spreads the values over
    ''' fewer grid lines and flattens the curve. The up and down buttons move it by 0.2 and clamp it
    ''' between MinTideGraphScale and MaxTideGraphScale, which Load sets to 1 and 3 with 2 as the
    ''' start.
    ''' </summary>
    Dim TideGraphScale As Single            ' Scale to multiply graphed values by before display
    Dim MinTideGraphScale As Single
    Dim MaxTideGraphScale As Single
    ''' <summary>
    ''' -1 means no hour is chosen; the draw then moves it to the last observed hour and clamps it
    ''' to the last hour of the window. Clicks, and the peak buttons in exercise mode, set it
    ''' directly.
    ''' </summary>
    Dim TideCursorNumHr As Integer         ' Tide time index (hour for cursor)
    ''' <summary>
    ''' Set to 169 when the distance returned for the closest approach is 120 or more. The draw
    ''' places the approach arrow only for values between 2 and 168 that also fall inside the
    ''' window.
    ''' </summary>
    Dim ClosestApchHours As Long           ' Hours from first observation until storm makes closest point of approach
    ''' <summary>
    ''' Vertical counterpart of XPos: picture height over 100, so the graph box spans 16 to 78 of
    ''' these units. With a 400-pixel-high picture YPos is 4 and the box runs from y 64 to y 312.
    ''' </summary>
    Dim YPos As Single                   ' One hundredth of vertical height of tide picture in pixels
    Dim ScaleExpansion As Integer
    Dim DefaultTextXPos As Single
    Dim DefaultTextYPos As Single
    ''' <summary>
    ''' The four box corners are recomputed from XPos and YPos on every draw and in the mouse
    ''' handler, so both places must use the same multiples.
    ''' </summary>
    Dim BoxUprLeftX As Single         ' location of upper left corner of graph box
    Dim BoxUprLeftY As Single         ' location of upper left corner of graph box
    Dim BoxLwrRightX As Single         ' location of lower right corner of graph box
    Dim BoxLwrRightY As Single         ' location of lower right corner of graph box
    Dim ActiveButton As Integer
    ''' <summary>
    ''' Set true by GetSurgeThisGage when a matching surge record exists in surge mode, or when the
    ''' MEOW or MOM list has entries in exercise mode. It gates the surge min and max search, the
    ''' red markers and the header text.
    ''' </summary>
    Dim DisplayHasSLOSHValues As Boolean  ' flag is set true if surge values exist for this gage
    ''' <summary>
    ''' Hour index where the stored surge series lines up with the graph: 48 plus the hour shift
    ''' applied to the surge record. Exercise mode sets it to 48.
    ''' </summary>
    Dim SurgeStartIndex As Long         ' Hour where surge starts
    ''' <summary>
    ''' Indexed by hour 0 to 168 like the computed tides. GetSurgeThisGage resets it to -99 on each
    ''' call, and the draw treats anything at or below -10 as missing.
    ''' </summary>
    Dim ThisGageStormTide(0 To 168) As Single     ' Computed Total Tide Values
    ''' <summary>
    ''' Exercise-mode band edges: computed tide plus 120 percent (upper) or 80 percent (lower) of
    ''' the chosen peak surge, drawn as grey lines.
    ''' </summary>
    Dim ThisGagePeakTideUpperRange(0 To 168) As Single   ' Computed Total Peak Tide Range high end
    Dim ThisGagePeakTideLowerRange(0 To 168) As Single   ' Computed Total Peak Tide Range low end

    ''' <summary>
    ''' Set by the surge and exercise option handlers. GetSurgeThisGage and the peak buttons branch
    ''' on it, and it decides whether every surge hour gets a red circle or only the cursor hour.
    ''' </summary>
    Dim DefaultSurgeDisplay As Boolean           ' True when using P-Surge; false when Hypothetical
    ''' <summary>
    ''' Read from the last six characters of the selected MEOW or MOM list entry, added to the
    ''' computed tides for every hour from 48 on, and printed as the peak surge.
    ''' </summary>
    Dim ThisMEOWMaxSurge As Single               ' Maximum Tide for current exercise selection
    Dim HourOfPeakSurge As Integer               ' Hour of peak storm surge
    ''' <summary>
    ''' In surge mode the peak buttons keep it within -6 to 6 and it moves the stored surge series
    ''' by that many hours. In exercise mode clicks and the buttons keep it within -24 to 48,
    ''' putting the peak hour (72 plus the offset) between 48 and 120.
    ''' </summary>
    Dim TimeOfPeakSurgeOffset As Integer         ' Time of peak surge offset
    Dim TypeOfBlending As Integer
    Dim LastMEOWTideGage As Integer              ' Last gage used for MEOWlist
    ''' <summary>
    ''' Load sets it true. While false, the surge circles and grey bands are not drawn, and the
    ''' SLOSH button handler hides the option groups.
    ''' </summary>
    Dim SLOSHUnlocked As Boolean                 ' True if additional options displayed
    Dim CurrentSLOSHDTG As String               ' DTG of currently displayed SLOSH values
    ''' <summary>
    ''' Form height captured in Load, restored when the option groups are shown again.
    ''' </summary>
    Dim OriginalFormHeight As Single

    Dim LoadingTideGraph As Boolean

    ''' <summary>
    ''' This fills TotalDALMELIATideValue(0..168), one value per hour starting at the hour in DatTim.
    ''' Any exception is swallowed, which leaves hours from the failed point onward unchanged.
    ''' </summary>
    Public Sub ComputeDALMELIATides(ByVal TideLoc As Integer, ByVal DatTim As String) ' Compute tides from harmonic constituents

        ' Index 0 of these constituent arrays is unused; every loop runs 1 to 37.
        Dim Amp(37) As Single      ' Amplitudes of tide equations   
        Dim Epoch(37) As Single    ' Epochs of tide equations
        Dim Cos(37) As Single      ' Cosine value of tide equations   
        Dim Hour As Short               ' Zulu time's hour part
        Dim JulHour As Long             ' Hours since start of tide year
        Dim J As Short
        Dim TempNumVal As Single        ' Temp number value for tides
        Dim LocalDateString As String
        Dim Speed(37) As Single    ' Speed of tide equations
        Dim WhichYearStartDate As Date
        Dim TimeZ As Object
        Dim StrTime As Long
        Dim T As Date
        Dim LocalYearToCompute As Short
        Dim TempStr As String = ""           ' Generic string for transitory items
        Dim M As Short
        Dim WhichYear As Short

        LocalDateString = ""

        Try

            ' Copies the selected gage's amplitude, epoch and speed for each constituent out of
            ' the shared configuration into local arrays.
            For J = 1 To 37
                Amp(J) = DALMELIATidalConfig(TideLoc).Amplitude(J)
                Epoch(J) = DALMELIATidalConfig(TideLoc).Epoch(J)
                Speed(J) = DALMELIATidalConfig(TideLoc).Speed(J)
            Next J

            ' Figure out what year in the tide calculation table to use

            TempStr = Mid(DatTim, 7, 4)
            ' DatTim is read by position: characters 1 to 10 are a date whose characters 7 to 10
            ' hold the year, and the last two characters are the hour. The year picks the column
            ' of TideYearlyEpoch and the January 1 from which hours are counted.
            LocalYearToCompute = Val(TempStr)
            LocalDateString = "01/01/" & TempStr
            WhichYearStartDate = CDate(LocalDateString)

            ' Column of TideYearlyEpoch for this year, counted from 1 at FirstTidalYear; a year
            ' two past the first gives 3.
            WhichYear = LocalYearToCompute - FirstTidalYear + 1

            ' Years before the table use the first column, while hours are still counted from
            ' January 1 of the requested year.
            If WhichYear < 1 Then WhichYear = 1
            ' Years past the table are pulled back to the last column, and the counting start
            ' moves to January 1 of the last table year. With 10 table years and a year 12 past
            ' the first, WhichYear is 13, the start year drops by 3 to 9 past the first, and
            ' WhichYear becomes 10.
            If WhichYear > NumTidalYears Then
                LocalDateString = "01/01/" & Trim(Str(LocalYearToCompute - (WhichYear - NumTidalYears)))
                WhichYearStartDate = CDate(LocalDateString)    ' Adjust year to last year of table
                WhichYear = NumTidalYears
            End If

            ' TimeZ holds the 10-character date text as an Object, and DateAdd converts it when
            ' adding the hour taken from the end of DatTim.
            TimeZ = Microsoft.VisualBasic.Left(DatTim, 10)
            Hour = Val(Microsoft.VisualBasic.Right(DatTim, 2))       ' extract last two characters (hr) from time input (DatTim)
            T = DateAdd("h", Hour, TimeZ)

            ' Whole hours from the start of the tide year to the first output hour; Abs keeps the
            ' count positive whichever date is earlier.
            JulHour = Math.Abs(DateDiff("h", WhichYearStartDate, T))   ' Hours between start of tide year and selected hour

            For M = 0 To 168           ' Loop thru number of hours for forecast
                ' TotalDALMELIATideValue is shared and reused on every call, so each hour must be
                ' reset before its 37 terms are summed.
                TotalDALMELIATideValue(M) = 0.0
                ' Hours since the start of the tide year for output hour M.
                StrTime = JulHour + M

                For J = 1 To 37               ' Loop thru 37 tidal constituents
                    ' Phase in degrees: hours times the constituent speed in degrees per hour,
                    ' plus the yearly epoch, minus the gage epoch. With speed 30, 5 hours, yearly
                    ' epoch 10 and gage epoch 40 the phase is 120 degrees, so an amplitude of 2
                    ' contributes -1. Mod on a Single keeps the sign, which does not change the
                    ' cosine.
                    TempNumVal = (StrTime * Speed(J) + TideYearlyEpoch(J, WhichYear) - Epoch(J)) Mod 360
                    ' Converted to radians for Math.Cos.
                    TempNumVal = TempNumVal * PI / 180
                    Cos(J) = Amp(J) * Math.Cos(TempNumVal)

                    ' The height for hour M is the plain sum of the 37 cosine terms.
                    TotalDALMELIATideValue(M) = TotalDALMELIATideValue(M) + Cos(J)

                Next J

            Next M

        Catch E As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the whole picture into a new bitmap on every call. The Load handler and the
    ''' handlers that change gage, scale, time frame, cursor, surge option or peak offset all end by
    ''' calling it. It gathers data in a fixed order: time labels, MEOW lists, harmonic tides,
    ''' tide-table offset, then surge. It then draws the grid, labels, curves, approach marker and
    ''' cursor, and last fills the value boxes below the picture for the cursor hour.
    ''' </summary>
    Private Sub DoDALMELIATideGraph()
        ' Draws observed, tide table and computed tides (plus surge values) for the selected gage

        Dim DayTextOffset As Short
        Dim PrevLowerPeakSurgeNumX, PrevLowerPeakSurgeNumY As Single
        Dim StartOfCalendarDayQtrHourIndex As Short
        Dim PrevUpperPeakSurgeNumX, PrevUpperPeakSurgeNumY As Single
        Dim ClosestApchPoint As Date        ' Time when storm makes closest point of approach
        Dim DistToClosestApchPoint As Short
        Dim Num_Tide_Obs As Short         ' Number of non-missing tide table values
        Dim LastCompleteObsTideValue As Short
        Dim HurrevacCenterApchedGage As Short
        Dim AvgTide As Single       ' Sum of diff between tide tables & computed tides

        Dim ObsTimeStr As String = ""
        Dim BorderHeight As Integer
        Dim ImageWidth As Integer
        Dim ImageHeight As Integer
        Dim BorderWidth As Integer
        Dim J As Integer                  ' Selected hour index
        Dim EllipseH As Single
        Dim MidTideVal As Single
        Dim MinTideVal As Single     ' Minimum tide to be plotted
        Dim ScaleVar As Single
        Dim TempNum2 As Single
        Dim TempNum3 As Single
        Dim MaxTideVal As Single     ' Maximum tide value to be plotted
        Dim ForecastStartX As Single
        Dim ArialFont As Font
        Dim RightBlackFont As Font
        Dim CamBlueFont As Font
        Dim DayLoopEnd As Short
        Dim HourText As String = ""
        Dim TempPrntText As String = ""
        Dim PrevIncrement As Single
        Dim DatumText As String = ""
        Dim EllipseW As Single
        Dim TempVar1, TempVar2, TempVar3, TempVar4 As Single
        Dim EllipseX, EllipseY As Single
        Dim blackpen As Drawing.Pen
        Dim bluepen As Drawing.Pen
        Dim TideBitmap As System.Drawing.Bitmap
        Dim LineIncrement As Single
        Dim GraphMinVal As Single
        Dim NextNum As Single
        Dim ClosestApchDate As Date
        Dim ApchName As String
        Dim ActiveTimeZ As String
        Dim GageLat, GageLon As Single
        Dim BitMapGrphics As System.Drawing.Graphics
        Dim TideHorIncrement As Single
        Dim VertInterval As Single
        Dim ClosestApchDist As Short
        Dim N As Short
        Dim LatGap, LonGap As Single
        Dim MinimumGapInHoursTide As Single
        Dim TempStr As String
        Dim NowZTime As Date
        Dim VertGrids As Short
        Dim Fourteen As Short   ' number of horizontal grid divisions on graph
        Dim AvgTideOffset As Single  ' The offset between Tide Table levels and computed Tides
        Dim K As Short
        Dim TideRange As Single
        Dim redpen As Drawing.Pen
        Dim ThisGage As Integer
        Dim PressureGraph As Drawing.Pen
        Dim pencolor As Drawing.Color
        Dim ClosestEdgeCounty As Integer
        Dim CurrObsDTGTime As Date
        Dim ThisTime As Date
        Dim ObsEndTime As Date
        Dim ZtoObsHourOffset As Short
        Dim NumberOfHoursOldObsData As Long
        Dim GapSum As Single
        Dim HorizIncr As Single
        Dim HorizInterval As Single
        Dim PlotX As Single
        Dim PlotY As Single

        Try
            CamBlueFont = New Font("Arial", 10, FontStyle.Bold)
            ArialFont = New Font("Arial", 8, FontStyle.Regular)
            RightBlackFont = New Font("Arial", 8, FontStyle.Bold)
            LoadingTideGraph = True

            With DALMELIATidePicture
                .BorderStyle = BorderStyle.Fixed3D
                ImageWidth = .Width
                ImageHeight = .Height
                BorderWidth = ImageWidth
                BorderHeight = ImageHeight
                ' The bitmap has the picture box's size, so XPos and YPos units map onto the same
                ' pixels the user clicks on.
                TideBitmap = New System.Drawing.Bitmap(BorderWidth, BorderHeight)
                BitMapGrphics = Drawing.Graphics.FromImage(TideBitmap)

                blackpen = New Pen(Color.Black, 1)
                bluepen = New Pen(Color.Blue, 1)
                redpen = New Pen(Color.Red, 1)

                CamBlueFont.Dispose()
                ArialFont.Dispose()
                CamBlueFont = New Font("Arial", 10, FontStyle.Bold)
                ArialFont = New Font("Arial", 8, FontStyle.Regular)

                BitMapGrphics.Clear(Color.White)           ' delete any old bitmaps
                ' The previous bitmap is disposed before the new one is assigned, so repeated
                ' redraws do not keep old images alive.
                If .Image IsNot Nothing Then .Image.Dispose()
                .Image = TideBitmap                        ' Send the tide pic to picture box
                TempStr = ""
                ActiveTimeZ = ""
                ApchName = ""

                ' Loads the tide configuration on first use.
                If DALMELIATidesLoaded = False Then GetDALMELIATidesConfig()

                ThisGage = SelectedDALMELIATideGage

                ' A gage ID that reads as 0 means no current data. The message is shown and the
                ' draw stops, leaving the cleared bitmap without a graph.
                If Val(DALMELIATidalData(ThisGage).GageID) = 0 Then
                    TempStr = " No Current DALMELIA Data found for gage " & vbCr & _
                                     DALMELIATidalConfig(ThisGage).Name
                    MsgBox(TempStr)
                    ' Falling back to the previous gage makes the next draw show the last gage
                    ' that had data. On the first open LastDALMELIATideGage is still 0.
                    SelectedDALMELIATideGage = LastDALMELIATideGage
                    ThisGage = SelectedDALMELIATideGage
                    Exit Sub
                End If

                ' Observation times are Zulu

                ActiveTimeZ = DALMELIATidalData(ThisGage).ObsTimeZ
                ActiveTimeZ = RTrim(ActiveTimeZ)
                ' ObsTimeZ holds a 10-character date followed by the first observation hour in its
                ' last two characters. ThisTime is that first hour and ObsEndTime is 48 hours
                ' later.
                ZtoObsHourOffset = Val(Microsoft.VisualBasic.Right(ActiveTimeZ, 2))       ' extract last two characters (hr)
                CurrObsDTGTime = CDate(Microsoft.VisualBasic.Left(ActiveTimeZ, 10))
                ThisTime = DateAdd("h", ZtoObsHourOffset, CurrObsDTGTime)
                ObsEndTime = DateAdd("h", ZtoObsHourOffset + 48, CurrObsDTGTime)
                ' Current time shifted back by ZtoDaylightOffset hours. Its difference from the
                ' end of observations gives the data age used for the stale-data warnings.
                NowZTime = DateAdd("h", -ZtoDaylightOffset, Now)
                NumberOfHoursOldObsData = 0
                NumberOfHoursOldObsData = DateDiff("h", ObsEndTime, NowZTime)

                ' Scans back from hour 48 for the latest observed value above -90; if none is
                ' found the index keeps its default of 0.
                For N = 48 To 0 Step -1
                    If DALMELIATidalData(ThisGage).ObsTide(N) > -90 Then
                        LastCompleteObsTideValue = N
                        Exit For
                    End If
                Next N

                ' This block runs only when the gage differs from the last one drawn, so redraws
                ' for the same gage keep the lists, the closest-approach hour and the cursor.
                If LastDALMELIATideGage <> SelectedDALMELIATideGage Then
                    MEOWList.Items.Clear()                        ' clear lists everytime gage changes
                    MOMList.Items.Clear()

                    ' Compute closest approach time and closest approach gage

                    MinimumGapInHoursTide = 10000

                    ' Finds the edge point nearest the gage by the sum of absolute latitude and
                    ' longitude differences, over five points for each county with computed winds.
                    For N = 0 To NumCountiesWithWindsComputed - 1
                        For K = 0 To 4
                            LonGap = EdgeCoordsArray(N).Lon(K) - DALMELIATidalConfig(ThisGage).Lon
                            LatGap = EdgeCoordsArray(N).Lat(K) - DALMELIATidalConfig(ThisGage).Lat
                            GapSum = Math.Abs(LonGap) + Math.Abs(LatGap)
                            If GapSum < MinimumGapInHoursTide Then
                                MinimumGapInHoursTide = GapSum
                                ClosestEdgeCounty = N
                            End If
                        Next K
                    Next N

                    GageLat = DALMELIATidalConfig(ThisGage).Lat
                    GageLon = DALMELIATidalConfig(ThisGage).Lon

                    ' Distance, approach name and approach time come back through the by-reference
                    ' arguments.
                    ComputeClosestApchPoint(GageLat, GageLon, HurrevacCenterApchedGage, DistToClosestApchPoint, ApchName, ClosestApchPoint)

                    If ApchName = "" Then ClosestApchDist = 120
                    ClosestApchDist = DistToClosestApchPoint
                    ' Within 120, the approach is kept as whole hours after the first observation
                    ' hour. Otherwise 169 places it past the 0 to 168 range, so no arrow is drawn.
                    If ClosestApchDist < 120 Then
                        ClosestApchDate = ClosestApchPoint
                        ClosestApchHours = 0
                        ClosestApchHours = DateDiff("h", ThisTime, ClosestApchDate)
                    Else
                        ClosestApchHours = 169
                    End If

                    ' Resetting to -1 makes the draw place the cursor on the latest observation
                    ' for the new gage.
                    TideCursorNumHr = -1
                End If

                ' With XPos 8 and YPos 4 the box spans x 56 to 736 and y 64 to 312.
                BoxUprLeftX = XPos * 7                ' set upper left corner of graph box
                BoxUprLeftY = YPos * 16
                BoxLwrRightX = XPos * 92             ' set lower right corner of graph box
                BoxLwrRightY = YPos * 78

                LineIncrement = YPos * 12   ' increment per line for text below graph
                ' 13 vertical divisions: with a 680-pixel box each is about 52.3 pixels, and 12
                ' inner lines are drawn.
                Fourteen = 13                 ' Number of horizontal grid divisions

                BorderWidth = BoxLwrRightX - BoxUprLeftX           ' Length of graph
                HorizInterval = BorderWidth / Fourteen

                PressureGraph = New Pen(Color.Black, 1)
                PressureGraph.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid

                ' Draw major vertical grid lines
                For N = 1 To Fourteen - 1
                    PlotX = BoxUprLeftX + N * HorizInterval
                    PressureGraph.Color = Color.LightGray
                    BitMapGrphics.DrawLine(PressureGraph, PlotX, BoxLwrRightY, PlotX, BoxUprLeftY)
                Next N

                ' Now draw the major horizontal grid lines
                VertGrids = 5
                ' Five horizontal divisions with four inner lines. A 248-pixel box height gives
                ' 49.6 pixels each, and each division stands for one grid step of tide height.
                BorderHeight = BoxLwrRightY - BoxUprLeftY
                VertInterval = BorderHeight / VertGrids

                For N = 1 To VertGrids - 1
                    PlotY = BoxUprLeftY + N * VertInterval
                    BitMapGrphics.DrawLine(PressureGraph, BoxLwrRightX, PlotY, BoxUprLeftX, PlotY)
                Next N

                ' Rectangle takes integers, so the Single corner values are rounded when
                ' converted.
                Dim rect As New System.Drawing.Rectangle(BoxUprLeftX, BoxUprLeftY, BorderWidth, BorderHeight)
                BitMapGrphics.DrawRectangle(PressureGraph, rect)

                ' Recorded after the gage-change block so the next draw for the same gage skips
                ' it.
                LastDALMELIATideGage = SelectedDALMELIATideGage

                ' Order matters. The labels feed the text drawn below, GetGageMEOWs fills the
                ' lists that GetSurgeThisGage reads in exercise mode, and the harmonic tides must
                ' exist before the offset loop adjusts them.
                GetGageTimes(ActiveTimeZ)
                GetGageMEOWs(ThisGage)

                ComputeDALMELIATides(ThisGage, ActiveTimeZ)

                ' Avg the difference between tide tables and computed tides

                For N = 1 To 48
                    ' Averages tide table minus computed tide over hours 1 to 48 where the table
                    ' value is above -10. With table values 3.0 and 3.2 against computed 2.5 and
                    ' 2.6, the offset is (0.5 + 0.6) / 2 = 0.55 feet.
                    If DALMELIATidalData(ThisGage).PredTide(N) > -10 Then
                        Num_Tide_Obs = Num_Tide_Obs + 1
                        AvgTide += DALMELIATidalData(ThisGage).PredTide(N) - TotalDALMELIATideValue(N)
                    End If
                Next N

                ' With no usable table values the offset stays 0 and the computed tides are drawn
                ' unchanged.
                If Num_Tide_Obs > 0 Then AvgTideOffset = AvgTide / Num_Tide_Obs

                ' The offset is added to all 169 hours, so the computed curve from hour 49
                ' continues at the level of the tide-table line.
                For N = 0 To 168
                    TotalDALMELIATideValue(N) = TotalDALMELIATideValue(N) + AvgTideOffset
                Next N

                ' This reads the offset-corrected TotalDALMELIATideValue, so it must stay after the
                ' loop above.
                GetSurgeThisGage()

                TempPrntText = RTrim(DALMELIATidalConfig(ThisGage).Name) & _
                                "    (" & _
                                DALMELIATidalConfig(ThisGage).State & ")" & _
                                "    Gage ID: " & _
                                DALMELIATidalConfig(ThisGage).GageID
                BitMapGrphics.DrawString(TempPrntText, CamBlueFont, Drawing.Brushes.Black, BoxUprLeftX + XPos * 6, YPos * 1)
                ' Str gives a leading space for non-negative values, so the text reads with two
                ' spaces after the equals sign.
                TempPrntText = "LATEST =  " & Str(DALMELIATidalData(ThisGage).ObsTide(LastCompleteObsTideValue)) & " ft Mean Lower Low Water (MLLW)"
                BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, BoxUprLeftX + XPos, YPos * 9)

                TempPrntText = "feet"
                BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, BoxLwrRightX + XPos, YPos * 7)
                TempPrntText = "feet"
                BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, (XPos * 1.5), YPos * 7)
                TempPrntText = "MLLW"
                BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, XPos * 1.5, YPos * 2)
                TempPrntText = DatumText
                BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, BoxLwrRightX + XPos, YPos * 2)

                TempPrntText = "Observed Tide                         Predicted Tide                          Time of Closest Approach of Storm (if within Time Frame)"
                BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, XPos * 2, BoxLwrRightY + (YPos * 0.7) + LineIncrement)

                ' Legend: observed tide circles

                For N = 1 To 4
                    ' Four legend circles 1.7 units apart, starting 14.7 units from the left, the
                    ' same size as the data circles.
                    EllipseX = XPos * 13 + (N * XPos * 1.7)
                    EllipseY = BoxLwrRightY + YPos * 4 + LineIncrement
                    EllipseW = YPos * 1
                    EllipseH = YPos * 1
                    BitMapGrphics.DrawEllipse(bluepen, EllipseX, EllipseY, EllipseW, EllipseH)
                Next N

                ' Legend: predicted tide line
                For N = 1 To 4
                    PressureGraph.Color = Color.Black
                    BitMapGrphics.DrawLine(PressureGraph, XPos * 37, BoxLwrRightY + YPos * 4 + LineIncrement, XPos * 43, BoxLwrRightY + YPos * 4 + LineIncrement)
                Next N

                ' Legend: closest approach arrow
                PlotX = XPos * 97
                PlotY = BoxLwrRightY + LineIncrement - YPos * 3

                PressureGraph.Color = Color.Red

                TempVar1 = PlotX
                TempVar2 = PlotY
                TempVar3 = PlotX
                TempVar4 = PlotY + YPos * 9
                BitMapGrphics.DrawLine(PressureGraph, TempVar1, TempVar2, TempVar3, TempVar4)

                TempVar1 = PlotX
                TempVar2 = PlotY + YPos * 9
                TempVar3 = PlotX - XPos * 0.5
                TempVar4 = PlotY + YPos * 6
                BitMapGrphics.DrawLine(PressureGraph, TempVar1, TempVar2, TempVar3, TempVar4)

                TempVar1 = PlotX
                TempVar2 = PlotY + YPos * 9
                TempVar3 = PlotX + XPos * 0.5
                TempVar4 = PlotY + YPos * 6
                BitMapGrphics.DrawLine(PressureGraph, TempVar1, TempVar2, TempVar3, TempVar4)

                ' Find min and max of plotted values (exclude missing values)

                MinTideVal = 10000

                MaxTideVal = -1000

                For N = 1 To 48
                    If DALMELIATidalData(ThisGage).ObsTide(N) < -90 Then
                    Else
                        If DALMELIATidalData(ThisGage).ObsTide(N) < MinTideVal And DALMELIATidalData(ThisGage).ObsTide(N) > -10 Then
                            MinTideVal = DALMELIATidalData(ThisGage).ObsTide(N)
                        End If
                        If DALMELIATidalData(ThisGage).ObsTide(N) > MaxTideVal Then
                            MaxTideVal = DALMELIATidalData(ThisGage).ObsTide(N)
                        End If
                    End If
                Next N

                For N = 1 To 48
                    If DALMELIATidalData(ThisGage).PredTide(N) < -90 Then
                    Else
                        If DALMELIATidalData(ThisGage).PredTide(N) < MinTideVal And DALMELIATidalData(ThisGage).PredTide(N) > -10 Then
                            MinTideVal = DALMELIATidalData(ThisGage).PredTide(N)
                        End If
                        If DALMELIATidalData(ThisGage).PredTide(N) > MaxTideVal Then
                            MaxTideVal = DALMELIATidalData(ThisGage).PredTide(N)
                        End If
                    End If
                Next N

                For N = 49 To 168
                    If TotalDALMELIATideValue(N) < -90 Then
                    Else
                        If TotalDALMELIATideValue(N) < MinTideVal And TotalDALMELIATideValue(N) > -10 Then
                            MinTideVal = TotalDALMELIATideValue(N)
                        End If
                        If TotalDALMELIATideValue(N) > MaxTideVal Then
                            MaxTideVal = TotalDALMELIATideValue(N)
                        End If
                    End If
                Next N

                ' find Surge's Min & Max (Exclude missing values)
                If DisplayHasSLOSHValues = True Then
                    For N = 49 To 168
                        If ThisGageStormTide(N) < -90 Then
                        Else
                            If ThisGageStormTide(N) < MinTideVal And ThisGageStormTide(N) > -10 Then
                                MinTideVal = ThisGageStormTide(N)
                            End If
                            If ThisGageStormTide(N) > MaxTideVal Then
                                MaxTideVal = ThisGageStormTide(N)
                            End If
                        End If
                    Next N

                End If

                ' Min and max of computed tides

                TempNum2 = 10000
                TempNum3 = 0
                For N = 0 To 168
                    If TotalDALMELIATideValue(N) < -90 Then
                    Else
                        If TotalDALMELIATideValue(N) < TempNum2 And TotalDALMELIATideValue(N) > -10 Then
                            TempNum2 = TotalDALMELIATideValue(N)
                        End If

                        If TotalDALMELIATideValue(N) > TempNum3 Then
                            TempNum3 = TotalDALMELIATideValue(N)
                        End If
                    End If

                Next N

                ' Midpoint of the computed range: max 4.0 and min 0.0 give 4.0 - 2.0 = 2.0.
                ScaleVar = TempNum3 - (TempNum3 - TempNum2) / 2

                ' For any datum other than "M.S.L." the configured MLLW conversion replaces the
                ' midpoint, and the datum's own name labels the right-hand scale.
                If LTrim(RTrim(DALMELIATidalConfig(ThisGage).DatumName)) <> "M.S.L." Then
                    ScaleVar = DALMELIATidalConfig(ThisGage).MLLWConversion
                    DatumText = LTrim(RTrim(DALMELIATidalConfig(ThisGage).DatumName))
                Else
                    DatumText = "M.S.L"
                End If

                TempPrntText = DatumText
                BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, BoxLwrRightX, YPos * 2)

                ' Latest observation re-expressed against the datum: 5.1 feet MLLW with ScaleVar
                ' 2.0 prints 3.1 feet.
                TempPrntText = Format((DALMELIATidalData(ThisGage).ObsTide(LastCompleteObsTideValue) - ScaleVar), "##.#") & " feet " & DatumText
                BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, BoxUprLeftX + XPos * 45, YPos * 9)
                ' Print Date and time of latest observed Tide
                ObsTimeStr = Microsoft.VisualBasic.Left(ObsDataDTG(LastCompleteObsTideValue), 4)

                ' Adds the observation time: the "MMDDHH Z" label becomes "MM/DD  HH Z", built
                ' from its first four and last four characters.
                TempPrntText = TempPrntText & "   AT " & Microsoft.VisualBasic.Left(ObsTimeStr, 2) & "/" & Microsoft.VisualBasic.Right(ObsTimeStr, 2) & "  " & Microsoft.VisualBasic.Right(ObsDataDTG(LastCompleteObsTideValue), 4)
                BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, BoxUprLeftX + XPos * 45, YPos * 9)

                ' If nothing usable was found, the scale falls back to a 1 to 10 foot range.
                If MinTideVal = 10000 Then
                    MinTideVal = 1
                    MaxTideVal = 10
                End If

                TideRange = MaxTideVal - MinTideVal

                ' Picks an unscaled grid step from the spread of values: one fifth of each band's
                ' upper bound up to 6 feet, then slower growth. A range of 2.3 falls in the 2 to
                ' 2.5 band and gives 0.5, while 50 feet falls to Case Else and gives 4.1.
                Select Case TideRange

                    Case 0 To 1
                        TideHorIncrement = 0.2
                    Case 1.00001 To 1.5
                        TideHorIncrement = 0.3
                    Case 1.50001 To 2
                        TideHorIncrement = 0.4
                    Case 2.00001 To 2.5
                        TideHorIncrement = 0.5
                    Case 2.50001 To 3
                        TideHorIncrement = 0.6
                    Case 3.00001 To 3.5
                        TideHorIncrement = 0.7
                    Case 3.50001 To 4
                        TideHorIncrement = 0.8
                    Case 4.00001 To 4.5
                        TideHorIncrement = 0.9
                    Case 4.50001 To 5
                        TideHorIncrement = 1.0
                    Case 5.00001 To 5.5
                        TideHorIncrement = 1.1
                    Case 5.50001 To 6
                        TideHorIncrement = 1.2
                    Case 6.00001 To 7
                        TideHorIncrement = 1.4
                    Case 7.00001 To 8
                        TideHorIncrement = 1.6
                    Case 8.00001 To 9
                        TideHorIncrement = 1.8
                    Case 9.00001 To 10
                        TideHorIncrement = 2.0
                    Case 10.00001 To 15
                        TideHorIncrement = 2.2
                    Case 15.00001 To 20
                        TideHorIncrement = 2.5
                    Case 20.00001 To 25
                        TideHorIncrement = 2.7
                    Case 25.00001 To 30
                        TideHorIncrement = 3.0
                    Case 30.00001 To 35
                        TideHorIncrement = 3.5
                    Case 35.00001 To 40
                        TideHorIncrement = 3.8
                    Case 40.00001 To 45
                        TideHorIncrement = 4.1
                    Case Else
                        TideHorIncrement = 4.1

                End Select

                ' With the default scale of 2, a 0.5 step becomes 1.0 foot per grid line, so the
                ' five divisions show 5 feet.
                TideHorIncrement = TideHorIncrement * TideGraphScale
                ComputedHackIncrement = TideHorIncrement

                ' Center the vertical scale on the middle of the plotted values

                MidTideVal = (MaxTideVal + MinTideVal) / 2
                PrevIncrement = MidTideVal - TideHorIncrement / 2
                GraphMinVal = PrevIncrement - 2 * TideHorIncrement
                NextNum = GraphMinVal + 5 * TideHorIncrement

                For N = 0 To 4
                    ' Labels the top edge and the four inner lines; the bottom edge has no label.
                    ' With the example above they read 4.5, 3.5, 2.5, 1.5 and 0.5.
                    TempPrntText = Format(NextNum - N * TideHorIncrement, "##.0")
                    BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, XPos * 1.5, BoxUprLeftY + N * VertInterval - YPos * 3)

                    ' Right hand scale is relative to the datum
                    TempPrntText = Format(NextNum - ScaleVar - N * TideHorIncrement, "##.0")
                    BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, BoxLwrRightX + XPos, BoxUprLeftY + N * VertInterval - YPos * 3)
                Next N

                ' Pixels per hour: 680 pixels over 6 times 13 = 78 hours gives about 8.72 pixels
                ' per hour.
                HorizontalDataInterval = Math.Abs(BoxLwrRightX - BoxUprLeftX) / (HorizontalIntervalInHours * Fourteen)   ' horizontal distance between hours
                ' Pixels per foot: 248 pixels over a 5-foot range gives 49.6.
                HorizIncr = Math.Abs(BoxLwrRightY - BoxUprLeftY) / (NextNum - GraphMinVal)

                ' Observed tides (circles) for the 48 hours of observations

                For N = 0 To 48
                    If DALMELIATidalData(ThisGage).ObsTide(N) > -10 Then
                        EllipseX = BoxUprLeftX + (HorizontalDataInterval * (N + 1))
                        EllipseY = BoxLwrRightY - (DALMELIATidalData(ThisGage).ObsTide(N) - GraphMinVal) * HorizIncr
                        EllipseW = YPos * 1
                        EllipseH = YPos * 1
                        BitMapGrphics.DrawEllipse(bluepen, EllipseX, EllipseY, EllipseW, EllipseH)
                    End If
                Next N

                ' Tide table values for the 48 hours of observations
                For N = 0 To 48
                    ' Each segment joins hour N-1 to hour N, so drawing starts at N=1. A segment
                    ' is drawn only when both hours have values.
                    If N > 0 AndAlso DALMELIATidalData(ThisGage).PredTide(N) > -10 AndAlso DALMELIATidalData(ThisGage).PredTide(N - 1) > -10 Then
                        TempVar1 = BoxUprLeftX + (HorizontalDataInterval * N)
                        TempVar2 = BoxLwrRightY - (DALMELIATidalData(ThisGage).PredTide(N - 1) - GraphMinVal) * HorizIncr
                        TempVar3 = BoxUprLeftX + (HorizontalDataInterval * (N + 1))
                        TempVar4 = BoxLwrRightY - (DALMELIATidalData(ThisGage).PredTide(N) - GraphMinVal) * HorizIncr
                        BitMapGrphics.DrawLine(blackpen, TempVar1, TempVar2, TempVar3, TempVar4)
                    End If
                Next N

                ' Computed tides from hour 49 until end of time frame
                For N = 49 To (HorizontalIntervalInHours * Fourteen) - 1
                    If N > 0 And TotalDALMELIATideValue(N) > -10 Then
                        TempVar1 = BoxUprLeftX + (HorizontalDataInterval * N)
                        TempVar2 = BoxLwrRightY - (TotalDALMELIATideValue(N - 1) - GraphMinVal) * HorizIncr
                        ' TempVar3 and TempVar4 still hold the end point of the last tide-table
                        ' segment drawn above. If the segment ending at hour 48 was not drawn,
                        ' they hold the end of an earlier drawn segment instead.
                        If N = 49 Then        ' connect to end of tide table line
                            TempVar1 = TempVar3
                            TempVar2 = TempVar4
                        End If
                        TempVar3 = BoxUprLeftX + (HorizontalDataInterval * (N + 1))
                        TempVar4 = BoxLwrRightY - (TotalDALMELIATideValue(N) - GraphMinVal) * HorizIncr
                        BitMapGrphics.DrawLine(blackpen, TempVar1, TempVar2, TempVar3, TempVar4)
                    End If
                Next N

                ' Plot surge values if present

                If DisplayHasSLOSHValues = True And SLOSHUnlocked = True Then
                    For N = 48 To (HorizontalIntervalInHours * Fourteen) - 1

                        ' In surge mode every hour from 48 on gets a red circle. In exercise mode
                        ' only the cursor hour does, and the GoTo jumps straight to the band
                        ' drawing.
                        If N = TideCursorNumHr Or DefaultSurgeDisplay = True Then
                            pencolor = Color.Red
                        Else
                            GoTo SkipRedHighlightedBox
                        End If

                        If N > 0 And ThisGageStormTide(N) > -10 Then
                            EllipseX = BoxUprLeftX + (HorizontalDataInterval * (N + 1))
                            EllipseY = BoxLwrRightY - (ThisGageStormTide(N) - GraphMinVal) * HorizIncr
                            EllipseW = YPos * 1
                            EllipseH = YPos * 1
                            BitMapGrphics.DrawEllipse(redpen, EllipseX, EllipseY, EllipseW, EllipseH)
                        End If
SkipRedHighlightedBox:
                        ' Exercise-mode bands: each hour's upper and lower points are joined to
                        ' the previous hour's by grey lines. The previous points start at 0, so
                        ' the first hour only seeds them.
                        If N > 0 And ThisGageStormTide(N) > -10 And DefaultSurgeDisplay = False Then
                            TempVar3 = BoxUprLeftX + (HorizontalDataInterval * (N + 1))
                            TempVar4 = BoxLwrRightY - (ThisGagePeakTideUpperRange(N) - GraphMinVal) * HorizIncr
                            If PrevUpperPeakSurgeNumX > 0 And PrevUpperPeakSurgeNumY > 0 Then
                                PressureGraph.Color = Color.LightGray
                                TempVar1 = PrevUpperPeakSurgeNumX
                                TempVar2 = PrevUpperPeakSurgeNumY
                                BitMapGrphics.DrawLine(PressureGraph, TempVar1, TempVar2, TempVar3, TempVar4)
                            End If

                            PrevUpperPeakSurgeNumX = TempVar3
                            PrevUpperPeakSurgeNumY = TempVar4

                            TempVar3 = BoxUprLeftX + (HorizontalDataInterval * (N + 1))
                            TempVar4 = BoxLwrRightY - (ThisGagePeakTideLowerRange(N) - GraphMinVal) * HorizIncr
                            If PrevLowerPeakSurgeNumX > 0 And PrevLowerPeakSurgeNumY > 0 Then
                                PressureGraph.Color = Color.LightGray
                                TempVar1 = PrevLowerPeakSurgeNumX
                                TempVar2 = PrevLowerPeakSurgeNumY
                                BitMapGrphics.DrawLine(PressureGraph, TempVar1, TempVar2, TempVar3, TempVar4)
                            End If
                            PrevLowerPeakSurgeNumX = TempVar3
                            PrevLowerPeakSurgeNumY = TempVar4
                        End If
                    Next N
                End If

                ' Draw red arrow and dashed line for time of closest approach

                If ClosestApchHours > 1 And ClosestApchHours < 169 Then
                    If ClosestApchHours < HorizontalIntervalInHours * 13 Then   ' only if within time frame
                        PlotX = BoxUprLeftX + HorizontalDataInterval * (ClosestApchHours + 1)
                        PlotY = BoxUprLeftY
                        TempVar1 = PlotX
                        TempVar2 = PlotY
                        TempVar3 = TempVar1
                        TempVar4 = TempVar2 + YPos * 9
                        BitMapGrphics.DrawLine(redpen, TempVar1, TempVar2, TempVar3, TempVar4)

                        TempVar1 = TempVar3
                        TempVar2 = TempVar4
                        TempVar3 = PlotX - XPos * 0.5
                        TempVar4 = PlotY + YPos * 6
                        BitMapGrphics.DrawLine(redpen, TempVar1, TempVar2, TempVar3, TempVar4)

                        TempVar1 = PlotX
                        TempVar2 = PlotY + YPos * 9
                        TempVar3 = PlotX + XPos * 0.5
                        TempVar4 = PlotY + YPos * 6
                        BitMapGrphics.DrawLine(redpen, TempVar1, TempVar2, TempVar3, TempVar4)

                        ' Dashed line below the arrow: 4-unit dashes every 10 units, ending 59
                        ' units below the box top.
                        TempVar1 = PlotX
                        TempVar2 = PlotY + YPos * 15
                        TempVar3 = PlotX
                        TempVar4 = PlotY + YPos * 19
                        BitMapGrphics.DrawLine(redpen, TempVar1, TempVar2, TempVar3, TempVar4)

                        TempVar1 = PlotX
                        TempVar2 = PlotY + YPos * 25
                        TempVar3 = PlotX
                        TempVar4 = PlotY + YPos * 29
                        BitMapGrphics.DrawLine(redpen, TempVar1, TempVar2, TempVar3, TempVar4)

                        TempVar1 = PlotX
                        TempVar2 = PlotY + YPos * 35
                        TempVar3 = PlotX
                        TempVar4 = PlotY + YPos * 39
                        BitMapGrphics.DrawLine(redpen, TempVar1, TempVar2, TempVar3, TempVar4)

                        TempVar1 = PlotX
                        TempVar2 = PlotY + YPos * 45
                        TempVar3 = PlotX
                        TempVar4 = PlotY + YPos * 49
                        BitMapGrphics.DrawLine(redpen, TempVar1, TempVar2, TempVar3, TempVar4)

                        TempVar1 = PlotX
                        TempVar2 = PlotY + YPos * 55
                        TempVar3 = PlotX
                        TempVar4 = PlotY + YPos * 59
                        BitMapGrphics.DrawLine(redpen, TempVar1, TempVar2, TempVar3, TempVar4)
                    End If
                End If

                ' Write Day information 
                DayTextOffset = DayTextOffset + 1 * YPos

                ' One time label per inner grid line, with N running interval-1, 2*interval-1 and
                ' so on. Because hour N sits at N + 1 hour-widths, hour k*interval - 1 lands
                ' exactly on grid line k; for a 6-hour interval the 12 labels show hours 5, 11, up
                ' to 71.
                DayLoopEnd = 12 * HorizontalIntervalInHours
                For N = HorizontalIntervalInHours - 1 To DayLoopEnd Step HorizontalIntervalInHours
                    StartOfCalendarDayQtrHourIndex = StartOfCalendarDayQtrHourIndex + 1
                    ' The "HH Z" part goes on the upper row and "MM/DD" on the row below.
                    HourText = Microsoft.VisualBasic.Right(FcstDataDTG(N), 4)
                    ObsTimeStr = Microsoft.VisualBasic.Left(FcstDataDTG(N), 4)         ' month and day
                    ObsTimeStr = Microsoft.VisualBasic.Left(ObsTimeStr, 2) + "/" + Microsoft.VisualBasic.Right(ObsTimeStr, 2)
                    BitMapGrphics.DrawString(HourText, ArialFont, Drawing.Brushes.Black, BoxUprLeftX + StartOfCalendarDayQtrHourIndex * HorizInterval - XPos * 2, BoxLwrRightY + YPos * 1.5 - DayTextOffset)
                    BitMapGrphics.DrawString(ObsTimeStr, ArialFont, Drawing.Brushes.Black, BoxUprLeftX + StartOfCalendarDayQtrHourIndex * HorizInterval - XPos * 2.5, BoxLwrRightY + YPos * 6.4 - DayTextOffset)
                Next N

                ' Vertical line at end of observations (white first, then gray)

                ForecastStartX = BoxUprLeftX + HorizontalDataInterval * 48

                TempVar1 = ForecastStartX
                TempVar2 = BoxLwrRightY
                TempVar3 = ForecastStartX
                TempVar4 = BoxUprLeftY
                PressureGraph.Color = Color.White
                BitMapGrphics.DrawLine(PressureGraph, TempVar1, TempVar2, TempVar3, TempVar4)

                TempVar1 = ForecastStartX
                TempVar2 = BoxLwrRightY
                TempVar3 = ForecastStartX
                TempVar4 = BoxUprLeftY
                PressureGraph.Color = Color.Gray
                BitMapGrphics.DrawLine(PressureGraph, TempVar1, TempVar2, TempVar3, TempVar4)

                ' Header text for surge mode; the Else branch writes the exercise-mode notes.
                If SLOSHOption.Checked = True Then
                    ' IF SLOSH AVAILABLE, THEN PRINT RED GUIDANCE available at top of display

                    If DisplayHasSLOSHValues = True And SLOSHUnlocked = True Then
                        TempPrntText = "Latest Available SLOSH Guidance " & CurrentSLOSHDTG
                        BitMapGrphics.DrawString(TempPrntText, RightBlackFont, Drawing.Brushes.Red, XPos * 10, YPos * 18)
                    Else
                        ' Warn if observed data is more than a day old
                        If Math.Abs(NumberOfHoursOldObsData) > 30 And Math.Abs(NumberOfHoursOldObsData) < 72 Then
                            TempPrntText = "Observed Tides are 1 to 3 days old)"
                            BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Red, XPos * 9, YPos * 20)
                        End If
                        ' Warn if observed data is more than 3 days old
                        If Math.Abs(NumberOfHoursOldObsData) >= 72 Then
                            TempPrntText = "Observed Tide Values are OLD"
                            BitMapGrphics.DrawString(TempPrntText, RightBlackFont, Drawing.Brushes.Red, XPos * 35, YPos * 18)
                        End If
                    End If

                    ' The click hint moves left when surge values are shown, clear of the text
                    ' placed at 60 units.
                    If DisplayHasSLOSHValues = True Then
                        PlotX = XPos * 10
                    Else
                        PlotX = XPos * 22
                    End If

                    TempPrntText = "Click on graph to show values (in boxes below) for a specific hour"
                    BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, PlotX, YPos * 23)

                    If DisplayHasSLOSHValues = True Then
                        TempPrntText = "Use <-Peak and Peak-> buttons below to "
                        BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, XPos * 60, YPos * 67)
                        TempPrntText = "adjust time of Peak Surge +/- 6 hours (" & Format(Str(TimeOfPeakSurgeOffset), "0") & ")"
                        BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, XPos * 60, YPos * 72)
                    End If

                Else
                    ' Exercise MEOWs and MOMs

                    If DisplayHasSLOSHValues = True Then
                        ' Exercise labels are written only when the gage file produced MEOW
                        ' entries.
                        If MEOWList.Items.Count > 0 Then

                            If MEOWOption.Checked = True Then
                                TempPrntText = "EXERCISE MEOW- Not a forecast!"
                            Else
                                TempPrntText = "EXERCISE MOM- Not a forecast!"
                            End If
                            BitMapGrphics.DrawString(TempPrntText, RightBlackFont, Drawing.Brushes.Red, XPos * 10, YPos * 20)

                            ' Print Category for MEOW/Mom

                            If MEOWOption.Checked = True Then
                                ' The first 25 characters of the selected entry name the class and
                                ' motion shown in red.
                                TempPrntText = Microsoft.VisualBasic.Left(MEOWList.Items.Item(MEOWList.SelectedIndex), 25)
                            Else
                                TempPrntText = Microsoft.VisualBasic.Left(MOMList.Items.Item(MOMList.SelectedIndex), 25)
                            End If
                            BitMapGrphics.DrawString(TempPrntText, RightBlackFont, Drawing.Brushes.Red, XPos * 10, YPos * 27)

                            TempPrntText = "Peak Surge" & Str(ThisMEOWMaxSurge) & " ft"
                            BitMapGrphics.DrawString(TempPrntText, RightBlackFont, Drawing.Brushes.Red, XPos * 10, YPos * 34)
                            TempPrntText = "Grey bands are peak MEOW surge"
                            BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, (XPos * 62), (YPos * 17))
                            TempPrntText = "(+/- 20%) added to predicted tides"
                            BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, (XPos * 62), (YPos * 22))
                            TempPrntText = "Click on graph to show values (in boxes below) for a specific hour"
                            BitMapGrphics.DrawString(TempPrntText, ArialFont, Drawing.Brushes.Black, XPos * 27, YPos * 72)
                        End If
                    End If
                End If

                ' Display selected hour and its values

                J = TideCursorNumHr
                If J < 0 Then
                    J = LastCompleteObsTideValue
                    TideCursorNumHr = LastCompleteObsTideValue
                End If
                If J > HorizontalIntervalInHours * 13 - 1 Then
                    J = HorizontalIntervalInHours * 13 - 1
                    TideCursorNumHr = J
                End If
                ' Short green ticks, 5 units long at the top and bottom of the box, mark the
                ' latest observation regardless of the cursor.
                PlotX = BoxUprLeftX + HorizontalDataInterval * (LastCompleteObsTideValue + 1)
                TempVar1 = PlotX
                TempVar2 = BoxLwrRightY - (5 * YPos)
                TempVar3 = PlotX
                TempVar4 = BoxLwrRightY
                PressureGraph.Color = Color.Green
                BitMapGrphics.DrawLine(PressureGraph, TempVar1, TempVar2, TempVar3, TempVar4)
                TempVar1 = PlotX
                TempVar2 = (5 * YPos) + BoxUprLeftY
                TempVar3 = PlotX
                TempVar4 = BoxUprLeftY
                PressureGraph.Color = Color.Green
                BitMapGrphics.DrawLine(PressureGraph, TempVar1, TempVar2, TempVar3, TempVar4)

                ' Cursor line at the selected hour

                If J > -1 Then
                    PlotX = BoxUprLeftX + HorizontalDataInterval * (J + 1)
                    TempVar1 = PlotX
                    TempVar2 = BoxLwrRightY
                    TempVar3 = PlotX
                    TempVar4 = BoxUprLeftY
                    PressureGraph.Color = Color.White
                    BitMapGrphics.DrawLine(PressureGraph, TempVar1, TempVar2, TempVar3, TempVar4)
                    TempVar1 = PlotX
                    TempVar2 = BoxLwrRightY
                    TempVar3 = PlotX
                    TempVar4 = BoxUprLeftY
                    PressureGraph.Color = Color.Gray
                    BitMapGrphics.DrawLine(PressureGraph, TempVar1, TempVar2, TempVar3, TempVar4)

                End If


                ' Hours before 48 show gage data. Str prints missing values as " -99.99", which
                ' the checks turn into N/A. A residual with a missing observation, such as -99.99
                ' - 2.0 = -101.99, falls below -10 and is also shown as N/A.
                If J < 48 Then

                    ObsTideText.Text = " " & Str(DALMELIATidalData(SelectedDALMELIATideGage).ObsTide(J))
                    PredictedTideText.Text = " " & Str(DALMELIATidalData(SelectedDALMELIATideGage).PredTide(J))
                    ResidualText.Text = " " & Format(DALMELIATidalData(SelectedDALMELIATideGage).ObsTide(J) - DALMELIATidalData(SelectedDALMELIATideGage).PredTide(J), " ##.##")
                    If ObsTideText.Text = " -99.99" Then ObsTideText.Text = " N/A"
                    If PredictedTideText.Text = " -99.99" Then PredictedTideText.Text = " N/A"
                    If Val(ResidualText.Text) < -10 Then ResidualText.Text = " N/A"

                    ObsTimeStr = Microsoft.VisualBasic.Left(ObsDataDTG(J), 4)
                    TempPrntText = Microsoft.VisualBasic.Left(ObsTimeStr, 2) + "/" + Microsoft.VisualBasic.Right(ObsTimeStr, 2) + "  " + Microsoft.VisualBasic.Right(ObsDataDTG(J), 4)
                    ObsLabel.Text = "Observed"
                    TableLabel.Text = "TideTable"
                    TimeText.Text = TempPrntText
                Else
                    TableLabel.Text = "TideTable"
                    ' From hour 48 in surge mode the boxes show storm tide, computed tide and
                    ' their difference (the surge part), with times from the forecast labels.
                    If DisplayHasSLOSHValues = True Then
                        ObsLabel.Text = "Guidance"
                        ObsTideText.Text = " " + Format(ThisGageStormTide(J), " ##.##")
                        PredictedTideText.Text = Format(TotalDALMELIATideValue(J), " ##.##")
                        ResidualText.Text = " " + Format(ThisGageStormTide(J) - TotalDALMELIATideValue(J), " ##.##")
                        If ObsTideText.Text = " -99.99" Then ObsTideText.Text = " N/A"
                        If PredictedTideText.Text = " -99.99" Then PredictedTideText.Text = " N/A"
                        If Val(ResidualText.Text) < -10 Then ResidualText.Text = " N/A"

                        ObsTimeStr = Microsoft.VisualBasic.Left(FcstDataDTG(J), 4)
                        TempPrntText = Microsoft.VisualBasic.Left(ObsTimeStr, 2) + "/" + Microsoft.VisualBasic.Right(ObsTimeStr, 2) + "  " + Microsoft.VisualBasic.Right(FcstDataDTG(J), 4)
                        TimeText.Text = TempPrntText
                    Else

                        ' Without surge values only the computed tide has a value, and the
                        ' observed and residual boxes read N/A.
                        ObsLabel.Text = "Observed"
                        ObsTideText.Text = " N/A"
                        PredictedTideText.Text = Format(TotalDALMELIATideValue(J), " ##.##")
                        If PredictedTideText.Text = " -99.99" Then PredictedTideText.Text = " N/A"
                        If ObsTideText.Text = " -99.99" Then ObsTideText.Text = " N/A"

                        ResidualText.Text = " N/A"
                        ObsTimeStr = Microsoft.VisualBasic.Left(FcstDataDTG(J), 4)
                        TempPrntText = Microsoft.VisualBasic.Left(ObsTimeStr, 2) + "/" + Microsoft.VisualBasic.Right(ObsTimeStr, 2) + "  " + Microsoft.VisualBasic.Right(FcstDataDTG(J), 4)
                        TimeText.Text = TempPrntText
                    End If

                End If

                Me.BringToFront()

            End With

        Catch E As Exception

        Finally
            ' Runs on every exit from the Try, including the early Exit Sub for a gage without
            ' data and any swallowed exception.
            DisposeGraphItems(BitMapGrphics, PressureGraph, blackpen, bluepen, redpen, CamBlueFont, ArialFont, RightBlackFont)
        End Try

    End Sub
    ''' <summary>
    ''' Builds the MEOW and MOM lists for a gage from a text table in the tides folder, named after
    ''' the gage ID with extension ".hgt". The file is scanned line by line. Header lines set the
    ''' basin datum and the column start of each storm class, and data lines become entries of class
    ''' text, a six-character piece and a four-character value. The entries are then regrouped by
    ''' class and by a two-digit number into MEOWList, and the largest value per class goes into
    ''' MOMList. GetSurgeThisGage later reads the selected entry's last six characters as the peak
    ''' surge.
    ''' </summary>
    Private Sub GetGageMEOWs(ByVal ThisGage As Integer)

        Dim BadSLOSHFile As Boolean           ' True if pre-version 3.0 File
        Dim SLOSHMEOWType As String           ' Basin abbreviation of the MEOW file
        Dim CatNo As Short                    ' MEOW or MOM Category No. (0-5)
        Dim SearchText As String
        Dim Cat1 As Boolean                   ' Flag to indicate Cat 1 Is Present
        Dim Cat1Start As Short                ' Start position in string of Category1
        Dim Cat2 As Boolean                   ' Flag to indicate Cat 2 Is Present
        Dim Cat2Start As Short                ' Start position in string of Category2
        Dim Cat3 As Boolean                   ' Flag to indicate Cat 3 Is Present
        Dim Cat3Start As Short                ' Start position in string of Category3
        Dim Cat4 As Boolean                   ' Flag to indicate Cat 4 Is Present
        Dim Cat4Start As Short                ' Start position in string of Category4
        Dim Cat5 As Boolean                   ' Flag to indicate Cat 5 is Present
        Dim Cat5Start As Short                ' Start position in string of Category5
        Dim Trop As Boolean                   ' Flag to indicate Tropstm Is Present
        Dim Tropstart As Short                ' Start position in string of Tropical Storm
        Dim ArrayRecord As Short              ' Array number in text array
        Dim SkipLine As String
        Dim FoundFile As String
        Dim SaveFloatFile As String           ' Name of MEOW Tide file
        Dim BlankLineFound As Boolean
        Dim SurgeDatum As Single              ' Surge datum for location being addressed
        Dim GageIDStr As String
        Dim K As Short
        Dim TempNum4 As Short
        Dim ReadText As String
        Dim CatField As String
        Dim ImbedPos As Short                 ' Position of string imbedded in string
        Dim TimePos As Short
        Dim TempPrntText As String
        Dim GageMEOWs() As String             ' Holds MEOWs for current gage
        Dim TempOpenStr As String
        Dim MOMComputedMaxVal As Single
        Dim TransString As String
        Dim MOMMaxVal As Single               ' MOM maximum value
        Dim MaxVal As Single                  ' Maximum value over time for MEOW
        Dim TempSingleVal As Single           ' Temp storage for single variables
        Dim M As Short
        Dim CatText As String                 ' First part of text for category entry
        Dim TempNum As Single

        Try

            ' The lists are filled once per gage. DoDALMELIATideGraph clears them when the gage
            ' changes.
            If MEOWList.Items.Count = 0 Then
                GageIDStr = ""
                SaveFloatFile = ""
                FoundFile = ""
                TempPrntText = ""
                ReadText = ""
                CatField = ""
                TempOpenStr = ""
                CatText = ""
                SearchText = ""
                SLOSHMEOWType = ""
                SkipLine = ""
                TransString = ""
                ' Up to 500 entries fit, starting at index 1, because the counter is advanced
                ' before each store. More rows raise an error that the Catch handles by closing
                ' the file, and the lists stay empty because they are filled only after the read
                ' loop.
                ReDim GageMEOWs(500)     ' String array to hold Map Header Info before parsed

                GageIDStr = DALMELIATidalData(ThisGage).GageID
                SaveFloatFile = A_PublicSubs.DefaultTidesDir & "\" & LTrim(RTrim(GageIDStr)) & ".hgt"
                ' Dir returns an empty string when the file is missing. The lists then stay empty,
                ' and GetSurgeThisGage returns after copying the observations.
                FoundFile = Dir(SaveFloatFile)

                If FoundFile <> "" Then

                    ' File number 1 is used for every read below; the FileClose calls without
                    ' arguments close it.
                    FileOpen(1, SaveFloatFile, OpenMode.Input)


                    Do Until EOF(1)
                        ReadText = LineInput(1)
                        ' Padding keeps fixed-column Mid and Right reads on short lines returning
                        ' blanks.
                        ReadText = ReadText & "                                                             "

                        ' The basin check runs before the replacements, which only touch the
                        ' storm-class header phrases.
                        ImbedPos = InStr(ReadText, "Basin =")                   ' Determines if Basin is included
                        ReadText = ReadText.Replace("Tropical Storm Feet Abv Datum,", "Tropical Storm     ")
                        ReadText = ReadText.Replace("Feet Abv Datum,", "        ")
                        If ImbedPos > 0 Then
                            ' The last three non-blank characters of a basin line name the basin.
                            ' The table below sets the datum subtracted from every value in this
                            ' file, with 1 for codes not listed.
                            SLOSHMEOWType = Microsoft.VisualBasic.Right(RTrim(ReadText), 3)


                            Select Case LCase(SLOSHMEOWType)
                                Case "pnb"
                                    SurgeDatum = 1
                                Case "bos"
                                    SurgeDatum = 5
                                Case "pvd"
                                    SurgeDatum = 1
                                Case "ny2"
                                    SurgeDatum = 1
                                Case "de2"
                                    SurgeDatum = 1
                                Case "acy"
                                    SurgeDatum = 1
                                Case "oce"
                                    SurgeDatum = 1
                                Case "cp2"
                                    SurgeDatum = 1
                                Case "orf"
                                    SurgeDatum = 1
                                Case "eht"
                                    SurgeDatum = 1
                                Case "ilm"
                                    SurgeDatum = 3.5
                                Case "che"
                                    SurgeDatum = 3.5
                                Case "svn"
                                    SurgeDatum = 5
                                Case "ssi"
                                    SurgeDatum = 5
                                Case "jax"
                                    SurgeDatum = 3.5
                                Case "cof"
                                    SurgeDatum = 1
                                Case "pbi"
                                    SurgeDatum = 2.5
                                Case "hmi"
                                    SurgeDatum = 2
                                Case "eky"
                                    SurgeDatum = 2
                                Case "fmy"
                                    SurgeDatum = 2
                                Case "etp"
                                    SurgeDatum = 0
                                Case "tpa"
                                    SurgeDatum = 0
                                Case "cdr"
                                    SurgeDatum = 2.5
                                Case "apc"
                                    SurgeDatum = 2.5
                                Case "pam"
                                    SurgeDatum = 2
                                Case "epn"
                                    SurgeDatum = 2
                                Case "emo"
                                    SurgeDatum = 2
                                Case "bix"
                                    SurgeDatum = 2
                                Case "ms2"
                                    SurgeDatum = 0
                                Case "lft"
                                    SurgeDatum = 2
                                Case "ebp"
                                    SurgeDatum = 2
                                Case "gl2"
                                    SurgeDatum = 0
                                Case "psx"
                                    SurgeDatum = 2
                                Case "cr2"
                                    SurgeDatum = 2
                                Case "br2"
                                    SurgeDatum = 2
                                Case Else
                                    SurgeDatum = 1
                            End Select
                        End If

                        ' The first heading only sets BlankLineFound. Each later heading clears
                        ' the six column flags, so a new table block starts without the previous
                        ' block's columns. The clearing runs before the column searches on the
                        ' same line, which set the flags again for the columns this heading names.
                        ' The three lines after a heading are skipped.
                        ImbedPos = InStr(ReadText, "Category")                   ' Determines if a category heading follows
                        If ImbedPos > 0 Then
                            If BlankLineFound = False Then
                                BlankLineFound = True
                            Else
                                Trop = False
                                Cat1 = False
                                Cat2 = False
                                Cat3 = False
                                Cat4 = False
                                Cat5 = False
                            End If
                            For K = 1 To 3
                                SkipLine = LineInput(1)
                            Next
                        End If

                        ' Each heading found records its 1-based column, and data lines are cut at
                        ' those columns until a later heading clears them.
                        ImbedPos = InStr(ReadText, "Tropical Storm")            ' finds start position of Tropstm line
                        If ImbedPos > 0 Then
                            Trop = True
                            Tropstart = ImbedPos
                        End If

                        ImbedPos = InStr(ReadText, "Category 1")               ' finds start position of Cat 1 line
                        If ImbedPos > 0 Then
                            Cat1 = True
                            Cat1Start = ImbedPos
                        End If

                        ImbedPos = InStr(ReadText, "Category 2")               ' finds start position of Cat 2 line
                        If ImbedPos > 0 Then
                            Cat2 = True
                            Cat2Start = ImbedPos
                        End If

                        ImbedPos = InStr(ReadText, "Category 3")               ' finds start position of Cat 3 line
                        If ImbedPos > 0 Then
                            Cat3 = True
                            Cat3Start = ImbedPos
                        End If

                        ImbedPos = InStr(ReadText, "Category 4")               ' finds start position of Cat 4 line
                        If ImbedPos > 0 Then
                            Cat4 = True
                            Cat4Start = ImbedPos
                        End If

                        ImbedPos = InStr(ReadText, "Category 5")               ' finds start position of Cat 5 line
                        If ImbedPos > 0 Then
                            Cat5 = True
                            Cat5Start = ImbedPos
                        End If

                        ' On data lines, each active column's 12-character field is checked, and a
                        ' field containing "I3" or "I2" is skipped for that line.
                        If LTrim(RTrim(ReadText)) <> "" And BadSLOSHFile = False Then
                            If Trop = True Then                                   ' Get Tropstm Info
                                CatField = Mid(ReadText, Tropstart, 12)
                                If InStr(CatField, "I3") > 0 Or InStr(CatField, "I2") > 0 Then GoTo SkipTrop
                                CatText = "TropStm moving "
                                ' The entry is the class text, then the first six characters at
                                ' the column (left-trimmed and upper-cased), five spaces, and the
                                ' four characters starting 11 past the column, which hold the
                                ' value read later.
                                TempOpenStr = UCase(LTrim(Mid(ReadText, Tropstart, 6))) + "     " + Mid(ReadText, Tropstart + 11, 4)
                                If LTrim(RTrim(TempOpenStr)) <> "" Then
                                    ArrayRecord = ArrayRecord + 1
                                    GageMEOWs(ArrayRecord) = RTrim(CatText + TempOpenStr)
                                End If
                            End If

' Each label follows one column's block, so skipping a field carries on with the next column.
SkipTrop:
                            If Cat1 = True Then                                   ' Get Category 1 Info
                                CatField = Mid(ReadText, Cat1Start, 12)
                                If InStr(CatField, "I3") > 0 Or InStr(CatField, "I2") > 0 Then GoTo SkipCat1
                                CatText = "Cat 1 moving "
                                TempOpenStr = UCase(LTrim(Mid(ReadText, Cat1Start, 6))) + "     " + Mid(ReadText, Cat1Start + 11, 4)
                                If LTrim(RTrim(TempOpenStr)) <> "" Then
                                    ArrayRecord = ArrayRecord + 1
                                    GageMEOWs(ArrayRecord) = RTrim(CatText + TempOpenStr)
                                End If
                            End If

SkipCat1:
                            If Cat2 = True Then                                   ' Get Category 2 Info
                                CatField = Mid(ReadText, Cat2Start, 12)
                                If InStr(CatField, "I3") > 0 Or InStr(CatField, "I2") > 0 Then GoTo SkipCat2
                                CatText = "Cat 2 moving "
                                TempOpenStr = UCase(LTrim(Mid(ReadText, Cat2Start, 6))) + "     " + Mid(ReadText, Cat2Start + 11, 4)
                                If LTrim(RTrim(TempOpenStr)) <> "" Then
                                    ArrayRecord = ArrayRecord + 1
                                    GageMEOWs(ArrayRecord) = RTrim(CatText + TempOpenStr)
                                End If
                            End If

SkipCat2:
                            If Cat3 = True Then                                  ' Get Category 3 Info
                                CatField = Mid(ReadText, Cat3Start, 12)
                                If InStr(CatField, "I3") > 0 Or InStr(CatField, "I2") > 0 Then GoTo SkipCat3
                                CatText = "Cat 3 moving "
                                TempOpenStr = UCase(LTrim(Mid(ReadText, Cat3Start, 6))) + "     " + Mid(ReadText, Cat3Start + 11, 4)
                                If LTrim(RTrim(TempOpenStr)) <> "" Then
                                    ArrayRecord = ArrayRecord + 1
                                    GageMEOWs(ArrayRecord) = RTrim(CatText + TempOpenStr)
                                End If
                            End If

SkipCat3:
                            If Cat4 = True Then                                    ' Get Category 4 Info
                                CatField = Mid(ReadText, Cat4Start, 12)
                                If InStr(CatField, "I3") > 0 Or InStr(CatField, "I2") > 0 Then GoTo SkipCat4
                                CatText = "Cat 4 moving "
                                TempOpenStr = UCase(LTrim(Mid(ReadText, Cat4Start, 6))) + "     " + Mid(ReadText, Cat4Start + 11, 4)
                                If LTrim(RTrim(TempOpenStr)) <> "" Then
                                    ArrayRecord = ArrayRecord + 1
                                    GageMEOWs(ArrayRecord) = RTrim(CatText + TempOpenStr)
                                End If
                            End If

SkipCat4:
                            If Cat5 = True Then                                 ' Get Category 5 Info
                                CatField = Mid(ReadText, Cat5Start, 12)
                                If InStr(CatField, "I3") > 0 Or InStr(CatField, "I2") > 0 Then GoTo SkipCat5
                                CatText = "Cat 5 moving "
                                TempOpenStr = UCase(LTrim(Mid(ReadText, Cat5Start, 6))) + "     " + Mid(ReadText, Cat5Start + 11, 4)
                                If LTrim(RTrim(TempOpenStr)) <> "" Then
                                    ArrayRecord = ArrayRecord + 1
                                    GageMEOWs(ArrayRecord) = RTrim(CatText + TempOpenStr)
                                End If
                            End If
                        End If

SkipCat5:
                    Loop
                    FileClose()

                    ' Rebuilds the list in class order. Str(1) is " 1", so SearchText becomes "Cat
                    ' 1", matching the "Cat 1 moving" entries; class 0 uses "TropStm".
                    For CatNo = 0 To 5           ' Tropical storm and categories 1 to 5

                        SearchText = "Cat" & Str(CatNo)
                        If CatNo = 0 Then SearchText = "TropStm"

                        MOMComputedMaxVal = 0
                        MOMMaxVal = 0
                        ' For each number 1 to 60, written "01" to "60", the entries whose text
                        ' (less the last five characters, the value area) holds both the class and
                        ' that number are added. The list is therefore ordered by class and then
                        ' by that number.
                        For M = 1 To 60
                            TransString = Microsoft.VisualBasic.Right("00" + LTrim(Str(M)), 2)        ' two characters (justified right)
                            For K = 1 To ArrayRecord

                                TempNum4 = Len(GageMEOWs(K))                ' determine length of string
                                ImbedPos = InStr(Microsoft.VisualBasic.Left(GageMEOWs(K), TempNum4 - 5), SearchText)   ' look for category portion of string
                                TimePos = InStr(Microsoft.VisualBasic.Left(GageMEOWs(K), TempNum4 - 5), TransString) ' Look for time portion of string

                                If ImbedPos > 0 And TimePos > 0 Then
                                    TempSingleVal = Val(Microsoft.VisualBasic.Right(GageMEOWs(K), 4))
                                    ' The value is shifted by the basin datum and written back in
                                    ' "#0.0" form: 8.5 with a datum of 1 becomes 7.5.
                                    MaxVal = TempSingleVal - SurgeDatum
                                    GageMEOWs(K) = Microsoft.VisualBasic.Left(GageMEOWs(K), Len(GageMEOWs(K)) - 4) + Format(MaxVal, "#0.0")

                                    ' List text: the entry up to the end of the matched two-digit
                                    ' number, ten spaces, then its last four characters, so the
                                    ' value sits inside the last six characters GetSurgeThisGage
                                    ' reads.
                                    TempPrntText = Microsoft.VisualBasic.Left(GageMEOWs(K), TimePos + 2) + "          " + Microsoft.VisualBasic.Right(GageMEOWs(K), 4)
                                    MEOWList.Items.Add(TempPrntText)

                                    TempNum = Val(Microsoft.VisualBasic.Right(GageMEOWs(K), 4))
                                    ' Tracks the class maximum of the adjusted values; a class
                                    ' whose maximum is not above 0 gets no MOM entry.
                                    If TempNum > MOMMaxVal Then MOMMaxVal = TempNum
                                End If
                            Next K
                        Next M

                        If MOMMaxVal > 0 Then
                            ' Str adds a leading space before the maximum, which ends the text
                            ' read back by GetSurgeThisGage.
                            TempPrntText = SearchText & " MOM               " & Str(MOMMaxVal)
                            MOMList.Items.Add(TempPrntText)
                        End If


                    Next CatNo

                    ' The first entries are selected so GetSurgeThisGage has a selected item to
                    ' read.
                    MEOWList.SelectedIndex = 0
                    MOMList.SelectedIndex = 0
                    LastMEOWTideGage = ThisGage

                End If   ' tide file found

            End If  ' MEOWs are created only once


            FileClose()


        Catch E As Exception
            FileClose()
        End Try

    End Sub

    ''' <summary>
    ''' Labels are local clock times. Each hour from the DTG is shifted by the local zone's offset,
    ''' or the optional zone's offset when UseOptionalTimeZone is set, chosen once from the daylight
    ''' state of the date at midnight. Each label is "MMDDHH" plus a space and the first letter of
    ''' the daylight zone name or optional abbreviation. With a start hour of 18 and an offset of
    ''' -5, label 0 shows hour 13.
    ''' </summary>
    Private Sub GetGageTimes(ByVal DTG As String)
        '
        '********************************************************************************
        '    Builds the date/time labels for the observed and forecast hours
        '********************************************************************************
        '
        Dim TempDay As Short
        Dim TempDatStr As String = ""
        Dim InDateTime As Date
        Dim DaylightTime As String         ' Daylight time name
        Dim TempDTGDaylight As Boolean    ' used to determine if time is Daylight
        Dim TempDate As Date              ' Temp Date variable
        Dim InHour As Short
        Dim TempHour As Short
        Dim StartHour As Short
        Dim StartingHourOfDay As Short
        Dim TempDate2 As Date              ' Temp local time shifted Date variable
        Dim TempMonth As Short
        Dim TimeZoneStr As String
        Dim TempDTG As String = ""
        Dim StandardTime As String         ' Standard time name
        Dim abbreviation As String
        Dim TimeOffset As Short
        Dim Days As Short
        Dim ShortTimeZoneName As String = ""     ' First letter of time zone

        TimeOffset = 0
        InHour = 0
        Days = 0
        StandardTime = RTrim(LocalTimeZone.StandardName)
        DaylightTime = RTrim(LocalTimeZone.DaylightName)
        abbreviation = ""
        TimeZoneStr = ""

        If UseOptionalTimeZone = True Then
            StandardTime = OptionalTimeZoneAbbrev
            DaylightTime = OptionalTimeZoneAbbrev
        End If

        ' Any exception is swallowed, leaving labels from the failing hour onward as the previous
        ' call set them.
        Try

            ShortTimeZoneName = UCase(Mid(DaylightTime, 1, 1))

            TempDatStr = Microsoft.VisualBasic.Left(DTG, 10)
            InDateTime = CDate(TempDatStr)          ' extract only the date portion of string
            TempDTGDaylight = LocalTimeZone.IsDaylightSavingTime(InDateTime)        ' whether date is part of daylight saving time
            TimeOffset = LocalTimeZone.GetUtcOffset(InDateTime).Hours           ' hours offset from zulu time
            If UseOptionalTimeZone = True Then
                If TempDTGDaylight = True Then
                    TimeOffset = OptionalTimeZoneDaylightOffset
                Else
                    TimeOffset = OptionalTimeZoneStandardOffset
                End If
            End If

            StartHour = Val(Microsoft.VisualBasic.Right(DTG, 2))
            ' Both loops build identical labels from the same start: the observed array keeps 49,
            ' the forecast array 169.
            For StartingHourOfDay = 0 To 48
                TempDate = DateAdd("h", (StartHour + StartingHourOfDay), InDateTime)
                TempDate2 = DateAdd("h", TimeOffset, TempDate)
                TempMonth = DateAndTime.Month(TempDate2)
                TempDay = DateAndTime.Day(TempDate2)
                TempHour = DateAndTime.Hour(TempDate2)

                ' Right("0" & n, 2) zero-pads each part, so month 9 gives "09".
                TempDTG = Microsoft.VisualBasic.Right("0" & LTrim(Str(TempMonth)), 2) & Microsoft.VisualBasic.Right("0" & LTrim(Str(TempDay)), 2)
                TempDTG = TempDTG & Microsoft.VisualBasic.Right("0" & LTrim(Str(TempHour)), 2) & " " & ShortTimeZoneName
                ObsDataDTG(StartingHourOfDay) = TempDTG

            Next StartingHourOfDay

            For StartingHourOfDay = 0 To 168
                TempDate = DateAdd("h", (StartHour + StartingHourOfDay), InDateTime)
                TempDate2 = DateAdd("h", TimeOffset, TempDate)
                TempMonth = DateAndTime.Month(TempDate2)
                TempDay = DateAndTime.Day(TempDate2)
                TempHour = DateAndTime.Hour(TempDate2)

                TempDTG = Microsoft.VisualBasic.Right("0" & LTrim(Str(TempMonth)), 2) & Microsoft.VisualBasic.Right("0" & LTrim(Str(TempDay)), 2)
                TempDTG = TempDTG & Microsoft.VisualBasic.Right("0" & LTrim(Str(TempHour)), 2) & " " & ShortTimeZoneName

                FcstDataDTG(StartingHourOfDay) = TempDTG

            Next StartingHourOfDay

        Catch e As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Fills ThisGageStormTide for hours 0 to 168. In surge mode it looks up the gage's stored
    ''' surge record and copies observations for hours 0 to 48. For hours 49 to 168 it adds the
    ''' time-shifted surge, less its datum, to the computed tides. In exercise mode it copies
    ''' observations and adds the selected MEOW or MOM peak, with ±20 percent bands, to the computed
    ''' tides from hour 48 on.
    ''' </summary>
    Private Sub GetSurgeThisGage()
        Dim TempNum2 As Single    ' general variable name for temp number
        Dim RawSurge(12) As Single
        Dim SloshDateStr As String
        Dim J As Short
        Dim GageName As String
        Dim DateStr As String
        Dim ArrayRecord As Integer
        Dim TempNum As Single    ' general variable name for temp number
        Dim M As Short
        Dim SurgeDateStr4 As Date
        Dim Zstr3 As Date
        Dim SurgeStartDate As Date
        Dim SurgeEndDate As Date
        Dim ZtoVarHourOffset As Short
        Dim ObsEndDate As Date
        Dim DateDiffVal As Integer

        GageName = ""
        SloshDateStr = ""
        DateStr = ""
        ' Every hour starts as -99, the missing mark, so hours with no surge stay off the graph.
        For J = 0 To 168         ' reinitialize the surge array values
            ThisGageStormTide(J) = -99.0
        Next


        If DefaultSurgeDisplay = True Then

            DisplayHasSLOSHValues = False

            ' Searches all surge records for the gage ID. If none matches, DisplayHasSLOSHValues
            ' stays false and only the -99 marks remain; a later matching record overwrites an
            ' earlier one.
            For J = 1 To NumberSLOSHLocsInFile       ' 1 to number of surges in file
                GageName = DALMELIAStormSurge(J).GageID
                If DALMELIATidalData(SelectedDALMELIATideGage).GageID = GageName Then

                    ' End of observation period
                    SloshDateStr = DALMELIATidalData(SelectedDALMELIATideGage).ObsTimeZ
                    SloshDateStr = RTrim(SloshDateStr)
                    ZtoVarHourOffset = Val(Microsoft.VisualBasic.Right(SloshDateStr, 2))
                    Zstr3 = CDate(Microsoft.VisualBasic.Left(SloshDateStr, 10))    ' snag just the date from the DTG
                    SurgeStartDate = DateAdd("h", ZtoVarHourOffset, Zstr3)       ' First obs time
                    SurgeEndDate = DateAdd("h", (ZtoVarHourOffset + 48), Zstr3)   ' End obs time
                    ObsEndDate = SurgeEndDate

                    ' Corresponding time of the surge data

                    SloshDateStr = DALMELIAStormSurge(J).ObsTimeZ
                    SloshDateStr = RTrim(SloshDateStr)
                    ZtoVarHourOffset = Val(Microsoft.VisualBasic.Right(SloshDateStr, 2))
                    Zstr3 = CDate(Microsoft.VisualBasic.Left(SloshDateStr, 10))    ' snag just the date from the DTG
                    ' Header text: the date converted back to text, a space, the hour and "Z".
                    CurrentSLOSHDTG = Zstr3 & " " & Microsoft.VisualBasic.Right(SloshDateStr, 2) & "Z"
                    SurgeStartDate = DateAdd("h", ZtoVarHourOffset, Zstr3)
                    SurgeEndDate = DateAdd("h", (ZtoVarHourOffset + 48), Zstr3)
                    SurgeDateStr4 = SurgeEndDate

                    DateDiffVal = 0
                    ' Hour shift between the surge record and the graph: hours from the surge
                    ' window end to the observation window end, less the peak offset. Surge issued
                    ' 6 hours after the observations started gives -6, and a peak offset of 2
                    ' makes it -8, so graph hour 60 takes surge index 52. The -6 aligns the two
                    ' windows and the extra -2 shows the surge 2 hours later.
                    DateDiffVal = DateDiff("h", SurgeDateStr4, ObsEndDate)
                    DateDiffVal = DateDiffVal - TimeOfPeakSurgeOffset
                    SurgeStartIndex = 48 + DateDiffVal

                    DisplayHasSLOSHValues = True

                    For M = 0 To 48                         ' the non-p-surge values are just Observed Tides
                        ThisGageStormTide(M) = DALMELIATidalData(SelectedDALMELIATideGage).ObsTide(M)
                    Next M

                    ' p-surge added to computed tides

                    For M = 49 To 168

                        ArrayRecord = M + DateDiffVal

                        ' Hours that map outside surge indexes 1 to 168 keep -99.
                        If ArrayRecord < 1 Or ArrayRecord > 168 Then
                        Else
                            ' Storm tide is computed tide plus surge minus the record's datum; a
                            ' surge of 99 or more marks missing and gives -99.
                            ThisGageStormTide(M) = TotalDALMELIATideValue(M) + DALMELIAStormSurge(J).Surge(ArrayRecord) - DALMELIAStormSurge(J).Datum
                            If DALMELIAStormSurge(J).Surge(ArrayRecord) >= 99 Then ThisGageStormTide(M) = -99
                        End If
                    Next M

                End If      ' GageName found in surge data

            Next J

        Else
            For M = 0 To 48                         ' the non-p-surge values are just Observed Tides
                ThisGageStormTide(M) = DALMELIATidalData(SelectedDALMELIATideGage).ObsTide(M)
            Next M

            ' With no MEOW entries the method returns here, leaving hours past 48 at -99.
            If MEOWList.Items.Count = 0 Then Exit Sub


            If MEOWOption.Checked = True Then
                ' The peak is the number in the last six characters of the selected entry, so an
                ' entry ending in "   7.5" gives 7.5.
                ThisMEOWMaxSurge = Val(Microsoft.VisualBasic.Right(MEOWList.Items(MEOWList.SelectedIndex), 6))
                DateStr = Microsoft.VisualBasic.Left(MEOWList.Items(MEOWList.SelectedIndex), Len(MEOWList.Items(MEOWList.SelectedIndex)) - 6)
            Else
                ThisMEOWMaxSurge = Val(Microsoft.VisualBasic.Right(MOMList.Items(MOMList.SelectedIndex), 6))
                DateStr = Microsoft.VisualBasic.Left(MOMList.Items(MOMList.SelectedIndex), Len(MOMList.Items(MOMList.SelectedIndex)) - 6)
            End If

            ' Add the hypothetical peak surge to the computed tides (+/- 20% for the range)
            HourOfPeakSurge = 72 + TimeOfPeakSurgeOffset

            TempNum2 = DALMELIATidalData(SelectedDALMELIATideGage).ObsTide(48) - TotalDALMELIATideValue(48)
            ' The two loops together cover hours 48 to 168 with the same full peak, so the surge
            ' is a constant lift. A computed tide of 2.0 with a 5.0 peak gives 7.0, with bands at
            ' 6.0 and 8.0.
            For M = HourOfPeakSurge To 48 Step -1
                TempNum = 1.0
                ThisGageStormTide(M) = TotalDALMELIATideValue(M) + (ThisMEOWMaxSurge * TempNum)
                ThisGagePeakTideLowerRange(M) = TotalDALMELIATideValue(M) + (ThisMEOWMaxSurge * 0.8)
                ThisGagePeakTideUpperRange(M) = TotalDALMELIATideValue(M) + (ThisMEOWMaxSurge * 1.2)
            Next M
            For M = HourOfPeakSurge + 1 To 168
                TempNum = 1.0
                ThisGageStormTide(M) = TotalDALMELIATideValue(M) + (ThisMEOWMaxSurge * TempNum)
                ThisGagePeakTideLowerRange(M) = TotalDALMELIATideValue(M) + (ThisMEOWMaxSurge * 0.8)
                ThisGagePeakTideUpperRange(M) = TotalDALMELIATideValue(M) + (ThisMEOWMaxSurge * 1.2)
            Next M
            SurgeStartIndex = 48
            DisplayHasSLOSHValues = True
        End If

    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Exercise mode turns on the refresh and peak buttons and the list options. Checking
    ''' MEOWOption raises its handler, which enables the MEOW list. The graph is redrawn whether the
    ''' option was checked or cleared.
    ''' </summary>
    Private Sub ExerciseOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExerciseOption.CheckedChanged
        If ExerciseOption.Checked = True Then
            DefaultSurgeDisplay = False
            RefreshDisplay.Enabled = True
            PeakForward.Enabled = True
            PeakBackward.Enabled = True
            MEOWOption.Enabled = True
            MOMOption.Enabled = True
            MEOWOption.Checked = True
            MEOWList.Enabled = True
        End If
        DoDALMELIATideGraph()
    End Sub

    ''' <summary>
    ''' Lowering the scale shrinks the grid step, so the curves are drawn taller: a 0.5 base step
    ''' goes from 1.0 to 0.9 feet per line. At the minimum the value is clamped and this button is
    ''' disabled; moving off the maximum re-enables the other button.
    ''' </summary>
    Private Sub HigherBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HigherBtn.Click
        TideGraphScale = TideGraphScale - 0.2
        If TideGraphScale < MaxTideGraphScale Then LowerBtn.Enabled = True
        If TideGraphScale <= MinTideGraphScale Then
            TideGraphScale = MinTideGraphScale
            HigherBtn.Enabled = False
        End If
        DoDALMELIATideGraph()
    End Sub

    ''' <summary>
    ''' Steps through 6, 8, 10 and 12, then 14 is clamped to 13, the longest window that fits 169
    ''' hours. Passing 6 re-enables the shorter button.
    ''' </summary>
    Private Sub LongerTFBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LongerTFBtn.Click

        HorizontalIntervalInHours += 2
        If HorizontalIntervalInHours > 6 Then ShorterTFBtn.Enabled = True
        If HorizontalIntervalInHours >= 13 Then
            HorizontalIntervalInHours = 13
            LongerTFBtn.Enabled = False
        End If
        DoDALMELIATideGraph()

    End Sub

    ''' <summary>
    ''' Raising the scale widens the grid step and flattens the curves, up to MaxTideGraphScale,
    ''' where this button is disabled.
    ''' </summary>
    Private Sub LowerBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LowerBtn.Click
        TideGraphScale = TideGraphScale + 0.2
        If TideGraphScale > MinTideGraphScale Then HigherBtn.Enabled = True
        If TideGraphScale >= MaxTideGraphScale Then
            TideGraphScale = MaxTideGraphScale
            LowerBtn.Enabled = False
        End If

        DoDALMELIATideGraph()
    End Sub

    ''' <summary>
    ''' Choosing an entry only moves focus to the refresh button; the graph changes when that button
    ''' is clicked.
    ''' </summary>
    Private Sub MEOWList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MEOWList.SelectedIndexChanged
        RefreshDisplay.Focus()
    End Sub

    ''' <summary>
    ''' Keeps one of the MEOW and MOM lists enabled to match the checked option, and unchecks the
    ''' other option.
    ''' </summary>
    Private Sub MEOWOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MEOWOption.CheckedChanged
        If MEOWOption.Checked = True Then
            MEOWList.Enabled = True
            MOMList.Enabled = False
            MOMOption.Checked = False
        Else
            MEOWList.Enabled = False
            MOMList.Enabled = True
        End If

    End Sub

    Private Sub MOMList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MOMList.SelectedIndexChanged
        RefreshDisplay.Focus()
    End Sub

    Private Sub MOMOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MOMOption.CheckedChanged
        If MOMOption.Checked = True Then
            MEOWList.Enabled = False
            MOMList.Enabled = True
            MEOWOption.Checked = False
        Else
            MEOWList.Enabled = True
            MOMList.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Maps a click to an hour by inverting the plotting rule x = left + pixels per hour × (hour +
    ''' 1). With the box starting at 56 and 8.72 pixels per hour, a click at x 400 gives CInt(39.45)
    ''' - 1 = 38.
    ''' </summary>
    Private Sub DALMELIATidePicture_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DALMELIATidePicture.MouseDown      ' selects an hour on the graph
        Dim ClickX As Integer

        BoxUprLeftX = XPos * 7                ' set upper left corner of graph box
        BoxUprLeftY = YPos * 16
        BoxLwrRightX = XPos * 92             ' set lower right corner of graph box
        BoxLwrRightY = YPos * 78

        ClickX = e.Location.X
        ' HorizontalDataInterval is zero until the first draw sets it.
        If HorizontalDataInterval = 0 Then Exit Sub
        TideCursorNumHr = CInt((ClickX - BoxUprLeftX) / HorizontalDataInterval) - 1
        ' Clicks left of the first hour clamp to hour 0.
        If TideCursorNumHr < 0 Then TideCursorNumHr = 0

        ' Reset TimeOfPeakSurgeOffset as cursor is moved
        If DefaultSurgeDisplay = False Then
            ' In exercise mode the peak follows the clicked hour as 72 plus the offset, clamped to
            ' -24 to 48. A click at hour 38 gives -34, clamped to -24, which puts the peak at hour
            ' 48.
            TimeOfPeakSurgeOffset = TideCursorNumHr - 72
            If TimeOfPeakSurgeOffset < -24 Then TimeOfPeakSurgeOffset = -24
            If TimeOfPeakSurgeOffset > 48 Then TimeOfPeakSurgeOffset = 48
        End If

        ' only redraw if the plot area is clicked

        If ClickX > BoxUprLeftX And ClickX < BoxLwrRightX Then
            ' Clicks outside the box still update the cursor and offset, but the graph shows them
            ' only on the next redraw.
            DoDALMELIATideGraph()
        End If

    End Sub

    ''' <summary>
    ''' Moves the peak one hour earlier. Surge mode allows down to -6; exercise mode allows down to
    ''' -24 and also moves the cursor onto the new peak hour. Reaching a limit beeps and does not
    ''' redraw.
    ''' </summary>
    Private Sub PeakBackward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PeakBackward.Click
        TimeOfPeakSurgeOffset = TimeOfPeakSurgeOffset - 1
        If DefaultSurgeDisplay = True Then
            If TimeOfPeakSurgeOffset < -6 Then
                TimeOfPeakSurgeOffset = -6
                Beep()
            Else
                DoDALMELIATideGraph()
            End If
        Else
            If TimeOfPeakSurgeOffset < -24 Then
                TimeOfPeakSurgeOffset = -24
                Beep()
            Else
                TideCursorNumHr = 72 + TimeOfPeakSurgeOffset
                DoDALMELIATideGraph()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Forward counterpart: up to 6 in surge mode, and up to 48 (peak at hour 120) in exercise
    ''' mode.
    ''' </summary>
    Private Sub PeakForwad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PeakForward.Click
        TimeOfPeakSurgeOffset = TimeOfPeakSurgeOffset + 1
        If DefaultSurgeDisplay = True Then
            If TimeOfPeakSurgeOffset > 6 Then
                TimeOfPeakSurgeOffset = 6
                Beep()
            Else
                DoDALMELIATideGraph()
            End If
        Else
            If TimeOfPeakSurgeOffset > 48 Then
                TimeOfPeakSurgeOffset = 48
                Beep()
            Else
                TideCursorNumHr = 72 + TimeOfPeakSurgeOffset
                DoDALMELIATideGraph()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets the shared print selection for this graph, then shows the print form modally.
    ''' </summary>
    Private Sub PrintBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintBtn.Click
        PrintCalledFromFloatingReport = False
        PrintSelection = TypeOfPrint.PrintDALMELIATideGageGraph
        My.Forms.PrintForm.ShowDialog()
    End Sub

    Private Sub RefreshDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshDisplay.Click
        DoDALMELIATideGraph()
    End Sub

    ''' <summary>
    ''' Treating 13 as 14 makes the first step down land on 12, so the values retrace 12, 10, 8 and
    ''' 6. At 6 this button is disabled, and leaving 13 re-enables the longer button.
    ''' </summary>
    Private Sub ShorterTFBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShorterTFBtn.Click
        If HorizontalIntervalInHours = 13 Then HorizontalIntervalInHours = 14
        HorizontalIntervalInHours = HorizontalIntervalInHours - 2
        If HorizontalIntervalInHours < 13 Then LongerTFBtn.Enabled = True
        If HorizontalIntervalInHours <= 6 Then
            HorizontalIntervalInHours = 6
            ShorterTFBtn.Enabled = False

        End If
        DoDALMELIATideGraph()
    End Sub

    ''' <summary>
    ''' Shows or hides the option groups. Hiding shrinks the form to the top of GroupBox2; showing
    ''' restores the saved height and redraws.
    ''' </summary>
    Private Sub SloshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If SLOSHUnlocked = False Then
            SLOSHUnlocked = True
            GroupBox1.Visible = True
            GroupBox2.Visible = True
            Me.Height = OriginalFormHeight
            DoDALMELIATideGraph()
        Else
            SLOSHUnlocked = False
            GroupBox1.Visible = False
            GroupBox2.Visible = False
            Me.Height = GroupBox2.Top
        End If
    End Sub

    Private Sub SLOSHOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SLOSHOption.CheckedChanged
        If SLOSHOption.Checked = True Then
            DefaultSurgeDisplay = True
            RefreshDisplay.Enabled = False
            PeakForward.Enabled = True
            PeakBackward.Enabled = True
            MEOWOption.Enabled = False
            MOMOption.Enabled = False

            MEOWList.Enabled = False
            MOMList.Enabled = False

        End If
        DoDALMELIATideGraph()
    End Sub

    Private Sub TideGageForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        HorizontalIntervalInHours = 6
        ForceHackIncrement = 0

        Me.Top = 0
        Me.Left = 0
        ActiveButton = 1
        DALMELIATidePicture.BackColor = Color.White     ' white background
        DALMELIATidePicture.ForeColor = Color.Black     ' text color
        ' The picture-size units are computed before anything draws, since every layout position
        ' depends on them.
        XPos = DALMELIATidePicture.Width / 100
        YPos = DALMELIATidePicture.Height / 100
        HigherBtn.Enabled = True
        LowerBtn.Enabled = True
        OriginalFormHeight = Me.Height
        SLOSHUnlocked = True
        Me.Height = OriginalFormHeight


        DefaultTextXPos = XPos * 5
        DefaultTextYPos = YPos * 5


        TideGraphScale = 2
        MinTideGraphScale = 1
        MaxTideGraphScale = 3

        TideCursorNumHr = -1

        ' Default is P-Surge display
        DefaultSurgeDisplay = True
        TimeOfPeakSurgeOffset = 0

        ' Setting these options can raise their CheckedChanged handlers, which redraw; XPos and
        ' YPos are already set by then. The explicit call below draws in any case.
        MEOWOption.Checked = True
        MOMOption.Checked = False
        SLOSHOption.Checked = True
        ExerciseOption.Checked = False

        GroupBox1.Visible = True
        GroupBox2.Visible = True

        DoDALMELIATideGraph()        ' Draw the tide graph
        ' Title built from the trimmed gage name and ID.
        Me.Text = "Tide Gage: " & DALMELIATidalConfig(SelectedDALMELIATideGage).Name.Trim & " (" & DALMELIATidalConfig(SelectedDALMELIATideGage).GageID.Trim & ")"
        My.Forms.Ellaza.TopMost = False            ' Puts the main page back behind this form
    End Sub


End Class
