''' <summary>
''' Describes one named watch/warning location: an ID, a basin, a behavior, a starting index and a
''' count of points, each held in a private field behind a get/set property with no checks or
''' derived values.
''' </summary>
Public Class WatchWarnLocation
    Private _id As Integer
    ''' <summary>
    ''' Kept as an Integer while the Basin property exposes WatchWarningBasinTypes, so each get and
    ''' set converts between the enum and its underlying number; a new instance reads back as USA,
    ''' the enum's zero member.
    ''' </summary>
    Private _basin As Integer
    Private _behavior As Advisory.WatchWarnBehavior
    Private _beginIndex As Integer
    Private _name As String
    Private _pointsCount As Integer

    Public Property ID() As Integer
        Get
            ID = _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    Public Property Basin() As WatchWarning.WatchWarningBasinTypes
        Get
            Basin = _basin
        End Get
        Set(ByVal value As WatchWarning.WatchWarningBasinTypes)
            _basin = value
        End Set
    End Property

    Public Property Behavior() As Advisory.WatchWarnBehavior
        Get
            Behavior = _behavior
        End Get
        Set(ByVal value As Advisory.WatchWarnBehavior)
            _behavior = value
        End Set
    End Property

    Public Property BeginIndex() As Integer
        Get
            BeginIndex = _beginIndex
        End Get
        Set(ByVal value As Integer)
            _beginIndex = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property PointsCount() As Integer
        Get
            PointsCount = _pointsCount
        End Get
        Set(ByVal value As Integer)
            _pointsCount = value
        End Set
    End Property
End Class
