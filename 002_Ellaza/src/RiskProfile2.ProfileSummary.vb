' Draws a Risk Profile Summary grid onto a fresh bitmap in the "riskprofilegraph" PictureBox, with
' one row for each of up to twelve recent advisories and one column for each Local or State
' criterion. Layout comes from a 100-by-100 unit grid scaled to the control, and column edges are
' kept in the shared VertLines array. For each row other than the current record, the routine
' switches CurrentStormThisRecord and rebuilds the forecast data before results are computed.
' Results are cached in the RP*SummarySettings and Answers arrays on the first run and replayed on
' later runs. The saved record is restored on both the success and error paths.
Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Math
Imports A_PublicSubs

Partial Module RiskProfile2

    Public Sub DoRiskProfileSummary(ByVal ThisTabPage)
        Dim b As Bitmap
        Dim t As Graphics
        Dim i As Short
        Dim j As Short
        Dim g As Short
        Dim GroupName As String = ""
        Dim indexDash As Short
        Dim County As String
        Dim ErrMsg As String

        ' The graph control is looked up by name, either on the floating report form or on the tab
        ' page passed in. This depends on where the report is docked. RiskGraphic keeps its
        ' previous value if no control matches.
        If CurrentReportLocation = ReportLocation.Floating Then
            For Each ctl As System.Windows.Forms.Control In FloatingReportForm.Controls
                If ctl.Name = "riskprofilegraph" Then
                    RiskGraphic = ctl
                    Exit For
                End If
            Next
        Else
            For Each ctl As System.Windows.Forms.Control In ThisTabPage.Controls
                If ctl.Name = "riskprofilegraph" Then
                    RiskGraphic = ctl
                    Exit For
                End If
            Next
        End If

        ' LoadingLocSpeedGraph acts as a reentry guard. It is set below and cleared only at the
        ' end of the Try or in the Catch, so a nested call made while drawing returns before
        ' touching the image.
        If LoadingLocSpeedGraph Then
            Exit Sub
        End If
        ' The new blank bitmap becomes the control's image before the old one is disposed, so the
        ' control never holds a disposed image. The Finally block disposes only the Graphics
        ' object and leaves the bitmap in use.
        b = New Bitmap(RiskGraphic.Width, RiskGraphic.Height)
        t = Graphics.FromImage(b)
        t.Clear(Color.White)
        Dim OldImage As Image = RiskGraphic.Image
        RiskGraphic.Image = b
        If OldImage IsNot Nothing Then OldImage.Dispose()
        LoadingLocSpeedGraph = True
        ' The loop below changes CurrentStormThisRecord to compute older advisories. This saved
        ' value lets both exit paths put the current advisory and its forecast data back.
        Dim SavedThisRecord As Integer = CurrentStormThisRecord

        Try
            TitleFont = New Font("Courier", 12, FontStyle.Bold)
            textfont = New Font("Courier", 10, FontStyle.Regular)
            textfontbold = New Font("Courier", 10, FontStyle.Bold)
            smalltextfont = New Font("Courier", 8, FontStyle.Regular)
            smalltextfontbold = New Font("Courier", 8, FontStyle.Bold)
            Ellaza.WaitCursorOn()


            ' All positions use a 100-unit grid in each direction. For example, a control 1000
            ' pixels wide gives PixPerUnitX = 10, so BoxLeft = 10 and BoxRight = 990.
            PixPerUnitX = RiskGraphic.Width / 100
            PixPerUnitY = RiskGraphic.Height / 100
            UnitsPerPixelX = 100 / RiskGraphic.Width
            UnitsPerPixelY = 100 / RiskGraphic.Height
            UprLeftX = 0
            UprLeftY = 0
            LwrRightX = 100 * PixPerUnitX
            LwrRightY = 100 * PixPerUnitY
            DisplayWidth = 100 * PixPerUnitX
            DisplayHeight = 100 * PixPerUnitY
            BoxTop = 15 * PixPerUnitY
            BoxLeft = 1 * PixPerUnitX
            BoxRight = 99 * PixPerUnitX
            BoxBottom = 99 * PixPerUnitY
            A_PublicSubs.RiskProfBoxLeft = BoxLeft
            A_PublicSubs.RiskProfBoxRight = BoxRight
            ' Column edges are set up as follows. VertLines(1) to (2) is the 6-unit
            ' advisory-number column. VertLines(2) to (7) holds the indicator groups. VertLines(7)
            ' to (12) holds five 4-unit result columns: R, Y, G, Cr and oC.
            VertLines(1) = BoxLeft
            VertLines(2) = BoxLeft + 6 * PixPerUnitX
            VertLines(7) = BoxRight - 20 * PixPerUnitX
            VertLines(8) = BoxRight - 16 * PixPerUnitX
            VertLines(9) = BoxRight - 12 * PixPerUnitX
            VertLines(10) = BoxRight - 8 * PixPerUnitX
            VertLines(11) = BoxRight - 4 * PixPerUnitX
            VertLines(12) = BoxRight

            IndicatorBoxesWidth = 20 * PixPerUnitX
            ' NumIndicators is the total number of criteria across all groups of the selected
            ' profile, and it sets how many equal-width indicator columns share the middle area.
            NumIndicators = 0
            If RPLocalOrState = "Local" Then
                For i = 1 To NumberLocalGroups
                    For j = 1 To NumLocalCriteria(i)
                        NumIndicators += 1
                    Next
                Next
                ' For example, with 1000 pixels of width, VertLines(2) = 70 and VertLines(7) =
                ' 790. With 20 indicators, each box is 720 / 20 = 36 pixels wide, and a group of 5
                ' criteria spans 180 pixels.
                IndicatorBoxWidth = (VertLines(7) - VertLines(2)) / NumIndicators
                For i = 1 To NumberLocalGroups
                    GroupWidth(i) = NumLocalCriteria(i) * IndicatorBoxWidth
                Next
                ' Only the boundaries after groups 1 to 4 are set here. When the group widths add
                ' up to the whole middle area, a fifth group fills the space from VertLines(6) to
                ' VertLines(7).
                VertLines(3) = VertLines(2) + GroupWidth(1)
                VertLines(4) = VertLines(3) + GroupWidth(2)
                VertLines(5) = VertLines(4) + GroupWidth(3)
                VertLines(6) = VertLines(5) + GroupWidth(4)
            Else
                For i = 1 To NumberStateGroups
                    For j = 1 To NumStateCriteria(i)
                        NumIndicators += 1
                    Next
                Next
                IndicatorBoxWidth = (VertLines(7) - VertLines(2)) / NumIndicators
                For i = 1 To NumberStateGroups
                    GroupWidth(i) = NumStateCriteria(i) * IndicatorBoxWidth
                Next
                VertLines(3) = VertLines(2) + GroupWidth(1)
                VertLines(4) = VertLines(3) + GroupWidth(2)
                VertLines(5) = VertLines(4) + GroupWidth(3)
                VertLines(6) = VertLines(5) + GroupWidth(4)

                ' IndicatorRightEdge equals BoxRight, so these assignments give the same
                ' result-column edges as the ones set before the Local/State branch.
                IndicatorRightEdge = BoxRight
                VertLines(7) = IndicatorRightEdge - 20 * PixPerUnitX
                VertLines(8) = IndicatorRightEdge - 16 * PixPerUnitX
                VertLines(9) = IndicatorRightEdge - 12 * PixPerUnitX
                VertLines(10) = IndicatorRightEdge - 8 * PixPerUnitX
                VertLines(11) = IndicatorRightEdge - 4 * PixPerUnitX
                VertLines(12) = IndicatorRightEdge
            End If


            ' Below the header band, which is 8 units tall, the box is split into 12 equal
            ' advisory rows. For a 500-pixel-high control, the header ends at 75 + 40 = 115, and
            ' each row is (495 - 115) / 12, about 31.7 pixels.
            IndicatorBoxHeight = ((BoxBottom - (BoxTop + 8 * PixPerUnitY)) / 12)

            Select Case RPLocalOrState
                Case "Local"


                    ' RPGroup still holds the group selected before this call, so ProfileType
                    ' takes that group's title. The row loop later reuses RPGroup as its group
                    ' counter.
                    ProfileType = LocalGroupTitle(RPGroup)

                    For i = 1 To NumberLocalGroups
                        RiskSummaryCritName(i) = LocalGroupTitle(i)
                        indexDash = InStr(RiskSummaryCritName(i), "-")
                        ' This keeps the title text after the first dash and the character
                        ' following it. For example, "Group 1 - Risk Area" has its dash at
                        ' position 9 and length 19, so Right(19 - 9 - 1) gives "Risk Area". A
                        ' title with no dash loses only its first character.
                        RiskSummaryCritName(i) = Microsoft.VisualBasic.Right(RiskSummaryCritName(i), Len(RiskSummaryCritName(i)) - indexDash - 1)
                    Next
                    ' For the state codes FL, VA and NY, fixed short headings replace the trimmed
                    ' titles. Any other state keeps the trimmed titles.
                    Select Case RiskStateAbbrev
                        Case "FL", "VA"
                            RiskSummaryCritName(1) = "Risk Area"
                            RiskSummaryCritName(2) = "Storm Int."
                            RiskSummaryCritName(3) = "Evacuation"
                            RiskSummaryCritName(4) = "Other"
                            RiskSummaryCritName(5) = "One Way"
                        Case "NY"
                            RiskSummaryCritName(1) = "Risk Of Impact"
                            RiskSummaryCritName(2) = "Storm Int."
                            RiskSummaryCritName(3) = "Evac Considerations"
                            RiskSummaryCritName(4) = "Surge/Flood"
                        Case Else
                    End Select

                Case "State"


                    ProfileType = StateGroupTitle(RPGroup)

                    For i = 1 To NumberStateGroups
                        RiskSummaryCritName(i) = StateGroupTitle(i)
                        indexDash = InStr(RiskSummaryCritName(i), "-")
                        RiskSummaryCritName(i) = Microsoft.VisualBasic.Right(RiskSummaryCritName(i), Len(RiskSummaryCritName(i)) - indexDash - 1)
                    Next
                    Select Case RiskStateAbbrev
                        Case "FL", "VA"
                            RiskSummaryCritName(1) = "Risk Area"
                            RiskSummaryCritName(2) = "Storm Int."
                            RiskSummaryCritName(3) = "Evacuation"
                            RiskSummaryCritName(4) = "Other"
                            RiskSummaryCritName(5) = "One Way"
                        Case "NY"
                            RiskSummaryCritName(1) = "Risk Of Impact"
                            RiskSummaryCritName(2) = "Storm Int."
                            RiskSummaryCritName(3) = "Evac Considerations"
                            RiskSummaryCritName(4) = "Surge/Flood"
                        Case Else
                    End Select
            End Select
            ' Label anchors sit just inside each column edge. NumberXLoc is the center of the
            ' advisory-number column.
            RiskSummaryAdvyNumLoc = VertLines(1) + 0.5
            RiskSummaryCriteriaLoc(1) = VertLines(2) + 1
            RiskSummaryCriteriaLoc(2) = VertLines(3) + 1
            RiskSummaryCriteriaLoc(3) = VertLines(4) + 1
            RiskSummaryCriteriaLoc(4) = VertLines(5) + 2
            RiskSummaryCriteriaLoc(5) = VertLines(6) + 2
            RiskProfRedResultBoxLoc = VertLines(7) + 1
            RiskProfYellowResultBoxLoc = VertLines(8) + 1
            RiskProfGreenResultBoxLoc = VertLines(9) + 1
            RiskProfCritResultBoxLoc = VertLines(10) + 1
            RiskProfOfConcernResultBoxLoc = VertLines(11) + 1
            RiskProfBoxRight = VertLines(12)
            NumberXLoc = (VertLines(1) + VertLines(2)) / 2
            CriteriaXLoc = VertLines(2) + UnitsPerPixelX
            ConditionsXLoc = VertLines(3) + UnitsPerPixelX
            Dim rect As New Rectangle(CInt(BoxLeft), CInt(BoxTop), BoxRight - BoxLeft, BoxBottom - BoxTop)

            t.DrawRectangle(blackpen, rect)
            t.DrawLine(blackpen, BoxLeft, BoxTop + 8 * PixPerUnitY, BoxRight, BoxTop + 8 * PixPerUnitY)
            RiskProfBoxInnerTop = BoxTop + 8
            ' Only edges 2 to 7 are drawn as full-height lines. Edges 1 and 12 are the box sides,
            ' and the result columns between edges 8 and 11 stay unruled.
            For j = 2 To 7
                t.DrawLine(blackpen, VertLines(j), BoxTop, VertLines(j), BoxBottom)
            Next
            RPAdjustY = Abs(UnitsPerPixelY)
            LineIncrement = RPAdjustY * 10
            TextLocX = UprLeftX + 1 * PixPerUnitX
            TextLocY = UprLeftY + 0.5 * PixPerUnitY

            If RPLocalOrState = "Local" Then
                County = " County " & RiskStateAbbrev
            Else
                County = ""
            End If
            ' A Local profile adds " County " and the state code after RPCounty, while a State
            ' profile shows RPCounty alone.
            ThisText = "Risk Profile Summary (" & RPLocalOrState & ") for " & RPCounty & County
            t.DrawString(ThisText, TitleFont, Brushes.Black, TextLocX, TextLocY)

            ' The legend at the top right draws the critical and of-concern markers at 72 and 85
            ' units across, with their labels placed two units to the right of each.
            CILocationX = UprLeftX + 72 * PixPerUnitX
            CILocationY = BoxTop - 4.5 * PixPerUnitY
            DoCriticalIndicator(CILocationX, CILocationY, t)

            CILocationX = UprLeftX + 85 * PixPerUnitX
            CILocationY = BoxTop - 4.5 * PixPerUnitY
            DoConcernIndicator(CILocationX, CILocationY, t)

            ThisText = "Indicator Level:"
            TextLocX = 56 * PixPerUnitX
            TextLocY = BoxTop - 4 * PixPerUnitY
            t.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            ThisText = " Critical"
            TextLocX = 74 * PixPerUnitX
            TextLocY = BoxTop - 4 * PixPerUnitY
            t.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            ThisText = " of Concern"
            TextLocX = 87 * PixPerUnitX
            TextLocY = BoxTop - 4 * PixPerUnitY
            t.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            ThisText = "Advy"
            TextLocX = RiskSummaryAdvyNumLoc
            TextLocY = BoxTop
            t.DrawString(ThisText, smalltextfontbold, Brushes.Black, TextLocX, TextLocY)

            ' Each group heading is cut down to fit the width of its group, so narrow groups show
            ' a shortened name instead of running into the next column.
            If RPLocalOrState = "Local" Then
                For g = 1 To NumberLocalGroups
                    GroupName = RiskSummaryCritName(g)
                    ThisText = GroupName
                    TextLocX = RiskSummaryCriteriaLoc(g)
                    TextLocY = BoxTop
                    GroupWid = GroupWidth(g)
                    ' The prefix grows one character at a time and is measured with two trailing
                    ' spaces. At the first prefix wider than GroupWid, the heading is cut to one
                    ' character less. If the heading is wider than the group at its first
                    ' character, the result is an empty string.
                    For i = 1 To Len(ThisText)
                        Tx = Left(ThisText, i)
                        StringSize = t.MeasureString(Tx + "  ", smalltextfontbold)
                        ThisLength = StringSize.Width
                        If ThisLength > GroupWid Then
                            ThisText = Left(ThisText, i - 1)
                            Exit For
                        End If
                    Next
                    t.DrawString(ThisText, smalltextfontbold, Brushes.Black, TextLocX, TextLocY)
                Next
            Else
                For g = 1 To NumberStateGroups
                    TextLocX = RiskSummaryCriteriaLoc(g)
                    TextLocY = BoxTop
                    GroupName = RiskSummaryCritName(g)
                    ThisText = GroupName
                    GroupWid = GroupWidth(g)
                    For i = 1 To Len(ThisText)
                        Tx = Left(ThisText, i)
                        StringSize = t.MeasureString(Tx + "  ", smalltextfontbold)
                        ThisLength = StringSize.Width
                        If ThisLength > GroupWid Then
                            ThisText = Left(ThisText, i - 1)
                            Exit For
                        End If
                    Next
                    t.DrawString(ThisText, smalltextfontbold, Brushes.Black, TextLocX, TextLocY)
                Next
            End If
            TextLocX = RiskProfRedResultBoxLoc
            TextLocY = BoxTop
            ThisText = "R"
            t.DrawString(ThisText, smalltextfontbold, Brushes.Black, TextLocX, TextLocY)
            ' Under each of the R, Y and G headings, a filled swatch sits in the lower half of the
            ' header band. Each swatch starts 4 units below BoxTop and is about one result column
            ' wide.
            Dim redrect As New Rectangle(CInt(VertLines(7)), CInt(BoxTop + 4 * PixPerUnitY), CInt(VertLines(8) - VertLines(7) - 2), CInt(4 * PixPerUnitY - 2))
            t.FillRectangle(Brushes.Red, redrect)
            t.DrawRectangle(blackpen, redrect)
            ThisText = "Y"
            TextLocX = RiskProfYellowResultBoxLoc
            TextLocY = BoxTop
            t.DrawString(ThisText, smalltextfontbold, Brushes.Black, TextLocX, TextLocY)
            Dim yellowrect As New Rectangle(CInt(VertLines(8) - 2), CInt(BoxTop + 4 * PixPerUnitY), CInt(VertLines(9) - VertLines(8) - 2), CInt(4 * PixPerUnitY - 2))
            t.FillRectangle(Brushes.Yellow, yellowrect)
            t.DrawRectangle(blackpen, yellowrect)
            ThisText = "G"
            TextLocX = RiskProfGreenResultBoxLoc
            TextLocY = BoxTop
            t.DrawString(ThisText, smalltextfontbold, Brushes.Black, TextLocX, TextLocY)
            Dim greenrect As New Rectangle(CInt(VertLines(9) - 4), CInt(BoxTop + 4 * PixPerUnitY), CInt(VertLines(10) - VertLines(9) - 2), CInt(4 * PixPerUnitY - 2))
            t.FillRectangle(Brushes.Green, greenrect)
            t.DrawRectangle(blackpen, greenrect)
            ThisText = "Cr"
            TextLocX = RiskProfCritResultBoxLoc
            TextLocY = BoxTop
            t.DrawString(ThisText, smalltextfontbold, Brushes.Black, TextLocX, TextLocY)
            ' Tweak is a fixed pixel offset below BoxTop, not a scaled unit. The Cr and oC header
            ' markers are drawn 7 pixels left of their column centers.
            Tweak = 18
            MidX = (VertLines(10) + VertLines(11)) / 2
            BoxBot = BoxTop + Tweak
            DoCriticalIndicator(MidX - 7, BoxBot, t)

            ThisText = "oC"
            TextLocX = RiskProfOfConcernResultBoxLoc
            TextLocY = BoxTop
            t.DrawString(ThisText, smalltextfontbold, Brushes.Black, TextLocX, TextLocY)

            MidX = (VertLines(11) + VertLines(12)) / 2
            BoxBot = BoxTop + Tweak
            DoConcernIndicator(MidX - 7, BoxBot, t)

            ' TotalInc counts indicators across all groups to place each number, while j restarts
            ' at 1 in each group. Each group's criteria are therefore numbered 1, 2, 3 and so on
            ' under its own heading.
            TotalInc = 0
            If RPLocalOrState = "Local" Then
                For i = 1 To NumberLocalGroups
                    For j = 1 To NumLocalCriteria(i)
                        TotalInc += 1
                        ' Str puts a leading space before positive numbers. The extra -0.3 pixel
                        ' shift on the X position barely moves the text.
                        ThisText = Str(j)
                        TextLocX = RiskSummaryCriteriaLoc(1) + (TotalInc - 1) * IndicatorBoxWidth - 0.3
                        TextLocY = BoxTop + 4 * PixPerUnitY
                        t.DrawString(ThisText, smalltextfontbold, Brushes.Black, TextLocX, TextLocY)
                    Next
                Next
            Else

                For i = 1 To NumberStateGroups
                    For j = 1 To NumStateCriteria(i)
                        TotalInc += 1
                        ThisText = Str(j)
                        TextLocX = RiskSummaryCriteriaLoc(1) + (TotalInc - 1) * IndicatorBoxWidth - 0.3
                        TextLocY = BoxTop + 4 * PixPerUnitY
                        t.DrawString(ThisText, smalltextfontbold, Brushes.Black, TextLocX, TextLocY)

                    Next
                Next
            End If
            AdvySuf = " "
            ' Advisory types 3, 4 and 5 add the suffixes A, B and C to the advisory number. Every
            ' other type adds a blank.
            Select Case Advisory1(CurrentStormThisRecord).AdvyType
                Case 3
                    AdvySuf = "A"
                Case 4
                    AdvySuf = "B"
                Case 5
                    AdvySuf = "C"
            End Select
            ThisText = "Tropical Cyclone: " & Advisory1(CurrentStormThisRecord).StormName & "   Advisory # " & Str(Advisory1(CurrentStormThisRecord).AdvyNumber) & AdvySuf

            ' The date and time come from the forecast hour of the record that is current before
            ' the loop changes records.
            Mo = Month(FcstHourDateTime(FcstHour))
            Da = DateAndTime.Day(FcstHourDateTime(FcstHour))
            Yr = DateAndTime.Year(FcstHourDateTime(FcstHour))
            Hr = DateAndTime.Hour(FcstHourDateTime(FcstHour))
            WkDy = Weekday(FcstHourDateTime(FcstHour))
            Select Case WkDy
                Case 1
                    WkDay = "SUN"
                Case 2
                    WkDay = "MON"
                Case 3
                    WkDay = "TUE"
                Case 4
                    WkDay = "WED"
                Case 5
                    WkDay = "THU"
                Case 6
                    WkDay = "FRI"
                Case 7
                    WkDay = "SAT"
            End Select
            ' Each part is padded to two digits. For example, month 7 becomes Str " 7", then LTrim
            ' "7", then "007", and Right(2) gives "07". For the year, Right(Str(Yr), 2) keeps its
            ' last two digits.
            CurrentDateTimeStr = WkDay & " " & Microsoft.VisualBasic.Right("00" & LTrim(Str(Mo)), 2) & "/" & Microsoft.VisualBasic.Right("00" & LTrim(Str(Da)), 2) & "/" & Microsoft.VisualBasic.Right(Str(Yr), 2)
            CurrentDateTimeStr = CurrentDateTimeStr & " " & Microsoft.VisualBasic.Right("00" & LTrim(Str(Hr)), 2) & " " & FcstHourSuffix(FcstHour)
            ThisText = ThisText & "          Date/Time: " & CurrentDateTimeStr
            TextLocX = UprLeftX + 1 * PixPerUnitX
            TextLocY = UprLeftY + 5 * PixPerUnitY
            t.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)
            LatestAdvyShown = CurrentStormThisRecord
            EarliestAdvyShown = 1
            Dim TotalAdvysToShow As Short = 0
            ' The loop walks backward from the current record and counts only advisories of type
            ' below 3. The first one found becomes LatestAdvyShown, and the twelfth becomes
            ' EarliestAdvyShown. For example, from record 20 with records 18 and 15 of type 3, the
            ' twelve counted are 20, 19, 17, 16, 14 and down to 7. When
            ' RiskProfileSummaryShowAllAdvys is set, the range is simply the eleven records before
            ' the current one plus the current one, whatever their types.
            For i = CurrentStormThisRecord To 1 Step -1
                If RiskProfileSummaryShowAllAdvys Then
                    EarliestAdvyShown = LatestAdvyShown - 11
                    Exit For
                End If
                If Advisory1(i).AdvyType < 3 Then
                    TotalAdvysToShow += 1
                    If TotalAdvysToShow = 1 Then
                        LatestAdvyShown = i
                    End If
                    If TotalAdvysToShow = 12 Then
                        EarliestAdvyShown = i
                        Exit For
                    End If
                End If
            Next
            ' With fewer than twelve earlier records, the ShowAll case gives a number below 1, so
            ' it is clamped to the first record.
            If EarliestAdvyShown < 1 Then
                EarliestAdvyShown = 1
            End If
            numadvys = 0
            numdone = 0

            ' Rows are drawn newest first. numadvys counts the rows actually drawn and is the row
            ' index into the summary caches, so the cached values line up only if the same
            ' advisories are selected in the same order on later runs.
            For i = LatestAdvyShown To EarliestAdvyShown Step -1
                If RiskProfileSummaryShowAllAdvys Then
                Else
                    If Advisory1(i).AdvyType > 2 Then Continue For
                End If
                numadvys += 1
                ' The current record's forecast data is already loaded. Other rows switch
                ' CurrentStormThisRecord and rebuild hours, positions and ranges before their
                ' results are computed.
                If i <> CurrentStormThisRecord Then
                    CurrentStormThisRecord = i

                    ComputeFcstHours()
                    ComputeHrlyPosits()
                    ComputeHrlyRanges()
                    ClearProceduresDoneSettings()

                End If
                numdone += 1
                ' Row numdone runs from the bottom of the header band down by IndicatorBoxHeight.
                ' Twelve rows fill the box exactly.
                IndicatorBoxTop = BoxTop + 8 * PixPerUnitY + ((numdone - 1) * IndicatorBoxHeight)
                IndicatorBoxBottom = BoxTop + 8 * PixPerUnitY + (numdone * IndicatorBoxHeight)
                AdvySuf = " "
                Select Case Advisory1(i).AdvyType
                    Case 3
                        AdvySuf = "A"
                    Case 4
                        AdvySuf = "B"
                    Case 5
                        AdvySuf = "C"
                End Select

                ' The advisory number is padded or cut to two digits plus its suffix. For example,
                ' 7 becomes "07 " and 123 becomes "23 ".
                ThisText = Microsoft.VisualBasic.Right("00" & LTrim(Str(Advisory1(i).AdvyNumber)), 2) & AdvySuf
                TextLocX = RiskSummaryAdvyNumLoc
                TextLocY = IndicatorBoxTop + 2 * PixPerUnitY
                t.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)
                t.DrawLine(blackpen, BoxLeft, IndicatorBoxBottom, BoxRight, IndicatorBoxBottom)
                ' The per-row counters are reset before the row's indicators are processed.
                ' DoResultTotals is then called once for the row after all of its boxes are drawn.
                TotalInc = 0
                TotalRed = 0
                TotalYellow = 0
                TotalGreen = 0
                TotalCritical = 0
                TotalOfConcern = 0

                If RPLocalOrState = "Local" Then
                    For g = 1 To NumberLocalGroups
                        ' RPGroup, RPCriteria, BoxColor and the BoxLoc values are shared module
                        ' fields. They are assigned just before each DoSummaryResults,
                        ' DoSummaryBox and PutCriticalOn call, so the order of assignments and
                        ' calls here matters.
                        RPGroup = g
                        For j = 1 To NumLocalCriteria(g)
                            TotalInc += 1
                            RPCriteria = j
                            ' On the first run (RPSummaryResultsDone False), each result is
                            ' computed and stored by row and by flattened indicator index. On
                            ' later runs, the stored color setting and amount are copied back into
                            ' LocalResult and LocalResultAmount without calling DoSummaryResults.
                            If RPSummaryResultsDone = False Then
                                Call DoSummaryResults()
                                RPLocalSummarySettings(numadvys, TotalInc) = LocalResult(RPGroup, RPCriteria)
                                RPLocalSummaryAnswers(numadvys, TotalInc) = LocalResultAmount(RPGroup, RPCriteria)
                            Else
                                LocalResult(RPGroup, RPCriteria) = RPLocalSummarySettings(numadvys, TotalInc)
                                LocalResultAmount(RPGroup, RPCriteria) = RPLocalSummaryAnswers(numadvys, TotalInc)
                            End If
                            BoxColor = LocalResult(RPGroup, RPCriteria)
                            ' Box X bounds come from the flattened indicator index. For example,
                            ' with 36-pixel boxes, indicator 3 spans from VertLines(2) + 72 to
                            ' VertLines(2) + 108.
                            BoxLocX1 = VertLines(2) + (TotalInc - 1) * IndicatorBoxWidth
                            BoxLocX2 = VertLines(2) + TotalInc * IndicatorBoxWidth
                            BoxLocY1 = IndicatorBoxTop
                            BoxLocY2 = IndicatorBoxBottom
                            Call DoSummaryBox(t)
                            Call PutCriticalOn(t)


                        Next

                    Next
                    ' Column 0 of the settings cache holds the row's RPMaxAdjustedCat, so it is
                    ' saved or restored alongside the per-indicator results.
                    If RPSummaryResultsDone = False Then
                        RPLocalSummarySettings(numadvys, 0) = RPMaxAdjustedCat
                    Else
                        RPMaxAdjustedCat = RPLocalSummarySettings(numadvys, 0)
                    End If

                    Call DoResultTotals(t)
                Else
                    For g = 1 To NumberStateGroups
                        RPGroup = g
                        For j = 1 To NumStateCriteria(g)
                            TotalInc += 1
                            RPCriteria = j
                            If RPSummaryResultsDone = False Then
                                Call DoSummaryResults()
                                RPStateSummarySettings(numadvys, TotalInc) = StateResult(RPGroup, RPCriteria)
                                RPStateSummaryAnswers(numadvys, TotalInc) = StateResultAmount(RPGroup, RPCriteria)
                            Else
                                StateResult(RPGroup, RPCriteria) = RPStateSummarySettings(numadvys, TotalInc)
                                StateResultAmount(RPGroup, RPCriteria) = RPStateSummaryAnswers(numadvys, TotalInc)
                            End If
                            BoxColor = StateResult(RPGroup, RPCriteria)
                            BoxLocX1 = VertLines(2) + (TotalInc - 1) * IndicatorBoxWidth
                            BoxLocX2 = VertLines(2) + (TotalInc) * IndicatorBoxWidth
                            BoxLocY1 = IndicatorBoxTop
                            BoxLocY2 = IndicatorBoxBottom
                            Call DoSummaryBox(t)
                            Call PutCriticalOn(t)

                        Next
                    Next
                    If RPSummaryResultsDone = False Then
                        RPStateSummarySettings(numadvys, 0) = RPMaxAdjustedCat
                    Else
                        RPMaxAdjustedCat = RPStateSummarySettings(numadvys, 0)

                    End If
                    Call DoResultTotals(t)

                End If

            Next
            ' Restore the current record and rebuild its forecast data so code run after this
            ' sees the same state as before the loop.
            CurrentStormThisRecord = SavedThisRecord
            ' Forecast hours, positions and ranges are rebuilt for the saved record even when it
            ' was the last row computed, which leaves the shared forecast data matching the
            ' current advisory.
            ComputeFcstHours()
            ComputeHrlyPosits()
            ComputeHrlyRanges()
            ClearProceduresDoneSettings()


            ' Results are marked as cached only after every row has finished without error. An
            ' exception leaves the flag as it was, so a later run computes the results again.
            RPSummaryResultsDone = True
            EvacZoneUpOneCat()
            ClearProceduresDoneSettings()
            Ellaza.WaitCursorOff()
            LoadingLocSpeedGraph = False

        Catch ex As Exception
            ErrMsg = "error in risk profile routine DoRiskProfileSummary"
            ' The forecast data is rebuilt only if the loop had moved to another record before the
            ' error. The wait cursor and reentry guard are then reset so the next call can draw.
            If CurrentStormThisRecord <> SavedThisRecord Then
                CurrentStormThisRecord = SavedThisRecord
                ComputeFcstHours()
                ComputeHrlyPosits()
                ComputeHrlyRanges()
                ClearProceduresDoneSettings()
            End If
            MsgBox(ErrMsg)
            Ellaza.WaitCursorOff()
            LoadingLocSpeedGraph = False


        Finally
            ' t is Nothing only if the exception occurred before Graphics.FromImage, and it is
            ' disposed on every other path.
            If t IsNot Nothing Then t.Dispose()
        End Try
    End Sub


End Module
