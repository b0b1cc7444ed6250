''' <summary>
''' Typed list of Annotation objects over CollectionBase, kept in insertion order. Annotation does
''' not override Equals, so IndexOf, Remove and Contains match only the same instance, and adding
''' Nothing throws ArgumentNullException.
''' </summary>
Public Class AnnotationCollection
	Inherits CollectionBase
	
	Default Public Property Item(ByVal index As Integer) As Annotation
		Get
			Return CType(List.Item(index), Annotation)
		End Get
		Set(ByVal Value As Annotation)
			List.Item(index) = Value
		End Set
	End Property
	
	Public Function Add(ByVal value As Annotation) As Integer
		Return (List.Add(value))
	End Function
	
	Public Function IndexOf(ByVal value As Annotation) As Integer
		Return (List.IndexOf(value))
	End Function
	
	Public Sub Insert(ByVal index As Integer, ByVal value As Annotation)
		List.Insert(index, value)
	End Sub
	
	Public Sub Remove(ByVal value As Annotation)
		List.Remove(value)
	End Sub
	
	Public Function Contains(ByVal value As Annotation) As Boolean
		Return (List.Contains(value))
	End Function
End Class
