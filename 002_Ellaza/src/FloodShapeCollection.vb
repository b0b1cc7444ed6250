Imports System.Collections
''' <summary>
''' Typed wrapper over CollectionBase. Its base List takes any object, so Item's cast succeeds only
''' while every stored item is a FloodShape.
''' </summary>
Public Class FloodShapeCollection
    Inherits CollectionBase
#Region "Default Implementations: Items, Add, IndexOf, Insert, Remove, Contains, Clear"
    ''*items* the indexer to get and set items within this collection using array index syntax
    Public Default Property Item(ByVal index As Integer) As FloodShape
        Get
            Return DirectCast(Me.List(index), FloodShape)
        End Get
        Set(ByVal value As FloodShape)
            Me.List(index) = value
        End Set
    End Property
    ''*add* takes as a parameter an object to be added to the collection
    Public Function Add(ByVal value As FloodShape) As Integer
        ' Returns the zero-based index of the appended shape. The same shape can be added more
        ' than once.
        Return Me.List.Add(value)
    End Function
    ''*IndexOf* takes as a parameter an object and returns the location of that item in the collection
    ''  or -1 if the item is not found
    Public Function IndexOf(ByVal value As FloodShape) As Integer
        Return Me.List.IndexOf(value)
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As FloodShape)
        Me.List.Insert(index, value)
    End Sub
    ''*Remove* takes as a parameter an object and attempts to remove it from the collection
    Public Sub Remove(ByVal value As FloodShape)
        ' Removes only the first match. CollectionBase throws ArgumentException when the shape is
        ' absent.
        Me.List.Remove(value)
    End Sub
    ''* contains *takes as a parameter an object and returns true or false depending on whether it
    ''  was found in the collection or not
    Public Function Contains(ByVal value As FloodShape) As Boolean
        Return Me.List.Contains(value)
    End Function
    ''* clear * removes all items from the collection
    Public Sub Clear()
        Me.List.Clear()
    End Sub
#End Region
End Class
