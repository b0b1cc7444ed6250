Public Class StormForecast

    ''' <summary>
    ''' Sentinel for not yet determined. _overlandHour starts at it, stored as -999, and the
    ''' landfall branches compare against it so that only the first over-land hour is recorded.
    ''' </summary>
    Public Const FACTOR_NOT_SET As Single = -999

    Private _issuanceOffset As Integer
    Public Property IssuanceOffset As Integer
        Get
            Return _issuanceOffset
        End Get
        Set(ByVal value As Integer)
            _issuanceOffset = value
        End Set
    End Property
    Public ReadOnly Property ForecastTimeLocal As DateTime
        Get
            ' The hour-0 point converts to local time unchanged. Every later point first moves
            ' back IssuanceOffset hours, so an offset of 3 turns 1500 UTC into 1200 UTC before
            ' conversion.
            If Hour = 0 Then
                Return ForecastTimeUTC.ToLocalTime
            Else
                Return ForecastTimeUTC.AddHours(-(IssuanceOffset)).ToLocalTime
            End If
        End Get
    End Property

    Private _forecastHour As NHCProduct.ForecastTimes
    Public Property ForecastHour() As NHCProduct.ForecastTimes
        Get
            Return _forecastHour
        End Get
        Set(ByVal value As NHCProduct.ForecastTimes)
            _forecastHour = value
        End Set
    End Property
    Private _maxWindsKts As Integer
    Public Property MaximumWindsKts() As Integer
        Get
            ' The value comes from LatLon.MaxWind, which InterpolateWindRanges overwrites with its
            ' rounded result. Reads after CalculateWindRanges therefore see the interpolated wind.
            Return LatLon.MaxWind
        End Get
        Set(ByVal value As Integer)
            _maxWindsKts = value
            LatLon.MaxWind = value
        End Set
    End Property
    ''' <summary>
    ''' Rounds to the nearest multiple of 5: remainders 1 and 2 go down, 3 and 4 go up, so 72 gives
    ''' 70 and 73 gives 75. Math.Round first rounds halves to even, so 72.5 becomes 72 and then 70.
    ''' </summary>
    Public ReadOnly Property MaximumWindsKtsRounded5 As Integer
        Get
            Dim tmpMax As Integer = Convert.ToInt32(Math.Round(LatLon.MaxWind))
            Dim retVal As Integer
            Select Case (tmpMax Mod 5)
                Case Is = 0
                    retVal = tmpMax
                Case Is = 1, 2
                    retVal = tmpMax - (tmpMax Mod 5)
                Case Is = 3, 4
                    retVal = tmpMax + (5 - (tmpMax Mod 5))
            End Select
            Return retVal
        End Get
    End Property
    '     The following routine converts the maximum winds to miles per hour,
    '     rounded to the nearest 5
    Public ReadOnly Property MaximumWindsReport As Integer
        Get
            ' Converts knots to mph with 1.1508 and picks the nearest of lowCat, lowCat+5 and
            ' lowCat+10, where lowCat is the mph value floored to tens. Example: 65 kt is 74.80
            ' mph, the candidates are 70, 75 and 80, and the result is 75. 80 kt is 92.06 mph and
            ' stays at 90.
            Dim FloatKts As Single = 0
            Dim lowCat As Short = 0
            Dim closestFact As Single, returnVal As Integer
            Dim highcat As Short = 0

            closestFact = 0
            FloatKts = CSng(MaximumWindsKts * 1.1508)
            lowCat = CShort(Int(FloatKts / 10) * 10)
            highcat = CShort(lowCat + 5)
            Dim Highcat2 As Short = CShort(lowCat + 10)
            closestFact = 10000

            If (Math.Abs((FloatKts - lowCat)) < closestFact) Then
                closestFact = FloatKts - lowCat
                returnVal = CInt(lowCat)
            End If
            ' closestFact keeps a signed difference. When highcat wins while above FloatKts the
            ' value turns negative and the next test cannot pass, which is right because Highcat2
            ' is then farther away. Ties keep the lower candidate since the comparisons are
            ' strict.
            If (Math.Abs((FloatKts - highcat)) < closestFact) Then
                closestFact = FloatKts - highcat
                returnVal = CInt(highcat)
            End If
            If (Math.Abs((FloatKts - Highcat2)) < closestFact) Then
                closestFact = FloatKts - Highcat2
                returnVal = Highcat2
            End If

            Return returnVal
        End Get
    End Property
    '     The following routine converts the reported maximum winds
    '     back to knots
    Public ReadOnly Property MaximumWindsReportKts As Integer
        Get
            ' Rounds to one decimal, then to an integer, e.g. 115 mph gives 99.93, then 99.9, then
            ' 100. CInt rounds halves to even.
            Return CInt(Math.Round(MaximumWindsReport * 0.868976F, 1))
        End Get
    End Property
    Public ReadOnly Property MaximumWindsMPH As Integer
        Get
            ' Nearest whole mph, e.g. 100 kt gives 115.08 and then 115.
            Return CInt(Math.Round(MaximumWindsKts * 1.150779F))
        End Get
    End Property
    Public ReadOnly Property MaximumWindsMPHRounded5 As Integer
        Get
            ' Same nearest-5 rule applied in mph, e.g. 90 kt is 103.57 mph, then 104, then 105.
            Dim tmpMax As Integer = CInt(Math.Round(MaximumWindsKts * 1.150779F))
            Dim retVal As Integer
            Select Case (tmpMax Mod 5)
                Case Is = 0
                    retVal = tmpMax
                Case Is = 1, 2
                    retVal = tmpMax - (tmpMax Mod 5)
                Case Is = 3, 4
                    retVal = tmpMax + (5 - (tmpMax Mod 5))
            End Select
            Return retVal
        End Get
    End Property
    Public ReadOnly Property Category() As String
        Get
            ' Returns the category's GetHashCode as text. For an Integer-backed enum this is its
            ' numeric value, so callers get digits, not the member name.
            Return (NHCProduct.GetStormCategoryFromKnots(MaximumWindsKts)).GetHashCode.ToString
        End Get
    End Property

    Private _windForecast64Kt As WindRange
    Public Property WindForecast64Kt() As WindRange
        Get
            Return _windForecast64Kt
        End Get
        Set(ByVal value As WindRange)
            _windForecast64Kt = value
        End Set
    End Property
    Private _windForecast50Kt As WindRange
    Public Property WindForecast50Kt() As WindRange
        Get
            Return _windForecast50Kt
        End Get
        Set(ByVal value As WindRange)
            _windForecast50Kt = value
        End Set
    End Property
    Private _windForecast34Kt As WindRange
    Public Property WindForecast34Kt() As WindRange
        Get
            Return _windForecast34Kt
        End Get
        Set(ByVal value As WindRange)
            _windForecast34Kt = value
        End Set
    End Property
    Private _latLon As LatLonPoint
    Public Property LatLon() As LatLonPoint
        Get
            Return _latLon
        End Get
        Set(ByVal value As LatLonPoint)
            _latLon = value
        End Set
    End Property
    Private _forecastTimeUTC As DateTime
    Public Property ForecastTimeUTC() As DateTime
        Get
            Return _forecastTimeUTC
        End Get
        Set(ByVal value As DateTime)
            _forecastTimeUTC = value
        End Set
    End Property
    Private _hour As Integer
    Public Property Hour() As Integer
        Get
            Return _hour
        End Get
        Set(ByVal value As Integer)
            _hour = value
        End Set
    End Property
    '   This property returns storm speed in mph
    Public ReadOnly Property StormSpeed() As Decimal
        Get
            '    Convert knots to miles per hour
            Return CDec(CSng(Me.StormSpeedKTS) * 1.150779F)
        End Get
    End Property
    Public ReadOnly Property StormSpeedRounded() As Integer
        Get
            Return CInt(Math.Round(Me.StormSpeed))
        End Get
    End Property
    Private _stormSpeedKTS As Decimal
    Public Property StormSpeedKTS() As Decimal
        Get
            Return _stormSpeedKTS
        End Get
        Set(ByVal value As Decimal)
            _stormSpeedKTS = value
        End Set
    End Property
    Public ReadOnly Property StormSpeedKTSRounded() As Integer
        Get
            Return CInt(Math.Round(Me.StormSpeedKTS))
        End Get
    End Property
    '     Boolean value that determines whether wind range values should be
    '     interpolated by the display routines, or whether output from the
    '     possible 5-day adjustment routine should be used
    Private _interpolated As Boolean = True
    Public Property Interpolated() As Boolean
        Get
            Return _interpolated
        End Get
        Set(ByVal value As Boolean)
            _interpolated = value
        End Set
    End Property
    Private _theAdv As Advisory
    Private ReadOnly Property MyAdvisory() As Advisory
        Get
            Return _theAdv
        End Get
    End Property
    Private _compassPoints34k() As Decimal
    Public Property CompassPoint34k() As Decimal()
        Get
            Return _compassPoints34k
        End Get
        Set(ByVal value As Decimal())
            _compassPoints34k = value
        End Set
    End Property
    Private _compassPoints50k() As Decimal
    Public Property CompassPoint50k() As Decimal()
        Get
            Return _compassPoints50k
        End Get
        Set(ByVal value As Decimal())
            _compassPoints50k = value
        End Set
    End Property
    Private _compassPoints64k() As Decimal
    Public Property CompassPoint64k() As Decimal()
        Get
            Return _compassPoints64k
        End Get
        Set(ByVal value As Decimal())
            _compassPoints64k = value
        End Set
    End Property
    Public ReadOnly Property IsOverLand As Object
        Get
            ' Longitude is passed negated, so the polygon's x axis uses the opposite sign of
            ' LatLon.Lon. GetWindLatLons likewise lowers Lon toward bearing 90.
            Return MyAdvisory.LandfallPolygon.IsVisible(-Me.LatLon.Lon, Me.LatLon.Lat)
        End Get
    End Property

    Private _basinErrorDegree As Single
    Private ReadOnly Property BasinErrorDegree As Single
        Get
            Return _basinErrorDegree
        End Get
    End Property
    Private _windEdge34k As LatLonPointCollection
    '     The following collections of Lat and Lon coordinates
    '     define the outermost edge of the hurricane force (64k),
    '     probable hurricane force (50k), and tropical storm force (34k)
    '     winds.
    Public Property WindEdge34k() As LatLonPointCollection
        Get
            Return _windEdge34k
        End Get
        Set(ByVal value As LatLonPointCollection)
            _windEdge34k = value
        End Set
    End Property

    Private _windEdge50k As LatLonPointCollection
    Public Property WindEdge50k() As LatLonPointCollection
        Get
            Return _windEdge50k
        End Get
        Set(ByVal value As LatLonPointCollection)
            _windEdge50k = value
        End Set
    End Property
    Private _windEdge64k As LatLonPointCollection
    Public Property WindEdge64k() As LatLonPointCollection
        Get
            Return _windEdge64k
        End Get
        Set(ByVal value As LatLonPointCollection)
            _windEdge64k = value
        End Set
    End Property
    Private _windEdge34kAverageError As LatLonPointCollection
    Public Property WindEdge34kAverageError() As LatLonPointCollection
        Get
            Return _windEdge34kAverageError
        End Get
        Set(ByVal value As LatLonPointCollection)
            _windEdge34kAverageError = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the first hour found over land in a weakening water-to-land segment, or FACTOR_NOT_SET
    ''' until one is found.
    ''' </summary>
    Private _overlandHour As Integer = FACTOR_NOT_SET
    Public ReadOnly Property OverlandHour As Integer
        Get
            Return _overlandHour
        End Get
    End Property
    Private Sub New()
        Me._latLon = New LatLonPoint()
        Me._windForecast34Kt = New WindRange
        Me._windForecast50Kt = New WindRange
        Me._windForecast64Kt = New WindRange
        ' 36 radii per threshold, one per 10 degrees of bearing, indexed 0 to 35.
        Me._compassPoints34k = New Decimal(35) {}
        Me._compassPoints50k = New Decimal(35) {}
        Me._compassPoints64k = New Decimal(35) {}
        Me._windEdge34k = New LatLonPointCollection
        Me._windEdge50k = New LatLonPointCollection
        Me._windEdge64k = New LatLonPointCollection
        Me._windEdge34kAverageError = New LatLonPointCollection
    End Sub 'New
    Friend Sub New(ByVal theAdvisory As Advisory)
        Me.New()
        Me._theAdv = theAdvisory
    End Sub 'New
    Friend Sub New(ByVal hourcastTime As NHCProduct.ForecastTimes, ByVal theAdvisory As Advisory)
        Me.New()
        Me.ForecastHour = hourcastTime
        Me._theAdv = theAdvisory
    End Sub 'New

    ''' <summary>
    ''' overlandHr replaces the stored landfall hour before interpolation. Passing FACTOR_NOT_SET
    ''' lets the first over-land hour of a weakening landfall segment record itself. Passing an
    ''' earlier OverlandHour keeps the decay measured from that hour.
    ''' </summary>
    Public Sub CalculateWindRanges(ByVal overlandHr As Integer)
        '     Interpolate wind ranges if necessary
        Me._overlandHour = overlandHr

        If Me.Interpolated = True Then
            Me.InterpolateWindRanges()
        Else
            Me.InterpolateForecastedWindRanges()
        End If
        '     Interpolation of forecasted wind range values does not need be interpolated
        '     (They are assumed presented for every 30 degrees, while
        '      interpolated values are reported for every 10 degrees
        '     but still must be adjusted for land interaction.
        '     To do this, a simple interpolation for every 10 degrees is performed
        '     between the forecasted wind range values.
        '     An important aspect of both methods is to make sure the values
        '     are affected by any land interaction.)

        '     Determine the wind range lat Lons for each
        '     storm so the area of the maximum forecast wind ranges
        '     can be displayed in Google Earth
        GetWindLatLons()

    End Sub
    Private Sub InterpolateForecastedWindRanges()
        Dim range34 As WindRange = WindForecast34Kt
        Dim range50 As WindRange = WindForecast50Kt
        Dim range64 As WindRange = WindForecast64Kt
        ' The ranges are adjusted before their quadrant values are spread over the compass points,
        ' so the spread uses the adjusted values.
        range34.SetBumpOutRange()
        range50.SetBumpOutRange()
        range64.SetBumpOutRange()
        InterpolateForecastedWindRangeCompassPoints(range34, CompassPoint34k)
        InterpolateForecastedWindRangeCompassPoints(range50, CompassPoint50k)
        InterpolateForecastedWindRangeCompassPoints(range64, CompassPoint64k)
    End Sub 'InterpolateForecastedWindRanges

    '   Determine the compass point wind ranges by interpolating the array values
    Private Sub InterpolateForecastedWindRangeCompassPoints(ByVal theRange As WindRange, _
            ByVal compPoints() As Decimal)
        ' Quadrant values sit 9 steps (90 degrees) apart: NorthEast at index 4, SouthEast at 13,
        ' SouthWest at 22, NorthWest at 31. Each loop fills a straight line from one to the next.
        ' The array must hold at least 36 entries.
        For i As Integer = 4 To 12
            compPoints(i) = CInt(theRange.NorthEast + ((theRange.SouthEast - theRange.NorthEast) / 9.0 * (i - 4)))
        Next
        For i As Integer = 13 To 21
            compPoints(i) = CInt(theRange.SouthEast + ((theRange.SouthWest - theRange.SouthEast) / 9.0 * (i - 13)))
        Next
        For i As Integer = 22 To 30
            compPoints(i) = CInt(theRange.SouthWest + ((theRange.NorthWest - theRange.SouthWest) / 9.0 * (i - 22)))
        Next
        For i As Integer = 31 To 35
            compPoints(i) = CInt(theRange.NorthWest + ((theRange.NorthEast - theRange.NorthWest) / 9.0 * (i - 31)))
        Next
        ' Indexes 0 to 3 finish the NorthWest-to-NorthEast leg past the wrap, at steps 5 to 8 of
        ' that leg. Steps 0 to 4 were filled at indexes 31 to 35.
        For i As Integer = 0 To 3
            compPoints(i) = CInt(theRange.NorthWest + ((theRange.NorthEast - theRange.NorthWest) / 9.0 * (i + 5)))
        Next
        '     Also average the values for the cardinal directions due to 
        '     values only being given for every 30 degrees.
        compPoints(0) = Convert.ToInt32((compPoints(35) + compPoints(1)) / 2)
        ' Each average reads neighbours that have not been averaged yet. Mid-leg this leaves a
        ' value nearly unchanged, but at a quadrant index it lowers a peak. For example, NE 100
        ' with NW and SE both 40 gives 93 at indexes 3 and 5, so index 4 becomes 93.
        compPoints(31) = Convert.ToInt32((compPoints(30) + compPoints(32)) / 2)
        compPoints(22) = Convert.ToInt32((compPoints(21) + compPoints(23)) / 2)
        compPoints(13) = Convert.ToInt32((compPoints(12) + compPoints(14)) / 2)
        compPoints(4) = Convert.ToInt32((compPoints(3) + compPoints(5)) / 2)
        '     Finally, adjust the compass points so they start with 0 degrees at compPoints(0)
        '     to be consistent with other forecast wind ranges (before the 5-day fix).
        Dim theCompPoints(35) As Decimal
        ' Shifts every value down one index (10 degrees), moving index 0 to index 35.
        For i As Integer = 0 To 34
            theCompPoints(i) = compPoints(i + 1)
        Next
        theCompPoints(35) = compPoints(0)
        ' Copies into the array the caller passed instead of replacing it, so the CompassPoint
        ' property that supplied the array sees the result.
        Array.Copy(theCompPoints, compPoints, theCompPoints.Length)
    End Sub

    '     Interpolate between hour 0, 12, 24, 36, 48, 72, 96, 120 wind ranges to
    '     determine the maximum wind range for the requested hour.
    Private Sub InterpolateWindRanges()
        ' Interpolates the maximum wind between the two official forecasts around Hour, rounds it
        ' to 5 kt, and sets the 34, 50 and 64 kt radii from the hourly Forecasts list. Forecasts
        ' is indexed by hour, so Forecasts(Hour0) and Forecasts(Hour1) must be the entries at
        ' those official hours and must already hold their radii.
        Dim tmpMaxWinds, windsToRound As Single
        Dim tmpMaxWinds0, tmpMaxWinds1, closestFact As Single
        Dim lowCat, highcat As Short
        Dim Hour0, Hour1 As Integer
        Dim Highcat2 As Short
        Dim factor As Single = FACTOR_NOT_SET

        Hour0 = Hour - 1   '     More convenient to initialize to this value to 
                           '     bypass potential interpolation boundary errors

        Dim startHour As Integer
        '     Same routine used for either 3- or 5-day forecasts
        If (Hour > 72 - Me.IssuanceOffset) AndAlso Me.MyAdvisory.OfficialForecasts.Count <= 6 Then
            ' Advisories with at most six official forecasts stop here past the 3-day hours, and
            ' MaxWind and the radii keep their previous values. Select Case checks its ranges in
            ' order, and the later ranges index OfficialForecasts(6) and (7).
            Return
        End If
        Select Case (Hour)
            ' The first official forecast is taken to be hour 0, so Hour /
            ' OfficialForecasts(1).Hour runs from 0 to 1 across this segment.
            Case 0 To MyAdvisory.OfficialForecasts(1).Hour
                '     Set to input storm values
                tmpMaxWinds0 = MyAdvisory.OfficialForecasts(0).MaximumWindsKts
                tmpMaxWinds1 = MyAdvisory.OfficialForecasts(1).MaximumWindsKts
                If Not MyAdvisory.OfficialForecasts(0).IsOverLand AndAlso MyAdvisory.OfficialForecasts(1).IsOverLand Then
                    If MyAdvisory.OfficialForecasts(0).MaximumWindsKts > MyAdvisory.OfficialForecasts(1).MaximumWindsKts Then  ' storm decreasing before landfall
                        If IsOverLand Then 'We are now over land as well, when before we were not
                            ' When a segment runs from water to land and weakens, the decline is
                            ' held off until the first over-land hour. It is then spread over the
                            ' hours left to the next forecast. Only the first over-land hour is
                            ' recorded.
                            If _overlandHour = FACTOR_NOT_SET Then
                                _overlandHour = Hour
                            End If

                            startHour = MyAdvisory.OfficialForecasts(1).Hour - _overlandHour
                            ' Example: forecasts at 12 and 24 h with 100 and 70 kt, and land first
                            ' found at hour 18. Hour 18 gives factor 0 and 100 kt, hour 21 gives
                            ' 3/6 = 0.5 and 85 kt, and hour 24 gives 70 kt.
                            factor = (Hour - _overlandHour) / startHour
                        Else
                            ' Before land is reached the factor stays 0, so the wind holds at the
                            ' segment's starting value.
                            factor = 0 'We are no longer over land, when before we were over
                        End If
                    Else
                        factor = Hour / MyAdvisory.OfficialForecasts(1).Hour
                    End If
                Else
                    factor = Hour / MyAdvisory.OfficialForecasts(1).Hour
                End If
                Hour0 = MyAdvisory.OfficialForecasts(0).Hour
                Hour1 = MyAdvisory.OfficialForecasts(1).Hour
            Case MyAdvisory.OfficialForecasts(1).Hour + 1 To MyAdvisory.OfficialForecasts(2).Hour
                '     Set to input storm values
                tmpMaxWinds0 = MyAdvisory.OfficialForecasts(1).MaximumWindsKts
                tmpMaxWinds1 = MyAdvisory.OfficialForecasts(2).MaximumWindsKts
                If Not MyAdvisory.OfficialForecasts(1).IsOverLand AndAlso MyAdvisory.OfficialForecasts(2).IsOverLand Then
                    If MyAdvisory.OfficialForecasts(1).MaximumWindsKts > MyAdvisory.OfficialForecasts(2).MaximumWindsKts Then  ' storm decreasing before landfall
                        If IsOverLand Then 'We are now over land as well, when before we were not
                            If _overlandHour = FACTOR_NOT_SET Then
                                _overlandHour = Hour
                            End If
                            startHour = MyAdvisory.OfficialForecasts(2).Hour - _overlandHour
                            factor = (Hour - _overlandHour) / startHour
                        Else
                            factor = 0 'We are no longer over land, when before we were over
                        End If
                    Else
                        factor = (Hour - MyAdvisory.OfficialForecasts(1).Hour) / 12
                    End If
                Else
                    ' Divides by a fixed 12, so the factor reaches 1 at the next forecast only
                    ' when forecasts 1 to 4 are 12 hours apart.
                    factor = (Hour - MyAdvisory.OfficialForecasts(1).Hour) / 12
                End If
                Hour0 = MyAdvisory.OfficialForecasts(1).Hour
                Hour1 = MyAdvisory.OfficialForecasts(2).Hour
            Case MyAdvisory.OfficialForecasts(2).Hour + 1 To MyAdvisory.OfficialForecasts(3).Hour
                '     Set to input storm values
                tmpMaxWinds0 = MyAdvisory.OfficialForecasts(2).MaximumWindsKts
                tmpMaxWinds1 = MyAdvisory.OfficialForecasts(3).MaximumWindsKts
                If Not MyAdvisory.OfficialForecasts(2).IsOverLand AndAlso MyAdvisory.OfficialForecasts(3).IsOverLand Then
                    If MyAdvisory.OfficialForecasts(2).MaximumWindsKts > MyAdvisory.OfficialForecasts(3).MaximumWindsKts Then  ' storm decreasing before landfall
                        If IsOverLand Then 'We are now over land as well, when before we were not
                            If _overlandHour = FACTOR_NOT_SET Then
                                _overlandHour = Hour
                            End If
                            startHour = MyAdvisory.OfficialForecasts(3).Hour - _overlandHour
                            factor = (Hour - _overlandHour) / startHour
                        Else
                            factor = 0 'We are no longer over land, when before we were over
                        End If
                    Else
                        factor = (Hour - MyAdvisory.OfficialForecasts(2).Hour) / 12
                    End If
                Else
                    factor = (Hour - MyAdvisory.OfficialForecasts(2).Hour) / 12
                End If
                Hour0 = MyAdvisory.OfficialForecasts(2).Hour
                Hour1 = MyAdvisory.OfficialForecasts(3).Hour
            Case MyAdvisory.OfficialForecasts(3).Hour + 1 To MyAdvisory.OfficialForecasts(4).Hour
                '     Set to input storm values
                tmpMaxWinds0 = MyAdvisory.OfficialForecasts(3).MaximumWindsKts
                tmpMaxWinds1 = MyAdvisory.OfficialForecasts(4).MaximumWindsKts
                If Not MyAdvisory.OfficialForecasts(3).IsOverLand AndAlso MyAdvisory.OfficialForecasts(4).IsOverLand Then
                    If MyAdvisory.OfficialForecasts(3).MaximumWindsKts > MyAdvisory.OfficialForecasts(4).MaximumWindsKts Then  ' storm decreasing before landfall
                        If IsOverLand Then 'We are now over land as well, when before we were not
                            If _overlandHour = FACTOR_NOT_SET Then
                                _overlandHour = Hour
                            End If
                            startHour = MyAdvisory.OfficialForecasts(4).Hour - _overlandHour
                            factor = (Hour - _overlandHour) / startHour
                        Else
                            factor = 0 'We are no longer over land, when before we were over
                        End If
                    Else
                        factor = (Hour - MyAdvisory.OfficialForecasts(3).Hour) / 12
                    End If
                Else
                    factor = (Hour - MyAdvisory.OfficialForecasts(3).Hour) / 12
                End If
                Hour0 = MyAdvisory.OfficialForecasts(3).Hour
                Hour1 = MyAdvisory.OfficialForecasts(4).Hour
            Case MyAdvisory.OfficialForecasts(4).Hour + 1 To MyAdvisory.OfficialForecasts(5).Hour
                '     Set to input storm values
                tmpMaxWinds0 = MyAdvisory.OfficialForecasts(4).MaximumWindsKts
                tmpMaxWinds1 = MyAdvisory.OfficialForecasts(5).MaximumWindsKts
                If Not MyAdvisory.OfficialForecasts(4).IsOverLand AndAlso MyAdvisory.OfficialForecasts(5).IsOverLand Then
                    If MyAdvisory.OfficialForecasts(4).MaximumWindsKts > MyAdvisory.OfficialForecasts(5).MaximumWindsKts Then  ' storm decreasing before landfall
                        If IsOverLand Then 'We are now over land as well, when before we were not
                            If _overlandHour = FACTOR_NOT_SET Then
                                _overlandHour = Hour
                            End If
                            startHour = MyAdvisory.OfficialForecasts(5).Hour - _overlandHour
                            factor = (Hour - _overlandHour) / startHour
                        Else
                            factor = 0 'We are no longer over land, when before we were over
                        End If
                    Else
                        factor = (Hour - MyAdvisory.OfficialForecasts(4).Hour) / 24
                    End If
                Else
                    ' A fixed 24-hour spacing is assumed for forecasts 4 to 7.
                    factor = (Hour - MyAdvisory.OfficialForecasts(4).Hour) / 24
                End If
                Hour0 = MyAdvisory.OfficialForecasts(4).Hour
                Hour1 = MyAdvisory.OfficialForecasts(5).Hour
            Case MyAdvisory.OfficialForecasts(5).Hour + 1 To MyAdvisory.OfficialForecasts(6).Hour
                '     Set to input storm values
                tmpMaxWinds0 = MyAdvisory.OfficialForecasts(5).MaximumWindsKts
                tmpMaxWinds1 = MyAdvisory.OfficialForecasts(6).MaximumWindsKts
                If Not MyAdvisory.OfficialForecasts(5).IsOverLand AndAlso MyAdvisory.OfficialForecasts(6).IsOverLand Then
                    If MyAdvisory.OfficialForecasts(5).MaximumWindsKts > MyAdvisory.OfficialForecasts(6).MaximumWindsKts Then  ' storm decreasing before landfall
                        If IsOverLand Then 'We are now over land as well, when before we were not
                            If _overlandHour = FACTOR_NOT_SET Then
                                _overlandHour = Hour
                            End If
                            startHour = MyAdvisory.OfficialForecasts(6).Hour - _overlandHour
                            factor = (Hour - _overlandHour) / startHour
                        Else
                            factor = 0 'We are no longer over land, when before we were over
                        End If
                    Else
                        factor = (Hour - MyAdvisory.OfficialForecasts(5).Hour) / 24
                    End If
                Else
                    factor = (Hour - MyAdvisory.OfficialForecasts(5).Hour) / 24
                End If
                Hour0 = MyAdvisory.OfficialForecasts(5).Hour
                Hour1 = MyAdvisory.OfficialForecasts(6).Hour
            Case MyAdvisory.OfficialForecasts(6).Hour + 1 To MyAdvisory.OfficialForecasts(7).Hour
                '     Set to input storm values
                tmpMaxWinds0 = MyAdvisory.OfficialForecasts(6).MaximumWindsKts
                tmpMaxWinds1 = MyAdvisory.OfficialForecasts(7).MaximumWindsKts
                If Not MyAdvisory.OfficialForecasts(6).IsOverLand AndAlso MyAdvisory.OfficialForecasts(7).IsOverLand Then
                    If MyAdvisory.OfficialForecasts(6).MaximumWindsKts > MyAdvisory.OfficialForecasts(7).MaximumWindsKts Then  ' storm decreasing before landfall
                        If IsOverLand Then 'We are now over land as well, when before we were not
                            If _overlandHour = FACTOR_NOT_SET Then
                                _overlandHour = Hour
                            End If
                            startHour = MyAdvisory.OfficialForecasts(7).Hour - _overlandHour
                            factor = (Hour - _overlandHour) / startHour
                        Else
                            factor = 0 'We are no longer over land, when before we were over
                        End If
                    Else
                        factor = (Hour - MyAdvisory.OfficialForecasts(6).Hour) / 24
                    End If
                Else
                    factor = (Hour - MyAdvisory.OfficialForecasts(6).Hour) / 24
                End If
                Hour0 = MyAdvisory.OfficialForecasts(6).Hour
                Hour1 = MyAdvisory.OfficialForecasts(7).Hour
            Case Else
                'The forecast time given is greater than the last forecast time for this advisory.
                'So, set everything equal to the last given forecast
                factor = 1
                ' Here Hour0 and Hour1 are the last position of the hourly Forecasts list, not an
                ' official hour, so the radii repeat that last hourly entry. The wind is taken
                ' from OfficialForecasts(7).
                Hour1 = MyAdvisory.Forecasts.Count - 1
                Hour0 = Hour1
                tmpMaxWinds0 = MyAdvisory.OfficialForecasts(7).MaximumWindsKts
                tmpMaxWinds1 = MyAdvisory.OfficialForecasts(7).MaximumWindsKts
        End Select
        If Single.IsNaN(factor) Then factor = 1

        '     tmpMaxWinds is then interpolated between the two maximum wind values
        '     of the row * the interpolation factor of each row
        closestFact = 10000

        '     Routine that interpolates maximum winds based upon linear interpolation  
        '     between forecast time periods
        tmpMaxWinds = tmpMaxWinds0 + ((tmpMaxWinds1 - tmpMaxWinds0) * factor)
        ' windsToRound keeps the unrounded value for the nearest-5 tests. For example, 87.3 kt
        ' gives candidates 80, 85 and 90 and becomes 85.
        windsToRound = tmpMaxWinds

        '    Now, round to nearest 5 knots

        lowCat = CShort((Int(windsToRound / 10) * 10))
        highcat = CShort(lowCat + 5)
        Highcat2 = CShort(lowCat + 10)
        If (Math.Abs((windsToRound - lowCat)) < closestFact) Then
            closestFact = windsToRound - lowCat
            tmpMaxWinds = lowCat
        End If
        If (Math.Abs((windsToRound - highcat)) < closestFact) Then
            closestFact = windsToRound - highcat
            tmpMaxWinds = highcat
        End If
        If (Math.Abs((windsToRound - Highcat2)) < closestFact) Then
            closestFact = windsToRound - Highcat2
            tmpMaxWinds = Highcat2
        End If

        ' Stored on LatLon so that MaximumWindsKts and the properties built on it report the
        ' rounded interpolated wind.
        LatLon.MaxWind = CInt(tmpMaxWinds)

        Dim incFactor As Short '                  Determines threshold between which one-
        '                                    day fcasts versus shorter-range forecasts
        '                                    are displayed
        incFactor = 1      '     Increment for hours between 0 and 24 * 3 (hours 24 - 72)
        ' Beyond the 3-day hours (72 minus IssuanceOffset) every radius is set to 0 below. Only
        ' advisories with more than six official forecasts get this far, because of the earlier
        ' return.
        If Hour > 72 - Me.IssuanceOffset Then
            incFactor = 3   '     Increment for hours greater than 24 * 3 (hours 72 - 144)
        End If
        ' With Hour1 equal to Hour0, the radii copy those of the segment's starting forecast. This
        ' applies to every hour above 69 when the advisory has a 5-day forecast.
        If Hour > 69 And MyAdvisory.Has5DayForecast Then '     This is when routine transitions from
            factor = 1                  '     dealing with forecast periods from 0 to 72 hrs, to
            Hour1 = Hour0                  '    dealing with the 72-120 hr forecast periods
        End If
        '     Same routine used for either 3- or 5-day forecasts
        Select Case (incFactor)
            Case Is = 1
                For i As Integer = 0 To 35
                    ' Thresholds use the wind after rounding to 5. So 48 kt rounds to 50 and keeps
                    ' its 50 kt radii, while 46 kt rounds to 45 and zeroes them.
                    If (tmpMaxWinds >= 34) Then
                        Me.CompassPoint34k(i) = CDec(CSng(MyAdvisory.Forecasts(Hour0).CompassPoint34k(i)) + CSng((MyAdvisory.Forecasts(Hour1).CompassPoint34k(i) - MyAdvisory.Forecasts(Hour0).CompassPoint34k(i))) * factor)
                    Else
                        CompassPoint34k(i) = 0
                    End If
                    If (tmpMaxWinds >= 50) Then
                        Me.CompassPoint50k(i) = CDec(CSng(MyAdvisory.Forecasts(Hour0).CompassPoint50k(i)) + CSng((MyAdvisory.Forecasts(Hour1).CompassPoint50k(i) - MyAdvisory.Forecasts(Hour0).CompassPoint50k(i))) * factor)
                    Else
                        CompassPoint50k(i) = 0
                    End If
                    If (tmpMaxWinds >= 64) Then
                        Me.CompassPoint64k(i) = CDec(CSng(MyAdvisory.Forecasts(Hour0).CompassPoint64k(i)) + CSng((MyAdvisory.Forecasts(Hour1).CompassPoint64k(i) - MyAdvisory.Forecasts(Hour0).CompassPoint64k(i))) * factor)
                    Else
                        CompassPoint64k(i) = 0
                    End If
                Next
            Case Is = 2
                For i As Integer = 0 To 35
                    Me.CompassPoint34k(i) = CDec(CSng(MyAdvisory.Forecasts(Hour0).CompassPoint34k(i)) + CSng((MyAdvisory.Forecasts(Hour1).CompassPoint34k(i) - MyAdvisory.Forecasts(Hour0).CompassPoint34k(i))) * factor)
                    '     The following routine handles those cases where a storm is officially named
                    '     (first forecast time has a 50 or 64k wind radius), BUT after 72 h forecast time, 
                    '     the winds are NEVER 50 or 64k (ex: Arthur 2008), i.e., the 72 h fcast times
                    '     were 0 for all 35 compass points so essentially what is happening is that
                    '     the first blip of the wind score was being repeated for every 12 h forecast out to 72 h,
                    '     and this continues to be the case because the 72-72 ratio equals 0
                    If (MyAdvisory.Forecasts(Hour0).CompassPoint50k(i) > 0) AndAlso (MyAdvisory.Forecasts(Hour1).CompassPoint50k(i) = 0) Then ' Then Hour0 scoring is repeated going beyond Hour0
                        Me.CompassPoint50k(i) = MyAdvisory.Forecasts(Hour0).CompassPoint50k(i) - MyAdvisory.Forecasts(Hour0).CompassPoint34k(i) - MyAdvisory.Forecasts(Hour).CompassPoint34k(i)
                    End If
                    If (MyAdvisory.Forecasts(Hour0).CompassPoint64k(i) > 0) AndAlso (MyAdvisory.Forecasts(Hour1).CompassPoint64k(i) = 0) Then ' Then Hour0 scoring is repeated going beyond Hour0
                        Me.CompassPoint64k(i) = MyAdvisory.Forecasts(Hour0).CompassPoint64k(i) - MyAdvisory.Forecasts(Hour0).CompassPoint34k(i) - MyAdvisory.Forecasts(Hour).CompassPoint34k(i)
                    End If
                Next
                '     Set wind speeds to zero when they are greater than 3- and 5-day max wind score
            Case Is = 3
                For i As Integer = 0 To 35
                    CompassPoint34k(i) = 0
                    CompassPoint50k(i) = 0
                    CompassPoint64k(i) = 0
                Next
        End Select

    End Sub
    '    Determine the wind range lat Lons for each
    '    storm so the area of the maximum forecast wind ranges
    '    can be displayed in Google Earth
    Public Sub GetWindLatLons()
        Dim lonLatRatio As Single
        Dim latLonRatio As Single
        Dim theDegreeCorrection(36) As Single

        WindEdge34k.Clear()
        WindEdge50k.Clear()
        WindEdge64k.Clear()
        WindEdge34kAverageError.Clear()

        ' Must run before the error outline is built, because it sets BasinErrorDegree. When it
        ' returns early, BasinErrorDegree keeps its previous value, which is 0 on a new instance.
        Me.GetHrlyErrorDeg()
        Dim theLLP As LatLonPoint

        Try
            '    Set up the latitude correction factor for both 34, 50, and 64k attributes
            '    Adapted from A_Averaging.vb/ATCF_Interact.vb
            lonLatRatio = MyAdvisory.LonLatRatio(LatLon.Lat)

            ' Step per 10 degrees that ramps the longitude correction from 1 at north and south to
            ' 1 / lonLatRatio at east and west. With a ratio of 0.5 the step is 0.111, so indexes
            ' 9 and 27 get 2 and index 3 gets 1.333.
            latLonRatio = ((1 / lonLatRatio) - 1) / 9
            '    Determine a correction factor for pie wedges with interval less than 10 degrees
            theDegreeCorrection(0) = 1
            theDegreeCorrection(18) = 1
            theDegreeCorrection(36) = 1

            For j As Integer = 1 To 9
                theDegreeCorrection(j) = 1 + (j * latLonRatio)
                theDegreeCorrection(36 - j) = 1 + (j * latLonRatio)
                theDegreeCorrection(18 - j) = 1 + (j * latLonRatio)
                theDegreeCorrection(18 + j) = 1 + (j * latLonRatio)
            Next

            For i As Integer = 0 To 35
                theLLP = New LatLonPoint
                ' RADIANFACTOR converts degrees to radians. Dividing by 60 gives one degree per 60
                ' units of radius, the nautical miles in a degree of latitude. Index 0 moves along
                ' +Lat and index 9 along -Lon. Example: 60 at index 0 is 1 degree of latitude, and
                ' at index 9 with correction 2 it is 2 degrees of longitude.
                theLLP.Lon = CSng(LatLon.Lon - Math.Sin(i * 10 * RADIANFACTOR) * CDbl(CompassPoint64k(i) / 60) * theDegreeCorrection(i))
                theLLP.Lat = CSng(LatLon.Lat + Math.Cos(i * 10 * RADIANFACTOR) * CDbl(CompassPoint64k(i) / 60))
                WindEdge64k.Add(theLLP)
            Next
            ' Copies the last point over the first, so the outline begins and ends at the same
            ' coordinates. The point at bearing 0 itself is not kept.
            WindEdge64k(0).Lat = WindEdge64k(WindEdge64k.Count - 1).Lat
            WindEdge64k(0).Lon = WindEdge64k(WindEdge64k.Count - 1).Lon

            For i As Integer = 0 To 35
                theLLP = New LatLonPoint
                theLLP.Lon = CSng(LatLon.Lon - Math.Sin(i * 10 * RADIANFACTOR) * CDbl(CompassPoint50k(i) / 60) * theDegreeCorrection(i))
                theLLP.Lat = CSng(LatLon.Lat + Math.Cos(i * 10 * RADIANFACTOR) * CDbl(CompassPoint50k(i) / 60))
                WindEdge50k.Add(theLLP)
            Next
            WindEdge50k(0).Lat = WindEdge50k(WindEdge50k.Count - 1).Lat
            WindEdge50k(0).Lon = WindEdge50k(WindEdge50k.Count - 1).Lon

            For i As Integer = 0 To 35
                theLLP = New LatLonPoint
                theLLP.Lon = CSng(LatLon.Lon - Math.Sin(i * 10 * RADIANFACTOR) * CDbl(CompassPoint34k(i) / 60) * theDegreeCorrection(i))
                theLLP.Lat = CSng(LatLon.Lat + Math.Cos(i * 10 * RADIANFACTOR) * CDbl(CompassPoint34k(i) / 60))
                WindEdge34k.Add(theLLP)
            Next
            WindEdge34k(0).Lat = WindEdge34k(WindEdge34k.Count - 1).Lat
            WindEdge34k(0).Lon = WindEdge34k(WindEdge34k.Count - 1).Lon

            For i As Integer = 0 To 35
                theLLP = New LatLonPoint
                ' BasinErrorDegree is added to the radius before the /60 conversion, so it must be
                ' in the radius' units.
                theLLP.Lon = CSng(LatLon.Lon - Math.Sin(i * 10 * RADIANFACTOR) * ((CSng(CompassPoint34k(i)) + BasinErrorDegree) / 60) * theDegreeCorrection(i))
                theLLP.Lat = CSng(LatLon.Lat + Math.Cos(i * 10 * RADIANFACTOR) * ((CSng(CompassPoint34k(i)) + BasinErrorDegree) / 60))
                WindEdge34kAverageError.Add(theLLP)
            Next
            WindEdge34kAverageError(0).Lat = WindEdge34kAverageError(WindEdge34kAverageError.Count - 1).Lat
            WindEdge34kAverageError(0).Lon = WindEdge34kAverageError(WindEdge34kAverageError.Count - 1).Lon

        Catch ex As Exception
            ' Any failure only raises a timed alert, and the outlines stay as far as they were
            ' built.
            mod_TextFunctions.TimedAlert("There was an error generated in GetWindLatLons routine: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sets BasinErrorDegree for this Hour by interpolating the basin error values between forecast
    ''' hours. It then refills the shared hourly table A_PublicSubs.BasinHrlyErrorDeg for hours 0 to
    ''' 120.
    ''' </summary>
    Private Sub GetHrlyErrorDeg()
        Dim i As Short  ' iterative counter

        '     Handle instances where OFCL values are not present
        '     (120 hrs most of the time, but if only a 3-day forecast, do not check)
        If (Me.Hour > 72 - Me.IssuanceOffset) AndAlso Me.MyAdvisory.OfficialForecasts.Count <= 6 Then
            ' Same cut-off as InterpolateWindRanges, and BasinErrorDegree then keeps its previous
            ' value.
            Return
        End If

        Select Case Me.Hour
            Case 0  '     First data set
                _basinErrorDegree = A_PublicSubs.BasinErrorMiles0
            Case 1 To MyAdvisory.OfficialForecasts(1).Hour
                ' Each ramp reaches the next forecast's value 3 hours early. With BasinErrorMiles0
                ' at 10 and BasinErrorMiles12 at 30, hour 9 already gives 30, and hours 10 to 21
                ' climb toward BasinErrorMiles24. Hours past OfficialForecasts(7).Hour match
                ' nothing and keep the previous value.
                _basinErrorDegree = CSng(A_PublicSubs.BasinErrorMiles0 + ((A_PublicSubs.BasinErrorMiles12 - A_PublicSubs.BasinErrorMiles0) / 9) * Me.Hour)
            Case MyAdvisory.OfficialForecasts(1).Hour + 1 To MyAdvisory.OfficialForecasts(2).Hour
                _basinErrorDegree = CSng(A_PublicSubs.BasinErrorMiles12 + ((A_PublicSubs.BasinErrorMiles24 - A_PublicSubs.BasinErrorMiles12) / 12) * (Me.Hour - 9))
            Case MyAdvisory.OfficialForecasts(2).Hour + 1 To MyAdvisory.OfficialForecasts(3).Hour
                _basinErrorDegree = CSng(A_PublicSubs.BasinErrorMiles24 + ((A_PublicSubs.BasinErrorMiles36 - A_PublicSubs.BasinErrorMiles24) / 12) * (Me.Hour - 21))
            Case MyAdvisory.OfficialForecasts(3).Hour + 1 To MyAdvisory.OfficialForecasts(4).Hour
                _basinErrorDegree = CSng(A_PublicSubs.BasinErrorMiles36 + ((A_PublicSubs.BasinErrorMiles48 - A_PublicSubs.BasinErrorMiles36) / 12) * (Me.Hour - 33))
            Case MyAdvisory.OfficialForecasts(4).Hour + 1 To MyAdvisory.OfficialForecasts(5).Hour
                _basinErrorDegree = CSng(A_PublicSubs.BasinErrorMiles48 + ((A_PublicSubs.BasinErrorMiles72 - A_PublicSubs.BasinErrorMiles48) / 24) * (Me.Hour - 45))
            Case MyAdvisory.OfficialForecasts(5).Hour + 1 To MyAdvisory.OfficialForecasts(6).Hour
                _basinErrorDegree = CSng(A_PublicSubs.BasinErrorMiles72 + ((A_PublicSubs.BasinErrorMiles96 - A_PublicSubs.BasinErrorMiles72) / 24) * (Me.Hour - 69))
            Case MyAdvisory.OfficialForecasts(6).Hour + 1 To MyAdvisory.OfficialForecasts(7).Hour
                _basinErrorDegree = CSng(A_PublicSubs.BasinErrorMiles96 + ((A_PublicSubs.BasinErrorMiles120 - A_PublicSubs.BasinErrorMiles96) / 24) * (Me.Hour - 93))
        End Select

        Try
            ' BasinHrlyErrorDeg must hold at least 121 entries. Every call rewrites all of them
            ' from the same A_PublicSubs values, and an index error only raises a timed alert.
            For i = 0 To 120

                Select Case (i)
                    Case 0
                        A_PublicSubs.BasinHrlyErrorDeg(i) = A_PublicSubs.BasinErrorMiles0
                    Case 1 To 9
                        A_PublicSubs.BasinHrlyErrorDeg(i) = CSng(A_PublicSubs.BasinErrorMiles0 + ((A_PublicSubs.BasinErrorMiles12 - A_PublicSubs.BasinErrorMiles0) / 9) * i)
                    Case 10 To 21
                        A_PublicSubs.BasinHrlyErrorDeg(i) = CSng(A_PublicSubs.BasinErrorMiles12 + ((A_PublicSubs.BasinErrorMiles24 - A_PublicSubs.BasinErrorMiles12) / 12) * (i - 9))
                    Case 22 To 33
                        A_PublicSubs.BasinHrlyErrorDeg(i) = CSng(A_PublicSubs.BasinErrorMiles24 + ((A_PublicSubs.BasinErrorMiles36 - A_PublicSubs.BasinErrorMiles24) / 12) * (i - 21))
                    Case 34 To 45
                        A_PublicSubs.BasinHrlyErrorDeg(i) = CSng(A_PublicSubs.BasinErrorMiles36 + ((A_PublicSubs.BasinErrorMiles48 - A_PublicSubs.BasinErrorMiles36) / 12) * (i - 33))
                    Case 46 To 69
                        ' The 24-step ramp ends at hour 69 with BasinErrorMiles72 exactly.
                        A_PublicSubs.BasinHrlyErrorDeg(i) = CSng(A_PublicSubs.BasinErrorMiles48 + ((A_PublicSubs.BasinErrorMiles72 - A_PublicSubs.BasinErrorMiles48) / 24) * (i - 45))
                    Case 70 To 72
                        A_PublicSubs.BasinHrlyErrorDeg(i) = CSng(A_PublicSubs.BasinErrorMiles72 + ((A_PublicSubs.BasinErrorMiles72Plus3 - A_PublicSubs.BasinErrorMiles72) / 3) * (i - 69))
                End Select
                ' Uses A_PublicSubs.Has5DayFcst, not the advisory's Has5DayForecast. When it is
                ' set, hours 70 to 72 are recomputed on the 72-to-96 ramp, replacing the values
                ' from the first Select, and hours 73 to 120 get values. Otherwise those entries
                ' keep whatever the table held.
                If A_PublicSubs.Has5DayFcst Then
                    Select Case i
                        Case 70 To 93
                            A_PublicSubs.BasinHrlyErrorDeg(i) = CSng(A_PublicSubs.BasinErrorMiles72 + ((A_PublicSubs.BasinErrorMiles96 - A_PublicSubs.BasinErrorMiles72) / 24) * (i - 69))
                        Case 94 To 117
                            A_PublicSubs.BasinHrlyErrorDeg(i) = CSng(A_PublicSubs.BasinErrorMiles96 + ((A_PublicSubs.BasinErrorMiles120 - A_PublicSubs.BasinErrorMiles96) / 24) * (i - 93))
                        Case 118 To 120
                            A_PublicSubs.BasinHrlyErrorDeg(i) = CSng(A_PublicSubs.BasinErrorMiles120 + ((A_PublicSubs.BasinErrorMiles120Plus3 - A_PublicSubs.BasinErrorMiles120) / 3) * (i - 117))
                    End Select
                End If
            Next
        Catch ex As Exception
            mod_TextFunctions.TimedAlert("There was an error generated in GetHrlyErrorDeg routine.  Error: " & ex.Message)

        End Try

    End Sub

End Class
