''' <summary>
''' Typed list of RainShape built on CollectionBase; each member forwards to the inner List, and
''' Clear is shadowed to call List.Clear. RainShapesDay copies the shapes whose ForecastDay equals
''' the given day into a new collection, in their original order. The shapes are shared references,
''' not clones, so changing one through the filtered result also changes it in the source.
''' </summary>
Public Class RainShapeCollection
    Inherits System.Collections.CollectionBase

    Default Public Property Item(ByVal index As Integer) As RainShape
        Get
            Return DirectCast(List(index), RainShape)
        End Get
        Set(ByVal Value As RainShape)
            List(index) = Value
        End Set
    End Property

    Public Function Add(ByVal value As RainShape) As Integer
        Return (List.Add(value))
    End Function

    Public Function IndexOf(ByVal value As RainShape) As Integer
        Return (List.IndexOf(value))
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As RainShape)
        List.Insert(index, value)
    End Sub

    Public Sub Remove(ByVal value As RainShape)
        List.Remove(value)
    End Sub

    Public Function Contains(ByVal value As RainShape) As Boolean
        Return (List.Contains(value))
    End Function

    Public Shadows Sub Clear()
        List.Clear()
    End Sub
    Public Function RainShapesDay(theDay As NHCProduct.RainDay) As RainShapeCollection
        Dim m_rainShapes As New RainShapeCollection()
        For Each s As RainShape In List
            If s.ForecastDay = theDay Then
                m_rainShapes.Add(s)
            End If
        Next
        Return m_rainShapes
    End Function
End Class
