Imports ThinkGeo.MapSuite.Core

''' <summary>
''' A projection that moves every longitude of its feature source by -offset degrees, so with an
''' offset of 360 a second copy of a shapefile repeats the map west of the dateline (105 E is
''' drawn at -255).
''' </summary>
Public Class OffsetProjection
    Inherits Projection

    Public Property offset As Double

    Protected Overrides Function ConvertToExternalProjectionCore(ByVal x As Double, ByVal y As Double) As PointShape
        Return New PointShape(x - offset, y)
    End Function

End Class
