' Moves a storm's manually entered track, intensity, pressure and wind-radius values between the
' form's input controls and parallel string arrays, and blanks those controls. InputBoxesToArray
' reads each control into the arrays, and ArrayToInputBoxes writes the same arrays back with the
' identical index layout, so a value stored by one returns to the same control through the other.
' The arrays and PressBox are fields shared by both methods. ClearInputBoxes changes only the
' controls, so values stored earlier survive a clear and can be written back afterwards. All
' values stay as raw text here, with no parsing or checking.
Partial Public Class ManualEntryForm
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Takes a snapshot of the current control text. LatBox, LonBox, EWText and MaxWindBox need at
    ''' least 8 elements and the three range arrays at least 24, or these assignments throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Sub InputBoxesToArray()

        ' Index 0 of the four position and intensity arrays is the initial position. Indexes 1 to
        ' 7 follow the forecast hours 12, 24, 36, 48, 72, 96 and 120, so the 96-hour point lands
        ' at index 6.
        LatBox(0) = InitLat.Text
        LonBox(0) = InitLon.Text
        EWText(0) = EWInitBtn.Text
        MaxWindBox(0) = MaxWindInit.Text

        LatBox(1) = Fcst12Lat.Text
        LonBox(1) = Fcst12Lon.Text
        EWText(1) = EW12Btn.Text
        MaxWindBox(1) = MaxWind12.Text

        LatBox(2) = Fcst24Lat.Text
        LonBox(2) = Fcst24Lon.Text
        EWText(2) = EW24Btn.Text
        MaxWindBox(2) = MaxWind24.Text

        LatBox(3) = Fcst36Lat.Text
        LonBox(3) = Fcst36Lon.Text
        EWText(3) = EW36Btn.Text
        MaxWindBox(3) = MaxWind36.Text

        LatBox(4) = Fcst48Lat.Text
        LonBox(4) = Fcst48Lon.Text
        EWText(4) = EW48Btn.Text
        MaxWindBox(4) = MaxWind48.Text

        LatBox(5) = Fcst72Lat.Text
        LonBox(5) = Fcst72Lon.Text
        EWText(5) = EW72Btn.Text
        MaxWindBox(5) = MaxWind72.Text

        LatBox(6) = Fcst96Lat.Text
        LonBox(6) = Fcst96Lon.Text
        EWText(6) = EW96Btn.Text
        MaxWindBox(6) = MaxWind96.Text

        LatBox(7) = Fcst120Lat.Text
        LonBox(7) = Fcst120Lon.Text
        EWText(7) = EW120Btn.Text
        MaxWindBox(7) = MaxWind120.Text

        ' Each range array is laid out quadrant by quadrant: NE at 0 to 5, SE at 6 to 11, SW at 12
        ' to 17 and NW at 18 to 23. Within a quadrant the six slots are initial, 12, 24, 36, 48
        ' and 72 hours, so the index is quadrant times 6 plus time slot; the 36-hour SW value is 2
        ' × 6 + 3 = 15. There are no 96- or 120-hour radius slots.
        Range34Box(0) = Init34KtRangeNE.Text
        Range34Box(1) = F12Hr34KtRangeNE.Text
        Range34Box(2) = F24Hr34KtRangeNE.Text
        Range34Box(3) = F36Hr34KtRangeNE.Text
        Range34Box(4) = F48Hr34KtRangeNE.Text
        Range34Box(5) = F72Hr34KtRangeNE.Text

        Range34Box(6) = Init34KtRangeSE.Text
        Range34Box(7) = F12Hr34KtRangeSE.Text
        Range34Box(8) = F24Hr34KtRangeSE.Text
        Range34Box(9) = F36Hr34KtRangeSE.Text
        Range34Box(10) = F48Hr34KtRangeSE.Text
        Range34Box(11) = F72Hr34KtRangeSE.Text

        Range34Box(12) = Init34KtRangeSW.Text
        Range34Box(13) = F12Hr34KtRangeSW.Text
        Range34Box(14) = F24Hr34KtRangeSW.Text
        Range34Box(15) = F36Hr34KtRangeSW.Text
        Range34Box(16) = F48Hr34KtRangeSW.Text
        Range34Box(17) = F72Hr34KtRangeSW.Text

        Range34Box(18) = Init34KtRangeNW.Text
        Range34Box(19) = F12Hr34KtRangeNW.Text
        Range34Box(20) = F24Hr34KtRangeNW.Text
        Range34Box(21) = F36Hr34KtRangeNW.Text
        Range34Box(22) = F48Hr34KtRangeNW.Text
        Range34Box(23) = F72Hr34KtRangeNW.Text

        ' The 50-knot and 64-knot arrays use the same quadrant-major layout, so one index means
        ' the same quadrant and hour in all three range arrays.
        Range50Box(0) = Init50KtRangeNE.Text
        Range50Box(1) = F12Hr50KtRangeNE.Text
        Range50Box(2) = F24Hr50KtRangeNE.Text
        Range50Box(3) = F36Hr50KtRangeNE.Text
        Range50Box(4) = F48Hr50KtRangeNE.Text
        Range50Box(5) = F72Hr50KtRangeNE.Text

        Range50Box(6) = Init50KtRangeSE.Text
        Range50Box(7) = F12Hr50KtRangeSE.Text
        Range50Box(8) = F24Hr50KtRangeSE.Text
        Range50Box(9) = F36Hr50KtRangeSE.Text
        Range50Box(10) = F48Hr50KtRangeSE.Text
        Range50Box(11) = F72Hr50KtRangeSE.Text

        Range50Box(12) = Init50KtRangeSW.Text
        Range50Box(13) = F12Hr50KtRangeSW.Text
        Range50Box(14) = F24Hr50KtRangeSW.Text
        Range50Box(15) = F36Hr50KtRangeSW.Text
        Range50Box(16) = F48Hr50KtRangeSW.Text
        Range50Box(17) = F72Hr50KtRangeSW.Text

        Range50Box(18) = Init50KtRangeNW.Text
        Range50Box(19) = F12Hr50KtRangeNW.Text
        Range50Box(20) = F24Hr50KtRangeNW.Text
        Range50Box(21) = F36Hr50KtRangeNW.Text
        Range50Box(22) = F48Hr50KtRangeNW.Text
        Range50Box(23) = F72Hr50KtRangeNW.Text

        Range64Box(0) = Init64KtRangeNE.Text
        Range64Box(1) = F12Hr64KtRangeNE.Text
        Range64Box(2) = F24Hr64KtRangeNE.Text
        Range64Box(3) = F36Hr64KtRangeNE.Text
        Range64Box(4) = F48Hr64KtRangeNE.Text
        Range64Box(5) = F72Hr64KtRangeNE.Text

        Range64Box(6) = Init64KtRangeSE.Text
        Range64Box(7) = F12Hr64KtRangeSE.Text
        ' Visual Basic identifiers are case-insensitive, so this differently cased name refers to
        ' the same 24-hour SE control; the same holds for the SW name a few lines down.
        Range64Box(8) = F24Hr64KtRangeSe.Text
        Range64Box(9) = F36Hr64KtRangeSE.Text
        Range64Box(10) = F48Hr64KtRangeSE.Text
        Range64Box(11) = F72Hr64KtRangeSE.Text

        Range64Box(12) = Init64KtRangeSW.Text
        Range64Box(13) = F12Hr64KtRangeSW.Text
        Range64Box(14) = F24Hr64KtRangeSw.Text
        Range64Box(15) = F36Hr64KtRangeSW.Text
        Range64Box(16) = F48Hr64KtRangeSW.Text
        Range64Box(17) = F72Hr64KtRangeSW.Text

        Range64Box(18) = Init64KtRangeNW.Text
        Range64Box(19) = F12Hr64KtRangeNW.Text
        Range64Box(20) = F24Hr64KtRangeNW.Text
        Range64Box(21) = F36Hr64KtRangeNW.Text
        Range64Box(22) = F48Hr64KtRangeNW.Text
        Range64Box(23) = F72Hr64KtRangeNW.Text

        ' Pressure is a single value for the initial time only, so it is held in a scalar rather
        ' than an array.
        PressBox = CurrentPress.Text

    End Sub

    ''' <summary>
    ''' Exact inverse of InputBoxesToArray: each control gets back the element that method filled
    ''' from it. Changing an index in one method without the other would put values into the wrong
    ''' boxes. The same minimum array sizes apply.
    ''' </summary>
    Private Sub ArrayToInputBoxes()

        InitLat.Text = LatBox(0)
        InitLon.Text = LonBox(0)
        EWInitBtn.Text = EWText(0)
        MaxWindInit.Text = MaxWindBox(0)

        Fcst12Lat.Text = LatBox(1)
        Fcst12Lon.Text = LonBox(1)
        EW12Btn.Text = EWText(1)
        MaxWind12.Text = MaxWindBox(1)

        Fcst24Lat.Text = LatBox(2)
        Fcst24Lon.Text = LonBox(2)
        EW24Btn.Text = EWText(2)
        MaxWind24.Text = MaxWindBox(2)

        Fcst36Lat.Text = LatBox(3)
        Fcst36Lon.Text = LonBox(3)
        EW36Btn.Text = EWText(3)
        MaxWind36.Text = MaxWindBox(3)

        Fcst48Lat.Text = LatBox(4)
        Fcst48Lon.Text = LonBox(4)
        EW48Btn.Text = EWText(4)
        MaxWind48.Text = MaxWindBox(4)

        Fcst72Lat.Text = LatBox(5)
        Fcst72Lon.Text = LonBox(5)
        EW72Btn.Text = EWText(5)
        MaxWind72.Text = MaxWindBox(5)

        Fcst96Lat.Text = LatBox(6)
        Fcst96Lon.Text = LonBox(6)
        EW96Btn.Text = EWText(6)
        MaxWind96.Text = MaxWindBox(6)

        Fcst120Lat.Text = LatBox(7)
        Fcst120Lon.Text = LonBox(7)
        EW120Btn.Text = EWText(7)
        MaxWind120.Text = MaxWindBox(7)

        ' Pressure is restored before the radii here, but after them in InputBoxesToArray. The
        ' assignments are independent of each other, so the order has no effect.
        CurrentPress.Text = PressBox

        ' Same layout as when storing: index = quadrant × 6 + time slot, with NE, SE, SW and NW as
        ' quadrants 0 to 3.
        Init34KtRangeNE.Text = Range34Box(0)
        F12Hr34KtRangeNE.Text = Range34Box(1)
        F24Hr34KtRangeNE.Text = Range34Box(2)
        F36Hr34KtRangeNE.Text = Range34Box(3)
        F48Hr34KtRangeNE.Text = Range34Box(4)
        F72Hr34KtRangeNE.Text = Range34Box(5)

        Init34KtRangeSE.Text = Range34Box(6)
        F12Hr34KtRangeSE.Text = Range34Box(7)
        F24Hr34KtRangeSE.Text = Range34Box(8)
        F36Hr34KtRangeSE.Text = Range34Box(9)
        F48Hr34KtRangeSE.Text = Range34Box(10)
        F72Hr34KtRangeSE.Text = Range34Box(11)

        Init34KtRangeSW.Text = Range34Box(12)
        F12Hr34KtRangeSW.Text = Range34Box(13)
        F24Hr34KtRangeSW.Text = Range34Box(14)
        F36Hr34KtRangeSW.Text = Range34Box(15)
        F48Hr34KtRangeSW.Text = Range34Box(16)
        F72Hr34KtRangeSW.Text = Range34Box(17)

        Init34KtRangeNW.Text = Range34Box(18)
        F12Hr34KtRangeNW.Text = Range34Box(19)
        F24Hr34KtRangeNW.Text = Range34Box(20)
        F36Hr34KtRangeNW.Text = Range34Box(21)
        F48Hr34KtRangeNW.Text = Range34Box(22)
        F72Hr34KtRangeNW.Text = Range34Box(23)

        Init50KtRangeNE.Text = Range50Box(0)
        F12Hr50KtRangeNE.Text = Range50Box(1)
        F24Hr50KtRangeNE.Text = Range50Box(2)
        F36Hr50KtRangeNE.Text = Range50Box(3)
        F48Hr50KtRangeNE.Text = Range50Box(4)
        F72Hr50KtRangeNE.Text = Range50Box(5)

        Init50KtRangeSE.Text = Range50Box(6)
        F12Hr50KtRangeSE.Text = Range50Box(7)
        F24Hr50KtRangeSE.Text = Range50Box(8)
        F36Hr50KtRangeSE.Text = Range50Box(9)
        F48Hr50KtRangeSE.Text = Range50Box(10)
        F72Hr50KtRangeSE.Text = Range50Box(11)

        Init50KtRangeSW.Text = Range50Box(12)
        F12Hr50KtRangeSW.Text = Range50Box(13)
        F24Hr50KtRangeSW.Text = Range50Box(14)
        F36Hr50KtRangeSW.Text = Range50Box(15)
        F48Hr50KtRangeSW.Text = Range50Box(16)
        F72Hr50KtRangeSW.Text = Range50Box(17)

        Init50KtRangeNW.Text = Range50Box(18)
        F12Hr50KtRangeNW.Text = Range50Box(19)
        F24Hr50KtRangeNW.Text = Range50Box(20)
        F36Hr50KtRangeNW.Text = Range50Box(21)
        F48Hr50KtRangeNW.Text = Range50Box(22)
        F72Hr50KtRangeNW.Text = Range50Box(23)

        Init64KtRangeNE.Text = Range64Box(0)
        F12Hr64KtRangeNE.Text = Range64Box(1)
        F24Hr64KtRangeNE.Text = Range64Box(2)
        F36Hr64KtRangeNE.Text = Range64Box(3)
        F48Hr64KtRangeNE.Text = Range64Box(4)
        F72Hr64KtRangeNE.Text = Range64Box(5)

        Init64KtRangeSE.Text = Range64Box(6)
        F12Hr64KtRangeSE.Text = Range64Box(7)
        F24Hr64KtRangeSE.Text = Range64Box(8)
        F36Hr64KtRangeSE.Text = Range64Box(9)
        F48Hr64KtRangeSE.Text = Range64Box(10)
        F72Hr64KtRangeSE.Text = Range64Box(11)

        Init64KtRangeSW.Text = Range64Box(12)
        F12Hr64KtRangeSW.Text = Range64Box(13)
        F24Hr64KtRangeSW.Text = Range64Box(14)
        F36Hr64KtRangeSW.Text = Range64Box(15)
        F48Hr64KtRangeSW.Text = Range64Box(16)
        F72Hr64KtRangeSW.Text = Range64Box(17)

        Init64KtRangeNW.Text = Range64Box(18)
        F12Hr64KtRangeNW.Text = Range64Box(19)
        F24Hr64KtRangeNW.Text = Range64Box(20)
        F36Hr64KtRangeNW.Text = Range64Box(21)
        F48Hr64KtRangeNW.Text = Range64Box(22)
        F72Hr64KtRangeNW.Text = Range64Box(23)

    End Sub

    ''' <summary>
    ''' Picks controls by a substring of their lowercased name, not by control type or an explicit
    ''' list. Any control in these group boxes whose name contains the text is blanked, whatever its
    ''' type. The arrays and PressBox are not changed, so ArrayToInputBoxes can still restore the
    ''' last stored values.
    ''' </summary>
    Private Sub ClearInputBoxes()

        ' Typed as Control so every child of a group box can be visited and its Text set, not only
        ' text boxes.
        Dim inputbox As Control

        ' Only controls directly in the group box's Controls collection are visited; controls
        ' nested inside a child container are not reached.
        For Each inputbox In GroupBox1.Controls
            ' InStr returns the 1-based position of the substring, or 0 when it is absent. A match
            ' anywhere in the name, such as InitLat or Fcst12Lat, gives a value above zero, and
            ' LCase makes the test ignore case.
            If InStr(LCase(inputbox.Name), "lat") > 0 Then
                inputbox.Text = ""
            End If
        Next

        For Each inputbox In GroupBox1.Controls
            If InStr(LCase(inputbox.Name), "lon") > 0 Then
                inputbox.Text = ""
            End If
        Next

        ' Maximum-wind controls are looked for only in GroupBox2. The EW buttons and CurrentPress
        ' have names containing none of lat, lon, maxwind or range, so this method leaves their
        ' text as it is.
        For Each inputbox In GroupBox2.Controls
            If InStr(LCase(inputbox.Name), "maxwind") > 0 Then
                inputbox.Text = ""
            End If
        Next

        ' The same "range" test runs over three group boxes in turn, clearing every 34-, 50- and
        ' 64-knot radius control found directly in any of them, since each of those names contains
        ' "range".
        For Each inputbox In GroupBox3.Controls
            If InStr(LCase(inputbox.Name), "range") > 0 Then
                inputbox.Text = ""
            End If
        Next

        For Each inputbox In GroupBox4.Controls
            If InStr(LCase(inputbox.Name), "range") > 0 Then
                inputbox.Text = ""
            End If
        Next

        For Each inputbox In GroupBox5.Controls
            If InStr(LCase(inputbox.Name), "range") > 0 Then
                inputbox.Text = ""
            End If
        Next

    End Sub

End Class
