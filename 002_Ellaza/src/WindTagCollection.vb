''' <summary>
''' Typed list of Wind_Tag objects over CollectionBase. The indexer casts each stored item back to
''' Wind_Tag, and Add returns the new item's index, which equals the count before adding.
''' </summary>
Public Class WindTagCollection
    Inherits CollectionBase

    Default Public Property Item(ByVal index As Integer) As Wind_Tag
        Get
            Return CType(List.Item(index), Wind_Tag)
        End Get
        Set(ByVal Value As Wind_Tag)
            List.Item(index) = Value
        End Set
    End Property

    Public Function Add(ByVal value As Wind_Tag) As Integer
        Return (List.Add(value))
    End Function

    Public Function IndexOf(ByVal value As Wind_Tag) As Integer
        Return (List.IndexOf(value))
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As Wind_Tag)
        List.Insert(index, value)
    End Sub

    Public Sub Remove(ByVal value As Wind_Tag)
        List.Remove(value)
    End Sub

    ''' <summary>
    ''' Uses Wind_Tag's equality as inherited from LatLonPoint.
    ''' </summary>
    Public Function Contains(ByVal value As Wind_Tag) As Boolean
        Return (List.Contains(value))
    End Function
End Class
