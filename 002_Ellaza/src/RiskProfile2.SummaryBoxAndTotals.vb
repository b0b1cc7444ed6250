' Draws the risk profile's colored summary boxes, marks critical or of-concern criteria, and
' prints the running counts. Everything goes through shared module state. Box corners, BoxColor,
' RPGroup, RPCriteria and RPLocalOrState pick what is drawn, and the Total counters carry results
' forward. DoResultTotals therefore shows only the boxes that DoSummaryBox and PutCriticalOn
' handled before it ran. Nothing here resets the counters.
Imports System.Drawing.Drawing2D


Partial Module RiskProfile2



    ''' <summary>
    ''' Fills the box with the color picked by BoxColor (1 red, 2 yellow, 3 green, anything else
    ''' transparent) and adds one to that color's counter. It then adds a starred category label
    ''' when the criteria text asks for it. Any exception is swallowed, so a counter may already be
    ''' raised when the drawing fails.
    ''' </summary>
    Sub DoSummaryBox(ByVal gr As Graphics)

        Dim MyCriteria As String
        Dim MyString As String

        MyCriteria = ""
        MyString = ""


        Try

            Dim BoxBrush As Brush

            Select Case BoxColor

                Case 1

                    TotalRed = TotalRed + 1
                    BoxBrush = Brushes.Red

                Case 2

                    TotalYellow = TotalYellow + 1
                    BoxBrush = Brushes.Yellow

                Case 3

                    TotalGreen = TotalGreen + 1
                    BoxBrush = Brushes.Green

                Case Else

                    BoxBrush = Brushes.Transparent

            End Select

            ' Width and height come from the corner differences, e.g. X1=100, X2=140 gives width
            ' 40.
            Dim r As New Rectangle(BoxLocX1, BoxLocY1, BoxLocX2 - BoxLocX1, BoxLocY2 - BoxLocY1)
            gr.FillRectangle(BoxBrush, r)
            gr.DrawRectangle(blackpen, r)


            ' Any value other than "Local" is treated as state here, while PutCriticalOn needs
            ' exactly "State".
            If RPLocalOrState = "Local" Then
                MyString = LocalCriteriaRoutine(RPGroup, RPCriteria)
                LocalCriteriaRoutineStatesAllowed = LocalCriteriaRoutineStates(RPGroup, RPCriteria)
            Else
                MyString = StateCriteriaRoutine(RPGroup, RPCriteria)
                StateCriteriaRoutineStatesAllowed = StateCriteriaRoutineStates(RPGroup, RPCriteria)
            End If

            ' Uppercasing makes the keyword search below case-insensitive.
            MyCriteria = UCase(Trim(MyString))

            If InStr(MyCriteria, "EVACZONEUPONECAT") > 0 Then

                ' With X1=100 and X2=140 this gives (100+140)/2-1 = 119, and TextLocX becomes 113.
                MidX = (BoxLocX1 + BoxLocX2) / 2 - 1
                MidY = (BoxLocY1 + BoxLocY2) / 2
                BoxBot = IndicatorBoxBottom - RPAdjustY * Tweak

                ' Str puts a leading space before non-negative numbers, and Trim$ removes it, so a
                ' category of 3 shows as "*3".
                ThisText = "*" & Trim$(Str(RPMaxAdjustedCat))
                TextLocX = MidX - 6
                TextLocY = MidY - 4

                gr.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The rating comes from LocalCriteriaCritical or StateCriteriaCritical for the current group,
    ''' criterion and BoxColor. A rating of 2 draws the critical mark and counts it, 1 draws the
    ''' concern mark and counts it, and 0 draws nothing.
    ''' </summary>
    Sub PutCriticalOn(ByVal gr As Graphics)

        Try

            MidX = (BoxLocX1 + BoxLocX2) / 2 - 4
            MidY = (BoxLocY1 + BoxLocY2) / 2 - 4

            ' Tweak is shared module state that DoSummaryBox also reads. Its BoxBot result
            ' therefore depends on whether this routine has already run.
            Tweak = 60

            'just draw the mark
            Select Case RPLocalOrState

                Case "Local"

                    '2 is critical
                    Select Case LocalCriteriaCritical(RPGroup, RPCriteria, BoxColor)

                        Case 2
                            BoxBot = IndicatorBoxBottom - RPAdjustY * Tweak
                            Call DoCriticalIndicator(MidX, MidY, gr)
                            TotalCritical = TotalCritical + 1

                        Case 1
                            BoxBot = IndicatorBoxBottom - RPAdjustY * (Tweak + 1)
                            Call DoConcernIndicator(MidX, MidY, gr)
                            TotalOfConcern = TotalOfConcern + 1

                        Case 0


                    End Select

                Case "State"

                    '2 is critical
                    Select Case StateCriteriaCritical(RPGroup, RPCriteria, BoxColor)

                        Case 2
                            BoxBot = IndicatorBoxBottom - RPAdjustY * Tweak
                            Call DoCriticalIndicator(MidX, MidY, gr)
                            TotalCritical = TotalCritical + 1

                        Case 1
                            BoxBot = IndicatorBoxBottom - RPAdjustY * (Tweak + 1)
                            Call DoConcernIndicator(MidX, MidY, gr)
                            TotalOfConcern = TotalOfConcern + 1

                        Case 0


                    End Select

            End Select

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Prints the five counters on one row, each at its own fixed X position. LTrim strips the
    ''' space that Str adds.
    ''' </summary>
    Sub DoResultTotals(ByVal gr As Graphics)

        Try

            ThisText = LTrim(Str(TotalRed))
            TextLocX = RiskProfRedResultBoxLoc
            ' For example, IndicatorBoxTop=50 and PixPerUnitY=10 put the row at Y=70.
            TextLocY = IndicatorBoxTop + 2 * PixPerUnitY
            gr.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)


            ThisText = LTrim(Str(TotalYellow))
            TextLocX = RiskProfYellowResultBoxLoc
            TextLocY = IndicatorBoxTop + 2 * PixPerUnitY
            gr.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            ThisText = LTrim(Str(TotalGreen))
            TextLocX = RiskProfGreenResultBoxLoc
            TextLocY = IndicatorBoxTop + 2 * PixPerUnitY
            gr.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            ThisText = LTrim(Str(TotalCritical))
            TextLocX = RiskProfCritResultBoxLoc
            TextLocY = IndicatorBoxTop + 2 * PixPerUnitY
            gr.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            ThisText = LTrim(Str(TotalOfConcern))
            TextLocX = RiskProfOfConcernResultBoxLoc
            TextLocY = IndicatorBoxTop + 2 * PixPerUnitY
            gr.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

        Catch ex As Exception

        End Try

    End Sub


End Module
