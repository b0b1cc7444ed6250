' Loads river gage, flood outlook and tide and storm surge data from text files into shared
' module-level arrays, then turns those arrays into map symbols, legends and click selections. The
' river reader downloads latest.riv when the web copy is newer; the flood and tide readers refresh
' when the local file is more than 60 minutes old, keeping an _OLD backup so that a download that
' leaves no file falls back to the previous one. GetRiverGageData fills RiverGage state and trend
' fields, which DrawRiverGages and DrawRiversLegend read. GetFloodOutlook fills the outlook
' polygon arrays used by DrawFloodOutlook and DoFloodOutlookLabel. Tides must be loaded before
' DrawDALMELIATideGages or GetTideGageClicked run, since both index the tide arrays filled by
' GetDALMELIATidesConfig. Every reader uses VB file number 1, so only one of them can have a file
' open at a time.
Option Strict Off
Option Explicit On
Module mod_RiversTidesFloods

    ''' <summary>
    ''' Reads one record per gage into RiverGage, then works out each matched gage's flood state and
    ''' trend. An empty or missing riverGageFile switches to latest.riv in the rivers folder. Any
    ''' read error inside the Try closes the file and keeps the records already stored, so a
    ''' truncated file yields a partial update.
    ''' </summary>
    Public Sub GetRiverGageData(ByVal riverGageFile As String)

        ' test receives the record count, which is the first field of the file; rcdSeek and ObsBeg
        ' are loop counters over records and values.
        Dim test, rcdSeek, ObsBeg As Short
        ' Set when any observation in the record is nonzero.
        Dim HourlyFileUpdate As Boolean
        ' Receives the result of the web comparison; only True starts a download.
        Dim ReadFile As Boolean
        Dim FileTime As Date
        Dim FileNameAndPath As String
        Dim JustID As String
        Dim MaxRiverHeight, RiverTrendHeight As Single
        ' Set when any forecast value in the record is nonzero.
        Dim FileExistHour As Boolean
        Dim HourDiff As Long
        Dim RiverCount, LocCount As Short
        FileNameAndPath = ""
        JustID = ""
        My.Forms.Ellaza.WaitCursorOn()
        ' Trim makes a path of only spaces count as empty. Both a blank path and a nonexistent one
        ' fall back to the shared latest.riv.
        If riverGageFile.Trim.Length = 0 OrElse Not System.IO.File.Exists(riverGageFile) Then
            FileNameAndPath = A_PublicSubs.Folders.RiversDirectory & "\latest.riv"
            FileTime = FileSystem.FileDateTime(FileNameAndPath)
            HourDiff = Math.Abs(DateDiff("n", FileTime, Now))
            ' Only a web copy newer than the local file is downloaded, and it goes into the same
            ' path, so an up-to-date local file is read without a download.
            ReadFile = IsWebFileNewer(A_PublicSubs.PrimaryWebSiteURL & "/Rivers/LATEST.riv", FileNameAndPath)
            If ReadFile Then
                GetWebFile(A_PublicSubs.PrimaryWebSiteURL & "/Rivers/LATEST.riv", FileNameAndPath)
            End If
        Else
            FileNameAndPath = riverGageFile
        End If
        Try
            ' File number 1 is shared with every other reader in this module. The Catch also
            ' closes it, so a malformed record cannot leave it open for the next caller.
            FileSystem.FileOpen(1, FileNameAndPath, OpenMode.Input)
            ' The first field gives the number of gage records that follow.
            FileSystem.Input(1, test)

            For rcdSeek = 1 To test
                Input(1, JustID)
                ' The record's ID is matched against the gage table loaded from config. ValidData
                ' becomes True only on a match; an unmatched record is read into the unused slot 0.
                RiverCount = 0
                For LocCount = 1 To TotalRiverGageCount
                    If RiverGage(LocCount).ID = JustID Then
                        RiverCount = LocCount
                        RiverGage(RiverCount).ValidData = True
                        Exit For
                    End If
                Next LocCount
                ' Kept as text. DrawRiverGages later uses its first five characters as the date
                ' part and its last two as an hour offset.
                Input(1, RiverGage(RiverCount).ObsDataLatestDTG)
                ' Both flags restart for each record, so one gage's data never marks another gage
                ' as updated.
                HourlyFileUpdate = False
                FileExistHour = False
                ' 37 observations, at indices 0 to 36. Index 0 seeds the peak search below and,
                ' together with index 6, drives the trend.
                For ObsBeg = 0 To 36
                    Input(1, RiverGage(RiverCount).ObsData(ObsBeg))
                    ' The nonzero test runs before the clamp on the next line. A flag value below
                    ' -10 therefore still marks the gage as having observations before it is
                    ' stored as 0. For example, -99 sets HourlyFileUpdate to True and leaves
                    ' ObsData at 0.
                    If RiverGage(RiverCount).ObsData(ObsBeg) <> 0 Then
                        HourlyFileUpdate = True
                    End If
                    If RiverGage(RiverCount).ObsData(ObsBeg) < -10 Then RiverGage(RiverCount).ObsData(ObsBeg) = 0
                Next ObsBeg
                ' The hour offset for the forecast series comes before its 21 values.
                Input(1, RiverGage(RiverCount).FcstDataDTGHrsOffset)
                ' Forecast values sit at indices 0 to 20; any nonzero value counts as a forecast
                ' being present.
                For ObsBeg = 0 To 20
                    Input(1, RiverGage(RiverCount).FcstData(ObsBeg))
                    If RiverGage(RiverCount).FcstData(ObsBeg) <> 0 Then
                        FileExistHour = True
                    End If
                Next ObsBeg

                ' There are three outcomes. Observations without a forecast make ObsDataOnly True.
                ' A forecast makes it False. With neither, ValidData is also cleared, even for a
                ' gage matched above, so the draw step gives it the small no-data symbol.
                RiverGage(RiverCount).ObsDataOnly = HourlyFileUpdate And Not FileExistHour
                If Not HourlyFileUpdate And Not FileExistHour Then RiverGage(RiverCount).ValidData = False
                ' The peak starts at ObsData(0) and is raised by any larger forecast value. A gage
                ' with no forecast is therefore classed on its observation alone. Example:
                ' ObsData(0)=14.2 with forecasts peaking at 18.6 gives 18.6.
                MaxRiverHeight = RiverGage(RiverCount).ObsData(0)
                For ObsBeg = 0 To 20
                    If RiverGage(RiverCount).FcstData(ObsBeg) > MaxRiverHeight Then
                        MaxRiverHeight = RiverGage(RiverCount).FcstData(ObsBeg)
                    End If
                Next ObsBeg
                ' The tests run in rising order, and each later true test overwrites the state, so
                ' the highest matching band wins. Example with FloodStage 20, FloodCats(2) 22 and
                ' FloodCats(3) 26: a peak of 14 gives 1, 17 gives 2, 21 gives 3, 23 gives 4 and 27
                ' gives 5.
                RiverGage(RiverCount).RiverState = 0
                If MaxRiverHeight < RiverGage(RiverCount).FloodStage - 5 Then RiverGage(RiverCount).RiverState = 1 '> 5 below FS
                If MaxRiverHeight >= RiverGage(RiverCount).FloodStage - 5 And MaxRiverHeight < RiverGage(RiverCount).FloodStage Then RiverGage(RiverCount).RiverState = 2 '5 below but < FS
                If MaxRiverHeight >= RiverGage(RiverCount).FloodStage Then RiverGage(RiverCount).RiverState = 3 '>=FS<Minor
                ' The minor and moderate thresholds apply only when they lie above FloodStage. An
                ' unset category of 0 therefore cannot raise every gage to state 4 or 5, and such
                ' a gage stops at state 3. FloodCats(1) plays no part in the state.
                If MaxRiverHeight >= RiverGage(RiverCount).FloodCats(2) Then If RiverGage(RiverCount).FloodCats(2) > RiverGage(RiverCount).FloodStage Then RiverGage(RiverCount).RiverState = 4 '>=Minor<Mod
                If MaxRiverHeight >= RiverGage(RiverCount).FloodCats(3) Then If RiverGage(RiverCount).FloodCats(3) > RiverGage(RiverCount).FloodStage Then RiverGage(RiverCount).RiverState = 5 '>=Mod<Major
                ' This is the dead band for the trend: the change between ObsData(6) and
                ' ObsData(0) must exceed 0.2 in either direction to count.
                RiverTrendHeight = 0.2
                ' A zero at either end means there is no usable reading, which includes values
                ' below -10 that were clamped above, so the trend is set to steady.
                If RiverGage(RiverCount).ObsData(0) = 0 Or RiverGage(RiverCount).ObsData(6) = 0 Then
                    RiverGage(RiverCount).RiverTrend = 0
                Else
                    Dim compute As Single
                    ' Example: 12.5 - 12.1 = 0.4 is above 0.2, giving 1. The reverse, -0.4, gives
                    ' -1. A difference of 0.15 falls inside the band and gives 0.
                    compute = RiverGage(RiverCount).ObsData(0) - RiverGage(RiverCount).ObsData(6)
                    If compute > RiverTrendHeight Then RiverGage(RiverCount).RiverTrend = 1 'Rising
                    If compute < -RiverTrendHeight Then RiverGage(RiverCount).RiverTrend = -1 'Falling
                    If compute >= -(RiverTrendHeight) And compute <= RiverTrendHeight Then RiverGage(RiverCount).RiverTrend = 0 'Not Significant

                End If

                ' Observed rain is an hour offset followed by four values. Each value is capped at
                ' 1, so anything larger reads as the top level.
                Input(1, RiverGage(RiverCount).ObsRainDTGHrsOffset)
                For ObsBeg = 1 To 4
                    Input(1, RiverGage(RiverCount).RainObs(ObsBeg))
                    If RiverGage(RiverCount).RainObs(ObsBeg) > 1 Then RiverGage(RiverCount).RainObs(ObsBeg) = 1
                Next ObsBeg
                ' Forecast rain uses the same layout and the same cap of 1 as the observed rain.
                Input(1, RiverGage(RiverCount).FcstRainDTGHrsOffset)
                For ObsBeg = 1 To 4
                    Input(1, RiverGage(RiverCount).RainFcst(ObsBeg))
                    If RiverGage(RiverCount).RainFcst(ObsBeg) > 1 Then RiverGage(RiverCount).RainFcst(ObsBeg) = 1
                Next ObsBeg

            Next rcdSeek

            ' Closes every open file number on the normal path, after all test records are read.
            FileSystem.FileClose()
        Catch ex As Exception
            FileSystem.FileClose()
        End Try
        My.Forms.Ellaza.WaitCursorOff()

    End Sub

    ''' <summary>
    ''' Derives a map symbol for each configured gage. The fill color comes from RiverState, the
    ''' outline color from RiverTrend, and the radius from data validity and forecast availability;
    ''' the text size shrinks as the data ages. It reads only fields filled by GetRiverGageData and
    ''' the shared color settings. An exception, such as a date text that cannot be parsed, ends the
    ''' walk at that gage.
    ''' </summary>
    Public Sub DrawRiverGages()
        Dim TextSize As Short
        Dim RiverIDs As String
        Dim complicatedStage, thisRiverGageLat, thisRiverGageLon As Single
        Dim row, TriggerHour, thisRiverState As Short
        Dim otherCatExceeded, firstCatExceeded, lastCatExceeded As Single
        Dim NowTime As Date
        Dim CircleColor, RiverGageColor As System.Drawing.Color
        Dim obsDTGdt, triggerDTGdt As Date
        Dim NumberHours As Integer
        Dim thisRiverTrend As Short
        Dim plotRadius As Single
        Dim gageRecencyValue As String
        Dim gageRecencyHours As Double

        ' Without a loaded gage configuration, RiverGage holds no positions or thresholds to work
        ' from.
        If Not HaveRiverGageConfig Then Exit Sub
        RiverIDs = ""

        Try
            For row = 1 To TotalRiverGageCount
                thisRiverGageLat = RiverGage(row).Lat
                thisRiverGageLon = RiverGage(row).Lon
                thisRiverState = RiverGage(row).RiverState
                thisRiverTrend = RiverGage(row).RiverTrend
                otherCatExceeded = RiverGage(row).FloodCats(3)
                lastCatExceeded = RiverGage(row).FloodCats(2)
                firstCatExceeded = RiverGage(row).FloodCats(1)
                complicatedStage = RiverGage(row).FloodStage
                ' RiverIDs holds the latest-observation stamp here, not a list of IDs.
                RiverIDs = RiverGage(row).ObsDataLatestDTG
                ' The first five characters are joined to the current year and parsed as a date at
                ' midnight. Val of the last two characters gives the hour, and non-numeric text
                ' gives 0.
                obsDTGdt = CDate(Left(RiverIDs, 5) & "/" & LTrim(Str(Year(Now))))
                TriggerHour = Val(Right(RiverIDs, 2))

                triggerDTGdt = DateAdd("h", TriggerHour, obsDTGdt)
                ' Now is shifted back by ZtoDaylightOffset hours before the age is taken.
                ' NumberHours is the whole-hour difference and is negative when the stamp lies
                ' ahead; the tests below use its magnitude.
                NowTime = DateAdd("h", -ZtoDaylightOffset, Now)
                NumberHours = 0
                NumberHours = DateDiff("h", triggerDTGdt, NowTime)

                TextSize = 2
                ' The states map to colors as 5 major, 4 moderate, 3 minor, 2 within five of flood
                ' stage, and 1 further below. State 0 or any other value is white.
                Select Case thisRiverState
                    Case 5
                        CircleColor = RiverGageColorMAJORFLOOD
                    Case 4
                        CircleColor = RiverGageColorMODERATEFLOOD
                    Case 3
                        CircleColor = RiverGageColorMINORFLOOD
                    Case 2
                        CircleColor = RiverGageColorBELOWFS
                    Case 1
                        CircleColor = RiverGageColorBELOW5BELOWFS
                    Case Else
                        CircleColor = System.Drawing.Color.White
                End Select

                ' Falling is blue, rising is red, and steady or any other value is black.
                Select Case thisRiverTrend
                    Case 0
                        RiverGageColor = System.Drawing.Color.Black
                    Case -1
                        RiverGageColor = System.Drawing.Color.Blue
                    Case 1
                        RiverGageColor = System.Drawing.Color.Red
                    Case Else
                        RiverGageColor = System.Drawing.Color.Black
                End Select
                Dim WidthAdj As Single
                ' HI gages are scaled to 0.3 of the normal size. For example, a full-size symbol
                ' of 0.05 becomes 0.015.
                If RiverGage(row).StateAbbrev = "HI" Then WidthAdj = 0.3 Else WidthAdj = 1

                ' Sizes rank as invalid 0.03, observations only 0.035 and with forecast 0.05, each
                ' multiplied by WidthAdj. Invalid data also resets the colors to black on white
                ' and uses the small text size.
                If (RiverGage(row).ValidData = False) Then
                    plotRadius = 0.03 * WidthAdj
                    RiverGageColor = System.Drawing.Color.Black
                    CircleColor = System.Drawing.Color.White
                    TextSize = 1
                Else
                    If RiverGage(row).ObsDataOnly = False Then
                        plotRadius = 0.05 * WidthAdj
                    Else
                        plotRadius = 0.035 * WidthAdj
                    End If
                End If
                ' Age overrides validity. Stamps 72 or more hours off in either direction force
                ' the plain small symbol. For example, an age of 80 gives radius 0.035 and a white
                ' fill even when RiverState is 5.
                If Math.Abs(NumberHours) >= 72 Then
                    plotRadius = 0.035 * WidthAdj
                    CircleColor = System.Drawing.Color.White
                    RiverGageColor = System.Drawing.Color.Black
                    TextSize = 1
                End If

                ' Because NumberHours is whole, this covers 31 to 71 hours and changes only the
                ' text size; the colors and radius stay. Ages of 30 hours or less keep size 2.
                If Math.Abs(NumberHours) > 30 And Math.Abs(NumberHours) < 72 Then
                    TextSize = 1
                End If

                gageRecencyValue = ""
                gageRecencyHours = 3
                Dim Font As New System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Bold)
                ' The label is the first four characters of the gage ID; a shorter ID is used
                ' whole.
                gageRecencyValue = Left(RiverGage(row).ID, 4)
                Dim plotPen As New System.Drawing.Pen(System.Drawing.Color.Gray, 2) ' pass dummy color
            Next row
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Finds the gage nearest a map click and reports it. Distance is the sum of the absolute
    ''' latitude and longitude differences. Stored longitudes are positive, so they are negated
    ''' before being compared with the click. The nearest gage is accepted only within 0.06 degrees
    ''' on each axis; otherwise OneSelected is 0 and SelectedRiverGage keeps its previous value.
    ''' With river gages off, nothing is changed.
    ''' </summary>
    Public Sub GetRiverGageClicked(ByVal Lon As Single, ByVal Lat As Single, ByRef OneSelected As Short)

        Dim RiverGageIndex As Short
        Dim latVal, lonVal, Dist As Single
        Dim LoopIndex As Short
        Dim CurMin As Single

        If Not RiverGagesOn Then Exit Sub

        Try
            ' 10000 is larger than any real sum of degree differences, so the first gage becomes
            ' the starting best.
            CurMin = 10000
            For LoopIndex = 1 To TotalRiverGageCount
                latVal = RiverGage(LoopIndex).Lat
                lonVal = -RiverGage(LoopIndex).Lon
                ' Example: a click at Lon -80.10, Lat 25.80 and a gage stored at Lon 80.05, Lat
                ' 25.77 give 0.05 + 0.03 = 0.08.
                Dist = Math.Abs(Lat - latVal) + Math.Abs(Lon - lonVal)
                ' The strict comparison keeps the lower-numbered gage when two are at the same
                ' distance.
                If Dist < CurMin Then
                    CurMin = Dist
                    RiverGageIndex = LoopIndex
                End If
            Next LoopIndex
            ' The acceptance box is tested per axis, not on the summed distance. The example above
            ' passes because 0.05 and 0.03 are both within 0.06, while a gage 0.07 off in
            ' longitude fails even when the latitudes match.
            If Math.Abs(Lon - (-RiverGage(RiverGageIndex).Lon)) > 0.06 Then
                OneSelected = 0
                Exit Sub
            End If
            If Math.Abs(Lat - RiverGage(RiverGageIndex).Lat) > 0.06 Then
                OneSelected = 0
                Exit Sub
            End If
            ' The river version returns the gage index itself, while the tide version returns 1
            ' and passes the index through SelectedDALMELIATideGage.
            OneSelected = RiverGageIndex
            SelectedRiverGage = RiverGageIndex
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' When river gages are on, it makes sure the rivers layer is loaded and then builds the legend
    ''' rows: a title and five entries that follow RiverState 1 to 5 with the colors DrawRiverGages
    ''' uses. When they are off, it clears both the legend flag and the layer flag. Each step has
    ''' its own Try, so a failure in one does not stop the next.
    ''' </summary>
    Public Sub DrawRiversLegend()
        Dim LabelText As String
        Dim I As Short
        Dim MapLLx, MapLLy As Double
        Dim NewLabelY As Double
        Dim MapLLyNew As Double
        Dim TextSize As Single

        If RiverGagesOn Then

            ' The layer is loaded only once; the flag stays set until river gages are turned off.
            If OtherDisplayedItems.RiversLayers = False Then
                LoadRiversLayer()
            End If

            Try
                ' Any legend already shown is first marked as removed, so the flag becomes True
                ' again only after the row loop completes.
                If (LabelsDisplayed.RiversLegend = True) Then
                    LabelsDisplayed.RiversLegend = False
                End If
            Catch ex As Exception
            End Try

            LabelText = ""
            Try
                MapLLx = My.Forms.Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X
                MapLLy = My.Forms.Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
                Dim LegendTableCurLines As System.Data.DataTable = New DataTable()
                Dim CurTextCol As New DataColumn("NaEllaza")
                CurTextCol.DataType = System.Type.GetType("System.String")
                LegendTableCurLines.Columns.Add(CurTextCol)

                ' A single wide dotted row goes into its own table, apart from the label rows.
                Dim CurRowOfNames As DataRow = LegendTableCurLines.NewRow()
                CurRowOfNames("NaEllaza") = ".                                                                                                                                                                                                                                                                                                                                                                                       ."
                LegendTableCurLines.Rows.Add(CurRowOfNames)

                Dim RiverGageColor As System.Drawing.Color
                Dim RiverTrendWanted As Boolean
                ' Row 0 is the title and has no trend marker; rows 1 to 5 follow RiverState order.
                ' TextSize is a horizontal step here, not a font size, and it grows from 1 to 10
                ' so that each entry lies further right.
                For I = 0 To 5
                    RiverTrendWanted = True
                    Select Case I
                        Case 0
                            LabelText = "NWS Forecast Peak Stages:"
                            RiverTrendWanted = False
                            RiverGageColor = RiverGageColorBELOW5BELOWFS
                            TextSize = 1
                        Case 1
                            RiverGageColor = RiverGageColorBELOW5BELOWFS
                            LabelText = "> 5 Blo FS"
                            TextSize = 4
                        Case 2
                            RiverGageColor = RiverGageColorBELOWFS
                            LabelText = "Below FS"
                            TextSize = 5.5
                        Case 3
                            RiverGageColor = RiverGageColorMINORFLOOD
                            LabelText = "Minor Flood"
                            TextSize = 7
                        Case 4
                            RiverGageColor = RiverGageColorMODERATEFLOOD
                            LabelText = "Mod. Flood"
                            TextSize = 8.5
                        Case 5
                            RiverGageColor = RiverGageColorMAJORFLOOD
                            LabelText = "Major Flood"
                            TextSize = 10
                        Case Else
                            RiverGageColor = RiverGageColorBELOW5BELOWFS
                            LabelText = "> 5 Blo FS"
                            TextSize = 4
                    End Select
                    ' Despite its name, NewLabelY is an X position: the lower-left X plus TextSize
                    ' twelfths of the extent width. Example: a width of 24 and a TextSize of 5.5
                    ' give lower-left X + 11.
                    NewLabelY = My.Forms.Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + My.Forms.Ellaza.StormMap.CurrentExtent.Width / 12 * TextSize
                    MapLLyNew = My.Forms.Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y

                    ' A new one-row table is built for each legend entry, holding only that row's
                    ' label text.
                    Dim LegendTableLines As System.Data.DataTable = New DataTable()
                    Dim TextCol As New DataColumn("NaEllaza")
                    TextCol.DataType = System.Type.GetType("System.String")
                    LegendTableLines.Columns.Add(TextCol)

                    Dim CurRowOfText As DataRow = LegendTableLines.NewRow()
                    CurRowOfText("NaEllaza") = LabelText
                    LegendTableLines.Rows.Add(CurRowOfText)

                Next I
                ' Set only when every row has been built; an exception above leaves it False.
                LabelsDisplayed.RiversLegend = True
            Catch ex As Exception
            End Try
        Else
            ' turn label we have off
            Try
                If (LabelsDisplayed.RiversLegend = True) Then
                    LabelsDisplayed.RiversLegend = False
                End If
            Catch ex As Exception
            End Try
            Try
                ' Clearing this flag makes the next call with river gages on load the layer again.
                If OtherDisplayedItems.RiversLayers = True Then
                    OtherDisplayedItems.RiversLayers = False
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' A missing file leaves the current outlook untouched. Only a path containing LATEST.rfo,
    ''' which is case-sensitive, is refreshed from the web.
    ''' </summary>
    Public Sub GetFloodOutlook(ByVal floodFile As String)

        Dim ptCount As Short
        Dim Lat, Lon As Single
        Dim ReadFile As Boolean
        Dim FileTime As Date
        Dim FileNameAndPath, FileNameAndPathWeb, DownloadPath, fileStr, floodLine As String
        Dim FileExist As String
        Dim HourDiff As Long
        Dim nextFloodSegment, LoopI As Short
        Dim itemIndex As Short

        FileNameAndPath = ""
        FileExist = ""
        fileStr = ""
        floodLine = ""
        FileNameAndPathWeb = ""
        DownloadPath = ""
        If Not System.IO.File.Exists(floodFile) Then
            Exit Sub
        End If
        My.Forms.Ellaza.WaitCursorOn()
        FileNameAndPath = floodFile
        ' The age test and download below apply only to the default file name; any other existing
        ' path is read as given.
        If floodFile.Contains("LATEST.rfo") Then
            FileExist = FileSystem.Dir(FileNameAndPath, FileAttribute.Normal)
            If FileExist <> "" Then
                FileTime = FileSystem.FileDateTime(FileNameAndPath)
                HourDiff = Math.Abs(DateDiff("n", FileTime, Now))
            Else
                HourDiff = 61
            End If

            ' More than 60 minutes since the file was last written, in either direction, starts a
            ' refresh, and a Dir miss sets 61 to force one. Example: a file written 45 minutes ago
            ' is kept, while one written 90 minutes ago is refreshed.
            If HourDiff > 60 Then
                ' copy file to old
                Dim oldFilePath As String
                ' Dropping the 4-character extension turns LATEST.rfo into LATEST_OLD.rfo.
                oldFilePath = FileNameAndPath.Substring(0, FileNameAndPath.Length - 4) & "_OLD.rfo"
                ' The old backup is deleted first, because File.Copy without the overwrite
                ' argument fails when the target already exists.
                If System.IO.File.Exists(oldFilePath) Then
                    System.IO.File.Delete(oldFilePath)
                End If
                System.IO.File.Copy(FileNameAndPath, oldFilePath)

                FileNameAndPathWeb = PrimaryWebSiteURL & "/Flood/LATEST.rfo"
                DownloadPath = FileNameAndPath
                ' The download writes to the same path. The check below rests on whether the file
                ' exists afterwards, not on the value placed in ReadFile.
                GetWebFile(FileNameAndPathWeb, DownloadPath, ReadFile)

                ' If the download left no file, the backup is moved back so the reader still has
                ' the previous outlook. On success the _OLD copy remains as the prior version.
                If Not System.IO.File.Exists(FileNameAndPath) Then
                    System.IO.File.Copy(oldFilePath, FileNameAndPath)
                    System.IO.File.Delete(oldFilePath)
                End If
            End If
        End If
        Try
            fileStr = FileNameAndPath
            FileSystem.FileOpen(1, fileStr, OpenMode.Input)

            ' The first line is skipped as a header. The issue time and the polygon count follow
            ' it.
            floodLine = FileSystem.LineInput(1)
            FileSystem.Input(1, FloodOutlookIssueTime)
            FileSystem.Input(1, NumOutlookPolygons)
            NoFloodingExpected = False
            ' Zero polygons is a valid outlook with no areas. The flag switches the legend text,
            ' the point arrays keep their previous size and contents, and FloodOutlookLoaded is
            ' left as it was.
            If NumOutlookPolygons = 0 Then
                NoFloodingExpected = True
                FileSystem.FileClose()
                Exit Sub

            End If
            FileSystem.Input(1, TotalNumOutlookPoints)

            ' Arrays are sized to the counts and used from index 1. FloodOutlookData is one flat
            ' list of every point, with each polygon's points following those of the polygon
            ' before it.
            ReDim NumPointsInOutlookPolygon(NumOutlookPolygons)
            ReDim FloodOutlookData(TotalNumOutlookPoints)
            ReDim FloodOutlookType(NumOutlookPolygons)
            ReDim FloodOutlookDate(NumOutlookPolygons)

            For nextFloodSegment = 1 To NumOutlookPolygons
                FileSystem.Input(1, itemIndex)
                NumPointsInOutlookPolygon(nextFloodSegment) = itemIndex
                FileSystem.Input(1, FloodOutlookType(nextFloodSegment))
                ' Types are stored one higher than in the file. A file value of 0 becomes 1, drawn
                ' black; 1 becomes 2, drawn blue; and 2 or more are drawn red.
                FloodOutlookType(nextFloodSegment) += 1

                FileSystem.Input(1, FloodOutlookDate(nextFloodSegment))
                For LoopI = 1 To itemIndex
                    ' ptCount runs across polygons, so sizes 4 then 6 fill points 1 to 4 and then
                    ' 5 to 10. The total read earlier must be at least the sum of the per-polygon
                    ' counts.
                    ptCount += 1
                    FileSystem.Input(1, Lon)
                    FileSystem.Input(1, Lat)
                    ' Longitude is stored as a positive magnitude; DrawFloodOutlook negates it
                    ' again when placing labels.
                    FloodOutlookData(ptCount).Lon = Math.Abs(Lon)
                    FloodOutlookData(ptCount).Lat = Lat
                Next LoopI
            Next nextFloodSegment
            FileSystem.FileClose()
            FloodOutlookLoaded = True
            ' The working drive and folder are set back to the program directory after the read.
            ChDrive(A_PublicSubs.Folders.HurrevacProgramDirectory)
            ChDir(A_PublicSubs.Folders.HurrevacProgramDirectory)
            ' The per-county outlook fields are reset for entries 0 to
            ' NumCountiesWithWindsComputed - 1, so categories from an earlier outlook do not carry
            ' over.
            For nextFloodSegment = 0 To NumCountiesWithWindsComputed - 1
                EdgeCoordsArray(nextFloodSegment).FloodOutlookCat = 0
                EdgeCoordsArray(nextFloodSegment).FloodOutlookDate = " "
            Next nextFloodSegment
        Catch ex As Exception
        Finally
            ' Finally runs on every path, including the early Exit Sub for zero polygons and after
            ' the Catch.
            FileSystem.FileClose()
        End Try

    End Sub


    ''' <summary>
    ''' Uses the default LATEST.rfo and applies the same 60-minute refresh rule, then hands the path
    ''' to the reader.
    ''' </summary>
    Public Sub GetFloodOutlook()

        Dim ReadFile As Boolean
        Dim FileTime As Date
        Dim FileNameAndPath, FileNameAndPathWeb, DownloadPath As String
        Dim FileExist As String
        Dim HourDiff As Long
        Dim FileStr As String
        FileNameAndPath = ""
        FileExist = ""
        FileStr = ""
        FileNameAndPathWeb = ""
        DownloadPath = ""

        My.Forms.Ellaza.WaitCursorOn()

        ' The default file always lives in the flood folder under this fixed name.
        FileNameAndPath = Folders.FloodDirectory & "\LATEST.rfo"
        FileExist = FileSystem.Dir(FileNameAndPath, FileAttribute.Normal)
        ' LATEST.rfo must exist: when Dir finds nothing, the backup copy below raises outside any
        ' Try.
        If FileExist <> "" Then
            FileTime = FileSystem.FileDateTime(FileNameAndPath)
            HourDiff = Math.Abs(DateDiff("n", FileTime, Now))
        Else
            HourDiff = 61
        End If

        If HourDiff > 60 Then
            ' copy file to old
            Dim oldFilePath As String
            oldFilePath = FileNameAndPath.Substring(0, FileNameAndPath.Length - 4) & "_OLD.rfo"
            If System.IO.File.Exists(oldFilePath) Then
                System.IO.File.Delete(oldFilePath)
            End If
            System.IO.File.Copy(FileNameAndPath, oldFilePath)

            FileNameAndPathWeb = PrimaryWebSiteURL & "/Flood/LATEST.rfo"
            DownloadPath = FileNameAndPath
            ' The download replaces the file in place. If it leaves nothing behind, the step below
            ' restores the backup.
            GetWebFile(FileNameAndPathWeb, DownloadPath, ReadFile)

            If Not System.IO.File.Exists(FileNameAndPath) Then
                System.IO.File.Copy(oldFilePath, FileNameAndPath)
                System.IO.File.Delete(oldFilePath)
            End If
        End If
        FileStr = FileNameAndPath
        ' The reader applies its own LATEST.rfo age test to this path before parsing.
        GetFloodOutlook(FileStr)

    End Sub

    ''' <summary>
    ''' Turns the loaded outlook arrays into map output. A first pass picks a color and transparency
    ''' for each polygon type. A second pass labels each polygon with its date at its first point,
    ''' and then the legend is rebuilt and the map refreshed. Points are located by summing earlier
    ''' polygon sizes, so NumPointsInOutlookPolygon must follow the order in which the points were
    ''' read.
    ''' </summary>
    Public Sub DrawFloodOutlook()

        Dim Lat, Lon As Single
        Dim outlookColor As System.Drawing.Color
        Dim pointCode, IndexFirst, startPolygon, NextPolygonSegment As Short
        Dim NumPoints As Long
        Dim Trans As Short
        Dim plotText As String
        Dim outlookLabel As String = ""

        For NextPolygonSegment = 1 To NumOutlookPolygons
            NumPoints = NumPointsInOutlookPolygon(NextPolygonSegment)
            Dim NPG As Single

            Dim PointCount As Short

            ' PointCount keeps its value across polygons, so IndexFirst ends up at each polygon's
            ' first point in the flat list. For example, sizes 4 and 6 give 1 and then 5.
            For NPG = 0 To NumPoints - 1
                PointCount += 1
                If NPG = 0 Then
                    IndexFirst = PointCount
                End If
            Next NPG
            pointCode = FloodOutlookType(NextPolygonSegment)

            ' Type 1 is black at alpha 10 out of 255. Type 2 is blue and type 3 or more is red,
            ' both at alpha 40, so likelier categories show more strongly.
            If pointCode = 1 Then
                outlookColor = Drawing.Color.Black
                Trans = 10
            ElseIf pointCode = 2 Then
                outlookColor = System.Drawing.Color.Blue
                Trans = 40
            ElseIf pointCode >= 3 Then
                outlookColor = System.Drawing.Color.Red
                Trans = 40
            End If
            Dim fillColor As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Trans, outlookColor))
        Next NextPolygonSegment

        startPolygon = 1
        plotText = ""
        For NextPolygonSegment = 1 To NumOutlookPolygons
            plotText = FloodOutlookDate(NextPolygonSegment)
            ' startPolygon is the running index of each polygon's first point. Sizes 4, 6 and 3
            ' give starts of 1, 5 and 11.
            If NextPolygonSegment > 1 Then startPolygon = startPolygon + NumPointsInOutlookPolygon(NextPolygonSegment - 1)
            Lon = FloodOutlookData(startPolygon).Lon
            Lat = FloodOutlookData(startPolygon).Lat
            outlookLabel = plotText
            pointCode = FloodOutlookType(NextPolygonSegment)
            If pointCode = 1 Then
                outlookColor = Drawing.Color.Black
            ElseIf pointCode = 2 Then
                outlookColor = System.Drawing.Color.Blue
            ElseIf pointCode >= 3 Then
                outlookColor = System.Drawing.Color.Red
            End If
            Dim plotFontOutlook As New System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Regular)

            Dim plotPen As New System.Drawing.Pen(outlookColor, 2)
            ' Longitude is negated back to the sign the map uses, and the label text is the
            ' polygon's date string.
            TextLabelHere(-Lon, Lat, outlookLabel, 0, 0, 20, 0, outlookColor, True, plotPen, plotFontOutlook, "NotDone", 0)
        Next NextPolygonSegment

        ' The legend is rebuilt after the labels, so its text reflects the outlook that was just
        ' drawn.
        DoFloodOutlookLabel()

        My.Forms.Ellaza.StormMap.Refresh()

    End Sub

    ''' <summary>
    ''' Builds the flood outlook legend when LabelsWanted asks for one. It has a title with the
    ''' issue time, which ends in No Flooding Expected when the last read found zero polygons, and
    ''' then one row per outlook type in the same black, blue and red order as DrawFloodOutlook.
    ''' When the legend is not wanted, it clears the displayed flag.
    ''' </summary>
    Public Sub DoFloodOutlookLabel()
        Dim LabelText As String = ""
        Dim I As Short
        Dim MapLLx, MapLLy As Double
        Dim NewFloodOutlookLegendText As String = ""
        Dim NoCurLine As Boolean
        Dim NewLabelY As Double

        If LabelsWanted.FloodOutlookLegend Then

            Try
                If LabelsDisplayed.FloodOutlookLegend Then
                    LabelsDisplayed.QPFLegend = False
                End If
            Catch ex As Exception
            End Try

            Try
                ' NoFloodingExpected comes from the last GetFloodOutlook read;
                ' FloodOutlookIssueTime is shown as read from the file.
                If NoFloodingExpected Then
                    NewFloodOutlookLegendText = "NWS River Flood Outlook " & FloodOutlookIssueTime & ": No Flooding Expected"
                Else
                    NewFloodOutlookLegendText = "NWS River Flood Outlook " & FloodOutlookIssueTime
                End If

                MapLLx = My.Forms.Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X
                MapLLy = My.Forms.Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y
                Dim LegendTableCurLines As System.Data.DataTable = New DataTable()
                Dim CurTextCol As New DataColumn("NaEllaza")
                CurTextCol.DataType = System.Type.GetType("System.String")
                LegendTableCurLines.Columns.Add(CurTextCol)

                Dim CurRowOfNames As DataRow = LegendTableCurLines.NewRow()
                CurRowOfNames("NaEllaza") = ".                                                                                                                                                                                                                                                                                                                                                                                      ."
                LegendTableCurLines.Rows.Add(CurRowOfNames)

                Dim NewLineColor As System.Drawing.Color
                Dim NewTextSize As Single

                ' Row 0 is the title. Rows 1 to 3 pair the colors with outlook types 1 to 3.
                For I = 0 To 3
                    NoCurLine = True

                    Select Case I
                        Case 0
                            LabelText = NewFloodOutlookLegendText
                            NoCurLine = False
                            NewLineColor = System.Drawing.Color.Black
                            NewTextSize = 0.5
                        Case 1
                            NewLineColor = System.Drawing.Color.Black
                            LabelText = "Possible"
                            NewTextSize = 6
                        Case 2
                            NewLineColor = System.Drawing.Color.Blue
                            LabelText = "Likely"
                            NewTextSize = 7.5
                        Case 3
                            NewLineColor = System.Drawing.Color.Red
                            LabelText = " Imminent or Occurring"
                            NewTextSize = 8.7
                    End Select

                    ' As in DrawRiversLegend, this is an X position: the lower-left X plus
                    ' NewTextSize twelfths of the extent width. Example: a width of 12 and a step
                    ' of 7.5 give lower-left X + 7.5.
                    NewLabelY = My.Forms.Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + My.Forms.Ellaza.StormMap.CurrentExtent.Width / 12 * NewTextSize
                    Dim MapLLyNew As Double
                    MapLLyNew = My.Forms.Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y

                    Dim LegendTableLines As System.Data.DataTable = New DataTable()
                    Dim TextCol As New DataColumn("NaEllaza")
                    TextCol.DataType = System.Type.GetType("System.String")
                    LegendTableLines.Columns.Add(TextCol)

                    Dim CurRowOfText As DataRow = LegendTableLines.NewRow()

                    CurRowOfText("NaEllaza") = LabelText
                    LegendTableLines.Rows.Add(CurRowOfText)

                Next I

                ' Set only when all four rows have been built.
                LabelsDisplayed.FloodOutlookLegend = True
            Catch ex As Exception
            End Try
        Else
            ' turn label off
            Try
                If LabelsDisplayed.FloodOutlookLegend Then
                    For I = 0 To 3
                        LabelsDisplayed.FloodOutlookLegend = False
                    Next I
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Runs once until DALMELIATidesLoaded is set. It reads the epoch table, then either positions only
    ''' or the full config, followed by tide and surge data from latest.tid.
    ''' </summary>
    Public Sub GetDALMELIATidesConfig()

        Dim ptCount1 As Short
        Dim ObsTide2, Epoch As Single
        Dim FileNameAndPath As String
        Dim JustID, JustLocID, ThisGageID, FileStr, FloodLine1 As String
        Dim ObsTimeZ, TideData As String
        Dim JustDatumName As String
        Dim JustMLLWConversion As Single
        Dim SLOSHFound, SLOSHGageFound As Boolean
        Dim NonSLOSHLocsInFile As Short
        Dim SLOSHStartIndex, TideStartIndex As Short
        Dim TideSign, TideIntegerPart, TideFractionalPart, SurgeIntegerPart, SurgeFractionalPart As Short
        Dim SurgeTideData, SurgeHeight As String
        Dim NextTidalGage, GageCount, tideCount, tidePlace As Short

        If DALMELIATidesLoaded Then
            Exit Sub
        End If

        ' yearepoc.cfg holds the first year and the number of years, followed by 37 rows of
        ' NumTidalYears values each, with the row index outermost. With 3 years, 111 values are
        ' read: row 1 for years 1 to 3, then row 2, and so on.
        FileNameAndPath = Folders.HurrevacAppDataDirectory & "\yearepoc.cfg"
        FileSystem.FileOpen(1, FileNameAndPath, OpenMode.Input)
        FileSystem.Input(1, FirstTidalYear)
        FileSystem.Input(1, NumTidalYears)
        ' Both indexes run from 1, so row 0 and column 0 stay unused.
        ReDim TideYearlyEpoch(37, NumTidalYears)
        Dim yr, mon As Short
        For mon = 1 To 37
            For yr = 1 To NumTidalYears
                FileSystem.Input(1, Epoch)
                TideYearlyEpoch(mon, yr) = Epoch
            Next yr
        Next mon
        FileSystem.FileClose()

        FileStr = A_PublicSubs.Folders.HurrevacAppDataDirectory & "\noaatide.cfg"
        ' Dir returns an empty string when the file is absent, which skips the branch that reads
        ' it.
        FloodLine1 = FileSystem.Dir(FileStr, FileAttribute.Normal)

        ' Loading an older tide file forces the full configuration, because the data pass matches
        ' gage IDs against DALMELIATidalConfig.
        If LoadOldDALMELIATideFile Then
            GetFullDALMELIATideConfig = True
        End If
        If GetFullDALMELIATideConfig Then
            If FloodLine1 <> "" Then
                FileSystem.FileOpen(1, FileStr, OpenMode.Input)
                FileSystem.Input(1, NumberDALMELIATideRecords)
                ReDim DALMELIATidalConfig(NumberDALMELIATideRecords)
                ' Each record holds the ID, the state, the rest of the line as the name, then
                ' latitude, longitude and 37 fixed-column lines.
                For NextTidalGage = 1 To NumberDALMELIATideRecords
                    ReDim DALMELIATidalConfig(NextTidalGage).Amplitude(37)
                    ReDim DALMELIATidalConfig(NextTidalGage).Epoch(37)
                    ReDim DALMELIATidalConfig(NextTidalGage).Speed(37)
                    FileSystem.Input(1, DALMELIATidalConfig(NextTidalGage).GageID)
                    FileSystem.Input(1, DALMELIATidalConfig(NextTidalGage).State)
                    ' LineInput takes the remainder of the current line, so a name containing
                    ' commas stays whole.
                    DALMELIATidalConfig(NextTidalGage).Name = FileSystem.LineInput(1)

                    FileSystem.Input(1, DALMELIATidalConfig(NextTidalGage).Lat)
                    FileSystem.Input(1, DALMELIATidalConfig(NextTidalGage).Lon)
                    ' These are defaults; noaatid2.cfg may override them for individual gages.
                    DALMELIATidalConfig(NextTidalGage).DatumName = "M.S.L."
                    DALMELIATidalConfig(NextTidalGage).MLLWConversion = 0.0
                    For ptCount1 = 1 To 37
                        ObsTimeZ = FileSystem.LineInput(1)
                        ' The fixed columns are amplitude in 1 to 5, epoch in 7 to 11 and speed in
                        ' 13 to 23. Val reads each column as a number and yields 0 for a blank
                        ' one.
                        DALMELIATidalConfig(NextTidalGage).Amplitude(ptCount1) = Val(Left(ObsTimeZ, 5))
                        DALMELIATidalConfig(NextTidalGage).Epoch(ptCount1) = Val(Mid(ObsTimeZ, 7, 5))
                        DALMELIATidalConfig(NextTidalGage).Speed(ptCount1) = Val(Mid(ObsTimeZ, 13, 11))
                    Next ptCount1
                Next NextTidalGage
                FileSystem.FileClose()
            End If
            FileStr = A_PublicSubs.Folders.HurrevacAppDataDirectory & "\noaatid2.cfg"
            FloodLine1 = Dir(FileStr, FileAttribute.Normal)
            If FloodLine1 <> "" Then
                FileSystem.FileOpen(1, FileStr, OpenMode.Input)
                ' Each entry is an ID, a datum name and a conversion value. An ID not in the
                ' config is skipped, and a later duplicate overwrites an earlier one.
                Do While Not FileSystem.EOF(1)
                    FileSystem.Input(1, JustLocID)
                    FileSystem.Input(1, JustDatumName)
                    FileSystem.Input(1, JustMLLWConversion)
                    JustDatumName = Trim(JustDatumName)
                    For GageCount = 1 To NumberDALMELIATideRecords
                        If JustLocID = DALMELIATidalConfig(GageCount).GageID Then
                            DALMELIATidalConfig(GageCount).DatumName = JustDatumName
                            DALMELIATidalConfig(GageCount).MLLWConversion = JustMLLWConversion
                            Exit For
                        End If
                    Next GageCount
                Loop
                FileSystem.FileClose()
            End If
        ElseIf FloodLine1 <> "" Then
            FileSystem.FileOpen(1, FileStr, OpenMode.Input)
            FileSystem.Input(1, NumberDALMELIATideRecords)
            ReDim DALMELIATidalLocs(NumberDALMELIATideRecords)
            For NextTidalGage = 1 To NumberDALMELIATideRecords
                FileSystem.Input(1, JustID)
                FileSystem.Input(1, JustID)
                JustID = FileSystem.LineInput(1)
                FileSystem.Input(1, DALMELIATidalLocs(NextTidalGage).Lat)
                FileSystem.Input(1, DALMELIATidalLocs(NextTidalGage).Lon)
                For ptCount1 = 1 To 37
                    ObsTimeZ = FileSystem.LineInput(1)
                Next ptCount1
            Next NextTidalGage
            FileSystem.FileClose()
            DALMELIATideLocsLoaded = True
            ' Exits before DALMELIATidesLoaded is set, so a later call with the full-configuration
            ' flag can still load everything.
            Exit Sub
        End If

        ' The tide data file sits in the tides folder under a fixed name.
        FileStr = A_PublicSubs.Folders.TidesDirectory & "\latest.tid"
        ' latest.tid is fetched when missing, as the rain, flood and river files are.
        If Not System.IO.File.Exists(FileStr) Then GetLatestFileVersion(PrimaryWebSiteURL & "/Tides/LATEST.tid", FileStr)
        LastDALMELIATideGageDT = FileDateTime(FileStr)
        Dim lastTide As Integer
        lastTide = DateDiff("n", LastDALMELIATideGageDT, Now)
        ' A write time more than 60 minutes off in either direction clears
        ' DALMELIATideGageDataLoaded, which forces the refresh below.
        If Math.Abs(lastTide) > 60 Then ' get latest file
            DALMELIATideGageDataLoaded = False
        End If

        ' An explicit request for the old file skips the refresh, so the local copy is read even
        ' when it is stale.
        If Not DALMELIATideGageDataLoaded And Not LoadOldDALMELIATideFile Then
            ' copy file to old first
            Dim curFilePath, oldFilePath, Webpath As String
            Dim doCopy As Boolean
            Webpath = ""
            curFilePath = ""
            Webpath = PrimaryWebSiteURL & "/Tides/LATEST.tid"
            curFilePath = FileStr
            oldFilePath = curFilePath.Substring(0, curFilePath.Length - 4) & "_OLD.tid"
            If System.IO.File.Exists(oldFilePath) Then
                System.IO.File.Delete(oldFilePath)
            End If
            ' The backup is taken before the download, so a download that leaves no file can be
            ' undone.
            System.IO.File.Copy(curFilePath, oldFilePath)
            GetWebFile(Webpath, curFilePath, doCopy)

            ' If the download left no file, the backup is moved back into place.
            If Not System.IO.File.Exists(curFilePath) Then
                System.IO.File.Copy(oldFilePath, curFilePath)
                System.IO.File.Delete(oldFilePath)
            End If
        End If
        FloodLine1 = Dir(FileStr, FileAttribute.Normal)
        ' The count is reset because it is shared state read by DrawDALMELIATideGages.
        NumberSLOSHLocsInFile = 0

        If FloodLine1 <> "" Then
            FileSystem.FileOpen(1, FileStr, OpenMode.Input)
            ' The first pass only counts lines. Lines before the SLOSH marker are tide lines and
            ' lines after it are surge lines; the marker itself is counted in neither. For
            ' example, 30 tide lines, the marker and 12 surge lines give counts of 30 and 12.
            Do While Not EOF(1)
                TideData = LineInput(1)
                If Trim(UCase(TideData)) = "SLOSH" Then
                    SLOSHFound = True
                Else
                    If SLOSHFound Then
                        NumberSLOSHLocsInFile = NumberSLOSHLocsInFile + 1
                    Else
                        NonSLOSHLocsInFile = NonSLOSHLocsInFile + 1
                    End If
                End If
            Loop
            FileSystem.FileClose()

            ' The file is reopened so that the second pass starts from the top.
            FileSystem.FileOpen(1, FileStr, OpenMode.Input)
            ' DALMELIATidalData is sized to the configured gage count and filled by config index,
            ' not in file order, so gages absent from the file keep empty entries.
            ReDim DALMELIATidalData(NumberDALMELIATideRecords)
            If NumberSLOSHLocsInFile > 0 Then
                ReDim DALMELIAStormSurge(NumberSLOSHLocsInFile)
            End If
            For tideCount = 1 To NonSLOSHLocsInFile
                TideData = FileSystem.LineInput(1)

                ' Columns 1 to 7 hold the gage ID and columns 9 to 21 the observation time. A line
                ' whose ID is not in DALMELIATidalConfig is read and ignored.
                ThisGageID = Left(TideData, 7)
                SLOSHGageFound = False
                For GageCount = 1 To NumberDALMELIATideRecords
                    If (ThisGageID = DALMELIATidalConfig(GageCount).GageID) Then
                        SLOSHStartIndex = GageCount
                        SLOSHGageFound = True
                        Exit For
                    End If
                Next GageCount
                If SLOSHGageFound Then
                    DALMELIATidalData(SLOSHStartIndex).GageID = ThisGageID
                    DALMELIATidalData(SLOSHStartIndex).ObsTimeZ = Mid(TideData, 9, 13)
                    ReDim DALMELIATidalData(SLOSHStartIndex).ObsTide(48)
                    ReDim DALMELIATidalData(SLOSHStartIndex).PredTide(48)
                    ReDim DALMELIATidalData(SLOSHStartIndex).ObsWindDir(48)
                    ReDim DALMELIATidalData(SLOSHStartIndex).ObsWindSpeed(48)
                    ' Each of the 49 hourly values is three characters, each stored as its
                    ' character code minus 32: a sign, where 0 means positive, then the whole
                    ' part, then hundredths. Example: a space, then # and 9 give 0, 3 and 25, so
                    ' +3.25; any nonzero sign makes it -3.25.
                    For tidePlace = 0 To 48
                        TideStartIndex = 23
                        TideSign = Asc(Mid(TideData, TideStartIndex + (tidePlace * 3), 1)) - 32
                        TideIntegerPart = Asc(Mid(TideData, TideStartIndex + 1 + (tidePlace * 3), 1)) - 32
                        TideFractionalPart = Asc(Mid(TideData, TideStartIndex + 2 + (tidePlace * 3), 1)) - 32
                        ObsTide2 = TideIntegerPart + (TideFractionalPart) / 100.0#
                        If TideSign = 0 Then
                            DALMELIATidalData(SLOSHStartIndex).ObsTide(tidePlace) = ObsTide2
                        Else
                            DALMELIATidalData(SLOSHStartIndex).ObsTide(tidePlace) = -ObsTide2
                        End If
                    Next tidePlace
                    ' Predicted tides start at column 170, straight after the 49 observed triples
                    ' in columns 23 to 169, and use the same encoding.
                    For tidePlace = 0 To 48
                        TideStartIndex = 170
                        TideSign = Asc(Mid(TideData, TideStartIndex + (tidePlace * 3), 1)) - 32
                        TideIntegerPart = Asc(Mid(TideData, TideStartIndex + 1 + (tidePlace * 3), 1)) - 32
                        TideFractionalPart = Asc(Mid(TideData, TideStartIndex + 2 + (tidePlace * 3), 1)) - 32
                        ObsTide2 = TideIntegerPart + (TideFractionalPart) / 100.0#
                        If TideSign = 0 Then
                            DALMELIATidalData(SLOSHStartIndex).PredTide(tidePlace) = ObsTide2
                        Else
                            DALMELIATidalData(SLOSHStartIndex).PredTide(tidePlace) = -ObsTide2
                        End If
                    Next tidePlace

                    ' Wind direction and speed are one character per hour, in columns 317 to 365
                    ' and 366 to 414. Each is stored as its character code minus 32 with no
                    ' further scaling.
                    For tidePlace = 0 To 48
                        TideStartIndex = 317
                        DALMELIATidalData(SLOSHStartIndex).ObsWindDir(tidePlace) = Asc(Mid(TideData, TideStartIndex + tidePlace, 1)) - 32
                    Next tidePlace
                    For tidePlace = 0 To 48
                        TideStartIndex = 366
                        DALMELIATidalData(SLOSHStartIndex).ObsWindSpeed(tidePlace) = Asc(Mid(TideData, TideStartIndex + tidePlace, 1)) - 32
                    Next tidePlace
                End If

            Next tideCount

            ' The marker line is read into SurgeHeight only to step past it; its text is not used.
            If NumberSLOSHLocsInFile > 0 Then
                SurgeHeight = FileSystem.LineInput(1)
                For tideCount = 1 To NumberSLOSHLocsInFile
                    SurgeTideData = FileSystem.LineInput(1)

                    ' Surge entries are kept in file order, not matched to config indexes;
                    ' DrawDALMELIATideGages matches them by ID.
                    ThisGageID = Left(SurgeTideData, 7)
                    DALMELIAStormSurge(tideCount).GageID = ThisGageID
                    DALMELIAStormSurge(tideCount).ObsTimeZ = Mid(SurgeTideData, 9, 13)

                    ReDim DALMELIAStormSurge(tideCount).Surge(168)
                    ' There are 169 values, at indices 0 to 168, in triples from column 23 through
                    ' column 529. The last character of each triple gives tenths, not hundredths.
                    ' Example: codes giving sign 0, whole part 2 and tenths 5 yield 2.5.
                    For tidePlace = 0 To 168
                        TideStartIndex = 23
                        TideSign = Asc(Mid(SurgeTideData, TideStartIndex + (tidePlace * 3), 1)) - 32
                        SurgeIntegerPart = Asc(Mid(SurgeTideData, TideStartIndex + 1 + (tidePlace * 3), 1)) - 32
                        SurgeFractionalPart = Asc(Mid(SurgeTideData, TideStartIndex + 2 + (tidePlace * 3), 1)) - 32 ' 1/10
                        ObsTide2 = SurgeIntegerPart + (SurgeFractionalPart) / 10.0#

                        If TideSign = 0 Then
                            DALMELIAStormSurge(tideCount).Surge(tidePlace) = ObsTide2
                        Else
                            DALMELIAStormSurge(tideCount).Surge(tidePlace) = -ObsTide2
                        End If
                        ' The first surge value is also kept as the entry's Datum.
                        If tidePlace = 0 Then
                            DALMELIAStormSurge(tideCount).Datum = DALMELIAStormSurge(tideCount).Surge(tidePlace)
                        End If
                    Next tidePlace
                Next tideCount
            End If
            FileSystem.FileClose()
        End If
        ' Set only on paths that reach the data read. The positions-only branch returns earlier
        ' without it.
        DALMELIATidesLoaded = True
    End Sub

    ''' <summary>
    ''' Same as the overload without arguments, except that the full branch also fills DALMELIATidalLocs
    ''' by reading noaatide.cfg twice, and the given file is read without any download.
    ''' </summary>
    Public Sub GetDALMELIATidesConfig(ByVal tidesFile As String)

        Dim ptCount1 As Short
        Dim ObsTide2, Epoch As Single
        Dim FileNameAndPath As String
        Dim JustID, JustLocID, ThisGageID, FileStr, FloodLine1 As String
        Dim ObsTimeZ, TideData As String
        Dim JustDatumName As String
        Dim JustMLLWConversion As Single
        Dim SLOSHFound, SLOSHGageFound As Boolean
        Dim NonSLOSHLocsInFile As Short
        Dim SLOSHStartIndex, TideStartIndex As Short
        Dim TideSign, TideIntegerPart, TideFractionalPart, SurgeIntegerPart, SurgeFractionalPart As Short
        Dim SurgeTideData, SurgeHeight As String
        Dim NextTidalGage, GageCount, tideCount, tidePlace As Short

        If DALMELIATidesLoaded Then
            Exit Sub
        End If

        ' The epoch table is read the same way as in the overload without arguments.
        FileNameAndPath = Folders.HurrevacAppDataDirectory & "\yearepoc.cfg"
        FileSystem.FileOpen(1, FileNameAndPath, OpenMode.Input)
        FileSystem.Input(1, FirstTidalYear)
        FileSystem.Input(1, NumTidalYears)
        ReDim TideYearlyEpoch(37, NumTidalYears)
        Dim yr, mon As Short
        For mon = 1 To 37
            For yr = 1 To NumTidalYears
                FileSystem.Input(1, Epoch)
                TideYearlyEpoch(mon, yr) = Epoch
            Next yr
        Next mon
        FileSystem.FileClose()

        FileStr = A_PublicSubs.Folders.HurrevacAppDataDirectory & "\noaatide.cfg"
        FloodLine1 = FileSystem.Dir(FileStr, FileAttribute.Normal)

        If LoadOldDALMELIATideFile Then
            GetFullDALMELIATideConfig = True
        End If
        If GetFullDALMELIATideConfig Then
            If FloodLine1 <> "" Then
                FileSystem.FileOpen(1, FileStr, OpenMode.Input)
                FileSystem.Input(1, NumberDALMELIATideRecords)
                ' The first pass keeps only positions for drawing and clicking. The second pass
                ' reopens the file and reads the full records by the same index, so both arrays
                ' line up.
                ReDim DALMELIATidalLocs(NumberDALMELIATideRecords)
                For NextTidalGage = 1 To NumberDALMELIATideRecords
                    FileSystem.Input(1, JustID)
                    FileSystem.Input(1, JustID)
                    JustID = FileSystem.LineInput(1)
                    FileSystem.Input(1, DALMELIATidalLocs(NextTidalGage).Lat)
                    FileSystem.Input(1, DALMELIATidalLocs(NextTidalGage).Lon)
                    For ptCount1 = 1 To 37
                        ObsTimeZ = FileSystem.LineInput(1)
                    Next ptCount1
                Next NextTidalGage
                FileSystem.FileClose()
                DALMELIATideLocsLoaded = True
                ' The count is read again from the top of the reopened file, so both passes size
                ' their arrays from the same header.
                FileSystem.FileOpen(1, FileStr, OpenMode.Input)
                FileSystem.Input(1, NumberDALMELIATideRecords)
                ReDim DALMELIATidalConfig(NumberDALMELIATideRecords)
                For NextTidalGage = 1 To NumberDALMELIATideRecords
                    ReDim DALMELIATidalConfig(NextTidalGage).Amplitude(37)
                    ReDim DALMELIATidalConfig(NextTidalGage).Epoch(37)
                    ReDim DALMELIATidalConfig(NextTidalGage).Speed(37)
                    FileSystem.Input(1, DALMELIATidalConfig(NextTidalGage).GageID)
                    FileSystem.Input(1, DALMELIATidalConfig(NextTidalGage).State)
                    DALMELIATidalConfig(NextTidalGage).Name = FileSystem.LineInput(1)

                    FileSystem.Input(1, DALMELIATidalConfig(NextTidalGage).Lat)
                    FileSystem.Input(1, DALMELIATidalConfig(NextTidalGage).Lon)
                    DALMELIATidalConfig(NextTidalGage).DatumName = "M.S.L."
                    DALMELIATidalConfig(NextTidalGage).MLLWConversion = 0.0
                    For ptCount1 = 1 To 37
                        ObsTimeZ = FileSystem.LineInput(1)
                        DALMELIATidalConfig(NextTidalGage).Amplitude(ptCount1) = Val(Left(ObsTimeZ, 5))
                        DALMELIATidalConfig(NextTidalGage).Epoch(ptCount1) = Val(Mid(ObsTimeZ, 7, 5))
                        DALMELIATidalConfig(NextTidalGage).Speed(ptCount1) = Val(Mid(ObsTimeZ, 13, 11))
                    Next ptCount1
                Next NextTidalGage
                FileSystem.FileClose()
            End If
            FileStr = A_PublicSubs.Folders.HurrevacAppDataDirectory & "\noaatid2.cfg"
            FloodLine1 = Dir(FileStr, FileAttribute.Normal)
            ' Datum overrides are applied by ID to the entries just read; unmatched IDs are
            ' skipped.
            If FloodLine1 <> "" Then
                FileSystem.FileOpen(1, FileStr, OpenMode.Input)
                Do While Not FileSystem.EOF(1)
                    FileSystem.Input(1, JustLocID)
                    FileSystem.Input(1, JustDatumName)
                    FileSystem.Input(1, JustMLLWConversion)
                    JustDatumName = Trim(JustDatumName)
                    For GageCount = 1 To NumberDALMELIATideRecords
                        If JustLocID = DALMELIATidalConfig(GageCount).GageID Then
                            DALMELIATidalConfig(GageCount).DatumName = JustDatumName
                            DALMELIATidalConfig(GageCount).MLLWConversion = JustMLLWConversion
                            Exit For
                        End If
                    Next GageCount
                Loop
                FileSystem.FileClose()
            End If
        ElseIf FloodLine1 <> "" Then
            FileSystem.FileOpen(1, FileStr, OpenMode.Input)
            FileSystem.Input(1, NumberDALMELIATideRecords)
            ReDim DALMELIATidalLocs(NumberDALMELIATideRecords)
            For NextTidalGage = 1 To NumberDALMELIATideRecords
                FileSystem.Input(1, JustID)
                FileSystem.Input(1, JustID)
                JustID = FileSystem.LineInput(1)
                FileSystem.Input(1, DALMELIATidalLocs(NextTidalGage).Lat)
                FileSystem.Input(1, DALMELIATidalLocs(NextTidalGage).Lon)
                For ptCount1 = 1 To 37
                    ObsTimeZ = FileSystem.LineInput(1)
                Next ptCount1
            Next NextTidalGage
            FileSystem.FileClose()
            DALMELIATideLocsLoaded = True
            ' Exits with only positions loaded and the loaded flag still False.
            Exit Sub
        End If

        ' The given path is used as is. Its write time becomes LastDALMELIATideGageDT, and no age
        ' test or download follows.
        FileStr = tidesFile
        LastDALMELIATideGageDT = FileDateTime(FileStr)
        FloodLine1 = Dir(FileStr, FileAttribute.Normal)
        NumberSLOSHLocsInFile = 0

        If FloodLine1 <> "" Then
            FileSystem.FileOpen(1, FileStr, OpenMode.Input)
            ' Lines are counted before and after the SLOSH marker, as in the other overload.
            Do While Not EOF(1)
                TideData = LineInput(1)
                If Trim(UCase(TideData)) = "SLOSH" Then
                    SLOSHFound = True
                Else
                    If SLOSHFound Then
                        NumberSLOSHLocsInFile = NumberSLOSHLocsInFile + 1
                    Else
                        NonSLOSHLocsInFile = NonSLOSHLocsInFile + 1
                    End If
                End If
            Loop
            FileSystem.FileClose()

            FileSystem.FileOpen(1, FileStr, OpenMode.Input)
            ReDim DALMELIATidalData(NumberDALMELIATideRecords)
            If NumberSLOSHLocsInFile > 0 Then
                ReDim DALMELIAStormSurge(NumberSLOSHLocsInFile)
            End If
            ' Only lines before the marker are read as tide lines; an ID missing from the config
            ' leaves that gage's entry empty.
            For tideCount = 1 To NonSLOSHLocsInFile
                TideData = FileSystem.LineInput(1)

                ThisGageID = Left(TideData, 7)
                SLOSHGageFound = False
                For GageCount = 1 To NumberDALMELIATideRecords
                    If (ThisGageID = DALMELIATidalConfig(GageCount).GageID) Then
                        SLOSHStartIndex = GageCount
                        SLOSHGageFound = True
                        Exit For
                    End If
                Next GageCount
                If SLOSHGageFound Then
                    DALMELIATidalData(SLOSHStartIndex).GageID = ThisGageID
                    DALMELIATidalData(SLOSHStartIndex).ObsTimeZ = Mid(TideData, 9, 13)
                    ReDim DALMELIATidalData(SLOSHStartIndex).ObsTide(48)
                    ReDim DALMELIATidalData(SLOSHStartIndex).PredTide(48)
                    ReDim DALMELIATidalData(SLOSHStartIndex).ObsWindDir(48)
                    ReDim DALMELIATidalData(SLOSHStartIndex).ObsWindSpeed(48)
                    ' The observed triples run from column 23 in steps of three. Example: value 10
                    ' uses columns 53, 54 and 55.
                    For tidePlace = 0 To 48
                        TideStartIndex = 23
                        TideSign = Asc(Mid(TideData, TideStartIndex + (tidePlace * 3), 1)) - 32
                        TideIntegerPart = Asc(Mid(TideData, TideStartIndex + 1 + (tidePlace * 3), 1)) - 32
                        TideFractionalPart = Asc(Mid(TideData, TideStartIndex + 2 + (tidePlace * 3), 1)) - 32
                        ObsTide2 = TideIntegerPart + (TideFractionalPart) / 100.0#
                        If TideSign = 0 Then
                            DALMELIATidalData(SLOSHStartIndex).ObsTide(tidePlace) = ObsTide2
                        Else
                            DALMELIATidalData(SLOSHStartIndex).ObsTide(tidePlace) = -ObsTide2
                        End If
                    Next tidePlace
                    ' The predicted triples follow from column 170. Example: value 48 uses columns
                    ' 314, 315 and 316, the last before the wind columns.
                    For tidePlace = 0 To 48
                        TideStartIndex = 170
                        TideSign = Asc(Mid(TideData, TideStartIndex + (tidePlace * 3), 1)) - 32
                        TideIntegerPart = Asc(Mid(TideData, TideStartIndex + 1 + (tidePlace * 3), 1)) - 32
                        TideFractionalPart = Asc(Mid(TideData, TideStartIndex + 2 + (tidePlace * 3), 1)) - 32
                        ObsTide2 = TideIntegerPart + (TideFractionalPart) / 100.0#
                        If TideSign = 0 Then
                            DALMELIATidalData(SLOSHStartIndex).PredTide(tidePlace) = ObsTide2
                        Else
                            DALMELIATidalData(SLOSHStartIndex).PredTide(tidePlace) = -ObsTide2
                        End If
                    Next tidePlace

                    ' Wind direction uses one character per hour from column 317, so hour 48 is
                    ' column 365.
                    For tidePlace = 0 To 48
                        TideStartIndex = 317
                        DALMELIATidalData(SLOSHStartIndex).ObsWindDir(tidePlace) = Asc(Mid(TideData, TideStartIndex + tidePlace, 1)) - 32
                    Next tidePlace
                    For tidePlace = 0 To 48
                        TideStartIndex = 366
                        DALMELIATidalData(SLOSHStartIndex).ObsWindSpeed(tidePlace) = Asc(Mid(TideData, TideStartIndex + tidePlace, 1)) - 32
                    Next tidePlace
                End If

            Next tideCount

            ' The marker line is skipped before the surge lines are read in file order.
            If NumberSLOSHLocsInFile > 0 Then
                SurgeHeight = FileSystem.LineInput(1)
                For tideCount = 1 To NumberSLOSHLocsInFile
                    SurgeTideData = FileSystem.LineInput(1)

                    ThisGageID = Left(SurgeTideData, 7)
                    DALMELIAStormSurge(tideCount).GageID = ThisGageID
                    DALMELIAStormSurge(tideCount).ObsTimeZ = Mid(SurgeTideData, 9, 13)

                    ReDim DALMELIAStormSurge(tideCount).Surge(168)
                    ' Surge triples end in tenths. Example: the last value, 168, uses columns 527
                    ' to 529.
                    For tidePlace = 0 To 168
                        TideStartIndex = 23
                        TideSign = Asc(Mid(SurgeTideData, TideStartIndex + (tidePlace * 3), 1)) - 32
                        SurgeIntegerPart = Asc(Mid(SurgeTideData, TideStartIndex + 1 + (tidePlace * 3), 1)) - 32
                        SurgeFractionalPart = Asc(Mid(SurgeTideData, TideStartIndex + 2 + (tidePlace * 3), 1)) - 32 ' 1/10
                        ObsTide2 = SurgeIntegerPart + (SurgeFractionalPart) / 10.0#

                        If TideSign = 0 Then
                            DALMELIAStormSurge(tideCount).Surge(tidePlace) = ObsTide2
                        Else
                            DALMELIAStormSurge(tideCount).Surge(tidePlace) = -ObsTide2
                        End If
                        If tidePlace = 0 Then
                            DALMELIAStormSurge(tideCount).Datum = DALMELIAStormSurge(tideCount).Surge(tidePlace)
                        End If
                    Next tidePlace
                Next tideCount
            End If
            FileSystem.FileClose()
        End If
        ' After this, later calls of either overload return at once.
        DALMELIATidesLoaded = True
    End Sub

    ''' <summary>
    ''' DALMELIATidalLocs, DALMELIATidalData and DALMELIATidalConfig are indexed with the same number, so all
    ''' three must hold NumberDALMELIATideRecords entries in the same order.
    ''' </summary>
    Public Sub DrawDALMELIATideGages()
        Dim NextTidalGage As Short
        Dim SLOSHFound As Boolean
        Dim SLOSHStationNumber As Short
        Dim plotText As String
        Dim backColor As System.Drawing.Color
        Dim plotLat, plotLon As Single
        Dim plotRadius As Single
        Dim labelSize As Double
        Dim plotLabel As String
        Dim tideLabelFont As System.Drawing.Font
        Dim plotPen As Pen

        ' Nothing is drawn before a full tide load; a positions-only load leaves this flag False.
        If DALMELIATidesLoaded = False Then
            Exit Sub
        End If

        plotText = ""
        plotLabel = ""
        Try
            For NextTidalGage = 1 To NumberDALMELIATideRecords
                plotLat = DALMELIATidalLocs(NextTidalGage).Lat
                plotLon = DALMELIATidalLocs(NextTidalGage).Lon
                backColor = Drawing.Color.White
                SLOSHFound = False
                ' A configured gage with no matching tide line keeps an empty GageID, and Val of
                ' it is 0. Such gages get the smaller 0.035 radius, while gages with data get
                ' 0.075.
                If Val(DALMELIATidalData(NextTidalGage).GageID) = 0 Then SLOSHFound = True
                If SLOSHFound = False Then
                    plotRadius = 0.075
                Else
                    plotRadius = 0.035
                End If
                plotLabel = ""

                ' S marks a gage that also appears in the surge list, matched by its
                ' seven-character ID.
                If NumberSLOSHLocsInFile > 0 Then
                    For SLOSHStationNumber = 1 To NumberSLOSHLocsInFile
                        If DALMELIAStormSurge(SLOSHStationNumber).GageID = DALMELIATidalConfig(NextTidalGage).GageID Then
                            plotLabel = "S"
                            Exit For
                        End If
                    Next SLOSHStationNumber
                End If
                plotText = ""
                labelSize = 3
                tideLabelFont = New System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Bold)
                plotText = plotLabel
                plotPen = New System.Drawing.Pen(System.Drawing.Color.Transparent, 2)
            Next NextTidalGage
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same nearest-gage search as GetRiverGageClicked, over DALMELIATidalLocs with stored
    ''' positive longitudes negated. The limit is 0.1 degrees per axis, so a click 0.08 off in
    ''' longitude is accepted here but would be rejected for a river gage. A hit sets OneSelected to
    ''' 1 and stores the index in SelectedDALMELIATideGage; a miss sets OneSelected to 0.
    ''' </summary>
    Public Sub GetTideGageClicked(ByVal Lon As Single, ByVal Lat As Single, ByRef OneSelected As Short)

        Dim DALMELIATideGageIndex As Short
        Dim latVal, lonVal, Dist As Single
        Dim LoopIndex As Short
        Dim CurMin As Single

        Try
            ' The starting value lies above any real sum of degree differences, so the first tide
            ' gage becomes the starting best.
            CurMin = 10000
            For LoopIndex = 1 To NumberDALMELIATideRecords
                latVal = DALMELIATidalLocs(LoopIndex).Lat
                lonVal = -DALMELIATidalLocs(LoopIndex).Lon
                Dist = Math.Abs(Lat - latVal) + Math.Abs(Lon - lonVal)
                If Dist < CurMin Then
                    CurMin = Dist
                    DALMELIATideGageIndex = LoopIndex
                End If
            Next LoopIndex
            ' Each axis is tested on its own against 0.1, as in the river version.
            If Math.Abs(Lon - -DALMELIATidalLocs(DALMELIATideGageIndex).Lon) > 0.1 Then
                OneSelected = 0
                Exit Sub
            End If
            If Math.Abs(Lat - DALMELIATidalLocs(DALMELIATideGageIndex).Lat) > 0.1 Then
                OneSelected = 0
                Exit Sub
            End If
            OneSelected = 1
            SelectedDALMELIATideGage = DALMELIATideGageIndex
        Catch ex As Exception
        End Try

    End Sub
End Module
