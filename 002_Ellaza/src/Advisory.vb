' Parses one encoded text line of a tropical cyclone advisory into an hourly storm track, its
' derived speeds and wind radii, probabilities, and watch/warning entries. Each character's code
' minus 32 is a field value, and its position in the line decides which field it fills.
' Construction runs InitilizeAdvisory, which calls LoadAdvisoryLine, LoadProbabilities,
' ComputeHourlyPosits, ComputeStormSpeed and ComputeHourlyRanges in that order; each step reads
' what the one before it wrote. Forecasts holds one entry per hour, in which parsed official
' points are anchors, the hours between are filled linearly and then the whole track is smoothed
' with an Akima spline. ReloadAdvisory reparses the stored line, and ReprocessAdvisory reruns only
' the track, speed and range steps on the current entries.
Imports System.Drawing.Drawing2D
Public Class Advisory
    Inherits NHCProduct

#Region " Public Enumerations "

    Public Enum WatchWarnBehavior
        None = 0
        Points = 1
        Island = 2
    End Enum

    ' This enumeration matches the suffix and integer values used by the NHC
    ' For that reason they should not be renumbered or reordered
    Public Enum AdvisoryTypes
        None = 0
        Regular = 1
        Special = 2
        Intermediate_A = 3
        Intermediate_B = 4
        Intermediate_C = 5
    End Enum

    ''' <summary>
    ''' The line parser compares these values numerically: a status above 3 flips longitude to 360
    ''' minus the value, and a status above 6 also negates latitude. Values 4 to 6 and 7 to 9 must
    ''' therefore stay grouped and ordered as they are. The same raw value is also cast to
    ''' StormTypes.
    ''' </summary>
    Public Enum StormStatusTypes
        None = 0
        TropicalDepression = 1
        TropicalStorm = 2
        Hurricane = 3
        TropicalDepression_WestPac = 4
        TropicalStorm_WestPac = 5
        Hurricane_WestPac = 6
        TropicalDepression_SouthPac = 7
        TropicalStorm_SouthPac = 8
        Hurricane_SouthPac = 9
    End Enum

    ''' <summary>
    ''' These strings match the suffixes that the AdvisoryType setter assigns, but the setter writes
    ''' its own literals, so changing a constant here does not change the suffix it produces.
    ''' </summary>
    Public Const ADVISORY_TYPE_NORMAL As String = ""
    Public Const ADVISORY_TYPE_INTERMEDIATE_A As String = "A"
    Public Const ADVISORY_TYPE_INTERMEDIATE_B As String = "B"
    Public Const ADVISORY_TYPE_INTERMEDIATE_C As String = "C"
    Public Const WIND_BUMPOUT_RANGE As Integer = 8

#End Region

    ''' <summary>
    ''' These arrays hold the spline output per hourly index, latitude and longitude separately.
    ''' AkimaSplineTrack re-dimensions them to the forecast count on each call before writing
    ''' positions back into the forecasts.
    ''' </summary>
    Private FcstAkimaLat() As Single
    Private FcstAkimaLon() As Single

#Region " Private Variables "

    Private _advisoryDirection As Integer
    Private _advisoryID As String = String.Empty
    ''' <summary>
    ''' Holds the first non-blank value ever assigned to AdvisoryID. Later assignments, including
    ''' the ones made during a reparse, leave it unchanged, so AltTrackName can build on the base
    ''' identifier.
    ''' </summary>
    Private _advID As String = String.Empty
    Private _advLine As String
    Private _onDisk As Boolean
    Private _advisorySpeed As Integer
    Private _advisorySuffix As String
    Private _advisoryType As AdvisoryTypes
    Private _alternateStormType As NHCProduct.AlternateStormTypes

    Private _boundryArray As LatLonPointCollection = Nothing
    Private _boundryExtArray As LatLonPointCollection
    Private _boundryPlus34kArray As LatLonPointCollection
    Private _currentHour As Integer
    Private _dateTimeUTC As DateTime
    Private _direction As Integer
    Private _forecasts As StormForecastCollection
    Private _forecastPoints As LatLonPointCollection
    Private _forwardSpeedNext36Hours As Single
    ''' <summary>
    ''' Set only by the parser, and only when the 96- or 120-hour block has a non-zero position.
    ''' Both Has5DayForecast and Has5DayForecastOnEntry return it, and ComputeStormSpeed uses it to
    ''' pick its last hour.
    ''' </summary>
    Private _has5DayForecastOnEntry As Boolean
    Private _hasWindProbabilities As Boolean
    Private _maxWindKts As Integer
    Private _storm As Storm
    Private _pastPoints As LatLonPoint
    Private _pressure As Integer
    Private _probabilities As ArrayList
    Private _probabilitiesForecast As ProbabilityForecastCollection
    Private _speed As Integer
    Private _stormName As String = String.Empty
    Private _stormStatus As StormStatusTypes
    Private _stormType As StormTypes
    Private _stormTypeName As String
    Private _stormYear As Integer
    Private _watchesAndWarning As WatchWarningCollection
    ''' <summary>
    ''' Captured together with _advID, this is the 1-based position in Storm.Advisories at the
    ''' moment the first identifier was assigned.
    ''' </summary>
    Private _origAdvCount As Integer

#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Walks Storm.Advisories and returns the 1-based index of the first entry for which Equals(Me)
    ''' is true. When no entry matches, it returns Count, which is 0 for an empty list. Storm must
    ''' already be set, or the loop has no list to read.
    ''' </summary>
    Public ReadOnly Property AdvisoryCountPosition() As Integer
        Get
            Dim curPos As Integer
            Dim posCount As Integer = Storm.Advisories.Count

            For curPos = 1 To posCount
                If Storm.Advisories.Item(curPos - 1).Equals(Me) = True Then
                    Return curPos
                End If
            Next
            Return Storm.Advisories.Count
        End Get

    End Property

    ''' <summary>
    ''' Maps AdvisoryDirectionDegrees to one of 16 compass points, each covering 22.5 degrees. The
    ''' bounds are centre plus or minus 11.25, rounded by CInt, and the first matching branch wins
    ''' on a shared bound. The parser stores the direction as a value times 10, so 0 and 10 give N,
    ''' 20 and 30 give NNE, 60 and 70 give ENE, and 80 to 100 give E.
    ''' </summary>
    Public ReadOnly Property AdvisoryDirection() As String
        Get
            Dim range As Decimal = 11.25
            Dim dir As Integer
            dir = Me.AdvisoryDirectionDegrees
            ' CInt(-11.25) is -11 and CInt(348.75) is 349, so N covers -11 to 11 and anything
            ' above 349. 349 itself falls through to the NNW branch (326 to 349).
            If dir >= CInt(0 - range) And dir <= CInt(0 + range) OrElse dir > CInt(337.5 + range) Then
                Return "N"
            ElseIf dir >= CInt(22.5 - range) And dir <= CInt(22.5 + range) Then
                Return "NNE"
            ElseIf dir >= CInt(45 - range) And dir <= CInt(45 + range) Then
                Return "NE"
            ElseIf dir >= CInt(67.5 - range) And dir <= CInt(67.5 + range) Then
                Return "ENE"
            ElseIf dir >= CInt(90 - range) And dir <= CInt(90 + range) Then
                Return "E"
            ElseIf dir >= CInt(112.5 - range) And dir <= CInt(112.5 + range) Then
                Return "ESE"
            ElseIf dir >= CInt(135 - range) And dir <= CInt(135 + range) Then
                Return "SE"
            ElseIf dir >= CInt(157.5 - range) And dir <= CInt(157.5 + range) Then
                Return "SSE"
            ElseIf dir >= CInt(180 - range) And dir <= CInt(180 + range) Then
                Return "S"
            ElseIf dir >= CInt(202.5 - range) And dir <= CInt(202.5 + range) Then
                Return "SSW"
            ElseIf dir >= CInt(225 - range) And dir <= CInt(225 + range) Then
                Return "SW"
            ElseIf dir >= CInt(247.5 - range) And dir <= CInt(247.5 + range) Then
                Return "WSW"
            ElseIf dir >= CInt(270 - range) And dir <= CInt(270 + range) Then
                Return "W"
            ElseIf dir >= CInt(292.5 - range) And dir <= CInt(292.5 + range) Then
                Return "WNW"
            ElseIf dir >= CInt(315 - range) And dir <= CInt(315 + range) Then
                Return "NW"
            ElseIf dir >= CInt(337.5 - range) And dir <= CInt(337.5 + range) Then
                Return "NNW"
            Else
                ' Reached only for values below -11, for example negative headings under that
                ' bound.
                Return String.Empty
            End If
        End Get
    End Property

    Public Property AdvisoryDirectionDegrees() As Integer
        Get
            Return _advisoryDirection
        End Get
        Set(ByVal Value As Integer)
            _advisoryDirection = Value
        End Set
    End Property

    Public Property AdvisoryID() As String
        Get
            Return _advisoryID
        End Get
        Set(ByVal Value As String)
            ' The identifier is written first, so AdvisoryNumber and IsALTAdvisory see the new
            ' value even on the first call.
            _advisoryID = Value
            ' Only the first non-blank assignment records AdvID and the original position. The
            ' position lookup goes through Storm, so the storm must be attached before the parser
            ' sets the identifier at line position 2.
            If AdvID.Trim.Length = 0 Then
                _advID = Value
                _origAdvCount = AdvisoryCountPosition
            End If
        End Set
    End Property

    Public ReadOnly Property AdvID() As String
        Get
            Return _advID
        End Get
    End Property

    Public ReadOnly Property AdvisoryLine() As String
        Get
            Return _advLine
        End Get
    End Property

    Public ReadOnly Property AdvisoryNumber() As String
        Get
            ' Joins the identifier with the trimmed suffix. For example, identifier 12 with type
            ' Intermediate_A gives "12A", and a Regular advisory gives "12".
            Return _advisoryID & AdvisorySuffix.Trim
        End Get
    End Property

    Public Property AdvisoryOnDisk() As Boolean
        Get
            Return _onDisk
        End Get
        Set(ByVal Value As Boolean)
            _onDisk = Value
        End Set
    End Property

    Public Property AdvisorySpeed() As Integer
        Get
            Return _advisorySpeed
        End Get
        Set(ByVal Value As Integer)
            _advisorySpeed = Value
        End Set
    End Property

    Public ReadOnly Property AdvisorySpeedMPH() As Integer
        Get
            Return Math.Round(AdvisorySpeed * KTPH_TO_MPH)
        End Get
    End Property

    Public Property AdvisorySuffix() As String
        Get
            Return _advisorySuffix
        End Get
        Set(ByVal Value As String)
            _advisorySuffix = Value
        End Set
    End Property

    Public ReadOnly Property AdvisoryTimeLocal() As DateTime
        Get
            Return DateTimeUTC.ToLocalTime
        End Get
    End Property

    Public Property AdvisoryType() As AdvisoryTypes
        Get
            Return _advisoryType
        End Get
        Set(ByVal Value As AdvisoryTypes)
            ' The type is set from line position 1. Setting it also fixes the suffix, so
            ' AdvisorySuffix must not be set beforehand expecting it to survive.
            _advisoryType = Value
            ' Only the three intermediate types get a letter. Regular, Special, None and any
            ' out-of-range cast value get an empty suffix.
            Select Case AdvisoryType
                Case AdvisoryTypes.Intermediate_A
                    AdvisorySuffix = "A"
                Case AdvisoryTypes.Intermediate_B
                    AdvisorySuffix = "B"
                Case AdvisoryTypes.Intermediate_C
                    AdvisorySuffix = "C"
                Case Else
                    AdvisorySuffix = ""
            End Select
        End Set
    End Property

    Public Property AlternateStormType() As NHCProduct.AlternateStormTypes
        Get
            Return _alternateStormType
        End Get
        Set(ByVal Value As NHCProduct.AlternateStormTypes)
            _alternateStormType = Value
        End Set
    End Property

    Public Property BoundryArray() As LatLonPointCollection
        Get
            Return _boundryArray
        End Get
        Set(ByVal Value As LatLonPointCollection)
            _boundryArray = Value
        End Set
    End Property

    Public Property BoundryArrayExt() As LatLonPointCollection
        Get
            Return _boundryExtArray
        End Get
        Set(ByVal Value As LatLonPointCollection)
            _boundryExtArray = Value
        End Set
    End Property

    Public Property BoundryPlus34kArray() As LatLonPointCollection
        Get
            Return _boundryPlus34kArray
        End Get
        Set(ByVal Value As LatLonPointCollection)
            _boundryPlus34kArray = Value
        End Set
    End Property


    Public ReadOnly Property Category() As String
        Get
            ' Uses the maximum wind stored on the hour-0 position point, not MaximumWindsKts of
            ' the forecast. The category comes back as the hash code of the value returned, turned
            ' into text.
            Return GetStormCategoryFromKnots(CurrentLocation.MaxWind).GetHashCode.ToString
        End Get
    End Property

    Public Property CurrentHour() As Integer
        Get
            Return _currentHour
        End Get
        Set(ByVal Value As Integer)
            _currentHour = Value
        End Set
    End Property

    Public ReadOnly Property CurrentLocation() As LatLonPoint
        Get
            ' Index 0 holds the hour-0 point that the parser inserts at position 0.
            ' ComputeHourlyPosits trims from index 1, so this entry stays first.
            Return Forecasts(0).LatLon
        End Get
    End Property

    Public ReadOnly Property DateTimeLocal() As DateTime
        Get
            Return DateTimeUTC.ToLocalTime
        End Get
    End Property

    Public Property DateTimeUTC() As DateTime
        Get
            Return _dateTimeUTC
        End Get
        Set(ByVal Value As DateTime)
            _dateTimeUTC = Value
        End Set
    End Property

    Public Property Direction() As Integer
        Get
            Return _direction
        End Get
        Set(ByVal Value As Integer)
            _direction = Value
        End Set
    End Property
    
    Public Property Forecasts() As StormForecastCollection
        Get
            Return _forecasts
        End Get
        Set(ByVal Value As StormForecastCollection)
            _forecasts = Value
        End Set
    End Property

    ''' <summary>
    ''' Index 62 of the probability list (line position 173, the last of the 63 entries) holds the
    ''' next-cycle flag. A list shorter than 63 entries counts as no flag.
    ''' </summary>
    Public ReadOnly Property ForecastOnNextCycle() As Boolean
        Get
            If Probabilities.Count < 63 Then Return False
            Return Probabilities(62) = 1
        End Get
    End Property

    Public Property ForecastPoints() As LatLonPointCollection
        Get
            Return _forecastPoints
        End Get
        Set(ByVal Value As LatLonPointCollection)
            _forecastPoints = Value
        End Set
    End Property

    Public Property ForwardSpeedNext36Hours() As Single
        Get
            Return _forwardSpeedNext36Hours
        End Get
        Set(ByVal Value As Single)
            _forwardSpeedNext36Hours = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds a display name from a prefix, the proper-cased storm name and the basin number.
    ''' Select Case True takes the first true case, so a non-zero alternate type always decides the
    ''' prefix before wind speed is looked at. Below 34 kt the default "Depression " prefix stays;
    ''' for example, 70 kt in the WestPac basin gives "Typhoon " and 70 kt elsewhere outside
    ''' SouthPac gives "Hurricane ".
    ''' </summary>
    Public ReadOnly Property FullStormName() As String
        Get
            Dim stormPrefix As String = "Depression "
            Select Case True
                ' A non-zero alternate type not listed below keeps the "Depression " prefix,
                ' because no inner case matches it.
                Case AlternateStormType > 0
                    Select Case AlternateStormType
                        Case NHCProduct.AlternateStormTypes.PostTropicalCyclone
                            stormPrefix = "Post-Tropical Cyclone "
                        Case NHCProduct.AlternateStormTypes.RemnantsOf
                            stormPrefix = "Remnants of "
                        Case NHCProduct.AlternateStormTypes.SubTropicalDepression
                            stormPrefix = "Subtropical Depression "
                        Case NHCProduct.AlternateStormTypes.SubTropicalStorm
                            stormPrefix = "Subtropical Storm "
                    End Select
                Case MaxWindKts >= 34 And MaxWindKts < 64
                    stormPrefix = "Tropical Storm "
                Case MaxWindKts >= 64 And Me.Storm.BasinID = NHCProduct.StormBasins.WestPac
                    stormPrefix = "Typhoon "
                Case MaxWindKts >= 64 And Me.Storm.BasinID = NHCProduct.StormBasins.SouthPac
                    stormPrefix = "Cyclone "
                Case MaxWindKts >= 64
                    stormPrefix = "Hurricane "
            End Select

            ' StrConv ProperCase turns "KATRINA" into "Katrina". A space is always appended before
            ' the basin number, so when StormBasinNumber is empty the name ends with a space.
            Dim retVal As String = stormPrefix & Microsoft.VisualBasic.StrConv(StormName, VbStrConv.ProperCase)
            retVal += " " & StormBasinNumber
            Return retVal
        End Get
    End Property


    ''' <summary>
    ''' This is true only when the line carried a 96 or 120 hour point.
    ''' </summary>
    Public ReadOnly Property Has5DayForecast() As Boolean
        Get
            Return _has5DayForecastOnEntry
        End Get
    End Property

    Public ReadOnly Property Has5DayForecastOnEntry() As Boolean
        Get
            Return _has5DayForecastOnEntry
        End Get
    End Property

    ''' <summary>
    ''' Declared as String, so the Boolean results below are converted to "True" or "False" text.
    ''' </summary>
    Public ReadOnly Property HasWatchesAndWarnings() As String
        Get

            For Each ww As WatchWarning In WatchesAndWarnings
                ' An entry with both locations 0 counts as an empty slot. Only an entry with at
                ' least one non-zero location makes the result true.
                If ww.FromLocation = 0 And ww.ToLocation = 0 Then
                    Continue For
                Else
                    Return True
                End If
            Next
            Return False

        End Get
    End Property

    Public Property HasWindProbabilities() As Boolean
        Get
            Return _hasWindProbabilities
        End Get
        Set(ByVal Value As Boolean)
            _hasWindProbabilities = Value
        End Set
    End Property


    Public ReadOnly Property InterpretedForecasts() As StormForecastCollection
        Get
            ' Delegates the split between parsed and derived hours to the collection, which
            ' decides which entries count as interpreted.
            Return Forecasts.InterpretedForecasts()
        End Get
    End Property

    Public ReadOnly Property IsALTAdvisory() As Boolean
        Get
            ' An identifier containing "_ALT" marks an alternate-track advisory. AltTrackName
            ' distinguishes the left, right and direct-hit variants.
            Return (AdvisoryID.Contains("_ALT"))
        End Get
    End Property

    Public ReadOnly Property LandfallPolygon() As GraphicsPath
        Get
            Return _storm.LandfallShape
        End Get
    End Property

    Public Property MaxWindKts() As Integer
        Get
            ' The getter reads the hour-0 forecast's maximum wind, so the value given to the
            ' setter is not what this returns.
            Return (Forecasts(0).MaximumWindsKts)
        End Get
        Set(ByVal Value As Integer)
            _maxWindKts = Value
        End Set
    End Property

    Public ReadOnly Property MaxWindMPH() As Integer
        Get
            Return Math.Round(MaxWindKts * KTPH_TO_MPH)
        End Get
    End Property

    ''' <summary>
    ''' Rounds the mph wind to the nearest multiple of 5: remainders 1 and 2 round down, and 3 and 4
    ''' round up. For example, 72 becomes 70 and 73 becomes 75.
    ''' </summary>
    Public ReadOnly Property MaxWindMPH5Rounded() As Integer
        Get
            Dim newValue As Integer
            Dim oldValue As Integer = MaxWindMPH

            Select Case (oldValue Mod 5)
                Case 0
                    newValue = oldValue
                Case 1, 2
                    newValue = oldValue - (oldValue Mod 5)
                Case 3, 4
                    newValue = oldValue + (5 - (oldValue Mod 5))
            End Select

            Return newValue
        End Get
    End Property

    Private ReadOnly Property MyStorm() As Storm
        Get
            Return _storm
        End Get
    End Property

    Public ReadOnly Property OfficialForecasts() As StormForecastCollection
        Get
            Return Forecasts.OfficialForecasts()
        End Get
    End Property

    Public Property PastPoints() As LatLonPoint
        Get
            Return _pastPoints
        End Get
        Set(ByVal Value As LatLonPoint)
            _pastPoints = Value
        End Set
    End Property

    Public Property Pressure() As Integer
        Get
            Return _pressure
        End Get
        Set(ByVal Value As Integer)
            _pressure = Value
        End Set
    End Property

    Public ReadOnly Property Probabilities() As ArrayList
        Get
            Return _probabilities
        End Get
    End Property

    Public Property ProbabilitiesForecasts() As ProbabilityForecastCollection
        Get
            Return _probabilitiesForecast
        End Get
        Set(ByVal Value As ProbabilityForecastCollection)
            _probabilitiesForecast = Value
        End Set
    End Property

    Public Property Speed() As Integer
        Get
            Return _speed
        End Get
        Set(ByVal Value As Integer)
            _speed = Value
        End Set
    End Property

    Public ReadOnly Property Storm() As Storm
        Get
            Return MyStorm
        End Get
    End Property

    Public Property StormName() As String
        Get
            Return _stormName
        End Get
        Set(ByVal Value As String)
            _stormName = Value
        End Set
    End Property

    ''' <summary>
    ''' For WestPac and SouthPac storms whose file name is longer than 2 characters, returns "(" +
    ''' file-name characters 2 and 3 + an optional letter + ")". It returns an empty string for
    ''' other basins or shorter names. For example, a WestPac name starting with "T" and holding
    ''' "05" at those places gives "(05W)".
    ''' </summary>
    Public ReadOnly Property StormBasinNumber() As String
        Get
            Dim stormNameString As String = String.Empty
            If Storm.BasinID = StormBasins.WestPac OrElse Storm.BasinID = StormBasins.SouthPac Then
                If Storm.StormFileName.Length > 2 Then
                    stormNameString = "(" & Storm.StormFileName.Substring(1, 2)

                    ' The letter is chosen from the globally selected storm's basin and its first
                    ' advisory, not from this advisory's own storm.
                    Select Case A_PublicSubs.SelectedStorm.BasinID
                        Case A_PublicSubs.StormBasin.WestPac
                            If Storm.StormFileName.ToUpper().StartsWith("T") Then
                                stormNameString &= "W"
                            ElseIf A_PublicSubs.Advisory1(1).InitLon > 180 Then
                                If (360 - A_PublicSubs.Advisory1(1).InitLon) > 80 Then
                                    stormNameString &= "B"
                                Else
                                    stormNameString &= "A"
                                End If
                            End If
                        Case A_PublicSubs.StormBasin.SouthPac
                            If Storm.StormFileName.ToUpper().StartsWith("T") Then
                                stormNameString &= "P"
                            Else
                                stormNameString &= "S"
                            End If
                    End Select
                    stormNameString &= ")"
                End If
            End If
            Return stormNameString
        End Get
    End Property

    Public Property StormStatus() As StormStatusTypes
        Get
            Return _stormStatus
        End Get
        Set(ByVal Value As StormStatusTypes)
            _stormStatus = Value
        End Set
    End Property

    Public Property StormType() As StormTypes
        Get
            Return _stormType
        End Get
        Set(ByVal Value As StormTypes)
            _stormType = Value
        End Set
    End Property

    Public Property StormTypeName() As String
        Get
            Return _stormTypeName
        End Get
        Set(ByVal Value As String)
            _stormTypeName = Value
        End Set
    End Property

    Public Property StormYear() As Integer
        Get
            Return _stormYear
        End Get
        Set(ByVal Value As Integer)
            _stormYear = Value
        End Set
    End Property

    Public Property WatchesAndWarnings() As WatchWarningCollection
        Get
            Return _watchesAndWarning
        End Get
        Set(ByVal value As WatchWarningCollection)
            _watchesAndWarning = value
        End Set
    End Property

    Public ReadOnly Property AltTrackName() As String
        Get
            ' Uses AdvID, the first identifier assigned, so repeated reassignments do not stack
            ' labels. Identifiers without a known marker are returned unchanged.
            Select Case True
                Case AdvisoryID.Contains("_ALTleft")
                    Return AdvID & " (ALT - Error Left)"
                Case AdvisoryID.Contains("_ALTright")
                    Return AdvID & " (ALT - Error Right)"
                Case AdvisoryID.Contains("_ALTDirectHit")
                    Return AdvID & " (ALT - Direct Hit)"
                Case Else
                    Return AdvisoryID
            End Select
        End Get
    End Property


    Public ReadOnly Property OrigionalAdvisoryCount() As Integer
        Get
            Return _origAdvCount
        End Get
    End Property

#End Region

#Region " Private Constructors "

    ''' <summary>
    ''' Creates every collection before any parsing, because LoadAdvisoryLine adds to Forecasts,
    ''' Probabilities and WatchesAndWarnings without checking them. ReloadAdvisory repeats these
    ''' same resets.
    ''' </summary>
    Private Sub New()

        _pastPoints = New LatLonPoint
        _forecastPoints = New LatLonPointCollection
        _watchesAndWarning = New WatchWarningCollection
        ' The parser never writes Direction or Speed. It fills AdvisoryDirectionDegrees and
        ' AdvisorySpeed, so these keep 99 unless set from outside.
        _direction = 99
        _speed = 99
        _forecasts = New StormForecastCollection
        _probabilities = New ArrayList
        _probabilitiesForecast = New ProbabilityForecastCollection

    End Sub

    Friend Sub New(ByVal nameOfStorm As String, ByVal yearOfStorm As Integer, ByVal advisoryText As String, ByVal theStorm As Storm)
        ' Calls the private constructor first so the collections exist before InitilizeAdvisory
        ' runs.
        Me.New()
        Me.StormName = nameOfStorm
        Me.StormYear = yearOfStorm
        _advLine = advisoryText
        ' The storm must be assigned before parsing: the AdvisoryID setter looks up
        ' Storm.Advisories, and LoadProbabilities reads Storm.StormList.
        _storm = theStorm
        InitilizeAdvisory()

    End Sub


#End Region

    Public Function Clone() As Advisory
        ' MemberwiseClone copies fields shallowly, so the clone shares Forecasts, the boundary
        ' collections, Probabilities and WatchesAndWarnings with the original. Changing one
        ' changes the other.
        Return DirectCast(Me.MemberwiseClone(), Advisory)
    End Function

    ''' <summary>
    ''' Fills missing 50, 34 and 64 kt radii at the 48- and 72-hour points, always using the 36-hour
    ''' point as the base. Each band is filled only when that point's maximum wind reaches the
    ''' band's threshold and the band's WindRangesComputed flag is false. Forecasts must hold
    ''' indexes up to 72.
    ''' </summary>
    Public Sub ComputeMissingWindRanges()

        ' This ratio carries across blocks. When the 36-hour maximum wind is 0 it is not
        ' recomputed, so it keeps its earlier value, or 0 on first use, which gives radii of 0.
        Dim RatioCorrectedForAbberentTimeDelta As Single

        If Forecasts(48).MaximumWindsKts >= 50 AndAlso Not Forecasts(48).WindForecast50Kt.WindRangesComputed Then
            If Forecasts(36).MaximumWindsKts > 0 Then
                ' For example, a 36-hour maximum of 60 kt and a 48-hour maximum of 75 kt give
                ' 1.25, so a 36-hour 50 kt radius of 40 becomes 50.
                RatioCorrectedForAbberentTimeDelta = CSng((Forecasts(48).MaximumWindsKts / Forecasts(36).MaximumWindsKts))
            End If
            Forecasts(48).WindForecast50Kt.NorthEast = CInt(Forecasts(36).WindForecast50Kt.NorthEast * RatioCorrectedForAbberentTimeDelta)
            Forecasts(48).WindForecast50Kt.NorthWest = CInt(Forecasts(36).WindForecast50Kt.NorthWest * RatioCorrectedForAbberentTimeDelta)
            Forecasts(48).WindForecast50Kt.SouthEast = CInt(Forecasts(36).WindForecast50Kt.SouthEast * RatioCorrectedForAbberentTimeDelta)
            Forecasts(48).WindForecast50Kt.SouthWest = CInt(Forecasts(36).WindForecast50Kt.SouthWest * RatioCorrectedForAbberentTimeDelta)
        End If

        If Forecasts(48).MaximumWindsKts >= 34 AndAlso Not Forecasts(48).WindForecast34Kt.WindRangesComputed Then
            ' The branch depends on the 50 kt band's WindRangesComputed flag, not on whether the
            ' block above just filled it. When the flag is false, the 34 kt radii are scaled by
            ' the wind ratio; otherwise they follow the change in the 50 kt radius.
            If Not Forecasts(48).WindForecast50Kt.WindRangesComputed Then
                If Forecasts(36).MaximumWindsKts > 0 Then
                    RatioCorrectedForAbberentTimeDelta = CSng((Forecasts(48).MaximumWindsKts / Forecasts(36).MaximumWindsKts))
                End If
                Forecasts(48).WindForecast34Kt.NorthEast = CInt(Forecasts(36).WindForecast34Kt.NorthEast * RatioCorrectedForAbberentTimeDelta)
                Forecasts(48).WindForecast34Kt.NorthWest = CInt(Forecasts(36).WindForecast34Kt.NorthWest * RatioCorrectedForAbberentTimeDelta)
                Forecasts(48).WindForecast34Kt.SouthEast = CInt(Forecasts(36).WindForecast34Kt.SouthEast * RatioCorrectedForAbberentTimeDelta)
                Forecasts(48).WindForecast34Kt.SouthWest = CInt(Forecasts(36).WindForecast34Kt.SouthWest * RatioCorrectedForAbberentTimeDelta)
            Else
                'You can lose ground due to having to obey other points
                Forecasts(48).WindForecast34Kt.NorthEast = Forecasts(36).WindForecast34Kt.NorthEast + Forecasts(48).WindForecast50Kt.NorthEast - Forecasts(36).WindForecast50Kt.NorthEast
                Forecasts(48).WindForecast34Kt.NorthWest = Forecasts(36).WindForecast34Kt.NorthWest + Forecasts(48).WindForecast50Kt.NorthWest - Forecasts(36).WindForecast50Kt.NorthWest
                Forecasts(48).WindForecast34Kt.SouthEast = Forecasts(36).WindForecast34Kt.SouthEast + Forecasts(48).WindForecast50Kt.SouthEast - Forecasts(36).WindForecast50Kt.SouthEast
                Forecasts(48).WindForecast34Kt.SouthWest = Forecasts(36).WindForecast34Kt.SouthWest + Forecasts(48).WindForecast50Kt.SouthWest - Forecasts(36).WindForecast50Kt.SouthWest

                ' The shifted value can go negative, so it is floored at 0. For example, 34 kt at
                ' 120 with 50 kt going from 60 to 50 gives 110, while 20 with 50 kt going from 60
                ' to 30 gives -10, stored as 0.
                If Forecasts(48).WindForecast34Kt.NorthEast < 0 Then Forecasts(48).WindForecast34Kt.NorthEast = 0
                If Forecasts(48).WindForecast34Kt.NorthWest < 0 Then Forecasts(48).WindForecast34Kt.NorthWest = 0
                If Forecasts(48).WindForecast34Kt.SouthEast < 0 Then Forecasts(48).WindForecast34Kt.SouthEast = 0
                If Forecasts(48).WindForecast34Kt.SouthWest < 0 Then Forecasts(48).WindForecast34Kt.SouthWest = 0
            End If
        End If

        ' The 64 kt radius is half of the same hour's 50 kt radius, so the 50 kt block must run
        ' first. CInt rounds halves to even, so 45 gives 22 and 47 gives 24.
        If Forecasts(48).MaximumWindsKts >= 64 AndAlso Not Forecasts(48).WindForecast64Kt.WindRangesComputed Then
            Forecasts(48).WindForecast64Kt.NorthEast = CInt(Forecasts(48).WindForecast50Kt.NorthEast / 2)
            Forecasts(48).WindForecast64Kt.NorthWest = CInt(Forecasts(48).WindForecast50Kt.NorthWest / 2)
            Forecasts(48).WindForecast64Kt.SouthEast = CInt(Forecasts(48).WindForecast50Kt.SouthEast / 2)
            Forecasts(48).WindForecast64Kt.SouthWest = CInt(Forecasts(48).WindForecast50Kt.SouthWest / 2)
        End If

        ' The 72-hour point is scaled from the 36-hour point, not from the 48-hour one. The ratio
        ' is the 72-hour maximum over the 36-hour maximum.
        If Forecasts(72).MaximumWindsKts >= 50 AndAlso Not Forecasts(72).WindForecast50Kt.WindRangesComputed Then
            If Forecasts(36).MaximumWindsKts > 0 Then
                RatioCorrectedForAbberentTimeDelta = CSng((Forecasts(72).MaximumWindsKts / Forecasts(36).MaximumWindsKts))
            End If
            Forecasts(72).WindForecast50Kt.NorthEast = CInt(Forecasts(36).WindForecast50Kt.NorthEast * RatioCorrectedForAbberentTimeDelta)
            Forecasts(72).WindForecast50Kt.NorthWest = CInt(Forecasts(36).WindForecast50Kt.NorthWest * RatioCorrectedForAbberentTimeDelta)
            Forecasts(72).WindForecast50Kt.SouthEast = CInt(Forecasts(36).WindForecast50Kt.SouthEast * RatioCorrectedForAbberentTimeDelta)
            Forecasts(72).WindForecast50Kt.SouthWest = CInt(Forecasts(36).WindForecast50Kt.SouthWest * RatioCorrectedForAbberentTimeDelta)
        End If

        ' Same two-way choice as for hour 48: scale by the wind ratio, or shift by the 50 kt
        ' change from hour 36, floored at 0.
        If Forecasts(72).MaximumWindsKts >= 34 AndAlso Not Forecasts(72).WindForecast34Kt.WindRangesComputed Then
            If Not Forecasts(72).WindForecast50Kt.WindRangesComputed Then
                If Forecasts(36).MaximumWindsKts > 0 Then
                    RatioCorrectedForAbberentTimeDelta = CSng((Forecasts(72).MaximumWindsKts / Forecasts(36).MaximumWindsKts))
                End If
                Forecasts(72).WindForecast34Kt.NorthEast = CInt(Forecasts(36).WindForecast34Kt.NorthEast * RatioCorrectedForAbberentTimeDelta)
                Forecasts(72).WindForecast34Kt.NorthWest = CInt(Forecasts(36).WindForecast34Kt.NorthWest * RatioCorrectedForAbberentTimeDelta)
                Forecasts(72).WindForecast34Kt.SouthEast = CInt(Forecasts(36).WindForecast34Kt.SouthEast * RatioCorrectedForAbberentTimeDelta)
                Forecasts(72).WindForecast34Kt.SouthWest = CInt(Forecasts(36).WindForecast34Kt.SouthWest * RatioCorrectedForAbberentTimeDelta)
            Else
                'You can lose ground due to having to obey other points
                Forecasts(72).WindForecast34Kt.NorthEast = Forecasts(36).WindForecast34Kt.NorthEast + Forecasts(72).WindForecast50Kt.NorthEast - Forecasts(36).WindForecast50Kt.NorthEast
                Forecasts(72).WindForecast34Kt.NorthWest = Forecasts(36).WindForecast34Kt.NorthWest + Forecasts(72).WindForecast50Kt.NorthWest - Forecasts(36).WindForecast50Kt.NorthWest
                Forecasts(72).WindForecast34Kt.SouthEast = Forecasts(36).WindForecast34Kt.SouthEast + Forecasts(72).WindForecast50Kt.SouthEast - Forecasts(36).WindForecast50Kt.SouthEast
                Forecasts(72).WindForecast34Kt.SouthWest = Forecasts(36).WindForecast34Kt.SouthWest + Forecasts(72).WindForecast50Kt.SouthWest - Forecasts(36).WindForecast50Kt.SouthWest

                If Forecasts(72).WindForecast34Kt.NorthEast < 0 Then Forecasts(72).WindForecast34Kt.NorthEast = 0
                If Forecasts(72).WindForecast34Kt.NorthWest < 0 Then Forecasts(72).WindForecast34Kt.NorthWest = 0
                If Forecasts(72).WindForecast34Kt.SouthEast < 0 Then Forecasts(72).WindForecast34Kt.SouthEast = 0
                If Forecasts(72).WindForecast34Kt.SouthWest < 0 Then Forecasts(72).WindForecast34Kt.SouthWest = 0
            End If
        End If

        ' Half the 72-hour 50 kt radius, with the same rounding of halves to even.
        If Forecasts(72).MaximumWindsKts >= 64 AndAlso Not Forecasts(72).WindForecast64Kt.WindRangesComputed Then
            Forecasts(72).WindForecast64Kt.NorthEast = CInt(Forecasts(72).WindForecast50Kt.NorthEast / 2)
            Forecasts(72).WindForecast64Kt.NorthWest = CInt(Forecasts(72).WindForecast50Kt.NorthWest / 2)
            Forecasts(72).WindForecast64Kt.SouthEast = CInt(Forecasts(72).WindForecast50Kt.SouthEast / 2)
            Forecasts(72).WindForecast64Kt.SouthWest = CInt(Forecasts(72).WindForecast50Kt.SouthWest / 2)
        End If
    End Sub

    ''' <summary>
    ''' This returns the factor that shrinks a longitude difference to match latitude degrees. It
    ''' falls as latitude rises and stays at 0.69 above 45. Negative latitudes use their absolute
    ''' value.
    ''' </summary>
    Public Function LonLatRatio(ByVal Lati As Single) As Single

        Dim lat As Single
        lat = Math.Abs(Lati)
        ' Each band is closed at its upper bound and starts 0.0001 above the previous one. A value
        ' inside such a gap, such as 15.00005, matches no band and reaches the final Else, which
        ' returns 0.99.
        If lat >= 0 AndAlso lat <= 15 Then
            Return 0.99

        ElseIf lat >= 15.0001 AndAlso lat <= 20 Then
            Return 0.975

        ElseIf lat >= 20.0001 AndAlso lat <= 25 Then
            Return 0.95

        ElseIf lat >= 25.0001 AndAlso lat <= 30 Then
            Return 0.92

        ElseIf lat >= 30.0001 AndAlso lat <= 35 Then
            Return 0.88

        ElseIf lat >= 35.0001 AndAlso lat <= 40 Then
            Return 0.83

        ElseIf lat >= 40.0001 AndAlso lat <= 45 Then
            Return 0.77

        ElseIf lat >= 45.0001 AndAlso lat <= 50 Then
            Return 0.69

        ElseIf lat > 50 Then
            Return 0.69

        Else
            Return 0.99
        End If

    End Function

    ''' <summary>
    ''' Resets the same collections the private constructor creates and reparses the stored line.
    ''' _advID and _origAdvCount are not reset, so AdvID keeps its first value across reloads.
    ''' </summary>
    Public Sub ReloadAdvisory()

        _pastPoints = New LatLonPoint
        _forecastPoints = New LatLonPointCollection
        _watchesAndWarning = New WatchWarningCollection
        _direction = 99
        _speed = 99
        _forecasts = New StormForecastCollection
        _probabilities = New ArrayList
        _probabilitiesForecast = New ProbabilityForecastCollection

        InitilizeAdvisory()

    End Sub


    ''' <summary>
    ''' Passes rerun True, so the issuance-offset trimming and hour renumbering are skipped. Only
    ''' the current anchors (entries whose Interpolated flag is false) are interpolated and smoothed
    ''' again, then speeds and wind ranges are recomputed.
    ''' </summary>
    Public Sub ReprocessAdvisory()
        ComputeHourlyPosits(Forecasts, True)
        ComputeStormSpeed(Forecasts)
        ComputeHourlyRanges(Forecasts)

    End Sub

    Public Sub ResetForecasts()
        ' Discards every current entry, parsed ones included, and rebuilds empty hourly
        ' placeholders timed from DateTimeUTC.
        CreateHourlyForecasts(Forecasts)
    End Sub

    ''' <summary>
    ''' Replaces the collection on every call. Each element of the array must be an
    ''' A_PublicSubs.LatLon, because the loop variable is typed as that structure.
    ''' </summary>
    Public Sub SetBoundryArray(ByVal thePoints As Array)
        Dim pnt As Global.Ellaza.A_PublicSubs.LatLon

        _boundryArray = New LatLonPointCollection

        For Each pnt In thePoints
            _boundryArray.Add(New LatLonPoint(pnt.Lat, pnt.Lon))
        Next

    End Sub

    Public Sub SetBoundryExtArray(ByVal thePoints As Array)
        Dim pnt As Global.Ellaza.A_PublicSubs.LatLon
       
        _boundryExtArray = New LatLonPointCollection

        For Each pnt In thePoints
            _boundryExtArray.Add(New LatLonPoint(pnt.Lat, pnt.Lon))
        Next

    End Sub

    Public Sub SetBoundryPuls34kArray(ByVal thePoints As Array)
        Dim pnt As Global.Ellaza.A_PublicSubs.LatLon

        _boundryPlus34kArray = New LatLonPointCollection

        For Each pnt In thePoints
            _boundryPlus34kArray.Add(New LatLonPoint(pnt.Lat, pnt.Lon))
        Next

    End Sub

    ''' <summary>
    ''' Clamps the requested hour into 0 to Count-1. For example, with 121 entries, 130 selects 120
    ''' and -5 selects 0.
    ''' </summary>
    Public Sub SelectHour(ByVal hour As Integer)

        If hour < 0 Then hour = 0
        If hour > Forecasts.Count - 1 Then hour = Forecasts.Count - 1
        CurrentHour = hour

    End Sub

    ''' <summary>
    ''' Only the upper bound is enforced, so a negative jump can take CurrentHour below 0. For
    ''' example, 118 plus 6 with 121 entries stops at 120.
    ''' </summary>
    Public Sub SelectNextHour(ByVal hoursToJump As Integer)
        CurrentHour += hoursToJump
        If CurrentHour > Forecasts.Count - 1 Then CurrentHour = Forecasts.Count - 1
    End Sub

    ''' <summary>
    ''' The absolute value means this always moves backward, whatever sign is passed. The result is
    ''' floored at 0.
    ''' </summary>
    Public Sub SelectPreviousHour(ByVal hoursToJump As Integer)
        CurrentHour -= Math.Abs(hoursToJump)
        If CurrentHour < 0 Then CurrentHour = 0
    End Sub


#Region " Private Functions and Subs "

    ' ******************************************************
    ' ******************************************************
    ' Akima Spline
    ' ******************************************************
    ' ******************************************************

    Private Sub Akima(ByVal xc() As Integer, ByVal yc() As Double, ByVal ac As Double())

        ' This subroutine calculates strengths "a" for each control point pair

        Dim ucn As Integer, m() As Double, i As Integer
        ' xc holds the x positions (hours) and yc the values. ac must be sized like xc and
        ' receives one slope per control point.
        Dim n1 As Double, x1 As Double, x2 As Double

        Try
            ' ucn is the last index, so there are ucn+1 points and ucn segments. m is padded to
            ' ucn+2 so the weight step below can read m(i+2) at the last point.
            ucn = UBound(xc)
            ReDim m(ucn + 2)
            For i = 1 To ucn
                n1 = yc(i) - yc(i - 1)
                x1 = xc(i) - xc(i - 1)
                ' Two control points at the same hour would divide by zero. The gap is replaced by
                ' 1e-60, which makes the slope very large instead of failing.
                If x1 = 0 Then x1 = 1 / (10 ^ 60)
                m(i) = n1 / x1
            Next i
            ' The secant slopes are copied outward at both ends. m(0) equals m(1), so ac(0) takes
            ' the first segment's slope, and m(ucn+1) equals m(ucn), so ac(ucn) takes the last
            ' segment's slope.
            m(0) = m(1)
            m(ucn + 1) = m(ucn)
            m(ucn + 2) = m(ucn)
            ' Each point's slope mixes its left slope m(i) and its right slope m(i+1). Each side
            ' is weighted by how much the slopes on the opposite side differ, so a point next to a
            ' sharp bend leans toward its smoother side.
            For i = 0 To ucn
                x1 = Math.Abs(m(i + 1) - m(i + 2))
                If i = 0 Then
                    x2 = 0
                Else
                    x2 = Math.Abs(m(i) - m(i - 1))
                End If
                If m(i) = m(i + 1) Then
                    ac(i) = m(i)
                Else
                    ' When both weights are 0, the two neighbouring slopes are averaged instead of
                    ' dividing 0 by 0.
                    If x2 = 0 And x1 = 0 Then
                        ac(i) = (m(i) + m(i + 1)) / 2
                    Else
                        ' For example, m(i)=1 and m(i+1)=3, with right difference x1=2 and left
                        ' difference x2=0, give (1*2+3*0)/2 = 1. That matches the flat left side.
                        ac(i) = ((m(i) * x1) + (m(i + 1) * x2)) / (x2 + x1)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Evaluates the spline at x using the control arrays and the slopes from Akima. Any exception
    ''' is swallowed, and the function then returns 0.0.
    ''' </summary>
    Private Function AkimaOutput(ByVal x As Double, ByVal xc() As Integer, ByVal yc() As Double, ByVal ac As Double()) As Double

        ' This function calculates a particular point "y" for any given x

        Dim i As Integer, n1 As Double, h01 As Double, h11 As Double, ucn As Integer
        Dim xx1 As Double, t10 As Double, t11 As Double

        Try
            ucn = UBound(xc)

            ' ------------------------
            ' Bounds checking 
            ' Just extend "a" for x-values outside of initial and end points
            If (x < xc(0)) Then x = xc(0)
            ' Clamping means x values past either end return the end control values exactly.
            If (x > xc(ucn)) Then x = xc(ucn)
            ' ------------------------

            For i = 1 To ucn
                ' Finds the first control point at or right of x, so the segment used is from i-1
                ' to i. A value equal to xc(0) still uses the first segment, because the loop
                ' starts at 1.
                If x <= xc(i) Then Exit For
            Next
            ' After a full loop i is ucn+1, so it is pulled back to the last segment.
            If ucn < i Then
                i = ucn
            End If
            n1 = xc(i) - xc(i - 1)
            ' A zero-width segment gets a tiny width, as in Akima, so the division below cannot
            ' fail.
            If n1 = 0 Then n1 = 1 / (10 ^ 60)
            ' xx1 is the position within the segment, from 0 at the left point to 1 at the right
            ' one.
            xx1 = (x - xc(i - 1)) / n1
            ' This equals the cubic Hermite basis 2t^3-3t^2+1, written around t=0.5. It gives 1 at
            ' t=0, 0 at t=1 and 0.5 at t=0.5.
            h01 = 1.25 - 1.5 * xx1 + 2 * ((xx1 - 0.5) ^ 3)
            h11 = 1 - h01
            t10 = xx1 * (xx1 - 1) * (xx1 - 1)
            t11 = xx1 * xx1 * (xx1 - 1)
            ' The two slope terms vanish at both ends of the segment, so the curve passes exactly
            ' through every control value. It bends between points according to the slopes ac(i-1)
            ' and ac(i).
            AkimaOutput = yc(i - 1) * h01 + yc(i) * h11 + ac(i - 1) * n1 * t10 + ac(i) * n1 * t11
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Smooths the whole hourly track. The official forecasts are the control points, hour against
    ''' latitude and then hour against longitude, and every hourly entry is overwritten with the
    ''' spline value at its index.
    ''' </summary>
    Private Sub AkimaSplineTrack(ByVal theForecasts As StormForecastCollection)

        Dim uc(), aStrength() As Double
        Dim f As Short
        Dim cc As Integer
        Dim controlPoints As Short
        Dim controlHour() As Integer
        Dim controlLat() As Double

        controlPoints = CShort(theForecasts.OfficialForecasts.Count) ' The total number of points (official forecast) in the forecast
        ' The spline needs at least two points, so a single official point still asks for a second
        ' control slot.
        If controlPoints = 1 Then controlPoints = 2

        ' dimensioned arrays
        ReDim controlLat(controlPoints - 1)
        ' Control slots are filled by index from OfficialForecasts, and at most 8 slots are set.
        ReDim controlHour(controlPoints - 1)
        ReDim aStrength(controlPoints - 1)

        If controlPoints >= 1 Then
            controlLat(0) = theForecasts.OfficialForecasts(0).LatLon.Lat
            controlHour(0) = theForecasts.OfficialForecasts(0).Hour
        End If
        If controlPoints >= 2 Then
            controlLat(1) = theForecasts.OfficialForecasts(1).LatLon.Lat
            controlHour(1) = theForecasts.OfficialForecasts(1).Hour
        End If
        If controlPoints >= 3 Then
            controlLat(2) = theForecasts.OfficialForecasts(2).LatLon.Lat
            controlHour(2) = theForecasts.OfficialForecasts(2).Hour
        End If
        If controlPoints >= 4 Then
            controlLat(3) = theForecasts.OfficialForecasts(3).LatLon.Lat
            controlHour(3) = theForecasts.OfficialForecasts(3).Hour
        End If
        If controlPoints >= 5 Then
            controlLat(4) = theForecasts.OfficialForecasts(4).LatLon.Lat
            controlHour(4) = theForecasts.OfficialForecasts(4).Hour
        End If
        If controlPoints >= 6 Then
            controlLat(5) = theForecasts.OfficialForecasts(5).LatLon.Lat
            controlHour(5) = theForecasts.OfficialForecasts(5).Hour
        End If
        If controlPoints >= 7 Then
            controlLat(6) = theForecasts.OfficialForecasts(6).LatLon.Lat
            controlHour(6) = theForecasts.OfficialForecasts(6).Hour
        End If
        If controlPoints >= 8 Then
            controlLat(7) = theForecasts.OfficialForecasts(7).LatLon.Lat
            controlHour(7) = theForecasts.OfficialForecasts(7).Hour
        End If

        ' uc holds the spline output for one pass. It is reused for the longitude pass after the
        ' latitude pass has been copied out.
        ReDim FcstAkimaLat(theForecasts.Count - 1)
        ReDim FcstAkimaLon(theForecasts.Count - 1)
        ReDim uc(theForecasts.Count - 1)

        For f = 0 To controlPoints - 1
            aStrength(f) = 0
        Next f
        ' The spline is evaluated at x = f, so the control hours must equal list indices for the
        ' output to line up with the forecasts.
        'solve for "strength" of each point
        Akima(controlHour, controlLat, aStrength)
        'output values for each point along spline
        For f = 0 To theForecasts.Count - 1
            uc(f) = AkimaOutput(CDbl(f), controlHour, controlLat, aStrength)
            FcstAkimaLat(f) = CSng(uc(f))
        Next f
        ' The longitude pass reuses controlLat and aStrength. Akima recomputes every slope, so
        ' nothing from the latitude pass leaks into it.
        If controlPoints >= 1 Then
            controlLat(0) = theForecasts.OfficialForecasts(0).LatLon.Lon
            controlHour(0) = theForecasts.OfficialForecasts(0).Hour
        End If
        If controlPoints >= 2 Then
            controlLat(1) = theForecasts.OfficialForecasts(1).LatLon.Lon
            controlHour(1) = theForecasts.OfficialForecasts(1).Hour
        End If
        If controlPoints >= 3 Then
            controlLat(2) = theForecasts.OfficialForecasts(2).LatLon.Lon
            controlHour(2) = theForecasts.OfficialForecasts(2).Hour
        End If
        If controlPoints >= 4 Then
            controlLat(3) = theForecasts.OfficialForecasts(3).LatLon.Lon
            controlHour(3) = theForecasts.OfficialForecasts(3).Hour
        End If
        If controlPoints >= 5 Then
            controlLat(4) = theForecasts.OfficialForecasts(4).LatLon.Lon
            controlHour(4) = theForecasts.OfficialForecasts(4).Hour
        End If
        If controlPoints >= 6 Then
            controlLat(5) = theForecasts.OfficialForecasts(5).LatLon.Lon
            controlHour(5) = theForecasts.OfficialForecasts(5).Hour
        End If
        If controlPoints >= 7 Then
            controlLat(6) = theForecasts.OfficialForecasts(6).LatLon.Lon
            controlHour(6) = theForecasts.OfficialForecasts(6).Hour
        End If
        If controlPoints >= 8 Then
            controlLat(7) = theForecasts.OfficialForecasts(7).LatLon.Lon
            controlHour(7) = theForecasts.OfficialForecasts(7).Hour
        End If


        'solve for "strength" of each point
        Akima(controlHour, controlLat, aStrength)
        'output values for each point along spline
        For f = 0 To theForecasts.Count - 1
            uc(f) = AkimaOutput(CDbl(f), controlHour, controlLat, aStrength)
            FcstAkimaLon(f) = CSng(uc(f))
        Next f


        ' Every entry is rewritten here, anchors included. At anchors the spline returns the
        ' original values, provided the hours equal the indexes. Every shown call passes Forecasts
        ' itself, so its count matches theForecasts.
        For cc = 0 To Forecasts.Count - 1 'setup to start computing derived positions
            theForecasts(cc).LatLon.Lon = FcstAkimaLon(cc)
            theForecasts(cc).LatLon.Lat = FcstAkimaLat(cc)
        Next

    End Sub

    ''' <summary>
    ''' Fills the entries strictly between two anchor indexes with equal steps. Indexes are treated
    ''' as hours, and every filled entry is marked Interpolated.
    ''' </summary>
    Private Sub CalcPositsPositions(ByVal lastForecastHour As Integer, ByVal nextForecastHour As Integer, ByVal theForecasts As StormForecastCollection)

        Dim deltaLat, deltaLon As Single
        Dim i, j As Integer

        ' Keeps both ends inside the 0 to 120 hourly range before they are used as indexes.
        If lastForecastHour < 0 Then lastForecastHour = 0
        If nextForecastHour > 120 Then nextForecastHour = 120

        ' For example, latitude 20.0 at index 0 and 21.0 at index 12 give a step of 0.0833 per
        ' hour.
        deltaLat = CSng((theForecasts(nextForecastHour).LatLon.Lat - theForecasts(lastForecastHour).LatLon.Lat) / (nextForecastHour - lastForecastHour))
        deltaLon = CSng((theForecasts(nextForecastHour).LatLon.Lon - theForecasts(lastForecastHour).LatLon.Lon) / (nextForecastHour - lastForecastHour))

        ' Rounding the step to 2 decimals accumulates. With a step of 0.08, indexes 1 to 11 get
        ' 20.08 to 20.88, and the jump to 21.0 at index 12 takes up the remainder.
        deltaLat = Math.Round(deltaLat, 2)
        deltaLon = Math.Round(deltaLon, 2)

        For i = (lastForecastHour + 1) To (nextForecastHour - 1)
            theForecasts(i).LatLon.Lat = theForecasts(i - 1).LatLon.Lat + deltaLat
            theForecasts(i).LatLon.Lon = theForecasts(i - 1).LatLon.Lon + deltaLon
            theForecasts(i).Interpolated = True

        Next i

    End Sub

    ''' <summary>
    ''' Prepares the hourly track. On the first pass it shifts entries by an offset worked out from
    ''' the advisory hour. It then joins each pair of consecutive anchors linearly and smooths the
    ''' result with AkimaSplineTrack.
    ''' </summary>
    Private Sub ComputeHourlyPosits(ByVal theForecasts As StormForecastCollection, ByVal rerun As Boolean)
        Dim hour As Integer
        Dim sf As StormForecast
        Dim forecastIndex As Integer
        Dim i, j As Integer

        If Not rerun Then
            Dim issuanceOffset As Integer
            ' The offset depends on where the UTC hour falls in 6-hour bands and on the next-cycle
            ' flag. For example, 17 UTC without the flag gives 2; with the flag it gives -4, which
            ' is later raised to -3; 1 UTC without the flag gives 4.
            Select Case DateTimeUTC.Hour
                Case 0, 1, 2
                    If ForecastOnNextCycle Then
                        issuanceOffset = DateTimeUTC.Hour - 3
                    Else
                        issuanceOffset = DateTimeUTC.Hour + 3
                    End If
                Case 3, 4, 5, 6, 7, 8
                    If ForecastOnNextCycle Then
                        issuanceOffset = DateTimeUTC.Hour - 9
                    Else
                        issuanceOffset = DateTimeUTC.Hour - 3
                    End If
                Case 9, 10, 11, 12, 13, 14
                    If ForecastOnNextCycle Then
                        issuanceOffset = DateTimeUTC.Hour - 15
                    Else
                        issuanceOffset = DateTimeUTC.Hour - 9
                    End If
                Case 15, 16, 17, 18, 19, 20
                    If ForecastOnNextCycle Then
                        issuanceOffset = DateTimeUTC.Hour - 21
                    Else
                        issuanceOffset = DateTimeUTC.Hour - 15
                    End If
                Case 21, 22, 23
                    If ForecastOnNextCycle Then
                        issuanceOffset = DateTimeUTC.Hour - 27
                    Else
                        issuanceOffset = DateTimeUTC.Hour - 21
                    End If
                    
            End Select

            ' The floor of -3 makes the removal count below zero or more. It is 0 at offset -3 and
            ' reaches 8 at offset 5.
            If issuanceOffset < -3 Then issuanceOffset = -3

            ' Removes 3 plus offset entries starting at index 1, so the hour-0 point stays first
            ' and every later point moves down. For example, at offset 0 three entries go, and the
            ' point inserted at index 12 ends at index 9.
            For i = 1 To (12 - (9 - issuanceOffset))
                theForecasts.RemoveAt(1)
            Next
            ' Appends the same number of new entries, so the count is unchanged by the shift.
            For i = 1 To (12 - (9 - issuanceOffset))
                theForecasts.Add(New StormForecast(Me))
            Next

            ' Hours are renumbered by position, and every entry stores the shift count. At offset
            ' 0, IssuanceOffset is 3 on all entries.
            hour = 0
            For Each sf In theForecasts
                sf.Hour = hour
                sf.IssuanceOffset = 12 - (9 - issuanceOffset)
                hour += 1
            Next
        End If

        ' Anchors are entries whose Interpolated flag is false; the parser sets it false on each
        ' parsed point. The inner search stops at Count-2, so the last entry is never taken as a
        ' closing anchor.
        For forecastIndex = 0 To theForecasts.Count - 2
            If Not theForecasts(forecastIndex).Interpolated Then
                For i = forecastIndex + 1 To theForecasts.Count - 2
                    If Not theForecasts(i).Interpolated Then
                        CalcPositsPositions(forecastIndex, i, theForecasts)
                        ' Setting the loop variable to i-1 makes Next continue at i. The closing
                        ' anchor then opens the next span, and the filled entries are not
                        ' rescanned.
                        forecastIndex = i - 1
                        Exit For
                    End If
                Next
            End If
        Next
        ' Runs after the linear fill. The spline keeps the anchors and replaces the straight
        ' segments between them.
        AkimaSplineTrack(theForecasts)


    End Sub

    ''' <summary>
    ''' Official forecasts get their wind ranges first, with -999 meaning no previous hour. The
    ''' interpreted ones follow in order, each receiving the OverlandHour left by the one before it.
    ''' </summary>
    Private Sub ComputeHourlyRanges(ByVal theForecasts As StormForecastCollection)
        Dim prevHour As Integer
        Dim sf As StormForecast

        'Compute ranges for hours when NHC put them out
        For Each sf In theForecasts.OfficialForecasts
            sf.CalculateWindRanges(-999)
        Next

        'Compute ranges for between hours
        prevHour = -999
        ' prevHour starts at -999 again for the interpreted chain. Only interpreted entries pass
        ' their OverlandHour along.
        For Each sf In theForecasts.InterpretedForecasts
            sf.CalculateWindRanges(prevHour)
            prevHour = sf.OverlandHour
        Next

    End Sub

    ''' <summary>
    ''' Works out the forward speed in knots for each hour from the position change since the
    ''' previous hour. It also stores the mean of hours 1 to 36 in ForwardSpeedNext36Hours.
    ''' </summary>
    Private Sub ComputeStormSpeed(ByVal theForecasts As StormForecastCollection)
        Dim diffLat, diffLon, latLonRatio As Single
        Dim hypTheta, costheta, totalSpeed As Single
        Dim i As Integer
        Dim stopHour As Short

        totalSpeed = 0
        stopHour = 72

        ' Speeds are computed through hour 72, or through the last hour when the line carried
        ' extended points.
        If Has5DayForecast Then
            stopHour = theForecasts.Count - 1
        End If


        ' Starts at 1 because each step compares hour i with hour i-1. Forecasts must hold at
        ' least stopHour+1 entries.
        For i = 1 To stopHour

            ' The longitude change is shrunk by the latitude factor of the later point before the
            ' distance is taken. For example, 0.04 degrees at 28 degrees becomes 0.04*0.92 =
            ' 0.0368.
            latLonRatio = LonLatRatio(theForecasts(i).LatLon.Lat)
            diffLat = Math.Abs(theForecasts(i - 1).LatLon.Lat - Forecasts(i).LatLon.Lat)
            diffLon = Math.Abs(theForecasts(i - 1).LatLon.Lon - Forecasts(i).LatLon.Lon)
            diffLon = diffLon * latLonRatio
            If diffLon = 0 Then diffLon = 0.0001
            hypTheta = CSng(Math.Atan((diffLat / diffLon)))
            costheta = CSng(Math.Cos(hypTheta))
            ' Dividing by cos(atan(dlat/dlon)) gives sqrt(dlat^2+dlon^2), the step length in
            ' degrees. Times 60 gives nautical miles in that hour, which is knots. For example,
            ' 0.03 and 0.04 give 0.05 degrees, or 3 kt.
            If costheta <> 0 Then theForecasts(i).StormSpeedKTS = CDec(diffLon / costheta * 60)
            ' Hours 1 to 36 are summed, so the average below always divides by 36, even when
            ' stopHour is smaller.
            If i <= 36 Then totalSpeed = totalSpeed + CSng(theForecasts(i).StormSpeedKTS)
        Next i
        ' Hour 0 has no previous point, so it copies hour 1's speed.
        theForecasts(0).StormSpeedKTS = theForecasts(1).StormSpeedKTS
        ForwardSpeedNext36Hours = totalSpeed / 36
    End Sub

    ''' <summary>
    ''' Rebuilds the collection as one empty forecast per hour from Hour_0 to Hour_120, each timed
    ''' at the advisory time plus that many hours. DateTimeUTC must be set first.
    ''' </summary>
    Private Sub CreateHourlyForecasts(ByVal theForecasts As StormForecastCollection)
        Dim fore As StormForecast

        theForecasts.Clear()

        For i As Integer = ForecastTimes.Hour_0 To ForecastTimes.Hour_120
            fore = New StormForecast(Me)
            fore.ForecastTimeUTC = DateTimeUTC.AddHours(i)
            theForecasts.Add(fore)

        Next
    End Sub

    Private Sub InitilizeAdvisory()

        ' A blank line leaves the advisory with only the defaults from the constructor, and no
        ' track is computed.
        If AdvisoryLine.Trim.Length = 0 Then Return
        ' The order matters: parsing creates the anchors and the probability flags, the track step
        ' needs those anchors, and the speed and range steps need the hourly positions.
        LoadAdvisoryLine(AdvisoryLine)
        LoadProbabilities(AdvisoryLine)
        ComputeHourlyPosits(Forecasts, False)
        ComputeStormSpeed(Forecasts)
        ComputeHourlyRanges(Forecasts)

    End Sub

    ''' <summary>
    ''' Reads the line one character at a time. Each value is the character code minus 32, so a
    ''' space reads as 0 and "!" as 1, and the 1-based position picks the field. A line that ends
    ''' early just leaves the later fields at their defaults; a line ending inside a position block
    ''' never inserts that block's point.
    ''' </summary>
    Private Sub LoadAdvisoryLine(ByVal advLine As String)
        ' sample advisory line
        '2223N87W 0000000005101008112834712 000005102125070000609209000000147910 00120512290000068075203650000422514132230000000002322000000145111 021002322105107011 011 120012523005801200300037100370057001400370035000000000000000000141101111111107101010101010005 000000

        Dim char0 As Char
        Dim val0 As Integer
        Dim forecast As StormForecast = Nothing
        Dim latV0 As Single
        Dim lonV0 As Single
        Dim currentPoint As LatLonPoint = Nothing
        Dim month, day, hour, pressureHundreds As Integer


        Dim persistIndex As Integer = 0
        Dim probabilityType As Integer = 0
        Dim currentWatch As WatchWarning = Nothing

        ' Repeats the caller's blank check, so a direct call on an empty line also does nothing.
        If advLine.Trim.Length = 0 Then Exit Sub
        For i As Integer = 0 To advLine.Length - 1
            char0 = CChar(advLine.Substring(i, 1))
            val0 = CInt(Asc(char0)) - 32

            Select Case i + 1
                Case 1
                    ' Position 1 is the advisory type. Setting it also sets the suffix used by
                    ' AdvisoryNumber.
                    Me.AdvisoryType = CType(val0, AdvisoryTypes)

                Case 2
                    ' Position 2 becomes the identifier as a decimal string. For example, a value
                    ' of 14 gives "14".
                    Me.AdvisoryID = CStr(val0)

                Case 3
                    ' Position 3 is stored both as status and as type. Later positions compare the
                    ' status against 3 and 6 to choose the hemisphere and longitude handling.
                    Me.StormStatus = CType(val0, StormStatusTypes)
                    Me.StormType = CType(val0, StormTypes)

                Case 4
                    month = val0

                Case 5
                    day = val0

                Case 6
                    hour = val0

                    ' Positions 4 to 6 are month, day and hour, in the year given to the
                    ' constructor. An invalid month or day makes the DateTime constructor throw.
                    Me.DateTimeUTC = New DateTime(StormYear, month, day) _
                        .AddHours(hour)

                    ' The hourly placeholders are built here, once the time is known, so the
                    ' forecast times of the parsed points and of the placeholders share the same
                    ' base.
                    CreateHourlyForecasts(Forecasts)

                Case 7
                    pressureHundreds = val0

                Case 8
                    ' Pressure is a hundreds value plus a remainder. For example, 9 and 85 give
                    ' 985.
                    Me.Pressure = (pressureHundreds * 100) + val0

                Case 9
                    ' Positions 9 to 25 form the hour-0 block. The 17 values are maximum wind,
                    ' whole and hundredth latitude, whole and hundredth longitude, and then twelve
                    ' radii for the 64, 50 and 34 kt bands, each ordered NE, SE, SW, NW. Later
                    ' blocks repeat this layout.
                    forecast = New StormForecast(ForecastTimes.Hour_0, Me)
                    forecast.LatLon.MaxWind = val0
                    forecast.Interpolated = False
                    forecast.ForecastTimeUTC = Me.DateTimeUTC

                Case 10
                    latV0 = val0

                Case 11
                    ' For example, 23 and 45 give 23.45. With a status above 6 the value becomes
                    ' -23.45.
                    latV0 = latV0 + (val0 / 100)
                    If Me.StormStatus > 6 Then latV0 = -latV0 'Southern Hemisphere
                    currentPoint = New LatLonPoint
                    forecast.LatLon.Lat = latV0

                Case 12
                    lonV0 = val0

                Case 13
                    ' For example, 87 and 50 give 87.5. With a status above 3 the value becomes
                    ' 360-87.5 = 272.5.
                    lonV0 = lonV0 + (val0 / 100)
                    If Me.StormStatus > 3 Then lonV0 = 360 - lonV0 'No Atlantic or EastPac Basin, West Pac basin covers West and Bay of Bengal, South Pac covers East and Catalina Channel
                    currentPoint.Lon = lonV0
                    forecast.LatLon.Lon = lonV0

                Case 14
                    ' Radii come in steps of 5, so a value of 7 gives 35.
                    forecast.WindForecast64Kt.NorthEast = val0 * 5

                Case 15
                    forecast.WindForecast64Kt.SouthEast = val0 * 5

                Case 16
                    forecast.WindForecast64Kt.SouthWest = val0 * 5

                Case 17
                    forecast.WindForecast64Kt.NorthWest = val0 * 5

                Case 18
                    forecast.WindForecast50Kt.NorthEast = val0 * 5

                Case 19
                    forecast.WindForecast50Kt.SouthEast = val0 * 5

                Case 20
                    forecast.WindForecast50Kt.SouthWest = val0 * 5

                Case 21
                    forecast.WindForecast50Kt.NorthWest = val0 * 5

                Case 22
                    forecast.WindForecast34Kt.NorthEast = val0 * 5

                Case 23
                    forecast.WindForecast34Kt.SouthEast = val0 * 5

                Case 24
                    forecast.WindForecast34Kt.SouthWest = val0 * 5

                Case 25
                    forecast.WindForecast34Kt.NorthWest = val0 * 5
                    ' Insert adds in front of the placeholders instead of replacing one, so the
                    ' collection grows by one. Blocks are inserted at rising indexes, so each
                    ' earlier point keeps its index.
                    Forecasts.Insert(0, forecast)

                Case 26
                    ' Positions 26 to 42 are the 12-hour block, in the same layout as the hour-0
                    ' block, inserted at index 12.
                    forecast = New StormForecast(ForecastTimes.Hour_12, Me)
                    forecast.LatLon.MaxWind = val0
                    forecast.Interpolated = False
                    forecast.ForecastTimeUTC = Me.DateTimeUTC.AddHours(12)

                Case 27
                    latV0 = val0

                Case 28
                    latV0 = latV0 + (val0 / 100)
                    If Me.StormStatus > 6 Then latV0 = -latV0 'Southern Hemisphere
                    currentPoint = New LatLonPoint
                    forecast.LatLon.Lat = latV0

                Case 29
                    lonV0 = val0

                Case 30
                    lonV0 = lonV0 + (val0 / 100)
                    If Me.StormStatus > 3 Then lonV0 = 360 - lonV0 'No Atlantic or EastPac Basin, West Pac basin covers West and Bay of Bengal, South Pac covers East and Catalina Channel
                    currentPoint.Lon = lonV0
                    forecast.LatLon.Lon = lonV0

                Case 31
                    forecast.WindForecast64Kt.NorthEast = val0 * 5

                Case 32
                    forecast.WindForecast64Kt.SouthEast = val0 * 5

                Case 33
                    forecast.WindForecast64Kt.SouthWest = val0 * 5

                Case 34
                    forecast.WindForecast64Kt.NorthWest = val0 * 5

                Case 35
                    forecast.WindForecast50Kt.NorthEast = val0 * 5

                Case 36
                    forecast.WindForecast50Kt.SouthEast = val0 * 5

                Case 37
                    forecast.WindForecast50Kt.SouthWest = val0 * 5

                Case 38
                    forecast.WindForecast50Kt.NorthWest = val0 * 5

                Case 39
                    forecast.WindForecast34Kt.NorthEast = val0 * 5

                Case 40
                    forecast.WindForecast34Kt.SouthEast = val0 * 5

                Case 41
                    forecast.WindForecast34Kt.SouthWest = val0 * 5

                Case 42
                    forecast.WindForecast34Kt.NorthWest = val0 * 5
                    Forecasts.Insert(12, forecast)

                Case 43
                    ' Positions 43 to 59 are the 24-hour block, inserted at index 24.
                    forecast = New StormForecast(ForecastTimes.Hour_24, Me)
                    forecast.LatLon.MaxWind = val0
                    forecast.Interpolated = False
                    forecast.ForecastTimeUTC = Me.DateTimeUTC.AddHours(24)

                Case 44
                    latV0 = val0

                Case 45
                    latV0 = latV0 + (val0 / 100)
                    If Me.StormStatus > 6 Then latV0 = -latV0 'Southern Hemisphere
                    currentPoint = New LatLonPoint
                    forecast.LatLon.Lat = latV0

                Case 46
                    lonV0 = val0

                Case 47
                    lonV0 = lonV0 + (val0 / 100)
                    If Me.StormStatus > 3 Then lonV0 = 360 - lonV0 'No Atlantic or EastPac Basin, West Pac basin covers West and Bay of Bengal, South Pac covers East and Catalina Channel
                    currentPoint.Lon = lonV0
                    forecast.LatLon.Lon = lonV0

                Case 48
                    forecast.WindForecast64Kt.NorthEast = val0 * 5

                Case 49
                    forecast.WindForecast64Kt.SouthEast = val0 * 5

                Case 50
                    forecast.WindForecast64Kt.SouthWest = val0 * 5

                Case 51
                    forecast.WindForecast64Kt.NorthWest = val0 * 5

                Case 52
                    forecast.WindForecast50Kt.NorthEast = val0 * 5

                Case 53
                    forecast.WindForecast50Kt.SouthEast = val0 * 5

                Case 54
                    forecast.WindForecast50Kt.SouthWest = val0 * 5

                Case 55
                    forecast.WindForecast50Kt.NorthWest = val0 * 5

                Case 56
                    forecast.WindForecast34Kt.NorthEast = val0 * 5

                Case 57
                    forecast.WindForecast34Kt.SouthEast = val0 * 5

                Case 58
                    forecast.WindForecast34Kt.SouthWest = val0 * 5

                Case 59
                    forecast.WindForecast34Kt.NorthWest = val0 * 5
                    Forecasts.Insert(24, forecast)

                Case 60
                    ' Positions 60 to 76 are the 36-hour block, inserted at index 36.
                    ' ComputeMissingWindRanges later uses it as the base for hours 48 and 72.
                    forecast = New StormForecast(ForecastTimes.Hour_36, Me)
                    forecast.LatLon.MaxWind = val0
                    forecast.Interpolated = False
                    forecast.ForecastTimeUTC = Me.DateTimeUTC.AddHours(36)

                Case 61
                    latV0 = val0

                Case 62
                    latV0 = latV0 + (val0 / 100)
                    If Me.StormStatus > 6 Then latV0 = -latV0 'Southern Hemisphere
                    currentPoint = New LatLonPoint
                    forecast.LatLon.Lat = latV0

                Case 63
                    lonV0 = val0

                Case 64
                    lonV0 = lonV0 + (val0 / 100)
                    If Me.StormStatus > 3 Then lonV0 = 360 - lonV0 'No Atlantic or EastPac Basin, West Pac basin covers West and Bay of Bengal, South Pac covers East and Catalina Channel
                    currentPoint.Lon = lonV0
                    forecast.LatLon.Lon = lonV0

                Case 65
                    forecast.WindForecast64Kt.NorthEast = val0 * 5

                Case 66
                    forecast.WindForecast64Kt.SouthEast = val0 * 5

                Case 67
                    forecast.WindForecast64Kt.SouthWest = val0 * 5

                Case 68
                    forecast.WindForecast64Kt.NorthWest = val0 * 5

                Case 69
                    forecast.WindForecast50Kt.NorthEast = val0 * 5

                Case 70
                    forecast.WindForecast50Kt.SouthEast = val0 * 5

                Case 71
                    forecast.WindForecast50Kt.SouthWest = val0 * 5

                Case 72
                    forecast.WindForecast50Kt.NorthWest = val0 * 5

                Case 73
                    forecast.WindForecast34Kt.NorthEast = val0 * 5

                Case 74
                    forecast.WindForecast34Kt.SouthEast = val0 * 5

                Case 75
                    forecast.WindForecast34Kt.SouthWest = val0 * 5

                Case 76
                    forecast.WindForecast34Kt.NorthWest = val0 * 5
                    Forecasts.Insert(36, forecast)

                Case 77
                    ' Positions 77 to 93 are the 48-hour block, inserted at index 48.
                    forecast = New StormForecast(ForecastTimes.Hour_48, Me)
                    forecast.LatLon.MaxWind = val0
                    forecast.Interpolated = False
                    forecast.ForecastTimeUTC = Me.DateTimeUTC.AddHours(48)

                Case 78
                    latV0 = val0

                Case 79
                    latV0 = latV0 + (val0 / 100)
                    If StormStatus > 6 Then latV0 = -latV0 'Southern Hemisphere
                    currentPoint = New LatLonPoint
                    forecast.LatLon.Lat = latV0

                Case 80
                    lonV0 = val0

                Case 81
                    lonV0 = lonV0 + (val0 / 100)
                    If Me.StormStatus > 3 Then lonV0 = 360 - lonV0 'No Atlantic or EastPac Basin, West Pac basin covers West and Bay of Bengal, South Pac covers East and Catalina Channel
                    currentPoint.Lon = lonV0
                    forecast.LatLon.Lon = lonV0

                Case 82
                    forecast.WindForecast64Kt.NorthEast = val0 * 5

                Case 83
                    forecast.WindForecast64Kt.SouthEast = val0 * 5

                Case 84
                    forecast.WindForecast64Kt.SouthWest = val0 * 5

                Case 85
                    forecast.WindForecast64Kt.NorthWest = val0 * 5

                Case 86
                    forecast.WindForecast50Kt.NorthEast = val0 * 5

                Case 87
                    forecast.WindForecast50Kt.SouthEast = val0 * 5

                Case 88
                    forecast.WindForecast50Kt.SouthWest = val0 * 5

                Case 89
                    forecast.WindForecast50Kt.NorthWest = val0 * 5

                Case 90
                    forecast.WindForecast34Kt.NorthEast = val0 * 5

                Case 91
                    forecast.WindForecast34Kt.SouthEast = val0 * 5

                Case 92
                    forecast.WindForecast34Kt.SouthWest = val0 * 5

                Case 93
                    forecast.WindForecast34Kt.NorthWest = val0 * 5
                    Forecasts.Insert(48, forecast)

                Case 94
                    ' Positions 94 to 110 are the 72-hour block, inserted at index 72. No block
                    ' exists for hour 60.
                    forecast = New StormForecast(ForecastTimes.Hour_72, Me)

                    forecast.LatLon.MaxWind = val0
                    forecast.Interpolated = False
                    forecast.ForecastTimeUTC = Me.DateTimeUTC.AddHours(72)

                Case 95
                    latV0 = val0

                Case 96
                    latV0 = latV0 + (val0 / 100)
                    If Me.StormStatus > 6 Then latV0 = -latV0 'Southern Hemisphere
                    currentPoint = New LatLonPoint
                    forecast.LatLon.Lat = latV0

                Case 97
                    lonV0 = val0

                Case 98
                    lonV0 = lonV0 + (val0 / 100)
                    If Me.StormStatus > 3 Then lonV0 = 360 - lonV0 'No Atlantic or EastPac Basin, West Pac basin covers West and Bay of Bengal, South Pac covers East and Catalina Channel
                    currentPoint.Lon = lonV0
                    forecast.LatLon.Lon = lonV0

                Case 99
                    forecast.WindForecast64Kt.NorthEast = val0 * 5

                Case 100
                    forecast.WindForecast64Kt.SouthEast = val0 * 5

                Case 101
                    forecast.WindForecast64Kt.SouthWest = val0 * 5

                Case 102
                    forecast.WindForecast64Kt.NorthWest = val0 * 5

                Case 103
                    forecast.WindForecast50Kt.NorthEast = val0 * 5

                Case 104
                    forecast.WindForecast50Kt.SouthEast = val0 * 5

                Case 105
                    forecast.WindForecast50Kt.SouthWest = val0 * 5

                Case 106
                    forecast.WindForecast50Kt.NorthWest = val0 * 5

                Case 107
                    forecast.WindForecast34Kt.NorthEast = val0 * 5

                Case 108
                    forecast.WindForecast34Kt.SouthEast = val0 * 5

                Case 109
                    forecast.WindForecast34Kt.SouthWest = val0 * 5

                Case 110
                    forecast.WindForecast34Kt.NorthWest = val0 * 5
                    Forecasts.Insert(72, forecast)

                ' Positions 111 to 173 add 63 probability values. Position p lands at index p-111,
                ' so position 173 is index 62.
                Case 111, 113 To 173
                    Probabilities.Add(val0)

                ' From 2011 on, position 112 holds the alternate storm type, and a 0 is added
                ' instead. This keeps every later probability at the same index.
                Case 112
                    If StormYear < 2011 Then
                        Probabilities.Add(val0)
                    Else
                        Probabilities.Add(0)
                        AlternateStormType = CType(val0, AlternateStormTypes)
                    End If

                Case 174, 177, 180, 183, 186, 189, 192, 195, 198, 201, 204 'Could have dups in Pacific with western vs eastern Hem.
                    ' Positions 174 to 206 are eleven triples of type, start location and end
                    ' location. An entry is added to the list only when its end location is read.
                    currentWatch = New WatchWarning
                    currentWatch.Type = CType(val0, WatchWarning.WatchWarningType)

                Case 175, 178, 181, 184, 187, 190, 193, 196, 199, 202, 205
                    currentWatch.FromLocation = val0

                Case 176, 179, 182, 185, 188, 191, 194, 197, 200, 203, 206
                    currentWatch.ToLocation = val0
                    WatchesAndWarnings.Add(currentWatch)

                Case 207 To 217
                    ' Positions 207 to 217 set basins on entries 0 to 10 in the order they were
                    ' added. All eleven triples must already be in the list, which holds when the
                    ' line is complete and the collection started empty.
                    WatchesAndWarnings(persistIndex).Basin = CType(val0, WatchWarning.WatchWarningBasinTypes)
                    persistIndex += 1

                Case 218
                    ' Positions 218 to 234 are the 96-hour block. Positions 235 to 251 are the
                    ' 120-hour block in the same layout.
                    forecast = New StormForecast(ForecastTimes.Hour_96, Me)
                    forecast.LatLon.MaxWind = val0
                    forecast.Interpolated = False
                    forecast.ForecastTimeUTC = Me.DateTimeUTC.AddHours(96)

                Case 219
                    latV0 = val0

                Case 220
                    latV0 = latV0 + (val0 / 100)
                    If Me.StormStatus > 6 Then latV0 = -latV0 'Southern Hemisphere
                    currentPoint = New LatLonPoint
                    forecast.LatLon.Lat = latV0

                Case 221
                    lonV0 = val0

                Case 222
                    lonV0 = lonV0 + (val0 / 100)
                    If Me.StormStatus > 3 Then lonV0 = 360 - lonV0 'No Atlantic or EastPac Basin, West Pac basin covers West and Bay of Bengal, South Pac covers East and Catalina Channel
                    currentPoint.Lon = lonV0
                    forecast.LatLon.Lon = lonV0


                Case 223
                    forecast.WindForecast64Kt.NorthEast = val0 * 5

                Case 224
                    forecast.WindForecast64Kt.SouthEast = val0 * 5

                Case 225
                    forecast.WindForecast64Kt.SouthWest = val0 * 5

                Case 226
                    forecast.WindForecast64Kt.NorthWest = val0 * 5

                Case 227
                    forecast.WindForecast50Kt.NorthEast = val0 * 5

                Case 228
                    forecast.WindForecast50Kt.SouthEast = val0 * 5

                Case 229
                    forecast.WindForecast50Kt.SouthWest = val0 * 5

                Case 230
                    forecast.WindForecast50Kt.NorthWest = val0 * 5

                Case 231
                    forecast.WindForecast34Kt.NorthEast = val0 * 5

                Case 232
                    forecast.WindForecast34Kt.SouthEast = val0 * 5

                Case 233
                    forecast.WindForecast34Kt.SouthWest = val0 * 5

                Case 234
                    forecast.WindForecast34Kt.NorthWest = val0 * 5
                    ' An extended point with both latitude and longitude at 0 is treated as
                    ' absent. It is not inserted, and it does not set the 5-day flag.
                    If forecast.LatLon.Lat <> 0 OrElse forecast.LatLon.Lon <> 0 Then
                        Forecasts.Insert(96, forecast)
                        _has5DayForecastOnEntry = True
                    End If

                Case 235
                    forecast = New StormForecast(ForecastTimes.Hour_120, Me)
                    forecast.LatLon.MaxWind = val0
                    forecast.Interpolated = False
                    forecast.ForecastTimeUTC = Me.DateTimeUTC.AddHours(120)

                Case 236
                    latV0 = val0

                Case 237
                    latV0 = latV0 + (val0 / 100)
                    If Me.StormStatus > 6 Then latV0 = -latV0 'Southern Hemisphere
                    currentPoint = New LatLonPoint
                    forecast.LatLon.Lat = latV0

                Case 238
                    lonV0 = val0

                Case 239
                    lonV0 = lonV0 + (val0 / 100)
                    If Me.StormStatus > 3 Then lonV0 = 360 - lonV0 'No Atlantic or EastPac Basin, West Pac basin covers West and Bay of Bengal, South Pac covers East and Catalina Channel
                    currentPoint.Lon = lonV0
                    forecast.LatLon.Lon = lonV0


                Case 240
                    forecast.WindForecast64Kt.NorthEast = val0 * 5

                Case 241
                    forecast.WindForecast64Kt.SouthEast = val0 * 5

                Case 242
                    forecast.WindForecast64Kt.SouthWest = val0 * 5

                Case 243
                    forecast.WindForecast64Kt.NorthWest = val0 * 5

                Case 244
                    forecast.WindForecast50Kt.NorthEast = val0 * 5

                Case 245
                    forecast.WindForecast50Kt.SouthEast = val0 * 5

                Case 246
                    forecast.WindForecast50Kt.SouthWest = val0 * 5

                Case 247
                    forecast.WindForecast50Kt.NorthWest = val0 * 5

                Case 248
                    forecast.WindForecast34Kt.NorthEast = val0 * 5

                Case 249
                    forecast.WindForecast34Kt.SouthEast = val0 * 5

                Case 250
                    forecast.WindForecast34Kt.SouthWest = val0 * 5

                Case 251
                    forecast.WindForecast34Kt.NorthWest = val0 * 5
                    If forecast.LatLon.Lat <> 0 OrElse forecast.LatLon.Lon <> 0 Then
                        Forecasts.Insert(120, forecast)
                        _has5DayForecastOnEntry = True
                    End If

                Case 252
                    ' Direction is stored in tens of degrees. For example, a value of 27 gives
                    ' 270, shown as W.
                    Me.AdvisoryDirectionDegrees = val0 * 10

                Case 253
                    Me.AdvisorySpeed = val0

                Case 254
                    ' A non-zero type at position 254 turns on HasWindProbabilities, which
                    ' LoadProbabilities requires before it reads anything.
                    probabilityType = val0
                    HasWindProbabilities = (probabilityType > 0)

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Reads per-location wind probabilities that follow the fixed fields. Each location found in
    ''' the storm list's master list receives its 34, 50 and 64 kt probabilities and is added to
    ''' ProbabilitiesForecasts.
    ''' </summary>
    Private Sub LoadProbabilities(ByVal advLine As String)
        ' sample probability string
        '{7{@Fw%f                                        Dc&KzDfQ_@Fw%f                                }

        If HasWindProbabilities AndAlso advLine.Length > 254 Then
            'load hurricane wind forecasts
        Else
            ' Nothing is read unless the line has characters past index 253 and the probability
            ' flag was set.
            Exit Sub
        End If

        Dim probabilityType As Integer
        Dim char0 As Char
        Dim val0 As Integer
        Dim locationForecast As ProbabilityForecast
        ' Everything from index 254 onward is counted in blocks of 4 characters.
        Dim probabilitiesString As String = advLine.Substring(254)
        Dim blocksMax As Integer = probabilitiesString.Length \ 4
        ' At least 8 blocks, or 32 characters, are needed. The loop below leaves the last 7 blocks
        ' unread.
        If blocksMax <= 7 Then Exit Sub

        ' The character at index 254 selects which location list to search. Each following block
        ' at indexes 255 to 258, 259 to 262, and so on holds a location code and then three
        ' probabilities.
        char0 = CChar(advLine.Substring(254, 1))
        val0 = Convert.ToInt32(char0) - 32
        probabilityType = val0
        ' For example, 45 characters from index 254 give 11 blocks, so k runs 1 to 4 and reads
        ' indexes 255 to 270.
        For k As Integer = 1 To blocksMax - 7
            char0 = CChar(advLine.Substring(254 + k * 4 - 3, 1))
            val0 = Convert.ToInt32(char0) - 32
            ' Location codes above 252 are skipped, and so are codes the master list does not
            ' find.
            If val0 <= 252 Then
                locationForecast = Me.Storm.StormList.WindProbabilitiesLocationMasterList.Find(probabilityType, val0)
                If locationForecast Is Nothing Then Continue For
                char0 = CChar(advLine.Substring(254 + k * 4 - 2, 1))
                val0 = Convert.ToInt32(char0) - 32
                ' Each probability is capped at 99.
                If val0 > 99 Then val0 = 99
                locationForecast.Probability34K = val0
                char0 = CChar(advLine.Substring(254 + k * 4 - 1, 1))
                val0 = Convert.ToInt32(char0) - 32
                If val0 > 99 Then val0 = 99
                locationForecast.Probability50K = val0
                char0 = CChar(advLine.Substring(254 + k * 4, 1))
                val0 = Convert.ToInt32(char0) - 32
                If val0 > 99 Then val0 = 99
                locationForecast.Probability64K = val0
                ' The object returned by Find is the one updated and added. Repeated codes for the
                ' same location add it again.
                Me.ProbabilitiesForecasts.Add(locationForecast)
            End If
        Next
    End Sub

#End Region

End Class
