' Draws a hurricane risk profile for one county or state group onto a new bitmap, which is then
' shown in the picture control named "riskprofilegraph" on either the floating report form or the
' given tab page. All layout is worked out in units of one percent of that control's width and
' height, then converted to pixels. The results are kept in module-level fields such as the box
' edges, the column lines and the text positions. After the title, advisory/date line and column
' headers are drawn, DoResultsOnScreen is called once per criterion of the selected local or state
' group, and the loop stops early once EndHere turns True. For local profiles, a matching county
' substitution copies another criterion's definition into the target slot for that one call and
' restores the original afterwards.
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting

Partial Module RiskProfile2

    ''' <summary>
    ''' ThisTabPage is untyped, so its Controls collection is reached by late binding. RiskGraphic
    ''' is only reassigned when a control named exactly "riskprofilegraph" is found; otherwise it
    ''' keeps whatever it held before this call.
    ''' </summary>
    Public Sub DoRiskProfile(ByVal ThisTabPage)
        ' Holds the target criterion's own parameter count while a substituted definition occupies
        ' its slot, so it can be put back after drawing.
        Dim CountCriteriaParam As Integer
        Dim k As Short

        ' These arrays are declared with upper bound 4 and are used only at indexes 1 to 4. They
        ' hold the target criterion's per-answer values during a substitution.
        Dim CriteriaAnswerArray(4) As String
        Dim CurrentCriteriaQuestion As String = ""
        Dim CurrentCriteriaRoutine As String = ""
        Dim CurrentCriteriaRoutineStates As String = ""
        Dim CurrentCriteriaRange(4) As String
        Dim CurrentCriteriaColor(4) As String
        Dim CurrentCriteriaCritical(4) As Integer

        ' draws the risk profile graph on screen, one location/speed sheet for each relevant information page

        If CurrentReportLocation = ReportLocation.Floating Then
            ' When the report is floating, the search runs over the floating form's controls and
            ' ThisTabPage is not used.
            For Each ctl As Control In FloatingReportForm.Controls
                If ctl.Name = "riskprofilegraph" Then
                    RiskGraphic = ctl
                    Exit For
                End If
            Next ctl
        Else
            For Each ctl As Control In ThisTabPage.Controls
                If ctl.Name = "riskprofilegraph" Then
                    RiskGraphic = ctl
                    Exit For
                End If
            Next ctl
        End If


        ' LoadingLocSpeedGraph is set only once the bitmap is attached and is cleared again as
        ' the first step inside the Try, so it never stays set if making the bitmap or drawing
        ' fails.
        If LoadingLocSpeedGraph = True Then
            ' Returns at once if the flag is still set, so a call that arrives between attaching
            ' the bitmap and entering the Try draws nothing.
            Exit Sub
        End If

        ' The bitmap matches the control's current pixel size, so every later coordinate, computed
        ' as a percentage of that size, lands inside it.
        Dim riskbmp As Bitmap = New Bitmap(RiskGraphic.Width, RiskGraphic.Height)
        Dim riskg As Graphics = Graphics.FromImage(riskbmp)
        riskg.Clear(Color.White)
        ' The new image is attached before the previous one is disposed, so the control never
        ' points at a disposed image.
        Dim OldImage As Image = RiskGraphic.Image
        RiskGraphic.Image = riskbmp
        If OldImage IsNot Nothing Then OldImage.Dispose()
        LoadingLocSpeedGraph = True

        ' Procedure-done settings are cleared only when the county differs from PreviousRPCounty,
        ' so redrawing the same county keeps them.
        If RPCounty <> PreviousRPCounty Then
            RiskProfile.ClearProceduresDoneSettings()
        End If


        Try
            LoadingLocSpeedGraph = False

            'Earlier conversion of VBasic 6 Fonts found at Resources-Fonts
            TitleFont = New Font("Courier", 12, FontStyle.Bold)
            textfont = New Font("Courier", 10, FontStyle.Regular)
            textfontbold = New Font("Courier", 10, FontStyle.Bold)
            smalltextfont = New Font("Courier", 8, FontStyle.Regular)
            smalltextfontbold = New Font("Courier", 8, FontStyle.Bold)

            Ellaza.WaitCursorOn()

            'sets width in pixels per one current unit on screen
            PixPerUnitX = RiskGraphic.Width / 100
            PixPerUnitY = RiskGraphic.Height / 100
            'set number of script units per one pixel on screen
            UnitsPerPixelX = 100 / RiskGraphic.Width
            UnitsPerPixelY = 100 / RiskGraphic.Height

            'define virtual view window by one units per pixel
            UprLeftX = 0
            UprLeftY = 0
            ' 100 units times pixels-per-unit brings back the full control size in pixels, for
            ' example 800 by 600.
            LwrRightX = 100 * PixPerUnitX
            LwrRightY = 100 * PixPerUnitY

            DisplayWidth = 100 * PixPerUnitX
            DisplayHeight = 100 * PixPerUnitY


            ' change from percents to screen coordinates (pixels)
            ' main profile box
            BoxTop = 15 * PixPerUnitY
            BoxLeft = 1 * PixPerUnitX
            BoxRight = 98 * PixPerUnitX
            BoxBottom = 98 * PixPerUnitY

            'recorded for use in birds-eye window on main screen
            'right now those dimensions are left as is, not matched to saved/printed risk profile
            RiskProfBoxLeft = BoxLeft
            RiskProfBoxRight = BoxRight

            'vertical lines on screen
            VertLines(1) = BoxLeft
            ' Column edges at 800 pixels wide are 8, 32, 400, 712, 736, 760 and 784. These split
            ' the box into a number column, a criteria column, a conditions column and three
            ' 3-unit R/Y/G result columns.
            VertLines(2) = BoxLeft + (3 * PixPerUnitX)
            VertLines(3) = 50 * PixPerUnitX
            VertLines(4) = BoxRight - (9 * PixPerUnitX)
            VertLines(5) = BoxRight - (6 * PixPerUnitX)
            VertLines(6) = BoxRight - (3 * PixPerUnitX)
            VertLines(7) = BoxRight


            ' ProfileType is left unchanged if RPLocalOrState is neither "Local" nor "State".
            Select Case RPLocalOrState
                Case "Local"
                    ProfileType = LocalGroupTitle(RPGroup)
                Case "State"
                    ProfileType = StateGroupTitle(RPGroup)
            End Select

            ' location x values for the criteria box
            RiskProfNumLoc = (VertLines(1) + VertLines(2)) / 2 - 0.5 * PixPerUnitX
            RiskProfCriteriaLoc = (VertLines(2)) + 0.5 * PixPerUnitX
            RiskProfCondsLoc = (VertLines(3)) + 0.5 * PixPerUnitX
            RiskProfCondsLoc2 = RiskProfCondsLoc + (8 * PixPerUnitX) '8 blanks away
            RiskProfCondsEnd = VertLines(4) - 1 * PixPerUnitX
            RiskProfRedResultBoxLoc = VertLines(4)
            RiskProfYellowResultBoxLoc = VertLines(5)
            RiskProfGreenResultBoxLoc = VertLines(6)
            RiskProfBoxRight = VertLines(7)

            NumberXLoc = (VertLines(1) + VertLines(2)) / 2
            ' UnitsPerPixelX is added here as a pixel offset, which is only a fraction of a pixel
            ' (0.125 at 800 wide).
            CriteriaXLoc = VertLines(2) + UnitsPerPixelX
            ConditionsXLoc = VertLines(3) + UnitsPerPixelX

            'Draw main profile box
            Dim ProfileBox As New Rectangle(BoxLeft, BoxTop, CType(BoxRight - BoxLeft, Int16), CType(BoxBottom - BoxTop, Int16))
            riskg.DrawRectangle(blackpen, ProfileBox)

            'Draw header line and vertical lines
            riskg.DrawLine(blackpen, BoxLeft, BoxTop + (4 * PixPerUnitY), BoxRight, BoxTop + (4 * PixPerUnitY))
            RiskProfBoxInnerTop = BoxTop + (4 * PixPerUnitY)

            For k = 2 To 4
                riskg.DrawLine(blackpen, VertLines(k), BoxTop, VertLines(k), BoxBottom)
            Next

            RPAdjustY = Abs(UnitsPerPixelY)
            ' Each text row is 2.9 units tall, which is 17.4 pixels for a 600-pixel-high control.
            LineIncrement = (PixPerUnitY * 2.9)

            'Enter Title lines
            TextLocX = UprLeftX + 1 * PixPerUnitX
            TextLocY = UprLeftY + 0.5 * PixPerUnitY
            ' Local profiles append the county's state abbreviation to the title, for example "...
            ' for Name County XX". State profiles add nothing after the name.
            If RPLocalOrState = "Local" Then
                ThisText = " County " & RPCountyStateAbbrev
            Else
                ThisText = ""
            End If
            ThisText = "Hurricane Risk Profile (" & RPLocalOrState & ") for " & RPCounty & ThisText
            riskg.DrawString(ThisText, TitleFont, Brushes.Black, TextLocX, TextLocY)

            TextLocX = UprLeftX + 1 * PixPerUnitX
            TextLocY = BoxTop - (4.5 * PixPerUnitY)
            ThisText = ProfileType
            riskg.DrawString(ThisText, textfontbold, Brushes.Black, TextLocX, TextLocY)

            ' Enter Information box at top
            CILocationX = UprLeftX + 73.5 * PixPerUnitX
            CILocationY = BoxTop - (4.5 * PixPerUnitY)
            DoCriticalIndicator(CILocationX, CILocationY, riskg)

            CILocationX = UprLeftX + 84.5 * PixPerUnitX
            CILocationY = BoxTop - (4.5 * PixPerUnitY)
            DoConcernIndicator(CILocationX, CILocationY, riskg)

            TextLocX = UprLeftX + 57 * PixPerUnitX
            TextLocY = BoxTop - (4 * PixPerUnitY)
            ThisText = "Indicator Level:"
            riskg.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            TextLocX = UprLeftX + 76 * PixPerUnitX
            TextLocY = BoxTop - (4 * PixPerUnitY)
            ThisText = "Critical"
            riskg.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            TextLocX = UprLeftX + 87 * PixPerUnitX
            TextLocY = BoxTop - (4 * PixPerUnitY)
            ThisText = "Of Concern"
            riskg.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            TextLocX = UprLeftX + 20 * PixPerUnitX
            TextLocY = BoxTop + (0.5 * PixPerUnitY)
            ThisText = "Criteria"
            riskg.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            TextLocX = UprLeftX + 60 * PixPerUnitX
            TextLocY = BoxTop + (0.5 * PixPerUnitY)
            ThisText = "Conditions"
            riskg.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            ' R, Y and G are each placed 2.5 units left of the right edge of their 3-unit result
            ' column.
            TextLocX = BoxRight - (8.5 * PixPerUnitX)
            TextLocY = BoxTop + (0.5 * PixPerUnitY)
            ThisText = "R"
            riskg.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            TextLocX = BoxRight - (5.5 * PixPerUnitX)
            TextLocY = BoxTop + (0.5 * PixPerUnitY)
            ThisText = "Y"
            riskg.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            TextLocX = BoxRight - (2.5 * PixPerUnitX)
            TextLocY = BoxTop + (0.5 * PixPerUnitY)
            ThisText = "G"
            riskg.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)

            'Enter Names & Dates & Forecast Time            
            TextLocX = UprLeftX + 1 * PixPerUnitX
            TextLocY = UprLeftY + 5 * PixPerUnitY

            ' Advisory types 3, 4 and 5 add the suffixes A, B and C to the advisory number; any
            ' other type adds none.
            AdvySuf = ""
            Select Case Advisory1(CurrentStormThisRecord).AdvyType
                Case 3
                    AdvySuf = "A"
                Case 4
                    AdvySuf = "B"
                Case 5
                    AdvySuf = "C"
            End Select

            ' Str puts a leading space before a positive number, which falls after "Advisory #".
            ThisText = "Tropical Cyclone: " & Advisory1(CurrentStormThisRecord).StormName _
             & "   Advisory # " & Str(Advisory1(CurrentStormThisRecord).AdvyNumber) & AdvySuf


            'FcstHourDateTime(0) is the original Advy time, then added to
            'accesses in military time (hrs only) for GrphCurrentForecastHr but needed AM/PM format


            Mo = Month(FcstHourDateTime(0))
            Da = DateAndTime.Day(FcstHourDateTime(0))
            Yr = Year(FcstHourDateTime(0))
            Hr = Hour(FcstHourDateTime(0))
            ' With Sunday as the first day, Weekday gives 1 for Sunday through 7 for Saturday,
            ' which the Select maps to three-letter names.
            WkDy = Weekday(FcstHourDateTime(0), FirstDayOfWeek.Sunday)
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

            ' Prefixing "00" and keeping the right two characters zero-pads each field, so month 3
            ' becomes "03". Right(Str(Yr), 2) keeps the last two digits of the year.
            CurrentDateTimeStr = WkDay & " " & Right$("00" & LTrim(Str(Mo)), 2) & "/" & Right$("00" & LTrim(Str(Da)), 2) & "/" & Right(Str(Yr), 2)
            ' The hour is zero-padded the same way and followed by the suffix chosen by FcstHour.
            CurrentDateTimeStr = CurrentDateTimeStr & " " & Right$("00" & LTrim(Str(Hr)), 2) & " " & FcstHourSuffix(FcstHour)

            ThisText = ThisText & "  Date/Time: " & CurrentDateTimeStr


            riskg.DrawString(ThisText, smalltextfont, Brushes.Black, TextLocX, TextLocY)
            ' EndHere is reset before the criteria loops, which exit as soon as it is True after a
            ' DoResultsOnScreen call.
            EndHere = False

            RiskProfDividerInc = 0 ' added to vary locations of certain name/dates strings

            'initialize
            ReDim RiskProfileClickOption.ClickType(10)
            ReDim RiskProfileClickOption.LeftLoc(10)
            ReDim RiskProfileClickOption.TopLoc(10)
            ReDim RiskProfileClickOption.RightLoc(10)
            ReDim RiskProfileClickOption.BotLoc(10)

            Select Case RPLocalOrState
                Case "Local"
                    'initialize
                    For p = 1 To 10
                        RiskProfileClickOption.ClickType(p) = 0
                        RiskProfileClickOption.LeftLoc(p) = 0
                        RiskProfileClickOption.TopLoc(p) = 0
                        RiskProfileClickOption.RightLoc(p) = 0
                        RiskProfileClickOption.BotLoc(p) = 0
                    Next
                    ' Runs once per local criterion of the group, with RPCriteria set to the
                    ' current index before drawing.
                    For k = 1 To NumLocalCriteria(RPGroup)
                        RPCriteria = k
                        ' do substitution test here
                        RPSubstituteGroup = 0
                        RPSubstituteCriteria = 0
                        If NumberOfLocalSubstituteCriteria > 0 Then

                            Dim i As Int16 = 4
                            For y = 1 To NumRPSubstitutions

                                ' A substitution matches on state and county, compared after
                                ' trimming and uppercasing, and also on exact target group and
                                ' target criterion. The first matching entry is used.
                                If Trim(UCase(RPCSubstitutions(y).State)) = Trim(UCase(RPCountyStateAbbrev)) Then
                                    If Trim(UCase(RPCSubstitutions(y).County)) = Trim(UCase(RPCounty)) Then
                                        If RPCSubstitutions(y).TargetGroup = RPGroup Then
                                            If RPCSubstitutions(y).TargetCriteria = RPCriteria Then
                                                ' The temp variables here (RPSubstituteGroup)
                                                ' Do NOT overwrite the actual (unaccessible) RPG and RPC.
                                                RPSubstituteGroup = RPCSubstitutions(y).SourceGroup
                                                RPSubstituteCriteria = RPCSubstitutions(y).SourceCriteria

                                                ' store what really goes in the target criteria slot
                                                CurrentCriteriaQuestion = LocalCriteriaQuestion(RPGroup, RPCriteria)
                                                LocalCriteriaQuestion(RPGroup, RPCriteria) = LocalCriteriaQuestion(RPSubstituteGroup, RPSubstituteCriteria)
                                                CurrentCriteriaRoutine = LocalCriteriaRoutine(RPGroup, RPCriteria)
                                                LocalCriteriaRoutine(RPGroup, RPCriteria) = LocalCriteriaRoutine(RPSubstituteGroup, RPSubstituteCriteria)
                                                CurrentCriteriaRoutineStates = LocalCriteriaRoutineStates(RPGroup, RPCriteria)
                                                LocalCriteriaRoutineStates(RPGroup, RPCriteria) = LocalCriteriaRoutineStates(RPSubstituteGroup, RPSubstituteCriteria)
                                                ' store the size of this target array
                                                CountCriteriaParam = LocalCriteriaNumParams(RPGroup, RPCriteria)
                                                LocalCriteriaNumParams(RPGroup, RPCriteria) = LocalCriteriaNumParams(RPSubstituteGroup, RPSubstituteCriteria)

                                                ' Only answer slots 1 to 4 are swapped, matching the
                                                ' local save arrays.
                                                For p = 1 To 4
                                                    'save what was here and then substitute what the target is
                                                    CriteriaAnswerArray(p) = LocalCriteriaAnswer(RPGroup, RPCriteria, p)
                                                    LocalCriteriaAnswer(RPGroup, RPCriteria, p) = LocalCriteriaAnswer(RPSubstituteGroup, RPSubstituteCriteria, p)
                                                    'save what was here and then substitute what the target is
                                                    CurrentCriteriaRange(p) = LocalCriteriaRange(RPGroup, RPCriteria, p)
                                                    LocalCriteriaRange(RPGroup, RPCriteria, p) = LocalCriteriaRange(RPSubstituteGroup, RPSubstituteCriteria, p)
                                                    'save what was here and then substitute what the target is
                                                    CurrentCriteriaColor(p) = LocalCriteriaColor(RPGroup, RPCriteria, p)
                                                    LocalCriteriaColor(RPGroup, RPCriteria, p) = LocalCriteriaColor(RPSubstituteGroup, RPSubstituteCriteria, p)
                                                    'save what was here and then substitute what the target is
                                                    CurrentCriteriaCritical(p) = LocalCriteriaCritical(RPGroup, RPCriteria, p)
                                                    LocalCriteriaCritical(RPGroup, RPCriteria, p) = LocalCriteriaCritical(RPSubstituteGroup, RPSubstituteCriteria, p)
                                                Next
                                                ' Leaves the search after the first match, so later
                                                ' substitution entries for the same target are
                                                ' ignored.
                                                GoTo SubDone
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                        End If
SubDone:
                        ' Draws the row for the current criterion with riskg. In the substituted
                        ' case, the target slot holds the source definition only for this call.
                        DoResultsOnScreen(riskg)
                        ' Writes every saved field back, so the shared local criteria arrays are
                        ' unchanged once the pass ends.
                        If (RPSubstituteGroup > 0) And (RPSubstituteCriteria > 0) Then
                            'unswap
                            LocalCriteriaQuestion(RPGroup, RPCriteria) = CurrentCriteriaQuestion
                            LocalCriteriaRoutine(RPGroup, RPCriteria) = CurrentCriteriaRoutine
                            LocalCriteriaRoutineStates(RPGroup, RPCriteria) = CurrentCriteriaRoutineStates
                            LocalCriteriaNumParams(RPGroup, RPCriteria) = CountCriteriaParam
                            For p = 1 To 4
                                LocalCriteriaAnswer(RPGroup, RPCriteria, p) = CriteriaAnswerArray(p)
                                LocalCriteriaRange(RPGroup, RPCriteria, p) = CurrentCriteriaRange(p)
                                LocalCriteriaColor(RPGroup, RPCriteria, p) = CurrentCriteriaColor(p)
                                LocalCriteriaCritical(RPGroup, RPCriteria, p) = CurrentCriteriaCritical(p)
                            Next
                        End If
                        If EndHere = True Then
                            Exit For
                        End If

                    Next
                Case "State"
                    'initialize
                    For p = 1 To 10
                        RiskProfileClickOption.ClickType(p) = 0
                        RiskProfileClickOption.LeftLoc(p) = 0
                        RiskProfileClickOption.TopLoc(p) = 0
                        RiskProfileClickOption.RightLoc(p) = 0
                        RiskProfileClickOption.BotLoc(p) = 0
                    Next
                    ' State criteria are drawn directly, with no substitution step.
                    For k = 1 To NumStateCriteria(RPGroup)
                        RPCriteria = k
                        DoResultsOnScreen(riskg)
                        If EndHere = True Then
                            Exit For
                        End If

                    Next
            End Select

            ' The wait cursor is turned off only on the normal path through the Try.
            Ellaza.WaitCursorOff()

        Catch ex As Exception
            ' Any failure in drawing or substitution ends with this message. Whatever was already
            ' drawn stays on the attached bitmap.
            MsgBox("error in risk profile routine DoRiskProfile")

        Finally
            ' Only the Graphics is disposed here; the bitmap remains as the control's image.
            riskg.Dispose()
        End Try

    End Sub

End Module
