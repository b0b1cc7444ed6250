''' <summary>
''' Holds one flood polygon: its lat/lon points, an integer type code and free date text.
''' Floods.GetFloodData builds one for each polygon it reads from an outlook file and adds points
''' through Points. Every constructor starts with an empty point collection, so Points is not
''' Nothing unless a caller assigns it.
''' </summary>
Public Class FloodShape
    Private _points As LatLonPointCollection
    Private _floodType As Integer
    Private _floodDates As String

    Public Sub New()
        _points = New LatLonPointCollection
    End Sub

    ''' <summary>
    ''' FloodDates stays Nothing with this overload; only the two-argument constructor sets it.
    ''' </summary>
    Public Sub New(ByVal floodType As Integer)
        Me.FloodType = floodType
        _points = New LatLonPointCollection

    End Sub
    Public Sub New(ByVal floodType As Integer, ByVal floodDates As String)
        Me.FloodType = floodType
        Me.FloodDates = floodDates
        _points = New LatLonPointCollection

    End Sub
    Public Property Points() As LatLonPointCollection
        Get
            Return _points
        End Get
        Set(ByVal value As LatLonPointCollection)
            _points = value
        End Set
    End Property
    ReadOnly Property PointsCount() As Integer
        Get
            Return Points.Count
        End Get
    End Property
    Public Property FloodType() As Integer
        Get
            Return _floodType
        End Get
        Set(ByVal value As Integer)
            _floodType = value
        End Set
    End Property
    Public Property FloodDates() As String
        Get
            Return _floodDates
        End Get
        Set(ByVal value As String)
            _floodDates = value
        End Set
    End Property


End Class
