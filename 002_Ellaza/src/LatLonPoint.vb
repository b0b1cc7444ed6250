''' <summary>
''' Holds one storm track point: a latitude/longitude pair as Singles plus the maximum wind, a
''' forecast hour, a UTC forecast time, a watch/warning behavior and a flag for interpolated points.
''' Every field sits behind a plain get/set property, so callers can fill a point piece by piece or
''' use one of the four constructors, which differ only in how many values they take at once.
''' </summary>
Public Class LatLonPoint
    Private _lat As Single
    Private _lon As Single
    Private _maxWind As Integer
    Private _hour As Integer
    Private _forecastTimeUTC As Date
    Private _behavior As Advisory.WatchWarnBehavior
    Private _interpolated As Boolean

    Public Property Lat() As Single
        Get
            Lat = _lat
        End Get
        Set(ByVal value As Single)
            _lat = value
        End Set
    End Property

    Public Property Lon() As Single
        Get
            Lon = _lon
        End Get
        Set(ByVal value As Single)
            _lon = value
        End Set
    End Property

    Public Property MaxWind() As Integer
        Get
            MaxWind = _maxWind
        End Get
        Set(ByVal value As Integer)
            _maxWind = value
        End Set
    End Property

    Public Property Hour() As Integer
        Get
            Hour = _hour
        End Get
        Set(ByVal value As Integer)
            _hour = value
        End Set
    End Property

    Public Property ForecastTimeUTC() As Date
        Get
            ForecastTimeUTC = _forecastTimeUTC
        End Get
        Set(ByVal value As Date)
            _forecastTimeUTC = value
        End Set
    End Property

    Public ReadOnly Property ForecastTimeLocal() As Date
        Get
            ' Computed on every read by passing ForecastTimeUTC through DateTime.ToLocalTime, so
            ' the result follows the machine's time zone; a value whose Kind is Unspecified is
            ' treated as UTC.
            ForecastTimeLocal = ForecastTimeUTC.ToLocalTime
        End Get
    End Property

    Public Property Behavior() As Advisory.WatchWarnBehavior
        Get
            Behavior = _behavior
        End Get
        Set(ByVal value As Advisory.WatchWarnBehavior)
            _behavior = value
        End Set
    End Property

    Public Property Interpolated() As Boolean
        Get
            Interpolated = _interpolated
        End Get
        Set(ByVal value As Boolean)
            _interpolated = value
        End Set
    End Property

    ''' <summary>
    ''' Each constructor sets Hour and MaxWind to 0 unless it is given them; the other fields keep
    ''' their type defaults.
    ''' </summary>
    Public Sub New()
        _hour = 0
        _maxWind = 0
    End Sub

    Public Sub New(ByVal Lat As Single, ByVal lon As Single)
        _lat = Lat
        _lon = lon
        _hour = 0
        _maxWind = 0
    End Sub

    Public Sub New(ByVal Lat As Single, ByVal lon As Single, ByVal maxWind As Integer)
        _lat = Lat
        _lon = lon
        _hour = 0
        _maxWind = maxWind
    End Sub
    Public Sub New(ByVal Lat As Single, ByVal lon As Single, ByVal maxWind As Integer, ByVal forecastHour As NHCProduct.ForecastTimes)
        _lat = Lat
        _lon = lon
        ' The ForecastTimes enum value is stored as its underlying integer, so Hour reads back
        ' that number rather than the enum.
        _hour = forecastHour
        _maxWind = maxWind
    End Sub
End Class
