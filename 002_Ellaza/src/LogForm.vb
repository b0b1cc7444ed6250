Option Strict Off
Public Class LogForm

  ''' <summary>
  ''' On load, scrolls the log list so its final ten items are in view; lists of ten or fewer keep
  ''' their TopIndex unchanged.
  ''' </summary>
  Private Sub LogForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim NumItems As Integer
    Call HandleInitializer(Me)
    NumItems = LogListBox.Items.Count
    ' Scrolls to the last 10 lines; 25 items gives TopIndex 15.
    If NumItems > 10 Then LogListBox.TopIndex = NumItems - 10
  End Sub

  ''' <summary>
  ''' Only closes the form; nothing else runs here.
  ''' </summary>
  Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
    Me.Close()
  End Sub
End Class
