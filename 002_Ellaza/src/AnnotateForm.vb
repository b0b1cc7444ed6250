''' <summary>
''' Asks for a note to put on the map at the clicked position. OK adds it to UserAnnotations, with
''' the size, boldness and colour that ShowAnnotateText draws, and sets DrawAnnotation so the
''' caller redraws the map.
''' </summary>
Public Class AnnotateForm

    Private _lat As Single
    Private _lon As Single
    Private _drawAnnotation As Boolean = False

    Public Sub New(ByVal lat As Single, ByVal lon As Single)

        ' This call is required by the designer.
        InitializeComponent()

        _lat = lat
        _lon = lon
    End Sub

    Public ReadOnly Property DrawAnnotation() As Boolean
        Get
            Return _drawAnnotation
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' An empty note adds nothing and needs no redraw.
        If AnnotationTextBox.Text.Trim.Length > 0 Then
            Dim anno As New Annotation
            anno.Text = AnnotationTextBox.Text.Trim
            anno.FontSmall = SmallRadioButton.Checked
            anno.FontMedium = MediumRadioButton.Checked
            anno.FontLarge = LargeRadioButton.Checked
            anno.FontBold = BoldCheckBox.Checked
            If BlueRadioButton.Checked Then
                anno.TextColor = Color.Blue
            ElseIf RedRadioButton.Checked Then
                anno.TextColor = Color.Red
            Else
                anno.TextColor = Color.Black
            End If
            anno.TextAtLatLon = True
            anno.TextOn = True
            anno.TextLocation = New LatLonPoint(_lat, _lon)
            UserAnnotations.Add(anno)
            _drawAnnotation = True
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
