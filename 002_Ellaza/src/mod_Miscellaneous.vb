' Provides shared routines for a storm-tracking desktop application. They sort report grids so
' that cells starting with a number are ordered by that number, drive the exercise wizard's track
' editing and map plotting, and parse rainfall-forecast polygons and the wind-probability location
' list. They also build report tabs and their bottom controls, list clearance times for a county,
' and export polygons to shapefile, MIF/MID or GEN text. Almost all data passes through
' module-level arrays and flags and through the default form instances in My.Forms, so most
' routines only work after those globals are loaded. SortThisGrid goes through GridSortComparer
' into DataGridView_SortCompare. WriteGISToFile is called once per polygon and keeps its file
' positions in Static variables until a call with GISFinished set.
Imports System.ComponentModel

Module mod_Miscellaneous

    ''' <summary>
    ''' Shared sort rule, used both as a grid's SortCompare handler (wired in LoadAnalysisTab) and
    ''' directly by GridSortComparer with a Nothing sender. Each cell's text is trimmed and split on
    ''' spaces, and only the first word is looked at. When both first words are numeric, the pair is
    ''' marked handled and ordered by value with the sign reversed. For example, "12 mph" against "3
    ''' mph" compares 12 with 3, Decimal.Compare gives 1 and SortResult becomes -1, so 12 sorts
    ''' first. In any other case Handled stays False and the caller's default comparison applies.
    ''' </summary>
    Public Sub DataGridView_SortCompare(ByVal sender As Object, ByVal e As DataGridViewSortCompareEventArgs)
        Dim value1, value2 As Decimal
        Dim StepName As String = String.Empty

        ' If either cell is Nothing, nothing is set here, so the grid or the comparer falls back
        ' to its own ordering for that pair.
        If e.CellValue1 IsNot Nothing AndAlso e.CellValue2 IsNot Nothing Then
            Try
                StepName = "Dim cv1"
                ' Splitting a trimmed string gives at least one element even when the text is
                ' empty, so index 0 exists. An empty first word simply fails the IsNumeric test
                ' below.
                Dim cv1() As String = e.CellValue1.ToString().Trim().Split(" "c)
                StepName = "Dim cv2"
                Dim cv2() As String = e.CellValue2.ToString().Trim().Split(" "c)
                StepName = "length check"
                If cv1.Length > 0 AndAlso cv2.Length > 0 Then
                    StepName = "isnumerics"
                    ' Both first words must be numeric. Comparing "5 in" with "none" leaves the
                    ' pair unhandled, so mixed numeric and text cells fall back to the default
                    ' comparison.
                    If IsNumeric(cv1(0).ToString().Trim()) AndAlso IsNumeric(cv2(0).ToString().Trim()) Then
                        StepName = "e.hand"
                        ' Handled is set before the conversions. If CDec then throws, the pair
                        ' stays marked handled with SortResult still 0, and the two rows compare
                        ' as equal.
                        e.Handled = True
                        value1 = CDec(cv1(0).ToString().Trim())
                        value2 = CDec(cv2(0).ToString().Trim())
                        ' StepName records both cell texts and the parsed first word just before
                        ' the comparison, so a logged failure shows which values were being
                        ' sorted.
                        StepName = "e.sort" & CRLF(1) & e.CellValue1.ToString() & " : " & cv1(0).ToString() & CRLF(1) & e.CellValue1.ToString() & " : " & cv2(0).ToString()
                        ' The subtraction from zero reverses the usual order. In an ascending
                        ' sort, larger leading numbers come before smaller ones.
                        e.SortResult = 0 - Decimal.Compare(value1, value2)
                    End If
                End If
            Catch ex As Exception
                ' Failures are written to the Application event log as Information entries tagged
                ' with the last step reached. The exception goes no further, so one bad cell does
                ' not stop the sort.
                WriteToEventLog(ex.Message & " at " & StepName, "Hurrevac", EventLogEntryType.Information, "Application")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sorts grid rows on one column through DataGridView_SortCompare, as the grid's own column sort
    ''' does where it raises SortCompare (Mono's grid never does); pass it to the grid's Sort.
    ''' </summary>
    Public Class GridSortComparer
        Implements IComparer
        ''' <summary>
        ''' Column whose Index picks the compared cell out of each row handed to Compare.
        ''' </summary>
        Private ReadOnly SortColumn As DataGridViewColumn
        ''' <summary>
        ''' Direction applied after the shared comparison. Descending simply negates the result.
        ''' </summary>
        Private ReadOnly SortDirection As ListSortDirection

        Public Sub New(ByVal column As DataGridViewColumn, ByVal direction As ListSortDirection)
            SortColumn = column
            SortDirection = direction
        End Sub

        ''' <summary>
        ''' x and y are used late-bound as grid rows (.Cells and .Index), which is what
        ''' DataGridView.Sort passes to an IComparer. The routine builds the same event arguments
        ''' the grid would raise and lets DataGridView_SortCompare decide. For cells "5" and "10" in
        ''' Ascending, the handler returns 1, so the row holding 10 comes first; Descending turns
        ''' that into -1.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim e As New DataGridViewSortCompareEventArgs(SortColumn, x.Cells(SortColumn.Index).Value, y.Cells(SortColumn.Index).Value, x.Index, y.Index)
            DataGridView_SortCompare(Nothing, e)
            ' Pairs the handler leaves alone use Comparer.Default. It orders Nothing before any
            ' value and throws when the two values are of types it cannot compare with each other.
            If Not e.Handled Then e.SortResult = Comparer.Default.Compare(e.CellValue1, e.CellValue2)
            ' Negating here, after the handler has run, keeps the numeric rule and the default
            ' rule consistent in both directions.
            Return If(SortDirection = ListSortDirection.Descending, -e.SortResult, e.SortResult)
        End Function
    End Class

    ''' <summary>
    ''' Maps 0 to 6 onto three-letter names starting at Sunday, which is the same numbering as
    ''' System.DayOfWeek. Any other number gives an empty string, so text built from it just loses
    ''' the day.
    ''' </summary>
    Public Function DayOfTheWeek(ByVal dayNumber As Integer) As String
        Select Case dayNumber
            Case 0
                Return "Sun"
            Case 1
                Return "Mon"
            Case 2
                Return "Tue"
            Case 3
                Return "Wed"
            Case 4
                Return "Thu"
            Case 5
                Return "Fri"
            Case 6
                Return "Sat"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Shows the tidal-flooding notice at most once while TidalNoteDone stays False. Whatever
    ''' clears that flag decides when the notice can appear again.
    ''' </summary>
    Public Sub DoTidalNote()
        If Not TidalNoteDone Then
            Dim NoteText As String = String.Empty
            NoteText = "One or more counties shown/listed are estimated to have TIDAL FLOODING" & vbCrLf
            NoteText &= "which could hamper an evacuation BEFORE the arrival of 34-knot" & vbCrLf
            NoteText &= "(39mph) sustained winds (which is normal evacuation cutoff time)" & vbCrLf & vbCrLf
            NoteText &= "Due to the variety of possible flooding situations (the timing..." & vbCrLf
            NoteText &= "extent of flooding..and availability of alternate evac routes)....it is" & vbCrLf
            NoteText &= "preferable that responsible EM officials (rather than this computer " & vbCrLf
            NoteText &= "program) make any needed adjustments to evacuation timing after" & vbCrLf
            NoteText &= "considering the tidal situation and other relevant factors" & vbCrLf & vbCrLf
            NoteText &= "You should check the Pre-34Kt Tidal option under the Timing menu" & vbCrLf
            NoteText &= "and decide whether the situation warrants earlier Decision time(s)."
            MsgBox(NoteText)
            ' The flag is set only after the modal message box has been dismissed.
            TidalNoteDone = True
        End If
    End Sub

    ''' <summary>
    ''' Applies a map click, or a pending track adjustment, to the exercise wizard page that is
    ''' currently active. The first three pages only raise flags. The fourth rebuilds the seven
    ''' forecast points of the current advisory from its initial position and writes them to
    ''' ExerciseForm4. The fifth toggles the intermediate-point flag of the regular advisory nearest
    ''' the click. ClickLon and ClickLat are read only by that fifth page.
    ''' </summary>
    Sub GetExerciseWizardPoint(ByVal ClickLon As Single, ByVal ClickLat As Single)
        Dim i, x, j, ct, holder1 As Short
        Dim y As Single
        Dim z, w, lat1, lon1, lat2, lon2, cs As Single
        Dim crs, dist, dist2 As Short
        Dim PointDistance, ClosestDistance As Single
        Dim Holder As Short
        Dim Answer As String

        Dim SingleNumbers As String
        Answer = ""
        ' Wizard pages are numbered from 1, so Case 0 is the first page and Case 4 is the fifth.
        Select Case (ExerciseWizardActivePanel - 1)
            Case 0 'Select Storm name
                NewExerciseTrack = True
            Case 1 ' drawing exercise track
                NewExerciseTrack = True
            Case 2 ' Setting Initial Position (Advy 1)
                ' Only flags the current advisory's forecasts as new. No positions change on this
                ' page.
                ExerciseFcstsNew(ExerciseThisAdvisory) = True
            Case 3 ' Adjusting Track
                ' An adjustment type of 0 means no adjustment is pending, so the forecast points
                ' are left as they are.
                If ExerFcstAdjustType = 0 Then
                    Exit Sub
                End If
                ' Every forecast point j is rebuilt from point 0, the advisory's initial position,
                ' using the bearing and distance from point 0 to the old point j.
                i = ExerciseThisAdvisory
                For j = 1 To 7
                    ' x starts at 0 and becomes 2 on the first pass. Nothing lowers it afterwards,
                    ' so each shift step is 2 degrees per forecast index; at j = 3 the shift is 6
                    ' degrees.
                    If j < 5 Then x = 2
                    lat1 = ExerWizard4Fcsts(i, 0).Lat
                    lon1 = ExerWizard4Fcsts(i, 0).Lon
                    lat2 = ExerWizard4Fcsts(i, j).Lat
                    lon2 = ExerWizard4Fcsts(i, j).Lon

                    ' The azimuth routines take west longitudes as positive; the wizard keeps them negative.
                    Call ComputeAzimuth(lat1, -lon1, lat2, -lon2, crs, Answer)
                    ' The first bearing is kept in holder1, and any later bearing within 1 degree
                    ' of it is snapped to it. With holder1 at 300, a bearing of 301 becomes 300,
                    ' while 302 stays 302 because the difference must be under 2.
                    If j = 1 Then
                        holder1 = crs
                    Else
                        If Math.Abs(holder1 - crs) < 2 Then
                            crs = holder1
                        End If
                    End If
                    ' Negative bearings are brought into range by adding 360, so -30 becomes 330.
                    ct = crs
                    If ct < 0 Then ct = ct + 360

                    ' Unlike ComputeAzimuth, ComputeDistance takes longitude before latitude and
                    ' is given the wizard's own signs. Only the first output, dist, is used here.
                    Call ComputeDistance(lon1, lat1, lon2, lat2, dist, dist2)
                    cs = dist

                    ' Faster and Slower scale the distance by 1.1 and 0.9 and keep the bearing.
                    ' The shift cases turn the bearing by 2 degrees times j, so farther points
                    ' move more. The turn cases move every point by 10 degrees.
                    Select Case ExerFcstAdjustType
                        Case 1 ' Faster
                            ct = ct + 0
                            cs = cs * 1.1
                        Case 2 ' Slower
                            ct = ct + 0
                            cs = cs * 0.9
                        Case 3 ' shift left
                            ' Shift left at j = 3 with a bearing of 300 gives 300 - 6 = 294.
                            ct = CShort(ct - (x * j))
                            If ct < 0 Then ct = ct + 360
                            cs = cs * 1.0
                        Case 4 ' shift right
                            ct = CShort(ct + (x * j))
                            ' Only values above 360 wrap, so a bearing of exactly 360 is passed on
                            ' unchanged.
                            If ct > 360 Then ct = ct - 360
                            cs = cs * 1.0
                        Case 5 ' turn left or veer
                            ct = ct - 10
                            If ct < 0 Then ct = ct + 360
                            cs = cs * 1.0
                        Case 6 ' turn right or back
                            ct = ct + 10
                            If ct > 360 Then ct = ct - 360
                            cs = cs * 1.0
                    End Select

                    ' The range handed to ComputeAzRanLatLon is the adjusted distance divided by
                    ' 60. A distance of 120 made faster becomes 132, and then 2.2.
                    cs = cs / 60 '(nm/hr)

                    ' The new point is projected from point 0 with the west-positive longitude
                    ' that the azimuth routines expect. Its longitude is negated again on the next
                    ' line before it is stored.
                    ComputeAzRanLatLon(ct, cs, lat1, -lon1, z, w)
                    w = -w
                    ExerWizard4Fcsts(i, j).Lat = z
                    ExerWizard4Fcsts(i, j).Lon = w

                    ' Point j-1 was already replaced on the previous pass, or is point 0 when j =
                    ' 1. The movement figure therefore uses the adjusted track, not the old one.
                    ComputeDistance(ExerWizard4Fcsts(i, j - 1).Lon, ExerWizard4Fcsts(i, j - 1).Lat, ExerWizard4Fcsts(i, j).Lon, ExerWizard4Fcsts(i, j).Lat, dist, dist2)
                    SingleNumbers = "09121212242424"
                    ' Each j reads the two digits at positions 2j-1 and 2j of the digit string. j
                    ' = 1 gives 9, j = 2 to 4 give 12, and j = 5 to 7 give 24; the segment
                    ' distance is divided by that number.
                    Holder = CShort(Val(Mid(SingleNumbers, j * 2 - 1, 2)))

                    ' CInt rounds half to even, so 90 / 9 gives 10 and 12.5 would give 12.
                    y = CInt(dist / Holder)
                    ' Format then Val keeps one decimal, so 25.46 becomes "25.5" and then 25.5.
                    z = Val(Format(z, "##.#")) 'this is used so that the value is rounded before putting it on the form
                    w = Val(Format(w, "###.#")) 'this is used so that the value is rounded before putting it on the form
                    ' Forecast j fills the controls whose names end in j-1. The movement label
                    ' shows CInt(y * 1.1502) in parentheses, so y = 10 shows "(12)". Str adds a
                    ' leading space to positive numbers, which is why every value is trimmed.
                    Select Case j
                        Case 1
                            My.Forms.ExerciseForm4.MovementLabel0.Text = "(" & Trim(Str(CInt(y * 1.1502))) & ")"
                            My.Forms.ExerciseForm4.LatText0.Text = Trim(Str(z))
                            My.Forms.ExerciseForm4.LonText0.Text = Trim(Str(w))
                        Case 2
                            My.Forms.ExerciseForm4.MovementLabel1.Text = "(" & Trim(Str(CInt(y * 1.1502))) & ")"
                            My.Forms.ExerciseForm4.LatText1.Text = Trim(Str(z))
                            My.Forms.ExerciseForm4.LonText1.Text = Trim(Str(w))
                        Case 3
                            My.Forms.ExerciseForm4.MovementLabel2.Text = "(" & Trim(Str(CInt(y * 1.1502))) & ")"
                            My.Forms.ExerciseForm4.LatText2.Text = Trim(Str(z))
                            My.Forms.ExerciseForm4.LonText2.Text = Trim(Str(w))
                        Case 4
                            My.Forms.ExerciseForm4.MovementLabel3.Text = "(" & Trim(Str(CInt(y * 1.1502))) & ")"
                            My.Forms.ExerciseForm4.LatText3.Text = Trim(Str(z))
                            My.Forms.ExerciseForm4.LonText3.Text = Trim(Str(w))
                        Case 5
                            My.Forms.ExerciseForm4.MovementLabel4.Text = "(" & Trim(Str(CInt(y * 1.1502))) & ")"
                            My.Forms.ExerciseForm4.LatText4.Text = Trim(Str(z))
                            My.Forms.ExerciseForm4.LonText4.Text = Trim(Str(w))
                        Case 6
                            My.Forms.ExerciseForm4.MovementLabel5.Text = "(" & Trim(Str(CInt(y * 1.1502))) & ")"
                            My.Forms.ExerciseForm4.LatText5.Text = Trim(Str(z))
                            My.Forms.ExerciseForm4.LonText5.Text = Trim(Str(w))
                        Case 7
                            My.Forms.ExerciseForm4.MovementLabel6.Text = "(" & Trim(Str(CInt(y * 1.1502))) & ")"
                            My.Forms.ExerciseForm4.LatText6.Text = Trim(Str(z))
                            My.Forms.ExerciseForm4.LonText6.Text = Trim(Str(w))
                    End Select
                Next j
                ' Clearing the type means each request moves the track once. Another click without
                ' a new choice leaves the points alone.
                ExerFcstAdjustType = 0
            Case 4 ' adding intermediate points
                ' Starting at 10000 lets the first advisory win whenever there is one. Because the
                ' test is strict, a tie keeps the earlier advisory.
                ClosestDistance = 10000
                For x = 1 To (ExerciseNumRegAdvys)
                    lat1 = ExerWizard3Lats(x)
                    lon1 = ExerWizard3Lons(x)
                    lat2 = ClickLat ' LatClk
                    lon2 = ClickLon ' LonClk

                    ' The nearness measure is the sum of the latitude and longitude differences in
                    ' degrees, not a great-circle distance. A click 1.0 north and 0.5 east scores
                    ' 1.5. The click longitude must use the same sign convention as
                    ' ExerWizard3Lons.
                    PointDistance = Math.Abs(lat2 - lat1) + Math.Abs(lon2 - lon1)

                    If PointDistance < ClosestDistance Then
                        ClosestDistance = PointDistance
                        Holder = x
                    End If
                Next x

                ' Flips the nearest advisory's flag, so clicking the same point twice turns it on
                ' and then off again. With no regular advisories, Holder keeps its initial 0.
                If ExerciseIntermediateWanted(Holder) = False Then
                    ExerciseIntermediateWanted(Holder) = True
                Else
                    ExerciseIntermediateWanted(Holder) = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Returns the bounding box of ShapeArray(0) through ShapeArray(PointsInArray), so
    ''' PointsInArray is the last index used, not a count. Left receives the largest longitude and
    ''' Right the smallest. WriteGISToFile negates longitudes when writing, so Left becomes the
    ''' western edge there; longitudes 80 and 90 give Left 90 and Right 80, written as -90 and -80.
    ''' An empty array fails on element 0.
    ''' </summary>
    Public Function GetExtent(ByVal ShapeArray() As LatLon, ByVal PointsInArray As Integer) As Extent
        Dim LatTop, LatBottom, gLonLeft, gLonRight As Double
        Dim thisLon, thisLat As Double
        Dim i As Short

        ' Starting from the first point means the box needs no sentinel values and is right even
        ' when every point is the same.
        gLonLeft = ShapeArray(0).Lon
        gLonRight = ShapeArray(0).Lon
        LatTop = ShapeArray(0).Lat
        LatBottom = ShapeArray(0).Lat

        For i = 0 To PointsInArray
            thisLon = ShapeArray(i).Lon
            If thisLon < gLonLeft Then gLonLeft = thisLon
            If thisLon > gLonRight Then gLonRight = thisLon

            thisLat = ShapeArray(i).Lat
            If thisLat > LatTop Then LatTop = thisLat
            If thisLat < LatBottom Then LatBottom = thisLat
        Next i
        GetExtent.Right = gLonLeft
        GetExtent.Left = gLonRight
        GetExtent.Top = LatTop
        GetExtent.Bottom = LatBottom
    End Function

    ''' <summary>
    ''' Picks a basin from a latitude and longitude. The first If chain is a staircase, where lower
    ''' latitudes need smaller longitudes to give basin 2. For example, La = 12 and Lo = 88 fails
    ''' the first three tests and matches La &lt; 13 And Lo &gt; 87. Later tests override earlier
    ''' ones, ending with any negative latitude giving 5. Basn is ByRef and is not cleared first, so
    ''' a caller that passes 2 to 5 keeps that value when no test matches.
    ''' </summary>
    Sub GetFileBasin(ByVal La As Single, ByVal Lo As Single, ByRef Basin As String, ByRef BasinPath As String, ByRef Basn As Integer)

        '--this is to find the basin for a given storm
        '--Jan 3 2006 changes introduced to make this have the NHC split up the Atl/Gulf
        '-- this is actually just a report-type breakout of the basins

        If La < 8 And Lo > 77 Then
            Basn = 2 'NO Indian Ocean
        ElseIf La < 10 And Lo > 84 Then
            Basn = 2 'NO Indian
        ElseIf La < 12 And Lo > 86 Then
            Basn = 2 'NO Indian
        ElseIf La < 13 And Lo > 87 Then
            Basn = 2 'NO Indian
        ElseIf La < 15 And Lo > 90 Then
            Basn = 2 'NO Indian
        ElseIf La < 16 And Lo > 92 Then
            Basn = 2 'NO Bay Of Bengal
        ElseIf La < 17 And Lo > 97 Then
            Basn = 2 'NO Bay of Bengal
        ElseIf La < 18 And Lo > 102 Then
            Basn = 2 'NO SW Pacific
        ElseIf La < 20 And Lo > 104 Then
            Basn = 2 'NO SW Pacific
        ElseIf La < 23 And Lo > 105 Then
            Basn = 2 'NO SW Pacific
        ElseIf La < 25 And Lo > 107 Then
            Basn = 2 'NO SW Pacific
        ElseIf Lo > 108 Then
            Basn = 2 'NO SW Pacific
        End If

        ' Longitudes above 140 up to 180 give 3, replacing any 2 set by the staircase.
        If Lo > 140 And Lo <= 180 Then
            Basn = 3 'No Central Pacific
        End If

        ' Longitudes past 180 give 4.
        If Lo > 180 Then
            Basn = 4
        End If

        ' A negative latitude gives 5 whatever the longitude, because this test comes last.
        If La < 0 Then
            Basn = 5
        End If

        ' Every remaining value, including the caller's own starting value when it is not 2 to 5,
        ' becomes basin 1. Basn therefore always ends in 1 to 5, and the Select below always sets
        ' both outputs.
        If Basn <> 2 And Basn <> 3 And Basn <> 4 And Basn <> 5 Then
            Basn = 1 'ATLANTIC
        End If

        '----read in data to determine basin to which storm pertains
        Select Case Basn
            Case 1
                BasinPath = Folders.ExerciseSTMFileDirectoryATL
                Basin = "ATLANTIC"
            Case 2
                BasinPath = Folders.ExerciseSTMFileDirectoryEPC
                Basin = "EASTERN PACIFIC"
            Case 3
                BasinPath = Folders.ExerciseSTMFileDirectoryCPC
                Basin = "CENTRAL PACIFIC"
            Case 4
                BasinPath = Folders.ExerciseSTMFileDirectoryWPC
                Basin = "WESTERN PACIFIC"
            Case 5
                BasinPath = Folders.ExerciseSTMFileDirectorySPC
                Basin = "SOUTH PACIFIC"
        End Select
    End Sub

    ''' <summary>
    ''' Reads a rainfall forecast file in three stages. A counting pass sizes the arrays, a second
    ''' pass copies the lines from the first " QP VT " marker on into trakpts, and a parse of those
    ''' lines fills the day titles, rainfall amounts, day numbers and one flat point list. The issue
    ''' time is then turned into four day-stamped local times, and every county's daily rainfall is
    ''' reset to zero. Polygon k's points follow the points of polygons 0 to k-1 in
    ''' QPFPolygonPoints, and QPFPolyNumItems holds how many each one has.
    ''' </summary>
    Public Sub GetQPFData(ByVal qpfFile As String)

        Dim ThisLocationString As String
        Dim Holder, i, j, ANumber As Short
        Dim LogHolder As Boolean
        Dim strHr As String = ""
        Dim strDate As String = ""
        Dim strHead As String
        Dim startHr As Short
        Dim thisDate As String
        Dim StartPos As Short
        Dim lat, lon As Single
        Dim ItemNum, RightLen, LineSub As Short
        Dim DaylightSavingInEffect As Boolean
        Dim adjoffset As Short
        Dim trakpts() As String
        Dim DayProcess As String
        Dim ThisDayPolygons As Short
        Dim dtgDate As Date
        Dim MaxPointIndex, MaxPolyIndex As Short
        Dim offset As TimeSpan
        Dim StdOffset As Short

        ' A missing file returns before any global is touched, so earlier QPF data stays in place.
        If Not IO.File.Exists(qpfFile) Then Exit Sub

        Try

            ' Only a path containing LATEST, in any letter case, counts as current data. Any other
            ' file marks the data as old.
            If InStr(UCase(qpfFile), "LATEST") <> 0 Then
                QPFOldDataUsed = False
            Else
                QPFOldDataUsed = True
            End If

            QPFPolygons = 0
            '----read in the QPF Data, first just the # of forecast days---------------------
            FileSystem.FileOpen(1, qpfFile, OpenMode.Input)
            LogHolder = False
            ' Counting pass. From the marker line onward, every line adds to ANumber, blank lines
            ' included, and every line containing a period adds to the polygon count.
            Do While Not FileSystem.EOF(1)
                ThisLocationString = FileSystem.LineInput(1)
                ' LogHolder is never cleared, so all lines after the first marker are counted,
                ' later markers included.
                If InStr(ThisLocationString, " QP VT ") <> 0 Then
                    LogHolder = True
                End If
                If LogHolder Then
                    ANumber = ANumber + 1
                End If
                If InStr(ThisLocationString, ".") <> 0 Then
                    If LogHolder Then
                        Holder = Holder + 1 '---find out how many polygons have been defined
                    End If
                End If
            Loop
            ' FileClose with no arguments closes every file opened with FileOpen, which frees file
            ' number 1 for the second pass.
            FileSystem.FileClose()
            ' The total number of points in the file must fit in ANumber * 10 + 1 slots; 30 lines
            ' give QPFPolygonPoints(300). The per-polygon arrays get one slot per polygon. With no
            ' polygons MaxPolyIndex is -1, and those arrays are empty.
            MaxPointIndex = ANumber * 10
            MaxPolyIndex = Holder - 1
            ' trakpts has ANumber + 1 slots (0 to ANumber), matching the guard in the second pass.
            ReDim trakpts(ANumber)
            ReDim QPFPolygonPoints(MaxPointIndex)
            ReDim QPFPolyRainAmount(MaxPolyIndex)
            ReDim QPFPolyNumItems(MaxPolyIndex)
            ReDim QPFDayNumber(MaxPolyIndex)


            '---now read in the rest of the forecast info
            Holder = -1
            ' The same marker flag is reused so that the second pass starts storing at the same
            ' line the counting pass started counting.
            LogHolder = False '---flag for knowing when TPC QPF forecasts start

            ' Cleared first, so a file with no DTG line leaves the issue stamp empty.
            QPFIssuedDTG = ""

            FileSystem.FileOpen(1, qpfFile, OpenMode.Input)

            Do While Not FileSystem.EOF(1)
                ThisLocationString = FileSystem.LineInput(1) '---note the file Input is different than code in other places
                ' On a DTG line, the 10 characters after the first space are the date and the 2
                ' characters starting 12 after that space are the hour. For "DTG" followed by a
                ' 10-character date, a separator and "18", strHr becomes "18".
                If InStr(ThisLocationString, "DTG") <> 0 Then
                    thisDate = Trim(ThisLocationString)
                    StartPos = InStr(thisDate, " ")
                    QPFIssuedDTG = Mid(thisDate, StartPos + 1, 10)
                    strDate = Mid(thisDate, StartPos + 1, 10)
                    strHr = Mid(thisDate, StartPos + 12, 2)
                End If

                If InStr(ThisLocationString, " QP VT ") <> 0 Then
                    LogHolder = True
                End If

                If LogHolder Then
                    ' Holder starts at -1, so the marker line is stored at index 0 and later lines
                    ' at 1, 2 and so on.
                    Holder = Holder + 1 '---this centers all of the information on line 1 (not 0)
                    ' The second pass cannot store more lines than the counting pass saw.
                    If Holder > ANumber Then Exit Do '---prevents the file from being read past the last record (just an overall safety net)
                    trakpts(Holder) = ThisLocationString
                End If

            Loop
            FileSystem.FileClose()

            ' Days are numbered from 1, so QPFVT and QPFTitle are filled from index 1.
            NumQPFDays = 0
            ' If no marker was found, Holder is still -1 and nothing is parsed.
            For i = 0 To Holder
                '---find out the day to which the QPF data pertains
                DayProcess = Trim(trakpts(i))
                ' A marker line starts a new forecast day. Polygons that follow are tagged with
                ' that day's number.
                ItemNum = InStr(DayProcess, " QP VT ")
                If ItemNum > 0 Then
                    ' ItemNum is the 1-based start of the 7-character marker, and RightLen - 6 is
                    ' the length of the text after it. For a 20-character line with the marker at
                    ' 5, RightLen is 15 and the last 9 characters (positions 12 to 20) become the
                    ' valid time.
                    RightLen = Len(DayProcess) - ItemNum
                    NumQPFDays = CShort(NumQPFDays + 1)
                    QPFVT(NumQPFDays) = Right(DayProcess, RightLen - 6)
                    ' The title begins with the line's first four characters. Str puts a space
                    ' before the day number, as in "Day 2".
                    QPFTitle(NumQPFDays) = Microsoft.VisualBasic.Left(DayProcess, 4) & " DALMELIA H.P.C. Rainfall Forecast Day" & Str(NumQPFDays) & " ending "

                ElseIf DayProcess <> "" Then
                    ' A line with a period starts a new polygon. Before that, the previous
                    ' polygon's point count is stored under its own index.
                    If InStr(DayProcess, ".") <> 0 Then
                        If QPFPolygons > 0 Then
                            QPFPolyNumItems(QPFPolygons - 1) = ThisDayPolygons
                        End If
                        QPFPolygons = CShort(QPFPolygons + 1)
                        ItemNum = InStr(DayProcess, " ")
                        ' The amount is the text up to and including the first space, so "1.50
                        ' ..." stores "1.50 " with its trailing space.
                        QPFPolyRainAmount(QPFPolygons - 1) = Microsoft.VisualBasic.Left(DayProcess, ItemNum)   'rainfall amount
                        QPFDayNumber(QPFPolygons - 1) = NumQPFDays
                        ' The remainder keeps that space, so the scan below treats it as the start
                        ' of the polygon's first point.
                        DayProcess = Right(DayProcess, Len(DayProcess) - ItemNum + 1)
                        ThisDayPolygons = 0
                    Else
                        ' A line without a period continues the current polygon. The space added
                        ' in front makes the scan read its first point.
                        DayProcess = " " & DayProcess
                    End If

                    ' Each space starts one point made of the next six characters: three digits of
                    ' latitude and three of longitude, both in tenths. "285910" gives 28.5 and
                    ' 91.0, while "255052" gives a longitude of 5.2, which the code below treats
                    ' as 105.2.
                    For j = 1 To Len(DayProcess)
                        If Mid(DayProcess, j, 1) = " " Then
                            'new item is coming
                            ThisDayPolygons = ThisDayPolygons + 1
                            ' LineSub runs across all polygons and days and is never reset, so the
                            ' flat point list fills from index 0 upward in file order.
                            LineSub = LineSub + 1
                            strHead = Mid(DayProcess, j + 1, 6)
                            lat = CSng(Val(Microsoft.VisualBasic.Left(strHead, 3)) / 10)
                            lon = CSng(Val(Microsoft.VisualBasic.Right(strHead, 3)) / 10)
                            If lon < 40 Then lon = lon + 100
                            QPFPolygonPoints(LineSub - 1).Lon = lon
                            QPFPolygonPoints(LineSub - 1).Lat = lat
                        End If
                    Next j
                End If

            Next i

            ' The last polygon has no following period line to store its count, so it is stored
            ' here.
            If QPFPolygons > 0 Then
                QPFPolyNumItems(QPFPolygons - 1) = ThisDayPolygons
            End If

            ' Times are computed only when both a date and an hour were found. Otherwise QPFDTG
            ' keeps its earlier values.
            If strDate <> "" And strHr <> "" Then
                ' CDate reads the date text using the current culture's date format.
                dtgDate = CDate(strDate)
                startHr = CShort(Val(strHr))
                QPFDTG(0) = DateAdd("h", startHr, dtgDate)

                dtgDate = QPFDTG(0)
                ' The four stamps are 0, 24, 48 and 72 hours after the issue time. Each is then
                ' shifted by a whole number of hours.
                For i = 0 To 3
                    adjoffset = i * 24
                    QPFDTG(i) = DateAdd("h", adjoffset, dtgDate)
                    ' The offset is taken for each stamp's own date, so a daylight-saving change
                    ' inside the four days gives different shifts. TimeSpan.Hours drops any
                    ' minutes, so an offset of -3:30 shifts by -3.
                    offset = LocalTimeZone.GetUtcOffset(QPFDTG(i))
                    StdOffset = CShort(offset.Hours)
                    DaylightSavingInEffect = LocalTimeZone.IsDaylightSavingTime(QPFDTG(i))
                    ' When an optional time zone is configured, its standard or daylight offset
                    ' replaces the machine's. The daylight test still comes from the local zone.
                    If UseOptionalTimeZone Then
                        If DaylightSavingInEffect Then
                            StdOffset = OptionalTimeZoneDaylightOffset
                        Else
                            StdOffset = OptionalTimeZoneStandardOffset
                        End If
                    End If
                    ' With an issue hour of 12 and an offset of -5, stamp 0 reads 07 on the issue
                    ' date and stamp 1 reads 07 a day later.
                    QPFDTG(i) = DateAdd("h", StdOffset, QPFDTG(i))
                Next i
            End If

            '---finally, reset qpf amounts for this option
            For j = 0 To (NumCountiesWithWindsComputed) - 1
                For i = 0 To 3
                    EdgeCoordsArray(j).QPFAmountDay(i) = 0
                Next
            Next

        Catch ex As Exception
            ' Any failure is only reported. Globals already changed before the error, such as the
            ' resized arrays, stay as they are.
            TimedAlert("There was an error generated in GetQPFData routine: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the default LATEST.qpf, or lets the user pick a file when ChooseQPFFile is set. An
    ''' empty or missing path leaves the QPF data as they were, because the overload returns before
    ''' changing anything.
    ''' </summary>
    Public Sub GetQPFData()

        ' Without a user choice, the default folder's LATEST.qpf is read, which marks the data as
        ' current.
        Dim qpfFile As String = DefaultQPFDir & "\LATEST.qpf"

        '--here, we first check to see if the program is to ask which file to open or if the default QPF file can be used

        If ChooseQPFFile Then
            My.Forms.Ellaza.OpenFileDialog1.InitialDirectory = DefaultQPFDir
            My.Forms.Ellaza.OpenFileDialog1.Title = "Open Quantitative Precip Forecast (QPF) file"
            My.Forms.Ellaza.OpenFileDialog1.Filter = "Hurrevac QPF files(*.qpf)|*.qpf|All Files(*.*)|*.*"

            ' The dialog's result is not checked. Whatever FileName holds afterwards goes to the
            ' reader, which ignores a path that does not exist.
            My.Forms.Ellaza.OpenFileDialog1.ShowDialog()
            qpfFile = My.Forms.Ellaza.OpenFileDialog1.FileName
        End If

        Call GetQPFData(qpfFile)

    End Sub

    ''' <summary>
    ''' Carries out the risk-profile resource chosen at Indx. Its type selects the action: a web
    ''' address opened in a browser, one of the application's own windows, or a file opened by its
    ''' associated program. When no branch exits early, the menu and tree state is re-synced at the
    ''' end.
    ''' </summary>
    Sub GetRPResourcesAction(ByVal Indx As Short)

        Dim ActionType, ActionString As String
        Dim CenterLon, LonSum, CenterLat, LatSum As Single
        Dim Cnty, Pt As Short
        ActionType = ""
        ActionString = ""

        ' The type is trimmed and lowercased before matching. The action text is kept as written,
        ' and only the internal-window branch trims and lowercases it.
        ActionType = LCase(Trim(RiskProfileStateReferences(Indx).TypeOfReference))
        ActionString = RiskProfileStateReferences(Indx).ActionString

        Select Case ActionType
            Case "http" 'this will open a web site in the selected internet browser

                Dim myProcess As ProcessStartInfo
                Dim myExpression As String

                myExpression = ActionString
                Try
                    ' Starts the browser executable named here with the address as its only
                    ' argument. A failure to start produces an alert instead of an exception.
                    myProcess = New ProcessStartInfo("IExplore.exe")
                    myProcess.Arguments = myExpression
                    System.Diagnostics.Process.Start(myProcess)
                Catch exp As Exception
                    TimedAlert("The web resource could not be opened: " & exp.Message)
                End Try

            Case "hurrevac" 'can be an internal call to certain Hurrevac windows (decision arcs...

                ' Internal window commands are matched after trimming and lowercasing. An unknown
                ' command does nothing except the final menu sync.
                Select Case LCase(Trim(ActionString))
                    Case "meow"
                        Dim DialogRes As DialogResult
                        DialogRes = DialogResult.Cancel
                        DialogRes = My.Forms.MEOWChooseForm.ShowDialog()
                        ' A cancelled choice leaves the sub here, so the display flags and
                        ' SetMenuValues at the end are skipped.
                        If DialogRes = DialogResult.Cancel Then Exit Sub
                        OtherWantedItems.MEOWs = True
                        ' The graphic and legend are drawn before the map is finalized. The
                        ' text-and-map tab then switches to index 0, the map page.
                        DoWindDecayGraphic()
                        LabelsWanted.MEOWLegend = True
                        DoMEOWLegend()
                        My.Forms.Ellaza.FinalizeMap(False)
                        My.Forms.Ellaza.TextAndMapTab.SelectedIndex = 0
                    Case "decisionarc"
                        Dim ErrString As String
                        ' The toggle flag ends up False whatever its value was.
                        If SentFromDecArcToggle Then SentFromDecArcToggle = False
                        My.Forms.Ellaza.AnimateTimer.Enabled = False
                        ' With no evacuation scenarios loaded there is nothing to pick, so a
                        ' message is shown and the window is not opened.
                        If (TotalEvacScenarios = 0) Then
                            ErrString = "There were no evacuation data files found..check Setup | Plugins"
                            MsgBox(ErrString)
                            Exit Sub
                        End If
                        My.Forms.EvacScenarioSelectForm.ShowDialog()
                        If (My.Forms.EvacScenarioSelectForm.DialogResult = DialogResult.Cancel) Then Exit Sub
                        ' Switching arcs on while marking them not computed and not locked makes
                        ' the next map refresh build them from the scenario just chosen.
                        DecisionArcsOn = True
                        DecArcComputed = False
                        DecArcLocked = False
                        My.Forms.Ellaza.StormMap.Refresh()
                        My.Forms.Ellaza.TextAndMapTab.SelectedIndex = 0
                    Case "clrtimebrowser" '--(child form)
                        My.Forms.ClearanceTimeBrowserForm.Show()
                        My.Forms.ClearanceTimeBrowserForm.TopMost = True
                        ' Only the Local mode centers the browser on a county. In other modes the
                        ' form opens without loading a list here.
                        If RPLocalOrState = "Local" Then
                            For Cnty = 0 To (NumCountiesWithWindsComputed - 1)
                                If Trim(UCase(EdgeCoordsArray(Cnty).CountyName)) = Trim(UCase(RPCounty)) Then
                                    ' A county matches when its name matches RPCounty and the
                                    ' first two characters of its FIPS code equal
                                    ' RPCountyStateAbbrev, both compared trimmed and uppercased.
                                    If Trim(UCase(RPCountyStateAbbrev)) = UCase(Left(EdgeCoordsArray(Cnty).CountyFIPS, 2)) Then
                                        ' The center is the plain average of the first five edge
                                        ' coordinates. Longitudes of 80, 81, 82, 81 and 80 give
                                        ' 80.8.
                                        For Pt = 1 To 5
                                            LonSum = LonSum + EdgeCoordsArray(Cnty).Lon(Pt - 1)
                                            LatSum = LatSum + EdgeCoordsArray(Cnty).Lat(Pt - 1)
                                        Next Pt
                                        CenterLon = LonSum / 5
                                        CenterLat = LatSum / 5
                                    End If
                                End If
                            Next Cnty
                            ' The longitude is negated because the browser list negates each
                            ' county's shape longitudes before testing the point. With no matching
                            ' county, both sums are zero and the point is 0, 0.
                            LoadClearanceTimeBrowserList(CenterLat, -CenterLon)
                        End If

                End Select

            Case "file" 'this will open a file (pdf, mp4) in the appropriate default application (acrobat reader, whatever)
                Dim myExpression As String
                myExpression = ActionString
                Try
                    ' Process.Start with a bare path opens it in the program associated with its
                    ' type. Failures are ignored without any message.
                    System.Diagnostics.Process.Start(myExpression)
                Catch ex As Exception

                End Try

        End Select

        ' Reached only by branches that did not exit early, so the tree items and toolbar follow
        ' any display flags changed above.
        Call SetMenuValues()

    End Sub

    ''' <summary>
    ''' Matches the abbreviation after trimming and lowercasing, so " FL" and "fl" both give
    ''' Florida. Unlisted codes give an empty string, and a Nothing argument throws
    ''' NullReferenceException.
    ''' </summary>
    Public Function GetStateName(ByVal abbrev As String) As String

        Select Case abbrev.ToLower.Trim
            Case "al"
                Return "Alabama"
            Case "ct"
                Return "Connecticut"
            Case "de"
                Return "Delaware"
            Case "fl"
                Return "Florida"
            Case "ga"
                Return "Georgia"
            Case "hi"
                Return "Hawaii"
            Case "ja"
                Return "Jamaica"
            Case "la"
                Return "Louisiana"
            Case "ma"
                Return "Massachusetts"
            Case "md"
                Return "Maryland"
            Case "me"
                Return "Maine"
            Case "ms"
                Return "Mississippi"
            Case "nc"
                Return "North Carolina"
            Case "nh"
                Return "New Hampshire"
            Case "nj"
                Return "New Jersey"
            Case "ny"
                Return "New York"
            Case "pr"
                Return "Puerto Rico"
            Case "ri"
                Return "Rhode Island"
            Case "sc"
                Return "South Carolina"
            Case "tx"
                Return "Texas"
            Case "va"
                Return "Virginia"
            Case "vi"
                Return "Virgin Islands"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Rounds to a multiple of 5: a remainder of 3 or 4 rounds up, and 0 to 2 rounds down. For
    ''' example, 13 gives 15 and 12 gives 10. CInt first rounds half to even, so 12.5 becomes 12 and
    ''' then 10. For negatives, Mod keeps the sign, so -8 has a remainder of -3 and gives -5.
    ''' </summary>
    Sub GetToNearest5(ByVal InitNum As Single, ByRef ResultNum As Integer)

        '--this rounds a number UP or DOWn to the nearest 5

        Dim remind As Integer
        Dim tempnum As Integer

        remind = CInt(InitNum) Mod 5
        tempnum = CInt(InitNum) - remind

        If remind > 2 Then
            ResultNum = tempnum + 5
        Else
            ResultNum = tempnum
        End If

    End Sub

    ''' <summary>
    ''' Reads Probloc2.cfg, which holds a total count and then four groups: Atlantic, eastern
    ''' Pacific, central Pacific and forecast points. Each group is an identifier, a count and
    ''' name/latitude/longitude triples. Names are stored from WindProb(1) on, group after group,
    ''' with Basin set to 1, 2, 3 and 9. The four group counts together must not exceed the total
    ''' read first, because WindProb is sized by it. A read error ends loading with an alert,
    ''' closes the file and leaves whatever was read.
    ''' </summary>
    Sub GetWindProbLocations()
        '--this is to read in the list of locations which can be gotten probabilities
        'THIS IS the replacement for 'readprob'
        '--the lat lons are always vs and always need to be enforced according to that

        Dim HoldingString, ProbLocationsFile As String
        Dim ThisLat, ThisLon As Single
        Dim Icount, k As Short

        ProbLocationsFile = Folders.HurrevacAppDataDirectory & "\Probloc2.cfg"
        HoldingString = ""

        '----read in the list for Atlantic basin
        Try
            ' Closes anything left open with FileOpen so file number 1 is free for the read below.
            FileSystem.FileClose()
            FileSystem.FileOpen(1, ProbLocationsFile, OpenMode.Input)

            ' The total comes first and sizes WindProb to 0 through the total. Index 0 is never
            ' filled, because names start at 1.
            FileSystem.Input(1, TotalWindProbLocs)
            ReDim WindProb(TotalWindProbLocs)

            '---first read in the atl basin
            FileSystem.Input(1, HoldingString) 'this is just a BASIN type identifier
            FileSystem.Input(1, NumWindProbsAtlanticBasin)
            For Icount = 1 To (NumWindProbsAtlanticBasin)
                FileSystem.Input(1, WindProb(Icount).Name)
                ' Latitude and longitude are read into locals that are then overwritten. They
                ' still have to be read so that the next Input call lands on the next name.
                FileSystem.Input(1, ThisLat)
                FileSystem.Input(1, ThisLon)
                WindProb(Icount).Basin = 1
            Next Icount

            '---now read in the eastern pacific basin
            FileSystem.Input(1, HoldingString) 'this is just a BASIN type identifier
            FileSystem.Input(1, NumWindProbsEastPacBasin)
            For Icount = 1 To (NumWindProbsEastPacBasin)
                ' Groups are stored back to back. With 10 Atlantic entries, the eastern Pacific
                ' group starts at index 11.
                k = NumWindProbsAtlanticBasin + Icount
                FileSystem.Input(1, WindProb(k).Name)
                FileSystem.Input(1, ThisLat)
                FileSystem.Input(1, ThisLon)
                WindProb(k).Basin = 2
            Next Icount

            '---now read in the central pac basin
            FileSystem.Input(1, HoldingString) 'this is just a BASIN type identifier
            FileSystem.Input(1, NumWindProbsCentPacBasin)
            For Icount = 1 To (NumWindProbsCentPacBasin)
                ' With 10 Atlantic and 5 eastern Pacific entries, the central Pacific group starts
                ' at index 16.
                k = NumWindProbsAtlanticBasin + NumWindProbsEastPacBasin + Icount
                FileSystem.Input(1, WindProb(k).Name)
                FileSystem.Input(1, ThisLat)
                FileSystem.Input(1, ThisLon)
                WindProb(k).Basin = 3
            Next Icount


            '---forecast points
            FileSystem.Input(1, HoldingString) 'this is just a BASIN type identifier
            FileSystem.Input(1, NumWindProbsFcstLocations)
            For Icount = 1 To (NumWindProbsFcstLocations)
                ' Forecast points follow all three basin groups and take basin code 9, not 4.
                k = NumWindProbsAtlanticBasin + NumWindProbsEastPacBasin + NumWindProbsCentPacBasin + Icount
                FileSystem.Input(1, WindProb(k).Name)
                FileSystem.Input(1, ThisLat)
                FileSystem.Input(1, ThisLon)
                WindProb(k).Basin = 9
            Next Icount
            FileSystem.FileClose()

        Catch ex As Exception
            ' The error path also closes the file, so a failed read does not leave file number 1
            ' open.
            FileSystem.FileClose()
            TimedAlert("There was an error generated in GetWindProbLocations routine: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reading a control's Handle makes Windows Forms create the window handle if it does not exist
    ''' yet. This routine walks a control tree to force that, handling children before their parent.
    ''' A Form passed in only has its own handle created; its children are not visited. An argument
    ''' that is neither a Form nor a Control throws InvalidCastException.
    ''' </summary>
    Public Sub HandleInitializer(ByVal aControl As Object)
        Dim LocalhWnd As IntPtr
        If TypeOf aControl Is Form Then
            LocalhWnd = CType(aControl, Form).Handle
            ' Returning here skips the recursion, so a form's child controls keep whatever handle
            ' state they had.
            Exit Sub
        End If

        Dim LocalControl As Control
        Dim LocalChild As Control
        LocalControl = CType(aControl, Control)
        If LocalControl.HasChildren Then
            For Each LocalChild In LocalControl.Controls
                ' Recursion goes one level per call, and nested containers are handled by their
                ' own HasChildren test.
                Call HandleInitializer(LocalChild)
            Next
        End If
        LocalhWnd = LocalControl.Handle
    End Sub

    ''' <summary>
    ''' Sets IsSelected to True when the row index appears among the grid's selected rows. The count
    ''' comes from GetRowCount with the Selected state, and the loop checks SelectedRows up to that
    ''' count. With nothing selected, the result stays False.
    ''' </summary>
    Sub IsDataGridViewSelectedRow(ByVal Row As Integer, ByVal Grid As DataGridView, ByRef IsSelected As Boolean)
        'this to see if a DataGridView row is highlighed.. It is tough to do....

        Dim SelectedCount As Integer
        Dim i As Integer
        'now get the count of selected rows
        SelectedCount = Grid.Rows.GetRowCount(DataGridViewElementStates.Selected)
        IsSelected = False
        If SelectedCount = 0 Then Exit Sub
        '-- Nope, it isnt selected now
        For i = 0 To ((SelectedCount) - 1)
            If Row = Grid.SelectedRows.Item(i).Index Then 'This is row selected.
                IsSelected = True
                Exit Sub
            End If
        Next i
        '-- well if we got here, then it wasnt selected.
    End Sub

    ''' <summary>
    ''' Builds the controls for CurrentReportName: headline, report name, hidden explanation and
    ''' caution texts, the list grid and the bottom buttons. With CurrentReportLocation = ExistingTab and a
    ''' "Report" tab selected, that tab is cleared and reused. Otherwise a new tab is inserted
    ''' before the last tab. Returns False after a message when the report needs a storm and none is
    ''' selected.
    ''' </summary>
    Public Function LoadAnalysisTab() As Boolean
        ' The three wind-probability reports and the local-areas report need no storm, so their
        ' branches are empty and they fall through to building the tab. These names are compared
        ' after trimming and lowercasing.
        If CurrentReportName.Trim.ToLower = "Wind Probabilities All Affected Areas".ToLower OrElse _
            CurrentReportName.Trim.ToLower = "Wind Probabilities Single Location".ToLower OrElse _
            CurrentReportName.Trim.ToLower = "Wind Probabilities Single Location Graph".ToLower Then
        ElseIf CurrentReportName.Trim.ToLower = "Wind Probabilities Local Areas".ToLower Then
        Else
            ' Every other report needs a storm name in Advisory1(1). Only the two rainfall and
            ' flood-outlook names are exempt, and they are compared exactly as written.
            If Trim(Advisory1(1).StormName) = "" And CurrentReportName <> "Rainfall For All Affected Areas" And CurrentReportName <> "Flood Outlook For All Affected Areas" Then
                Dim ErrString As String
                ErrString = "Please select a storm from Active or Archived storm"
                MsgBox(ErrString)
                ' MsgBoxResponse is set to Cancel so a caller that checks it knows the report was
                ' not built. No tab or control has been created yet.
                MsgBoxResponse = DialogResult.Cancel
                Return False
            End If

        End If

        Dim NewTabName As String
        Dim NewTabText As String
        Dim NewTabDeleted As Boolean
        NewTabDeleted = False
        ' Tabs are numbered from AnalysisTabCount, which goes up only when a new tab is added at
        ' the end of this function.
        NewTabName = "Report (" & AnalysisTabCount & ")"
        NewTabText = NewTabName
        If CurrentReportLocation = ReportLocation.ExistingTab Then
            ' Reuse needs the selected tab's Name to contain "Report". Otherwise a new tab is
            ' created even in ExistingTab mode.
            If InStr(My.Forms.Ellaza.TextAndMapTab.SelectedTab.Name, "Report") > 0 Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Clear()
                NewTabDeleted = True
            End If
        End If
        Dim ReportTab As New Syncfusion.Windows.Forms.Tools.TabPageAdv
        If Not NewTabDeleted Then
            ReportTab.Name = NewTabName
            ReportTab.Text = NewTabText
            ' LoadingRemovingNewTabs is set to True before the tab is added and is not cleared in
            ' this function.
            LoadingRemovingNewTabs = True
            My.Forms.Ellaza.TextAndMapTab.Controls.Add(ReportTab)
            Dim TabCount As Integer = My.Forms.Ellaza.TextAndMapTab.TabPages.Count
            ' Moves the new last tab one place to the left. With tabs [A, B, Last], adding gives
            ' [A, B, Last, New] and the move gives [A, B, New, Last].
            My.Forms.Ellaza.TextAndMapTab.TabPages.MoveTabPage(TabCount - 1, TabCount - 2)
        End If

        If NewTabDeleted Then
            ' The "report" tag marks the tab page as a report, whether it was reused or newly
            ' made.
            My.Forms.Ellaza.TextAndMapTab.SelectedTab.Tag = "report"
        Else
            ReportTab.Tag = "report"
        End If

        Dim reportHeadlineLabel As New Windows.Forms.Label
        Dim reportHeadline, typeReportLabel, colHeadingsLabel, explanationOfReportLabel, explanationLabel As String
        colHeadingsLabel = ""
        typeReportLabel = "" : reportHeadline = ""

        '--settings for the reportHeadline
        Dim FontSetting As New Font(My.Forms.Ellaza.TextAndMapTab.Font, FontStyle.Bold)
        ' Each control below goes either into the reused selected tab or into the new ReportTab.
        ' Only the NewTabDeleted flag decides which.
        reportHeadlineLabel.Name = "headlinelabel"
        If NewTabDeleted Then
            My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(reportHeadlineLabel)
        Else
            ReportTab.Controls.Add(reportHeadlineLabel)
        End If
        ' Fixed layout: the headline at 10 and the report name at 61. The explanation and caution
        ' blocks sit at 85 and 97, on top of the grid that also starts at 85.
        reportHeadlineLabel.Top = 10
        reportHeadlineLabel.Left = 20
        reportHeadlineLabel.AutoSize = True
        reportHeadlineLabel.Text = GetReportHeadlineLabel()
        ' A new Font built from the tab font's name replaces the bold copy made above, so only the
        ' name is inherited.
        FontSetting = New Font(My.Forms.Ellaza.TextAndMapTab.Font.Name, 12, FontStyle.Bold)
        reportHeadlineLabel.Font = FontSetting

        Dim reportLabel As New Windows.Forms.Label
        reportLabel.Name = "typeofreportlabel"
        reportLabel.Text = CurrentReportName
        If NewTabDeleted Then
            ' The tab's tooltip shows the full report name, since the tab text is only "Report
            ' (n)".
            My.Forms.Ellaza.TextAndMapTab.SelectedTab.ToolTipText = CurrentReportName
            My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(reportLabel)
        Else
            ReportTab.ToolTipText = CurrentReportName
            ReportTab.Controls.Add(reportLabel)
        End If
        reportLabel.Top = 61
        reportLabel.Left = 20
        reportLabel.AutoSize = True
        FontSetting = New Font(My.Forms.Ellaza.TextAndMapTab.Font.Name, 12, FontStyle.Bold)
        reportLabel.Font = FontSetting
        reportLabel.ForeColor = Color.Blue


        Dim explanationHeadlineLabel As New Windows.Forms.Label
        Dim explanationLabel_ As New Windows.Forms.Label
        explanationHeadlineLabel.Name = "explanationheadlinelabel"
        explanationHeadlineLabel.Text = "Meaning Of Report"
        If NewTabDeleted Then
            My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(explanationHeadlineLabel)
        Else
            ReportTab.Controls.Add(explanationHeadlineLabel)
        End If
        explanationHeadlineLabel.Top = 85
        explanationHeadlineLabel.Left = 20
        explanationHeadlineLabel.AutoSize = True
        FontSetting = New Font(My.Forms.Ellaza.TextAndMapTab.Font.Name, 8, FontStyle.Bold)
        explanationHeadlineLabel.Font = FontSetting
        explanationHeadlineLabel.ForeColor = Color.Black


        explanationLabel_.Name = "explanationlabel"
        If NewTabDeleted Then
            My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(explanationLabel_)
        Else
            ReportTab.Controls.Add(explanationLabel_)
        End If

        explanationLabel_.Top = 97
        explanationLabel_.Left = 20
        explanationLabel_.AutoSize = True
        FontSetting = New Font(My.Forms.Ellaza.TextAndMapTab.Font.Name, 8, FontStyle.Regular)
        explanationLabel_.Font = FontSetting
        explanationLabel_.ForeColor = Color.Black

        Dim cautionaryHeadline, cautionary As Windows.Forms.Label
        cautionaryHeadline = New Windows.Forms.Label
        cautionary = New Windows.Forms.Label
        cautionaryHeadline.Name = "cautionaryheadlinelabel"
        cautionaryHeadline.Text = "Cautionary Note:"
        If NewTabDeleted Then
            My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(cautionaryHeadline)
        Else
            ReportTab.Controls.Add(cautionaryHeadline)
        End If
        cautionaryHeadline.Top = 85
        ' The caution block is placed at x 320, beside the explanation at x 20.
        cautionaryHeadline.Left = 320
        cautionaryHeadline.AutoSize = True
        FontSetting = New Font(My.Forms.Ellaza.TextAndMapTab.Font.Name, 8, FontStyle.Bold)
        cautionaryHeadline.Font = FontSetting
        cautionaryHeadline.ForeColor = Color.Black

        cautionary.Name = "cautionarylabel"
        If NewTabDeleted Then
            My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(cautionary)
        Else
            ReportTab.Controls.Add(cautionary)
        End If
        cautionary.Top = 97
        cautionary.Left = 320
        cautionary.AutoSize = True
        FontSetting = New Font(My.Forms.Ellaza.TextAndMapTab.Font.Name, 8, FontStyle.Regular)
        cautionary.Font = FontSetting
        cautionary.ForeColor = Color.Black


        Dim j As Short
        ' Scanning starts at 1. The first entry that matches the report name exactly wins. For a
        ' risk profile report, an entry containing "risk profile" also matches.
        For j = 1 To UBound(ReportExplanation)
            If ReportExplanation(j).ReportName = CurrentReportName Then
                explanationLabel_.Text = ReportExplanation(j).ReportExplain
                cautionary.Text = ReportExplanation(j).ReportCautions
                Exit For
            ElseIf InStr(LCase(CurrentReportName), "risk profile") > 0 AndAlso InStr(LCase(ReportExplanation(j).ReportName), "risk profile") > 0 Then
                explanationLabel_.Text = ReportExplanation(j).ReportExplain
                cautionary.Text = ReportExplanation(j).ReportCautions
                Exit For
            End If
        Next

        ' All four explanation and caution controls start hidden and are only shown by the toggle
        ' button's handler.
        explanationHeadlineLabel.Visible = False
        explanationLabel_.Visible = False
        cautionaryHeadline.Visible = False
        cautionary.Visible = False

        Dim explanationToggleButton As New Windows.Forms.Button
        explanationToggleButton.Name = "explanationtoggle"
        If NewTabDeleted Then
            My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(explanationToggleButton)
        Else
            ReportTab.Controls.Add(explanationToggleButton)
        End If
        ' The toggle sits at x 635, inside the grid's minimum width of 652.
        explanationToggleButton.Top = 5
        explanationToggleButton.Left = 635
        explanationToggleButton.Width = 28
        explanationToggleButton.Height = 25
        explanationToggleButton.TextImageRelation = TextImageRelation.Overlay
        ' The toggle uses the same image as the main form's LabelsButton.
        explanationToggleButton.Image = My.Forms.Ellaza.LabelsButton.Image
        AddHandler explanationToggleButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

        'Add Report List
        Dim reportListDataGridView_ As New DataGridView
        reportListDataGridView_.Name = "reportlist"
        ' CurrentDataGridView keeps a reference to this grid for code elsewhere that fills or
        ' sorts the current report.
        CurrentDataGridView = reportListDataGridView_
        If NewTabDeleted Then
            My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(reportListDataGridView_)
        Else
            ReportTab.Controls.Add(reportListDataGridView_)
        End If
        reportListDataGridView_.Tag = "grid"
        reportListDataGridView_.Top = 85
        reportListDataGridView_.Left = 10
        Dim TabWidth As Integer
        ' For a new tab, the previously selected tab is still selected here, so both branches
        ' measure that same tab.
        If NewTabDeleted Then
            TabWidth = My.Forms.Ellaza.TextAndMapTab.SelectedTab.Width - 10
        Else
            TabWidth = My.Forms.Ellaza.TextAndMapTab.SelectedTab.Width - 10
        End If
        ' The grid is never narrower than 652 pixels, even on a narrower tab.
        If TabWidth < 652 Then TabWidth = 652
        reportListDataGridView_.Width = TabWidth
        ' The height leaves room for the bottom button row. A 600-pixel tab with a 30-pixel button
        ' height gives 600 - 85 - 30 - 10 = 475.
        reportListDataGridView_.Height = My.Forms.Ellaza.TextAndMapTab.SelectedTab.Height - reportListDataGridView_.Top - ReportBottomButtonHeight - 10
        reportListDataGridView_.AllowUserToResizeRows = True
        reportListDataGridView_.AllowUserToAddRows = False
        reportListDataGridView_.ReadOnly = True
        reportListDataGridView_.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader
        AddHandler reportListDataGridView_.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
        ' The grid raises SortCompare for its own column sorts when it has no DataSource. This
        ' routes those sorts through the same numeric-first rule that GridSortComparer uses.
        AddHandler reportListDataGridView_.SortCompare, AddressOf DataGridView_SortCompare
        Dim refreshButton As Button
        ' Report names are matched exactly and with case. A name not listed gets no bottom buttons
        ' here; risk-profile reports get theirs after this Select.
        Select Case CurrentReportName
            Case "Wind Probabilities All Affected Areas"
                refreshButton = New Button
                ' Every bottom control goes to the same ReportButtons_Click handler, and its Name
                ' is what tells the controls apart. AccessibleName records which report the
                ' Refresh belongs to.
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                ' Refresh is right-aligned 16 pixels inside the grid's right edge and 5 pixels
                ' below its bottom.
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
            Case "Wind Probabilities Single Location Graph"
                refreshButton = New Button
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                ' The graph report removes the grid only after its Bottom and Right have placed
                ' the Refresh button. CurrentDataGridView still points to the removed grid.
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Remove(reportListDataGridView_)
                Else
                    ReportTab.Controls.Remove(reportListDataGridView_)
                End If
            Case "Wind Probabilities Single Location"
                refreshButton = New Button
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
            Case "Storm Statistics"
                refreshButton = New Button
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
            Case "Storm Statistics Graph"
                ' The grid is hidden rather than removed, so its position still anchors the chart
                ' and the Refresh button.
                reportListDataGridView_.Visible = False
                Dim chartBox As New Windows.Forms.PictureBox
                chartBox.Name = "reportgraph"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(chartBox)
                Else
                    ReportTab.Controls.Add(chartBox)
                End If
                chartBox.Top = 85
                chartBox.Left = 10
                chartBox.Width = 652
                chartBox.Height = My.Forms.Ellaza.TextAndMapTab.SelectedTab.Height - reportListDataGridView_.Top - ReportBottomButtonHeight - 10

                refreshButton = New Button
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            Case "Error Swath Affected Areas"
                'Refresh button
                refreshButton = New Button
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Sort Soonest First
                Dim sortSoonestFirst As New Button
                sortSoonestFirst.Name = "bottombuttonsortearliest"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortSoonestFirst)
                Else
                    ReportTab.Controls.Add(sortSoonestFirst)
                End If
                sortSoonestFirst.AutoSize = True
                sortSoonestFirst.Top = reportListDataGridView_.Bottom + 5
                sortSoonestFirst.Left = reportListDataGridView_.Left
                sortSoonestFirst.Text = "Earliest"
                AddHandler sortSoonestFirst.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Sort Alphabetical
                Dim sortAlpha As New Button
                sortAlpha.Name = "bottombuttonsortalphabetical"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortAlpha)
                Else
                    ReportTab.Controls.Add(sortAlpha)
                End If
                sortAlpha.AutoSize = True
                sortAlpha.Top = reportListDataGridView_.Bottom + 5
                sortAlpha.Left = sortSoonestFirst.Right + 6
                sortAlpha.Text = "Alphabetical"
                AddHandler sortAlpha.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Sort error plus winds
                Dim sortErrorWinds As New Button
                sortErrorWinds.Name = "bottombuttonerrorpluswinds"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortErrorWinds)
                Else
                    ReportTab.Controls.Add(sortErrorWinds)
                End If
                sortErrorWinds.AutoSize = True
                sortErrorWinds.Top = reportListDataGridView_.Bottom + 5
                sortErrorWinds.Left = sortAlpha.Right + 6
                sortErrorWinds.Text = "Plus >34kt Winds"
                AddHandler sortErrorWinds.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Sort all items
                Dim allerrorItems As New Button
                allerrorItems.Name = "bottombuttonallerroritems"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(allerrorItems)
                Else
                    ReportTab.Controls.Add(allerrorItems)
                End If
                allerrorItems.AutoSize = True
                allerrorItems.Top = reportListDataGridView_.Bottom + 5
                allerrorItems.Left = sortErrorWinds.Right + 6
                allerrorItems.Text = "All Items"
                AddHandler allerrorItems.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Sort just local errors
                Dim localserroronly As New Button
                localserroronly.Name = "bottombuttonlocalserroronly"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(localserroronly)
                Else
                    ReportTab.Controls.Add(localserroronly)
                End If
                localserroronly.AutoSize = True
                localserroronly.Top = reportListDataGridView_.Bottom + 5
                localserroronly.Left = allerrorItems.Right + 6
                localserroronly.Text = "Locals Only"
                AddHandler localserroronly.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            Case "Wind Decay Affected Areas"
                'Refresh button
                refreshButton = New Button
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Sort strongest soonest first
                Dim sortStrongestFirst As New Button
                sortStrongestFirst.Name = "bottombuttonsortstrongest"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortStrongestFirst)
                Else
                    ReportTab.Controls.Add(sortStrongestFirst)
                End If
                sortStrongestFirst.AutoSize = True
                sortStrongestFirst.Top = reportListDataGridView_.Bottom + 5
                sortStrongestFirst.Left = reportListDataGridView_.Left
                sortStrongestFirst.Text = "Strongest"
                AddHandler sortStrongestFirst.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                'Sort Alphabetical
                Dim sortAlpha As New Button
                sortAlpha.Name = "bottombuttonsortalphabetical"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortAlpha)
                Else
                    ReportTab.Controls.Add(sortAlpha)
                End If
                sortAlpha.AutoSize = True
                sortAlpha.Top = reportListDataGridView_.Bottom + 5
                sortAlpha.Left = sortStrongestFirst.Right + 6
                sortAlpha.Text = "Alphabetical"
                AddHandler sortAlpha.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Sort just those that area in the error cone
                Dim errorcone As New Button
                errorcone.Name = "bottombuttonerrorcone"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(errorcone)
                Else
                    ReportTab.Controls.Add(errorcone)
                End If
                errorcone.AutoSize = True
                errorcone.Top = reportListDataGridView_.Bottom + 5
                errorcone.Left = sortAlpha.Right + 6
                errorcone.Text = "In Error Cone"
                AddHandler errorcone.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Show all items


                Dim allitems As New Button
                allitems.Name = "bottombuttonallitems"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(allitems)
                Else
                    ReportTab.Controls.Add(allitems)
                End If
                allitems.AutoSize = True
                allitems.Top = reportListDataGridView_.Bottom + 5
                allitems.Left = errorcone.Right + 6
                allitems.Text = "All Items"
                AddHandler allitems.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                Dim localsonly As New Button
                localsonly.Name = "bottombuttonlocalsmeowonly"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(localsonly)
                Else
                    ReportTab.Controls.Add(localsonly)
                End If
                localsonly.AutoSize = True
                localsonly.Top = reportListDataGridView_.Bottom + 5
                localsonly.Left = allitems.Right + 6
                localsonly.Text = "Locals Only"
                AddHandler localsonly.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click


            Case "Rainfall For All Affected Areas"
                'Refresh button
                refreshButton = New Button
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                Dim sortByMostRain As New Button
                sortByMostRain.Name = "bottombuttonsortbyraintotal"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortByMostRain)
                Else
                    ReportTab.Controls.Add(sortByMostRain)
                End If
                sortByMostRain.AutoSize = True
                sortByMostRain.Top = reportListDataGridView_.Bottom + 5
                sortByMostRain.Left = reportListDataGridView_.Left
                sortByMostRain.Text = "Most Rain"
                AddHandler sortByMostRain.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                'Sort Alphabetical
                Dim sortAlphaRain As New Button
                sortAlphaRain.Name = "bottombuttonsortalphabeticalrain"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortAlphaRain)
                Else
                    ReportTab.Controls.Add(sortAlphaRain)
                End If
                sortAlphaRain.AutoSize = True
                sortAlphaRain.Top = reportListDataGridView_.Bottom + 5
                sortAlphaRain.Left = sortByMostRain.Right + 6
                sortAlphaRain.Text = "Alphabetical"
                AddHandler sortAlphaRain.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                Dim allrain As New Button
                allrain.Name = "bottombuttonallrainitems"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(allrain)
                Else
                    ReportTab.Controls.Add(allrain)
                End If
                allrain.AutoSize = True
                allrain.Top = reportListDataGridView_.Bottom + 5
                allrain.Left = sortAlphaRain.Right + 6
                allrain.Text = "All Items"
                AddHandler allrain.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                Dim rainonly As New Button
                rainonly.Name = "bottombuttonlocalsrainonly"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(rainonly)
                Else
                    ReportTab.Controls.Add(rainonly)
                End If
                rainonly.AutoSize = True
                rainonly.Top = reportListDataGridView_.Bottom + 5
                rainonly.Left = allrain.Right + 6
                rainonly.Text = "Locals Only"
                AddHandler rainonly.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            Case "Flood Outlook For All Affected Areas"
                'Refresh button
                refreshButton = New Button
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                Dim sortByFloodTotal As New Button
                sortByFloodTotal.Name = "bottombuttonsortbyfloodtotal"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortByFloodTotal)
                Else
                    ReportTab.Controls.Add(sortByFloodTotal)
                End If
                sortByFloodTotal.AutoSize = True
                sortByFloodTotal.Top = reportListDataGridView_.Bottom + 5
                sortByFloodTotal.Left = reportListDataGridView_.Left
                sortByFloodTotal.Text = "Greatest Risk"
                AddHandler sortByFloodTotal.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                'Sort Alphabetical
                Dim sortAlphaFlood As New Button
                sortAlphaFlood.Name = "bottombuttonsortalphabeticalflood"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortAlphaFlood)
                Else
                    ReportTab.Controls.Add(sortAlphaFlood)
                End If
                sortAlphaFlood.AutoSize = True
                sortAlphaFlood.Top = reportListDataGridView_.Bottom + 5
                sortAlphaFlood.Left = sortByFloodTotal.Right + 6
                sortAlphaFlood.Text = "Alphabetical"
                AddHandler sortAlphaFlood.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                Dim allflood As New Button
                allflood.Name = "bottombuttonallflooditems"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(allflood)
                Else
                    ReportTab.Controls.Add(allflood)
                End If
                allflood.AutoSize = True
                allflood.Top = reportListDataGridView_.Bottom + 5
                allflood.Left = sortAlphaFlood.Right + 6
                allflood.Text = "All Items"
                AddHandler allflood.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                Dim floodonly As New Button
                floodonly.Name = "bottombuttonlocalsfloodonly"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(floodonly)
                Else
                    ReportTab.Controls.Add(floodonly)
                End If
                floodonly.AutoSize = True
                floodonly.Top = reportListDataGridView_.Bottom + 5
                floodonly.Left = allflood.Right + 6
                floodonly.Text = "Locals Only"
                AddHandler floodonly.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            Case "Wind Timing for Single Location", "Wind Timing for Single Location LatLon"
                'Refresh button
                refreshButton = New Button
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                ' sets the latlon singlelocationtype variable correctly
                If CurrentReportName = "Wind Timing for Single Location LatLon" Then
                    SingleLocIsLatLon = True
                Else
                    SingleLocIsLatLon = False
                End If
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click


                'Timeline button
                Dim timelineButton As New Button
                timelineButton.Name = "bottombuttontimeline"
                timelineButton.AutoSize = True
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(timelineButton)
                Else
                    ReportTab.Controls.Add(timelineButton)
                End If
                If Not TimeLineOn Then
                    timelineButton.Text = "Timeline (OFF)"
                Else
                    timelineButton.Text = "Timeline (ON)"
                End If
                ' Timeline can only be used when at least one timeline is set up. Its text
                ' reflects whether timelines are currently on.
                timelineButton.Enabled = (CurrentSetupSettings.TimeLines.Length <> 0)
                timelineButton.Top = reportListDataGridView_.Bottom + 5
                timelineButton.Left = reportListDataGridView_.Left
                AddHandler timelineButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            Case "Wind Timing All Affected Areas", "Wind Timing for Local Areas Only"
                'Refresh button
                refreshButton = New Button
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Sort Earliest
                Dim sortSoonest As New Button
                sortSoonest.Name = "bottombuttonsortearliest"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortSoonest)
                Else
                    ReportTab.Controls.Add(sortSoonest)
                End If
                sortSoonest.AutoSize = True
                sortSoonest.Top = reportListDataGridView_.Bottom + 5
                sortSoonest.Left = reportListDataGridView_.Left
                sortSoonest.Text = "Earliest"
                AddHandler sortSoonest.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Sort Strongest
                Dim sortStrongest As New Button
                sortStrongest.Name = "bottombuttonsortstrongest"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortStrongest)
                Else
                    ReportTab.Controls.Add(sortStrongest)
                End If
                sortStrongest.AutoSize = True
                sortStrongest.Top = reportListDataGridView_.Bottom + 5
                sortStrongest.Left = sortSoonest.Right + 6
                sortStrongest.Text = "Strongest"
                AddHandler sortStrongest.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Sort Alphabetical
                Dim sortAlpha As New Button
                sortAlpha.Name = "bottombuttonsortalphabetical"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortAlpha)
                Else
                    ReportTab.Controls.Add(sortAlpha)
                End If
                sortAlpha.AutoSize = True
                sortAlpha.Top = reportListDataGridView_.Bottom + 5
                sortAlpha.Left = sortStrongest.Right + 6
                sortAlpha.Text = "Alphabetical"
                AddHandler sortAlpha.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            Case "Evacuation Timing Single Location"
                'Refresh button
                Dim ReferenceLabel As Windows.Forms.Label
                refreshButton = New Button
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Evac Options
                Dim evacOptionsButton As New Button
                evacOptionsButton.Name = "bottombuttonevacoptions"
                evacOptionsButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(evacOptionsButton)
                Else
                    ReportTab.Controls.Add(evacOptionsButton)
                End If
                evacOptionsButton.Top = reportListDataGridView_.Bottom + 5
                ' Left is computed from the button's default width, and the width then grows by 4.
                ' That leaves a 2-pixel gap to Refresh instead of 6.
                evacOptionsButton.Left = refreshButton.Left - evacOptionsButton.Width - 6
                evacOptionsButton.Text = "Evac Options"
                evacOptionsButton.Width += 4 ' + 4 pixel because this button always looks cramped.
                AddHandler evacOptionsButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                ' The label is added empty; the text is supplied elsewhere.
                ReferenceLabel = New Windows.Forms.Label
                ReferenceLabel.Name = "evacsettingslabel"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(ReferenceLabel)
                Else
                    ReportTab.Controls.Add(ReferenceLabel)
                End If
                ReferenceLabel.Top = reportListDataGridView_.Bottom + 8
                ReferenceLabel.Left = reportListDataGridView_.Left
                ReferenceLabel.AutoSize = True
                FontSetting = New Font(My.Forms.Ellaza.TextAndMapTab.Font.Name, 8, FontStyle.Regular)
                ReferenceLabel.Font = FontSetting
                ReferenceLabel.ForeColor = Color.Black
                'Timeline button
                Dim timelineButton As New Button
                timelineButton.Name = "bottombuttontimeline"
                timelineButton.AutoSize = True
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(timelineButton)
                Else
                    ReportTab.Controls.Add(timelineButton)
                End If
                If Not TimeLineOn Then
                    timelineButton.Text = "Timeline (OFF)"
                Else
                    timelineButton.Text = "Timeline (ON)"
                End If
                timelineButton.Enabled = (CurrentSetupSettings.TimeLines.Length <> 0)
                timelineButton.Top = reportListDataGridView_.Bottom + 5
                ' This report puts the timeline button at a fixed x of 400, not after the other
                ' buttons.
                timelineButton.Left = 400
                AddHandler timelineButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            Case "Evacuation Timing All Affected Areas", "Evacuation Timing Local Areas"
                'Refresh button
                refreshButton = New Button
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Evac Options
                Dim evacOptionsButton As New Button
                evacOptionsButton.Name = "bottombuttonevacoptions"
                evacOptionsButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(evacOptionsButton)
                Else
                    ReportTab.Controls.Add(evacOptionsButton)
                End If
                evacOptionsButton.Top = reportListDataGridView_.Bottom + 5
                evacOptionsButton.Left = refreshButton.Left - evacOptionsButton.Width - 6
                evacOptionsButton.Text = "Evac Options"
                evacOptionsButton.Width += 4 ' + 4 pixel because this button always looks cramped.
                AddHandler evacOptionsButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Sort Earliest
                Dim sortSoonest As New Button
                sortSoonest.Name = "bottombuttonsortearliest"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortSoonest)
                Else
                    ReportTab.Controls.Add(sortSoonest)
                End If
                sortSoonest.AutoSize = True
                sortSoonest.Top = reportListDataGridView_.Bottom + 5
                sortSoonest.Left = reportListDataGridView_.Left
                sortSoonest.Text = "Earliest"
                AddHandler sortSoonest.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Sort Closest
                Dim sortClosestFirst As New Button
                sortClosestFirst.Name = "bottombuttonsortclosest"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortClosestFirst)
                Else
                    ReportTab.Controls.Add(sortClosestFirst)
                End If
                sortClosestFirst.AutoSize = True
                sortClosestFirst.Top = reportListDataGridView_.Bottom + 5
                sortClosestFirst.Left = sortSoonest.Right + 6
                sortClosestFirst.Text = "Closest"
                AddHandler sortClosestFirst.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'Sort Alphabetical
                Dim sortAlpha As New Button
                sortAlpha.Name = "bottombuttonsortalphabetical"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortAlpha)
                Else
                    ReportTab.Controls.Add(sortAlpha)
                End If
                sortAlpha.AutoSize = True
                sortAlpha.Top = reportListDataGridView_.Bottom + 5
                sortAlpha.Left = sortClosestFirst.Right + 6
                sortAlpha.Text = "Alphabetical"
                AddHandler sortAlpha.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                'Add all items menu item
                Dim allItems As New Button
                allItems.Name = "bottombuttonallitems"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(allItems)
                Else
                    ReportTab.Controls.Add(allItems)
                End If
                allItems.AutoSize = True
                allItems.Top = reportListDataGridView_.Bottom + 5
                allItems.Left = sortAlpha.Right + 6
                allItems.Text = "All Items"
                ' The local-areas report labels this button "All Locals".
                If CurrentReportName = "Evacuation Timing Local Areas" Then allItems.Text = "All Locals"
                AddHandler allItems.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                'Add 'In Error Cone' Menu item
                Dim errorCone As New Button
                errorCone.Name = "bottombuttonerrorcone"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(errorCone)
                Else
                    ReportTab.Controls.Add(errorCone)
                End If
                errorCone.AutoSize = True
                errorCone.Top = reportListDataGridView_.Bottom + 5
                errorCone.Left = allItems.Right + 6
                errorCone.Text = "In Error Cone"
                AddHandler errorCone.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
            Case "Facility Timing Details"
                'Refresh button
                refreshButton = New Button
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click
                'facility Filter List  (needs to become "All Facilities (some suppressed...")
                Dim FilterSome As New Button
                FilterSome.Name = "bottombuttonfacilityfilter"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(FilterSome)
                Else
                    ReportTab.Controls.Add(FilterSome)
                End If
                FilterSome.AutoSize = True
                FilterSome.Top = reportListDataGridView_.Bottom + 5
                FilterSome.Left = reportListDataGridView_.Left
                ' The button text shows whether the facility list is limited to selected entries.
                If FacilityFilter.ListSelectedOnly Then
                    FilterSome.Text = "Filters (SOME)..."
                Else
                    FilterSome.Text = "Filters (ALL)..."
                End If
                AddHandler FilterSome.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                'facility exportination options (actually not usually needed)
                Dim StateFilter As New Button
                StateFilter.Name = "bottombuttonfacilityoptions"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(StateFilter)
                Else
                    ReportTab.Controls.Add(StateFilter)
                End If
                StateFilter.AutoSize = True
                StateFilter.Top = reportListDataGridView_.Bottom + 5
                StateFilter.Left = FilterSome.Right + 5
                StateFilter.Text = "Set Facility Options..."
                AddHandler StateFilter.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                Dim catNumButtonList As New ComboBox
                Dim SixString As String
                Dim catNumThisAdvisory As Short

                catNumButtonList.Name = "bottombuttonfacilitycategoryused"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(catNumButtonList)
                Else
                    ReportTab.Controls.Add(catNumButtonList)
                End If
                catNumButtonList.Width = 135
                catNumButtonList.Top = reportListDataGridView_.Bottom + 5
                catNumButtonList.Left = StateFilter.Right + 5
                Dim Ct As Short
                For Ct = 1 To 5
                    ' The list holds five entries, and Str gives "CAT 3" with a space. The
                    ' category equal to MaxForecastCatThisAdvisory gets the forecast label and is
                    ' remembered as the initial choice.
                    SixString = "CAT" & Str(Ct) & " (user selected)"
                    If Ct = (MaxForecastCatThisAdvisory) Then
                        SixString = "CAT" & Str(Ct) & " (NHC forecast)"
                        catNumThisAdvisory = Ct
                    End If
                    catNumButtonList.Items.Add(SixString)
                Next Ct
                ' If the forecast category is outside 1 to 5, catNumThisAdvisory stays 0,
                ' SelectedIndex becomes -1 and nothing is selected. The combo reports to the
                ' shared handler through Click, not SelectedIndexChanged.
                catNumButtonList.SelectedIndex = catNumThisAdvisory - 1

                'add the click event to the combo box
                AddHandler catNumButtonList.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                'export button to facility report
                Dim FacilityReportExportButton As New Button
                FacilityReportExportButton.Name = "bottombuttonfacilityexport1"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(FacilityReportExportButton)
                Else
                    ReportTab.Controls.Add(FacilityReportExportButton)
                End If
                FacilityReportExportButton.AutoSize = True
                FacilityReportExportButton.Top = reportListDataGridView_.Bottom + 5
                FacilityReportExportButton.Left = catNumButtonList.Right + 5
                FacilityReportExportButton.Text = "Export..."
                AddHandler FacilityReportExportButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                Dim AdvFwd As New Button
                AdvFwd.Name = "facilitybottombuttonadvyplus"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(AdvFwd)
                Else
                    ReportTab.Controls.Add(AdvFwd)
                End If
                AdvFwd.Width = 50
                AdvFwd.Text = "Advy + "
                AdvFwd.Top = reportListDataGridView_.Bottom + 5
                AdvFwd.Left = FacilityReportExportButton.Right + 5
                AddHandler AdvFwd.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                Dim AdvBack As New Button
                AdvBack.Name = "facilitybottombuttonadvyminus"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(AdvBack)
                Else
                    ReportTab.Controls.Add(AdvBack)
                End If
                AdvBack.Width = 50
                AdvBack.Text = "Advy - "
                AdvBack.Top = reportListDataGridView_.Bottom + 5
                AdvBack.Left = AdvFwd.Right + 5
                AddHandler AdvBack.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                ' Resets the facility report's sort choice to 0 whenever this tab is built.
                AnalysisSortType = 0

            Case "Closest Approach Of Storm Center"
                'Refresh button
                refreshButton = New Button
                refreshButton.Name = "bottombuttonrefresh"
                refreshButton.AccessibleName = CurrentReportName
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButton)
                Else
                    ReportTab.Controls.Add(refreshButton)
                End If
                refreshButton.Top = reportListDataGridView_.Bottom + 5
                refreshButton.Left = reportListDataGridView_.Right - refreshButton.Width - 16
                refreshButton.Text = "Refresh"
                AddHandler refreshButton.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                'Sort Earliest
                Dim sortSoonest As New Button
                sortSoonest.Name = "bottombuttonsortearliest"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortSoonest)
                Else
                    ReportTab.Controls.Add(sortSoonest)
                End If
                sortSoonest.AutoSize = True
                sortSoonest.Top = reportListDataGridView_.Bottom + 5
                sortSoonest.Left = reportListDataGridView_.Left
                sortSoonest.Text = "Earliest"
                AddHandler sortSoonest.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                'Sort Closest
                Dim sortClosestFirst As New Button
                sortClosestFirst.Name = "bottombuttonsortclosest"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortClosestFirst)
                Else
                    ReportTab.Controls.Add(sortClosestFirst)
                End If
                sortClosestFirst.AutoSize = True
                sortClosestFirst.Top = reportListDataGridView_.Bottom + 5
                sortClosestFirst.Left = sortSoonest.Right + 6
                sortClosestFirst.Text = "Closest"
                AddHandler sortClosestFirst.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                'Sort Alphabetical
                Dim sortAlpha As New Button
                sortAlpha.Name = "bottombuttonsortalphabetical"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(sortAlpha)
                Else
                    ReportTab.Controls.Add(sortAlpha)
                End If
                sortAlpha.AutoSize = True
                sortAlpha.Top = reportListDataGridView_.Bottom + 5
                sortAlpha.Left = sortClosestFirst.Right + 6
                sortAlpha.Text = "Alphabetical"
                AddHandler sortAlpha.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                'Add all items menu item
                Dim allItems As New Button
                allItems.Name = "bottombuttonallitems"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(allItems)
                Else
                    ReportTab.Controls.Add(allItems)
                End If
                allItems.AutoSize = True
                allItems.Top = reportListDataGridView_.Bottom + 5
                allItems.Left = sortAlpha.Right + 6
                allItems.Text = "All Items"
                If CurrentReportName = "Evacuation Timing Local Areas" Then allItems.Text = "All Locals"
                AddHandler allItems.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

                'Add 'Locals Only' menu item
                Dim localsOnly As New Button
                localsOnly.Name = "bottombuttonlocalscloseapchonly"
                If NewTabDeleted Then
                    My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(localsOnly)
                Else
                    ReportTab.Controls.Add(localsOnly)
                End If
                localsOnly.AutoSize = True
                localsOnly.Top = reportListDataGridView_.Bottom + 5
                localsOnly.Left = allItems.Right + 6
                localsOnly.Text = "Locals Only"
                AddHandler localsOnly.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

        End Select

        'need to add the controls for the risk profile analysis reports
        If InStr(CurrentReportName, "Risk Profile") <> 0 Then
            ' Risk-profile reports get their controls after the Select. The grid is hidden, and a
            ' graph plus a left-hand column of selectors takes its place.
            reportListDataGridView_.Visible = False

            Dim riskProfileGraph As New Windows.Forms.PictureBox
            riskProfileGraph.Name = "riskprofilegraph"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(riskProfileGraph)
            Else
                ReportTab.Controls.Add(riskProfileGraph)
            End If
            riskProfileGraph.Top = 85
            riskProfileGraph.Left = 120
            riskProfileGraph.Width = 545
            riskProfileGraph.Height = My.Forms.Ellaza.TextAndMapTab.SelectedTab.Height - reportListDataGridView_.Top - ReportBottomButtonHeight - 10
            ' The graph's Resize also goes to the shared click handler, so resizing the tab
            ' reaches the same code as a button press.
            AddHandler riskProfileGraph.Resize, AddressOf My.Forms.Ellaza.ReportButtons_Click

            Dim emlogoBox As New Windows.Forms.PictureBox
            emlogoBox.Name = "riskprofileemlogobox"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(emlogoBox)
            Else
                ReportTab.Controls.Add(emlogoBox)
            End If
            emlogoBox.Top = riskProfileGraph.Top
            emlogoBox.Left = 8
            emlogoBox.Width = 97
            emlogoBox.BorderStyle = BorderStyle.FixedSingle
            ' The logo box is a 97-pixel square at the top of the left column.
            emlogoBox.Height = emlogoBox.Width

            Dim refreshButtonRiskProfile As New Button
            refreshButtonRiskProfile.Name = "riskprofilebottombuttonrefresh"
            refreshButtonRiskProfile.AccessibleName = CurrentReportName
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(refreshButtonRiskProfile)
            Else
                ReportTab.Controls.Add(refreshButtonRiskProfile)
            End If
            refreshButtonRiskProfile.Top = reportListDataGridView_.Bottom + 5
            refreshButtonRiskProfile.Left = reportListDataGridView_.Right - refreshButtonRiskProfile.Width
            refreshButtonRiskProfile.Text = "Refresh"
            AddHandler refreshButtonRiskProfile.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            '--Riskprofile - display vesions of the portion of the panel on the left side (county list/Select risk areas/evac characteristics...

            '--Risk profile county selection listbox
            Dim backColor As System.Drawing.Color
            Dim riskProfileCountyList As New ListBox
            riskProfileCountyList.Name = "riskprofileboxcountylist"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(riskProfileCountyList)
            Else
                ReportTab.Controls.Add(riskProfileCountyList)
            End If
            riskProfileCountyList.Top = emlogoBox.Bottom + 5
            riskProfileCountyList.Left = 4
            riskProfileCountyList.Height = 100
            ' The left column fills the space before the graph: 120 - 8 - 4 = 108 pixels for the
            ' county list.
            riskProfileCountyList.Width = riskProfileGraph.Left - emlogoBox.Left - 4
            riskProfileCountyList.Text = "Choose Location"
            AddHandler riskProfileCountyList.SelectedIndexChanged, AddressOf My.Forms.Ellaza.ReportButtons_Click

            '--Risk areas selection
            Dim riskProfileButtonSelectRiskArea As New Button
            riskProfileButtonSelectRiskArea.Name = "riskprofilebuttonriskareadefinition"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(riskProfileButtonSelectRiskArea)
            Else
                ReportTab.Controls.Add(riskProfileButtonSelectRiskArea)
            End If
            riskProfileButtonSelectRiskArea.Top = riskProfileCountyList.Bottom + 5
            riskProfileButtonSelectRiskArea.Left = 4
            riskProfileButtonSelectRiskArea.Height = 30
            ' The five group buttons are 120 - 4 - 4 = 112 pixels wide. They are stacked 4 pixels
            ' apart, with heights of 30, 45, 45, 45 and 30.
            riskProfileButtonSelectRiskArea.Width = riskProfileGraph.Left - riskProfileButtonSelectRiskArea.Left - 4
            If (NumberStateGroups > 0) Then
                ' Button k takes StateGroupTitle(k) only when at least k groups exist. Otherwise
                ' it stays blank.
                riskProfileButtonSelectRiskArea.Text = StateGroupTitle(1)
            End If
            AddHandler riskProfileButtonSelectRiskArea.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            '--Storm Intensity Selection
            Dim riskProfileButtonStormIntensity As New Button
            riskProfileButtonStormIntensity.Name = "riskprofilebuttonstormintensity"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(riskProfileButtonStormIntensity)
            Else
                ReportTab.Controls.Add(riskProfileButtonStormIntensity)
            End If
            riskProfileButtonStormIntensity.Top = riskProfileButtonSelectRiskArea.Bottom + 4
            riskProfileButtonStormIntensity.Left = 4
            riskProfileButtonStormIntensity.Height = 45
            riskProfileButtonStormIntensity.Width = riskProfileGraph.Left - riskProfileButtonSelectRiskArea.Left - 4
            If (NumberStateGroups > 1) Then
                riskProfileButtonStormIntensity.Text = StateGroupTitle(2)
            End If
            AddHandler riskProfileButtonStormIntensity.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            '--Evac Characteristics
            Dim riskProfileButtonEvacCharacteristics As New Button
            riskProfileButtonEvacCharacteristics.Name = "riskprofilebuttonevaccharacteristics"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(riskProfileButtonEvacCharacteristics)
            Else
                ReportTab.Controls.Add(riskProfileButtonEvacCharacteristics)
            End If
            riskProfileButtonEvacCharacteristics.Top = riskProfileButtonStormIntensity.Bottom + 4
            riskProfileButtonEvacCharacteristics.Left = 4
            riskProfileButtonEvacCharacteristics.Height = 45
            riskProfileButtonEvacCharacteristics.Width = riskProfileGraph.Left - riskProfileButtonSelectRiskArea.Left - 4
            If (NumberStateGroups > 2) Then
                riskProfileButtonEvacCharacteristics.Text = StateGroupTitle(3)
            End If
            AddHandler riskProfileButtonEvacCharacteristics.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            '--Other Considerations 
            Dim riskProfileButtonOtherConsiderations As New Button
            riskProfileButtonOtherConsiderations.Name = "riskprofilebuttonotherconsiderations"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(riskProfileButtonOtherConsiderations)
            Else
                ReportTab.Controls.Add(riskProfileButtonOtherConsiderations)
            End If
            riskProfileButtonOtherConsiderations.Top = riskProfileButtonEvacCharacteristics.Bottom + 4
            riskProfileButtonOtherConsiderations.Left = 4
            riskProfileButtonOtherConsiderations.Height = 45
            riskProfileButtonOtherConsiderations.Width = riskProfileGraph.Left - riskProfileButtonSelectRiskArea.Left - 4
            If (NumberStateGroups > 3) Then
                riskProfileButtonOtherConsiderations.Text = StateGroupTitle(4)
            End If
            AddHandler riskProfileButtonOtherConsiderations.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            '--interoperability (oneway contingencies) 
            Dim riskProfileButtonInterop As New Button
            riskProfileButtonInterop.Name = "riskprofilebuttononewayconcerns"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(riskProfileButtonInterop)
            Else
                ReportTab.Controls.Add(riskProfileButtonInterop)
            End If
            riskProfileButtonInterop.Top = riskProfileButtonOtherConsiderations.Bottom + 4
            riskProfileButtonInterop.Left = 4
            riskProfileButtonInterop.Height = 30
            riskProfileButtonInterop.Width = riskProfileGraph.Left - riskProfileButtonSelectRiskArea.Left - 4
            If (NumberStateGroups > 4) Then
                riskProfileButtonInterop.Text = StateGroupTitle(5)
            End If
            AddHandler riskProfileButtonInterop.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            '--Resources Menu (combobox) 
            Dim riskProfileBottomButtonResources As New ComboBox
            riskProfileBottomButtonResources.Name = "riskprofilebottombuttonreferenceslist"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(riskProfileBottomButtonResources)
            Else
                ReportTab.Controls.Add(riskProfileBottomButtonResources)
            End If
            ' The bottom row is placed from the grid's Bottom even though the grid is hidden.
            riskProfileBottomButtonResources.Top = reportListDataGridView_.Bottom + 5
            riskProfileBottomButtonResources.Left = 4
            riskProfileBottomButtonResources.Height = 20
            riskProfileBottomButtonResources.Width = 188
            AddHandler riskProfileBottomButtonResources.SelectedIndexChanged, AddressOf My.Forms.Ellaza.ReportButtons_Click

            '--Resources (go) button
            Dim riskProfileBottomButtonResourcesMenuGo As New Button
            riskProfileBottomButtonResourcesMenuGo.Name = "riskprofilebottombuttonreferenceslistgo"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(riskProfileBottomButtonResourcesMenuGo)
            Else
                ReportTab.Controls.Add(riskProfileBottomButtonResourcesMenuGo)
            End If
            riskProfileBottomButtonResourcesMenuGo.AutoSize = True
            riskProfileBottomButtonResourcesMenuGo.Text = "GO"
            riskProfileBottomButtonResourcesMenuGo.Top = reportListDataGridView_.Bottom + 5
            riskProfileBottomButtonResourcesMenuGo.Left = riskProfileBottomButtonResources.Right + 5
            riskProfileBottomButtonResourcesMenuGo.Width = 15
            AddHandler riskProfileBottomButtonResourcesMenuGo.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            '--Risk profile summary, this needs to move to the left area, it is a sensible entry point
            Dim riskProfileBottomButtonSummary As New Button
            riskProfileBottomButtonSummary.Name = "riskprofilebottombuttonsummary"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(riskProfileBottomButtonSummary)
            Else
                ReportTab.Controls.Add(riskProfileBottomButtonSummary)
            End If
            riskProfileBottomButtonSummary.Width = 120
            riskProfileBottomButtonSummary.Text = "Summary            "
            riskProfileBottomButtonSummary.Top = reportListDataGridView_.Bottom + 5
            riskProfileBottomButtonSummary.Left = riskProfileBottomButtonResourcesMenuGo.Right + 10
            AddHandler riskProfileBottomButtonSummary.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            '--Advance Forward commandbutton on form
            Dim riskProfileBottomButtonAdvyFwd As New Button
            riskProfileBottomButtonAdvyFwd.Name = "riskprofilebottombuttonadvyplus"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(riskProfileBottomButtonAdvyFwd)
            Else
                ReportTab.Controls.Add(riskProfileBottomButtonAdvyFwd)
            End If
            riskProfileBottomButtonAdvyFwd.Width = 50
            riskProfileBottomButtonAdvyFwd.Text = "Advy + "
            riskProfileBottomButtonAdvyFwd.Top = reportListDataGridView_.Bottom + 5
            riskProfileBottomButtonAdvyFwd.Left = riskProfileBottomButtonSummary.Right + 10
            AddHandler riskProfileBottomButtonAdvyFwd.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            '--Advance Backward commandbutton on form
            Dim riskProfileBottomButtonAdvyBack As New Button
            riskProfileBottomButtonAdvyBack.Name = "riskprofilebottombuttonadvyminus"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(riskProfileBottomButtonAdvyBack)
            Else
                ReportTab.Controls.Add(riskProfileBottomButtonAdvyBack)
            End If
            riskProfileBottomButtonAdvyBack.Width = 50
            riskProfileBottomButtonAdvyBack.Text = "Advy - "
            riskProfileBottomButtonAdvyBack.Top = reportListDataGridView_.Bottom + 5
            riskProfileBottomButtonAdvyBack.Left = riskProfileBottomButtonAdvyFwd.Right + 10
            AddHandler riskProfileBottomButtonAdvyBack.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click

            '--Evac options ,,this needs to go away- have a general evac options screen - bottom button remains
            Dim riskProfileBottomButtonEvacOptions As New Button
            riskProfileBottomButtonEvacOptions.Name = "riskprofilebottombuttonevacoptions"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(riskProfileBottomButtonEvacOptions)
            Else
                ReportTab.Controls.Add(riskProfileBottomButtonEvacOptions)
            End If
            riskProfileBottomButtonEvacOptions.AutoSize = True
            riskProfileBottomButtonEvacOptions.Text = "Evac Options.."
            riskProfileBottomButtonEvacOptions.Top = reportListDataGridView_.Bottom + 5
            riskProfileBottomButtonEvacOptions.Left = riskProfileBottomButtonAdvyBack.Right + 10
            AddHandler riskProfileBottomButtonEvacOptions.Click, AddressOf My.Forms.Ellaza.ReportButtons_Click


            Dim ReferenceLabel As Windows.Forms.Label
            ReferenceLabel = New Windows.Forms.Label
            ReferenceLabel.Name = "riskprofilebottombuttonreferenceslistlabel"
            If NewTabDeleted Then
                My.Forms.Ellaza.TextAndMapTab.SelectedTab.Controls.Add(ReferenceLabel)
            Else
                ReportTab.Controls.Add(ReferenceLabel)
            End If
            ' The "Resources...." caption sits 15 pixels above the resources list.
            ReferenceLabel.Top = riskProfileBottomButtonResources.Top - 15
            ReferenceLabel.Left = riskProfileBottomButtonResources.Left
            ReferenceLabel.Text = "Resources...."


        End If

        ' Only a newly created tab increments the counter and is selected. A reused tab stays as
        ' it is.
        If Not CurrentReportLocation = ReportLocation.ExistingTab Then
            AnalysisTabCount = AnalysisTabCount + 1
            ' Select the new tab, then its left neighbour, then the new tab again, focusing each
            ' time. The new tab is therefore entered through a real selection change. With five
            ' tabs, the new one is index 3 and its neighbour index 2.
            My.Forms.Ellaza.TextAndMapTab.SelectedIndex = My.Forms.Ellaza.TextAndMapTab.TabCount - 2
            My.Forms.Ellaza.TextAndMapTab.SelectedTab = My.Forms.Ellaza.TextAndMapTab.TabPages(My.Forms.Ellaza.TextAndMapTab.TabCount - 3)
            My.Forms.Ellaza.TextAndMapTab.SelectedTab.Focus()
            My.Forms.Ellaza.TextAndMapTab.SelectedTab = My.Forms.Ellaza.TextAndMapTab.TabPages(My.Forms.Ellaza.TextAndMapTab.TabCount - 2)
            My.Forms.Ellaza.TextAndMapTab.SelectedTab.Focus()
        End If

        ' True tells the caller the controls exist and can be filled.
        Return True

    End Function

    ''' <summary>
    ''' Finds the county whose four-sided outline contains the point, then writes every matching
    ''' evacuation scenario's clearance-time table into the browser form. Lon must be negated by the
    ''' caller, because outlines are built from negated longitudes. When no scenario matches, a note
    ''' about missing data is written instead.
    ''' </summary>
    Public Sub LoadClearanceTimeBrowserList(ByVal Lat As Single, ByVal Lon As Single)

        Dim Matched As Boolean
        Dim CurFilename As String
        Dim DateHolder As Date
        Dim File As String
        Dim FileRef As String
        Dim i As Short
        Dim Values(4) As String
        Dim StringHolder As String
        Dim TheseNotes As String
        Dim HolderString As String
        Dim StateInfo As String
        Dim CountyInfo As String
        Dim Scale As Integer
        Dim NumCounties As Short
        Dim Rec As Short
        Dim f As Short
        Dim ThisResponse As Short
        ' This local string hides the module-level CRLF used elsewhere in this file, so inside
        ' this sub it is just vbCrLf.
        Dim CRLF As String
        Dim CountyShape As Drawing2D.GraphicsPath
        Dim Region1 As Region

        CurFilename = ""
        StateInfo = ""
        CountyInfo = ""
        File = ""
        FileRef = ""
        TheseNotes = ""
        HolderString = ""
        StringHolder = ""
        CRLF = vbCrLf
        ' Shape and test point are both scaled by 10 before the Region test.
        Scale = 10

        '--this data is grouped by county - look first for state match, then for county match (shape outline)

        My.Forms.ClearanceTimeBrowserForm.ClrTimeTextBox.Clear()

        ' Each county outline joins edge points 0 to 4 with four lines and is then closed. X is
        ' the negated longitude and Y the latitude.
        For Rec = 0 To (NumCountiesWithWindsComputed - 1)
            CountyShape = New Drawing2D.GraphicsPath
            Dim f10 As New PointF
            Dim f11 As New PointF
            For f = 1 To 4
                f10.X = (-EdgeCoordsArray(Rec).Lon((f) - 1) * Scale)
                f10.Y = (EdgeCoordsArray(Rec).Lat((f) - 1) * Scale)
                f11.X = (-EdgeCoordsArray(Rec).Lon((f)) * Scale)
                f11.Y = (EdgeCoordsArray(Rec).Lat((f)) * Scale)
                CountyShape.AddLine(f10, f11)
            Next f
            CountyShape.CloseFigure()
            Region1 = New Region(CountyShape)
            CountyShape.Dispose()

            ' The first county containing the point wins. Its Region is disposed on both the match
            ' and no-match paths.
            If Region1.IsVisible(Lon * Scale, Lat * Scale) Then '--match for this county is found
                StateInfo = State(EdgeCoordsArray(Rec).StateNumber).Abbrev
                CountyInfo = EdgeCoordsArray(Rec).CountyName
                CurFilename = EdgeCoordsArray(Rec).CountyFIPS & ".ctt"
                File = Folders.EvacDataDirectory & "\" & CurFilename


                ' Dir returns an empty string when the county's clearance file is missing. In that
                ' case the notes shrink to a single space; otherwise they quote the file's month
                ' and year.
                FileRef = FileSystem.Dir(File, FileAttribute.Normal)
                If Not (FileRef = "") Then
                    DateHolder = FileSystem.FileDateTime(File)
                    StringHolder = Format(DateHolder, "MMM yyyy")
                    TheseNotes = "---------------------------------------------------"
                    TheseNotes = TheseNotes & CRLF & " Note:  The data shown below is taken from the local "
                    TheseNotes = TheseNotes & CRLF & " Hurricane Evacuation Study (HES) dated on or before "
                    TheseNotes = TheseNotes & CRLF & " " & StringHolder & ". Check with your Corps of Engineers "
                    TheseNotes = TheseNotes & CRLF & " District Office for specifics on the HES."
                    TheseNotes = TheseNotes & CRLF & "--------------------------------------------------"
                Else
                    TheseNotes = " "
                End If
                Region1.Dispose()
                Exit For
            End If
            Region1.Dispose()
        Next Rec

        Dim ctBox As RichTextBox = My.Forms.ClearanceTimeBrowserForm.ClrTimeTextBox
        My.Forms.ClearanceTimeBrowserForm.Text = "Clearance Times (hours) for " & StateInfo & " " & CountyInfo
        ' Scenarios match on exact state abbreviation and county name, with case. The county
        ' header and notes are written once, before the first match.
        For Rec = 0 To TotalEvacScenarios - 1
            If EvacScenario(Rec).StateAbbrev = StateInfo Then
                If EvacScenario(Rec).CountyName = CountyInfo Then
                    If (Not Matched) Then
                        HolderString = " COUNTY:  " & StateInfo & " " & CountyInfo
                        ctBox.AppendText(HolderString & CRLF)
                        HolderString = TheseNotes
                        ctBox.AppendText(HolderString & CRLF)
                        ctBox.AppendText(" " & CRLF)
                        Matched = True
                    End If
                    NumCounties = CShort(NumCounties + 1)
                    HolderString = " COUNTY:  " & StateInfo & " " & CountyInfo & CRLF
                    ctBox.AppendText(HolderString & CRLF)

                    HolderString = " SCENARIO:  " & EvacScenario(Rec).ScenarioName
                    ctBox.AppendText(HolderString & CRLF)
                    ctBox.AppendText(" " & CRLF)

                    ' For each of five categories, four response rows are written, each with four
                    ' occupancy columns. Value (r, c, k) is ClrTime(r, c, k-1), so ClrTime(1, 2,
                    ' 0) is the Rapid row, High column, category 1.
                    For i = 1 To 5
                        HolderString = " SS CAT OF STORM:" & Str(i) & "  Scenario:" & EvacScenario(Rec).ScenarioAbbrev
                        ctBox.AppendText(HolderString & CRLF)

                        HolderString = "                         OCCUPANCY"
                        ctBox.AppendText(HolderString & CRLF)

                        HolderString = "                Low    Med    High   Worst"
                        ctBox.AppendText(HolderString & CRLF)

                        HolderString = " RESPONSE"
                        ctBox.AppendText(HolderString & CRLF)
                        For ThisResponse = 1 To 4
                            ' The "00.00" format pads to two integer digits, so 7.5 shows as
                            ' "07.50".
                            Values(ThisResponse) = Format(EvacScenario(Rec).ClrTime(0, (ThisResponse - 1), (i - 1)), "00.00")
                        Next ThisResponse
                        HolderString = " Immediate       " & Values(1) & "  " & Values(2) & "  " & Values(3) & "  " & Values(4)
                        ctBox.AppendText(HolderString & CRLF)

                        For ThisResponse = 1 To 4
                            Values(ThisResponse) = Format(EvacScenario(Rec).ClrTime(1, (ThisResponse - 1), (i - 1)), "00.00")
                        Next ThisResponse
                        HolderString = " Rapid           " & Values(1) & "  " & Values(2) & "  " & Values(3) & "  " & Values(4)
                        ctBox.AppendText(HolderString & CRLF)

                        For ThisResponse = 1 To 4
                            Values(ThisResponse) = Format(EvacScenario(Rec).ClrTime(2, (ThisResponse - 1), (i - 1)), "00.00")
                        Next ThisResponse
                        HolderString = " Medium          " & Values(1) & "  " & Values(2) & "  " & Values(3) & "  " & Values(4)
                        ctBox.AppendText(HolderString & CRLF)

                        For ThisResponse = 1 To 4
                            Values(ThisResponse) = Format(EvacScenario(Rec).ClrTime(3, (ThisResponse - 1), (i - 1)), "00.00")
                        Next ThisResponse
                        HolderString = " Slow            " & Values(1) & "  " & Values(2) & "  " & Values(3) & "  " & Values(4)
                        ctBox.AppendText(HolderString & CRLF)
                        HolderString = " "
                        ctBox.AppendText(HolderString & CRLF)
                    Next i

                    HolderString = " "
                    ctBox.AppendText(HolderString & CRLF)
                    HolderString = " - - - - - - - - - - - - - - - - - - - - - - - - - "
                    ctBox.AppendText(HolderString & CRLF)
                End If
            End If
        Next Rec
        ' When no scenario matched, the note lines end in vbCr only, unlike the tables above.
        If NumCounties = 0 Then
            HolderString = " No Evac Data File (plug-in) found for "
            HolderString = HolderString & " " & StateInfo & " " & CountyInfo
            ctBox.AppendText(HolderString & vbCr)
            ctBox.AppendText(" " & vbCr)
            HolderString = " These plug-ins are available for counties near"
            HolderString = HolderString & " the coast which have a Hurricane Evacuation Study"
            ctBox.AppendText(HolderString & vbCr)
            ctBox.AppendText(" " & vbCr)
            HolderString = " If your county has Clearance Times Use Setup to download them"
            ctBox.AppendText(HolderString & vbCr)
            ctBox.AppendText(" " & vbCr)
        End If


    End Sub

    ''' <summary>
    ''' Redraws the exercise wizard's markers on the storm map for the current page. The first two
    ''' pages show the start and end points. The third shows the regular track and the implied
    ''' motion into the current advisory. The fourth adds the current advisory's eight forecast
    ''' points, and the fifth shows the regular track alone. Pages three and four also get a larger
    ''' dot on the current advisory.
    ''' </summary>
    Public Sub PlotExerciseWizard()

        Dim i, Count, j, ThisTrackPoint, p, AdvyBefore, AdvyNext As Short
        Dim Cot As Short
        Dim PtSize As Single = 0.2
        Dim e, w, q, wp As Single
        Dim dist, crs As Short
        ' The map is refreshed before and after drawing.
        My.Forms.Ellaza.StormMap.Refresh()
        Select Case (ExerciseWizardActivePanel - 1)
            Case 0 ' storm location screen
                q = ExerWizard1SngParams(1)
                wp = ExerWizard1SngParams(2)
                p = 200
                Call DrawCircleMapShape(q, wp, PtSize, p, Color.White, Color.Black)
            Case 1 ' drawing exercise track screen
                'draw the starting point (1)
                q = ExerWizard1SngParams(1)
                wp = ExerWizard1SngParams(2)
                p = 200
                Call DrawCircleMapShape(q, wp, PtSize, p, Color.White, Color.Black)

                'draw the end point (2)
                q = ExerWizard2SngParams(1)
                wp = ExerWizard2SngParams(2)
                p = 200
                Call DrawCircleMapShape(q, wp, PtSize, p, Color.White, Color.Black)

            Case 2 ' adv 1
                ' Track lines join consecutive regular advisories. The dots are drawn after them
                ' so they sit over the line ends.
                For j = 1 To (ExerciseNumRegAdvys - 1)
                    Call DoExerPlotLine(ExerWizard3Lons(j), ExerWizard3Lats(j), ExerWizard3Lons(j + 1), ExerWizard3Lats(j + 1), Color.Black)
                Next j

                For j = 1 To ExerciseNumRegAdvys '--( place a white background behind the advisories)
                    q = ExerWizard3Lats(j)
                    wp = ExerWizard3Lons(j)
                    p = 200
                    Call DrawCircleMapShape(q, wp, PtSize, p, Color.White, Color.Black)
                Next j


                i = ExerciseThisAdvisory
                If i > 1 Then
                    ' ComputeDistance takes longitude first. Its first output over 6 is shown as
                    ' knots and its second over 6 as mph, so a first output of 72 shows 12. Only
                    ' advisories after the first have a previous point.
                    Call ComputeDistance(ExerWizard3Lons(i), ExerWizard3Lats(i), ExerWizard3Lons(i - 1), ExerWizard3Lats(i - 1), dist, crs)
                    Count = CShort(dist / 6)
                    Cot = CShort(crs / 6)
                    My.Forms.ExerciseForm3.ImpliedMotionLabel.Text = "Implied Motion " & Str(Count) & " knots or" & Str(Cot) & " mph"
                Else
                    My.Forms.ExerciseForm3.ImpliedMotionLabel.Text = "Implied Motion N/A"
                End If
            Case 3 ' adv 2 (storm attributes for first 6 fcst advisories (can be modified)
                i = ExerciseThisAdvisory
                ' Forecast points 0 to 7 of the current advisory. Point 0 gets a white dot, the
                ' others a forecast symbol and a black dot.
                For j = 0 To 7
                    e = ExerWizard4Fcsts(i, j).Lat
                    w = ExerWizard4Fcsts(i, j).Lon
                    q = e
                    wp = w
                    If j = 0 Then
                        p = 200
                        Call DrawCircleMapShape(q, wp, PtSize, p, Color.White, Color.Black)
                    Else
                        p = 200
                        Call DoExerFcstPlot(q, wp, CShort(i))
                        Call DrawCircleMapShape(q, wp, PtSize, p, Color.Black, Color.Black)
                    End If
                    'draw the track line
                    If j < 7 Then
                        ' Each forecast point except the last is joined to the next one.
                        Call DoExerPlotLine(ExerWizard4Fcsts(i, j).Lon, ExerWizard4Fcsts(i, j).Lat, ExerWizard4Fcsts(i, (j + 1)).Lon, ExerWizard4Fcsts(i, (j + 1)).Lat, Color.Black)
                    End If
                Next j
                ' The regular track and its white dots are drawn after the forecasts, so they
                ' appear on top.
                For j = 1 To ExerciseNumRegAdvys
                    If j < ExerciseNumRegAdvys Then
                        Call DoExerPlotLine(ExerWizard3Lons(j), ExerWizard3Lats(j), ExerWizard3Lons(j + 1), ExerWizard3Lats(j + 1), Color.Black)
                    End If
                    q = ExerWizard3Lats(j)
                    wp = ExerWizard3Lons(j)
                    p = 200
                    Call DrawCircleMapShape(q, wp, PtSize, p, Color.White, Color.Black)
                Next j
            Case 4 ' intermediate points screen
                For j = 1 To (ExerciseNumRegAdvys) '--( place a white background behind the advisories)
                    If j < (ExerciseNumRegAdvys) Then
                        Call DoExerPlotLine(ExerWizard3Lons(j), ExerWizard3Lats(j), ExerWizard3Lons(j + 1), ExerWizard3Lats(j + 1), Color.Black)
                    End If
                    q = ExerWizard3Lats(j)
                    wp = ExerWizard3Lons(j)
                    p = 200
                    Call DrawCircleMapShape(q, wp, PtSize, p, Color.White, Color.Black)
                Next j
        End Select

        ' Only wizard pages 3 and 4 get this larger dot, drawn last so it covers the ones beneath.
        If ExerciseWizardActivePanel < 5 And ExerciseWizardActivePanel > 2 Then
            '---put a second background dot so that the advisory point stands out
            q = ExerWizard3Lats(ExerciseThisAdvisory)
            wp = ExerWizard3Lons(ExerciseThisAdvisory)
            p = 0
            Call DrawCircleMapShape(q, wp, PtSize * 2, p, Color.White, Color.Black)
        End If

        My.Forms.Ellaza.StormMap.Refresh()

    End Sub

    ''' <summary>
    ''' Copies the saved track back into the current storm record. OriginalTrack(1) is the initial
    ''' position and 2 to 8 are the seven forecast positions, in the order of the field names. Index
    ''' 0 is not read.
    ''' </summary>
    Sub RestoreOriginalTrack()

        Advisory1(CurrentStormThisRecord).StormName = OriginalTrackName
        Advisory1(CurrentStormThisRecord).InitLat = OriginalTrack(1).Lat
        Advisory1(CurrentStormThisRecord).InitLon = OriginalTrack(1).Lon
        Advisory1(CurrentStormThisRecord).F12HrLat = OriginalTrack(2).Lat
        Advisory1(CurrentStormThisRecord).F12HrLon = OriginalTrack(2).Lon
        Advisory1(CurrentStormThisRecord).F24HrLat = OriginalTrack(3).Lat
        Advisory1(CurrentStormThisRecord).F24HrLon = OriginalTrack(3).Lon
        Advisory1(CurrentStormThisRecord).F36HrLat = OriginalTrack(4).Lat
        Advisory1(CurrentStormThisRecord).F36HrLon = OriginalTrack(4).Lon
        Advisory1(CurrentStormThisRecord).F48HrLat = OriginalTrack(5).Lat
        Advisory1(CurrentStormThisRecord).F48HrLon = OriginalTrack(5).Lon
        Advisory1(CurrentStormThisRecord).F72HrLat = OriginalTrack(6).Lat
        Advisory1(CurrentStormThisRecord).F72HrLon = OriginalTrack(6).Lon
        Advisory1(CurrentStormThisRecord).F96HrLat = OriginalTrack(7).Lat
        Advisory1(CurrentStormThisRecord).F96HrLon = OriginalTrack(7).Lon
        Advisory1(CurrentStormThisRecord).F120HrLat = OriginalTrack(8).Lat
        Advisory1(CurrentStormThisRecord).F120HrLon = OriginalTrack(8).Lon

    End Sub

    ''' <summary>
    ''' Puts back the display settings saved earlier, clears the flag that says a restore is
    ''' pending, and re-syncs the tree items and toolbar with the restored values.
    ''' </summary>
    Sub RestoreSavedDisplayValues()
        OtherWantedItems = SavedOtherWantedItems
        AnalyzedStorm_WantedItems = SavedAnalyzedStorm_WantedItems
        WindDisplayType = LastWindDisplayType
        LabelsWanted = SavedLabelsWanted
        StormInfoLabelLocation = SavedStormInfoLabelLocation
        DisplayValuesNeedRestoring = False
        Call SetMenuValues()
    End Sub

    ''' <summary>
    ''' Rewrites userlabels.cfg from AdvisoryLabelsWanted, one value per line.
    ''' </summary>
    Public Sub SaveAdvisoryLabelsSetup()
        Dim LabelFile As String
        Try
            LabelFile = Folders.HurrevacAppDataDirectory & "\userlabels.cfg"

            ' Output mode starts the file empty, so the file holds only the lines written below.
            FileSystem.FileOpen(1, LabelFile, OpenMode.Output)

            ' The 15 lines follow a fixed order, and whatever reads the file must read them in the
            ' same order.
            PrintLine(1, AdvisoryLabelsWanted.AdvisoryLabelsOn) 'initial labelmasking
            PrintLine(1, AdvisoryLabelsWanted.TextAdvisoryNumber)
            PrintLine(1, AdvisoryLabelsWanted.TextDayOfWeek)
            PrintLine(1, AdvisoryLabelsWanted.TextDate)
            PrintLine(1, AdvisoryLabelsWanted.TextTime)
            PrintLine(1, AdvisoryLabelsWanted.TextMaxWind)
            PrintLine(1, AdvisoryLabelsWanted.TextSSCat)
            PrintLine(1, AdvisoryLabelsWanted.TextPressure)
            PrintLine(1, AdvisoryLabelsWanted.TextFwdSpeed)
            PrintLine(1, AdvisoryLabelsWanted.LabelForecastPoints)
            PrintLine(1, AdvisoryLabelsWanted.LabelPastAdvisories)
            PrintLine(1, AdvisoryLabelsWanted.PlotInterval)
            PrintLine(1, AdvisoryLabelsWanted.FontBold)
            PrintLine(1, AdvisoryLabelsWanted.SpeedsInMPH)
            PrintLine(1, AdvisoryLabelsWanted.FcstLabelsMasked)
            FileSystem.FileClose()

        Catch ex As Exception
            ' The message gives no exception detail, and a partly written file is left as it is.
            TimedAlert("There was an error generated in Saving Labels Setup")
        End Try

    End Sub

    ''' <summary>
    ''' Brings the tree item and toolbar button that mirror module-level display settings back in
    ''' step with them (the main form's StormOptionButtons does the same for the map's settings).
    ''' The tree handlers ignore these changes while SettingMenuValues is set.
    ''' </summary>
    Sub SetMenuValues()
        ' The previous value of SettingMenuValues is saved and put back at the end. A call made
        ' while it is already set therefore does not clear it early.
        Dim WasSettingMenuValues As Boolean = SettingMenuValues
        Dim AltTrackSetting As String = "off"
        If AlternateTrackOn Then AltTrackSetting = "on"
        SettingMenuValues = True
        ' A tree is updated only while its storm list is displayed.
        If activeStorms.Display Then SetThisNode(My.Forms.Ellaza.ActiveSettingsTreeView, "alternate track", "checkbox", AltTrackSetting)
        If archiveStorms.Display Then SetThisNode(My.Forms.Ellaza.ArchiveSettingsTreeView, "alternate track", "checkbox", AltTrackSetting)
        ' Border style 4 marks a button as on and 10 as off.
        If AnalyzedStorm_WantedItems.ErrorEllipse Then
            My.Forms.Ellaza.ErrorEllipseButton.BorderStyleAdv = CType(4, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        Else
            My.Forms.Ellaza.ErrorEllipseButton.BorderStyleAdv = CType(10, Syncfusion.Windows.Forms.ButtonAdvBorderStyle)
        End If
        SettingMenuValues = WasSettingMenuValues
    End Sub

    ''' <summary>
    ''' Sorts a grid by one column through GridSortComparer, so the numeric-first rule of
    ''' DataGridView_SortCompare applies. Sort types 0, 1, 3 and 6 all choose ColumnToSort and
    ''' Ascending; 0 is first treated as 1. DataGridView.Sort with a comparer throws when the grid
    ''' has a DataSource.
    ''' </summary>
    Public Sub SortThisGrid(ByVal ThisGrid As DataGridView, ByVal ThisSortType As Short, ByVal ColumnToSort As Short)

        Dim ThisDirection As ListSortDirection
        Dim ThisColumn As New DataGridViewColumn
        If ThisSortType = 0 Then ThisSortType = 1
        Select Case ThisSortType
            Case 1
                ThisColumn = ThisGrid.Columns(ColumnToSort)
                ThisDirection = ListSortDirection.Ascending

            Case 6
                ThisColumn = ThisGrid.Columns(ColumnToSort)
                ThisDirection = ListSortDirection.Ascending

            Case 3
                ThisColumn = ThisGrid.Columns(ColumnToSort)
                ThisDirection = ListSortDirection.Ascending

        End Select
        ' The comparer receives grid rows and reads the column's cells from them.
        ThisGrid.Sort(New GridSortComparer(ThisColumn, ThisDirection))

    End Sub


    ''' <summary>
    ''' Reverses the byte order of a 32-bit integer. On a little-endian machine, 1 (bytes 01 00 00
    ''' 00) becomes 16777216 (bytes 00 00 00 01). WriteGISToFile uses it for the shapefile fields
    ''' stored big-endian.
    ''' </summary>
    Public Function Swap_32(ByVal n As Integer) As Integer

        '--swaps bytes in the integer
        'basically reverses the byte(bytes into the byte array, flips them, then reversed again when put together.

        Dim bytes() As Byte = New Byte(3) {}
        Dim myBytesBack() As Byte
        Dim ByteSwitched As Integer
        Try
            myBytesBack = BitConverter.GetBytes(n)
            bytes(0) = myBytesBack(3)
            bytes(1) = myBytesBack(2)
            bytes(2) = myBytesBack(1)
            bytes(3) = myBytesBack(0)

            myBytesBack(0) = bytes(0)
            myBytesBack(1) = bytes(1)
            myBytesBack(2) = bytes(2)
            myBytesBack(3) = bytes(3)

            ' ToInt32 reads the reversed bytes in machine order, which gives the swapped value.
            ByteSwitched = BitConverter.ToInt32(myBytesBack, 0)

        Catch ex As System.Exception
        End Try

        ' If anything in the Try fails, the result is still 0.
        Return ByteSwitched
    End Function

    ''' <summary>
    ''' Sets the place-names display flag and refreshes the map so the change shows at once.
    ''' </summary>
    Public Sub TurnOnOffPlaceNames(ByVal NamesWantedOn As Boolean)
        Dim ThisMap As ThinkGeo.MapSuite.DesktopEdition.WinformsMap = My.Forms.Ellaza.StormMap
        If Not NamesWantedOn Then
            OtherDisplayedItems.PlaceNames = False
            ThisMap.Refresh()
        Else
            OtherDisplayedItems.PlaceNames = True
            ThisMap.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Adds one polygon per call to a GIS export and finishes the export on the call with
    ''' GISFinished set. The format comes from GISFileToWrite's extension: binary shapefile (.shp
    ''' with .shx, .dbf and a copied .prj), MIF/MID text, or GEN text. PointsInArray is the number
    ''' of vertices. In the shapefile path the ring is closed and oriented first, which gives
    ''' PointsInArray + 1 points.
    ''' </summary>
    Public Sub WriteGISToFile(ByVal PolygonArray() As LatLon, ByVal PointsInArray As Integer, ByVal Tag As String, ByVal GISAppend As Boolean, ByVal GISFinished As Boolean)
        '--this creates a polygon ,,either for mapinfo (none by default as MID/MIF to use if mapinfo), or ESRI shape files (which is default)
        ' This works with GISEXPORT... sub.
        Dim SuccessInteger, FileNew, ShapeType, NumParts, HolderInteger2, HolderInteger3, RecordOffset, SHXLength, HolderValue As Integer
        Dim TotalBytes As Integer
        Dim i As Short
        Dim RtRecordNum As Long
        Dim FilterNumber As Short
        Dim PopulationVersion As Short
        Dim SHXFile As String = ""
        Dim BoundaryFile As String = ""
        Dim DBFFile As String = ""
        Dim ProjectionFile As String = ""
        Dim GISFile As String = ""
        Dim NewName As String = ""
        Dim FieldName As String = ""
        Dim FieldType As String = ""
        Dim HolderByte As Byte
        Dim DateNow As DateTime = Now
        Dim LonHolder, LatHolder As Double
        Dim PointLon As Single
        Dim GISExtent As Extent

        ' These Static values carry positions, record numbers and the running map extent from one
        ' call to the next. They are reset on the first call of an export.
        Static GISRecordNumber As Long
        Static GISContentLengthSHP As Long
        Static GISPositionInFileSHX As Long
        Static GISNumFiles As Integer
        Static GISPositionInFileDBF As Long
        Static MapExtent As Extent
        Static GISPositionInFileSHP As Long

        Try
            ' The first call of an export starts the .shp and .shx records at byte 101 (1-based),
            ' right after the 100-byte headers, and .dbf records at 66.
            GISNumFiles = GISNumFiles + 1
            If (GISNumFiles = 1) Then
                ' The caller's GISAppend is replaced: the first call writes fresh files and every
                ' later call appends.
                GISAppend = False
                GISPositionInFileSHP = 101
                GISRecordNumber = 1
                GISContentLengthSHP = 0
                GISPositionInFileSHX = 101
                GISPositionInFileDBF = 66
            Else
                GISAppend = True
            End If

            '--September 2011,,all states done
            If GISFileToWrite <> "" Then
                ' With GISFileToWrite empty nothing is written, but the call still counts toward
                ' GISNumFiles.
                GISFile = GISFileToWrite
                ' Dropping the last three characters keeps the dot: "out.shp" becomes "out." and
                ' then "out.shx".
                FilterNumber = CShort(Len(GISFile) - 3)
                SHXFile = Left(GISFileToWrite, FilterNumber) & "shx"
                DBFFile = Left(GISFileToWrite, FilterNumber) & "dbf"
                BoundaryFile = Left(GISFileToWrite, FilterNumber) & "mid"
                ProjectionFile = Left(GISFileToWrite, FilterNumber) & "prj"

                ' The format comes from the last four characters, with case. An unlisted extension
                ' writes nothing.
                Select Case Right(GISFile, 4)
                    Case ".shp"
                        If GISNumFiles = 1 Then
                            ' Binary mode does not truncate, so old files are deleted on the first
                            ' call to keep stale bytes from a longer earlier export out of the new
                            ' files.
                            NewName = FileSystem.Dir(GISFile, FileAttribute.Normal)
                            If Not NewName = "" Then 'delete the files first if they already exist while starting over
                                FileSystem.Kill(GISFile)
                            End If
                            NewName = FileSystem.Dir(SHXFile, FileAttribute.Normal)
                            If Not NewName = "" Then 'delete the files first if they already exist while starting over
                                FileSystem.Kill(SHXFile)
                            End If
                            NewName = FileSystem.Dir(DBFFile, FileAttribute.Normal)
                            If Not NewName = "" Then 'delete the files first if they already exist while starting over
                                FileSystem.Kill(DBFFile)
                            End If

                        End If

                        FileSystem.FileOpen(1, GISFile, OpenMode.Binary)
                        FileSystem.FileOpen(2, SHXFile, OpenMode.Binary)
                        FileSystem.FileOpen(3, DBFFile, OpenMode.Binary)

                        ' If the ring tests clockwise, point 0 is copied to the end to close it.
                        ' Otherwise the order is reversed around point 0. With A, B, C and
                        ' PointsInArray 3, the reversed ring is A, C, B, A.
                        If IsClockwise(PolygonArray, PointsInArray) = True Then
                            ReDim Preserve PolygonArray(PointsInArray)
                            PolygonArray(PointsInArray) = PolygonArray(0)
                        Else
                            Dim TempLatLongArray(PointsInArray - 1) As LatLon
                            For i = 0 To (PointsInArray - 1)
                                TempLatLongArray(i) = PolygonArray(i)
                            Next i
                            '--put in the correct form

                            ReDim PolygonArray(PointsInArray)
                            For i = PointsInArray To 1 Step -1
                                PolygonArray(i) = TempLatLongArray(PointsInArray - i)
                            Next i
                            PolygonArray(0) = TempLatLongArray(0)

                            TempLatLongArray = Nothing
                            '--convert to clockwise now
                        End If
                        '--write the Data to the SHP file
                        For i = 0 To (PointsInArray)
                            ' The fixed part of a record ends 56 bytes after its start: 8 bytes of
                            ' header, then type, box, part count, point count and part index.
                            ' After that, each point takes 16 bytes.
                            RtRecordNum = GISPositionInFileSHP + 56 + (16 * i)
                            LonHolder = PolygonArray(i).Lon
                            ' Longitudes over 180 are wrapped and then negated, with two decimals
                            ' kept. 80.456 is written as -80.46, and 190 is written as 170.
                            If LonHolder > 180.0 Then LonHolder = LonHolder - 360
                            LonHolder = CDbl(Format(-LonHolder, "###.00")) 'this is used so that the value is rounded before putting it on the form ### is longitude
                            LatHolder = CDbl(Format(PolygonArray(i).Lat, "##.00")) 'this is used so that the value is rounded before putting it on the form
                            FilePut(1, LonHolder, RtRecordNum)
                            FilePut(1, LatHolder, RtRecordNum + 8)
                        Next i
                        '---now,,, write the SHP info for this record
                        FilePut(1, Swap_32(CInt(GISRecordNumber)), GISPositionInFileSHP)

                        ' The record content length is counted in 2-byte words: 48 fixed bytes
                        ' plus 16 per point, halved. With PointsInArray 4, it is 24 + 40 = 64
                        ' words, or 128 bytes.
                        TotalBytes = 24 + ((PointsInArray + 1) * 8)
                        FilePut(1, Swap_32(TotalBytes), GISPositionInFileSHP + 4)

                        ' The shape type is written without Swap_32, unlike the record number and
                        ' length above it.
                        ShapeType = 5
                        FilePut(1, ShapeType, GISPositionInFileSHP + 8)

                        ' The box covers the closed ring. Its Left and Right come from GetExtent
                        ' and are negated when written.
                        GISExtent = GetExtent(PolygonArray, PointsInArray)
                        LonHolder = GISExtent.Left
                        If LonHolder > 180.0 Then LonHolder = LonHolder - 360
                        LonHolder = CDbl(Format(-LonHolder, "###.00")) 'this is used so that the value is rounded before putting it on the form
                        FilePut(1, LonHolder, GISPositionInFileSHP + 12)

                        LatHolder = CDbl(Format(GISExtent.Bottom, "##.00")) 'this is used so that the value is rounded before putting it on the form
                        FilePut(1, LatHolder, GISPositionInFileSHP + 20)

                        LonHolder = GISExtent.Right
                        If LonHolder > 180.0 Then LonHolder = LonHolder - 360
                        LonHolder = CDbl(Format(-LonHolder, "###.00")) 'this is used so that the value is rounded before putting it on the form
                        FilePut(1, LonHolder, GISPositionInFileSHP + 28)

                        LatHolder = CDbl(Format(GISExtent.Top, "##.00")) 'this is used so that the value is rounded before putting it on the form
                        FilePut(1, LatHolder, GISPositionInFileSHP + 36)

                        ' One part starting at point index 0.
                        NumParts = 1
                        FilePut(1, NumParts, GISPositionInFileSHP + 44) '--if more than one polygon is needed, this code would change

                        HolderInteger2 = PointsInArray + 1
                        FilePut(1, HolderInteger2, GISPositionInFileSHP + 48)

                        HolderInteger3 = 0
                        FilePut(1, HolderInteger3, GISPositionInFileSHP + 52)

                        ' The .shx offset is the record's 0-based byte position in words, so a
                        ' record at byte 101 gets offset 50.
                        RecordOffset = CInt((GISPositionInFileSHP - 1) / 2)
                        FilePut(2, Swap_32(RecordOffset), GISPositionInFileSHX)
                        FilePut(2, Swap_32(TotalBytes), GISPositionInFileSHX + 4)

                        ' The tag is right-aligned in 12 characters, so "A7" gets ten leading
                        ' spaces, and longer tags are cut to 12.
                        NewName = RSet(Trim(Tag), 12)
                        FilePut(3, NewName, GISPositionInFileDBF, False)

                        '---now,,update the variables
                        GISPositionInFileSHP = RtRecordNum + 16
                        GISRecordNumber = GISRecordNumber + 1
                        ' The extra 4 words count this record's 8-byte header.
                        GISContentLengthSHP = GISContentLengthSHP + (TotalBytes + 4)
                        ' The overall extent keeps the largest Left, the smallest Right, the
                        ' smallest Bottom and the largest Top, the same convention GetExtent uses.
                        If GISNumFiles = 1 Then
                            MapExtent.Left = GISExtent.Left
                            MapExtent.Bottom = GISExtent.Bottom
                            MapExtent.Right = GISExtent.Right
                            MapExtent.Top = GISExtent.Top
                        Else
                            If (GISExtent.Left > MapExtent.Left) Then MapExtent.Left = GISExtent.Left
                            If (GISExtent.Bottom < MapExtent.Bottom) Then MapExtent.Bottom = GISExtent.Bottom
                            If (GISExtent.Right < MapExtent.Right) Then MapExtent.Right = GISExtent.Right
                            If (GISExtent.Top > MapExtent.Top) Then MapExtent.Top = GISExtent.Top
                        End If
                        GISPositionInFileSHX = GISPositionInFileSHX + 8
                        GISPositionInFileDBF = GISPositionInFileDBF + 12

                        ' The headers are written only on the last call, because they need the
                        ' final record count, total length and extent.
                        If GISFinished Then
                            'Complete the SHP/SHX File at the end of one instance of writing mulitple shapefile data's
                            SuccessInteger = 9994
                            FilePut(1, Swap_32(SuccessInteger), 1)
                            FilePut(2, Swap_32(SuccessInteger), 1)

                            ' Adding 50 words counts the 100-byte file header. The .shx length is
                            ' 4 words per record plus 50, so three records give 62.
                            GISContentLengthSHP = GISContentLengthSHP + 50
                            FilePut(1, Swap_32(CInt(GISContentLengthSHP)), 25)
                            SHXLength = CInt((GISRecordNumber - 1) * 4 + 50)
                            FilePut(2, Swap_32(SHXLength), 25)

                            FileNew = 1000
                            FilePut(1, FileNew, 29)
                            FilePut(2, FileNew, 29) 'version
                            FilePut(1, ShapeType, 33) 'type of shape (polygon)
                            FilePut(2, ShapeType, 33) 'type of shape (polygon)
                            LonHolder = MapExtent.Left
                            If LonHolder > 180.0 Then LonHolder = LonHolder - 360
                            LonHolder = CDbl(Format(-LonHolder, "###.00")) 'this is used so that the value is rounded before putting it on the form
                            FilePut(1, LonHolder, 37)
                            FilePut(2, LonHolder, 37)
                            LatHolder = CDbl(Format(MapExtent.Bottom, "##.00")) 'this is used so that the value is rounded before putting it on the form
                            FilePut(1, LatHolder, 45)
                            FilePut(2, LatHolder, 45)
                            LonHolder = MapExtent.Right
                            If LonHolder > 180.0 Then LonHolder = LonHolder - 360
                            LonHolder = CDbl(Format(-LonHolder, "###.00")) 'this is used so that the value is rounded before putting it on the form
                            FilePut(1, LonHolder, 53)
                            FilePut(2, LonHolder, 53)
                            LatHolder = CDbl(Format(MapExtent.Top, "##.00")) 'this is used so that the value is rounded before putting it on the form
                            FilePut(1, LatHolder, 61)
                            FilePut(2, LatHolder, 61)

                            FileNew = 3
                            FilePut(3, FileNew, 1)
                            ' The .dbf header stores the year minus 1900, then the month and day
                            ' of the current date. The record count is GISRecordNumber - 1 because
                            ' the counter already points past the last record.
                            PopulationVersion = CShort(Val(Format(DateNow, "yyyy")) - 1900) 'YEAR
                            FilePut(3, PopulationVersion, 2)
                            PopulationVersion = CShort(Val(Format(DateNow, "MM"))) 'MONTH
                            FilePut(3, PopulationVersion, 3)
                            PopulationVersion = CShort(Val(Format(DateNow, "dd"))) 'DAY
                            FilePut(3, PopulationVersion, 4)
                            FilePut(3, GISRecordNumber - 1, 5)
                            HolderValue = 65 'A Character(0-9)
                            FilePut(3, HolderValue, 9)
                            HolderValue = 12 'Allow for int 12 spaces wide
                            FilePut(3, HolderValue, 11)

                            HolderValue = 87
                            FilePut(3, HolderValue, 30)
                            FieldName = "ID"
                            FilePut(3, FieldName, 33, False)
                            FieldType = "N"
                            FilePut(3, FieldType, 44, False)
                            HolderValue = 11
                            FilePut(3, HolderValue, 49)
                            HolderByte = 13
                            FilePut(3, HolderByte, 65)
                            HolderByte = 26 'delete marker
                            ' The marker goes right after the last 12-byte record, so three
                            ' records put it at 66 + 36 = 102.
                            FilePut(3, HolderByte, CLng(66 + ((GISRecordNumber - 1) * 12)))

                        End If
                        '---finally,, close the files
                        FileSystem.FileClose()

                        ' A projection file chosen by DefaultBasin is copied next to the shapefile
                        ' under the same base name.
                        Select Case DefaultBasin
                            Case 0, StormBasin.Atlantic
                                GISFile = Folders.HurrevacAppDataDirectory & "\NHC.prj"
                            Case StormBasin.EastPac
                                GISFile = Folders.HurrevacAppDataDirectory & "\NHC.prj"
                            Case StormBasin.CentPac
                                GISFile = Folders.HurrevacAppDataDirectory & "\CPHC.prj"
                            Case StormBasin.SouthPac
                                GISFile = Folders.HurrevacAppDataDirectory & "\JTWC.prj"
                            Case StormBasin.WestPac
                                GISFile = Folders.HurrevacAppDataDirectory & "\JTWC.prj"
                        End Select

                        FileSystem.FileCopy(GISFile, ProjectionFile)
                    Case ".mif"
                        ' After the first call, both MIF files are appended to. The header lines
                        ' are written only when the files are new.
                        If GISAppend Then
                            FileSystem.FileOpen(1, GISFile, OpenMode.Append)
                            FileSystem.FileOpen(2, BoundaryFile, OpenMode.Append)
                        Else
                            FileSystem.FileOpen(1, GISFile, OpenMode.Output)
                            FileSystem.FileOpen(2, BoundaryFile, OpenMode.Output)
                            PrintLine(1, "version 700")
                            PrintLine(1, "Charset ""WindowsLatin1""")
                            PrintLine(1, "Delimiter "",""")
                            PrintLine(1, "CoordSys Earth Projection 1, 0")
                            PrintLine(1, "Columns 1")
                            PrintLine(1, "  Id Decimal(11, 0)")
                            PrintLine(1, "Data")
                        End If
                        PrintLine(1, "Region 1")
                        ' The point count goes before the points. Only points 0 to PointsInArray -
                        ' 1 are written, and the ring is not closed here.
                        PrintLine(1, "  " & PointsInArray)
                        For i = 0 To (PointsInArray - 1)
                            PointLon = PolygonArray(i).Lon
                            If PointLon > 180.0 Then PointLon = PointLon - 360 'no 002E is NOT the eastern hemisphere.
                            PrintLine(1, Format(-PointLon, "###.00") & " " & Format(PolygonArray(i).Lat, "##.00")) ' ### is longitude
                        Next i
                        ' Each region gets one MID line, so line n of the MID file belongs to
                        ' region n of the MIF file.
                        PrintLine(2, Tag)
                        FileSystem.FileClose()
                    Case ".gen"
                        If GISAppend Then
                            FileSystem.FileOpen(1, GISFile, OpenMode.Append)
                        Else
                            FileSystem.FileOpen(1, GISFile, OpenMode.Output)
                        End If
                        ' Each GEN polygon is the tag, its points and an "END" line. The finishing
                        ' call adds one more "END" to close the file.
                        PrintLine(1, Tag & " AUTO")
                        For i = 0 To PointsInArray - 1
                            PointLon = PolygonArray(i).Lon
                            If PointLon > 180.0 Then PointLon = PointLon - 360 'no 002E is NOT the eastern hemisphere.
                            PrintLine(1, Format(-PointLon, "###.00") & "," & Format(PolygonArray(i).Lat, "##.00")) ' ### is longitude
                        Next i
                        PrintLine(1, "END")
                        If GISFinished Then
                            PrintLine(1, "END")
                            FileSystem.FileClose()
                        Else
                            FileSystem.FileClose()
                        End If
                End Select
            End If

            ' A finished export clears the target and the counter, so the next call starts a new
            ' export.
            If GISFinished Then
                GISExportFieldType = 0
                GISFileToWrite = ""
                GISNumFiles = 0
            End If

        Catch ex As System.Exception
            ' On any error the same state is cleared and every open file is closed, so a later
            ' export does not continue at stale positions.
            FileSystem.FileClose()
            GISExportFieldType = 0
            GISFileToWrite = ""
            GISNumFiles = 0
            TimedAlert("There was an error generated in WriteGISToFile: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sums (next Lon - this Lon) * (next Lat + this Lat) / 2 over the closed ring and reports True
    ''' for a negative total. For the square (0,0), (1,0), (1,1), (0,1) in lon,lat order, only the
    ''' third edge adds anything, (0 - 1) * (1 + 1) / 2 = -1, so the result is True. ReDim Preserve
    ''' gives the parameter a new, longer array, so the caller's array is not changed.
    ''' </summary>
    Private Function IsClockwise(ByVal ShapeArray() As LatLon, ByVal PointsInArray As Integer) As Boolean
        ReDim Preserve ShapeArray(PointsInArray)

        ShapeArray(PointsInArray) = ShapeArray(0)
        Dim Total As Single
        Dim i As Short

        For i = 0 To (PointsInArray - 1)
            Total = Total + ((ShapeArray(i + 1).Lon - ShapeArray(i).Lon) * (ShapeArray(i + 1).Lat + ShapeArray(i).Lat)) / 2

        Next i

        '--if total is negative, it is clockwise
        If Total < 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Finds the first node, up to three levels deep, whose trimmed lowercase text equals
    ''' LookForText, and sets its checkbox or radio state. LookForText must already be lowercase to
    ''' match. A parent's own text is tested before its children, and an earlier sibling's subtree
    ''' before later siblings.
    ''' </summary>
    Private Sub SetThisNode(ByVal Tree As Syncfusion.Windows.Forms.Tools.TreeViewAdv, ByVal LookForText As String, ByVal ControlType As String, ByVal SettingType As String)
        '--Example - SetThisNode(ActiveTreeView, "First Advisory to plot", "radiobutton", "on")
        '--Now we want to find the radio button which is "First Advisory Plot" and set it to ON

        Dim TestTree As Syncfusion.Windows.Forms.Tools.TreeViewAdv = Tree
        Dim CountNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = Nothing ' default tree node
        Dim CountNode2 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = Nothing ' default tree node
        Dim CountNode3 As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = Nothing ' default tree node
        Dim FoundMatch As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = Nothing ' default tree node
        Dim NowNodeValue As String = "" ' current setting for a NODE
        ' Painting of the two trees named here is suspended during the search. EndUpdate runs
        ' after the Try block, so each BeginUpdate is matched even if the search throws.
        My.Forms.Ellaza.ActiveTreeView.BeginUpdate()
        My.Forms.Ellaza.ActiveSettingsTreeView.BeginUpdate()
        Try
            For Each CountNode In TestTree.Nodes
                NowNodeValue = LCase(Trim((CountNode).Text)) ' checks if current node is the node to set
                If NowNodeValue = LookForText Then
                    FoundMatch = CountNode
                    Exit For
                End If
                If CountNode.HasChildren Then
                    For Each CountNode2 In (CountNode).Nodes
                        NowNodeValue = LCase(Trim((CountNode2).Text)) ' checks if current node is the node to set
                        If NowNodeValue = LookForText Then
                            FoundMatch = CountNode2
                            Exit For
                        End If

                        If CountNode2.HasChildren Then
                            For Each CountNode3 In (CountNode2).Nodes
                                NowNodeValue = LCase(Trim((CountNode3).Text)) ' checks if current node is the node to set
                                If NowNodeValue = LookForText Then
                                    FoundMatch = CountNode3
                                    Exit For
                                End If
                            Next
                            ' A match found at a deeper level also ends the outer loops.
                            If FoundMatch IsNot Nothing Then Exit For
                        End If
                    Next
                    If FoundMatch IsNot Nothing Then Exit For
                End If
            Next CountNode

            If FoundMatch IsNot Nothing Then
                If ControlType = "checkbox" Then
                    If SettingType = "on" Then
                        ' A checkbox is changed only when its state differs from the requested
                        ' one.
                        If Not FoundMatch.Checked Then FoundMatch.Checked = True
                    Else
                        If FoundMatch.Checked Then FoundMatch.Checked = False
                    End If
                End If
                If ControlType = "radiobutton" Then
                    If SettingType = "on" Then
                        If Not FoundMatch.Optioned Then FoundMatch.Optioned = True
                    Else
                        ' Turning a radio item off sets Optioned to False even when it is already
                        ' off.
                        FoundMatch.Optioned = False
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        My.Forms.Ellaza.ActiveTreeView.EndUpdate()
        My.Forms.Ellaza.ActiveSettingsTreeView.EndUpdate()
    End Sub
End Module
