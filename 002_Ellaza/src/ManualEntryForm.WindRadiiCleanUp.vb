Option Explicit On


Partial Public Class ManualEntryForm
    Inherits HurrevacBaseForm

#Region "Members"

#End Region

#Region "Clean Up"
    ' The DoCleanUp procdure adjusts the hurricane's radii of wind. Preliminary handwork showed that, as the storm moves, the hurricane goes through
    ' some predictable changes. When moving north the northwest quadrant shrinks, when moving northeast the northwest quadrant expands, etc. This procedure performs some
    ' adjustments to the radii of wind to mimic these changes. The primary radial distance can be scaled based on the absolute value of the max wind. When the displayed hurricane
    ' is over 100 knots, the scaling factor (times max wind) is .9, at 50 knots the scaling factor is 1. The rules that define the changes in quadrant size as the storm moves
    ' may have been adopted prior to 1998. The rules for box adjustment are:
    ' If displayed storm moving north, see below table 2.7 for factors, if NE reduce SE quadrant one contour, SW quadrant push up one contour, NW quadrant position and size
    ' remains unchanged
    ' If storm moving between 035 & 070, reduce SE and NW quadrants by one contour
    '   If storm moving between 280 & 315, increase SE and NW quadrants one contour
    '   'Table 2.7  Wind radii multipliers when storm is moving north
    '   'Wind Speed     0-10      35-50    66-100     101-130    131-155  156-190     191-230        231-257    258-275
    '   '(Target)     Knots       Knots      Knots     Knots      Knots    Knots       Knots          Knots      Knots
    'SE quad         1.0          1.0       1.0        .9         .8        .8          .9             1.0        1.0
    'SW quad          .8           .8        .8         .9         .8       .9         1.0             1.0        1.0
    'NW quad          .8           .8         1.0       1.0        .9        .8         .9             .8         .8

    ' In Hurrevac if the storm is moving northeast or east or northwest the hurricane is displayed in a base northward position and then rotated using the clockwise wind rotation method.
    ' The Hurrevac rules for box expansion or retraction when a storm is moving in a non-northward direction are the same as if the storms is moving in a northerly direction ie: if the storm is
    ' moving east the SE and NW quadrants are adjusted up one level.
    ' Keeping in mind that the database of radii of wind is always northward based regardless of displayed direction of movement. The modification of the radii of wind for storms moving north
    ' are done as follows:
    'The radii of wind in the northwest quadrant are expanded and contracted based on table 2.7 with the modification below.
    'Wind field volume multipliers for NW quadrant when storm is moving north or northeast
    'modification for storms moving northeast
    '   'Wind Speed     0-10      35-50    66-100     101-130    131-155  156-190     191-230        231-257    258-275
    '   '(Target)     Knots       Knots      Knots     Knots      Knots    Knots       Knots          Knots      Knots
    'NW quad          .8           .8         1.0       1.0       1.0       1.0        1.0            .8           .8

    ' Expansion of the SE quadrant as outlined in table 2.7 should be capped at 1.0 if the storm is moving northeast.  For other azimuths when the storm is moving northeast (ie
    ' 125 degrees from north ( north is displayed base rotated using the clockwise wind rotation method) should start at .9 and progress to 1.0 as the storm moves a direction where
    ' the radii of wind multiplier transitions from .9 to 1.0.


    'Table 2.8  Wind radii multipliers when storm is moving northeast through east to southeast
    'Wind Speed     0-10      35-50    66-100     101-130    131-155  156-190     191-230        231-257    258-275
    '               Knots      Knots    Knots       Knots      Knots    Knots      Knots          Knots      Knots
    'SE quad         1.0        1.0      1.0         .9         .8       .8          .9             .9         .9
    'SW quad          .8         .8       .8         .9         .8       .8          .8              1         1
    'NW quad          .8         .8       1         1          1        1           1               1         1

    ' Table 2.9 Wind radii multipliers when storm is moving southeast through south to southwest
    'Wind Speed     0-10      35-50    66-100     101-130    131-155  156-190     191-230        231-257    258-275
    '               Knots      Knots    Knots       Knots      Knots    Knots      Knots          Knots      Knots
    'SE quad         .8         .8        .9          .9        .9      .9          1              1          1
    'SW quad          .8        .8         .9          1         1       1           1             1          1
    'NW quad          1         1          1          1         1       .8           .8            .8         .8

    ' Table 2.10 Wind radii multipliers when storm is moving southwest through west-northwest
    'Wind Speed     0-10      35-50    66-100     101-130    131-155  156-190     191-230        231-257    258-275
    '               Knots      Knots    Knots       Knots      Knots    Knots      Knots          Knots      Knots
    'SE quad          .8        .8       .9          1         1        1           1             1          1
    'SW quad           1         1        1          1        .9        .8          .8            .8         .9
    'NW quad          .8        .8       .8         .9       1         1           1            .9         .8

    ' Table 2.11 Wind radii multipliers when storm is moving west-northwest through north-northwest
    'Wind Speed     0-10      35-50    66-100     101-130    131-155  156-190     191-230        231-257    258-275
    '               Knots      Knots    Knots       Knots      Knots    Knots      Knots          Knots      Knots
    'SE quad            1        1       1          1          1        .9          .8             .9         .9
    'SW quad           .8        .8       .9          1          1        1          1              1         1
    'NW quad          .8        .8         1          1         .9       .8          .9           .8         .8
    Private Sub DoCleanUp()
        Dim Change As Single
        Dim BoxInt As Short
        Dim ROCInt As Single
        Dim BoxIndex As Short
        Dim Replacement As Single
        Dim I As Short
        Dim J As Short
        Dim DisplayAzimuth As Short
        Dim Correction As String
        Dim ErrorString As String
        Dim Lat1 As Single
        Dim Lon1 As Single
        Dim Lat2 As Single
        Dim Lon2 As Single

        Correction = ""

        ' Only proceed if permitted

        Dim AllowAccess As Boolean
        GetPermission(AllowAccess)
        If Not AllowAccess Then Exit Sub

        ' This is set before the Try, so it stays True even when the routine leaves early or
        ' fails.
        BoxesFilled = True

        Try

            ' This routine pushes the quadrant data from the boxes into a data storage array and makes sure the data is entered with no leading zeros near the end
            InputBoxesToArray()

            ' Val returns 0 for text that does not start with a number, so a blank wind gives
            ' 1005. Any value outside the listed bands, including winds above 150, gets 894.
            Select Case Val(MaxWindBox(0))

                Case 0 To 34
                    PressBox = "1005"
                Case 35 To 40
                    PressBox = "1000"
                Case 41 To 45
                    PressBox = "993"
                Case 46 To 50
                    PressBox = "987"
                Case 51 To 55
                    PressBox = "982"
                Case 56 To 60
                    PressBox = "975"
                Case 61 To 65
                    PressBox = "968"
                Case 66 To 70
                    PressBox = "962"
                Case 71 To 75
                    PressBox = "959"
                Case 76 To 80
                    PressBox = "955"
                Case 81 To 85
                    PressBox = "950"
                Case 86 To 90
                    PressBox = "945"
                Case 91 To 95
                    PressBox = "940"
                Case 96 To 100
                    PressBox = "936"
                Case 101 To 105
                    PressBox = "932"
                Case 106 To 110
                    PressBox = "928"
                Case 111 To 115
                    PressBox = "923"
                Case 116 To 120
                    PressBox = "918"
                Case 121 To 125
                    PressBox = "914"
                Case 126 To 130
                    PressBox = "910"
                Case 131 To 135
                    PressBox = "906"
                Case 136 To 140
                    PressBox = "902"
                Case 141 To 145
                    PressBox = "898"
                Case 146 To 150
                    PressBox = "894"
                Case Else
                    PressBox = "894"
            End Select

            ' Every pressure in the table has at most four characters, so this keeps the whole
            ' value. For example, "993" stays three characters.
            CurrentPress.Text = Strings.Right(PressBox, 4)   'enter new pressure

            'OrigWindRangeMultiplier is used in GetWindMultiplier in a fanciful way - note the storm multiplier is set in each sectorion
            If Val(MaxWindBox(0)) > 0 Then OrigWindRangeMultiplier = Val(Range34Box(0)) / Val(MaxWindBox(0))

            ' GetWindMultiplier overwrites these for every azimuth from 0 to 360. This reset only
            ' decides what is used when the azimuth falls outside that span.
            SEWindRangeMultiplier = 1.0# : SWWindRangeMultiplier = 1.0# : NWWindRangeMultiplier = 1.0#

            'for first 34 knot contour
            For BoxIndex = 0 To 5
                Lat1 = Single.Parse(LatBox(BoxIndex), System.Globalization.CultureInfo.InvariantCulture)
                Lon1 = Single.Parse(LonBox(BoxIndex), System.Globalization.CultureInfo.InvariantCulture)
                ' Reading row BoxIndex + 1 means LatBox and LonBox need at least seven entries. A
                ' blank or non-numeric entry makes the parse throw, which lands in the Catch below.
                Lat2 = Single.Parse(LatBox(BoxIndex + 1), System.Globalization.CultureInfo.InvariantCulture)
                Lon2 = Single.Parse(LonBox(BoxIndex + 1), System.Globalization.CultureInfo.InvariantCulture)

                ' first get the directional angle the storm is moving
                ComputeAzimuth(Lat1, Lon1, Lat2, Lon2, DisplayAzimuth, Correction)
                'adjust the wind multipliers to represent the directional angle
                GetWindMultiplier(DisplayAzimuth)

                ' pass azimuth to a sub to create four multipliers
                I = 0

                ' then change all four quadrants in sequential sets of 3 boxes for each of the 4 contour levels
                ' for 4 contours adjust boxes indexes bindex, bindex+6, bindex +12, bindex+18
                ' in each case replacing the displayed box value with the result of thecalculations

                For J = 0 To 18 Step 6   'move 6 boxes to next sector(assumes four sectors)
                    ' The range arrays hold four groups of six rows: indexes 0 to 5, 6 to 11, 12
                    ' to 17 and 18 to 23. Each array needs at least 24 entries.
                    BoxInt = BoxIndex + J
                    I = I + 1

                    ' Only row 0 of the first group must have a 34 knot range; other rows may be
                    ' blank. Leaving here skips ArrayToInputBoxes, but the pressure set above has
                    ' already been written.
                    If BoxIndex = 0 And I = 1 Then 'do this test when set to box0 and sector SE
                        If Val(Range34Box(BoxInt)) = 0 Then
                            MsgBox("must be a 34kt range in first row")
                            Exit Sub
                        End If
                    End If

                    If I = 1 Then  'test against case value in modified displayed advisory index
                        ' now calculate the revised displayed advisory - first level revised cardinal point which is number of miles for the quadrant from center
                        Change = Val(MaxWindBox(BoxIndex)) * WindRangeMultiplier
                        ' Rows below 35 knots get a zero radius in every group, because the later
                        ' groups scale this value.
                        If Val(MaxWindBox(BoxIndex)) < 35 Then Change = 0
                        Replacement = Change
                        GetToNearest5(Replacement, ROCInt)
                        Range34Box(BoxInt) = Trim(Str(ROCInt))
                    End If

                    If I = 2 Then  'here case two is not sector specific
                        ' The quadrant groups scale Replacement, the base worked out for the same
                        ' row in the first group. This is why J must visit the first group before
                        ' the other three. For example, 135 times an NW factor of 0.8 gives 108
                        ' before rounding.
                        Change = Replacement * SEWindRangeMultiplier
                        GetToNearest5(Change, ROCInt)
                        Range34Box(BoxInt) = Trim(Str(ROCInt))
                    End If
                    If I = 3 Then
                        Change = Replacement * SWWindRangeMultiplier
                        GetToNearest5(Change, ROCInt)
                        Range34Box(BoxInt) = Trim(Str(ROCInt))
                    End If
                    If I = 4 Then
                        Change = Replacement * NWWindRangeMultiplier
                        GetToNearest5(Change, ROCInt)
                        Range34Box(BoxInt) = Trim(Str(ROCInt))
                    End If
                Next J
            Next BoxIndex
            ' do 50kt contour
            For BoxIndex = 0 To 5
                Lat1 = Single.Parse(LatBox(BoxIndex), System.Globalization.CultureInfo.InvariantCulture)
                Lon1 = Single.Parse(LonBox(BoxIndex), System.Globalization.CultureInfo.InvariantCulture)
                Lat2 = Single.Parse(LatBox(BoxIndex + 1), System.Globalization.CultureInfo.InvariantCulture)
                Lon2 = Single.Parse(LonBox(BoxIndex + 1), System.Globalization.CultureInfo.InvariantCulture)
                ' first get the directional angle the storm is moving
                ComputeAzimuth(Lat1, Lon1, Lat2, Lon2, DisplayAzimuth, Correction)
                'adjust the wind multipliers to represent the directional angle
                'Note this sub sets the 4 multipliers used in the appropriate sequence below
                GetWindMultiplier(DisplayAzimuth)
                ' pass azimuth to a sub to create four multipliers
                I = 0
                ' then change all four quadrants
                For J = 0 To 18 Step 6   'move 6 boxes to next sector
                    BoxInt = BoxIndex + J
                    I = I + 1
                    If I = 1 Then  'test against case value in modified displayed advisory index
                        ' now calculate the revised displayed advisory - first level revised cardinal point which is number of miles for the quadrant from center
                        Change = Val(MaxWindBox(BoxIndex)) * WindRangeMultiplier * 0.4
                        ' Rows below 50 knots get a zero 50 knot radius in all four groups.
                        If Val(MaxWindBox(BoxIndex)) < 50 Then Change = 0
                        Replacement = Change
                        GetToNearest5(Replacement, ROCInt)
                        Range50Box(BoxInt) = Trim(Str(ROCInt))
                    End If
                    If I = 2 Then  'here case two is not sector specific
                        Change = Replacement * SEWindRangeMultiplier
                        GetToNearest5(Change, ROCInt)
                        Range50Box(BoxInt) = Trim(Str(ROCInt))
                    End If
                    If I = 3 Then
                        Change = Replacement * SWWindRangeMultiplier
                        GetToNearest5(Change, ROCInt)
                        Range50Box(BoxInt) = Trim(Str(ROCInt))
                    End If
                    If I = 4 Then

                        Change = Replacement * NWWindRangeMultiplier
                        GetToNearest5(Change, ROCInt)
                        Range50Box(BoxInt) = Trim(Str(ROCInt))
                    End If
                Next J
            Next BoxIndex

            ' do 64kt contour
            For BoxIndex = 0 To 5
                Lat1 = Single.Parse(LatBox(BoxIndex), System.Globalization.CultureInfo.InvariantCulture)
                Lon1 = Single.Parse(LonBox(BoxIndex), System.Globalization.CultureInfo.InvariantCulture)
                Lat2 = Single.Parse(LatBox(BoxIndex + 1), System.Globalization.CultureInfo.InvariantCulture)
                Lon2 = Single.Parse(LonBox(BoxIndex + 1), System.Globalization.CultureInfo.InvariantCulture)
                ' first get the directional angle the storm is moving
                ComputeAzimuth(Lat1, Lon1, Lat2, Lon2, DisplayAzimuth, Correction)
                'adjust the wind multipliers to represent the directional angle
                GetWindMultiplier(DisplayAzimuth)
                ' pass azimuth to a sub to create four multipliers
                I = 0
                ' then change all four quadrants
                For J = 0 To 18 Step 6   'move 6 boxes to next sector
                    BoxInt = BoxIndex + J
                    I = I + 1
                    If I = 1 Then  'test against case value in modified displayed advisory index
                        ' now calculate the revised displayed advisory - first level revised cardinal point which is number of miles for the quadrant from center
                        Change = Val(MaxWindBox(BoxIndex)) * WindRangeMultiplier * 0.15
                        ' Rows below 65 knots get a zero 64 knot radius in all four groups.
                        If Val(MaxWindBox(BoxIndex)) < 65 Then Change = 0
                        Replacement = Change
                        GetToNearest5(Replacement, ROCInt)
                        Range64Box(BoxInt) = Trim(Str(ROCInt))
                    End If
                    If I = 2 Then  'here case two is not sector specific
                        Change = Replacement * SEWindRangeMultiplier
                        GetToNearest5(Change, ROCInt)
                        Range64Box(BoxInt) = Trim(Str(ROCInt))
                    End If
                    If I = 3 Then
                        Change = Replacement * SWWindRangeMultiplier
                        GetToNearest5(Change, ROCInt)
                        Range64Box(BoxInt) = Trim(Str(ROCInt))
                    End If
                    If I = 4 Then
                        Change = Replacement * NWWindRangeMultiplier
                        GetToNearest5(Change, ROCInt)
                        Range64Box(BoxInt) = Trim(Str(ROCInt))
                    End If

                Next J
            Next BoxIndex

            ' This is reached only when every contour finished. After an exception the arrays may
            ' be partly changed, but the boxes are not refreshed.
            ArrayToInputBoxes()

        Catch eOld As System.Exception
            ' Every failure, including a bad coordinate or a short array, shows this one message
            ' and leaves the boxes as they were.
            ErrorString = "error in DoCleanUp"
            MsgBox(ErrorString)
        End Try
    End Sub
#End Region

#Region "GetWindMultiplier"
    ''' <summary>
    ''' Any azimuth outside 0 to 360 matches no case, so all four multipliers keep their values from
    ''' the previous call. The values depend only on the azimuth, and wind speed plays no part here.
    ''' </summary>
    Private Sub GetWindMultiplier(ByVal Azimuth As Short)
        '************************************************************************************
        ' Derived from the Tables above  this procedure determines the adjustments to
        ' the radii wind contours.  This storm displaced contour expansion type of
        ' model is valid from a range from 0 to 275 knot winds.
        ' NOte: Storm moving north sets the baseline expansion factors.
        ' What results is the average value of the range multipliers.
        '************************************************************************************
        Select Case Azimuth
            Case 0 To 10, 350 To 360
                ' WindRangeMultiplier is always a scaled copy of OrigWindRangeMultiplier, so that
                ' value must be set before this runs. For example, with an original of 1.5 an
                ' azimuth of 45 gives 1.35.
                WindRangeMultiplier = OrigWindRangeMultiplier * 1
                SEWindRangeMultiplier = 1
                SWWindRangeMultiplier = 0.8
                NWWindRangeMultiplier = 0.8
            Case 11 To 30
                WindRangeMultiplier = OrigWindRangeMultiplier * 0.9
                SEWindRangeMultiplier = 1
                SWWindRangeMultiplier = 0.8
                NWWindRangeMultiplier = 0.8
            Case 31 To 60
                WindRangeMultiplier = OrigWindRangeMultiplier * 0.9
                SEWindRangeMultiplier = 1
                SWWindRangeMultiplier = 1
                NWWindRangeMultiplier = 0.8
            Case 61 To 80
                WindRangeMultiplier = OrigWindRangeMultiplier * 0.8
                SEWindRangeMultiplier = 1
                SWWindRangeMultiplier = 1
                NWWindRangeMultiplier = 0.8
            Case 81 To 100
                WindRangeMultiplier = OrigWindRangeMultiplier * 0.8
                SEWindRangeMultiplier = 1
                SWWindRangeMultiplier = 1
                NWWindRangeMultiplier = 0.8
            Case 101 To 120
                WindRangeMultiplier = OrigWindRangeMultiplier * 0.7
                SEWindRangeMultiplier = 0.9
                SWWindRangeMultiplier = 1
                NWWindRangeMultiplier = 0.8
            Case 121 To 150
                WindRangeMultiplier = OrigWindRangeMultiplier * 0.7
                SEWindRangeMultiplier = 0.9
                SWWindRangeMultiplier = 1
                NWWindRangeMultiplier = 0.8
            Case 151 To 170
                WindRangeMultiplier = OrigWindRangeMultiplier * 0.7
                SEWindRangeMultiplier = 0.8
                SWWindRangeMultiplier = 0.9
                NWWindRangeMultiplier = 0.9
            Case 171 To 190
                WindRangeMultiplier = OrigWindRangeMultiplier * 0.8
                SEWindRangeMultiplier = 0.8
                SWWindRangeMultiplier = 1
                NWWindRangeMultiplier = 1
            Case 191 To 210
                WindRangeMultiplier = OrigWindRangeMultiplier * 0.8
                SEWindRangeMultiplier = 0.8
                SWWindRangeMultiplier = 1
                NWWindRangeMultiplier = 1
            Case 211 To 240
                WindRangeMultiplier = OrigWindRangeMultiplier * 0.9
                SEWindRangeMultiplier = 0.9
                SWWindRangeMultiplier = 0.9
                NWWindRangeMultiplier = 1
            Case 241 To 260
                WindRangeMultiplier = OrigWindRangeMultiplier * 1
                SEWindRangeMultiplier = 0.9
                SWWindRangeMultiplier = 0.8
                NWWindRangeMultiplier = 1
            Case 261 To 280
                WindRangeMultiplier = OrigWindRangeMultiplier * 1
                SEWindRangeMultiplier = 0.8
                SWWindRangeMultiplier = 0.8
                NWWindRangeMultiplier = 1
            Case 281 To 300
                WindRangeMultiplier = OrigWindRangeMultiplier * 1
                SEWindRangeMultiplier = 0.9
                SWWindRangeMultiplier = 0.8
                NWWindRangeMultiplier = 0.9
            Case 301 To 330
                WindRangeMultiplier = OrigWindRangeMultiplier * 1
                SEWindRangeMultiplier = 1
                SWWindRangeMultiplier = 0.8
                NWWindRangeMultiplier = 0.9
            Case 331 To 349
                WindRangeMultiplier = OrigWindRangeMultiplier * 1
                SEWindRangeMultiplier = 1
                SWWindRangeMultiplier = 0.8
                NWWindRangeMultiplier = 0.8
        End Select

    End Sub
#End Region

#Region "GetGust"
    ''' <summary>
    ''' The gust is the 5 knot level from 5 to 190 nearest to 1.2 times the sustained wind.
    ''' </summary>
    Private Sub GetGust(ByVal wind As Single, ByRef Replacement As String)
        ' Use rule of thumb that each 20% of a storm has one gust level
        ' determine the gust level nearest 20% above max wind
        Dim BestFitGust As Short
        Dim TwentyPercent As Single
        Dim GustLevel As Short
        Dim Delta As Single
        Dim Closest As Short
        ' Closest is a Short, so each Delta is rounded as it is stored. With 5 knot steps this
        ' still picks the nearest level, and the strict less-than keeps the lower level on a tie.
        ' For example, 85 knots gives 102, and 100 wins over 105.
        TwentyPercent = wind * 1.2
        ' If no level lies within 100 knots of the target, BestFitGust keeps its default 0. A wind
        ' of 250 gives 300, which is 110 from 190, so the result is 0.
        Closest = 100
        For GustLevel = 5 To 190 Step 5

            Delta = System.Math.Abs(GustLevel - TwentyPercent)
            If Delta < Closest Then
                Closest = Delta
                BestFitGust = GustLevel
            End If
        Next GustLevel
        ' convert gust value to a string, if less than 3 characters pad with leading spaces
        Replacement = Strings.Right("   " & Str(BestFitGust), 3)
    End Sub
#End Region

End Class
