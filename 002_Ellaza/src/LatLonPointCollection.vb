''' <summary>
''' Typed list of LatLonPoint objects over CollectionBase, kept in insertion order; each member
''' casts to or from LatLonPoint or forwards to the inner List.
''' </summary>
Public Class LatLonPointCollection
    Inherits CollectionBase

    Default Public Property Item(ByVal index As Integer) As LatLonPoint
        Get
            Return CType(List.Item(index), LatLonPoint)
        End Get
        Set(ByVal Value As LatLonPoint)
            List.Item(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the new point's zero-based index; adding Nothing throws ArgumentNullException.
    ''' </summary>
    Public Function Add(ByVal value As LatLonPoint) As Integer
        Return (List.Add(value))
    End Function

    Public Function IndexOf(ByVal value As LatLonPoint) As Integer
        Return (List.IndexOf(value))
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As LatLonPoint)
        List.Insert(index, value)
    End Sub

    ''' <summary>
    ''' Only the first equal point is removed, and a point that is not in the list throws
    ''' ArgumentException.
    ''' </summary>
    Public Sub Remove(ByVal value As LatLonPoint)
        List.Remove(value)
    End Sub

    Public Function Contains(ByVal value As LatLonPoint) As Boolean
        Return (List.Contains(value))
    End Function
End Class
