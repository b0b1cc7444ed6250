''' <summary>
''' Declares the frmBypass class with an empty body, adding no members or behavior.
''' </summary>
Public Class frmBypass

End Class
