Option Strict Off
Option Explicit On
Partial Module RiskProfile2
    'Print risk profile docs to graph context for printing
    'this just uses fonts class of 7.6
    'the print to graphic wrapper is used now to get the graphics context to write

    Public Sub DoCriticalIndicator(ByVal CILocaX As Single, ByVal CILocaY As Single, ByRef gra As Graphics)
        'places a critical indicator 
        Try

            Dim startmx As Single
            Dim startmy As Single
            Dim smallwidth As Single
            Dim smallhieght As Single
            Dim stsin As Single
            Dim stn As Short
            'START:CHI IMAGE CRAP
            'these variables are used for the golden/honey separator and chi start lines

            startmx = CILocaX + 3 '703
            ' The apex is at (x+3, y-1), and the base is 15 below it and 16 wide.
            startmy = CILocaY - 1 '491
            smallwidth = 8
            smallhieght = 15
            stsin = smallwidth
            ' Draws one line from the apex to each base point from -8 to +8, which is 17 lines
            ' that fill the triangle yellow before the black outline is drawn over it.
            For stn = CShort(-stsin) To CShort(stsin)
                gra.DrawLine(Pens.Yellow, startmx, startmy, startmx + stn, startmy + smallhieght)
            Next
            gra.DrawLine(Pens.Black, startmx, startmy, startmx - smallwidth, startmy + smallhieght)
            gra.DrawLine(Pens.Black, startmx - smallwidth, startmy + smallhieght, startmx + smallwidth, startmy + smallhieght)
            gra.DrawLine(Pens.Black, startmx + smallwidth, startmy + smallhieght, startmx, startmy)

            ' This overwrites the shared ThisText, TextLocX and TextLocY, so text meant for
            ' PrintChunkInBox must be set after this call.
            ThisText = "!"
            TextLocX = CILocaX - 0.5
            TextLocY = CILocaY + 2
            gra.DrawString(ThisText, smalltextfontbold, Brushes.Black, TextLocX, TextLocY)

        Catch ex As Exception
        End Try
    End Sub
    Public Sub DoConcernIndicator(ByVal CILocaX As Single, ByVal CILocaY As Single, ByRef gra As Graphics)
        'places a concern indicator 
        Try

            Dim conminx As Single
            Dim conminy As Single
            Dim conwidth As Single
            Dim conhieght As Single

            conminx = CILocaX - 2
            conminy = CILocaY
            conwidth = 6
            conhieght = 15
            gra.FillEllipse(Brushes.White, conminx, conminy, 14, 14)
            ' The outline is drawn after the fill so the white does not cover it.
            gra.DrawEllipse(Pens.Black, conminx, conminy, 14, 14)
            ThisText = "!"
            TextLocX = CILocaX + 0.8
            TextLocY = CILocaY
            gra.DrawString(ThisText, smalltextfontbold, Brushes.Black, TextLocX, TextLocY)

        Catch ex As Exception
        End Try
    End Sub
    Public Sub PrintProfile(ByRef gra As Graphics, ByVal XLoc As Single, ByVal TextToPrint As String)
        'prints a line of text .
        TextLocX = XLoc
        TextLocY = A_PublicSubs.RiskProfBoxInnerTop + A_PublicSubs.RiskProfDividerInc + ((YLines - 1) * A_PublicSubs.LineIncrement)
        'Riskprofbox is the top of the inner box. Then set the y location by taking the number of lines already printed (ylines -1 ) and adding lineincrement amount
        'for each line since the first which is at the 1* riskprofboxinnertop
        Dim thiscolor As Brush

        'handles height bold
        If RPBold = True Then
            thisfont = smalltextfontbold
        Else
            thisfont = smalltextfont
        End If
        'handles form colors
        If RPColored = True Then
            thiscolor = Brushes.Blue
        Else
            thiscolor = Brushes.Black
        End If
        gra.DrawString(TextToPrint, thisfont, thiscolor, TextLocX, TextLocY)

        ' Keeps the highest line used so far in the current cell.
        If YLines > MaxLinesThisCell Then MaxLinesThisCell = YLines

    End Sub
    Public Sub PrintChunkInBox(ByRef gra As Graphics)
        'this prints a "chunk" ..being a section of text resulting from a piece of data input such as distance, which must fit into a preset area by wrapping
        'sort of works jjust like a word processor cept w/out the rulers
        Dim WriteSize As New SizeF
        WriteSize = Nothing
        Dim SoFar As String = ""
        Dim Words As String = ""
        Dim WriteFont As Font
        Dim t As Short
        Try
            ' Each pass prints one full line and cuts it off ThisText, until what is left fits in
            ' BoxLength; that remainder is printed after the loop.
            Do
                If RPBold = True Then
                    WriteFont = smalltextfontbold
                Else
                    WriteFont = smalltextfont
                End If
                'clunky way to make sure last word gets into sofar variable - test strings seem to lack the final ending space
                ' but it comes in that way on the strings
                If Microsoft.VisualBasic.Right(ThisText, 1) <> " " Then ThisText = ThisText & " "
                WriteSize = gra.MeasureString(ThisText, WriteFont)
                If WriteSize.Width > BoxLength Then
                    'can only print if more than one word in

                    PreviousSpace = 0
                    For t = 1 To Len(ThisText)
                        If Mid(ThisText, t, 1) = " " Then
                            SoFar = Microsoft.VisualBasic.Left(ThisText, t)
                            WriteSize = gra.MeasureString(SoFar, WriteFont)
                            If WriteSize.Width > BoxLength Then
                                ' print what's in so far 
                                If PreviousSpace = 0 Then PreviousSpace = t
                                Words = Microsoft.VisualBasic.Left(ThisText, PreviousSpace)
                                'do the print 
                                Rpx = StartLoc
                                PrintProfile(gra, Rpx, Words)
                                ThisText = Microsoft.VisualBasic.Right(ThisText, Len(ThisText) - PreviousSpace)

                                Exit For
                            End If
                            ' Remembers the last space whose prefix still fit, so an overflow
                            ' prints up to and including that space.
                            PreviousSpace = t
                        End If
                    Next
                    'set to new line  - have printed something on previous line
                    YLines = YLines + 1
                Else
                    Exit Do
                End If
            Loop
            Words = ThisText
            'do the print 
            Rpx = StartLoc
            PrintProfile(gra, Rpx, Words)
            ' The two extra spaces give a fixed gap after the printed value.
            WriteSize = gra.MeasureString(Words & "  ", WriteFont)
            ResultAmountLocX = Rpx + WriteSize.Width
            ' This holds a line count, not a Y coordinate.
            ResultAmountLocY = YLines
        Catch ex As Exception
        End Try
    End Sub
End Module
