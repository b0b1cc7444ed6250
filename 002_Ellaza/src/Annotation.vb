' Plain data holder for one map text label, covering its look, whether it shows, and an optional
' lat/lon anchor; it has no behavior.
Imports GisToolkit
Imports GisToolkit.FreeHand

Public Class Annotation
    Public FontSmall As Boolean
    Public FontMedium As Boolean
    Public FontLarge As Boolean
    Public TextAtLatLon As Boolean
    Public TextColor As Drawing.Color
    Public Text As String
    Public FontBold As Boolean
    Public TextOn As Boolean
    Public TextLocation As New LatLonPoint
End Class
