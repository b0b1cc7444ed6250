Imports System.Windows.Forms
<Collection("Program")>
Public Class ProbeA
    <Fact>
    Public Sub Probe()
        Dim p = "/tmp/testsA/err404.html"
        File.WriteAllText(p, "<!DOCTYPE HTML>" & vbLf & "<html lang=""en"">" & vbLf & "    <head>" & vbLf & "        <meta charset=""utf-8"">" & vbLf & "        <title>Error response</title>" & vbLf & "    </head>" & vbLf & "    <body>" & vbLf & "        <p>Error code: 404</p>" & vbLf & "        <p>Message: File not found.</p>" & vbLf & "    </body>" & vbLf & "</html>" & vbLf)
        FileOpen(1, p, OpenMode.Input)
        Dim s As String = "", n = 0
        Do Until EOF(1) OrElse n > 100
            Input(1, s) : n += 1
            File.AppendAllText("/tmp/testsA/probe.txt", n & ":" & s & vbLf)
        Loop
        FileClose(1)
    End Sub
End Class
