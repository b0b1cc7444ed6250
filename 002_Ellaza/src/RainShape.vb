''' <summary>
''' Holds one forecast rain area: a Decimal amount, the forecast day it belongs to and the lat/lon
''' points of its outline. Rain.GetQPFData creates one per amount line with the amount and section
''' number, then appends points through Points. PointsCount reads the count from that collection,
''' which starts empty rather than Nothing.
''' </summary>
Public Class RainShape
    Public Sub New()
    End Sub
    Public Sub New(ByVal rainAmount As Decimal)
        Me.RainAmount = rainAmount
    End Sub
    Public Sub New(ByVal rainAmount As Decimal, ByVal forecastDay As Integer)
        Me.RainAmount = rainAmount
        Me.ForecastDay = forecastDay
    End Sub
    Private _rainAmount As Decimal
    Public Property RainAmount As Decimal
        Get
            Return _rainAmount
        End Get
        Set(value As Decimal)
            _rainAmount = value
        End Set
    End Property
    Private _forecastDay As Integer
    Public Property ForecastDay As Integer
        Get
            Return _forecastDay
        End Get
        Set(value As Integer)
            _forecastDay = value
        End Set
    End Property
    Private _points As New LatLonPointCollection
    Public Property Points() As LatLonPointCollection
        Get
            Return _points
        End Get
        Set(value As LatLonPointCollection)
            _points = value
        End Set
    End Property
    Public ReadOnly Property PointsCount As Integer
        Get
            Return Points.Count
        End Get
    End Property

End Class
