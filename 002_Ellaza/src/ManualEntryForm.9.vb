Partial Public Class ManualEntryForm
    Inherits Ellaza.HurrevacBaseForm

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

        'just clears up 5 lines of code
        With A_PublicSubs

            'advisory header information
            .AdvisoryTemp(NewRecord).AdvyNumber = TestAdvyNum
            .AdvisoryTemp(NewRecord).AdvyType = TestAdvyType
            .AdvisoryTemp(NewRecord).AdvyYear = TestYear
            .AdvisoryTemp(NewRecord).AdvyMonth = TestMonth
            .AdvisoryTemp(NewRecord).AdvyDate = TestDate
            .AdvisoryTemp(NewRecord).AdvyTimeZ = TestTime

            ' Val gives 0 for blank or non-numeric text and stops at the first bad character, so
            ' "12.5x" becomes 12.5. A missed box is saved as 0, not rejected.
            .AdvisoryTemp(NewRecord).InitLat = Val(LatBox(0))
            ' typed latitudes are positive; when DefaultBasin is 5 the stored value is negated, so
            ' 15.3 is stored as -15.3. This must come after the Val line above, because it flips
            ' what was just stored.
            If A_PublicSubs.DefaultBasin = 5 Then .AdvisoryTemp(NewRecord).InitLat = -.AdvisoryTemp(NewRecord).InitLat
            .AdvisoryTemp(NewRecord).InitLon = Val(LonBox(0))

            .AdvisoryTemp(NewRecord).F12HrLat = Val(LatBox(1))
            If A_PublicSubs.DefaultBasin = 5 Then .AdvisoryTemp(NewRecord).F12HrLat = -.AdvisoryTemp(NewRecord).F12HrLat
            .AdvisoryTemp(NewRecord).F12HrLon = Val(LonBox(1))

            .AdvisoryTemp(NewRecord).F24HrLat = Val(LatBox(2))
            If A_PublicSubs.DefaultBasin = 5 Then .AdvisoryTemp(NewRecord).F24HrLat = -.AdvisoryTemp(NewRecord).F24HrLat
            .AdvisoryTemp(NewRecord).F24HrLon = Val(LonBox(2))

            .AdvisoryTemp(NewRecord).F36HrLat = Val(LatBox(3))
            If A_PublicSubs.DefaultBasin = 5 Then .AdvisoryTemp(NewRecord).F36HrLat = -.AdvisoryTemp(NewRecord).F36HrLat
            .AdvisoryTemp(NewRecord).F36HrLon = Val(LonBox(3))

            .AdvisoryTemp(NewRecord).F48HrLat = Val(LatBox(4))
            If A_PublicSubs.DefaultBasin = 5 Then .AdvisoryTemp(NewRecord).F48HrLat = -.AdvisoryTemp(NewRecord).F48HrLat
            .AdvisoryTemp(NewRecord).F48HrLon = Val(LonBox(4))

            .AdvisoryTemp(NewRecord).F72HrLat = Val(LatBox(5))
            If A_PublicSubs.DefaultBasin = 5 Then .AdvisoryTemp(NewRecord).F72HrLat = -.AdvisoryTemp(NewRecord).F72HrLat
            .AdvisoryTemp(NewRecord).F72HrLon = Val(LonBox(5))

            .AdvisoryTemp(NewRecord).F96HrLat = Val(LatBox(6))
            If A_PublicSubs.DefaultBasin = 5 Then .AdvisoryTemp(NewRecord).F96HrLat = -.AdvisoryTemp(NewRecord).F96HrLat
            .AdvisoryTemp(NewRecord).F96HrLon = Val(LonBox(6))

            .AdvisoryTemp(NewRecord).F120HrLat = Val(LatBox(7))
            If A_PublicSubs.DefaultBasin = 5 Then .AdvisoryTemp(NewRecord).F120HrLat = -.AdvisoryTemp(NewRecord).F120HrLat
            .AdvisoryTemp(NewRecord).F120HrLon = Val(LonBox(7))

            .AdvisoryTemp(NewRecord).InitMaxWind = Val(MaxWindBox(0))
            .AdvisoryTemp(NewRecord).F12HrMaxWind = Val(MaxWindBox(1))
            .AdvisoryTemp(NewRecord).F24HrMaxWind = Val(MaxWindBox(2))
            .AdvisoryTemp(NewRecord).F36HrMaxWind = Val(MaxWindBox(3))
            .AdvisoryTemp(NewRecord).F48HrMaxWind = Val(MaxWindBox(4))
            .AdvisoryTemp(NewRecord).F72HrMaxWind = Val(MaxWindBox(5))
            .AdvisoryTemp(NewRecord).F96HrMaxWind = Val(MaxWindBox(6))
            .AdvisoryTemp(NewRecord).F120HrMaxWind = Val(MaxWindBox(7))

            ' radii stop at 72 hr. The 96 and 120 hr slots used by the track have no wind radius
            ' fields here.
            .AdvisoryTemp(NewRecord).Init34NE = Val(Range34Box(0))
            .AdvisoryTemp(NewRecord).F12Hr34NE = Val(Range34Box(1))
            .AdvisoryTemp(NewRecord).F24Hr34NE = Val(Range34Box(2))
            .AdvisoryTemp(NewRecord).F36Hr34NE = Val(Range34Box(3))
            .AdvisoryTemp(NewRecord).F48Hr34NE = Val(Range34Box(4))
            .AdvisoryTemp(NewRecord).F72Hr34NE = Val(Range34Box(5))

            .AdvisoryTemp(NewRecord).Init34SE = Val(Range34Box(6))
            .AdvisoryTemp(NewRecord).F12Hr34SE = Val(Range34Box(7))
            .AdvisoryTemp(NewRecord).F24Hr34SE = Val(Range34Box(8))
            .AdvisoryTemp(NewRecord).F36Hr34SE = Val(Range34Box(9))
            .AdvisoryTemp(NewRecord).F48Hr34SE = Val(Range34Box(10))
            .AdvisoryTemp(NewRecord).F72Hr34SE = Val(Range34Box(11))

            .AdvisoryTemp(NewRecord).Init34SW = Val(Range34Box(12))
            .AdvisoryTemp(NewRecord).F12Hr34SW = Val(Range34Box(13))
            .AdvisoryTemp(NewRecord).F24Hr34SW = Val(Range34Box(14))
            .AdvisoryTemp(NewRecord).F36Hr34SW = Val(Range34Box(15))
            .AdvisoryTemp(NewRecord).F48Hr34SW = Val(Range34Box(16))
            .AdvisoryTemp(NewRecord).F72Hr34SW = Val(Range34Box(17))

            .AdvisoryTemp(NewRecord).Init34NW = Val(Range34Box(18))
            .AdvisoryTemp(NewRecord).F12Hr34NW = Val(Range34Box(19))
            .AdvisoryTemp(NewRecord).F24Hr34NW = Val(Range34Box(20))
            .AdvisoryTemp(NewRecord).F36Hr34NW = Val(Range34Box(21))
            .AdvisoryTemp(NewRecord).F48Hr34NW = Val(Range34Box(22))
            .AdvisoryTemp(NewRecord).F72Hr34NW = Val(Range34Box(23))

            .AdvisoryTemp(NewRecord).Init50NE = Val(Range50Box(0))
            .AdvisoryTemp(NewRecord).F12Hr50NE = Val(Range50Box(1))
            .AdvisoryTemp(NewRecord).F24Hr50NE = Val(Range50Box(2))
            .AdvisoryTemp(NewRecord).F36Hr50NE = Val(Range50Box(3))
            .AdvisoryTemp(NewRecord).F48Hr50NE = Val(Range50Box(4))
            .AdvisoryTemp(NewRecord).F72Hr50NE = Val(Range50Box(5))

            .AdvisoryTemp(NewRecord).Init50SE = Val(Range50Box(6))
            .AdvisoryTemp(NewRecord).F12Hr50SE = Val(Range50Box(7))
            .AdvisoryTemp(NewRecord).F24Hr50SE = Val(Range50Box(8))
            .AdvisoryTemp(NewRecord).F36Hr50SE = Val(Range50Box(9))
            .AdvisoryTemp(NewRecord).F48Hr50SE = Val(Range50Box(10))
            .AdvisoryTemp(NewRecord).F72Hr50SE = Val(Range50Box(11))

            .AdvisoryTemp(NewRecord).Init50SW = Val(Range50Box(12))
            .AdvisoryTemp(NewRecord).F12Hr50SW = Val(Range50Box(13))
            .AdvisoryTemp(NewRecord).F24Hr50SW = Val(Range50Box(14))
            .AdvisoryTemp(NewRecord).F36Hr50SW = Val(Range50Box(15))
            .AdvisoryTemp(NewRecord).F48Hr50SW = Val(Range50Box(16))
            .AdvisoryTemp(NewRecord).F72Hr50SW = Val(Range50Box(17))

            .AdvisoryTemp(NewRecord).Init50NW = Val(Range50Box(18))
            .AdvisoryTemp(NewRecord).F12Hr50NW = Val(Range50Box(19))
            .AdvisoryTemp(NewRecord).F24Hr50NW = Val(Range50Box(20))
            .AdvisoryTemp(NewRecord).F36Hr50NW = Val(Range50Box(21))
            .AdvisoryTemp(NewRecord).F48Hr50NW = Val(Range50Box(22))
            .AdvisoryTemp(NewRecord).F72Hr50NW = Val(Range50Box(23))

            .AdvisoryTemp(NewRecord).Init64NE = Val(Range64Box(0))
            .AdvisoryTemp(NewRecord).F12Hr64NE = Val(Range64Box(1))
            .AdvisoryTemp(NewRecord).F24Hr64NE = Val(Range64Box(2))
            .AdvisoryTemp(NewRecord).F36Hr64NE = Val(Range64Box(3))
            .AdvisoryTemp(NewRecord).F48Hr64NE = Val(Range64Box(4))
            .AdvisoryTemp(NewRecord).F72Hr64NE = Val(Range64Box(5))

            .AdvisoryTemp(NewRecord).Init64SE = Val(Range64Box(6))
            .AdvisoryTemp(NewRecord).F12Hr64SE = Val(Range64Box(7))
            .AdvisoryTemp(NewRecord).F24Hr64SE = Val(Range64Box(8))
            .AdvisoryTemp(NewRecord).F36Hr64SE = Val(Range64Box(9))
            .AdvisoryTemp(NewRecord).F48Hr64SE = Val(Range64Box(10))
            .AdvisoryTemp(NewRecord).F72Hr64SE = Val(Range64Box(11))

            .AdvisoryTemp(NewRecord).Init64SW = Val(Range64Box(12))
            .AdvisoryTemp(NewRecord).F12Hr64SW = Val(Range64Box(13))
            .AdvisoryTemp(NewRecord).F24Hr64SW = Val(Range64Box(14))
            .AdvisoryTemp(NewRecord).F36Hr64SW = Val(Range64Box(15))
            .AdvisoryTemp(NewRecord).F48Hr64SW = Val(Range64Box(16))
            .AdvisoryTemp(NewRecord).F72Hr64SW = Val(Range64Box(17))

            .AdvisoryTemp(NewRecord).Init64NW = Val(Range64Box(18))
            .AdvisoryTemp(NewRecord).F12Hr64NW = Val(Range64Box(19))
            .AdvisoryTemp(NewRecord).F24Hr64NW = Val(Range64Box(20))
            .AdvisoryTemp(NewRecord).F36Hr64NW = Val(Range64Box(21))
            .AdvisoryTemp(NewRecord).F48Hr64NW = Val(Range64Box(22))
            .AdvisoryTemp(NewRecord).F72Hr64NW = Val(Range64Box(23))

            ' a blank pressure box is saved as 0.
            .AdvisoryTemp(NewRecord).AdvyPress = Val(PressBox)

            ' only the exact text "W" counts as west. Any other text, including blank or lowercase
            ' "w", is stored as True (east).
            If EWInitBtn.Text = "W" Then
                .AdvisoryTemp(NewRecord).EastOrWestLon(0) = False
            Else
                .AdvisoryTemp(NewRecord).EastOrWestLon(0) = True
            End If
            If EW12Btn.Text = "W" Then
                .AdvisoryTemp(NewRecord).EastOrWestLon(1) = False
            Else
                .AdvisoryTemp(NewRecord).EastOrWestLon(1) = True
            End If
            If EW24Btn.Text = "W" Then
                .AdvisoryTemp(NewRecord).EastOrWestLon(2) = False
            Else
                .AdvisoryTemp(NewRecord).EastOrWestLon(2) = True
            End If
            If EW36Btn.Text = "W" Then
                .AdvisoryTemp(NewRecord).EastOrWestLon(3) = False
            Else
                .AdvisoryTemp(NewRecord).EastOrWestLon(3) = True
            End If
            If EW48Btn.Text = "W" Then
                .AdvisoryTemp(NewRecord).EastOrWestLon(4) = False
            Else
                .AdvisoryTemp(NewRecord).EastOrWestLon(4) = True
            End If
            If EW72Btn.Text = "W" Then
                .AdvisoryTemp(NewRecord).EastOrWestLon(5) = False
            Else
                .AdvisoryTemp(NewRecord).EastOrWestLon(5) = True
            End If
            If EW96Btn.Text = "W" Then
                .AdvisoryTemp(NewRecord).EastOrWestLon(6) = False
            Else
                .AdvisoryTemp(NewRecord).EastOrWestLon(6) = True
            End If
            If EW120Btn.Text = "W" Then
                .AdvisoryTemp(NewRecord).EastOrWestLon(7) = False
            Else
                .AdvisoryTemp(NewRecord).EastOrWestLon(7) = True
            End If
            '(probabilities up to 4 days () to two decimal place percentages (0-99))
            Dim I As Short
            ' copies elements 1 through 63 only. Element 0 of Probability is never written here.
            For I = 1 To 63
                .AdvisoryTemp(NewRecord).Probability(I) = .TempProbability(I)
            Next

            '(watch / warning locations)

            For I = 0 To 10
                ' 11 watch/warning slots, 0 through 10. The Temp arrays must hold at least that
                ' many.
                .AdvisoryTemp(NewRecord).WatchWarnType(I) = .TempWWType(I)
                .AdvisoryTemp(NewRecord).FromLoc(I) = .TempFromLoc(I)
                .AdvisoryTemp(NewRecord).ToLoc(I) = .TempToLoc(I)
                ' Basin is set per watch/warning row from TempBasinNum. It is separate from
                ' DefaultBasin, which only drives the latitude sign above.
                .AdvisoryTemp(NewRecord).Basin(I) = .TempBasinNum(I)
            Next
        End With

    End Sub

End Class
