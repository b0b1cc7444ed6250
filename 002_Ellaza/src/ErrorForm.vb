''' <summary>
''' Declares another public class, likewise empty, with no members or logic defined.
''' </summary>
Public Class ErrorForm

End Class
