Imports System.Drawing
Imports ThinkGeo.MapSuite.Core

''' <summary>
''' Numbers the latitude and longitude grid lines along the left and bottom edges of the map.
''' </summary>
Public Class LatLonNumAdornmentLayer
    Inherits AdornmentLayer

    Protected Overrides Sub DrawCore(ByVal canvas As Graphics, ByVal worldExtent As RectangleShape, ByVal canvasWidth As Single, ByVal canvasHeight As Single)
        Dim gridStep As Double
        Dim lonText As String
        Dim eastLon As Double

        ' The first step of 1, 2, 5, 10 or 20 degrees that gives at most ten lines across the map.
        For Each gridStep In New Double() {1, 2, 5, 10, 20}
            If worldExtent.Width / gridStep <= 10 Then Exit For
        Next

        Using numberFont As New Font("Arial", 8), numberBrush As New SolidBrush(Color.Black)
            For lon As Double = Math.Ceiling(worldExtent.UpperLeftPoint.X / gridStep) * gridStep To worldExtent.LowerRightPoint.X Step gridStep
                ' Map X is negative to the west; past -180 it is east again (-255 is 105 E).
                eastLon = lon
                If eastLon < -180 Then eastLon += 360
                If eastLon > 180 Then eastLon -= 360
                lonText = Math.Abs(eastLon).ToString() & If(eastLon < 0, "W", If(eastLon > 0, "E", ""))
                canvas.DrawString(lonText, numberFont, numberBrush, CSng((lon - worldExtent.UpperLeftPoint.X) / worldExtent.Width * canvasWidth), canvasHeight - 14)
            Next
            For lat As Double = Math.Ceiling(worldExtent.LowerRightPoint.Y / gridStep) * gridStep To worldExtent.UpperLeftPoint.Y Step gridStep
                canvas.DrawString(Math.Abs(lat).ToString() & If(lat < 0, "S", If(lat > 0, "N", "")), numberFont, numberBrush, 2, CSng((worldExtent.UpperLeftPoint.Y - lat) / worldExtent.Height * canvasHeight))
            Next
        End Using
    End Sub

End Class
