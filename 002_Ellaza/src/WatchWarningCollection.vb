' Typed CollectionBase list of WatchWarning objects in insertion order. Each member forwards to
' the inner List, so adding Nothing throws ArgumentNullException and removing an item not in the
' list throws ArgumentException.
Imports GisToolkit
Public Class WatchWarningCollection
	Inherits CollectionBase
	
	Default Public Property Item(ByVal index As Integer) As WatchWarning
		Get
			Return CType(List.Item(index), WatchWarning)
		End Get
		Set(ByVal Value As WatchWarning)
			List.Item(index) = Value
		End Set
	End Property

	Public Function Add(ByVal value As WatchWarning) As Integer
		Return (List.Add(value))
	End Function	'Add
	
	Public Function IndexOf(ByVal value As WatchWarning) As Integer
		Return (List.IndexOf(value))
	End Function	'IndexOf
	
	Public Sub Insert(ByVal index As Integer, ByVal value As WatchWarning)
		List.Insert(index, value)
	End Sub	'Insert
	
	Public Sub Remove(ByVal value As WatchWarning)
		List.Remove(value)
	End Sub	'Remove
	
	Public Function Contains(ByVal value As WatchWarning) As Boolean
		Return (List.Contains(value))
	End Function	'Contains

End Class
