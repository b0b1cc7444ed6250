Partial Public Class ManualEntryForm
    Inherits HurrevacBaseForm

#Region "Variables"

    'these arrays hold the screen entries until they all get checked

    'these are short-term, to speed the historical load

#End Region


    ''' <summary>
    ''' copies the checked screen entries and the temp probability and watch/warning arrays into
    ''' AdvisoryTemp(NewRecord). Every field is overwritten, so nothing from an earlier record in
    ''' that slot survives, except Probability(0).
    ''' </summary>
    Private Sub DoNewRecord()


            'advisory header information
            A_PublicSubs.AdvisoryTemp(NewRecord).AdvyNumber = TestAdvyNum
            ' AdvyType is copied as given. The load handler shows types 3, 4 and 5 as the suffixes
            ' A, B and C after the advisory number, so advisory 12 of type 4 is listed as " 12B",
            ' and any other type adds no suffix.
            A_PublicSubs.AdvisoryTemp(NewRecord).AdvyType = TestAdvyType
            ' The six header fields come straight from the Test variables, not from the combo
            ' boxes, so those variables must already hold the chosen advisory before this runs.
            A_PublicSubs.AdvisoryTemp(NewRecord).AdvyYear = TestYear
            ' The load handler matches AdvyMonth against 1 to 12 to pick the month and its day
            ' count. A month outside that range selects nothing there and leaves the day list
            ' empty.
            A_PublicSubs.AdvisoryTemp(NewRecord).AdvyMonth = TestMonth
            A_PublicSubs.AdvisoryTemp(NewRecord).AdvyDate = TestDate
            ' The load handler compares AdvyTimeZ with whole hours from 23 down to 0 when it fills
            ' the time list, so only a value in that range gets a preselected hour.
            A_PublicSubs.AdvisoryTemp(NewRecord).AdvyTimeZ = TestTime

            ' Val gives 0 for blank or non-numeric text and stops at the first bad character, so
            ' "12.5x" becomes 12.5. A missed box is saved as 0, not rejected.
            A_PublicSubs.AdvisoryTemp(NewRecord).InitLat = Val(LatBox(0))
            ' typed latitudes are positive; when DefaultBasin is 5 the stored value is negated, so
            ' 15.3 is stored as -15.3. This must come after the Val line above, because it flips
            ' what was just stored.
            If A_PublicSubs.DefaultBasin = StormBasin.SouthPac Then A_PublicSubs.AdvisoryTemp(NewRecord).InitLat = -A_PublicSubs.AdvisoryTemp(NewRecord).InitLat
            ' Longitude is stored as typed, with no 360-minus step and no sign change. Its
            ' hemisphere is recorded only through EastOrWestLon(0) further down.
            A_PublicSubs.AdvisoryTemp(NewRecord).InitLon = Val(LonBox(0))

            ' Box indexes 1 to 7 are the 12, 24, 36, 48, 72, 96 and 120 hour points, the same
            ' order the EastOrWestLon flags use.
            A_PublicSubs.AdvisoryTemp(NewRecord).F12HrLat = Val(LatBox(1))
            ' Each latitude is written and then flipped on the next line, so every forecast point
            ' follows the same SouthPac sign rule as the initial position.
            If A_PublicSubs.DefaultBasin = StormBasin.SouthPac Then A_PublicSubs.AdvisoryTemp(NewRecord).F12HrLat = -A_PublicSubs.AdvisoryTemp(NewRecord).F12HrLat
            ' Latitude and longitude for one time point share a box index, so LatBox(1) and
            ' LonBox(1) together make the 12 hour point.
            A_PublicSubs.AdvisoryTemp(NewRecord).F12HrLon = Val(LonBox(1))

            A_PublicSubs.AdvisoryTemp(NewRecord).F24HrLat = Val(LatBox(2))
            If A_PublicSubs.DefaultBasin = StormBasin.SouthPac Then A_PublicSubs.AdvisoryTemp(NewRecord).F24HrLat = -A_PublicSubs.AdvisoryTemp(NewRecord).F24HrLat
            A_PublicSubs.AdvisoryTemp(NewRecord).F24HrLon = Val(LonBox(2))

            A_PublicSubs.AdvisoryTemp(NewRecord).F36HrLat = Val(LatBox(3))
            If A_PublicSubs.DefaultBasin = StormBasin.SouthPac Then A_PublicSubs.AdvisoryTemp(NewRecord).F36HrLat = -A_PublicSubs.AdvisoryTemp(NewRecord).F36HrLat
            A_PublicSubs.AdvisoryTemp(NewRecord).F36HrLon = Val(LonBox(3))

            A_PublicSubs.AdvisoryTemp(NewRecord).F48HrLat = Val(LatBox(4))
            If A_PublicSubs.DefaultBasin = StormBasin.SouthPac Then A_PublicSubs.AdvisoryTemp(NewRecord).F48HrLat = -A_PublicSubs.AdvisoryTemp(NewRecord).F48HrLat
            A_PublicSubs.AdvisoryTemp(NewRecord).F48HrLon = Val(LonBox(4))

            A_PublicSubs.AdvisoryTemp(NewRecord).F72HrLat = Val(LatBox(5))
            If A_PublicSubs.DefaultBasin = StormBasin.SouthPac Then A_PublicSubs.AdvisoryTemp(NewRecord).F72HrLat = -A_PublicSubs.AdvisoryTemp(NewRecord).F72HrLat
            A_PublicSubs.AdvisoryTemp(NewRecord).F72HrLon = Val(LonBox(5))

            A_PublicSubs.AdvisoryTemp(NewRecord).F96HrLat = Val(LatBox(6))
            If A_PublicSubs.DefaultBasin = StormBasin.SouthPac Then A_PublicSubs.AdvisoryTemp(NewRecord).F96HrLat = -A_PublicSubs.AdvisoryTemp(NewRecord).F96HrLat
            A_PublicSubs.AdvisoryTemp(NewRecord).F96HrLon = Val(LonBox(6))

            A_PublicSubs.AdvisoryTemp(NewRecord).F120HrLat = Val(LatBox(7))
            If A_PublicSubs.DefaultBasin = StormBasin.SouthPac Then A_PublicSubs.AdvisoryTemp(NewRecord).F120HrLat = -A_PublicSubs.AdvisoryTemp(NewRecord).F120HrLat
            ' Index 7 is the last track point, so LatBox and LonBox must hold at least eight
            ' entries.
            A_PublicSubs.AdvisoryTemp(NewRecord).F120HrLon = Val(LonBox(7))

            ' MaxWindBox indexes 0 to 7 follow the same eight time points as the track boxes.
            A_PublicSubs.AdvisoryTemp(NewRecord).InitMaxWind = Val(MaxWindBox(0))
            A_PublicSubs.AdvisoryTemp(NewRecord).F12HrMaxWind = Val(MaxWindBox(1))
            A_PublicSubs.AdvisoryTemp(NewRecord).F24HrMaxWind = Val(MaxWindBox(2))
            A_PublicSubs.AdvisoryTemp(NewRecord).F36HrMaxWind = Val(MaxWindBox(3))
            A_PublicSubs.AdvisoryTemp(NewRecord).F48HrMaxWind = Val(MaxWindBox(4))
            A_PublicSubs.AdvisoryTemp(NewRecord).F72HrMaxWind = Val(MaxWindBox(5))
            A_PublicSubs.AdvisoryTemp(NewRecord).F96HrMaxWind = Val(MaxWindBox(6))
            ' A blank MaxWindBox(0) stores 0 and so gives status 1 below. Blank forecast winds are
            ' stored as 0 and have no other effect here.
            A_PublicSubs.AdvisoryTemp(NewRecord).F120HrMaxWind = Val(MaxWindBox(7))
            ' The status follows the initial wind: 1 depression, 2 tropical storm, 3 hurricane.
            If A_PublicSubs.AdvisoryTemp(NewRecord).InitMaxWind < 34 Then A_PublicSubs.AdvisoryTemp(NewRecord).StatusOfStorm = 1
            ' The three tests run in order and a later match overwrites an earlier one: 50 knots
            ' gives 2, 64 gives 2 and then 3, and 20 gives 1. The first two tests between them
            ' cover every value, so StatusOfStorm is always set.
            If A_PublicSubs.AdvisoryTemp(NewRecord).InitMaxWind >= 34 Then A_PublicSubs.AdvisoryTemp(NewRecord).StatusOfStorm = 2
            If A_PublicSubs.AdvisoryTemp(NewRecord).InitMaxWind >= 64 Then A_PublicSubs.AdvisoryTemp(NewRecord).StatusOfStorm = 3

            ' radii stop at 72 hr. The 96 and 120 hr slots used by the track have no wind radius
            ' fields here.
            A_PublicSubs.AdvisoryTemp(NewRecord).Init34NE = Val(Range34Box(0))
            ' Range34Box holds four quadrant blocks of six times each: 0 to 5 NE, 6 to 11 SE, 12
            ' to 17 SW and 18 to 23 NW. The index is the block start plus the time slot (0
            ' initial, 1 for 12 hr, up to 5 for 72 hr), so SW at 36 hr is 12 + 3 = 15.
            A_PublicSubs.AdvisoryTemp(NewRecord).F12Hr34NE = Val(Range34Box(1))
            A_PublicSubs.AdvisoryTemp(NewRecord).F24Hr34NE = Val(Range34Box(2))
            A_PublicSubs.AdvisoryTemp(NewRecord).F36Hr34NE = Val(Range34Box(3))
            A_PublicSubs.AdvisoryTemp(NewRecord).F48Hr34NE = Val(Range34Box(4))
            A_PublicSubs.AdvisoryTemp(NewRecord).F72Hr34NE = Val(Range34Box(5))

            ' The SE block starts at 6, so SE at 12 hr reads Range34Box(7).
            A_PublicSubs.AdvisoryTemp(NewRecord).Init34SE = Val(Range34Box(6))
            A_PublicSubs.AdvisoryTemp(NewRecord).F12Hr34SE = Val(Range34Box(7))
            A_PublicSubs.AdvisoryTemp(NewRecord).F24Hr34SE = Val(Range34Box(8))
            A_PublicSubs.AdvisoryTemp(NewRecord).F36Hr34SE = Val(Range34Box(9))
            A_PublicSubs.AdvisoryTemp(NewRecord).F48Hr34SE = Val(Range34Box(10))
            A_PublicSubs.AdvisoryTemp(NewRecord).F72Hr34SE = Val(Range34Box(11))

            ' The SW block starts at 12, so SW at 48 hr is Range34Box(16).
            A_PublicSubs.AdvisoryTemp(NewRecord).Init34SW = Val(Range34Box(12))
            A_PublicSubs.AdvisoryTemp(NewRecord).F12Hr34SW = Val(Range34Box(13))
            A_PublicSubs.AdvisoryTemp(NewRecord).F24Hr34SW = Val(Range34Box(14))
            A_PublicSubs.AdvisoryTemp(NewRecord).F36Hr34SW = Val(Range34Box(15))
            A_PublicSubs.AdvisoryTemp(NewRecord).F48Hr34SW = Val(Range34Box(16))
            A_PublicSubs.AdvisoryTemp(NewRecord).F72Hr34SW = Val(Range34Box(17))

            ' The NW block comes last, at 18 to 23, so Range34Box needs 24 entries.
            A_PublicSubs.AdvisoryTemp(NewRecord).Init34NW = Val(Range34Box(18))
            A_PublicSubs.AdvisoryTemp(NewRecord).F12Hr34NW = Val(Range34Box(19))
            A_PublicSubs.AdvisoryTemp(NewRecord).F24Hr34NW = Val(Range34Box(20))
            A_PublicSubs.AdvisoryTemp(NewRecord).F36Hr34NW = Val(Range34Box(21))
            A_PublicSubs.AdvisoryTemp(NewRecord).F48Hr34NW = Val(Range34Box(22))
            A_PublicSubs.AdvisoryTemp(NewRecord).F72Hr34NW = Val(Range34Box(23))

            ' Range50Box uses the same quadrant-times-six layout as Range34Box, so NE at 72 hr is
            ' index 5 and NW initial is index 18.
            A_PublicSubs.AdvisoryTemp(NewRecord).Init50NE = Val(Range50Box(0))
            A_PublicSubs.AdvisoryTemp(NewRecord).F12Hr50NE = Val(Range50Box(1))
            A_PublicSubs.AdvisoryTemp(NewRecord).F24Hr50NE = Val(Range50Box(2))
            A_PublicSubs.AdvisoryTemp(NewRecord).F36Hr50NE = Val(Range50Box(3))
            A_PublicSubs.AdvisoryTemp(NewRecord).F48Hr50NE = Val(Range50Box(4))
            A_PublicSubs.AdvisoryTemp(NewRecord).F72Hr50NE = Val(Range50Box(5))

            A_PublicSubs.AdvisoryTemp(NewRecord).Init50SE = Val(Range50Box(6))
            A_PublicSubs.AdvisoryTemp(NewRecord).F12Hr50SE = Val(Range50Box(7))
            A_PublicSubs.AdvisoryTemp(NewRecord).F24Hr50SE = Val(Range50Box(8))
            A_PublicSubs.AdvisoryTemp(NewRecord).F36Hr50SE = Val(Range50Box(9))
            A_PublicSubs.AdvisoryTemp(NewRecord).F48Hr50SE = Val(Range50Box(10))
            A_PublicSubs.AdvisoryTemp(NewRecord).F72Hr50SE = Val(Range50Box(11))

            A_PublicSubs.AdvisoryTemp(NewRecord).Init50SW = Val(Range50Box(12))
            A_PublicSubs.AdvisoryTemp(NewRecord).F12Hr50SW = Val(Range50Box(13))
            A_PublicSubs.AdvisoryTemp(NewRecord).F24Hr50SW = Val(Range50Box(14))
            A_PublicSubs.AdvisoryTemp(NewRecord).F36Hr50SW = Val(Range50Box(15))
            A_PublicSubs.AdvisoryTemp(NewRecord).F48Hr50SW = Val(Range50Box(16))
            A_PublicSubs.AdvisoryTemp(NewRecord).F72Hr50SW = Val(Range50Box(17))

            A_PublicSubs.AdvisoryTemp(NewRecord).Init50NW = Val(Range50Box(18))
            A_PublicSubs.AdvisoryTemp(NewRecord).F12Hr50NW = Val(Range50Box(19))
            A_PublicSubs.AdvisoryTemp(NewRecord).F24Hr50NW = Val(Range50Box(20))
            A_PublicSubs.AdvisoryTemp(NewRecord).F36Hr50NW = Val(Range50Box(21))
            A_PublicSubs.AdvisoryTemp(NewRecord).F48Hr50NW = Val(Range50Box(22))
            A_PublicSubs.AdvisoryTemp(NewRecord).F72Hr50NW = Val(Range50Box(23))

            ' Range64Box follows the same layout, so SE at 48 hr is 6 + 4 = 10.
            A_PublicSubs.AdvisoryTemp(NewRecord).Init64NE = Val(Range64Box(0))
            A_PublicSubs.AdvisoryTemp(NewRecord).F12Hr64NE = Val(Range64Box(1))
            A_PublicSubs.AdvisoryTemp(NewRecord).F24Hr64NE = Val(Range64Box(2))
            A_PublicSubs.AdvisoryTemp(NewRecord).F36Hr64NE = Val(Range64Box(3))
            A_PublicSubs.AdvisoryTemp(NewRecord).F48Hr64NE = Val(Range64Box(4))
            A_PublicSubs.AdvisoryTemp(NewRecord).F72Hr64NE = Val(Range64Box(5))

            A_PublicSubs.AdvisoryTemp(NewRecord).Init64SE = Val(Range64Box(6))
            A_PublicSubs.AdvisoryTemp(NewRecord).F12Hr64SE = Val(Range64Box(7))
            A_PublicSubs.AdvisoryTemp(NewRecord).F24Hr64SE = Val(Range64Box(8))
            A_PublicSubs.AdvisoryTemp(NewRecord).F36Hr64SE = Val(Range64Box(9))
            A_PublicSubs.AdvisoryTemp(NewRecord).F48Hr64SE = Val(Range64Box(10))
            A_PublicSubs.AdvisoryTemp(NewRecord).F72Hr64SE = Val(Range64Box(11))

            A_PublicSubs.AdvisoryTemp(NewRecord).Init64SW = Val(Range64Box(12))
            A_PublicSubs.AdvisoryTemp(NewRecord).F12Hr64SW = Val(Range64Box(13))
            A_PublicSubs.AdvisoryTemp(NewRecord).F24Hr64SW = Val(Range64Box(14))
            A_PublicSubs.AdvisoryTemp(NewRecord).F36Hr64SW = Val(Range64Box(15))
            A_PublicSubs.AdvisoryTemp(NewRecord).F48Hr64SW = Val(Range64Box(16))
            A_PublicSubs.AdvisoryTemp(NewRecord).F72Hr64SW = Val(Range64Box(17))

            A_PublicSubs.AdvisoryTemp(NewRecord).Init64NW = Val(Range64Box(18))
            A_PublicSubs.AdvisoryTemp(NewRecord).F12Hr64NW = Val(Range64Box(19))
            A_PublicSubs.AdvisoryTemp(NewRecord).F24Hr64NW = Val(Range64Box(20))
            A_PublicSubs.AdvisoryTemp(NewRecord).F36Hr64NW = Val(Range64Box(21))
            A_PublicSubs.AdvisoryTemp(NewRecord).F48Hr64NW = Val(Range64Box(22))
            ' Range64Box(23) is NW at 72 hr, the last of the 24 radius entries for each wind
            ' speed.
            A_PublicSubs.AdvisoryTemp(NewRecord).F72Hr64NW = Val(Range64Box(23))

            ' a blank pressure box is saved as 0.
            A_PublicSubs.AdvisoryTemp(NewRecord).AdvyPress = Val(PressBox)

            ' only the exact text "W" counts as west. Any other text, including blank or lowercase
            ' "w", is stored as True (east).
            If EWInitBtn.Text = "W" Then
                ' The button Text decides the flag even outside the three Pacific basins. There
                ' the load handler disables these buttons, and disabling a control does not change
                ' its Text.
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(0) = False
            Else
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(0) = True
            End If
            ' EW12Btn through EW120Btn map to flags 1 to 7, in the same 12 to 120 hour order as
            ' the longitude boxes.
            If EW12Btn.Text = "W" Then
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(1) = False
            Else
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(1) = True
            End If
            If EW24Btn.Text = "W" Then
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(2) = False
            Else
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(2) = True
            End If
            If EW36Btn.Text = "W" Then
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(3) = False
            Else
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(3) = True
            End If
            If EW48Btn.Text = "W" Then
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(4) = False
            Else
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(4) = True
            End If
            If EW72Btn.Text = "W" Then
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(5) = False
            Else
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(5) = True
            End If
            If EW96Btn.Text = "W" Then
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(6) = False
            Else
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(6) = True
            End If
            ' The last flag, index 7, goes with F120HrLon. EastOrWestLon therefore needs eight
            ' elements, which the load handler's ReDim to 7 gives for slots 0 to 150.
            If EW120Btn.Text = "W" Then
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(7) = False
            Else
                A_PublicSubs.AdvisoryTemp(NewRecord).EastOrWestLon(7) = True
            End If
            '(probabilities up to 4 days () to two decimal place percentages (0-99))
            Dim I As Short
            ' copies elements 1 through 63 only. Element 0 of Probability is never written here.
            For I = 1 To 63
                ' The load handler sizes Probability to 63 for slots 0 to 150, so for a NewRecord
                ' in that range every index written here exists. TempProbability must reach index
                ' 63.
                A_PublicSubs.AdvisoryTemp(NewRecord).Probability(I) = A_PublicSubs.TempProbability(I)
            Next

            '(watch / warning locations)

            For I = 0 To 10
                ' 11 watch/warning slots, 0 through 10. The Temp arrays must hold at least that
                ' many.
                A_PublicSubs.AdvisoryTemp(NewRecord).WatchWarnType(I) = A_PublicSubs.TempWWType(I)
                A_PublicSubs.AdvisoryTemp(NewRecord).FromLoc(I) = A_PublicSubs.TempFromLoc(I)
                A_PublicSubs.AdvisoryTemp(NewRecord).ToLoc(I) = A_PublicSubs.TempToLoc(I)
                ' Basin is set per watch/warning row from TempBasinNum. It is separate from
                ' DefaultBasin, which only drives the latitude sign above.
                A_PublicSubs.AdvisoryTemp(NewRecord).Basin(I) = A_PublicSubs.TempBasinNum(I)
            Next

    End Sub

End Class
