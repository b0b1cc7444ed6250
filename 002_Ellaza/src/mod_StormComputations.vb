' Turns a storm's advisory records into hourly track, time, wind-field and evacuation-timing data,
' all kept in shared module-level arrays. The expected order is hourly times first
' (ComputeFcstHours or GetAllDateTimes). Next comes ComputeHrlyPosits, which sets InitFcstOffset
' and ForecastedHours, fills and spline-smooths FcstLat/FcstLon and computes StormSpeed.
' ComputeHrlyRanges then marks over-land hours and builds hourly max wind, 36-bearing wind radii
' and edge points. Last, ComputeDirectHitTimes turns positions, speeds and radii into arrival and
' decision hours for each scenario. The other routines are distance, bearing, unit, tide and chart
' helpers, and most catch their own exceptions and report them through TimedAlert.
Imports System.Drawing.Drawing2D

Module mod_StormComputations
    ''' <summary>
    ''' Builds the hourly wind picture for hours 0 to 120. It first loads the four quadrant radii of
    ''' each wind speed at the six forecast points from the initial position through 72 hours and
    ''' spreads them into 36 bearings. For each hour it then picks the two bracketing forecast
    ''' points, computes a fraction between them, interpolates and rounds MaxWind, and interpolates
    ''' the radii. Finally it sets the forecast category and the wind edge coordinates.
    ''' ForecastedHours, InitFcstOffset and FcstLat/FcstLon must already be set by
    ''' ComputeHrlyPosits.
    ''' </summary>
    Sub ComputeHrlyRanges()
        Dim SaveForecastedHoursItem, ForecastedHoursItem As Short
        Dim IPctHours As Single
        Dim SavePctForecastedHoursItem As Short
        Dim PctForecastNot120Flag As Short
        Dim BankRange As Short
        ' In the first part, slots 1 to 6 hold forecast point numbers 1 to 6, which
        ' InterpolateWindRanges maps to hours through ForecastedHours. In the hourly loop only
        ' slots 1 and 2 are used; they hold the hours of the earlier and later bracketing forecast
        ' points.
        Dim TempFcstForecastedHoursItem(0 To 36) As Short
        Dim i, tRange5 As Short
        ' Slots 1 to 4 hold the NE, SE, SW and NW radii in that order, and slot 0 is unused.
        ' InterpolateWindRanges may replace zero slots with BumpOutRange. An array passed ByVal
        ' still shares its elements, so those changes land here, which is why all four slots are
        ' reloaded before every call.
        Dim ThisQuadRange(4) As Short
        Dim tCat As Short
        Dim j As Short

        ' Fills OverLandThisHour from the current FcstLat/FcstLon; the landfall tests in the
        ' hourly loop below read it. Its errors are reported on their own and do not set
        ' ErrorFoundInStormComputation, because the flag is cleared just after.
        ComputeLandfallHours()
        ErrorFoundInStormComputation = False

        ' Compute forecast wind ranges for each advisory for current advisory and next forecasted point
        Try
            'RESET all the wind values assuming there are values for the current advisory and next advisory time
            TempFcstForecastedHoursItem(1) = 1
            ' Forecast point 1 is hour 0, since ForecastedHours(1) is always 0. BumpOutRange is
            ' set before each call because InterpolateWindRanges uses it as the radius for any
            ' quadrant left at zero while another quadrant is non-zero.
            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).Init34NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).Init34SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).Init34SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).Init34NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(1), ThisQuadRange, 34)
            ' Each wind speed writes its own array (Fcst34Kt, Fcst50Kt or Fcst64Kt), so the three
            ' calls for one point do not overwrite each other.
            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).Init50NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).Init50SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).Init50SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).Init50NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(1), ThisQuadRange, 50)
            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).Init64NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).Init64SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).Init64SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).Init64NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(1), ThisQuadRange, 64)

            ' Point 2 lands at hour 9 - InitFcstOffset, and points 3 to 6 follow at 21, 33, 45 and
            ' 69 minus the offset. Only these six points get radii; no radii are loaded for the
            ' 96- and 120-hour points.
            TempFcstForecastedHoursItem(2) = 2
            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F12Hr34NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F12Hr34SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F12Hr34SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F12Hr34NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(2), ThisQuadRange, 34)
            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F12Hr50NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F12Hr50SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F12Hr50SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F12Hr50NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(2), ThisQuadRange, 50)

            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F12Hr64NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F12Hr64SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F12Hr64SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F12Hr64NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(2), ThisQuadRange, 64)

            TempFcstForecastedHoursItem(3) = 3
            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F24Hr34NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F24Hr34SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F24Hr34SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F24Hr34NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(3), ThisQuadRange, 34)
            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F24Hr50NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F24Hr50SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F24Hr50SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F24Hr50NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(3), ThisQuadRange, 50)

            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F24Hr64NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F24Hr64SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F24Hr64SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F24Hr64NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(3), ThisQuadRange, 64)

            TempFcstForecastedHoursItem(4) = 4
            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F36Hr34NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F36Hr34SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F36Hr34SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F36Hr34NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(4), ThisQuadRange, 34)
            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F36Hr50NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F36Hr50SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F36Hr50SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F36Hr50NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(4), ThisQuadRange, 50)

            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F36Hr64NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F36Hr64SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F36Hr64SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F36Hr64NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(4), ThisQuadRange, 64)

            TempFcstForecastedHoursItem(5) = 5
            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F48Hr34NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F48Hr34SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F48Hr34SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F48Hr34NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(5), ThisQuadRange, 34)
            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F48Hr50NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F48Hr50SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F48Hr50SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F48Hr50NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(5), ThisQuadRange, 50)

            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F48Hr64NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F48Hr64SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F48Hr64SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F48Hr64NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(5), ThisQuadRange, 64)

            TempFcstForecastedHoursItem(6) = 6
            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F72Hr34NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F72Hr34SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F72Hr34SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F72Hr34NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(6), ThisQuadRange, 34)
            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F72Hr50NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F72Hr50SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F72Hr50SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F72Hr50NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(6), ThisQuadRange, 50)

            ThisQuadRange(1) = Advisory1(CurrentStormThisRecord).F72Hr64NE
            ThisQuadRange(2) = Advisory1(CurrentStormThisRecord).F72Hr64SE
            ThisQuadRange(3) = Advisory1(CurrentStormThisRecord).F72Hr64SW
            ThisQuadRange(4) = Advisory1(CurrentStormThisRecord).F72Hr64NW
            BumpOutRange = 8
            InterpolateWindRanges(TempFcstForecastedHoursItem(6), ThisQuadRange, 64)

            'find max wind for this forecast
            MaxForecastWindThisAdvisory = 0

            ' One flag per interval, numbered 1 to 7 in interval order. Each flag makes sure the
            ' first over-land hour of a water-to-land interval, and the length left after it, are
            ' captured once and then reused for the rest of that interval.
            Dim ForecastedHoursSavedFinished(10) As Boolean


            ' Each hour is matched to the interval between two forecast points, whose ends sit at
            ' 0, 9, 21, 33, 45, 69, 93 and 117 minus InitFcstOffset. For Z hours 0 to 23,
            ' ComputeHrlyPosits leaves the offset between -3 and 5, so the first interval is 4 to
            ' 12 hours long. IPctHours is the share of the interval already passed: with an offset
            ' of 3, hour 10 lies in 6 to 18 and gets (10 - 6) / 12 = 0.333.
            For ForecastedHoursItem = 0 To 120
                If ForecastedHoursItem >= 0 And ForecastedHoursItem < 9 - InitFcstOffset Then
                    'break up interval into continuous intervals
                    If OverLandThisHour(0) = False And OverLandThisHour(9 - InitFcstOffset) = True Then
                        If MaxWind(0) > MaxWind(9 - InitFcstOffset) Then
                            If OverLandThisHour(ForecastedHoursItem) = False Then
                                IPctHours = 0
                            Else
                                'this takes care of the bug until we get a code re-write
                                If ForecastedHoursSavedFinished(1) = False Then
                                    SaveForecastedHoursItem = ForecastedHoursItem
                                    SavePctForecastedHoursItem = 9 - InitFcstOffset - ForecastedHoursItem
                                    ForecastedHoursSavedFinished(1) = True
                                End If
                                ' CShort keeps the hour difference whole. Dividing it by the saved
                                ' over-land length gives the share of the over-land stretch
                                ' already passed; on the first over-land hour that share is 0.
                                IPctHours = CShort(ForecastedHoursItem - SaveForecastedHoursItem) / SavePctForecastedHoursItem
                            End If

                        Else
                            ' Plain linear fraction over the first interval, whose length is 9 -
                            ' InitFcstOffset rather than 12.
                            IPctHours = ForecastedHoursItem / (9 - InitFcstOffset)
                        End If
                    Else
                        IPctHours = ForecastedHoursItem / (9 - InitFcstOffset)
                    End If
                    ' The bracketing hours and their advisory max winds are stored again on every
                    ' hour. This way the interpolation after SkipRangeCompute reads the advisory
                    ' values, even after an earlier pass rounded and overwrote MaxWind at a
                    ' forecast-point hour.
                    TempFcstForecastedHoursItem(1) = ForecastedHours(1)
                    TempFcstForecastedHoursItem(2) = ForecastedHours(2)
                    MaxWind(TempFcstForecastedHoursItem(1)) = Advisory1(CurrentStormThisRecord).InitMaxWind
                    MaxWind(TempFcstForecastedHoursItem(2)) = Advisory1(CurrentStormThisRecord).F12HrMaxWind
                End If
                ' Intervals are half-open: an hour equal to the next forecast point belongs to the
                ' next interval, so each hour up to 69 - InitFcstOffset is handled by exactly one
                ' block.
                If ForecastedHoursItem >= 9 - InitFcstOffset And ForecastedHoursItem < 21 - InitFcstOffset Then
                    'break up interval into continuous intervals
                    If OverLandThisHour(9 - InitFcstOffset) = False And OverLandThisHour(21 - InitFcstOffset) = True Then
                        If MaxWind(9 - InitFcstOffset) > MaxWind(21 - InitFcstOffset) Then
                            If OverLandThisHour(ForecastedHoursItem) = False Then
                                IPctHours = 0
                            Else
                                'this takes care of the bug until we get a code re-write
                                If ForecastedHoursSavedFinished(2) = False Then
                                    SaveForecastedHoursItem = ForecastedHoursItem
                                    SavePctForecastedHoursItem = 21 - InitFcstOffset - ForecastedHoursItem
                                    ForecastedHoursSavedFinished(2) = True
                                End If
                                IPctHours = CShort(ForecastedHoursItem - SaveForecastedHoursItem) / SavePctForecastedHoursItem
                            End If
                        Else
                            ' The intervals between the 12-hourly points are 12 hours long, so the
                            ' fraction divides by 12. The 48-to-72 interval and the five-day
                            ' intervals divide by 24.
                            IPctHours = (ForecastedHoursItem - (9 - InitFcstOffset)) / 12
                        End If
                    Else
                        IPctHours = (ForecastedHoursItem - (9 - InitFcstOffset)) / 12
                    End If
                    TempFcstForecastedHoursItem(1) = ForecastedHours(2)
                    TempFcstForecastedHoursItem(2) = ForecastedHours(3)
                    MaxWind(TempFcstForecastedHoursItem(1)) = Advisory1(CurrentStormThisRecord).F12HrMaxWind
                    MaxWind(TempFcstForecastedHoursItem(2)) = Advisory1(CurrentStormThisRecord).F24HrMaxWind
                End If
                If ForecastedHoursItem >= 21 - InitFcstOffset And ForecastedHoursItem < 33 - InitFcstOffset Then
                    If OverLandThisHour(21 - InitFcstOffset) = False And OverLandThisHour(33 - InitFcstOffset) = True Then
                        If MaxWind(21 - InitFcstOffset) > MaxWind(33 - InitFcstOffset) Then
                            If OverLandThisHour(ForecastedHoursItem) = False Then
                                IPctHours = 0
                            Else
                                'this takes care of the bug until we get a code re-write
                                If ForecastedHoursSavedFinished(3) = False Then
                                    SaveForecastedHoursItem = ForecastedHoursItem
                                    SavePctForecastedHoursItem = 33 - InitFcstOffset - ForecastedHoursItem
                                    ForecastedHoursSavedFinished(3) = True
                                End If
                                IPctHours = CShort(ForecastedHoursItem - SaveForecastedHoursItem) / SavePctForecastedHoursItem
                            End If
                        Else
                            IPctHours = (ForecastedHoursItem - (21 - InitFcstOffset)) / 12
                        End If
                    Else
                        IPctHours = (ForecastedHoursItem - (21 - InitFcstOffset)) / 12
                    End If

                    TempFcstForecastedHoursItem(1) = ForecastedHours(3)
                    TempFcstForecastedHoursItem(2) = ForecastedHours(4)
                    MaxWind(TempFcstForecastedHoursItem(1)) = Advisory1(CurrentStormThisRecord).F24HrMaxWind
                    MaxWind(TempFcstForecastedHoursItem(2)) = Advisory1(CurrentStormThisRecord).F36HrMaxWind
                End If

                If ForecastedHoursItem >= 33 - InitFcstOffset And ForecastedHoursItem < 45 - InitFcstOffset Then
                    If OverLandThisHour(33 - InitFcstOffset) = False And OverLandThisHour(45 - InitFcstOffset) = True Then
                        If MaxWind(33 - InitFcstOffset) > MaxWind(45 - InitFcstOffset) Then
                            If OverLandThisHour(ForecastedHoursItem) = False Then
                                IPctHours = 0
                            Else
                                'this takes care of the bug until we get a code re-write
                                If ForecastedHoursSavedFinished(4) = False Then
                                    SaveForecastedHoursItem = ForecastedHoursItem
                                    SavePctForecastedHoursItem = 45 - InitFcstOffset - ForecastedHoursItem
                                    ForecastedHoursSavedFinished(4) = True
                                End If
                                IPctHours = CShort(ForecastedHoursItem - SaveForecastedHoursItem) / SavePctForecastedHoursItem
                            End If
                        Else
                            IPctHours = (ForecastedHoursItem - (33 - InitFcstOffset)) / 12
                        End If
                    Else
                        IPctHours = (ForecastedHoursItem - (33 - InitFcstOffset)) / 12
                    End If
                    TempFcstForecastedHoursItem(1) = ForecastedHours(4)
                    TempFcstForecastedHoursItem(2) = ForecastedHours(5)
                    MaxWind(TempFcstForecastedHoursItem(1)) = Advisory1(CurrentStormThisRecord).F36HrMaxWind
                    MaxWind(TempFcstForecastedHoursItem(2)) = Advisory1(CurrentStormThisRecord).F48HrMaxWind
                End If

                If ForecastedHoursItem >= 45 - InitFcstOffset And ForecastedHoursItem < 69 - InitFcstOffset Then
                    If OverLandThisHour(45 - InitFcstOffset) = False And OverLandThisHour(69 - InitFcstOffset) = True Then
                        If MaxWind(45 - InitFcstOffset) > MaxWind(69 - InitFcstOffset) Then
                            If OverLandThisHour(ForecastedHoursItem) = False Then
                                IPctHours = 0
                            Else
                                'this takes care of the bug until we get a code re-write
                                If ForecastedHoursSavedFinished(5) = False Then
                                    SaveForecastedHoursItem = ForecastedHoursItem
                                    SavePctForecastedHoursItem = 69 - InitFcstOffset - ForecastedHoursItem
                                    ForecastedHoursSavedFinished(5) = True
                                End If
                                IPctHours = CShort(ForecastedHoursItem - SaveForecastedHoursItem) / SavePctForecastedHoursItem
                            End If
                        Else
                            IPctHours = (ForecastedHoursItem - (45 - InitFcstOffset)) / 24
                        End If
                    Else
                        IPctHours = (ForecastedHoursItem - (45 - InitFcstOffset)) / 24
                    End If
                    TempFcstForecastedHoursItem(1) = ForecastedHours(5)
                    TempFcstForecastedHoursItem(2) = ForecastedHours(6)
                    MaxWind(TempFcstForecastedHoursItem(1)) = Advisory1(CurrentStormThisRecord).F48HrMaxWind
                    MaxWind(TempFcstForecastedHoursItem(2)) = Advisory1(CurrentStormThisRecord).F72HrMaxWind
                End If
                ' Without a five-day forecast, every hour from 69 - InitFcstOffset onward keeps
                ' the 72-hour values: IPctHours is 1 and both bracket ends are point 6. The jump
                ' skips the 96- and 120-hour blocks, so those fields are never read.
                If Not Has5DayFcst Then
                    If ForecastedHoursItem >= 69 - InitFcstOffset Then
                        IPctHours = 1
                        TempFcstForecastedHoursItem(1) = ForecastedHours(6)
                        TempFcstForecastedHoursItem(2) = ForecastedHours(6)
                        MaxWind(TempFcstForecastedHoursItem(1)) = Advisory1(CurrentStormThisRecord).F72HrMaxWind
                        MaxWind(TempFcstForecastedHoursItem(2)) = Advisory1(CurrentStormThisRecord).F72HrMaxWind
                        GoTo SkipRangeCompute
                    End If
                End If
                ' With a five-day forecast, the 72-to-96 and 96-to-120 spans use the same
                ' water-to-land handling, with their own flags 6 and 7.
                If ForecastedHoursItem >= 69 - InitFcstOffset And ForecastedHoursItem < 93 - InitFcstOffset Then
                    'break up interval into continuous intervals
                    If OverLandThisHour(69 - InitFcstOffset) = False And OverLandThisHour(93 - InitFcstOffset) = True Then
                        If MaxWind(69 - InitFcstOffset) > MaxWind(93 - InitFcstOffset) Then
                            If OverLandThisHour(ForecastedHoursItem) = False Then
                                IPctHours = 0
                            Else
                                If ForecastedHoursSavedFinished(6) = False Then
                                    SaveForecastedHoursItem = ForecastedHoursItem
                                    SavePctForecastedHoursItem = 93 - InitFcstOffset - ForecastedHoursItem
                                    'sets flag showing hour saved
                                    ForecastedHoursSavedFinished(6) = True
                                End If
                                IPctHours = CShort(ForecastedHoursItem - SaveForecastedHoursItem) / SavePctForecastedHoursItem
                            End If
                        Else
                            IPctHours = (ForecastedHoursItem - (69 - InitFcstOffset)) / 24
                        End If
                    Else
                        IPctHours = (ForecastedHoursItem - (69 - InitFcstOffset)) / 24
                    End If
                    TempFcstForecastedHoursItem(1) = ForecastedHours(6)
                    TempFcstForecastedHoursItem(2) = ForecastedHours(7)
                    MaxWind(TempFcstForecastedHoursItem(1)) = Advisory1(CurrentStormThisRecord).F72HrMaxWind
                    MaxWind(TempFcstForecastedHoursItem(2)) = Advisory1(CurrentStormThisRecord).F96HrMaxWind
                End If
                If ForecastedHoursItem >= 93 - InitFcstOffset And ForecastedHoursItem < 117 - InitFcstOffset Then
                    'break up interval into continuous intervals
                    If OverLandThisHour(93 - InitFcstOffset) = False And OverLandThisHour(117 - InitFcstOffset) = True Then
                        If MaxWind(93 - InitFcstOffset) > MaxWind(117 - InitFcstOffset) Then
                            If OverLandThisHour(ForecastedHoursItem) = False Then
                                IPctHours = 0
                            Else
                                If ForecastedHoursSavedFinished(7) = False Then
                                    SaveForecastedHoursItem = ForecastedHoursItem
                                    SavePctForecastedHoursItem = 117 - InitFcstOffset - ForecastedHoursItem
                                    'sets flag showing hour saved
                                    ForecastedHoursSavedFinished(7) = True
                                End If
                                IPctHours = CShort(ForecastedHoursItem - SaveForecastedHoursItem) / SavePctForecastedHoursItem
                            End If
                        Else
                            IPctHours = (ForecastedHoursItem - (93 - InitFcstOffset)) / 24
                        End If
                    Else
                        IPctHours = (ForecastedHoursItem - (93 - InitFcstOffset)) / 24
                    End If
                    TempFcstForecastedHoursItem(1) = ForecastedHours(7)
                    TempFcstForecastedHoursItem(2) = ForecastedHours(8)
                    MaxWind(TempFcstForecastedHoursItem(1)) = Advisory1(CurrentStormThisRecord).F96HrMaxWind
                    MaxWind(TempFcstForecastedHoursItem(2)) = Advisory1(CurrentStormThisRecord).F120HrMaxWind
                End If
                ' With a five-day forecast, the hours from 117 - InitFcstOffset to 120 hold the
                ' 120-hour max wind. With an offset of 5 that covers hours 112 to 120; with -3 it
                ' covers only hour 120.
                If ForecastedHoursItem >= 117 - InitFcstOffset Then
                    IPctHours = 1
                    TempFcstForecastedHoursItem(1) = ForecastedHours(8)
                    TempFcstForecastedHoursItem(2) = ForecastedHours(8)
                    MaxWind(TempFcstForecastedHoursItem(1)) = Advisory1(CurrentStormThisRecord).F120HrMaxWind
                    MaxWind(TempFcstForecastedHoursItem(2)) = Advisory1(CurrentStormThisRecord).F120HrMaxWind
                End If
SkipRangeCompute:
                ' Linear interpolation between the two bracketing max winds. For example, 100 kt
                ' at the start, 80 kt at the end and IPctHours 0.25 give 100 + (80 - 100) × 0.25 =
                ' 95.
                MaxWind(ForecastedHoursItem) = CShort(MaxWind(TempFcstForecastedHoursItem(1)) + ((MaxWind(TempFcstForecastedHoursItem(2)) - MaxWind(TempFcstForecastedHoursItem(1))) * IPctHours))
                Dim Value1, BestValue1 As Single
                Dim BankRange1 As Short
                Value1 = MaxWind(ForecastedHoursItem)
                ' The interpolated wind is snapped to the nearest multiple of 5 by testing, in
                ' turn, the decade below, the decade plus 5 and the decade plus 10. For 87,
                ' tRange5 is 80 and the candidates lie 7, 2 and 3 away, so 85 is kept. For 88 the
                ' distances are 8, 3 and 2, so 90 wins. MaxWind holds whole numbers, so no value
                ' sits exactly halfway.
                tRange5 = CShort(Int(Value1 / 10) * 10)
                BankRange = CShort(tRange5 + 5)
                BankRange1 = CShort(tRange5 + 10)
                BestValue1 = 10000
                If Math.Abs(Value1 - tRange5) < BestValue1 Then
                    BestValue1 = Value1 - tRange5
                    MaxWind(ForecastedHoursItem) = tRange5
                End If
                If Math.Abs(Value1 - BankRange) < BestValue1 Then
                    BestValue1 = Value1 - BankRange
                    MaxWind(ForecastedHoursItem) = BankRange
                End If
                If Math.Abs(Value1 - BankRange1) < BestValue1 Then
                    BestValue1 = Value1 - BankRange1
                    MaxWind(ForecastedHoursItem) = BankRange1
                End If
                ' MaxForecastWindThisAdvisory ends as the highest rounded hourly wind over hours 0
                ' to 120, including the held values past the last forecast point.
                If MaxWind(ForecastedHoursItem) > MaxForecastWindThisAdvisory Then
                    MaxForecastWindThisAdvisory = MaxWind(ForecastedHoursItem)
                End If

                ' Hours up to 72 get interpolated radii (case 1). Later hours get every radius
                ' zeroed (case 3), since no radii were loaded for the 96- and 120-hour points.
                PctForecastNot120Flag = 1
                If ForecastedHoursItem > 72 Then PctForecastNot120Flag = 3
                ' With a five-day forecast, hours 70 to 72 stop interpolating radii and copy the
                ' values at the earlier bracketing point. MaxWind for the hour is already
                ' computed, so only the radii are affected.
                If ForecastedHoursItem > 69 And Has5DayFcst Then
                    IPctHours = 1
                    TempFcstForecastedHoursItem(2) = TempFcstForecastedHoursItem(1)
                End If

                Select Case PctForecastNot120Flag
                    Case 1
                        For j = 0 To 36
                            ' A radius is kept only where the hour's rounded max wind reaches that
                            ' threshold; otherwise it is zero. When the hour is itself a forecast
                            ' point, IPctHours is 0 and the value is written back onto itself. The
                            ' exception is a wind below the threshold there: that point's radii
                            ' then become zero, and the next interval starts its interpolation
                            ' from zero.
                            If MaxWind(ForecastedHoursItem) >= 34 Then
                                Fcst34Kt(ForecastedHoursItem, j) = CShort(Fcst34Kt(TempFcstForecastedHoursItem(1), j) _
                                    + ((Fcst34Kt(TempFcstForecastedHoursItem(2), j) _
                                    - Fcst34Kt(TempFcstForecastedHoursItem(1), j)) _
                                    * IPctHours))
                            Else
                                Fcst34Kt(ForecastedHoursItem, j) = 0
                            End If
                            If MaxWind(ForecastedHoursItem) >= 50 Then
                                Fcst50Kt(ForecastedHoursItem, j) = CShort(Fcst50Kt(TempFcstForecastedHoursItem(1), j) _
                                    + ((Fcst50Kt(TempFcstForecastedHoursItem(2), j) _
                                    - Fcst50Kt(TempFcstForecastedHoursItem(1), j)) _
                                    * IPctHours))
                            Else
                                Fcst50Kt(ForecastedHoursItem, j) = 0
                            End If
                            If MaxWind(ForecastedHoursItem) >= 64 Then
                                Fcst64Kt(ForecastedHoursItem, j) = CShort(Fcst64Kt(TempFcstForecastedHoursItem(1), j) _
                                    + ((Fcst64Kt(TempFcstForecastedHoursItem(2), j) _
                                    - Fcst64Kt(TempFcstForecastedHoursItem(1), j)) _
                                    * IPctHours))
                            Else
                                Fcst64Kt(ForecastedHoursItem, j) = 0
                            End If
                        Next j
                    Case 2
                        For j = 0 To 36
                            Fcst34Kt(ForecastedHoursItem, j) = CShort(Fcst34Kt(TempFcstForecastedHoursItem(1), j) _
                                    + ((Fcst34Kt(TempFcstForecastedHoursItem(2), j) _
                                    - Fcst34Kt(TempFcstForecastedHoursItem(1), j)) _
                                    * IPctHours))
                            If Fcst50Kt(TempFcstForecastedHoursItem(1), j) > 0 And Fcst50Kt(TempFcstForecastedHoursItem(2), j) = 0 Then
                                Fcst50Kt(ForecastedHoursItem, j) = CShort(Fcst50Kt(TempFcstForecastedHoursItem(1), j) - (Fcst34Kt(TempFcstForecastedHoursItem(1), j) - Fcst34Kt(ForecastedHoursItem, j)))
                                If Fcst50Kt(ForecastedHoursItem, j) < 0 Then Fcst50Kt(ForecastedHoursItem, j) = 0
                            End If
                            If Fcst64Kt(TempFcstForecastedHoursItem(1), j) > 0 And Fcst64Kt(TempFcstForecastedHoursItem(2), j) = 0 Then
                                Fcst64Kt(ForecastedHoursItem, j) = CShort(Fcst64Kt(TempFcstForecastedHoursItem(1), j) - (Fcst34Kt(TempFcstForecastedHoursItem(1), j) - Fcst34Kt(ForecastedHoursItem, j)))
                                If Fcst64Kt(ForecastedHoursItem, j) < 0 Then Fcst64Kt(ForecastedHoursItem, j) = 0
                            End If
                        Next j
                    Case 3
                        For j = 0 To 36
                            ' Every bearing slot, including slot 0, is cleared for hours past 72,
                            ' so these hours have no wind edges in GetWindLatLons.
                            Fcst64Kt(ForecastedHoursItem, j) = 0
                            Fcst50Kt(ForecastedHoursItem, j) = 0
                            Fcst34Kt(ForecastedHoursItem, j) = 0
                        Next j
                End Select

            Next ForecastedHoursItem

            ' Compute max forecast category
            tCat = CShort(CInt(MaxForecastWindThisAdvisory * 1.1508))
            ' Max wind in knots is converted to mph with the factor 1.1508 and then binned: below
            ' 96 gives 1, 96-110 gives 2, 111-129 gives 3, 130-156 gives 4, and 157 and up gives
            ' 5. For 100 kt, 100 × 1.1508 = 115.08, CInt gives 115, so the category is 3. Any
            ' value under 96, including 0, gives 1.
            Select Case tCat
                Case Is < 96
                    MaxForecastCatThisAdvisory = 1
                Case 96 To 110
                    MaxForecastCatThisAdvisory = 2
                Case 111 To 129
                    MaxForecastCatThisAdvisory = 3
                Case 130 To 156
                    MaxForecastCatThisAdvisory = 4
                Case Is >= 157
                    MaxForecastCatThisAdvisory = 5
            End Select
            'set current storm category to max forecast category
            For i = 0 To TotalEvacScenarios - 1
                ' Both the computed and the user category of every scenario are overwritten with
                ' the forecast maximum each time this runs, so an earlier user choice does not
                ' survive a recompute.
                EvacScenario(i).UserSSCat = MaxForecastCatThisAdvisory
                EvacScenario(i).SSCat = MaxForecastCatThisAdvisory
                If EvacScenario(i).SSCat = 0 Then EvacScenario(i).SSCat = 1
                If EvacScenario(i).UserSSCat = 0 Then EvacScenario(i).UserSSCat = 1

            Next i

            ' Compute wind edge coordinates for all forecast points
            GetWindLatLons()
        Catch ex As Exception
            ' Exceptions not already caught inside the helpers end up here. The flag tells callers
            ' that the hourly data may be incomplete.
            TimedAlert("There was an error generated in ComputeHrlyRanges routine")
            ErrorFoundInStormComputation = True
        End Try
    End Sub

    ''' <summary>
    ''' Fills the Stats rows used for charting and listing. There is one row per earlier advisory,
    ''' holding its graph position, two-digit date parts, local time and suffix, position, movement,
    ''' max wind in mph and pressure. Rows for each entry of the selected advisory's forecast list
    ''' follow, starting at the current advisory's row. GraphDays is set at the end. Exceptions are
    ''' swallowed without an alert, and LocationSpeedDone is set either way.
    ''' </summary>
    Sub ComputeLocationSpeed()
        ' Computes hourly locations,wind ranges, and speed of movement
        'variables for storing start and end lat/lon
        If Advisory1(1).AdvyMonth = 0 Then Exit Sub
        Dim BeginLat, BeginLon, EndLat, EndLon As Single
        Dim timediff As Integer
        Dim FcstTime As DateTime
        Dim StartFcstDTG As String
        Dim dayDiff As Integer
        Dim PrevFcstTime As DateTime
        Dim CompareHour As Short
        Dim NewMovement As Short
        Dim GetHoursDiff As Boolean
        Dim AdjustHoursOffset As Short
        Dim CurrentUtcOffset As TimeSpan
        Dim AdvisoryItem As Short

        ' Fills AdvyDateTimeL, AdvyDTLocalSuffix and FcstHourDateTime, which every row below
        ' reads, so it has to run first.
        GetAllDateTimes()

        Dim StartFcstHour As Short
        ' The 72 or 120 sets both the extra Stats rows reserved for the forecast and the hour
        ' (this value minus 3) used as the chart's last date.
        If Has5DayFcst = False Then
            StartFcstHour = 72
        Else
            StartFcstHour = 120
        End If
        Dim CurrentStormTotalRecordsStartPosition As Short
        CurrentStormTotalRecordsStartPosition = CShort(CurrentStormThisRecord)
        ' A selected record of 0 means no record is chosen, and the last advisory is used as the
        ' current one.
        If CurrentStormTotalRecordsStartPosition = 0 Then CurrentStormTotalRecordsStartPosition = CurrentStormTotalRecords

        Dim Last_ThisDate, LastDate As DateTime
        Dim ThisYear, ThisHour, ThisMonth, ThisDate As Short


        ' Rows 1 to start-1 hold the earlier advisories, and the forecast list is written from row
        ' start onward. The list may therefore hold at most StartFcstHour + 1 entries before the
        ' array bound is passed. Row 0 is never written.
        ReDim Stats(0 To CurrentStormTotalRecordsStartPosition + StartFcstHour)
        Try
            ' With only one advisory there is no history. The reference date becomes the local
            ' time of forecast hour 0, and CompareHour keeps its default of 0.
            If CurrentStormTotalRecordsStartPosition = 1 Then
                Last_ThisDate = FcstHourDateTime(0)
            Else
                For AdvisoryItem = 1 To CurrentStormTotalRecordsStartPosition - 1
                    FcstTime = Advisory1(AdvisoryItem).AdvyDateTimeL
                    GetHoursDiff = LocalTimeZone.IsDaylightSavingTime(FcstTime)
                    CurrentUtcOffset = LocalTimeZone.GetUtcOffset(FcstTime)
                    AdjustHoursOffset = CShort(CurrentUtcOffset.Hours)

                    ' The first advisory fixes the reference date and a chart offset taken from
                    ' its Z hour: 3-8 give 3, 9-14 give 0, 15-20 give 1, and 21-2 (and 24) give 2.
                    ' Each GraphPoint is then the hours from that reference divided by 6, plus the
                    ' offset. An advisory 18 hours after a 15Z first advisory plots at 18 / 6 + 1
                    ' = 4.
                    If AdvisoryItem = 1 Then
                        Last_ThisDate = FcstTime
                        Select Case Advisory1(AdvisoryItem).AdvyTimeZ
                            Case 3, 4, 5, 6, 7, 8
                                CompareHour = 3
                            Case 9, 10, 11, 12, 13, 14
                                CompareHour = 0
                            Case 15, 16, 17, 18, 19, 20
                                CompareHour = 1
                            Case 21, 22, 23, 24, 0, 1, 2
                                CompareHour = 2
                        End Select
                    End If
                    Stats(AdvisoryItem).GraphPoint = CSng(Math.Abs(DateDiff("h", FcstTime, Last_ThisDate) / 6) + CompareHour)
                    ThisMonth = CShort(Month(FcstTime))
                    ThisDate = CShort(DateAndTime.Day(FcstTime))
                    ThisYear = CShort(Year(FcstTime))
                    ThisHour = CShort(Hour(FcstTime))
                    StartFcstDTG = Advisory1(AdvisoryItem).AdvyDTLocalSuffix
                    ' Str puts a leading space before positive numbers and LTrim removes it.
                    ' Prefixing "00" and taking the right two characters then zero-pads: month 7
                    ' becomes "07" and year 2005 becomes "05".
                    Stats(AdvisoryItem).Year = Right("00" & LTrim(Str(ThisYear)), 2)
                    Stats(AdvisoryItem).Month = Right("00" & LTrim(Str(ThisMonth)), 2)
                    Stats(AdvisoryItem).ThisDate = Right("00" & LTrim(Str(ThisDate)), 2)
                    Stats(AdvisoryItem).Time = Right("00" & LTrim(Str(ThisHour)), 2) & StartFcstDTG
                    Stats(AdvisoryItem).Lat = Advisory1(AdvisoryItem).InitLat
                    Stats(AdvisoryItem).Lon = Advisory1(AdvisoryItem).InitLon

                    ' Movement is the speed between this advisory and the previous one, from
                    ' GetSpeedBetweenPoints. A zero-hour gap skips the call and keeps the previous
                    ' NewMovement. The first row gets 0, which is later replaced by the second
                    ' row's value.
                    If AdvisoryItem > 1 Then
                        BeginLat = Stats(AdvisoryItem).Lat
                        BeginLon = Stats(AdvisoryItem).Lon
                        EndLat = Stats(AdvisoryItem - 1).Lat
                        EndLon = Stats(AdvisoryItem - 1).Lon
                        ' Absolute whole-hour gap between this advisory and the one before it;
                        ' PrevFcstTime is set at the end of each pass.
                        timediff = CInt(Math.Abs(DateDiff("h", FcstTime, PrevFcstTime)))
                        If timediff > 0 Then
                            NewMovement = GetSpeedBetweenPoints(BeginLat, BeginLon, EndLat, EndLon, CShort(timediff))
                        End If
                    End If
                    Stats(AdvisoryItem).Movement = NewMovement
                    ' Knots are converted to mph. The forecast rows below take MaximumWindsMPH
                    ' directly, so every row holds mph.
                    Stats(AdvisoryItem).MaxWind = CShort(Advisory1(AdvisoryItem).InitMaxWind * 1.1508)
                    Stats(AdvisoryItem).Press = Advisory1(AdvisoryItem).AdvyPress
                    PrevFcstTime = FcstTime

                Next AdvisoryItem
            End If

            ' Only the current advisory's pressure is set here. Its time, position, movement and
            ' wind come from the first forecast entry, which the loop below writes to the same
            ' row.
            Stats(CurrentStormTotalRecordsStartPosition).Press = Advisory1(CurrentStormTotalRecordsStartPosition).AdvyPress
            Dim CurrentAdvisoryTemp1 As Advisory
            ' When both displays are on, the archive selection is read last and wins. When neither
            ' is on, the forecast rows stay empty.
            If activeStorms.Display = True Then
                CurrentAdvisoryTemp1 = activeStorms.SelectedStorm().SelectedAdvisory
            End If
            If archiveStorms.Display = True Then
                CurrentAdvisoryTemp1 = archiveStorms.SelectedStorm().SelectedAdvisory
            End If

            If CurrentAdvisoryTemp1 IsNot Nothing Then
            For ListPosition As Short = 0 To CurrentAdvisoryTemp1.Forecasts.Count - 1
                Dim FcstTemp_ListPosition As Short = CShort(CurrentStormTotalRecordsStartPosition + ListPosition)

                ' Forecast rows use the same reference date and offset as the past rows, so both
                ' lie on one chart axis.
                Stats(FcstTemp_ListPosition).GraphPoint = CSng(Math.Abs(DateDiff("h", FcstHourDateTime(ListPosition), Last_ThisDate) / 6) + CompareHour)
                ThisMonth = CShort(Month(FcstHourDateTime(ListPosition)))
                ThisDate = CShort(DateAndTime.Day(FcstHourDateTime(ListPosition)))
                ThisYear = CShort(Year(FcstHourDateTime(ListPosition)))
                ThisHour = CShort(Hour(FcstHourDateTime(ListPosition)))
                Stats(FcstTemp_ListPosition).Year = Right("00" & LTrim(Str(ThisYear)), 2)
                Stats(FcstTemp_ListPosition).Month = Right("00" & LTrim(Str(ThisMonth)), 2)
                Stats(FcstTemp_ListPosition).ThisDate = Right("00" & LTrim(Str(ThisDate)), 2)

                Stats(FcstTemp_ListPosition).Time = Right("00" & LTrim(Str(ThisHour)), 2) & FcstHourSuffix(ListPosition)
                Stats(FcstTemp_ListPosition).Lat = CurrentAdvisoryTemp1.Forecasts.Item(ListPosition).LatLon.Lat
                Stats(FcstTemp_ListPosition).Lon = CurrentAdvisoryTemp1.Forecasts.Item(ListPosition).LatLon.Lon
                ' Forecast movement is rounded to one decimal, in knots, and the max wind is
                ' copied in mph.
                Stats(FcstTemp_ListPosition).Movement = CSng(Math.Round(CurrentAdvisoryTemp1.Forecasts.Item(ListPosition).StormSpeedKTS, 1))
                Stats(FcstTemp_ListPosition).MaxWind = CType(CurrentAdvisoryTemp1.Forecasts.Item(ListPosition).MaximumWindsMPH, Short)
            Next
            End If

            ' The first row has no predecessor, so it shows the second row's movement.
            Stats(1).Movement = Stats(2).Movement


            ' Set variables for screen array datatype
            LastDate = FcstHourDateTime(StartFcstHour - 3)
            ' GraphDays is the whole-day span from the reference date to the last charted forecast
            ' hour, plus 2. For example, 100 hours gives 100 \ 24 + 2 = 6.
            dayDiff = CInt(Math.Abs(DateDiff("h", LastDate, Last_ThisDate)))
            GraphDays = CShort(dayDiff \ 24 + 2)

        Catch ex As Exception
        End Try
        ' Set even when an exception was swallowed above, so it shows that the routine ran, not
        ' that every row is filled.
        LocationSpeedDone = True

    End Sub

    ''' <summary>
    ''' Handles each evacuation scenario, or only the chosen one in single-location mode. It finds
    ''' the county edge point nearest the hour-0 position and its bearing from the storm, then steps
    ''' forward hour by hour to find when the 34, 50 and 64 kt radii and the center first cover that
    ''' distance. From those hours it derives the decision hour, tide flag, closest approach,
    ''' facility timelines and dark hours during evacuation. It reads FcstLat/FcstLon, StormSpeed
    ''' and the Fcst radii that the earlier routines set.
    ''' </summary>
    Sub ComputeDirectHitTimes()
        Dim i, j As Short
        Dim Answer As Boolean
        Dim BeginLon, BeginLat, EndLon, EndLat As Single
        Dim EndDistLat, EndDistLon, Distance As Single
        Dim HourValue As Short
        Dim FcstDuration As Short
        Dim StormDirec As Short
        Dim BestRange As Single
        Dim PctFcstHour As Single
        Dim SecondaryPartOfDay As Short
        Dim FacilityNumber As Short
        Dim ArriveTStormHour, ClosestHour As Short
        Dim DarkEnd, DarkStart As Short
        Dim TempForecastedHoursItem As Short
        Dim DarkHrsOfEvac As Short
        Dim SavedMonth As Short
        Dim TempState, TempCounty, TempLoc As String
        Dim Lat, Lon As Single
        Dim Midvalue As Single
        Dim BestRangeTemp As Single
        Dim ArriveHourTemp, DirecArrayTemp As Short
        Dim EndDistLatRadians, EndDistLatCos As Single
        Dim D34Kt_HourIndex, D50Kt_HourIndex, D64Kt_HourIndex As Short
        Dim distance34kt, distance50kt, distance64kt As Short
        Dim DistanceAccum As Short
        Dim DistanceTotal As Short
        Dim ResponseIndex, OccupancyIndex, CategoryIndex As Short
        Dim ClearanceHrs As Single
        Dim FcstInitLat, FcstInitLon As Single
        Dim FcstInitLonH, FcstInitLatH As Single
        Dim FcstDirec As Single
        Dim FcstDirecTemp As Short
        Dim Temp1 As Short

        Try
            For i = 0 To TotalEvacScenarios - 1
                ' 73, one past the 72-hour window, marks an event that is not reached. Scenarios
                ' skipped below keep it.
                EvacScenario(i).ArriveHr34Kt = 73
                EvacScenario(i).ArriveHr50Kt = 73
                EvacScenario(i).ArriveHr64Kt = 73
                EvacScenario(i).ArriveHrEye = 73
                EvacScenario(i).DecisionHr = 73
            Next i

            For i = 0 To TotalEvacScenarios - 1
                ' A category left at 0 falls back to the forecast maximum, and an unset user
                ' category falls back to the computed one.
                If EvacScenario(i).SSCat = 0 Then EvacScenario(i).SSCat = MaxForecastCatThisAdvisory
                If EvacScenario(i).UserSSCat = 0 Then EvacScenario(i).UserSSCat = EvacScenario(i).SSCat
                ' In single-location mode every other scenario is skipped and keeps its 73 values.
                If DoSingleEvacLocation Then
                    If i <> ChosenEvacLocation Then
                        GoTo NextState
                    End If
                End If

                ' Counties match on the state abbreviation and on the county name, compared
                ' without case and without trailing spaces; the first match wins. A scenario with
                ' no match is skipped and keeps all its 73 values.
                Dim EdgeCoordsNumber As Short = -1
                For j = 0 To NumCountiesWithWindsComputed - 1
                    ' Look at Array with only landfall counties
                    If State(EdgeCoordsArray(j).StateNumber).Abbrev = EvacScenario(i).StateAbbrev Then
                        If UCase(RTrim(EdgeCoordsArray(j).CountyName)) = UCase(RTrim(EvacScenario(i).CountyName)) Then
                            EdgeCoordsNumber = j
                            EvacScenario(i).EdgeCoordsNumber = j
                            Exit For
                        End If
                    End If
                Next j

                If EdgeCoordsNumber = -1 Then
                Else

                    If EdgeCoordsArray(EdgeCoordsNumber).CountyFIPS = "NY500" Then
                        FcstDuration = 2 'limit upstate new york to 48 hrs
                    End If
                    ' Find nearest edge point on landfall county and closest forecast point
                    BestRangeTemp = 10000
                    ' Of the county's five edge points, the one closest to the hour-0 storm
                    ' position is kept, together with its distance and bearing bin.
                    For HourValue = 0 To 4
                        BeginLat = EdgeCoordsArray(EdgeCoordsNumber).Lat(HourValue)
                        BeginLon = EdgeCoordsArray(EdgeCoordsNumber).Lon(HourValue)
                        EndLat = BeginLat
                        EndLon = BeginLon
                        '
                        ' The lat/lon distances are corrected to account for
                        ' lon degrees becoming smaller toward the poles.
                        EndDistLat = EndLat - FcstLat(0) 'find distance from fcst point NS
                        EndDistLon = EndLon - FcstLon(0) 'find distance from fcst point EW
                        'CONVERT TO A BEARING FROM LANDFALL TO FCST POINT
                        Midvalue = (EndLat + FcstLat(0)) / 2

                        ' Sets the shared LonToLatRatio for the mean latitude; the distance below
                        ' uses it to shrink longitude differences.
                        GetLonLatRatio(Midvalue)
                        If EndDistLon = 0 Then EndDistLon = 0.1
                        If EndDistLon < 0 Then
                            StormDirec = 270
                        Else
                            StormDirec = 90
                        End If
                        ' The bearing from the storm to the point becomes a bin in tens of
                        ' degrees, matching the 36 radii slots. The base of 270 or 90 plus the
                        ' arctangent gives an angle; dividing by 10 and adding 18 turns it around,
                        ' and anything over 36 wraps. A point at the storm's latitude with a
                        ' larger longitude gives 90, bin 9, plus 18 = 27. GetWindLatLons also
                        ' places bearing 27 at larger longitudes.
                        PctFcstHour = StormDirec + Math.Atan(EndDistLat / EndDistLon) * 180 / PI 'deg from fcst point
                        PctFcstHour = CInt(PctFcstHour / 10)
                        PctFcstHour = PctFcstHour + 18
                        If PctFcstHour > 36 Then PctFcstHour = PctFcstHour - 36
                        ' Distance in degrees: the longitude difference, scaled by LonToLatRatio,
                        ' divided by the cosine of the angle whose tangent is the latitude
                        ' difference over it. That equals the hypotenuse. With differences of 3
                        ' and 4, cos(atan 0.75) = 0.8 and 4 / 0.8 = 5 degrees, which times 60 is
                        ' 300 nautical miles.
                        EndDistLat = Math.Abs(FcstLat(0) - EndLat)
                        EndDistLon = Math.Abs(FcstLon(0) - EndLon) * LonToLatRatio
                        ' A zero longitude difference becomes 0.0001 so the division works. The
                        ' tiny cosine that follows brings the result back to the latitude
                        ' difference.
                        If EndDistLon = 0 Then EndDistLon = 0.0001
                        EndDistLatRadians = CType(Math.Atan(EndDistLat / EndDistLon), Single)
                        EndDistLatCos = CType(Math.Cos(EndDistLatRadians), Single)
                        Distance = EndDistLon / EndDistLatCos

                        If Distance < BestRangeTemp Then
                            BestRangeTemp = Distance
                            Lat = BeginLat
                            Lon = BeginLon
                            ' ArriveHourTemp holds the distance in nautical miles (degrees × 60),
                            ' not an hour. The arrival loops compare it with accumulated miles.
                            ArriveHourTemp = CShort(CInt(Distance * 60))
                            DirecArrayTemp = CShort(CInt(PctFcstHour))
                        End If
                    Next HourValue

                    ' if lat,lon NOT within radius of wind circle, then set in future
                    D34Kt_HourIndex = 0
                    DistanceAccum = 0
                    ' The 34 kt radius at hour 0, taken along the bin that points at the location.
                    distance34kt = Fcst34Kt(0, DirecArrayTemp) ' get ranges for 34 kts
                    If i = ChosenEvacLocation Then
                        ' For the chosen scenario only, the DirectDistanceTo arrays keep how far
                        ' the location still is from the wind edge at each hour. Slots 1 to 72 are
                        ' cleared first, so an early exit leaves no old values.
                        DirectDistanceTo34Kt(0) = CShort(ArriveHourTemp - distance34kt)
                    End If
                    For TempForecastedHoursItem = 1 To 72
                        DirectDistanceTo34Kt(TempForecastedHoursItem) = 0
                    Next TempForecastedHoursItem
                    ' At 0 hrs check to see if the distance to 34 kts is less that the direct distance to Eye
                    If distance34kt >= ArriveHourTemp Then     'if true, then county is within wind circle
                        ' At hour 0 the radius already reaches the location, so the 34 kt winds
                        ' are taken as present from the start.
                        EvacScenario(i).ArriveHr34Kt = 0
                    Else
                        ' All hourly movement counts as closing the gap, as if the storm headed
                        ' straight at the location. The running sum of StormSpeed plus that hour's
                        ' radius is compared with the distance, and the first hour where it
                        ' reaches the distance is the arrival. With 300 miles, 10 miles per hour
                        ' and a 150-mile radius at hour 15, 150 + 150 = 300 gives hour 15. If
                        ' there is no hit within 72 hours, 73 stays.
                        For TempForecastedHoursItem = 1 To 72
                            DistanceAccum = CShort(DistanceAccum + StormSpeed(TempForecastedHoursItem))
                            distance34kt = Fcst34Kt(TempForecastedHoursItem, DirecArrayTemp)
                            D34Kt_HourIndex = distance34kt
                            DistanceTotal = DistanceAccum + distance34kt
                            If i = ChosenEvacLocation Then
                                DirectDistanceTo34Kt(TempForecastedHoursItem) = CShort(ArriveHourTemp - DistanceTotal)
                            End If
                            If DistanceTotal >= ArriveHourTemp Then
                                EvacScenario(i).ArriveHr34Kt = TempForecastedHoursItem
                                Exit For
                            End If
                        Next TempForecastedHoursItem
                        D34Kt_HourIndex = 0
                        DistanceAccum = 0
                        distance34kt = Fcst34Kt(0, DirecArrayTemp) ' get ranges for 34 kts
                        If i = ChosenEvacLocation Then
                            DirectDistanceTo34Kt(0) = CShort(ArriveHourTemp - distance34kt)
                        End If
                        For TempForecastedHoursItem = 1 To 72
                            DirectDistanceTo34Kt(TempForecastedHoursItem) = 0
                        Next TempForecastedHoursItem
                        ' At 0 hrs check to see if the distance to 34 kts is less that the direct distance to Eye
                        If distance34kt >= ArriveHourTemp Then     'if true, then county is within wind circle
                            EvacScenario(i).ArriveHr34Kt = 0
                        Else
                            For TempForecastedHoursItem = 1 To 72
                                DistanceAccum = CShort(DistanceAccum + StormSpeed(TempForecastedHoursItem))
                                distance34kt = Fcst34Kt(TempForecastedHoursItem, DirecArrayTemp)
                                D34Kt_HourIndex = distance34kt
                                DistanceTotal = DistanceAccum + distance34kt
                                If i = ChosenEvacLocation Then
                                    DirectDistanceTo34Kt(TempForecastedHoursItem) = CShort(ArriveHourTemp - DistanceTotal)
                                End If
                                If DistanceTotal >= ArriveHourTemp Then
                                    EvacScenario(i).ArriveHr34Kt = TempForecastedHoursItem
                                    Exit For
                                End If
                            Next TempForecastedHoursItem
                        End If
                    End If

                    ' Decision hour = 34 kt arrival minus clearance time. The clearance is picked
                    ' by the 1-based response, occupancy and category, each floored at index 0.
                    ' Adding 0.01 before CInt makes halves round up: arrival 40 with a clearance
                    ' of 17.5 gives CInt(17.51) = 18 and a decision hour of 22, or 16 with a
                    ' 6-hour buffer.
                    If EvacScenario(i).ArriveHr34Kt <> 73 Then
                        ResponseIndex = CShort(EvacScenario(i).Response - 1)
                        If ResponseIndex < 0 Then ResponseIndex = 0
                        OccupancyIndex = CShort(EvacScenario(i).Occupancy - 1)
                        If OccupancyIndex < 0 Then OccupancyIndex = 0
                        CategoryIndex = CShort(EvacScenario(i).SSCat - 1)
                        If CategoryIndex < 0 Then CategoryIndex = 0
                        ClearanceHrs = CInt(EvacScenario(i).ClrTime(ResponseIndex, OccupancyIndex, CategoryIndex) + 0.01)
                        If UseEvacBuffer Then
                            ClearanceHrs = CInt(EvacScenario(i).ClrTime(ResponseIndex, OccupancyIndex, CategoryIndex) + 0.01) + EvacScenario(i).BufferHrs
                        End If
                        EvacScenario(i).DecisionHr = CShort(EvacScenario(i).ArriveHr34Kt - ClearanceHrs)
                    End If

                    'see if tides are in area
                    If ProgramHasTides Then
                        ' This runs after ArriveHr34Kt is final, because ComputeTidalFlooding
                        ' flags only water that reaches the elevation before that hour. A scenario
                        ' index skips the location test, so every station in the county counts.
                        EvacScenario(i).HasTideProblem = False
                        TempState = EvacScenario(i).StateAbbrev
                        TempCounty = EvacScenario(i).CountyName
                        TempLoc = ""
                        ComputeTidalFlooding(TempState, TempCounty, TempLoc, i)
                    End If

                    ' The 50 kt arrival uses the same method as 34 kt, with the 50 kt radius in
                    ' the same bearing bin; the 64 kt block below does the same with its radius.
                    D50Kt_HourIndex = 0
                    DistanceAccum = 0
                    distance50kt = Fcst50Kt(0, DirecArrayTemp) ' get ranges for 50 kts
                    If i = ChosenEvacLocation Then
                        DirectDistanceTo50Kt(0) = CShort(ArriveHourTemp - distance50kt)
                    End If
                    For TempForecastedHoursItem = 1 To 72
                        DirectDistanceTo50Kt(TempForecastedHoursItem) = 0
                    Next TempForecastedHoursItem
                    If distance50kt >= ArriveHourTemp Then
                        EvacScenario(i).ArriveHr50Kt = 0
                    Else
                        For TempForecastedHoursItem = 1 To 72
                            DistanceAccum = CShort(DistanceAccum + StormSpeed(TempForecastedHoursItem))
                            distance50kt = Fcst50Kt(TempForecastedHoursItem, DirecArrayTemp)
                            D50Kt_HourIndex = distance50kt
                            DistanceTotal = DistanceAccum + D50Kt_HourIndex
                            If i = ChosenEvacLocation Then
                                DirectDistanceTo50Kt(TempForecastedHoursItem) = CShort(ArriveHourTemp - DistanceTotal)
                            End If
                            If DistanceTotal >= ArriveHourTemp Then
                                EvacScenario(i).ArriveHr50Kt = TempForecastedHoursItem
                                Exit For
                            End If
                        Next TempForecastedHoursItem
                    End If

                    D64Kt_HourIndex = 0
                    DistanceAccum = 0
                    distance64kt = Fcst64Kt(0, DirecArrayTemp) ' get ranges for 64 kts
                    If i = ChosenEvacLocation Then
                        DirectDistanceTo64Kt(0) = CShort(ArriveHourTemp - distance64kt)
                    End If
                    For TempForecastedHoursItem = 1 To 72
                        DirectDistanceTo64Kt(TempForecastedHoursItem) = 0
                    Next TempForecastedHoursItem
                    If distance64kt >= ArriveHourTemp Then
                        EvacScenario(i).ArriveHr64Kt = 0
                    Else
                        For TempForecastedHoursItem = 1 To 72
                            DistanceAccum = CShort(DistanceAccum + StormSpeed(TempForecastedHoursItem))
                            distance64kt = Fcst64Kt(TempForecastedHoursItem, DirecArrayTemp)
                            D64Kt_HourIndex = distance64kt
                            DistanceTotal = DistanceAccum + D64Kt_HourIndex
                            If i = ChosenEvacLocation Then
                                DirectDistanceTo64Kt(TempForecastedHoursItem) = CShort(ArriveHourTemp - DistanceTotal)
                            End If
                            If DistanceTotal >= ArriveHourTemp Then
                                EvacScenario(i).ArriveHr64Kt = TempForecastedHoursItem
                                Exit For
                            End If
                        Next TempForecastedHoursItem
                    End If

                    ' Eye arrival counts movement only, with no radius, and a distance of 0 means
                    ' the center is on the location at hour 0. Answer keeps the first matching
                    ' hour while the loop continues, filling DirectDistanceToEye for every hour as
                    ' absolute values.
                    DistanceAccum = 0
                    If i = ChosenEvacLocation Then
                        DirectDistanceToEye(0) = ArriveHourTemp
                    End If
                    If ArriveHourTemp = 0 Then
                        EvacScenario(i).ArriveHrEye = 0
                    Else
                        Answer = True
                        For HourValue = 1 To 72
                            DistanceAccum = CShort(DistanceAccum + StormSpeed(HourValue))
                            DistanceTotal = DistanceAccum
                            If i = ChosenEvacLocation Then
                                DirectDistanceToEye(HourValue) = Math.Abs(CShort(ArriveHourTemp - DistanceTotal))
                            End If
                            If DistanceTotal >= ArriveHourTemp And Answer Then
                                EvacScenario(i).ArriveHrEye = HourValue
                                Answer = False
                            End If
                        Next HourValue

                        ' Closest approach over hours 0 to 72 and all five edge points, using the
                        ' same distance formula, with LonToLatRatio taken at each hour's latitude.
                        ' The strict < keeps the earliest hour on ties. It runs only when the
                        ' center is not on the location at hour 0.
                        BestRange = 10000
                        For HourValue = 0 To 72
                            'get bounding box around forecast point
                            GetLonLatRatio(FcstLat(HourValue))
                            For j = 0 To 4
                                BeginLat = EdgeCoordsArray(EvacScenario(i).EdgeCoordsNumber).Lat(j)
                                BeginLon = EdgeCoordsArray(EvacScenario(i).EdgeCoordsNumber).Lon(j)

                                EndDistLat = Math.Abs(FcstLat(HourValue) - BeginLat)
                                EndDistLon = Math.Abs(FcstLon(HourValue) - BeginLon) * LonToLatRatio
                                If EndDistLon = 0 Then EndDistLon = 0.0001
                                EndDistLatRadians = CType(Math.Atan(EndDistLat / EndDistLon), Single)
                                EndDistLatCos = CType(Math.Cos(EndDistLatRadians), Single)

                                If EndDistLon / EndDistLatCos < BestRange Then
                                    BestRange = EndDistLon / EndDistLatCos
                                    EvacScenario(i).MinDistance = CShort(BestRange * 60)
                                    EvacScenario(i).ClosestHr = HourValue
                                End If
                            Next j
                        Next HourValue

                        'store data for same hurricane direction, any forecast facilities in county
                        If EvacScenario(i).Facility Then
                            FacilityNumber = EvacScenario(i).FacilityNumber
                            If FacilityData(FacilityNumber).AffectedType = 1 Then
                                FacilityData(FacilityNumber).ArriveHr34Kt = EvacScenario(i).ArriveHr34Kt
                                FacilityData(FacilityNumber).ArriveHrEye = EvacScenario(i).ArriveHrEye
                                FacilityData(FacilityNumber).WindHr = CShort(FacilityData(FacilityNumber).ArriveHr34Kt - CInt(FacilityData(FacilityNumber).PreLandfallHazards(CategoryIndex) + 0.01))
                                FacilityData(FacilityNumber).CloseHr = CShort(FacilityData(FacilityNumber).WindHr - CInt(FacilityData(FacilityNumber).CloseTime(CategoryIndex) + 0.01))
                                FacilityData(FacilityNumber).EvacuationHr = CShort(FacilityData(FacilityNumber).CloseHr - CInt(FacilityData(FacilityNumber).EvacTime(ResponseIndex, OccupancyIndex, CategoryIndex) + 0.01))
                                FacilityData(FacilityNumber).MobilizeHr = CShort(FacilityData(FacilityNumber).EvacuationHr - CInt(FacilityData(FacilityNumber).MobilizeTime(CategoryIndex) + 0.01))
                                'changed from eyehr to 34kthr November 5, 2008
                                If EvacScenario(i).ArriveHr34Kt = 73 Then
                                    FacilityData(FacilityNumber).MobilizeHr = 73
                                    FacilityData(FacilityNumber).EvacuationHr = 73
                                    FacilityData(FacilityNumber).CloseHr = 73
                                    FacilityData(FacilityNumber).ArriveHr34Kt = 73
                                    FacilityData(FacilityNumber).ArriveHrEye = 73
                                    FacilityData(FacilityNumber).WindHr = 73
                                End If
                            Else
                                ' Get direction from current storm at location to init advisory location, compute to nearest 10 degrees
                                FcstInitLat = 40.65F
                                FcstInitLon = 74.0F
                                ' Other facilities use the direction from the current advisory
                                ' position to the fixed point above, not to the facility. It is
                                ' floored to tens of degrees with Int, turned by 180 and wrapped.
                                ' Temp1 is therefore always a multiple of ten from 0 to 360, and
                                ' each such value falls in exactly one band of the Select below.
                                FcstInitLatH = FcstInitLat - Advisory1(CurrentStormThisRecord).InitLat
                                FcstInitLonH = FcstInitLon - Advisory1(CurrentStormThisRecord).InitLon
                                If FcstInitLonH >= 0 Then
                                    FcstDirecTemp = 270
                                Else
                                    FcstDirecTemp = 90
                                End If
                                If FcstInitLonH = 0 Then FcstInitLonH = 0.1
                                FcstDirec = FcstDirecTemp + Math.Atan(FcstInitLatH / FcstInitLonH) * 180 / 3.1416
                                FcstDirec = Int(FcstDirec / 10)
                                Temp1 = CShort(CInt(FcstDirec) * 10)
                                Temp1 = Temp1 + 180
                                If Temp1 > 360 Then Temp1 = Temp1 - 360

                                ' The band index picks the column of FloodHrsBefore; a value of
                                ' 130, for example, gives 1.
                                Select Case Temp1
                                    Case 0 To 110
                                        SecondaryPartOfDay = 0
                                    Case 120 To 140
                                        SecondaryPartOfDay = 1
                                    Case 150 To 160
                                        SecondaryPartOfDay = 2
                                    Case 170 To 190
                                        SecondaryPartOfDay = 3
                                    Case 200 To 210
                                        SecondaryPartOfDay = 4
                                    Case 220 To 360
                                        SecondaryPartOfDay = 5
                                End Select

                                FacilityData(FacilityNumber).ArriveHr34Kt = EvacScenario(i).ArriveHr34Kt
                                FacilityData(FacilityNumber).ArriveHrEye = EvacScenario(i).ArriveHrEye
                                ' Flood-affected facilities count back from the eye arrival.
                                ' FloodHr = eye hour minus the flood lead for the direction band
                                ' and category; the close, evacuation and mobilize times are then
                                ' subtracted as for wind.
                                FacilityData(FacilityNumber).FloodHr = CShort(FacilityData(FacilityNumber).ArriveHrEye - CInt(FacilityData(FacilityNumber).FloodHrsBefore(SecondaryPartOfDay, CategoryIndex) + 0.01))
                                FacilityData(FacilityNumber).CloseHr = CShort(FacilityData(FacilityNumber).FloodHr - CInt(FacilityData(FacilityNumber).CloseTime(CategoryIndex) + 0.01))
                                FacilityData(FacilityNumber).EvacuationHr = CShort(FacilityData(FacilityNumber).CloseHr - CInt(FacilityData(FacilityNumber).EvacTime(ResponseIndex, OccupancyIndex, CategoryIndex) + 0.01))
                                FacilityData(FacilityNumber).MobilizeHr = CShort(FacilityData(FacilityNumber).EvacuationHr - CInt(FacilityData(FacilityNumber).MobilizeTime(CategoryIndex) + 0.01))

                                If UseEvacBuffer Then
                                    ' The buffer is taken off the mobilize hour only, and that
                                    ' hour becomes the scenario's DecisionHr, replacing the
                                    ' clearance-based value above.
                                    FacilityData(FacilityNumber).MobilizeHr = CShort(FacilityData(FacilityNumber).MobilizeHr - EvacScenario(i).BufferHrs)
                                End If

                                EvacScenario(i).DecisionHr = FacilityData(FacilityNumber).MobilizeHr
                                ' If the eye never arrives, the facility hours and the decision
                                ' hour all reset to 73.
                                If EvacScenario(i).ArriveHrEye = 73 Then
                                    FacilityData(FacilityNumber).ArriveHrEye = 73
                                    FacilityData(FacilityNumber).FloodHr = 73
                                    FacilityData(FacilityNumber).CloseHr = 73
                                    FacilityData(FacilityNumber).EvacuationHr = 73
                                    FacilityData(FacilityNumber).MobilizeHr = 73
                                    EvacScenario(i).DecisionHr = 73
                                End If
                            End If
                        End If

                        ' Counts the dark hours between just after the decision hour and the
                        ' hazard hour (WindHr, FloodHr or the 34 kt arrival), judged by each
                        ' hour's local clock for that month. In June, dark means after 21 or
                        ' before 7, which is hours 22 through 6: nine per night.
                        If EvacScenario(i).DecisionHr < 73 Then
                            DarkHrsOfEvac = 0
                            If EvacScenario(i).Facility Then
                                If FacilityData(FacilityNumber).AffectedType = 1 Then
                                    ArriveTStormHour = FacilityData(FacilityNumber).WindHr
                                Else
                                    ArriveTStormHour = FacilityData(FacilityNumber).FloodHr
                                End If
                            Else
                                ArriveTStormHour = EvacScenario(i).ArriveHr34Kt
                            End If

                            For TempForecastedHoursItem = CShort(EvacScenario(i).DecisionHr + 1) To ArriveTStormHour
                                ' A negative start is moved to hour 0, so only hours from forecast
                                ' hour 0 on are looked up and counted.
                                If TempForecastedHoursItem < 0 Then TempForecastedHoursItem = 0
                                SavedMonth = CShort(Month(FcstHourDateTime(TempForecastedHoursItem)))
                                ClosestHour = CShort(Hour(FcstHourDateTime(TempForecastedHoursItem)))
                                Select Case SavedMonth
                                    Case 5, 6, 7, 8
                                        DarkStart = 21
                                        DarkEnd = 6
                                    Case 9
                                        DarkStart = 20
                                        DarkEnd = 7
                                    Case 10
                                        DarkStart = 19
                                        DarkEnd = 7
                                    Case 1, 2, 3, 4, 11, 12
                                        DarkStart = 18
                                        DarkEnd = 7

                                End Select

                                If (ClosestHour > DarkStart Or ClosestHour < DarkEnd + 1) Then
                                    'count the dark hours during the evacuation
                                    DarkHrsOfEvac = DarkHrsOfEvac + 1
                                End If

                            Next TempForecastedHoursItem
                            EvacScenario(i).DarkHrsDurgEvac = DarkHrsOfEvac
                        End If
                    End If

                End If
NextState:
            Next i
        Catch ex As Exception
            ' An error ends the whole scenario loop. Scenarios not yet reached keep their 73
            ' values.
            TimedAlert("There was an error generated in ComputeDirectHitTimes: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns in Az the bearing, in whole degrees, from the first point to the second, and in
    ''' Direc a 16-point label. The latitude difference is scaled by 1/LonToLatRatio × 0.92 to
    ''' compare with the raw longitude difference. The sign of the longitude difference picks a base
    ''' of 90 or 270, and the arctangent is added. A second point due north gives 270 + about 90 =
    ''' 360, "N"; equal latitudes with a larger second longitude give 270, "W". Identical points
    ''' give 999 and leave Direc unchanged.
    ''' </summary>
    Sub ComputeAzimuth(ByVal Lat1 As Single, ByVal Lon1 As Single, ByVal Lat2 As Single, ByVal Lon2 As Single, ByRef Az As Short, ByRef Direc As String)

        ' Given two lat,lons compute azimuth between them
        Dim Lat, LatDif, LonDif As Single
        Dim TempJ As Short
        Lat = 0.0F
        LatDif = 0.0F
        LonDif = 0.0F
        TempJ = 0

        Try
            Lat = (Lat1 + Lat2) / 2
            GetLonLatRatio(Lat)

            LatDif = Lat2 - Lat1
            LonDif = Lon2 - Lon1

            LatDif = CType(LatDif * (1 / LonToLatRatio) * 0.92, Single)
            If LatDif = 0.0F And LonDif = 0.0F Then
                Az = 999
                Exit Sub
            End If
            ' A zero longitude difference becomes 0.0001, which puts due north and due south at
            ' close to 360 and 180.
            If LonDif = 0 Then LonDif = 0.0001
            'convert to Azimuth
            If LonDif < 0 Then
                TempJ = 90
            Else
                TempJ = 270
            End If

            Az = CShort(CInt(TempJ + (Math.Atan(LatDif / LonDif)) * 180 / 3.1416))

            ' Every whole value from 0 to 360 falls in one case; both 0 to 10 and 350 to 360 give
            ' "N".
            Select Case Az
                Case 0 To 10, 350 To 360
                    Direc = "N"
                Case 11 To 30
                    Direc = "NNE"
                Case 31 To 60
                    Direc = "NE"
                Case 61 To 80
                    Direc = "ENE"
                Case 81 To 100
                    Direc = "E"
                Case 101 To 120
                    Direc = "ESE"
                Case 121 To 150
                    Direc = "SE"
                Case 151 To 170
                    Direc = "SSE"
                Case 171 To 190
                    Direc = "S"
                Case 191 To 210
                    Direc = "SSW"
                Case 211 To 240
                    Direc = "SW"
                Case 241 To 260
                    Direc = "WSW"
                Case 261 To 280
                    Direc = "W"
                Case 281 To 300
                    Direc = "WNW"
                Case 301 To 330
                    Direc = "NW"
                Case 331 To 349
                    Direc = "NNW"

            End Select

        Catch ex As Exception
            TimedAlert("There was an error generated in ComputeAzimuth routine")
        End Try
    End Sub
    ''' <summary>
    ''' Moves from InitLa/InitLo by Range degrees along bearing Az and returns the result in La/Lo.
    ''' Latitude changes by cos(Az) × Range. Longitude changes by sin(Az) × Range times a stretch
    ''' factor that is 1 at north and south and rises linearly, in ten-degree steps, to
    ''' 1/LonToLatRatio at east and west. A bearing of 90 lowers the longitude value.
    ''' </summary>
    Sub ComputeAzRanLatLon(ByVal Az As Short, ByVal Range As Single, ByVal InitLa As Single, ByVal InitLo As Single, ByRef La As Single, ByRef Lo As Single)

        ' Given an azimuth, range and starting lat/Lon, compute the End lat/lon 
        Dim I As Short
        Dim LonToLatRatioArray(0 To 36) As Single
        Dim LonToLatRatioArrayDelt As Single
        Dim LonToLatRatioArrayPosition As Short
        LonToLatRatioArrayDelt = 0.0F
        I = 0
        LonToLatRatioArrayPosition = 0


        Try
            GetLonLatRatio(InitLa)

            ' Step per ten degrees: with a ratio of 0.8, (1.25 - 1) / 9 = 0.0278, so slots 9 and
            ' 27 reach 1.25.
            LonToLatRatioArrayDelt = (1 / LonToLatRatio - 1) / 9
            LonToLatRatioArray(0) = 1
            LonToLatRatioArray(36) = 1
            LonToLatRatioArray(18) = 1
            For I = 1 To 9
                LonToLatRatioArray(I) = 1 + I * LonToLatRatioArrayDelt
                LonToLatRatioArray(36 - I) = 1 + I * LonToLatRatioArrayDelt
                LonToLatRatioArray(18 - I) = 1 + I * LonToLatRatioArrayDelt
                LonToLatRatioArray(18 + I) = 1 + I * LonToLatRatioArrayDelt
            Next I

            'convert azimuth to lat and lon
            'the latitude to longitude ratio changes depending on the distance from the equator to the poles.  Therefore, an array is setup to look up the ratio based on the starting latitude.

            LonToLatRatioArrayPosition = CShort(CInt(Az / 10))
            ' The table slot is Az / 10, rounded. Azimuths from -5 to 365 map into the table;
            ' others raise an exception that is caught below and leave La and Lo as passed in.
            Lo = CType(InitLo - Math.Sin(Az * RADIANFACTOR) * Range * LonToLatRatioArray(LonToLatRatioArrayPosition), Single)
            La = CType(InitLa + Math.Cos(Az * RADIANFACTOR) * Range, Single)

        Catch ex As Exception
            TimedAlert("There was an error generated in ComputeAzRanLatLon routine")
        End Try
    End Sub

    ''' <summary>
    ''' Converts knots to mph with 1.1508 and snaps the result to the nearest multiple of 5, using
    ''' the same three-candidate test as ComputeHrlyRanges. For 100 kt, 115.08 lies 5.08, 0.08 and
    ''' 4.92 from 110, 115 and 120, so 115 is returned. For 65 kt, 74.80 gives 75. After an
    ''' exception the result is 0.
    ''' </summary>
    Function MaxPublicWindMPH(ByVal MaxWindKts As Short) As Integer
        ' Given max wind in kts, find the public max wind in mph rounded to the nearest 5
        Dim PublicMPH As Integer
        Dim MaxWindDecade As Short
        Dim BestValue As Single
        Dim BankRange1, BankRange2 As Short
        Dim WindMPH As Single

        WindMPH = 0
        MaxWindDecade = 0
        BankRange1 = 0
        BankRange2 = 0

        Try
            WindMPH = CType(MaxWindKts * 1.1508, Single)
            MaxWindDecade = CShort(Int(WindMPH / 10) * 10)
            BankRange1 = CShort(MaxWindDecade + 5)
            BankRange2 = CShort(MaxWindDecade + 10)
            BestValue = 10000
            If Math.Abs(WindMPH - MaxWindDecade) < BestValue Then
                BestValue = WindMPH - MaxWindDecade
                PublicMPH = MaxWindDecade
            End If
            If Math.Abs(WindMPH - BankRange1) < BestValue Then
                BestValue = WindMPH - BankRange1
                PublicMPH = BankRange1
            End If
            If Math.Abs(WindMPH - BankRange2) < BestValue Then
                BestValue = WindMPH - BankRange2
                PublicMPH = BankRange2
            End If

        Catch ex As Exception
            TimedAlert("There was an error generated in ComputeAzRanLatLon routine")
        End Try
        Return PublicMPH
    End Function

    ''' <summary>
    ''' Finds the closest approach to a point over the past advisory positions (records 1 to the
    ''' selected one) and then the forecast hours up to 72 or 120. It returns the distance in
    ''' nautical miles, the hour relative to forecast hour 0 Z (negative for past advisories), that
    ''' time, and a direction. Strict comparisons keep the earliest position on ties, and errors are
    ''' reported.
    ''' </summary>
    Sub ComputeClosestApchPoint(ByVal ThisLat As Single, ByVal ThisLon As Single, ByRef MinDist As Short, ByRef ClosestHr As Short, ByRef ClosestDir As String, ByRef ClosDateTime As DateTime)
        'finds the closest approach of the past advisories and the current forecast
        'positions to the given lat/lon

        Dim FcstDuration As Short
        Dim LatDif As Single
        Dim LonDifTemp, HrDifAggregate As Single
        Dim CurrentHourTemp As Date
        Dim StartDTG As String
        Dim Range As Single
        Dim TempDist As Single
        Dim TempAz As Short
        Dim NewDirec As String
        Dim CurrentHourZTemp As Date
        Dim CurrentHourZ As DateTime
        Dim CurrentZHour As Short
        Dim HourDifference As Single

        FcstDuration = 0
        LatDif = 0.0F
        LonDifTemp = 0.0F
        HrDifAggregate = 0.0F
        StartDTG = ""
        CurrentZHour = 0
        Range = 0.0F
        TempDist = 0.0F
        TempAz = 0
        HourDifference = 0
        NewDirec = ""

        Try
            ' The 72 or 120 sets how far the forecast part of the search reaches.
            If Has5DayFcst = False Then
                FcstDuration = 72
            Else
                FcstDuration = 120
            End If
            'sets distance to an unreasonable number so any value thereafter supercedes it
            TempDist = 10000
            'loop through all the current records
            For ProgramAdvisoryCounter As Short = 1 To CShort(CurrentStormThisRecord)
                'compute approximate miles per degree lon at center of the two points
                GetLonLatRatio(Advisory1(ProgramAdvisoryCounter).InitLat)
                'find difference between points
                LatDif = Math.Abs(Advisory1(ProgramAdvisoryCounter).InitLat - ThisLat)
                'correct distance for the lat/lon conversion factor
                LonDifTemp = Math.Abs(Advisory1(ProgramAdvisoryCounter).InitLon - ThisLon) * LonToLatRatio
                'Preset zero distance to a small number to avoid divide by zero error
                If LonDifTemp = 0 Then LonDifTemp = 0.0001

                'get angle from given point to advisory point
                Dim DistLatRadians, DistLatCos As Single
                ' The angle whose tangent is latitude difference over scaled longitude difference;
                ' dividing by its cosine below gives the straight-line distance in degrees.
                DistLatRadians = CType(Math.Atan(LatDif / LonDifTemp), Single)
                DistLatCos = CType(Math.Cos(DistLatRadians), Single)

                'see if range is lower than minRange and assign current if lower
                'uses the cosine of the angle rather than a hypotenuse calculation
                If LonDifTemp / DistLatCos < TempDist Then
                    ' Degrees times 60 give nautical miles. LonToLatRatio is taken at the
                    ' advisory's latitude, not at the midpoint.
                    TempDist = LonDifTemp / DistLatCos
                    MinDist = CShort(TempDist * 60)

                    ' Builds the date as "m/d/yyyy" from Str values, which carry leading spaces.
                    ' As a side effect, ActiveStormYear is overwritten with this advisory's year.
                    StartDTG = Str(Advisory1(ProgramAdvisoryCounter).AdvyMonth) & "/"
                    StartDTG = StartDTG & Str(Advisory1(ProgramAdvisoryCounter).AdvyDate) & "/"
                    ActiveStormYear = Trim(Str(Advisory1(ProgramAdvisoryCounter).AdvyYear))
                    StartDTG = StartDTG & ActiveStormYear
                    ' The m/d/yyyy string is parsed with the invariant culture, which reads the
                    ' month first.
                    CurrentHourTemp = Date.Parse(StartDTG, System.Globalization.CultureInfo.InvariantCulture)
                    CurrentZHour = Advisory1(ProgramAdvisoryCounter).AdvyTimeZ
                    'convert local time to GMT
                    CurrentHourZTemp = DateAdd("h", CurrentZHour, CurrentHourTemp)
                    ' Forecast hour 0 Z, so ComputeFcstHours or GetAllDateTimes must have filled
                    ' FcstHourDateTimeZ first.
                    CurrentHourZ = FcstHourDateTimeZ(0)
                    ClosDateTime = CurrentHourZTemp

                    ' The advisory's Z time is its parsed date plus AdvyTimeZ hours. ClosestHr is
                    ' the signed hour gap to forecast hour 0 Z, so an advisory 18 hours earlier
                    ' gives -18.
                    ClosestHr = CShort(DateDiff("h", CurrentHourZ, CurrentHourZTemp))
                    'see what direction approach was made from
                    ComputeAzimuth(ThisLat, ThisLon, Math.Abs(Advisory1(ProgramAdvisoryCounter).InitLat), Math.Abs(Advisory1(ProgramAdvisoryCounter).InitLon), TempAz, NewDirec)
                    ' The azimuth from ComputeAzimuth runs from the given point to the storm
                    ' position, with the storm's latitude and longitude passed as absolute values.
                    ' ClosestDir is three right-aligned characters of azimuth plus three of label,
                    ' such as "315 NW". If the points coincide, the azimuth is 999 and the label
                    ' is the one left from the previous call.
                    ClosestDir = Right("   " & LTrim(Str(TempAz)), 3) & Right("   " & Trim(NewDirec), 3)

                End If
            Next ProgramAdvisoryCounter

            'loop through all the forecast positions in the current advisory
            Dim hour As Short = 0
            ' Forecast hours are searched after all advisories, and a forecast position wins only
            ' when strictly closer. Hour 0 sits on the current advisory's position, so it does not
            ' replace that record.
            For hour = 0 To FcstDuration
                GetLonLatRatio(FcstLat(hour))
                LatDif = Math.Abs(FcstLat(hour) - ThisLat)
                LonDifTemp = Math.Abs(FcstLon(hour) - ThisLon) * LonToLatRatio
                If LonDifTemp = 0 Then LonDifTemp = 0.0001
                'get angle from given point to advisory point

                Dim DistLatRadians, DistLatCos As Single
                DistLatRadians = CType(Math.Atan(LatDif / LonDifTemp), Single)
                DistLatCos = CType(Math.Cos(DistLatRadians), Single)

                If LonDifTemp / DistLatCos < TempDist Then
                    TempDist = LonDifTemp / DistLatCos
                    MinDist = CShort(TempDist * 60)
                    ClosestHr = hour
                    ' Here ClosestHr is the forecast hour itself, and ClosDateTime is that hour's
                    ' Z time.
                    ClosDateTime = FcstHourDateTimeZ(hour)
                    'see what direction approach was made from
                    ComputeAzimuth(ThisLat, ThisLon, Math.Abs(FcstLat(hour)), Math.Abs(FcstLon(hour)), TempAz, NewDirec)
                    ClosestDir = Right("   " & LTrim(Str(TempAz)), 3) & Right("   " & Trim(NewDirec), 3)

                End If
            Next hour
        Catch ex As Exception
            TimedAlert("There was an error generated in ComputeClosestApchPoint routine")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the distance between two points in nautical and statute miles; the arguments give
    ''' longitude before latitude. Points one degree of latitude apart with equal longitudes give 60
    ''' and CInt(60 × 1.1508) = 69.
    ''' </summary>
    Sub ComputeDistance(ByVal BeginLon As Single, ByVal BeginLat As Single, ByVal EndLon As Single, ByVal EndLat As Single, ByRef DistanceNaut As Short, ByRef DistanceStat As Short)

        Dim LatDif As Single
        Dim LonDifTemp As Single
        Dim Lat As Single
        Dim DistLatCos As Single
        Dim DistLatRadians As Single
        LatDif = 0.0F
        LonDifTemp = 0.0F
        DistLatCos = 0.0F
        DistLatRadians = 0.0F

        Try
            Lat = (BeginLat + EndLat) / 2
            GetLonLatRatio(Lat)
            LatDif = Math.Abs(BeginLat - EndLat)
            LonDifTemp = Math.Abs(BeginLon - EndLon) * LonToLatRatio
            If LonDifTemp = 0 Then LonDifTemp = 0.0001

            DistLatRadians = CType(Math.Atan(LatDif / LonDifTemp), Single)
            DistLatCos = CType(Math.Cos(DistLatRadians), Single)
            ' If the cosine is zero, DistanceNaut keeps whatever the caller passed in, and the
            ' statute value is still derived from it.
            If DistLatCos <> 0 Then
                DistanceNaut = CShort(LonDifTemp / DistLatCos * 60)
            End If
            DistanceStat = CType(CInt(DistanceNaut * 1.1508), Short)
        Catch ex As Exception
            TimedAlert("There was an error generated in ComputeClosestApchPoint routine")
        End Try
    End Sub
    ''' <summary>
    ''' Builds hourly Z times 0 to 120 hours forward and backward from the selected advisory, with
    ''' local times and zone suffixes for each. The local times use the user's chosen zone or,
    ''' without one, the machine's. The Z start is the advisory's month and day with the first
    ''' advisory's year, shifted by AdvyTimeZ hours. Errors set ErrorFoundInStormComputation.
    ''' </summary>
    Sub ComputeFcstHours()
        ' Given time per advisory in GMT, Compute current and forecast local times
        Dim I As Short
        Dim fhour As Short
        Dim StartDTG As String
        Dim TimeZoneNumber As Short
        Dim NewTime As New DateTime
        Dim StormIsUsing As String
        Dim StandardTimeZoneName As String
        Dim DayLightTimeZoneName As String
        Dim CurrentUtcOffset As TimeSpan
        Dim IsDaylightSavings, IsDaylightSavings2 As Boolean
        Dim AdjustFcstHoursOffset As Short
        Dim AdjustPrevHoursOffset As Short
        Dim WhichTimezone As TimeZoneInfo

        StartDTG = ""
        TimeZoneNumber = 0
        StormIsUsing = ""
        AdjustFcstHoursOffset = 0
        AdjustPrevHoursOffset = 0
        ErrorFoundInStormComputation = False
        ' UserSelectedTimeZone, when set, replaces the machine zone for every offset and daylight
        ' test below.
        If UserSelectedTimeZone Is Nothing Then
            StandardTimeZoneName = LocalTimeZone.StandardName.Trim
            DayLightTimeZoneName = LocalTimeZone.DaylightName.Trim
            WhichTimezone = TimeZoneInfo.Local
        Else
            StandardTimeZoneName = UserSelectedTimeZone.StandardName.Trim
            DayLightTimeZoneName = UserSelectedTimeZone.DaylightName.Trim
            WhichTimezone = UserSelectedTimeZone
        End If

        Try
            'from currently selected advisory, convert GMT time to zulu time
            I = CShort(CurrentStormThisRecord)
            StartDTG = Str(Advisory1(I).AdvyMonth) & "/" & Str(Advisory1(I).AdvyDate) & "/"
            'set active storm year
            ActiveStormYear = LTrim(Str(Advisory1(1).AdvyYear))
            ' The year comes from the first advisory, not the selected one.
            StartDTG = StartDTG & Right(ActiveStormYear, 4)

            ' The string is parsed with the invariant culture, which reads the month first.
            NewTime = Date.Parse(StartDTG, System.Globalization.CultureInfo.InvariantCulture)
            TimeZoneNumber = CShort(Advisory1(I).AdvyTimeZ)

            ' Hour 0 Z is midnight of the advisory date plus AdvyTimeZ hours; the forward and
            ' backward arrays both start from this instant.
            FcstHourDateTimeZ(0) = DateAdd("h", TimeZoneNumber, NewTime)
            PrevHoursDateTimeZ(0) = FcstHourDateTimeZ(0)

            'set initial time for first period
            For fhour = 0 To 120
                FcstHourDateTimeZ(fhour) = DateAdd("h", fhour, FcstHourDateTimeZ(0))
                PrevHoursDateTimeZ(fhour) = DateAdd("h", -fhour, PrevHoursDateTimeZ(0))
                IsDaylightSavings = WhichTimezone.IsDaylightSavingTime(FcstHourDateTimeZ(fhour))
                CurrentUtcOffset = WhichTimezone.GetUtcOffset(FcstHourDateTimeZ(fhour))
                ' Only the whole-hour part of the zone offset is kept, so the minutes of a
                ' half-hour zone are dropped. The offset is looked up at each hour, so a
                ' daylight-saving change inside the 120 hours shifts local times from that hour
                ' on.
                AdjustFcstHoursOffset = CShort(CurrentUtcOffset.Hours)

                IsDaylightSavings2 = WhichTimezone.IsDaylightSavingTime(PrevHoursDateTimeZ(fhour))
                CurrentUtcOffset = WhichTimezone.GetUtcOffset(PrevHoursDateTimeZ(fhour))
                AdjustPrevHoursOffset = CShort(CurrentUtcOffset.Hours)
                ' The optional fixed offsets replace only the past-hour offset; forecast hours
                ' always follow the zone.
                If UseOptionalTimeZone Then
                    If IsDaylightSavings2 Then
                        AdjustPrevHoursOffset = OptionalTimeZoneDaylightOffset
                    Else
                        AdjustPrevHoursOffset = OptionalTimeZoneStandardOffset
                    End If
                End If

                ' Local time = hour 0 Z + hour + offset. A 15Z start with an offset of -4 gives
                ' local 11:00 at hour 0 and 12:00 at hour 1.
                FcstHourDateTime(fhour) = DateAdd("h", CShort(fhour + AdjustFcstHoursOffset), FcstHourDateTimeZ(0))
                FcstHourSuffix(fhour) = TimeZoneAbbreviation(FcstHourDateTime(fhour))

                PrevHoursDateTime(fhour) = DateAdd("h", CShort(-fhour + AdjustPrevHoursOffset), PrevHoursDateTimeZ(0))
                PrevHoursSuffix(fhour) = TimeZoneAbbreviation(PrevHoursDateTime(fhour))

            Next fhour
        Catch ex As Exception
            TimedAlert("There was an error generated in ComputeFcstHours routine" & vbCr & "Record Number " & Str(I) & " storm " & Advisory1(1).StormName)
            ErrorFoundInStormComputation = True
        End Try
    End Sub
    ''' <summary>
    ''' Builds the hourly track for hours 0 to 120 from the selected advisory's forecast points. It
    ''' sets InitFcstOffset and the forecast-point hours, places each point, fills the hours between
    ''' with equal steps and extends past the last point. It then computes StormSpeed and runs the
    ''' Akima spline. ComputeHrlyRanges reads InitFcstOffset and ForecastedHours, so this has to run
    ''' before it.
    ''' </summary>
    Sub ComputeHrlyPosits()
        ' Compute hourly positions thru to 120 hrs from forecast data

        Dim FcstMonth, i As Short
        Dim FcstDate, FcstYear, FcstHour As Short
        Dim LatInc, LonInc As Single

        ' currently select advisory
        Dim StartPosition, AdvisoryTimeZ As Short
        StartPosition = 0
        AdvisoryTimeZ = 0
        ' set flag to indicate computations are not complete
        ErrorFoundInStormComputation = False
        Try
            StartPosition = CShort(CurrentStormThisRecord)
            AdvisoryTimeZ = Advisory1(StartPosition).AdvyTimeZ
            ' When element 63 of the advisory's Probability array is 1, every offset below is
            ' taken one 6-hour cycle earlier.
            If Advisory1(StartPosition).Probability(63) = 1 Then
                FcstOnNextCycle = True
            Else
                FcstOnNextCycle = False
            End If
            'COMPUTE UNFILLED SLOTS
            Select Case AdvisoryTimeZ
                ' InitFcstOffset places the 12-hour forecast point at hour 9 - offset. A 15Z
                ' advisory gives 15 - 15 = 0, with points at 9, 21, 33 and so on; a 0Z advisory
                ' gives 3, with points at 6, 18, 30. For Z hours 0 to 23 the result lies between
                ' -3 and 5 once the clamp below is applied.
                Case 9, 10, 11, 12, 13, 14
                    InitFcstOffset = CShort(AdvisoryTimeZ - 9)
                    If FcstOnNextCycle = True Then InitFcstOffset = CShort(AdvisoryTimeZ - 9 - 6)
                Case 15, 16, 17, 18, 19, 20
                    InitFcstOffset = CShort(AdvisoryTimeZ - 9 - 6)
                    If FcstOnNextCycle = True Then InitFcstOffset = CShort(AdvisoryTimeZ - 9 - 6 - 6)
                Case 21, 22, 23
                    InitFcstOffset = CShort(AdvisoryTimeZ - 9 - 6 - 6)
                    If FcstOnNextCycle = True Then InitFcstOffset = CShort(AdvisoryTimeZ - 9 - 6 - 6 - 6)
                Case 0, 1, 2
                    InitFcstOffset = CShort(AdvisoryTimeZ + 3)
                    If FcstOnNextCycle = True Then InitFcstOffset = CShort(AdvisoryTimeZ - 3)
                Case 3, 4, 5, 6, 7, 8
                    InitFcstOffset = CShort(AdvisoryTimeZ - 3)
                    If FcstOnNextCycle = True Then InitFcstOffset = CShort(AdvisoryTimeZ - 9)
            End Select

            ' The clamp keeps the last forecast point at hour 117 + 3 = 120 at most, inside the 0
            ' to 120 arrays.
            If InitFcstOffset < -3 Then
                InitFcstOffset = -3
            End If
            ForecastedHours(1) = 0
            ForecastedHours(2) = CShort(9 - InitFcstOffset)
            ForecastedHours(3) = CShort(21 - InitFcstOffset)
            ForecastedHours(4) = CShort(33 - InitFcstOffset)
            ForecastedHours(5) = CShort(45 - InitFcstOffset)
            ForecastedHours(6) = CShort(69 - InitFcstOffset)
            ForecastedHours(7) = CShort(93 - InitFcstOffset)
            ForecastedHours(8) = CShort(117 - InitFcstOffset)
            ' Each StandardDTG entry reads mm/dd/yy hh plus the first letter of that hour's
            ' suffix, so FcstHourDateTime and FcstHourSuffix must already be filled.
            For i = 1 To 8
                FcstMonth = CShort(Month(FcstHourDateTime(ForecastedHours(i))))
                FcstDate = CShort(DateAndTime.Day(FcstHourDateTime(ForecastedHours(i))))
                FcstYear = CShort(Year(FcstHourDateTime(ForecastedHours(i))))
                FcstHour = CShort(Hour(FcstHourDateTime(ForecastedHours(i))))
                StandardDTG(i) = Right("00" & LTrim(Str(FcstMonth)), 2) & "/" & Right("00" & LTrim(Str(FcstDate)), 2) & "/" & Right(Str(FcstYear), 2)
                StandardDTG(i) = RTrim(StandardDTG(i)) & " " & Right("00" & LTrim(Str(FcstHour)), 2) & Left(FcstHourSuffix(ForecastedHours(i)), 1)
            Next i

            ' Set beginning and ending hour arrays
            FcstLat(0) = Advisory1(StartPosition).InitLat
            FcstLon(0) = Advisory1(StartPosition).InitLon

            ' Each advisory forecast position is placed at its shifted hour; with an offset of 3,
            ' the 12-hour position goes to hour 6.
            FcstLat(ForecastedHours(2)) = Advisory1(StartPosition).F12HrLat
            FcstLon(ForecastedHours(2)) = Advisory1(StartPosition).F12HrLon

            FcstLat(ForecastedHours(3)) = Advisory1(StartPosition).F24HrLat
            FcstLon(ForecastedHours(3)) = Advisory1(StartPosition).F24HrLon

            FcstLat(ForecastedHours(4)) = Advisory1(StartPosition).F36HrLat
            FcstLon(ForecastedHours(4)) = Advisory1(StartPosition).F36HrLon

            FcstLat(ForecastedHours(5)) = Advisory1(StartPosition).F48HrLat
            FcstLon(ForecastedHours(5)) = Advisory1(StartPosition).F48HrLon

            FcstLat(ForecastedHours(6)) = Advisory1(StartPosition).F72HrLat
            FcstLon(ForecastedHours(6)) = Advisory1(StartPosition).F72HrLon

            FcstLat(ForecastedHours(7)) = Advisory1(StartPosition).F96HrLat
            FcstLon(ForecastedHours(7)) = Advisory1(StartPosition).F96HrLon

            FcstLat(ForecastedHours(8)) = Advisory1(StartPosition).F120HrLat
            FcstLon(ForecastedHours(8)) = Advisory1(StartPosition).F120HrLon
            ' StormStoppedThisHour is the earliest forecast-point hour whose position equals the
            ' last point's. The downward loop lets the smallest match win, even when the positions
            ' in between differ. With no match it stays 120 or 72.
            If Has5DayFcst = True Then
                StormStoppedThisHour = 120
                For i = 7 To 1 Step -1
                    If FcstLat(ForecastedHours(8)) = FcstLat(ForecastedHours(i)) Then
                        If FcstLon(ForecastedHours(8)) = FcstLon(ForecastedHours(i)) Then
                            StormStoppedThisHour = ForecastedHours(i)
                        End If
                    End If
                Next i
            Else
                StormStoppedThisHour = 72
                For i = 5 To 1 Step -1
                    If FcstLat(ForecastedHours(6)) = FcstLat(ForecastedHours(i)) Then
                        If FcstLon(ForecastedHours(6)) = FcstLon(ForecastedHours(i)) Then
                            StormStoppedThisHour = ForecastedHours(i)

                        End If
                    End If
                Next i
            End If

            ' compute unfilled fcst lat/lons
            ' From forecast lines, fill unfilled values

            'compute difference between forecast point separated by many hours
            ' subtract begin point from endpoint divide by number of hours
            ' this gives hourly increment, which is repetatively add to start point
            'Time Slot 0  - 9 hours initial to 12 hour
            LatInc = (FcstLat(9 - InitFcstOffset) - FcstLat(0)) / (9 - InitFcstOffset)
            LonInc = (FcstLon(9 - InitFcstOffset) - FcstLon(0)) / (9 - InitFcstOffset)

            ' Hours 1 to 8 - offset step evenly from hour 0 toward the first forecast point. With
            ' an offset of 3 the span is 6 hours, and hours 1 to 5 are filled.
            For i = 1 To CShort(8 - InitFcstOffset)
                FcstLat(i) = FcstLat(i - 1) + LatInc
                FcstLon(i) = FcstLon(i - 1) + LonInc
            Next i
            'Time Slot +12 to +24 hours
            LatInc = (FcstLat(21 - InitFcstOffset) - FcstLat(9 - InitFcstOffset)) / 12
            LonInc = (FcstLon(21 - InitFcstOffset) - FcstLon(9 - InitFcstOffset)) / 12

            ' Each later span is filled from its start point by adding the increment, stopping one
            ' hour short of the next point, which keeps its advisory value.
            For i = CShort(10 - InitFcstOffset) To CShort(20 - InitFcstOffset)
                FcstLat(i) = FcstLat(i - 1) + LatInc
                FcstLon(i) = FcstLon(i - 1) + LonInc
            Next i
            'Time Slot +24 TO +36 hours
            LatInc = (FcstLat(33 - InitFcstOffset) - FcstLat(21 - InitFcstOffset)) / 12
            LonInc = (FcstLon(33 - InitFcstOffset) - FcstLon(21 - InitFcstOffset)) / 12

            For i = CShort(22 - InitFcstOffset) To CShort(32 - InitFcstOffset)
                FcstLat(i) = FcstLat(i - 1) + LatInc
                FcstLon(i) = FcstLon(i - 1) + LonInc
            Next i
            'Time Slot +36 TO +48 hours
            LatInc = (FcstLat(45 - InitFcstOffset) - FcstLat(33 - InitFcstOffset)) / 12
            LonInc = (FcstLon(45 - InitFcstOffset) - FcstLon(33 - InitFcstOffset)) / 12

            For i = CShort(34 - InitFcstOffset) To CShort(44 - InitFcstOffset)
                FcstLat(i) = FcstLat(i - 1) + LatInc
                FcstLon(i) = FcstLon(i - 1) + LonInc
            Next i
            'Time Slot +48 TO +72 hours
            LatInc = (FcstLat(69 - InitFcstOffset) - FcstLat(45 - InitFcstOffset)) / 24
            LonInc = (FcstLon(69 - InitFcstOffset) - FcstLon(45 - InitFcstOffset)) / 24

            For i = CShort(46 - InitFcstOffset) To CShort(68 - InitFcstOffset)
                FcstLat(i) = FcstLat(i - 1) + LatInc
                FcstLon(i) = FcstLon(i - 1) + LonInc
            Next i

            If Has5DayFcst Then
                'Time Slot +72 TO + 96 hrs
                LatInc = (FcstLat(93 - InitFcstOffset) - FcstLat(69 - InitFcstOffset)) / 24
                LonInc = (FcstLon(93 - InitFcstOffset) - FcstLon(69 - InitFcstOffset)) / 24

                For i = CShort(70 - InitFcstOffset) To CShort(92 - InitFcstOffset)
                    FcstLat(i) = FcstLat(i - 1) + LatInc
                    FcstLon(i) = FcstLon(i - 1) + LonInc
                Next i

                'Time Slot +96 TO +120 hrs
                LatInc = (FcstLat(117 - InitFcstOffset) - FcstLat(93 - InitFcstOffset)) / 24
                LonInc = (FcstLon(117 - InitFcstOffset) - FcstLon(93 - InitFcstOffset)) / 24

                For i = CShort(94 - InitFcstOffset) To CShort(116 - InitFcstOffset)
                    FcstLat(i) = FcstLat(i - 1) + LatInc
                    FcstLon(i) = FcstLon(i - 1) + LonInc
                Next i

                'Time Slot +120
                If 118 - InitFcstOffset < 121 Then
                    ' Hours past the last forecast point, up to 120, continue the 96-to-120 step.
                    ' With an offset of 5 that is hours 113 to 120; with -3 there are none.
                    For i = CShort(118 - InitFcstOffset) To 120
                        FcstLat(i) = FcstLat(i - 1) + LatInc
                        FcstLon(i) = FcstLon(i - 1) + LonInc
                    Next i
                End If
            Else
                'Time Slot TO +72
                If 72 >= 70 - InitFcstOffset Then
                    ' Without a five-day forecast, the hours after the 72-hour point, up to hour
                    ' 72, continue the 48-to-72 step. Hours 73 to 120 are not filled here.
                    For i = CShort(70 - InitFcstOffset) To 72
                        FcstLat(i) = FcstLat(i - 1) + LatInc
                        FcstLon(i) = FcstLon(i - 1) + LonInc
                    Next i
                End If
            End If

            'COMPUTE STORM SPEED DIRECTION
            Call ComputeStormSpeed()

            ' StormSpeed is computed from the linear track above, before the spline replaces
            ' FcstLat/FcstLon.
            Call AkimaSplineTrack()

        Catch ex As Exception
            TimedAlert("There was an error generated in ComputeHrlyPosits routine")
            ErrorFoundInStormComputation = True
        End Try
    End Sub

    Function NauticalMilesToMiles(ByVal nautMiles As Double) As Double
        ' One nautical mile is 1.150779 statute miles.
        Return nautMiles * 1.150779
    End Function
    Function NauticalMilesToMilesINT(ByVal nautMiles As Double) As Integer
        Return CInt(System.Math.Round(nautMiles * 1.150779))
    End Function

    ''' <summary>
    ''' Rounds to the nearest 5: remainders of 1 and 2 go down, 3 and 4 go up. 23 nautical miles
    ''' give 26.47, rounded to 26, remainder 1, so 25; 28 give 32.22, then 32, so 30. A negative
    ''' result gives a negative remainder that no case matches, so 0 is returned.
    ''' </summary>
    Function NauticalMilesToMilesRounded5(ByVal nautMiles As Double) As Integer
        Dim Miles As Integer
        Dim TemporaryMiles As Integer
        Dim Remainder As Integer
        'Function changed to round off to the nearest 5 in distances to landfall- 9/22/2015
        TemporaryMiles = CInt(System.Math.Round(nautMiles * 1.150779))
        Remainder = TemporaryMiles Mod 5
        Select Case Remainder
            Case 0
                Miles = TemporaryMiles
            Case 1
                Miles = TemporaryMiles - 1
            Case 2
                Miles = TemporaryMiles - 2
            Case 3
                Miles = TemporaryMiles + 2
            Case 4
                Miles = TemporaryMiles + 1
        End Select
        Return Miles
    End Function
    ''' <summary>
    ''' One nautical mile is 1.852 kilometres.
    ''' </summary>
    Function NauticalMilesToKilometers(ByVal nautMiles As Double) As Double
        Return nautMiles * 1.852
    End Function
    Function NauticalMilesToKilometersINT(ByVal nautMiles As Double) As Integer
        Return CInt(System.Math.Round(nautMiles * 1.852))
    End Function
    ''' <summary>
    ''' Same rounding to 5, in kilometres: 10 nautical miles give 18.52, rounded to 19, remainder 4,
    ''' so 20.
    ''' </summary>
    Function NauticalMilesToKilometersINTRounded5(ByVal nautMiles As Double) As Integer
        Dim Miles As Integer
        Dim TemporaryMiles As Integer
        Dim Remainder As Integer
        'Function changed to round off to the nearest 5 in distances to landfall- 9/22/2015
        TemporaryMiles = CInt(System.Math.Round(nautMiles * 1.852))
        Remainder = TemporaryMiles Mod 5
        Select Case Remainder
            Case 0
                Miles = TemporaryMiles
            Case 1
                Miles = TemporaryMiles - 1
            Case 2
                Miles = TemporaryMiles - 2
            Case 3
                Miles = TemporaryMiles + 2
            Case 4
                Miles = TemporaryMiles + 1
        End Select
        Return Miles
    End Function
    ''' <summary>
    ''' Fills ac with the slope at each knot. dc(i) is the slope of the segment that ends at knot i;
    ''' dc(0) is copied from dc(1), and two copies of the last slope are appended. Each knot's slope
    ''' blends the slopes just before and after it, each weighted by how much the slopes on the far
    ''' side change. ac is passed ByVal, but as an array it shares its elements with the caller,
    ''' which is how the results come back. Errors are swallowed.
    ''' </summary>
    Private Sub Akima(ByVal xc() As Integer, ByVal yc() As Double, ByVal ac() As Double)
        Dim w1, w2 As Double
        Dim dc() As Double
        Dim n, i As Integer

        'Computes slope coefficients for Akima spline

        'Input variables
        'xc()   x-coordinates of data points. xc() must be strictly increasing
        '       The points must be equally spaced, otherwise an interpolation error occurs.
        'yc()   y-coordinates of data points.

        'Output variables
        'ac()   slope coefficients of the interpolating natural cubic spline

        Try
            n = UBound(xc)
            ' Two extra slots past n hold the repeated last slope, so the dc(i + 2) read at the
            ' last knot stays inside the array.
            ReDim dc(0 To n + 2)
            For i = 1 To n
                w1 = yc(i) - yc(i - 1)
                w2 = (xc(i) - xc(i - 1))
                If w2 = 0 Then
                    w2 = 1.0E-60
                End If
                dc(i) = w1 / w2
            Next i
            dc(0) = dc(1)
            dc(n + 1) = dc(n)
            dc(n + 2) = dc(n)
            For i = 0 To n
                Dim dim1, dim2 As Double
                dim2 = Math.Abs(dc(i + 1) - dc(i + 2))
                If i = 0 Then
                    dim1 = 0
                Else
                    dim1 = Math.Abs(dc(i) - dc(i - 1))
                End If
                ' With slopes 1 and 1 before knot i and 3 and 5 after it, dim1 = 0 and dim2 = 2,
                ' so ac = (1 × 2 + 3 × 0) / 2 = 1: a straight run on one side pulls the knot onto
                ' that run. Equal neighbouring slopes are used as is, and two zero weights are
                ' averaged. At knot 0, dim1 is taken as 0, which always makes its slope equal to
                ' the first segment's.
                If dc(i) = dc(i + 1) Then
                    ac(i) = dc(i)
                ElseIf dim1 = 0 And dim2 = 0 Then
                    ac(i) = (dc(i) + dc(i + 1)) / 2
                Else
                    ac(i) = (dc(i) * dim2 + dc(i + 1) * dim1) / (dim1 + dim2)
                End If
            Next i
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Evaluates the cubic Hermite piece between the two knots around x, from the knot values and
    ''' the Akima slopes. x is clamped to the first and last knots, so anything past the end returns
    ''' the last knot's value. ee1 expands to 2t³ - 3t² + 1. At mid-segment (t = 0.5) the weights
    ''' are 0.5, 0.5, 0.125 and -0.125, so between hours 9 and 21 the result is the mean of the two
    ''' values plus 12 × 0.125 × (slope at 9 - slope at 21). Errors return 0.
    ''' </summary>
    Private Function AkimaOutput(ByVal x As Double, ByVal xc() As Integer, ByVal yc() As Double, ByVal ac() As Double) As Double

        Dim yy1, ee1, ff1, gg1, hh1, xdif As Double
        Dim i As Integer
        Dim n As Integer
        Dim t As Double

        Try
            n = UBound(xc)
            If x < xc(0) Then x = xc(0)
            If x > xc(n) Then x = xc(n)
            ' The loop stops at the first knot at or beyond x. For x = 0 it stops at i = 1 with t
            ' = 0 and returns the first knot's value.
            For i = 1 To n
                If x <= xc(i) Then
                    Exit For
                End If
            Next
            ' A zero gap between knots is replaced by a tiny value so t can still be computed.
            xdif = CDbl(xc(i) - xc(i - 1))
            If xdif = 0 Then xdif = 1.0E-60
            t = (x - xc(i - 1)) / xdif
            ee1 = (1.25 - 1.5 * t + 2 * (t - 0.5) ^ 3)
            ff1 = 1 - ee1
            gg1 = t * (t - 1) * (t - 1)
            hh1 = t * t * (t - 1)
            yy1 = yc(i - 1) * ee1 + yc(i) * ff1 + ac(i - 1) * xdif * gg1 + ac(i) * xdif * hh1
        Catch
        End Try
        Return yy1
    End Function

    ''' <summary>
    ''' The spline knots are fixed at hours 0, 9, 21, 33, 45, 69, 93 and 117 and are read from the
    ''' linearly filled track (without a five-day forecast the last two continue the 45–69 line),
    ''' so that fill must run first. Hours 118–120 lie past the last knot,
    ''' are clamped to it, and end up at the hour-117 position.
    ''' </summary>
    Public Sub AkimaSplineTrack()
        Dim ns As Short = 8
        Dim yc(0 To ns - 1) As Double
        Dim xc(0 To ns - 1) As Integer
        Dim ac(0 To ns - 1) As Double
        Dim u As Short
        Dim xx(0 To 120) As Integer
        Dim yy(0 To 120) As Double

        'Latitude
        yc(0) = FcstLat(0)
        ' The knot hours are fixed and do not move with InitFcstOffset.
        xc(0) = 0
        yc(1) = FcstLat(9)
        xc(1) = 9
        yc(2) = FcstLat(21)
        xc(2) = 21
        yc(3) = FcstLat(33)
        xc(3) = 33
        yc(4) = FcstLat(45)
        xc(4) = 45
        yc(5) = FcstLat(69)
        xc(5) = 69
        yc(6) = FcstLat(93)
        xc(6) = 93
        yc(7) = FcstLat(117)
        xc(7) = 117
        If Not Has5DayFcst Then
            ' With latitudes 25 at hour 45 and 27 at hour 69, the two extra knots become 29 and
            ' 31.
            yc(6) = 2 * yc(5) - yc(4)
            yc(7) = 3 * yc(5) - 2 * yc(4)
        End If

        ReDim FcstAkimaLat(120)
        ReDim FcstAkimaLon(120)

        ' ac is cleared once; each Akima call overwrites every slot, so the longitude pass needs
        ' no reset.
        For u = 0 To ns - 1
            ac(u) = 0
        Next

        For u = 0 To 120
            xx(u) = u
        Next
        Akima(xc, yc, ac)
        For u = 0 To 120
            yy(u) = AkimaOutput(u, xc, yc, ac)
            FcstAkimaLat(u) = CSng(yy(u))
        Next

        'Longitude
        yc(0) = FcstLon(0)
        xc(0) = 0
        yc(1) = FcstLon(9)
        xc(1) = 9
        yc(2) = FcstLon(21)
        xc(2) = 21
        yc(3) = FcstLon(33)
        xc(3) = 33
        yc(4) = FcstLon(45)
        xc(4) = 45
        yc(5) = FcstLon(69)
        xc(5) = 69
        yc(6) = FcstLon(93)
        xc(6) = 93
        yc(7) = FcstLon(117)
        xc(7) = 117
        If Not Has5DayFcst Then
            yc(6) = 2 * yc(5) - yc(4)
            yc(7) = 3 * yc(5) - 2 * yc(4)
        End If

        For u = 0 To 120
            xx(u) = u
        Next
        Akima(xc, yc, ac)
        For u = 0 To 120
            yy(u) = AkimaOutput(u, xc, yc, ac)
            FcstAkimaLon(u) = CSng(yy(u))
        Next

        'Replace original Forecast Lat Lons with Akima Track Lat Lons
        For u = 0 To 120
            FcstLat(u) = FcstAkimaLat(u)
            FcstLon(u) = FcstAkimaLon(u)
        Next

    End Sub
    ''' <summary>
    ''' Stores in StormSpeed(h) the nautical miles covered from hour h-1 to hour h, which is the
    ''' speed in knots, for hours 1 to 72 or 120. It uses the same hypotenuse approximation as the
    ''' other distance routines, with LonToLatRatio taken at hour h. Moving 0.2 degrees of latitude
    ''' in an hour gives 12 knots.
    ''' </summary>
    Sub ComputeStormSpeed()
        ' Given two lat,lons compute the distance in lat/lons and NS/EW speed
        Dim LatDif As Single
        Dim LonDifTemp As Single
        Dim DistLatCos As Single
        Dim DistLatRadians As Single
        Dim Dummy As Short
        Dim StormSpeedNext36Hrs As Single
        Dim FcstDuration As Short

        LatDif = 0.0F
        LonDifTemp = 0.0F
        DistLatCos = 0.0F
        DistLatRadians = 0.0F

        Try
            StormSpeedNext36Hrs = 0.0F
            If Has5DayFcst = True Then
                FcstDuration = 120
            Else
                FcstDuration = 72
            End If
            For Dummy = 1 To FcstDuration
                GetLonLatRatio(FcstLat(Dummy))
                LatDif = Math.Abs(FcstLat(Dummy - 1) - FcstLat(Dummy))
                LonDifTemp = Math.Abs(FcstLon(Dummy - 1) - FcstLon(Dummy)) * LonToLatRatio
                If LonDifTemp = 0 Then LonDifTemp = 0.0001
                'Get angle from given point to advisory point
                DistLatRadians = CType(Math.Atan(LatDif / LonDifTemp), Single)
                DistLatCos = CType(Math.Cos(DistLatRadians), Single)
                'uses the cosine of the angle rather than a hypotenuse calculation
                If DistLatCos <> 0 Then
                    StormSpeed(Dummy) = LonDifTemp / DistLatCos * 60
                End If

                ' Only hours 1 to 36 go into the sum, and the divisor is fixed at 36.
                If Dummy <= 36 Then StormSpeedNext36Hrs = StormSpeedNext36Hrs + StormSpeed(Dummy)
            Next Dummy
            ' default first hrs movement to second hrs movement
            StormSpeed(0) = StormSpeed(1)
            ' Hour 0 has no previous hour, so it copies hour 1. FwdSpeedNext36Hrs is the rounded
            ' mean of the first 36 hours.
            FwdSpeedNext36Hrs = CShort(CInt(StormSpeedNext36Hrs / 36))
        Catch ex As Exception
            TimedAlert("There was an error generated in ComputeStormSpeed routine")
        End Try
    End Sub
    ''' <summary>
    ''' Reads a polygon from landfall.cfg in the application data folder: a point count, then
    ''' latitude and longitude pairs. It builds a closed GraphicsPath with the longitudes negated,
    ''' then sets OverLandThisHour for hours 0 to 120 by testing whether each hourly position lies
    ''' inside. Positions are rounded to whole degrees before the test, so the answer has one-degree
    ''' resolution.
    ''' </summary>
    Private Sub ComputeLandfallHours()
        'identify forecast points over land using extracted polygon file
        Dim NumbLines As Integer
        Dim I As Short
        Dim XX As Integer
        Dim YY As Integer
        Dim landfallFile As String = Folders.HurrevacAppDataDirectory & "\landfall.cfg"
        Dim PolyShapeX() As Single
        Dim PolyShapeY() As Single
        Dim PointF2 As PointF
        Dim PointF1 As PointF
        Try

            'landfall.cfg was verified to be identical to the original continental file
            'created from the Landfall dataset provided by the forecasting group.
            'Consequently, it does not need to change.  November 13, 2008
            FileOpen(1, landfallFile, OpenMode.Input)
            ' Points go into slots 1 to NumbLines; slot 0 stays unused.
            Input(1, NumbLines)
            ReDim PolyShapeY(0 To NumbLines)
            ReDim PolyShapeX(0 To NumbLines)
            For I = 1 To NumbLines
                Input(1, PolyShapeY(I))
                Input(1, PolyShapeX(I))
            Next I
            ' FileClose without arguments closes every file opened with FileOpen, not only this
            ' one. The catch calls it too, so a failed read does not leave the file open.
            FileClose()
            Dim p As New GraphicsPath

            ' Consecutive points are joined by lines, and CloseFigure links the last point back to
            ' the first.
            For I = 1 To NumbLines - 1
                PointF2 = New PointF
                PointF1 = New PointF
                PointF1.X = -PolyShapeX(I)
                PointF1.Y = PolyShapeY(I)
                PointF2.X = -PolyShapeX(I + 1)
                PointF2.Y = PolyShapeY(I + 1)
                p.AddLine(PointF1, PointF2)
            Next I
            p.CloseFigure()
            'see which forecast points fall inside the land polygon
            For I = 0 To 120
                ' CInt rounds to the nearest whole degree (halves go to even), and the longitude
                ' is negated to match the polygon.
                XX = CInt(-FcstLon(I))
                YY = CInt(FcstLat(I))
                OverLandThisHour(I) = p.IsVisible(XX, YY)
            Next I
            p.Dispose()


        Catch ex As Exception
            FileClose()
            TimedAlert("There was an error generated in ComputeLandfallHours routine: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the four quadrant radii into 36 bearing radii, one per ten degrees, and stores slots 1
    ''' to 36 in row ForecastedHours(FcstPoint) of the array chosen by WindCat. The NE, SE, SW and
    ''' NW values anchor slots 4, 13, 22 and 31 (40, 130, 220 and 310 degrees). The slots between
    ''' change linearly in nine steps, and each anchor is then replaced by the mean of its
    ''' neighbours. All-zero quadrants give an all-zero row; otherwise zero quadrants first become
    ''' BumpOutRange.
    ''' </summary>
    Private Sub InterpolateWindRanges(ByVal FcstPoint As Short, ByVal ThisQuadRange() As Short, ByVal WindCat As Short)
        Dim Windy1(0 To 36) As Short
        Dim CurrentItem, j As Short
        Dim YesFlag As Boolean
        Try
            YesFlag = False
            For CurrentItem = 1 To 4
                If ThisQuadRange(CurrentItem) > 0 Then YesFlag = True
            Next CurrentItem
            If YesFlag Then
                For CurrentItem = 1 To 4
                    If ThisQuadRange(CurrentItem) = 0 Then ThisQuadRange(CurrentItem) = BumpOutRange
                Next CurrentItem
            End If
            Windy1(4) = CShort(ThisQuadRange(1))
            ' With NE 100 and SE 80, slot 5 is 100 - 20 / 9 = 97.8, stored as 98, and slot 12 is
            ' 100 - 20 × 8 / 9 = 82.2, stored as 82.
            For CurrentItem = 5 To 12
                Windy1(CurrentItem) = CShort(CInt((ThisQuadRange(1) + ((ThisQuadRange(2) - ThisQuadRange(1)) / 9) * (CurrentItem - 4))))
            Next CurrentItem
            Windy1(13) = CShort(ThisQuadRange(2))
            For CurrentItem = 14 To 21
                Windy1(CurrentItem) = CShort(CInt((ThisQuadRange(2) + ((ThisQuadRange(3) - ThisQuadRange(2)) / 9) * (CurrentItem - 13))))
            Next CurrentItem
            Windy1(22) = CShort(ThisQuadRange(3))
            For CurrentItem = 23 To 30
                Windy1(CurrentItem) = CShort(CInt((ThisQuadRange(3) + ((ThisQuadRange(4) - ThisQuadRange(3)) / 9) * (CurrentItem - 22))))
            Next CurrentItem

            Windy1(31) = CShort(ThisQuadRange(4))
            ' The NW-to-NE span crosses north. Slots 32 to 35 are steps 1 to 4 and slots 0 to 3
            ' are steps 5 to 8, so slot 0 stands where 36 would be. With NW 60 and NE 100 each
            ' step is 4.44, giving 64, 69, 73 and 78, then 82, 87, 91 and 96.
            For CurrentItem = 32 To 35
                Windy1(CurrentItem) = CShort(CInt((ThisQuadRange(4) + ((ThisQuadRange(1) - ThisQuadRange(4)) / 9) * (CurrentItem - 31))))
            Next CurrentItem

            For CurrentItem = 0 To 3
                Windy1(CurrentItem) = CShort(CInt((ThisQuadRange(4) + ((ThisQuadRange(1) - ThisQuadRange(4)) / 9) * (5 + CurrentItem))))
            Next CurrentItem
            ' North (slot 36) becomes the mean of the 350- and 10-degree slots: (78 + 87) / 2 =
            ' 82.5, which CInt rounds to the even 82. The anchors are smoothed the same way, so
            ' slot 4 becomes (96 + 98) / 2 = 97.
            Windy1(36) = CShort(CInt((Windy1(35) + Windy1(1)) / 2))
            Windy1(31) = CShort(CInt((Windy1(30) + Windy1(32)) / 2))
            Windy1(22) = CShort(CInt((Windy1(21) + Windy1(23)) / 2))
            Windy1(13) = CShort(CInt((Windy1(12) + Windy1(14)) / 2))
            Windy1(4) = CShort(CInt((Windy1(3) + Windy1(5)) / 2))
            ' Slot 0 is left out of the stored row.
            Select Case WindCat
                Case 34
                    For j = 1 To 36
                        Fcst34Kt(ForecastedHours(FcstPoint), CInt(j)) = Windy1(j)
                    Next j
                Case 50
                    For j = 1 To 36
                        Fcst50Kt(ForecastedHours(FcstPoint), CInt(j)) = Windy1(j)
                    Next j
                Case 64
                    For j = 1 To 36
                        Fcst64Kt(ForecastedHours(FcstPoint), CInt(j)) = Windy1(j)
                    Next j
            End Select
        Catch ex As Exception
            TimedAlert("There was an error generated in InterpolateWindRanges routine:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sums 37 harmonic tide constituents for hours 0 to 72 into TotalTideValue. Each term is
    ''' amplitude × Multiplier × cos(speed × hours since 1 January + yearly epoch - station epoch),
    ''' in degrees. The hour count starts at forecast hour 0 Z, moved by the station's time offset.
    ''' The year picks a column of TideYearlyEpoch, clamped to the range the tables hold.
    ''' </summary>
    Private Sub ComputeTides(ByVal TideLoc As Short, ByVal TimeOffset As Short, ByVal Multiplier As Single)
        Dim TideAmplitude(0 To 37) As Single
        Dim TideEpoch(0 To 37) As Single
        Dim CalcDays As Long
        Dim TideSpeed(0 To 37) As Single
        Dim TideArgument, TideValue(0 To 37) As Single
        Dim I As Short
        Dim YDate As String
        Dim ForecastedHoursItemLoop As Short
        Dim Syear As Integer
        Dim SS_year As String
        Dim ssDateTime As DateTime
        Dim CalcZ, CalcYear As Short


        Try
            ' open the harmonic constituents file for the selected tide gauge
            For I = 1 To 37
                TideAmplitude(I) = TidalRecord(TideLoc).Amplitude(I)
                TideEpoch(I) = TidalRecord(TideLoc).Epoch(I)
                TideSpeed(I) = TidalRecord(TideLoc).Speed(I)
            Next I
            Syear = Year(FcstHourDateTimeZ(0))
            SS_year = LTrim(Str(Syear))
            YDate = "01/01/" & SS_year

            ' TimeOffset is in minutes and is rounded to whole hours with CInt. For 90 minutes,
            ' 1.5 rounds to 2, and the start moves back 2 hours.
            CalcZ = CShort(-CInt((TimeOffset / 60)))
            ssDateTime = DateAdd("h", CalcZ, FcstHourDateTimeZ(0))
            ' "01/01/" reads the same whether the month or the day comes first, so culture does
            ' not matter for this date. CalcDays holds an hour count.
            CalcDays = Math.Abs(DateDiff("h", YDate, ssDateTime))
            ' Years before FirstTidalYear use the first column, and years past the table use the
            ' last.
            CalcYear = CShort(Syear - FirstTidalYear + 1)
            If CalcYear < 1 Then CalcYear = 1
            If CalcYear > NumTidalYears Then CalcYear = NumTidalYears
            For ForecastedHoursItemLoop = 0 To 72
                TotalTideValue(ForecastedHoursItemLoop) = 0.0F
                For I = 1 To 37
                    TideArgument = (CalcDays + ForecastedHoursItemLoop) * TideSpeed(I) + TideYearlyEpoch(I, CalcYear) - TideEpoch(I)
                    ' Mod keeps the argument within ±360 degrees before it is converted to
                    ' radians.
                    TideArgument = TideArgument Mod 360
                    TideArgument = TideArgument * PI / 180
                    TideValue(I) = TideAmplitude(I) * Multiplier * Math.Cos(TideArgument)
                    TotalTideValue(ForecastedHoursItemLoop) = TotalTideValue(ForecastedHoursItemLoop) + TideValue(I)
                Next I
            Next ForecastedHoursItemLoop


            FileClose()
        Catch ex As Exception
            TimedAlert("There was an error generated in ComputeTides")
        End Try
    End Sub
    ''' <summary>
    ''' For a scenario call (EvacLoc 0 or more), every tide station in the county is checked. Its
    ''' tide curve plus the anomaly plus a surge rising by FudgeFactor / 24 each hour is compared
    ''' with the station's elevation. HasTideProblem is set when the water reaches that elevation
    ''' before the 34 kt arrival hour. With EvacLoc -1, the first station matching the location
    ''' fills TotalTideValue and the search stops.
    ''' </summary>
    Private Sub ComputeTidalFlooding(ByVal State As String, ByVal County As String, ByVal Location As String, ByVal EvacLoc As Short)
        Dim HarmonicsFileNum As Short
        Dim HeightFactor, StormSurge, SurgeIncrement, TotalWaterLevel As Single
        Dim StationIndex, HourLoop, HourOffset As Short

        Try
            ' compute tides based on station

            For StationIndex = 1 To TotalInundationLocations
                If TidalInundationLocation(StationIndex).State = State Then
                    If UCase(Trim(TidalInundationLocation(StationIndex).County)) = UCase(Trim(County)) Then
                        ' A station matches on state, on county (ignoring case and surrounding
                        ' spaces) and on trimmed location. Any scenario index of 0 or more skips
                        ' the location test.
                        If Trim(TidalInundationLocation(StationIndex).Location) = Location Or EvacLoc > -1 Then
                            HarmonicsFileNum = CShort(TidalInundationLocation(StationIndex).HarmonicFileNum)
                            HourOffset = CShort(TidalInundationLocation(StationIndex).HighTideTimeOffset)
                            HeightFactor = TidalInundationLocation(StationIndex).HighTideHeightFactor
                            ' ComputeTides overwrites TotalTideValue for each station, so the hour
                            ' loop below always reads the current station's curve.
                            ComputeTides(HarmonicsFileNum, HourOffset, HeightFactor)
                            If EvacLoc > -1 Then 'ADDED 11/11/2009
                                For HourLoop = 0 To 72
                                    StormSurge = CType(TidalInundationLocation(StationIndex).FudgeFactor / 24, Single)
                                    ' A FudgeFactor of 6 adds 0.25 per hour: 3 by hour 12 and 18
                                    ' by hour 72.
                                    SurgeIncrement = StormSurge * HourLoop
                                    TotalWaterLevel = TotalTideValue(HourLoop) + TidalInundationLocation(StationIndex).TideAnomaly + SurgeIncrement
                                    If TotalWaterLevel >= TidalInundationLocation(StationIndex).Elevation Then
                                        If EvacScenario(EvacLoc).ArriveHr34Kt > HourLoop Then
                                            EvacScenario(EvacLoc).HasTideProblem = True
                                            ' Exit For leaves only the hour loop, so later
                                            ' stations are still checked. Once set, the flag is
                                            ' not cleared here.
                                            Exit For
                                        End If
                                    End If
                                Next

                            Else
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next StationIndex

        Catch
            TimedAlert("There was an error generated in ComputeTidalFlooding")
        End Try
    End Sub

    ''' <summary>
    ''' Fills forecast hours 0 to 120 with Z times, local times and suffixes from the current
    ''' advisory, then gives every advisory its own Z and local date-times and suffix. Unlike
    ''' ComputeFcstHours, it uses each advisory's own year and does not touch the past-hour arrays.
    ''' ActiveStormYear ends as the last advisory's year.
    ''' </summary>
    Private Sub GetAllDateTimes()
        Dim CurrentAdvisoryToCompute As Short
        Dim StartDTG As String
        Dim NewTime As New DateTime
        Dim tempTime As DateTime
        Dim StandardTimeZoneName As String
        Dim DayLightTimeZoneName As String
        Dim CurrentTimeZone As TimeZoneInfo
        Dim CurrentUtcOffset As TimeSpan
        Dim TotalfcstZhours As Short
        Dim DSTZLineNumber As Short
        Dim IsDaylightSavings As Boolean

        If UserSelectedTimeZone Is Nothing Then
            StandardTimeZoneName = LocalTimeZone.StandardName.Trim
            DayLightTimeZoneName = LocalTimeZone.DaylightName.Trim
        Else
            StandardTimeZoneName = UserSelectedTimeZone.StandardName.Trim
            DayLightTimeZoneName = UserSelectedTimeZone.DaylightName.Trim
        End If

        Dim tz As Short

        StartDTG = " " 'clear date time group

        Try
            'determine the current advisory
            CurrentAdvisoryToCompute = CShort(CurrentStormThisRecord)
            If CurrentAdvisoryToCompute = 0 Then
                CurrentAdvisoryToCompute = CurrentStormTotalRecords
            End If

            'set Storm Year as a global variable
            ActiveStormYear = Trim(Str(Advisory1(CurrentAdvisoryToCompute).AdvyYear))
            StartDTG = Str(Advisory1(CurrentAdvisoryToCompute).AdvyMonth) & "/" _
            & Str(Advisory1(CurrentAdvisoryToCompute).AdvyDate) & "/" & ActiveStormYear
            'set the difference between Time zoneZ and local time
            Dim AdvyZ As Short
            AdvyZ = Advisory1(CurrentAdvisoryToCompute).AdvyTimeZ

            NewTime = Date.Parse(StartDTG, System.Globalization.CultureInfo.InvariantCulture)
            TotalfcstZhours = 0
            ' The advisory date is parsed month first and shifted by AdvyTimeZ hours to give hour
            ' 0 Z.
            tempTime = DateAdd("h", AdvyZ, NewTime)

            NewTime = tempTime
            CurrentTimeZone = Nothing
            For tz = 0 To 120
                FcstHourDateTimeZ(tz) = DateAdd("h", tz, NewTime)
                If UserSelectedTimeZone Is Nothing Then
                    CurrentTimeZone = TimeZoneInfo.Local
                Else
                    CurrentTimeZone = UserSelectedTimeZone
                End If

                CurrentUtcOffset = CurrentTimeZone.GetUtcOffset(FcstHourDateTimeZ(tz))
                ' The whole-hour part of the zone offset is taken at each hour; local = hour 0 Z +
                ' hour + offset, as in ComputeFcstHours.
                TotalfcstZhours = CShort(CurrentUtcOffset.Hours)
                FcstHourDateTime(tz) = DateAdd("h", CShort(tz + TotalfcstZhours), FcstHourDateTimeZ(0))
                FcstHourSuffix(tz) = TimeZoneAbbreviation(FcstHourDateTime(tz))

            Next tz

            Dim TotalProgramStormAdvisories As Short
            TotalProgramStormAdvisories = CurrentStormTotalRecords
            For ii As Short = 1 To TotalProgramStormAdvisories

                ActiveStormYear = Trim(Str(Advisory1(ii).AdvyYear))
                StartDTG = Str(Advisory1(ii).AdvyMonth) & "/" & Str(Advisory1(ii).AdvyDate) & "/" & ActiveStormYear
                DSTZLineNumber = Advisory1(ii).AdvyTimeZ
                'NewTime holds the advisory datetime shifted to the Z time
                NewTime = DateAdd("h", DSTZLineNumber, Date.Parse(StartDTG, System.Globalization.CultureInfo.InvariantCulture))
                ' The date string is parsed with the invariant culture, which reads the month
                ' first. CurrentTimeZone was set inside the hourly loop, which always runs, so
                ' it is available here.
                IsDaylightSavings = CurrentTimeZone.IsDaylightSavingTime(NewTime)
                CurrentUtcOffset = CurrentTimeZone.GetUtcOffset(NewTime)
                TotalfcstZhours = CShort(CurrentUtcOffset.Hours)

                ' Here the optional fixed offsets apply to every advisory's local time.
                If UseOptionalTimeZone Then
                    If IsDaylightSavings Then
                        TotalfcstZhours = OptionalTimeZoneDaylightOffset
                    Else
                        TotalfcstZhours = OptionalTimeZoneStandardOffset
                    End If
                End If
                ' AdvyDateTimeZ keeps the Z time, and AdvyDateTimeL is that time plus the chosen
                ' offset; ComputeLocationSpeed reads the local one.
                Advisory1(ii).AdvyDateTimeZ = NewTime
                Advisory1(ii).AdvyDateTimeL = DateAdd("h", TotalfcstZhours, NewTime)

                Advisory1(ii).AdvyDTLocalSuffix = TimeZoneAbbreviation(Advisory1(ii).AdvyDateTimeL)

            Next ii


        Catch ex As Exception
            TimedAlert("There was an error generated in GetAllDateTimes routine.  Error: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Fills BasinHrlyErrorDeg for each hour with linear steps between the basin error values.
    ''' Hours 0, 9, 21, 33, 45 and 69 take BasinErrorMiles0, 12, 24, 36, 48 and 72, and hours 70 to
    ''' 72 rise toward BasinErrorMiles72Plus3. With a five-day forecast, hours 70 to 120 are redone
    ''' toward the 96, 120 and 120Plus3 values; without one, hours 73 to 120 keep what they held.
    ''' Values of 30 at hour 0 and 50 at the 12 knot give hour 5 = 30 + 20 / 9 × 5 = 41.1.
    ''' </summary>
    Private Sub GetHrlyErrorDeg()

        'Determine Hrly Error Degrees based on current basin selection to be used in addition to current radii 

        Dim j As Short

        Try
            For j = 0 To 120
                Select Case j
                    Case 0
                        BasinHrlyErrorDeg(j) = BasinErrorMiles0
                    Case 1 To 9
                        BasinHrlyErrorDeg(j) = CType(BasinErrorMiles0 + ((BasinErrorMiles12 - BasinErrorMiles0) / 9) * (j), Single)
                    Case 10 To 21
                        BasinHrlyErrorDeg(j) = CType(BasinErrorMiles12 + ((BasinErrorMiles24 - BasinErrorMiles12) / 12) * (j - 9), Single)
                    Case 22 To 33
                        BasinHrlyErrorDeg(j) = CType(BasinErrorMiles24 + ((BasinErrorMiles36 - BasinErrorMiles24) / 12) * (j - 21), Single)
                    Case 34 To 45
                        BasinHrlyErrorDeg(j) = CType(BasinErrorMiles36 + ((BasinErrorMiles48 - BasinErrorMiles36) / 12) * (j - 33), Single)
                    Case 46 To 69
                        BasinHrlyErrorDeg(j) = CType(BasinErrorMiles48 + ((BasinErrorMiles72 - BasinErrorMiles48) / 24) * (j - 45), Single)
                    Case 70 To 72
                        BasinHrlyErrorDeg(j) = CType(BasinErrorMiles72 + ((BasinErrorMiles72Plus3 - BasinErrorMiles72) / 3) * (j - 69), Single)
                End Select
                If Has5DayFcst Then
                    Select Case j
                        Case 70 To 93
                            BasinHrlyErrorDeg(j) = CType(BasinErrorMiles72 + ((BasinErrorMiles96 - BasinErrorMiles72) / 24) * (j - 69), Single)
                        Case 94 To 117
                            BasinHrlyErrorDeg(j) = CType(BasinErrorMiles96 + ((BasinErrorMiles120 - BasinErrorMiles96) / 24) * (j - 93), Single)
                        Case 118 To 120
                            BasinHrlyErrorDeg(j) = CType(BasinErrorMiles120 + ((BasinErrorMiles120Plus3 - BasinErrorMiles120) / 3) * (j - 117), Single)
                    End Select
                End If
            Next j

        Catch ex As Exception
            TimedAlert("There was an error generated in GetHrlyErrorDeg routine")
        End Try


    End Sub

    ''' <summary>
    ''' Returns the speed in knots between two positions: the distance in nautical miles, by the
    ''' usual hypotenuse approximation with LonToLatRatio at NewLat, divided by HoursInterval and
    ''' rounded. Two points 2 degrees of latitude apart over 6 hours give 120 / 6 = 20. A zero
    ''' interval makes the conversion overflow; the exception is reported and 0 is returned, and the
    ''' caller checks for a positive gap first.
    ''' </summary>
    Private Function GetSpeedBetweenPoints(ByVal NewLat As Single, ByVal NewLon As Single, ByVal OldLat As Single, ByVal OldLon As Single, ByVal HoursInterval As Short) As Short
        ' Given two positions and the hours between them, compute the speed of movement

        Dim LatDif As Single
        Dim LonDifTemp As Single
        Dim DistLatRadians As Single
        Dim DistLatCos As Single
        Dim TempDist As Single
        Dim tempMovement As Short
        Dim TempMiles As Int16
        tempMovement = 0
        Try
            'compute the approximate miles per degree of lon at the center of the two points.
            'Use past Lat for comp if diff lats
            GetLonLatRatio(NewLat)
            LatDif = Math.Abs(OldLat - NewLat)
            LonDifTemp = Math.Abs(OldLon - NewLon) * LonToLatRatio
            If LonDifTemp = 0 Then LonDifTemp = 0.0001
            DistLatRadians = CType(Math.Atan(LatDif / LonDifTemp), Single)
            DistLatCos = CType(Math.Cos(DistLatRadians), Single)
            If DistLatCos <> 0 Then
                TempDist = LonDifTemp / DistLatCos * 60
            End If
            TempMiles = CShort(TempDist / HoursInterval)
            tempMovement = TempMiles

        Catch ex As Exception
            TimedAlert("There was an error generated in GetSpeedBetweenPoints routine")
        End Try
        Return tempMovement

    End Function
    ''' <summary>
    ''' For each hour 0 to 120, turns the 36 bearing radii into edge points for the 64, 50 and 34 kt
    ''' winds, and for the 34 kt radius widened by that hour's BasinHrlyErrorDeg. Each radius in
    ''' nautical miles is divided by 60 to get degrees. Latitude moves by the cosine part and
    ''' longitude by the sine part, times a stretch that grows linearly from 1 at north and south to
    ''' 1/LonToLatRatio at east and west. GetHrlyErrorDeg runs first because the widened ring needs
    ''' it.
    ''' </summary>
    Private Sub GetWindLatLons()
        ' Computes Wind in lat/lon for distributions curves
        Dim j As Short
        Dim i As Short
        Dim K As Short
        Dim LonToLatRatioArray(0 To 36) As Single
        Dim LonToLatRatioArraypart As Single

        'gets Hourly Error Distance in Degrees to be added to r50kt and r34kt
        Call GetHrlyErrorDeg()

        Try
            For j = 0 To 120
                'the latitude to longitude ratio changes depending on the distance
                ' from the equator to the poles.  Therefore, an array is setup
                ' to look up the ratio based on the starting latitude.
                GetLonLatRatio(FcstLat(j))

                LonToLatRatioArraypart = ((1 / LonToLatRatio) - 1) / 9
                LonToLatRatioArray(0) = 1
                LonToLatRatioArray(36) = 1
                LonToLatRatioArray(18) = 1
                For i = 1 To 9
                    LonToLatRatioArray(i) = 1 + i * LonToLatRatioArraypart
                    LonToLatRatioArray(36 - i) = 1 + i * LonToLatRatioArraypart
                    LonToLatRatioArray(18 - i) = 1 + i * LonToLatRatioArraypart
                    LonToLatRatioArray(18 + i) = 1 + i * LonToLatRatioArraypart
                Next i

                '64 Kt Winds
                For K = 1 To 36
                    ' Bearing is K × 10 degrees. At K = 9, with a 120-mile radius and a ratio of
                    ' 0.8, latitude is unchanged and longitude drops by 2 × 1.25 = 2.5.
                    WindEdge64Kt(j, K).Lon = CType(FcstLon(j) - System.Math.Sin(K * 10 * RADIANFACTOR) * (Fcst64Kt(j, K) / 60) * LonToLatRatioArray(K), Single)
                    WindEdge64Kt(j, K).Lat = CType(FcstLat(j) + System.Math.Cos(K * 10 * RADIANFACTOR) * (Fcst64Kt(j, K) / 60), Single)
                Next K

                ' Slot 0 copies slot 36, so each ring starts and ends at north and closes when
                ' drawn.
                WindEdge64Kt(j, 0).Lon = WindEdge64Kt(j, 36).Lon
                WindEdge64Kt(j, 0).Lat = WindEdge64Kt(j, 36).Lat
                '50 Kt Winds
                For K = 1 To 36
                    WindEdge50Kt(j, K).Lon = CType(FcstLon(j) - System.Math.Sin(K * 10 * RADIANFACTOR) * (Fcst50Kt(j, K) / 60) * LonToLatRatioArray(K), Single)
                    WindEdge50Kt(j, K).Lat = CType(FcstLat(j) + System.Math.Cos(K * 10 * RADIANFACTOR) * (Fcst50Kt(j, K) / 60), Single)
                Next K

                WindEdge50Kt(j, 0).Lon = WindEdge50Kt(j, 36).Lon
                WindEdge50Kt(j, 0).Lat = WindEdge50Kt(j, 36).Lat
                '34 Kt Winds
                For K = 1 To 36
                    WindEdge34Kt(j, K).Lon = CType(FcstLon(j) - System.Math.Sin(K * 10 * RADIANFACTOR) * (Fcst34Kt(j, K) / 60) * LonToLatRatioArray(K), Single)
                    WindEdge34Kt(j, K).Lat = CType(FcstLat(j) + System.Math.Cos(K * 10 * RADIANFACTOR) * (Fcst34Kt(j, K) / 60), Single)
                Next K

                WindEdge34Kt(j, 0).Lon = WindEdge34Kt(j, 36).Lon
                WindEdge34Kt(j, 0).Lat = WindEdge34Kt(j, 36).Lat

                '34Kt Error Windage
                For K = 1 To 36
                    ' The error distance is added to the 34 kt radius before the division by 60,
                    ' so both are in the same miles.
                    WindEdgeAvgError34Kt(j, K).Lon = CType(FcstLon(j) - System.Math.Sin(K * 10 * RADIANFACTOR) * ((Fcst34Kt(j, K) + BasinHrlyErrorDeg(j)) / 60) * LonToLatRatioArray(K), Single)
                    WindEdgeAvgError34Kt(j, K).Lat = CType(FcstLat(j) + System.Math.Cos(K * 10 * RADIANFACTOR) * ((Fcst34Kt(j, K) + BasinHrlyErrorDeg(j)) / 60), Single)
                Next K

                WindEdgeAvgError34Kt(j, 0).Lon = WindEdgeAvgError34Kt(j, 36).Lon
                WindEdgeAvgError34Kt(j, 0).Lat = WindEdgeAvgError34Kt(j, 36).Lat

            Next j


        Catch ex As Exception
            TimedAlert("There was an error generated in GetWindLatLons routine")
        End Try
    End Sub
    Public Class GeodeticToCustom
    End Class
End Module
