Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Drawing.Drawing2D

Partial Module mod_ReportsGraph

    Private Sub InsertTimeLine(ByVal Row As Short, ByVal TargetGrid As DataGridView, ByVal t As Short)
        ' Insert time line into local or All Areas Grid

        Dim s, LeftHalf, Temp As String
        Dim Loc, Loc2 As Short
        Dim StartChar, StartChar2, StoppingPoint As Short
        Dim MaxColWidthPercent As Single

        Row = Row + 1

        ' Row 0 already exists in the grid, so a new row is added only for later timelines.
        If Row > 0 Then TargetGrid.Rows.Add("")

        Loc = 0
        LeftHalf = " " & Left(LTrim(UserSetupSetting.TimeLines(t).StormEvent), 4)

        If LeftHalf = " Evac" Then LeftHalf = " Decision"

        If UserSetupSetting.TimeLines(t).Offset > 0 Then
            ' Str puts a leading space before a positive number, so this reads "+ 12hrs". A
            ' negative offset brings its own minus sign.
            LeftHalf = LeftHalf & " +" & Str(UserSetupSetting.TimeLines(t).Offset) & "hrs -->"
        Else
            LeftHalf = LeftHalf & Str(UserSetupSetting.TimeLines(t).Offset) & "hrs -->"

        End If

        TargetGrid.Rows(Row).DefaultCellStyle.ForeColor = Color.Black
        TargetGrid.Rows(Row).DefaultCellStyle.BackColor = Color.White

        TargetGrid.Rows(Row).Cells(Loc).Value = LeftHalf
        s = Trim(UserSetupSetting.TimeLines(t).Action)
        StartChar = CShort(Len(s))
        Temp = LCase(s)  ' convert string to lower case so that it is easier to code
        Loc2 = 1
        Do

            ' Cell width as a percent of grid width, plus 2, is used as the character limit per
            ' cell. A 150 px cell in a 600 px grid allows 27 characters.
            MaxColWidthPercent = CInt(TargetGrid.Rows(Row).Cells(Loc).Size.Width / TargetGrid.Width * 100) + 2

            ' A trailing space makes the final word end in a break point the scan can find.
            If Right(Temp, 1) <> " " Then Temp = Temp & " "

            If Len(Temp) > MaxColWidthPercent Then
                ' Remainder of the string does not fit in a single cell, parse out parts that do fit.
                StartChar2 = 0
                For StoppingPoint = 1 To Len(Temp)

                    If Mid(Temp, StoppingPoint, 1) = " " Then
                        LeftHalf = Left(Temp, StoppingPoint)
                        If Len(LeftHalf) > MaxColWidthPercent Then
                            ' When even the first word is over the limit, the cell takes that whole word.
                            If StartChar2 = 0 Then StartChar2 = StoppingPoint
                            s = Left(Temp, StartChar2)
                            TargetGrid.Rows(Row).Cells(Loc2).Value = s
                            Temp = Right(Temp, Len(Temp) - StartChar2)

                            Exit For
                        Else
                            StartChar2 = StoppingPoint
                        End If
                    End If

                Next StoppingPoint
            Else
                Exit Do
            End If

            Loc2 = Loc2 + 1
            ' Only columns 1 to 7 receive action text. Text still left after column 7 is not
            ' written.
            If Loc2 > 7 Then Exit Sub

        Loop

        ' This adds rest of the string when the rest of the string fits within a cell
        TargetGrid.Rows(Row).Cells(Loc2).Value = Temp

    End Sub

    Private Sub IsInFloodPolygon()
        ' Assign storm relative hurricane/tropical storm force flood potential category to county

        Dim AreaCat As Short
        Dim Point As Short
        Dim Area As Short                             ' loop counter
        Dim J As Short                              ' Loop Counter
        Dim K As Short                              ' Loop Counter
        Dim FirstPoint As Short                       ' Index of first point in polygon
        Dim NumPoints As Long                         ' Number of points in polygon
        Dim PolyReg As Region = Nothing               ' Polygon region object used to test is point is in polygon
        Dim RegPath As Drawing2D.GraphicsPath = Nothing  ' Polygon graphics path    used to define region
        Dim Pt1 As PointF                          ' Storage for point for drawing polygon
        Dim Pt2 As PointF                          ' Storage for point for drawing polygon
        Dim Mult As Short                          '  Scaling factor for polygon region
        Dim CountyName As String

        My.Forms.Ellaza.WaitCursorOn()

        Try

            For J = 1 To NumOutlookPolygons

                ' Points of all polygons sit end to end in FloodOutlookData starting at index 1.
                ' Each polygon starts after the points of the ones before it.
                FirstPoint = FirstPoint + NumPointsInOutlookPolygon(J - 1)
                If J <= 1 Then FirstPoint = 1
                NumPoints = NumPointsInOutlookPolygon(J)

                ' Create polygon object
                RegPath = New GraphicsPath
                Pt1 = New PointF
                Pt2 = New PointF

                Mult = 100

                ' Add a line for each pair of polygon points
                For Point = FirstPoint + 1 To FirstPoint + NumPoints - 1
                    ' The polygon and the county test points below must use the same negated, ×100
                    ' coordinates or the containment test is meaningless.
                    Pt1.X = -FloodOutlookData(Point - 1).Lon * Mult   'X-coordinate'
                    Pt1.Y = FloodOutlookData(Point - 1).Lat * Mult    'Y-coordinate'
                    Pt2.X = -FloodOutlookData(Point).Lon * Mult       'X-coordinate'
                    Pt2.Y = FloodOutlookData(Point).Lat * Mult        'Y-coordinate'
                    RegPath.AddLine(Pt1, Pt2)
                Next Point

                ' Define polygon region with polygon object
                RegPath.CloseFigure()
                PolyReg = New Region(RegPath)
                CountyName = ""

                ' Check which counties have points inside this polygon.

                For Area = 0 To NumCountiesWithWindsComputed - 1

                    ' Each county has five test points, and any one inside the polygon is enough.
                    For K = 0 To 4
                        If PolyReg.IsVisible(-EdgeCoordsArray(Area).Lon(K) * Mult, EdgeCoordsArray(Area).Lat(K) * Mult) Then
                            AreaCat = FloodOutlookType(J)
                            ' Categories only ever rise here, and the date moves with the
                            ' category. On a tie, the earlier polygon's date is kept.
                            If AreaCat > EdgeCoordsArray(Area).FloodOutlookCat Then
                                ' Set this county's category to the category of the polygon if that category is higher
                                EdgeCoordsArray(Area).FloodOutlookCat = AreaCat
                                EdgeCoordsArray(Area).FloodOutlookDate = FloodOutlookDate(J)
                                CountyName = EdgeCoordsArray(Area).CountyName     ' used for debugging only
                            End If
                        End If
                    Next K

                Next Area

                PolyReg.Dispose()
                RegPath.Dispose()

            Next J

        Catch ex As Exception
            MsgBox("Flood outlook categories could not be fully assigned: " & ex.Message, MsgBoxStyle.Exclamation)
        End Try

        My.Forms.Ellaza.WaitCursorOff()

    End Sub

    Private Function LatLonDistance(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double, Optional ByVal unit As Char = "M"c) As Double
        ' Find distance between two lat/lon values based on the center of the earth

        Dim theta As Double
        Dim dist As Double

        theta = lon1 - lon2
        dist = System.Math.Sin(deg2rad(lat1)) * System.Math.Sin(deg2rad(lat2)) + System.Math.Cos(deg2rad(lat1)) * System.Math.Cos(deg2rad(lat2)) * System.Math.Cos(deg2rad(theta))
        dist = System.Math.Acos(dist)
        dist = rad2deg(dist)
        ' Degrees of arc × 60 gives nautical miles, and × 1.1515 turns them into statute miles.
        ' One degree is about 69.09 miles.
        dist = dist * 60 * 1.1515

        ' Any unit other than K or N returns statute miles.
        If unit = "K"c Then
            dist = dist * 1.609344
        ElseIf unit = "N"c Then
            dist = dist * 0.8684
        End If

        Return dist

    End Function

    Private Function rad2deg(ByVal rad As Double) As Double
        ' radians to decimal degrees

        Return (rad / System.Math.PI * 180.0)

    End Function

    Private Function ReportTabText() As String

        ' Use report name to return name to be used for tab button te  used to display graph

        Dim LocationText As String
        ' Names are matched after trimming and lower-casing. Unknown names fall to "Report".
        Dim ReportNameLower As String = CurrentReportName.Trim.ToLower

        Select Case ReportNameLower

            Case "closest approach of storm center"
                Return "Closest Approach"

            Case "error swath affected areas"
                Return "Error Swath"

            Case "evacuation timing all affected areas"
                Return "Evac Timing All"

            Case "evacuation timing local areas"
                Return "Evac Timing Local"

            Case "evacuation timing single location"
                ' A negative index means no location is chosen, so the tab has no place name.
                If ChosenEvacLocation < 0 Then
                    Return "Evac Timing"
                Else
                    Return ("Evac Timing (" + RTrim(EvacScenario(ChosenEvacLocation).CountyName.Trim) + ", " + EvacScenario(ChosenEvacLocation).StateAbbrev.Trim + ")")
                End If

            Case "facility timing details"
                Return "Facility Timing"

            Case "flood outlook for all affected areas"
                Return "Flood Outlook"

            Case "rainfall for all affected areas"
                Return "Rainfall"

            Case "risk profile for fl"
                Return "Risk Profile FL"

            Case "risk profile for ny"
                Return "Risk Profile NY"

            Case "risk profile for va"
                Return "Risk Profile VA"

            Case "storm statistics"
                Return "Storm Stats"

            Case "storm statistics graph"
                Return "Storm Stats Graph"

            Case "wind decay affected areas"
                Return "Wind Decay"

            Case "wind probabilities all affected areas"
                Return "Wind Probs All"

            Case "wind probabilities local areas"
                Return "Wind Probs Local Areas"

            Case "wind probabilities single location"
                If SelectedCounty < 0 Then
                    Return "Wind Prob"
                Else
                    Return ("Wind Probs (" + RTrim(EdgeCoordsArray(SelectedCounty).CountyName) + ", " + State(EdgeCoordsArray(SelectedCounty).StateNumber).Abbrev + ")")
                End If

            Case "wind probabilities single location graph"
                Return "Wind Prob Graph"

            Case "wind timing all affected areas"
                Return "Wind Timing All"

            Case "wind timing for local areas only"
                Return "Wind Timing Local"

            Case "wind timing for single location"
                If SelectedCounty < 0 Then
                    Return "Wind Timing"
                Else
                    Return ("Wind Timing (" + RTrim(EdgeCoordsArray(SelectedCounty).CountyName) + ", " + State(EdgeCoordsArray(SelectedCounty).StateNumber).Abbrev + ")")
                End If

            Case "wind timing for single location latlon"
                ' Longitudes below -180 are shown as east by adding 360, so -190 reads 170.00E.
                ' Otherwise -80.5 reads 80.50W.
                If SelectedLocation.Lon < -180 Then
                    LocationText = Format(SelectedLocation.Lat, "##0.00") + "N  " + Format(360.0F + SelectedLocation.Lon, "##0.00") + "E"
                Else
                    LocationText = Format(SelectedLocation.Lat, "##0.00") + "N  " + Format(Math.Abs(SelectedLocation.Lon), "##0.00") + "W"
                End If
                Return ("Wind Timing: " + LocationText)

            Case Else
                Return "Report"

        End Select

    End Function

    Private Function WindProbsFileDate(ByVal path As String) As Date
        ' returns the date of the selected probabilities file or, if no file specified (first run), the latest file
        ' Assumes latest file has same date as release date/time of bulleting.

        Dim FileName() As String
        Dim Files1() As String
        Dim Files2() As String
        Dim ProbsDate As Date

        If path.Trim.Length = 0 Then
            Files1 = Directory.GetFiles(Folders.WindProbabilitiesDirectory & "\latest")
            Array.Sort(Files1)
            ' The newest issue in "latest" is used (the names sort by issue time). With no file, path
            ' stays empty and the default Date is returned.
            If Files1.Length > 0 Then
                path = Files1.Last
            End If
        End If

        Files2 = path.Split("\")
        ' The path must contain a backslash, or no date is read.
        If Files2.Length > 1 Then

            FileName = Files2(Files2.Length - 1).Split(".")
            If FileName.Length >= 2 Then
                If IsNumeric(FileName(1)) Then
                    ' The second dot-separated part of the file name holds the date: digits 1-4
                    ' year, 5-6 month, 7-8 day, 9-10 hour.
                    ProbsDate = New Date(CInt(FileName(1).Substring(0, 4)), _
                                        CInt(FileName(1).Substring(4, 2)), _
                                        CInt(FileName(1).Substring(6, 2)))

                    ProbsDate = ProbsDate.AddHours(CInt(FileName(1).Substring(8, 2)))
                End If
            End If
        End If

        ' When the name does not match, this is the default Date, midnight of 1 January year 1.
        Return ProbsDate

    End Function

End Module
