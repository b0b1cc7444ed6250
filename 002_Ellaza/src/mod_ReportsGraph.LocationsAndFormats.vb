' Builds a one-county chart of tropical wind probabilities at 34, 50 and 64 kt, and holds the
' location and text helpers that reporting relies on. For the chart, wind projections are loaded
' for each threshold and each forecast period is interpolated around the county. The highest
' rounded probability at the county's coordinates is taken for each period, and the per-period
' increases are plotted on the chart area "WP". Other helpers match forecast points to a county's
' five edge coordinates within a degree tolerance, tag counties with a MEOW category by region hit
' test, and collect per-county maximum probabilities keyed "ID, Name". The rest format hour ranges
' and compute great-circle distances.
Imports System.Collections.ObjectModel
Imports System.Math
Imports System.Windows.Forms.DataVisualization.Charting
Imports ThinkGeo.MapSuite.Core

Partial Module mod_ReportsGraph

#Region "locations"

    ''' <summary>
    ''' The county argument indexes EdgeCoordsArray, and its FIPS code selects the coordinate set.
    ''' The chart passed in must already contain a chart area named "WP", because every axis and
    ''' series setting below looks that area up by name.
    ''' </summary>
    Private Sub ComputeWindProbabilitesSingleLocationGraph(ByVal county As Integer, ByVal theGraph As Chart)

        Dim adv34Points As New Collection(Of KeyValuePair(Of PointShape, Double))
        Dim adv50Points As New Collection(Of KeyValuePair(Of PointShape, Double))
        Dim adv64Points As New Collection(Of KeyValuePair(Of PointShape, Double))
        Dim cdt As DateTime
        Dim ccData As New CountyCoordinatesCollection
        Dim interpVals As Dictionary(Of String, Double)
        Dim rqstCnty = ccData.GetCountyPoints(EdgeCoordsArray(county).CountyFIPS)

        ' An unknown FIPS code ends the method before the chart is touched, so no legend or series
        ' is added.
        If rqstCnty Is Nothing Then Exit Sub
        Dim windProbsDir As String
        windProbsDir = A_PublicSubs.windProbsDir
        If A_PublicSubs.archiveWindProbs Then
            windProbsDir = A_PublicSubs.windProbsDirArchive
        End If

        Dim projTs() As Dictionary(Of PointShape, Double)
        Dim projTS64Thresh() As Dictionary(Of PointShape, Double)
        Dim projTsH() As Dictionary(Of PointShape, Double)

        ' An empty directory, or one whose path contains "\latest\" in any letter case, uses the
        ' loader overload without a path. Any other directory is read from its Latest_34k,
        ' Latest_50k and Latest_64k csv files, limited to the requested county.
        If windProbsDir.Trim.Length = 0 OrElse windProbsDir.ToLower.Contains("\latest\") Then
            projTs = Storm.LoadWindProjections(NHCProduct.WindStrenghKts.TropicalStorm, False, -1)
            projTS64Thresh = Storm.LoadWindProjections(NHCProduct.WindStrenghKts.StrongTropicalStorm, False, -1)
            projTsH = Storm.LoadWindProjections(NHCProduct.WindStrenghKts.Hurricane, False, -1)
        Else
            projTs = Storm.LoadWindProjections(windProbsDir + "\Latest_34k.csv", NHCProduct.WindStrenghKts.TropicalStorm, False, -1, rqstCnty)
            projTS64Thresh = Storm.LoadWindProjections(windProbsDir + "\Latest_50k.csv", NHCProduct.WindStrenghKts.StrongTropicalStorm, False, -1, rqstCnty)
            projTsH = Storm.LoadWindProjections(windProbsDir + "\Latest_64k.csv", NHCProduct.WindStrenghKts.Hurricane, False, -1, rqstCnty)
        End If

        ' One pass per forecast period. An entry is appended even when nothing matches, as a
        ' default pair with value 0. This keeps index i in all three lists pointing at the same
        ' period, which the plotting loop relies on.
        For i = 0 To projTs.Length - 1
            interpVals = New Dictionary(Of String, Double)
            Dim interplVals = Storm.InterpolateWindProjectionsForReports(projTs(i), 5, 0.1D, rqstCnty)
            Dim theItem As KeyValuePair(Of PointShape, Double)
            For Each intrlPts As KeyValuePair(Of PointShape, Double) In interplVals
                ' Keys are "Y X", latitude first, to match the coordinate strings that the county
                ' lookup compares against. For example, a point with Y 25.7 and X -80.1 becomes
                ' "25.7 -80.1". If two interpolated points share a key, the first value wins.
                If Not interpVals.ContainsKey(intrlPts.Key.Y.ToString + " " + intrlPts.Key.X.ToString) Then interpVals.Add(intrlPts.Key.Y.ToString + " " + intrlPts.Key.X.ToString, intrlPts.Value)
            Next

            theItem = FindClosestWindProbForecastPointRounded(rqstCnty, interpVals)
            adv34Points.Add(theItem)
        Next

        ' Same steps as the 34 kt pass, for the 50 kt projections.
        For i = 0 To projTS64Thresh.Length - 1
            interpVals = New Dictionary(Of String, Double)
            Dim interplVals = Storm.InterpolateWindProjectionsForReports(projTS64Thresh(i), 5, 0.1D, rqstCnty)
            Dim theItem As KeyValuePair(Of PointShape, Double)
            For Each intrlPts As KeyValuePair(Of PointShape, Double) In interplVals
                If Not interpVals.ContainsKey(intrlPts.Key.Y.ToString + " " + intrlPts.Key.X.ToString) Then interpVals.Add(intrlPts.Key.Y.ToString + " " + intrlPts.Key.X.ToString, intrlPts.Value)
            Next

            theItem = FindClosestWindProbForecastPointRounded(rqstCnty, interpVals)
            adv50Points.Add(theItem)
        Next

        ' Same steps again, for the 64 kt projections.
        For i = 0 To projTsH.Length - 1
            interpVals = New Dictionary(Of String, Double)
            Dim interplVals = Storm.InterpolateWindProjectionsForReports(projTsH(i), 5, 0.1D, rqstCnty)
            Dim theItem As KeyValuePair(Of PointShape, Double)
            For Each intrlPts As KeyValuePair(Of PointShape, Double) In interplVals
                If Not interpVals.ContainsKey(intrlPts.Key.Y.ToString + " " + intrlPts.Key.X.ToString) Then interpVals.Add(intrlPts.Key.Y.ToString + " " + intrlPts.Key.X.ToString, intrlPts.Value)
            Next

            theItem = FindClosestWindProbForecastPointRounded(rqstCnty, interpVals)
            adv64Points.Add(theItem)
        Next

        Dim legend As New Legend
        legend.Name = "wpLegend"
        legend.BackColor = Color.White
        legend.BorderColor = Color.Black
        ' ElementPosition values are percentages of the chart: the legend sits 60% across and 15%
        ' down, and is 20% wide and 15% tall.
        legend.Position = New ElementPosition(60, 15, 20, 15)
        theGraph.Legends.Add(legend)

        theGraph.ChartAreas("WP").AxisX.Title = String.Empty
        theGraph.ChartAreas("WP").AxisX.IsLogarithmic = False
        theGraph.ChartAreas("WP").AxisX.LabelStyle.Angle = 45
        ' Points come every 6 hours, so an interval of 4 labels roughly one point per day.
        theGraph.ChartAreas("WP").AxisX.Interval = 4

        theGraph.ChartAreas("WP").AxisY.Title = "Probability of Winds (percent chance)"
        theGraph.ChartAreas("WP").AxisY.IsLogarithmic = False
        theGraph.ChartAreas("WP").AxisY.IsStartedFromZero = True
        theGraph.ChartAreas("WP").AxisY.Maximum = 100
        theGraph.ChartAreas("WP").AxisY.LabelStyle.Format = "{##0}%"

        theGraph.Series.Add("WindProbs34")
        theGraph.Series("WindProbs34").ChartType = SeriesChartType.Line
        theGraph.Series("WindProbs34").ChartArea = "WP"
        theGraph.Series("WindProbs34").MarkerColor = Color.Blue
        theGraph.Series("WindProbs34").BorderWidth = 5
        theGraph.Series("WindProbs34").LegendText = "34 kt/39 mph Winds"

        theGraph.Series.Add("WindProbs50")
        theGraph.Series("WindProbs50").ChartType = SeriesChartType.Line
        theGraph.Series("WindProbs50").ChartArea = "WP"
        theGraph.Series("WindProbs50").MarkerColor = Color.Gold
        theGraph.Series("WindProbs50").BorderWidth = 5
        theGraph.Series("WindProbs50").LegendText = "50 kt/58 mph Winds"

        theGraph.Series.Add("WindProbs64")
        theGraph.Series("WindProbs64").ChartType = SeriesChartType.Line
        theGraph.Series("WindProbs64").LegendText = "64 kt/74 mph Winds"
        theGraph.Series("WindProbs64").ChartArea = "WP"
        theGraph.Series("WindProbs64").MarkerColor = Color.Red
        theGraph.Series("WindProbs64").BorderWidth = 5

        Dim pre34Hour As Decimal
        Dim pre50Hour As Decimal
        Dim pre64Hour As Decimal
        Dim forecHr As DateTime

        ' There are 20 periods of 6 hours, i.e. 120 hours. When the 34 kt list is not empty, each
        ' of the three lists is expected to hold at least 20 entries, because Item(i) is read for
        ' every i.
        For i = 0 To 19 'to 5 Day
            If adv34Points.Count = 0 Then Exit For
            cdt = WindProbsFileDate(windProbsDir)
            ' The forecast hour is the file time in local time plus (i+1)×6 hours: i=0 gives +6 h
            ' and i=19 gives +120 h.
            forecHr = cdt.ToLocalTime.AddHours((i + 1) * 6)

            Dim cPts As KeyValuePair(Of PointShape, Double) = adv34Points.Item(i)
            ' The loaded probabilities are plotted as the increase over the previous period, so
            ' each point shows only that period's share. With 34 kt values of 10 then 25, the
            ' points are 10 then 15. The pre variables start at 0, so the first point is the raw
            ' value.
            If IsNumeric(cPts.Value) Then theGraph.Series("WindProbs34").Points.AddXY(forecHr.Month.ToString + "/" + forecHr.Day.ToString + " " + forecHr.ToShortTimeString, CType(adv34Points.Item(i).Value - pre34Hour, Double))
            cPts = adv50Points.Item(i)
            If IsNumeric(cPts.Value) Then theGraph.Series("WindProbs50").Points.AddXY(forecHr.Month.ToString + "/" + forecHr.Day.ToString + " " + forecHr.ToShortTimeString, CType(adv50Points.Item(i).Value - pre50Hour, Double))
            cPts = adv64Points.Item(i)
            If IsNumeric(cPts.Value) Then theGraph.Series("WindProbs64").Points.AddXY(forecHr.Month.ToString + "/" + forecHr.Day.ToString + " " + forecHr.ToShortTimeString, CType(adv64Points.Item(i).Value - pre64Hour, Double))

            cPts = adv34Points.Item(i)
            ' The current values are saved so the next period can subtract them.
            pre34Hour = CType(cPts.Value, Decimal)
            cPts = adv50Points.Item(i)
            pre50Hour = CType(cPts.Value, Decimal)
            cPts = adv64Points.Item(i)
            pre64Hour = CType(cPts.Value, Decimal)
        Next
    End Sub

    ''' <summary>
    ''' Event handler; the sender is expected to be a DataGridView, whose columns are then fitted to
    ''' their contents.
    ''' </summary>
    Private Sub AutoSizeColumns(ByVal sender As Object, ByVal e As EventArgs)
        Dim datagrid As DataGridView = sender
        datagrid.AutoResizeColumns()
    End Sub

    ''' <summary>
    ''' Any exception is swallowed, and Lat and Lon keep whatever the caller passed in. In a loop,
    ''' that means a failed read silently reuses the previous point's coordinates.
    ''' </summary>
    Private Sub CountyBoundaries(ByVal county As Short, ByVal pointnum As Short, ByRef Lat As Single, ByRef Lon As Single)
        Try
            Lat = EdgeCoordsArray(county).Lat(pointnum)
            Lon = EdgeCoordsArray(county).Lon(pointnum)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checks the county's five edge points against the forecast points within 0.5 degrees and
    ''' returns the pair with the highest probability. It stops early at 100. It returns a default
    ''' pair when the county is degenerate or nothing falls within range.
    ''' </summary>
    Private Function FindClosestWindProbForecastPoint(ByVal county As Integer, ByVal probPoints As Dictionary(Of PointShape, Double)) As KeyValuePair(Of PointShape, Double)
        Dim Lat As Single
        Dim Lon As Single
        Dim emptyResult As New KeyValuePair(Of PointShape, Double)
        Dim closestKvp As New KeyValuePair(Of PointShape, Double)
        Dim closestProb As Decimal = -9999
        Dim pointnum As Short
        ' Index 0 holds longitude and index 1 holds latitude.
        Dim LatLon(0 To 2 - 1) As Decimal

        'check for same point
        Dim timessame As Integer = 0
        Dim firstLat As Decimal
        Dim firstLon As Decimal
        For pointnum = 0 To 4
            CountyBoundaries(county, pointnum, Lat, Lon)
            LatLon(1) = Lat
            LatLon(0) = Lon
            If pointnum = 0 Then
                timessame = 0
                firstLon = LatLon(0)
                firstLat = LatLon(1)
            Else
                If firstLon = LatLon(0) And firstLat = LatLon(1) Then
                    timessame = timessame + 1
                End If
            End If
        Next

        ' A count of 4 means edge points 1 to 4 all equal point 0, so the county is a single point
        ' and no match is attempted.
        If timessame = 4 Then Return emptyResult

        For Each keyVal As KeyValuePair(Of PointShape, Double) In probPoints
            ' Positive longitudes are shifted by -360 into negative western-hemisphere form before
            ' comparing.
            If keyVal.Key.X > 0 Then
                keyVal.Key.X = keyVal.Key.X - 360
            End If
        Next

        For pointnum = 0 To 4
            CountyBoundaries(county, pointnum, Lat, Lon)
            LatLon(1) = Lat
            LatLon(0) = Lon
            For Each Coords As KeyValuePair(Of PointShape, Double) In probPoints
                ' Absolute values are compared, so the sign convention does not matter. For
                ' example, an edge point at -80.2, 25.8 matches a forecast point at -80.6, 25.4,
                ' since both differences are 0.4.
                If Abs(Abs(Coords.Key.X) - Abs(LatLon(0))) <= 0.5 AndAlso Abs(Abs(Coords.Key.Y) - Abs(LatLon(1))) <= 0.5 Then
                    If Coords.Value > closestProb Then
                        closestKvp = Coords
                        closestProb = Coords.Value
                    End If
                    'exact match found, no sense processing more
                    If closestProb = 100 Then
                        Return closestKvp
                    End If
                End If
            Next
        Next
        Return closestKvp
    End Function

    ''' <summary>
    ''' Looks up each of the county's "lat lon" strings exactly and keeps the largest value. The
    ''' stored value is rounded, and later raw values are compared against that rounded value. Both
    ''' no match and a best value of 0 return a default pair.
    ''' </summary>
    Private Function FindClosestWindProbForecastPointRounded(ByVal ccData As CountyCoordinates, ByVal probPoints As Dictionary(Of String, Double)) As KeyValuePair(Of PointShape, Double)
        Dim closest As New KeyValuePair(Of String, Double)("", 0)
        For Each CoordString As String In ccData.Coordinates
            If probPoints.ContainsKey(CoordString) Then
                If probPoints(CoordString) > closest.Value Then
                    ' Math.Round uses banker's rounding, so 12.5 becomes 12 and 13.5 becomes 14.
                    closest = New KeyValuePair(Of String, Double)(CoordString, Round(probPoints(CoordString)))
                End If
            End If
        Next
        If closest.Value > 0 Then
            Dim coordinates = closest.Key.Split(" ".ToCharArray)
            ' The key is split back into latitude (part 0) and longitude (part 1). The point is
            ' built as X = longitude, Y = latitude.
            Dim point = New PointShape(coordinates(1), coordinates(0))
            Return New KeyValuePair(Of PointShape, Double)(point, closest.Value)
        Else
            Return New KeyValuePair(Of PointShape, Double)
        End If
    End Function

    ''' <summary>
    ''' Same search as the 0.5-degree version, with a tighter 0.1-degree box and no degeneracy
    ''' check. It keeps the highest probability found on any of the five edge points and rounds it.
    ''' </summary>
    Private Function FindClosestWindProbForecastPointRounded(ByVal county As Integer, ByVal probPoints As Dictionary(Of PointShape, Double)) As KeyValuePair(Of PointShape, Double)
        'A winds decimal values and lat/lon winds decimal values are different, need closest value here, not exact
        Dim closestKvp As New KeyValuePair(Of PointShape, Double)
        Dim closestProb As Decimal = -9999
        Dim Lat As Single
        Dim Lon As Single
        Dim pointnum As Short

        Dim LatLon(0 To 2 - 1) As Decimal
        For pointnum = 0 To 4
            CountyBoundaries(county, pointnum, Lat, Lon)
            LatLon(1) = Lat
            LatLon(0) = Lon
            For Each Coords As KeyValuePair(Of PointShape, Double) In probPoints
                If Abs(Abs(Coords.Key.X) - Abs(LatLon(0))) <= 0.1 AndAlso Abs(Abs(Coords.Key.Y) - Abs(LatLon(1))) <= 0.1 Then
                    If Coords.Value > closestProb Then
                        ' Later candidates are compared with this rounded value, not the raw one.
                        closestKvp = New KeyValuePair(Of PointShape, Double)(Coords.Key, Round(Coords.Value))
                        closestProb = closestKvp.Value
                    End If
                    'exact match found, no sense processing more
                    If closestProb = 100 Then
                        Return closestKvp
                    End If
                End If
            Next
        Next
        Return closestKvp
    End Function

    ''' <summary>
    ''' Marks every county that has winds computed and has at least one of its five edge points
    ''' inside the region, setting that county's MaxMEOWCat to the given category. The assignment is
    ''' unconditional, so a later call with another category overwrites an earlier one, and the
    ''' final value depends on the order of calls.
    ''' </summary>
    Private Sub GetMaxMEOWInCounties(ByVal MEOWReg As Region, ByVal ThisMEOWCat As Short)
        Dim coord As Short
        Dim county As Short
        ' Process each MEOW cat breaking into counties
        Try
            ' Scales the caller's region by 100 on both axes with no translation, so that degree
            ' coordinates times 100 can be hit-tested. The transform changes the region object
            ' that was passed in.
            MEOWReg.Transform(New System.Drawing.Drawing2D.Matrix(100, 0, 0, 100, 0, 0))
            For county = 0 To NumCountiesWithWindsComputed - 1
                For coord = 0 To 4
                    ' Longitude is the x argument and latitude is the y argument of the hit test, both
                    ' ×100 as the region is.
                    If MEOWReg.IsVisible(EdgeCoordsArray(county).Lon(coord) * 100, EdgeCoordsArray(county).Lat(coord) * 100) Then
                        EdgeCoordsArray(county).MaxMEOWCat = ThisMEOWCat
                        Exit For
                    End If
                Next coord
            Next county

        Catch ex As Exception
            ' Any error shows an alert, and the remaining counties are skipped.
            TimedAlert("There was an error generated in GetMaxMEOWInCounties")
        End Try

    End Sub

#End Region

#Region "Numeric Formats"

    ''' <summary>
    ''' Joins two hour-and-weekday strings. For example, includeFrom true, useThrough false,
    ''' lineFeeds false, 14:00 and 02:00 gives "From 2 PM ", the weekday, " to ", "2 AM " and the
    ''' weekday. When lineFeeds is set, the line break goes after the connector.
    ''' </summary>
    Private Function FormatDateToDate(ByVal fromDate As DateTime, ByVal toDate As DateTime, ByVal includeFrom As Boolean, ByVal useThrough As Boolean, ByVal lineFeeds As Boolean) As String
        Dim dateString As String
        dateString = IIf(includeFrom, "From ", String.Empty)
        dateString &= FormatDate(fromDate)
        dateString &= mod_Miscellaneous.DayOfTheWeek(fromDate.DayOfWeek)
        dateString &= IIf(useThrough, " through ", " to ")
        If lineFeeds Then dateString &= CRLF(1)
        dateString &= FormatDate(toDate)
        dateString &= mod_Miscellaneous.DayOfTheWeek(toDate.DayOfWeek)

        Return dateString

    End Function

#End Region

    ''' <summary>
    ''' Keeps only the local hour on a 12-hour clock, with a trailing space: 0 gives "12 AM ", 9
    ''' gives "9 AM ", 12 gives "12 PM " and 17 gives "5 PM ". Minutes are dropped. With no As
    ''' clause, the return type is Object.
    ''' </summary>
    Private Function FormatDate(ByVal theDate As DateTime)
        Dim fmatDate As String = String.Empty
        Select Case theDate.ToLocalTime.Hour
            Case 0
                fmatDate &= "12 AM "
            Case Is < 12
                fmatDate &= theDate.ToLocalTime.Hour.ToString & " AM "
            Case 12
                fmatDate &= "12 PM "
            Case Else
                fmatDate &= (theDate.ToLocalTime.Hour - 12).ToString & " PM "
        End Select
        Return fmatDate
    End Function

    ''' <summary>
    ''' For each county, takes the highest rounded probability among its coordinate strings found in
    ''' probPoints, keyed "ID, Name". Counties with no matching coordinate are left out.
    ''' </summary>
    Private Function FindAllCountiesInWindProbsForecast(ByVal ccData As CountyCoordinatesCollection, ByVal probPoints As Dictionary(Of String, Double), ByVal windSpeed As NHCProduct.WindStrenghKts) As Dictionary(Of String, Double)
        Dim cnties As New Dictionary(Of String, Double)
        For Each coordSet As CountyCoordinates In ccData
            For Each coord In coordSet.Coordinates
                If probPoints.ContainsKey(coord) Then
                    If cnties.ContainsKey(coordSet.ID + ", " + coordSet.Name) Then
                        cnties.Item(coordSet.ID + ", " + coordSet.Name) = Math.Max(cnties.Item(coordSet.ID + ", " + coordSet.Name), Round(probPoints.Item(coord)))
                    Else
                        ' Every stored value is rounded.
                        cnties.Add(coordSet.ID + ", " + coordSet.Name, Round(probPoints.Item(coord)))
                    End If
                End If
            Next
        Next
        Return cnties
    End Function

    ''' <summary>
    ''' Same as the search over all counties, but limited to ccData.DefaultCounties.
    ''' </summary>
    Private Function FindAllDefaultCountiesInWindProbsForecast(ByVal ccData As CountyCoordinatesCollection, ByVal probPoints As Dictionary(Of String, Double), ByVal windSpeed As NHCProduct.WindStrenghKts) As Dictionary(Of String, Double)
        Dim cnties As New Dictionary(Of String, Double)
        For Each coordSet As CountyCoordinates In ccData.DefaultCounties
            For Each coord In coordSet.Coordinates
                If probPoints.ContainsKey(coord) Then
                    If cnties.ContainsKey(coordSet.ID + ", " + coordSet.Name) Then
                        cnties.Item(coordSet.ID + ", " + coordSet.Name) = Math.Max(cnties.Item(coordSet.ID + ", " + coordSet.Name), Round(probPoints.Item(coord)))
                    Else
                        cnties.Add(coordSet.ID + ", " + coordSet.Name, Round(probPoints.Item(coord)))
                    End If
                End If
            Next
        Next
        Return cnties
    End Function

    ''' <summary>
    ''' Great-circle distance on a sphere of radius 6371 km. Unit "M" (any case) gives statute
    ''' miles, "N" gives nautical miles, and any other character leaves kilometres. For example, one
    ''' degree of latitude gives about 111.19 km, 69.09 mi or 60.04 nmi.
    ''' </summary>
    Private Function Haversine(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double, Optional ByVal unit As Char = "M"c) As Double

        Dim dist As Double = 0
        Dim radEarth As Double = 6371 'Radius of the earth in km
        Dim latDiff As Double = deg2rad(lat2 - lat1)
        Dim longDiff As Double = deg2rad(lon2 - lon1)
        Dim a As Double = Sin(latDiff / 2) * Sin(latDiff / 2) _
            + Cos(deg2rad(lat1)) * Cos(deg2rad(lat2)) * Sin(longDiff / 2) * Sin(longDiff / 2)
        ' The atan2 form of the central angle stays accurate when the two points are very close.
        Dim c As Double = 2 * Atan2(Sqrt(a), Sqrt(1 - a))

        dist = radEarth * c

        Select Case unit.ToString.ToUpper
            Case "M"
                dist *= 0.62137119
            Case "N"
                dist *= 0.5399568
        End Select

        Return dist

    End Function

    ''' <summary>
    ''' Converts degrees to radians; 180 gives PI.
    ''' </summary>
    Private Function deg2rad(ByVal deg As Double) As Double
        Return (deg * PI / 180.0)
    End Function

End Module
