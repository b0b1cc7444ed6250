''' <summary>
''' Opened by ComputeDecisionAlert when the decision time of the alert county
''' (ChosenEvacLocationToAlertFor) is within 12 hours of now. The text is built each time the form
''' is shown, from the scenario that routine has just computed.
''' </summary>
Public Class AlertForm

    Private Sub AlertForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        If ChosenEvacLocationToAlertFor < 0 OrElse EvacScenario Is Nothing OrElse ChosenEvacLocationToAlertFor > UBound(EvacScenario) Then Exit Sub

        With EvacScenario(ChosenEvacLocationToAlertFor)
            Dim AlertText As String = "Decision time for " & Trim(.CountyName) & ", " & Trim(.StateAbbrev) & " (" & Trim(.ScenarioName) & ")"
            ' A negative decision hour has already passed.
            If .DecisionHr >= 0 Then
                AlertText &= " is in " & .DecisionHr & " hour(s)."
            Else
                AlertText &= " was " & -.DecisionHr & " hour(s) ago."
            End If
            AlertText &= vbCrLf & "Tropical storm force winds arrive in " & .ArriveHr34Kt & " hour(s)."
            If AlertCountyInNHCErrorCone Then AlertText &= vbCrLf & "The location is within the NHC error cone."
            AlertLabel.Text = AlertText
        End With
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.Close()
    End Sub

End Class
