''' <summary>
''' Calls HandleInitializer on this instance before the inherited OnLoad runs, and rethrows any
''' exception unchanged.
''' </summary>
Public Class HurrevacBaseForm
    Protected Overrides Sub OnLoad(e As System.EventArgs)
        Try
            HandleInitializer(Me)
            MyBase.OnLoad(e)
        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
