' Holds settings for range marks around a center point: the center, whether they are shown, their
' spacing, and whether distances are nautical or statute miles. A new instance is hidden, has no
' center, uses a spacing of 100 and uses statute miles. The properties only store values and check
' nothing.
Imports GisToolkit


Public Class RangeMark
    Enum RangeMarkMilageType As Integer
        Nautical = 0
        Statute = 1
    End Enum
    Private _center As LatLonPoint
    Private _display As Boolean
    Private _inteval As Integer = 100
    Private _mileage As RangeMarkMilageType = RangeMarkMilageType.Statute

    Public Property Center() As LatLonPoint
        Get
            Return _center
        End Get
        Set(ByVal value As LatLonPoint)
            _center = value
        End Set
    End Property

    Public Property Display() As Boolean
        Get
            Return _display
        End Get
        Set(ByVal value As Boolean)
            _display = value
        End Set
    End Property

    Public Property Interval() As Integer
        Get
            Return _inteval
        End Get
        Set(ByVal value As Integer)
            _inteval = value
        End Set
    End Property

    Public Property Mileage() As RangeMarkMilageType
        Get
            Return _mileage
        End Get
        Set(ByVal value As RangeMarkMilageType)
            _mileage = value
        End Set
    End Property
End Class
