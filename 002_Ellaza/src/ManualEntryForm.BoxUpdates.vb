' Loads the manual-entry form's controls from one record of AdvisoryTemp and labels the forecast
' columns with day and hour stamps. UpdateInputBoxes picks the record from the advisory-number
' combo text and stores its index in A_PublicSubs.CurrentStormThisRecord. It then calls
' UpdateDateTimeBoxes with a box code of 0, so the year, month, day and time combos are all reset,
' and then fills the east/west buttons and the position, wind, wind-radius and pressure boxes.
' UpdateVerifyTimes reads the day, month and hour back out of those combos to build the 12 to 120
' hour labels. Both date routines return at once while LoadingComboBoxItems is True.
Imports System.Math
Partial Public Class ManualEntryForm
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Chooses the record to show, syncs the date and time combos to it, then writes its fields
    ''' into the text boxes and buttons. Every value is shown as an absolute number, so sign
    ''' information reaches the form only through the E/W buttons.
    ''' </summary>
    Private Sub UpdateInputBoxes()
        Dim sc As Short, es As Short, ec As Int16, inc As Short
        Dim Ys As Short, Ms As Short, Ds As Short, Ts As Short, ia As Short
        Dim FormatString As String = ""
        Dim b As String

        '  Point to current advisory record for display

        b = ""

        '  Find an advisory to view

        sc = Val(AdvisoryNumberCombo.Text)
        ' Val reads only the leading digits, so "12A" gives sc = 12. The upper-cased copy is
        ' searched for the type letter.
        b = UCase(AdvisoryNumberCombo.Text)

        ' Get advisory number and type from contents of combo box
        ' Determine advisory type
        ia = 1
        ' Each test runs in turn and a later hit overrides an earlier one. Text holding both A and
        ' C gives 5, and text with none of the three letters keeps type 1.
        If InStr(b, "A") Then ia = 3
        If InStr(b, "B") Then ia = 4
        If InStr(b, "C") Then ia = 5

        ' Determine storm number
        Dim CurrentRecordNumber As Integer = -1

        ' The search assumes records are in ascending AdvyNumber order. An exact number-and-type
        ' match is kept and the loop goes on, so a later duplicate wins.
        ec = A_PublicSubs.CurrentStormTotalRecords
        For inc = 1 To ec
            ' Is this the one we want?
            If AdvisoryTemp(inc).AdvyNumber = sc Then If AdvisoryTemp(inc).AdvyType = ia Then CurrentRecordNumber = inc
            ' Have we passed it?
            If AdvisoryTemp(inc).AdvyNumber > sc And CurrentRecordNumber = -1 Then
                ' Once a higher number appears without a match, the record just before it is used.
                ' Example: records numbered 5, 6, 7 and text "6B" with no 6B record gives record 2
                ' when record 3 (number 7) is reached.
                CurrentRecordNumber = inc - 1
                Exit For
            End If
        Next inc

        ' If nothing matched and no higher number was seen, the requested advisory is past the
        ' end, so the last record is shown.
        If CurrentRecordNumber = -1 Then CurrentRecordNumber = CurrentStormTotalRecords
        ' Covers the case where the first record already exceeds sc (inc - 1 = 0) and the case of
        ' zero records, so the index never drops below 1.
        If CurrentRecordNumber < 1 Then CurrentRecordNumber = 1

        ' Record number for this advisory
        A_PublicSubs.CurrentStormThisRecord = CurrentRecordNumber

        '  Set Year, Month, Date, and Time for currently selected advisory
        Ys = AdvisoryTemp(CurrentRecordNumber).AdvyYear
        Ms = AdvisoryTemp(CurrentRecordNumber).AdvyMonth
        Ds = AdvisoryTemp(CurrentRecordNumber).AdvyDate
        Ts = AdvisoryTemp(CurrentRecordNumber).AdvyTimeZ
        ' A box code of 0 matches none of the codes 1 to 4 tested in UpdateDateTimeBoxes, so all
        ' four date and time combos are rebuilt and reselected.
        es = 0
        Call UpdateDateTimeBoxes(Ys, Ms, Ds, Ts, es)

        '  Load the EWBtn I.E. E/W button labels now

        For inc = 0 To 7
            ' Loop index 0 to 7 maps to Init, 12, 24, 36, 48, 72, 96 and 120 hours. A False
            ' EastOrWestLon entry shows "W" and True shows "E".
            Select Case inc
                Case 0
                    If Not AdvisoryTemp(CurrentRecordNumber).EastOrWestLon(inc) Then
                        EWInitBtn.Text = "W"
                    Else
                        EWInitBtn.Text = "E"
                    End If
                Case 1
                    If Not AdvisoryTemp(CurrentRecordNumber).EastOrWestLon(inc) Then
                        EW12Btn.Text = "W"
                    Else
                        EW12Btn.Text = "E"
                    End If
                Case 2
                    If Not AdvisoryTemp(CurrentRecordNumber).EastOrWestLon(inc) Then
                        EW24Btn.Text = "W"
                    Else
                        EW24Btn.Text = "E"
                    End If
                Case 3
                    If Not AdvisoryTemp(CurrentRecordNumber).EastOrWestLon(inc) Then
                        EW36Btn.Text = "W"
                    Else
                        EW36Btn.Text = "E"
                    End If
                Case 4
                    If Not AdvisoryTemp(CurrentRecordNumber).EastOrWestLon(inc) Then
                        EW48Btn.Text = "W"
                    Else
                        EW48Btn.Text = "E"
                    End If
                Case 5
                    If Not AdvisoryTemp(CurrentRecordNumber).EastOrWestLon(inc) Then
                        EW72Btn.Text = "W"
                    Else
                        EW72Btn.Text = "E"
                    End If
                Case 6
                    If Not AdvisoryTemp(CurrentRecordNumber).EastOrWestLon(inc) Then
                        EW96Btn.Text = "W"
                    Else
                        EW96Btn.Text = "E"
                    End If
                Case 7
                    If Not AdvisoryTemp(CurrentRecordNumber).EastOrWestLon(inc) Then
                        EW120Btn.Text = "W"
                    Else
                        EW120Btn.Text = "E"
                    End If
            End Select
        Next inc

        ' Set the format to be used
        FormatString = " ##.0"

        '  Load various Lat  textboxes
        InitLat.Text = Abs(AdvisoryTemp(CurrentRecordNumber).InitLat).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)
        ' Abs removes the sign, and the invariant culture always gives a period as the decimal
        ' mark. " ##.0" keeps the leading space and shows no leading zero: 25.46 gives " 25.5" and
        ' 0.3 gives " .3".
        Fcst12Lat.Text = Abs(AdvisoryTemp(CurrentRecordNumber).F12HrLat).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)
        Fcst24Lat.Text = Abs(AdvisoryTemp(CurrentRecordNumber).F24HrLat).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)
        Fcst36Lat.Text = Abs(AdvisoryTemp(CurrentRecordNumber).F36HrLat).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)
        Fcst48Lat.Text = Abs(AdvisoryTemp(CurrentRecordNumber).F48HrLat).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)
        Fcst72Lat.Text = Abs(AdvisoryTemp(CurrentRecordNumber).F72HrLat).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)
        Fcst96Lat.Text = Abs(AdvisoryTemp(CurrentRecordNumber).F96HrLat).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)
        Fcst120Lat.Text = Abs(AdvisoryTemp(CurrentRecordNumber).F120HrLat).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)

        ' Set the format to be used
        FormatString = " ###.0"

        '   Load various Lon  textboxes

        InitLon.Text = Abs(AdvisoryTemp(CurrentRecordNumber).InitLon).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)
        ' Longitudes use one more digit place, so 80.27 gives " 80.3". Which side of the meridian
        ' is shown only by the matching EW button set above.
        Fcst12Lon.Text = Abs(AdvisoryTemp(CurrentRecordNumber).F12HrLon).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)
        Fcst24Lon.Text = Abs(AdvisoryTemp(CurrentRecordNumber).F24HrLon).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)
        Fcst36Lon.Text = Abs(AdvisoryTemp(CurrentRecordNumber).F36HrLon).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)
        Fcst48Lon.Text = Abs(AdvisoryTemp(CurrentRecordNumber).F48HrLon).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)
        Fcst72Lon.Text = Abs(AdvisoryTemp(CurrentRecordNumber).F72HrLon).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)
        Fcst96Lon.Text = Abs(AdvisoryTemp(CurrentRecordNumber).F96HrLon).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)
        Fcst120Lon.Text = Abs(AdvisoryTemp(CurrentRecordNumber).F120HrLon).ToString(FormatString, System.Globalization.CultureInfo.InvariantCulture)

        ' Set the format to be used
        FormatString = " ###"

        '  Load various Max Wind textboxes
        MaxWindInit.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).InitMaxWind), FormatString)
        ' VB Format here uses the current culture. Because every digit place is #, a zero value
        ' shows as just " ", while 105 gives " 105".
        MaxWind12.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F12HrMaxWind), FormatString)
        MaxWind24.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F24HrMaxWind), FormatString)
        MaxWind36.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F36HrMaxWind), FormatString)
        MaxWind48.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F48HrMaxWind), FormatString)
        MaxWind72.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F72HrMaxWind), FormatString)
        MaxWind96.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F96HrMaxWind), FormatString)
        MaxWind120.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F120HrMaxWind), FormatString)

        ' The 34-kt radii are shown for four quadrants from Init through 72 hours only, with no 96
        ' or 120 hour boxes. The 50 and 64 kt blocks below follow the same layout.
        Init34KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).Init34NE), FormatString)
        F12Hr34KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F12Hr34NE), FormatString)
        F24Hr34KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F24Hr34NE), FormatString)
        F36Hr34KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F36Hr34NE), FormatString)
        F48Hr34KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F48Hr34NE), FormatString)
        F72Hr34KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F72Hr34NE), FormatString)
        Init34KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).Init34SE), FormatString)
        F12Hr34KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F12Hr34SE), FormatString)
        F24Hr34KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F24Hr34SE), FormatString)
        F36Hr34KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F36Hr34SE), FormatString)
        F48Hr34KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F48Hr34SE), FormatString)
        F72Hr34KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F72Hr34SE), FormatString)
        Init34KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).Init34SW), FormatString)
        F12Hr34KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F12Hr34SW), FormatString)
        F24Hr34KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F24Hr34SW), FormatString)
        F36Hr34KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F36Hr34SW), FormatString)
        F48Hr34KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F48Hr34SW), FormatString)
        F72Hr34KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F72Hr34SW), FormatString)
        Init34KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).Init34NW), FormatString)
        F12Hr34KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F12Hr34NW), FormatString)
        F24Hr34KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F24Hr34NW), FormatString)
        F36Hr34KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F36Hr34NW), FormatString)
        F48Hr34KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F48Hr34NW), FormatString)
        F72Hr34KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F72Hr34NW), FormatString)


        ' The 50-kt radii use the same quadrant order (NE, SE, SW, NW) and the same " ###" format.
        Init50KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).Init50NE), FormatString)
        F12Hr50KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F12Hr50NE), FormatString)
        F24Hr50KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F24Hr50NE), FormatString)
        F36Hr50KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F36Hr50NE), FormatString)
        F48Hr50KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F48Hr50NE), FormatString)
        F72Hr50KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F72Hr50NE), FormatString)
        Init50KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).Init50SE), FormatString)
        F12Hr50KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F12Hr50SE), FormatString)
        F24Hr50KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F24Hr50SE), FormatString)
        F36Hr50KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F36Hr50SE), FormatString)
        F48Hr50KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F48Hr50SE), FormatString)
        F72Hr50KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F72Hr50SE), FormatString)
        Init50KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).Init50SW), FormatString)
        F12Hr50KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F12Hr50SW), FormatString)
        F24Hr50KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F24Hr50SW), FormatString)
        F36Hr50KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F36Hr50SW), FormatString)
        F48Hr50KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F48Hr50SW), FormatString)
        F72Hr50KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F72Hr50SW), FormatString)
        Init50KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).Init50NW), FormatString)
        F12Hr50KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F12Hr50NW), FormatString)
        F24Hr50KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F24Hr50NW), FormatString)
        F36Hr50KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F36Hr50NW), FormatString)
        F48Hr50KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F48Hr50NW), FormatString)
        F72Hr50KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F72Hr50NW), FormatString)

        ' The 64-kt radii follow the same layout, so a zero radius also shows as a single space.
        Init64KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).Init64NE), FormatString)
        F12Hr64KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F12Hr64NE), FormatString)
        F24Hr64KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F24Hr64NE), FormatString)
        F36Hr64KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F36Hr64NE), FormatString)
        F48Hr64KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F48Hr64NE), FormatString)
        F72Hr64KtRangeNE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F72Hr64NE), FormatString)
        Init64KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).Init64SE), FormatString)
        F12Hr64KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F12Hr64SE), FormatString)
        F24Hr64KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F24Hr64SE), FormatString)
        F36Hr64KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F36Hr64SE), FormatString)
        F48Hr64KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F48Hr64SE), FormatString)
        F72Hr64KtRangeSE.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F72Hr64SE), FormatString)
        Init64KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).Init64SW), FormatString)
        F12Hr64KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F12Hr64SW), FormatString)
        F24Hr64KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F24Hr64SW), FormatString)
        F36Hr64KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F36Hr64SW), FormatString)
        F48Hr64KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F48Hr64SW), FormatString)
        F72Hr64KtRangeSW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F72Hr64SW), FormatString)
        Init64KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).Init64NW), FormatString)
        F12Hr64KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F12Hr64NW), FormatString)
        F24Hr64KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F24Hr64NW), FormatString)
        F36Hr64KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F36Hr64NW), FormatString)
        F48Hr64KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F48Hr64NW), FormatString)
        F72Hr64KtRangeNW.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).F72Hr64NW), FormatString)

        ' Set the format to be used
        FormatString = " ####"

        ' Update  textboxes

        CurrentPress.Text = Format(Abs(AdvisoryTemp(CurrentRecordNumber).AdvyPress), FormatString)

    End Sub

    ' UpdateDateTimeBoxes
    Private Sub UpdateDateTimeBoxes(ByVal Yr As Integer, ByVal Mo As Integer, ByVal Da As Integer, ByVal Tm As Integer, ByVal Box As Integer)
        ' This routine looks at combo and sets

        Dim Max_Day As Short
        ' While the day and hour lists are built, day counts list positions. Ds and Ts pick up the
        ' position of the wanted entry and start at 0.
        Dim day As Short
        Dim CDTHour As Short
        Dim I As Short
        Dim Ds As Short
        Dim Ts As Short

        'Return if the date/time arrays have not been initialized

        If LoadingComboBoxItems = True Then Exit Sub

        ' If box is not the year box then select the indicated year

        If Not (Box = 3) Then
            ' Box names the combo to leave alone: 3 is the year, 1 the month, 2 the day and 4 the
            ' time. The named combo keeps its current selection. If several years match, the last
            ' one wins; if none match, the year selection is left as it was.
            For I = 0 To Me.AdvyYearCombo.Items.Count - 1
                If Val(Me.AdvyYearCombo.Items(I)) = Yr Then
                    Me.AdvyYearCombo.SelectedIndex = I
                End If
            Next
        End If

        ' If box is not the month box then select the indicated month

        If Not (Box = 1) Then
            ' The month list runs from December down to January: Mo 12 gives index 0, Mo 3 gives
            ' index 9 and Mo 1 gives index 11.
            Me.AdvyMonthCombo.SelectedIndex = Abs(Mo - 12)
        End If

        ' Retrieve days per month for the selected month

        Select Case Mo% - 1 ' Decrement Month by one to match array

            ' Mo - 1 turns the month into 0 to 11, so case 0 is January and case 11 is December.
            Case 0, 2, 4, 6, 7, 9, 11  '  Months with 31 days
                Max_Day = 31
            Case 3, 5, 8, 10 ' 30 day months
                Max_Day = 30
            Case 1 ' February
                ' The Yr > 0 test keeps Date.IsLeapYear from getting year 0 or a negative year,
                ' which it rejects. Without a usable year, February gets 28 days.
                If Yr > 0 AndAlso Date.IsLeapYear(Yr) Then Max_Day = 29 Else Max_Day = 28

        End Select

        ' If box is not the date box then update the day combo box

        If Not (Box = 2) Then
            ' Days are listed from Max_Day down to 1, so the index of day Da is Max_Day - Da.
            ' Example: April has 30 days, so day 12 sits at index 18. Str adds a leading space, so
            ' each item reads like " 12".
            Me.AdvyDateCombo.Items.Clear()
            day = 0
            For I = Max_Day To 1 Step -1

                Me.AdvyDateCombo.Items.Add(Str(I))

                ' A Da missing from the list, such as 30 in February, leaves Ds at 0 and selects
                ' the month's last day.
                If I = Da% Then
                    Ds = day
                    Da% = I
                End If

                day = day + 1

            Next I
            Me.AdvyDateCombo.SelectedIndex = Ds
        End If

        ' Update GMT to Cdt conversion and update time combo box if not the time box
        Call ComputeNext24Hours(Yr, Mo, Da, 0)

        Dim DayString As String = ""
        Dim LT As String = ""
        Dim CdtString As String = ""

        If Not (Box = 4) Then
            ' This runs after ComputeNext24Hours because it reads Next24HrsDateTime and
            ' Next24HrsDateTimeSuffix for each UTC hour. Hours are listed from 23 down to 0.
            Me.AdvyTimeCombo.Items.Clear()
            day = 0
            For I = 23 To 0 Step -1
                ' Adding "0" in front and keeping the right two characters pads the hour, so I = 5
                ' gives "0500 Z  or.. (" and I = 14 gives "1400 Z  or.. (".
                LT = Strings.Right("0" & LTrim(Str(I)), 2) & "00 Z  or.. ("
                CDTHour = Hour(Next24HrsDateTime(I))
                ' The hour of the matching Next24HrsDateTime entry is padded the same way and
                ' followed by its suffix. UpdateVerifyTimes later reads back only the first two
                ' characters of the item.
                CdtString = Strings.Right("0" & LTrim(Str(CDTHour)), 2) & Next24HrsDateTimeSuffix(I) & ")"
                DayString = LT & CdtString
                Me.AdvyTimeCombo.Items.Add(DayString)
                ' The index of hour Tm is 23 - Tm, so Tm 18 gives 5. A Tm outside 0 to 23 never
                ' matches, so Ts stays 0 and 23Z is selected.
                If I = Tm% Then Ts = day
                day = day + 1
            Next I
            Me.AdvyTimeCombo.SelectedIndex = Ts
        End If

    End Sub

    ''' <summary>
    ''' Builds the "day/hhZ" labels for the 12 to 120 hour columns from the current day, month and
    ''' time selections. It depends on the list formats written by UpdateDateTimeBoxes.
    ''' </summary>
    Private Sub UpdateVerifyTimes()
        Dim day As Short
        Dim maxDay As Short
        Dim Month As String
        Dim MonthNumber As Short
        Dim HourNumber As Short
        ' Only indexes 1 to 6 are used. Index n holds the day that falls n - 1 days after the
        ' selected day.
        Dim HourString(6) As String
        Dim DayNumber(6) As Integer
        Dim I As Short

        Dim DayString As String
        Dim PositionString As String
        Dim AdvyMonths As String

        ' Each abbreviation is exactly three characters, so a match position divided by 3 gives
        ' the month.
        AdvyMonths = "JANFEBMARAPRMAYJUNJULAUGSEPOCTNOVDEC"

        Month = ""
        PositionString = ""
        DayString = ""

        'Return if the date/time arrays have not been initialized

        If LoadingComboBoxItems = True Then Exit Sub

        ' Day, Month, and Hour to start from

        day = Val(Me.AdvyDateCombo.Items(Me.AdvyDateCombo.SelectedIndex))
        Month = Trim(CStr(Me.AdvyMonthCombo.Items(Me.AdvyMonthCombo.SelectedIndex)))
        ' "MAR" is found at position 7, so (7 - 1) / 3 + 1 = 3. An unmatched name gives InStr 0,
        ' and (-1 / 3) + 1, about 0.67, converts to 1, which is January.
        MonthNumber = ((InStr(AdvyMonths, Month) - 1) / 3) + 1
        ' Takes the first two characters of the time item, so "1800 Z  or.. (...)" gives 18.
        HourNumber = Val(Strings.Left(LTrim(Me.AdvyTimeCombo.Items(Me.AdvyTimeCombo.SelectedIndex)), 2))
        DayNumber(1) = day
        ' Str puts a space before positive numbers, so day 5 gives " 5" and day 12 gives "12".
        ' Every day label is therefore two characters wide.
        HourString(1) = Strings.Right(Str(day), 2)

        ' Compute number of days that might be in the month
        Select Case MonthNumber - 1

            Case 0, 2, 4, 6, 7, 9, 11  '  Months with 31 days
                maxDay = 31
            Case 3, 5, 8, 10 ' 30 day months
                maxDay = 30
            Case Else ' February - leap year not tested here
                maxDay = 28

        End Select

        ' Day 2 to 6 (14 to 120 hrs)
        For I = 2 To 6

            ' Days past the month's end wrap to 1. Starting from January 30, the list is 30, 31,
            ' 1, 2, 3, 4.
            DayNumber(I) = DayNumber(I - 1) + 1
            If DayNumber(I) > maxDay Then DayNumber(I) = 1
            HourString(I) = Strings.Right(" " & Str(DayNumber(I)), 2)

        Next

        ' Compute positions in minute
        ' Position string holds the days/times for 0, 12, 24, 36, 48, 72, 96, and 120 hours
        If HourNumber >= 9 And HourNumber < 15 Then PositionString = "118206218306406506606"
        If HourNumber >= 15 And HourNumber < 21 Then PositionString = "200212300312412512612"
        ' Hours 21 to 23 and 0 to 2 both start from 18Z; after midnight that 18Z falls on the
        ' previous day, so each day index is one lower. The windows cover all hours 0 to 23
        ' and PositionString is always set.
        If HourNumber >= 21 Then PositionString = "206218306318418518618"
        If HourNumber < 3 Then PositionString = "106118206218318418518"
        If HourNumber >= 3 And HourNumber < 9 Then PositionString = "112200212300400500600"

        InitPositLabel.Text = "Initial"

        For I = 2 To 8

            DayString = HourString(Val(Mid(PositionString, I * 3 - 5, 1)))
            DayString = DayString & "/" & Mid(PositionString, I * 3 - 4, 2) & "Z"

            If I = 2 Then Fcst12HrLabel.Text = DayString
            If I = 3 Then Fcst24HrLabel.Text = DayString
            If I = 4 Then Fcst36HrLabel.Text = DayString
            If I = 5 Then Fcst48HrLabel.Text = DayString
            If I = 6 Then Fcst72HrLabel.Text = DayString
            If I = 7 Then Fcst96HrLabel.Text = DayString
            If I = 8 Then Fcst120HrLabel.Text = DayString
        Next I
    End Sub

End Class
