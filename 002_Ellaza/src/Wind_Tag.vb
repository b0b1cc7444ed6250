''' <summary>
''' A LatLonPoint that also carries azimuth, bearing, range and forecast hour.
''' </summary>
Public Class Wind_Tag
    Inherits LatLonPoint

    Public Property Azimuth() As Decimal
    Public Property Bearing() As Integer
    Public Property Range() As Decimal
    Public Property ForecastHour() As Integer
End Class
