''' <summary>
''' Holds a set of river gage records and the time of the newest reading among them.
''' GetRiverGageData fills RiverGageShapes, either from a given file or from the latest data fetched
''' by RiverGageCollection. It then scans every gage with ValidData set and keeps the latest
''' observation time, which RiverGageDate reports in local time. RiverGageData is the per-gage
''' record: observed and forecast stages, rain series, flood thresholds and text lists.
''' </summary>
Public Class RiverGages
    Private _riverGageShapes As RiverGageCollection
    Private _riverGageDate As Date

    Public Property RiverGageShapes As RiverGageCollection
        Set(value As RiverGageCollection)
            _riverGageShapes = value
        End Set
        Get
            Return _riverGageShapes
        End Get
    End Property
    Public ReadOnly Property RiverGageDate As Date
        Get
            ' ToLocalTime treats the unspecified-kind value as UTC, so a reading at 12:00 appears
            ' shifted by the machine's UTC offset. Before any load, or when no gage is valid, the
            ' stored value is the default Date.
            Return _riverGageDate.ToLocalTime
        End Get
    End Property
    ''' <summary>
    ''' Ordered from no state, through levels below flood stage, to major flooding, with underlying
    ''' values 0 to 5 in that order. RiverGageData.RiverState starts at None.
    ''' </summary>
    Public Enum RiverCondition
        None
        Below5BelowFloodStage
        BelowFloodStage
        MinorFlood
        ModerateFlood
        MajorFlood
    End Enum
    ''' <summary>
    ''' Loads the gages and their readings. As in the module version, an empty or missing file name
    ''' falls back to latest.riv, fetched when missing or old. The date is the latest reading's
    ''' time (DTG "MM/DD HH", taken in the current year).
    ''' </summary>
    Public Sub GetRiverGageData(ByVal fileName As String)
        ' fileName.Trim needs a non-Nothing string. A blank name or a path that does not exist
        ' takes the fetch branch instead of reading the given file.
        If fileName.Trim.Length = 0 OrElse Not System.IO.File.Exists(fileName) Then
            ' A new collection is created on every call, so gages from an earlier load are not
            ' kept in RiverGageShapes.
            _riverGageShapes = New RiverGageCollection
            _riverGageShapes.GetLatestRiverGageData()
        Else
            _riverGageShapes = New RiverGageCollection(fileName)
        End If
        ' Only gages flagged ValidData count toward the date, and the stored date only moves
        ' forward: a reading earlier than the one already held is ignored.
        For Each gage As RiverGageData In _riverGageShapes
            If gage.ValidData Then
                ' For a DTG of "03/05 18", the first five characters plus "/" and the current year
                ' form "03/05/<year>". CDate parses this with the current culture's day/month
                ' order, and Val of the last two characters adds 18 hours. Val returns 0 for
                ' non-numeric text, so such an hour part adds nothing.
                Dim readingTime As Date = CDate(Strings.Left(gage.ObsDataLatestDTG, 5) & "/" & Now.Year).AddHours(Val(Strings.Right(gage.ObsDataLatestDTG, 2)))
                If readingTime > _riverGageDate Then _riverGageDate = readingTime
            End If
        Next
    End Sub
End Class

''' <summary>
''' Property-backed record for one river gage. The constructor creates all seven lists empty, so
''' callers can Add to them without null checks. Scalar fields keep their type defaults (zero,
''' False, Nothing) until they are set, and RiverState starts at None.
''' </summary>
Public Class RiverGageData
    Private _gageID As String
    Private _obsDataLatestDTG As String
    Private _obsData As List(Of Decimal)
    Private _forecastDataOffsetHours As Integer
    Private _forecastData As List(Of Decimal)
    Private _obdDataOnly As Boolean
    Private _validData As Boolean
    Private _floodStage As Decimal
    Private _riverState As RiverGages.RiverCondition = RiverGages.RiverCondition.None
    Private _riverTrend As Decimal
    Private _obsRainOffsetHours As Integer
    Private _obsRainData As List(Of Decimal)
    Private _forecastRainOffsetHours As Integer
    Private _forecastRainData As List(Of Decimal)
    Private _stateID As String
    Private _location As String
    Private _gageLatLon As LatLonPoint
    Private _msl As Decimal
    Private _forecasts As Boolean
    Private _floodCategoryLightFeet As Integer
    Private _floodCategoryModerateFeet As Integer
    Private _floodCategoryMajorFeet As Integer
    Private _impacts As List(Of String)
    Private _crests As List(Of String)
    Private _lowWater As List(Of String)
    Private _100YR As Integer
    Public Property GageID As String
        Get
            Return _gageID
        End Get
        Set(value As String)
            _gageID = value
        End Set
    End Property
    Public Property ObsDataLatestDTG As String
        Get
            Return _obsDataLatestDTG
        End Get
        Set(value As String)
            _obsDataLatestDTG = value
        End Set
    End Property
    Public Property OBSData As List(Of Decimal)
        Get
            Return _obsData
        End Get
        Set(value As List(Of Decimal))
            _obsData = value
        End Set
    End Property
    Public Property ForecastDataOffsetHours As Integer
        Get
            Return _forecastDataOffsetHours
        End Get
        Set(value As Integer)
            _forecastDataOffsetHours = value
        End Set
    End Property
    Public Property ForecastData As List(Of Decimal)
        Get
            Return _forecastData
        End Get
        Set(value As List(Of Decimal))
            _forecastData = value
        End Set
    End Property
    Public Property OBSDataOnly As Boolean
        Get
            Return _obdDataOnly
        End Get
        Set(value As Boolean)
            _obdDataOnly = value
        End Set
    End Property
    Public Property ValidData As Boolean
        Get
            Return _validData
        End Get
        Set(value As Boolean)
            _validData = value
        End Set
    End Property
    Public Property FloodStage As Decimal
        Get
            Return _floodStage
        End Get
        Set(value As Decimal)
            _floodStage = value
        End Set
    End Property
    Public Property RiverState As RiverGages.RiverCondition
        Get
            Return _riverState
        End Get
        Set(value As RiverGages.RiverCondition)
            _riverState = value
        End Set
    End Property
    Public Property RiverTrend As Decimal
        Get
            Return _riverTrend
        End Get
        Set(value As Decimal)
            _riverTrend = value
        End Set
    End Property
    Public Property OBSRainOffsetHours As Integer
        Get
            Return _obsRainOffsetHours
        End Get
        Set(value As Integer)
            _obsRainOffsetHours = value
        End Set
    End Property
    Public Property OBSRainData As List(Of Decimal)
        Get
            Return _obsRainData
        End Get
        Set(value As List(Of Decimal))
            _obsRainData = value
        End Set
    End Property
    Public Property ForecastRainOffsetHours As Integer
        Get
            Return _forecastRainOffsetHours
        End Get
        Set(value As Integer)
            _forecastRainOffsetHours = value
        End Set
    End Property
    Public Property ForecastRainData As List(Of Decimal)
        Get
            Return _forecastRainData
        End Get
        Set(value As List(Of Decimal))
            _forecastRainData = value
        End Set
    End Property
    ''' <summary>
    ''' Starts from 0 and keeps the largest forecast value, so an empty list or all-negative values
    ''' give 0; for example, forecasts 3.2, 5.7 and 4.1 give 5.7. ForecastData must not have been
    ''' set to Nothing.
    ''' </summary>
    Public ReadOnly Property HighestForecastDataAmount As Decimal
        Get
            Dim highestF As Decimal = 0
            Dim d As Decimal
            For Each d In ForecastData()
                If d > highestF Then
                    highestF = d
                End If
            Next
            Return highestF
        End Get
    End Property
    Public Property StateID As String
        Get
            Return _stateID
        End Get
        Set(value As String)
            _stateID = value
        End Set
    End Property
    Public Property Location As String
        Get
            Return _location
        End Get
        Set(value As String)
            _location = value
        End Set
    End Property
    Public Property GageLatLon As LatLonPoint
        Get
            Return _gageLatLon
        End Get
        Set(value As LatLonPoint)
            _gageLatLon = value
        End Set
    End Property
    Public Property MSL As Decimal
        Get
            Return _msl
        End Get
        Set(value As Decimal)
            _msl = value
        End Set
    End Property
    Public Property Forecasts As Boolean
        Get
            Return _forecasts
        End Get
        Set(value As Boolean)
            _forecasts = value
        End Set
    End Property
    Public Property FloodCategoryLightFeet As Integer
        Get
            Return _floodCategoryLightFeet
        End Get
        Set(value As Integer)
            _floodCategoryLightFeet = value
        End Set
    End Property
    Public Property FloodCategoryModerateFeet As Integer
        Get
            Return _floodCategoryModerateFeet
        End Get
        Set(value As Integer)
            _floodCategoryModerateFeet = value
        End Set
    End Property
    Public Property FloodCategoryMajorFeet As Integer
        Get
            Return _floodCategoryMajorFeet
        End Get
        Set(value As Integer)
            _floodCategoryMajorFeet = value
        End Set
    End Property
    Public Property Impacts As List(Of String)
        Get
            Return _impacts
        End Get
        Set(value As List(Of String))
            _impacts = value
        End Set
    End Property
    Public Property Crests As List(Of String)
        Get
            Return _crests
        End Get
        Set(value As List(Of String))
            _crests = value
        End Set
    End Property
    Public Property LowWater As List(Of String)
        Get
            Return _lowWater
        End Get
        Set(value As List(Of String))
            _lowWater = value
        End Set
    End Property
    Public Property YR100 As Integer
        Get
            Return _100YR
        End Get
        Set(value As Integer)
            _100YR = value
        End Set
    End Property
    ''' <summary>
    ''' Each instance gets its own list objects here. The setters can later replace a list, or set
    ''' it to Nothing.
    ''' </summary>
    Public Sub New()
        _obsData = New List(Of Decimal)
        _forecastData = New List(Of Decimal)
        _obsRainData = New List(Of Decimal)
        _forecastRainData = New List(Of Decimal)
        _crests = New List(Of String)
        _impacts = New List(Of String)
        _lowWater = New List(Of String)
    End Sub
End Class
