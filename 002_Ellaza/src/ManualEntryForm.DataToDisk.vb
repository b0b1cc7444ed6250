Option Explicit On

Imports System.Math
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Grouping
Imports Syncfusion.Drawing
Imports Syncfusion.Windows.Forms.GridHelperClasses
Imports System.Windows.Forms.DataVisualization.Charting
Imports MapSuite = ThinkGeo.MapSuite
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Partial Public Class ManualEntryForm
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Writes the storm name on one line, then one fixed-layout line for each record from 1 to
    ''' CurrentStormTotalRecords. The records in AdvisoryTemp are changed in place along the way:
    ''' status, longitudes, speed and negative wind probabilities. Any exception closes the files
    ''' and passes the exception on to the caller, so a partly written file can be left behind.
    ''' </summary>
    Public Sub WriteCurrentDataToDisk(ByVal WriteFil As String)
        Dim tempval1 As Single
        Dim tempval2 As Single
        Dim EnvPressIndicator As Short
        Dim KeepEnvPress As Short
        Dim LineData As String
        Dim Loc As Short
        Dim ProbStatus As Short
        Dim BasinNum As Short
        Dim i As Short
        Dim k, l As Short

        Try

            Dim ProbFileName As String
            Dim WindProbString As String
            Dim WindProbLoc As Short

            '** If the person was looking at an Alternate Advisory Track for this
            '** storm, remove it and reset the previous advisory record.

            If AlternateTrackOn = True Then

                ' The original track is put back first so that the records written are the
                ' original advisories and not the alternate track.
                RestoreOriginalTrack()
                '------------------------------
                PreviousAdvyRecord = 0
                '------------------------------
                AlternateTrackOn = False

            End If

            '---------------------
            '** Get the Prob Locs
            '---------------------
            GetWindProbLocations()

            ProbFileName = WriteFil
            ' File number 1 is hard-coded. FileOpen raises an error if number 1 is already open,
            ' and the Catch then leaves without writing.
            FileOpen(1, ProbFileName, OpenMode.Output)

            ' Records are indexed from 1.
            PrintLine(1, AdvisoryTemp(1).StormName)

            For i = 1 To CurrentStormTotalRecords
                ' The tests run in order and each later one overwrites the one before. For
                ' example, 70 becomes 5 and then 6. Basins other than 4 and 5 keep the status that
                ' was entered.
                If DefaultBasin = StormBasin.WestPac Then
                    If AdvisoryTemp(i).InitMaxWind < 34 Then AdvisoryTemp(i).StatusOfStorm = 4
                    If AdvisoryTemp(i).InitMaxWind >= 34 Then AdvisoryTemp(i).StatusOfStorm = 5
                    If AdvisoryTemp(i).InitMaxWind >= 64 Then AdvisoryTemp(i).StatusOfStorm = 6
                End If
                If DefaultBasin = StormBasin.SouthPac Then
                    If AdvisoryTemp(i).InitMaxWind < 34 Then AdvisoryTemp(i).StatusOfStorm = 7
                    If AdvisoryTemp(i).InitMaxWind >= 34 Then AdvisoryTemp(i).StatusOfStorm = 8
                    If AdvisoryTemp(i).InitMaxWind >= 64 Then AdvisoryTemp(i).StatusOfStorm = 9
                End If

                With AdvisoryTemp(i)

                    If (DefaultBasin = StormBasin.WestPac) Or (DefaultBasin = StormBasin.SouthPac) Then

                        ' For basins 4 and 5, a point whose flag is False is stored as 360 minus
                        ' its longitude, so 80 is written as 280. The record itself is changed.
                        If AdvisoryTemp(i).EastOrWestLon(0) = False Then .InitLon = 360 - .InitLon
                        If AdvisoryTemp(i).EastOrWestLon(1) = False Then .F12HrLon = 360 - .F12HrLon
                        If AdvisoryTemp(i).EastOrWestLon(2) = False Then .F24HrLon = 360 - .F24HrLon
                        If AdvisoryTemp(i).EastOrWestLon(3) = False Then .F36HrLon = 360 - .F36HrLon
                        If AdvisoryTemp(i).EastOrWestLon(4) = False Then .F48HrLon = 360 - .F48HrLon
                        If AdvisoryTemp(i).EastOrWestLon(5) = False Then .F72HrLon = 360 - .F72HrLon
                        If AdvisoryTemp(i).EastOrWestLon(6) = False Then .F96HrLon = 360 - .F96HrLon
                        If AdvisoryTemp(i).EastOrWestLon(7) = False Then .F120HrLon = 360 - .F120HrLon

                    End If

                    ' Basin 3 uses the opposite test: points flagged True are converted.
                    If DefaultBasin = StormBasin.CentPac Then
                        ' No need to make West longitudes East for Central Pac
                        ' since the read routine does not convert all East longitudes to West
                        If AdvisoryTemp(i).EastOrWestLon(0) = True Then .InitLon = 360 - .InitLon
                        If AdvisoryTemp(i).EastOrWestLon(1) = True Then .F12HrLon = 360 - .F12HrLon
                        If AdvisoryTemp(i).EastOrWestLon(2) = True Then .F24HrLon = 360 - .F24HrLon
                        If AdvisoryTemp(i).EastOrWestLon(3) = True Then .F36HrLon = 360 - .F36HrLon
                        If AdvisoryTemp(i).EastOrWestLon(4) = True Then .F48HrLon = 360 - .F48HrLon
                        If AdvisoryTemp(i).EastOrWestLon(5) = True Then .F72HrLon = 360 - .F72HrLon
                        If AdvisoryTemp(i).EastOrWestLon(6) = True Then .F96HrLon = 360 - .F96HrLon
                        If AdvisoryTemp(i).EastOrWestLon(7) = True Then .F120HrLon = 360 - .F120HrLon

                    End If


                    '** Turn the values into Printable Characters
                    '**  All the single digits Numerals are converted by using a
                    '**  32 offset.  This gives
                    '** spaces for byte 0 and all the printable
                    '** characters for the rest of the values.  The Chr function
                    '** returns a character for the decimal value in the parentheses.
                    '** Wimdspeeds can't be converted using this method because they are
                    '** three digit numbers.  They must be converted by breaking them
                    '** into two digits, a two digit number, and a single digit number.
                    '** Using the 32 offset ensures that the largest number expressed
                    '** is still printable.  If an even larger number is possible,
                    '** a larger offset number can be used with out confusing the
                    '** printable 126 characters with the extremely low valued
                    '** unprintable characters.

                    '** Type of Advisory
                    LineData = Chr(32 + .AdvyType)

                    LineData &= Chr(.AdvyNumber + 32)

                    'StatOfSt eventually becomes storm status for upcoming version 3 storms. No env press for type 4 advs
                    LineData &= Chr(.StatusOfStorm + 32)

                    LineData &= Chr(.AdvyMonth + 32)

                    LineData &= Chr(.AdvyDate + 32)

                    LineData &= Chr(.AdvyTimeZ + 32)

                    '** NOTE FOR FUTURE: IF VERSION 6 ENCOUNTERED, CHECK FOR A 1000 IN THE
                    '** ENVIRONMENTAL PRESSURE, SUBTRACT 1000, AND SET THE INDICATOR = 4

                    Select Case .AdvyPress
                        ' The pressure is split into an indicator and a remainder so each fits in
                        ' one character. For example, 985 gives 9 and 85, and 1012 gives 10 and
                        ' 12. Remainders above 100 are cut to 100. A pressure below 800, such as 0
                        ' for unknown, gives 0 for both values.
                        Case 800 To 899
                            EnvPressIndicator = 8
                            KeepEnvPress = .AdvyPress - 800
                        Case 900 To 999
                            EnvPressIndicator = 9
                            KeepEnvPress = .AdvyPress - 900
                        Case Is >= 1000
                            EnvPressIndicator = 10
                            KeepEnvPress = .AdvyPress - 1000
                            If KeepEnvPress > 100 Then KeepEnvPress = 100
                        Case Else
                            EnvPressIndicator = 0
                            KeepEnvPress = 0
                    End Select

                    'eliminate negative sign on lat/lon to keep from messing up write package.
                    .InitLon = Abs(.InitLon)
                    .F12HrLon = Abs(.F12HrLon)
                    .F24HrLon = Abs(.F24HrLon)
                    .F36HrLon = Abs(.F36HrLon)
                    .F48HrLon = Abs(.F48HrLon)
                    .F72HrLon = Abs(.F72HrLon)
                    .F96HrLon = Abs(.F96HrLon)
                    .F120HrLon = Abs(.F120HrLon)


                    '** IF VERSION 6 ENCOUNTERED, FIRST PLACE THE INDICATOR IN CHR( 6 THROUGH
                    '** 9 ), THEN PLACE KEEPENVPRESS IN CHR( 10 )


                    LineData &= Chr(EnvPressIndicator + 32)
                    ' These two characters are the 7th and 8th on the line. The six header
                    ' characters come before them.
                    LineData &= Chr(KeepEnvPress + 32)


                    tempval1 = Abs(.InitLat)
                    LineData &= Chr(.InitMaxWind + 32)
                    ' Latitude and longitude each take two characters: whole degrees, then
                    ' hundredths. For example, 25.37 gives Chr(57) and Chr(69). The hundredths are
                    ' rounded to a whole number when passed to Chr.
                    LineData &= Chr(Int(tempval1) + 32)
                    LineData &= Chr(((tempval1 - Int(tempval1)) * 100) + 32)
                    LineData &= Chr(Int(.InitLon) + 32)
                    LineData &= Chr(((.InitLon - Int(.InitLon)) * 100) + 32)

                    ' Each radius is stored in steps of 5, and any remainder is dropped. Both 45
                    ' and 47 give 9, which is Chr(41).
                    LineData &= Chr(.Init64NE \ 5 + 32)

                    LineData &= Chr(.Init64SE \ 5 + 32)

                    LineData &= Chr(.Init64SW \ 5 + 32)

                    LineData &= Chr(.Init64NW \ 5 + 32)

                    LineData &= Chr(.Init50NE \ 5 + 32)

                    LineData &= Chr(.Init50SE \ 5 + 32)

                    LineData &= Chr(.Init50SW \ 5 + 32)

                    LineData &= Chr(.Init50NW \ 5 + 32)

                    LineData &= Chr(.Init34NE \ 5 + 32)

                    LineData &= Chr(.Init34SE \ 5 + 32)

                    LineData &= Chr(.Init34SW \ 5 + 32)

                    LineData &= Chr(.Init34NW \ 5 + 32)

                    tempval1 = Abs(.F12HrLat)
                    LineData &= Chr(.F12HrMaxWind + 32)
                    LineData &= Chr(Int(tempval1) + 32)
                    LineData &= Chr(((tempval1 - Int(tempval1)) * 100) + 32)
                    LineData &= Chr(Int(.F12HrLon) + 32)
                    LineData &= Chr(((.F12HrLon - Int(.F12HrLon)) * 100) + 32)


                    LineData &= Chr(.F12Hr64NE \ 5 + 32)

                    LineData &= Chr(.F12Hr64SE \ 5 + 32)

                    LineData &= Chr(.F12Hr64SW \ 5 + 32)

                    LineData &= Chr(.F12Hr64NW \ 5 + 32)

                    LineData &= Chr(.F12Hr50NE \ 5 + 32)

                    LineData &= Chr(.F12Hr50SE \ 5 + 32)

                    LineData &= Chr(.F12Hr50SW \ 5 + 32)

                    LineData &= Chr(.F12Hr50NW \ 5 + 32)

                    LineData &= Chr(.F12Hr34NE \ 5 + 32)

                    LineData &= Chr(.F12Hr34SE \ 5 + 32)

                    LineData &= Chr(.F12Hr34SW \ 5 + 32)

                    LineData &= Chr(.F12Hr34NW \ 5 + 32)
                    tempval2 = Abs(.F24HrLat)


                    LineData &= Chr(.F24HrMaxWind + 32)
                    LineData &= Chr(Int(tempval2) + 32)
                    LineData &= Chr(((tempval2 - Int(tempval2)) * 100) + 32)
                    LineData &= Chr(Int(.F24HrLon) + 32)
                    LineData &= Chr(((.F24HrLon - Int(.F24HrLon)) * 100) + 32)


                    LineData &= Chr(.F24Hr64NE \ 5 + 32)

                    LineData &= Chr(.F24Hr64SE \ 5 + 32)

                    LineData &= Chr(.F24Hr64SW \ 5 + 32)

                    LineData &= Chr(.F24Hr64NW \ 5 + 32)

                    LineData &= Chr(.F24Hr50NE \ 5 + 32)

                    LineData &= Chr(.F24Hr50SE \ 5 + 32)

                    LineData &= Chr(.F24Hr50SW \ 5 + 32)

                    LineData &= Chr(.F24Hr50NW \ 5 + 32)

                    LineData &= Chr(.F24Hr34NE \ 5 + 32)

                    LineData &= Chr(.F24Hr34SE \ 5 + 32)

                    LineData &= Chr(.F24Hr34SW \ 5 + 32)

                    LineData &= Chr(.F24Hr34NW \ 5 + 32)

                    tempval1 = Abs(.F36HrLat)
                    LineData &= Chr(.F36HrMaxWind + 32)
                    LineData &= Chr(Int(tempval1) + 32)
                    LineData &= Chr(((tempval1 - Int(tempval1)) * 100) + 32)
                    LineData &= Chr(Int(.F36HrLon) + 32)
                    LineData &= Chr(((.F36HrLon - Int(.F36HrLon)) * 100) + 32)

                    LineData &= Chr(.F36Hr64NE \ 5 + 32)

                    LineData &= Chr(.F36Hr64SE \ 5 + 32)

                    LineData &= Chr(.F36Hr64SW \ 5 + 32)

                    LineData &= Chr(.F36Hr64NW \ 5 + 32)

                    LineData &= Chr(.F36Hr50NE \ 5 + 32)

                    LineData &= Chr(.F36Hr50SE \ 5 + 32)

                    LineData &= Chr(.F36Hr50SW \ 5 + 32)

                    LineData &= Chr(.F36Hr50NW \ 5 + 32)

                    LineData &= Chr(.F36Hr34NE \ 5 + 32)

                    LineData &= Chr(.F36Hr34SE \ 5 + 32)

                    LineData &= Chr(.F36Hr34SW \ 5 + 32)

                    LineData &= Chr(.F36Hr34NW \ 5 + 32)

                    tempval1 = Abs(.F48HrLat)
                    LineData &= Chr(.F48HrMaxWind + 32)
                    LineData &= Chr(Int(tempval1) + 32)
                    LineData &= Chr(((tempval1 - Int(tempval1)) * 100) + 32)
                    LineData &= Chr(Int(.F48HrLon) + 32)
                    LineData &= Chr(((.F48HrLon - Int(.F48HrLon)) * 100) + 32)

                    LineData &= Chr(.F48Hr64NE \ 5 + 32)

                    LineData &= Chr(.F48Hr64SE \ 5 + 32)

                    LineData &= Chr(.F48Hr64SW \ 5 + 32)

                    LineData &= Chr(.F48Hr64NW \ 5 + 32)

                    LineData &= Chr(.F48Hr50NE \ 5 + 32)

                    LineData &= Chr(.F48Hr50SE \ 5 + 32)

                    LineData &= Chr(.F48Hr50SW \ 5 + 32)

                    LineData &= Chr(.F48Hr50NW \ 5 + 32)

                    LineData &= Chr(.F48Hr34NE \ 5 + 32)

                    LineData &= Chr(.F48Hr34SE \ 5 + 32)

                    LineData &= Chr(.F48Hr34SW \ 5 + 32)

                    LineData &= Chr(.F48Hr34NW \ 5 + 32)

                    tempval1 = Abs(.F72HrLat)
                    LineData &= Chr(.F72HrMaxWind + 32)
                    LineData &= Chr(Int(tempval1) + 32)
                    LineData &= Chr(((tempval1 - Int(tempval1)) * 100) + 32)
                    LineData &= Chr(Int(.F72HrLon) + 32)
                    LineData &= Chr(((.F72HrLon - Int(.F72HrLon)) * 100) + 32)

                    LineData &= Chr(.F72Hr64NE \ 5 + 32)

                    LineData &= Chr(.F72Hr64SE \ 5 + 32)

                    LineData &= Chr(.F72Hr64SW \ 5 + 32)

                    LineData &= Chr(.F72Hr64NW \ 5 + 32)

                    LineData &= Chr(.F72Hr50NE \ 5 + 32)

                    LineData &= Chr(.F72Hr50SE \ 5 + 32)

                    LineData &= Chr(.F72Hr50SW \ 5 + 32)

                    LineData &= Chr(.F72Hr50NW \ 5 + 32)

                    LineData &= Chr(.F72Hr34NE \ 5 + 32)

                    LineData &= Chr(.F72Hr34SE \ 5 + 32)

                    LineData &= Chr(.F72Hr34SW \ 5 + 32)

                    LineData &= Chr(.F72Hr34NW \ 5 + 32)

                    '** Enter loop for North Atlantic basin, Human impact threat

                    For k = 1 To 63 Step 1

                        ' The 63 probability values take one character each. Any reader depends on
                        ' the exact count and position.
                        LineData &= Chr(.Probability(k) + 32)

                    Next k

                    '** Place each watch/warning on one record with the time in days from T0
                    '** until the watch/warning is either discontinued or expires.


                    For l = 0 To 10 Step 1

                        ' There are 11 watch/warning slots, numbered 0 to 10, with three
                        ' characters each, for 33 characters in all.
                        LineData &= Chr(.WatchWarnType(l) + 32)

                        LineData &= Chr(.FromLoc(l) + 32)

                        LineData &= Chr(.ToLoc(l) + 32)

                    Next l

                    '** Basin number for probability lines

                    For l = 0 To 10 Step 1

                        LineData &= Chr(.Basin(l) + 32)

                    Next l


                    ' The 96 h and 120 h blocks come after the probability, watch/warning and
                    ' basin fields, not after the 72 h block. Keep this order as it is.
                    tempval1 = Abs(.F96HrLat)

                    LineData &= Chr(.F96HrMaxWind + 32)

                    LineData &= Chr(Int(tempval1) + 32)

                    LineData &= Chr(((tempval1 - Int(tempval1)) * 100) + 32)

                    LineData &= Chr(Int(.F96HrLon) + 32)

                    LineData &= Chr(((.F96HrLon - Int(.F96HrLon)) * 100) + 32)

                    LineData &= Chr(.F96Hr64NE \ 5 + 32)

                    LineData &= Chr(.F96Hr64SE \ 5 + 32)

                    LineData &= Chr(.F96Hr64SW \ 5 + 32)

                    LineData &= Chr(.F96Hr64NW \ 5 + 32)

                    LineData &= Chr(.F96Hr50NE \ 5 + 32)

                    LineData &= Chr(.F96Hr50SE \ 5 + 32)

                    LineData &= Chr(.F96Hr50SW \ 5 + 32)

                    LineData &= Chr(.F96Hr50NW \ 5 + 32)

                    LineData &= Chr(.F96Hr34NE \ 5 + 32)

                    LineData &= Chr(.F96Hr34SE \ 5 + 32)

                    LineData &= Chr(.F96Hr34SW \ 5 + 32)

                    LineData &= Chr(.F96Hr34NW \ 5 + 32)

                    tempval2 = Abs(.F120HrLat)

                    LineData &= Chr(.F120HrMaxWind + 32)

                    LineData &= Chr(Int(tempval2) + 32)

                    LineData &= Chr(((tempval2 - Int(tempval2)) * 100) + 32)

                    LineData &= Chr(Int(.F120HrLon) + 32)

                    LineData &= Chr(((.F120HrLon - Int(.F120HrLon)) * 100) + 32)

                    LineData &= Chr(.F120Hr64NE \ 5 + 32)

                    LineData &= Chr(.F120Hr64SE \ 5 + 32)

                    LineData &= Chr(.F120Hr64SW \ 5 + 32)

                    LineData &= Chr(.F120Hr64NW \ 5 + 32)

                    LineData &= Chr(.F120Hr50NE \ 5 + 32)

                    LineData &= Chr(.F120Hr50SE \ 5 + 32)

                    LineData &= Chr(.F120Hr50SW \ 5 + 32)

                    LineData &= Chr(.F120Hr50NW \ 5 + 32)

                    LineData &= Chr(.F120Hr34NE \ 5 + 32)

                    LineData &= Chr(.F120Hr34SE \ 5 + 32)

                    LineData &= Chr(.F120Hr34SW \ 5 + 32)

                    LineData &= Chr(.F120Hr34NW \ 5 + 32)


                    'short adv direction divided by 10 plus 32
                    LineData &= Chr(.AdvyDirection \ 10 + 32)
                    ' In exercise mode the entered speed replaces the stored speed. The
                    ' replacement is kept in the record after the write.
                    If WritingExerciseData = True Then
                        .AdvySpeed = ExerInitSpeed(i)
                    End If
                    ' short adv spd  plus 32
                    LineData &= Chr(.AdvySpeed + 32)

                    '********************************************************************************************
                    ' No don't write Prob data yet.  Must calc number of probs first, then go back and write.  Here
                    ' we'll just save all the locations into a Temp String, then we'll go back later and write
                    '********************************************************************************************

                End With

                ' The wind-probability block is rebuilt for each record. BasinNum is not reset, so
                ' it can carry over from an earlier record.
                WindProbString = ""
                ProbStatus = 0

                For WindProbLoc = 1 To TotalWindProbLocs

                    ' Only the first 252 locations are ever looked at.
                    If WindProbLoc > 252 Then Continue For

                    If WindProb(WindProbLoc).Basin <> 9 Then
                        ' A location that is not post-tropical is left out when all three of its
                        ' probabilities are zero. Post-tropical locations in the next loop are
                        ' written even when all three are zero.
                        If AdvisoryTemp(i).WindProb64kt(WindProbLoc) = 0 AndAlso AdvisoryTemp(i).WindProb50kt(WindProbLoc) = 0 AndAlso AdvisoryTemp(i).WindProb34kt(WindProbLoc) = 0 Then Continue For

                        BasinNum = WindProb(WindProbLoc).Basin

                        Select Case WindProb(WindProbLoc).Basin
                            Case 1
                                ' Loc is the location's index within its own basin. The global
                                ' list holds the Atlantic first, then the East Pacific, then basin
                                ' 3. For example, with 100 Atlantic locations, global entry 105 in
                                ' basin 2 becomes 5. For any other basin value, Loc keeps its
                                ' previous value.
                                Loc = WindProbLoc
                            Case 2
                                Loc = WindProbLoc - NumWindProbsAtlanticBasin
                            Case 3
                                Loc = WindProbLoc - NumWindProbsEastPacBasin - NumWindProbsAtlanticBasin
                        End Select

                        If Loc < 0 Then Loc = 0
                        ' Negative probabilities are set to zero so their characters do not fall
                        ' below the space character.
                        If AdvisoryTemp(i).WindProb34kt(WindProbLoc) < 0 Then AdvisoryTemp(i).WindProb34kt(WindProbLoc) = 0
                        If AdvisoryTemp(i).WindProb50kt(WindProbLoc) < 0 Then AdvisoryTemp(i).WindProb50kt(WindProbLoc) = 0
                        If AdvisoryTemp(i).WindProb64kt(WindProbLoc) < 0 Then AdvisoryTemp(i).WindProb64kt(WindProbLoc) = 0

                        WindProbString &= Chr(Loc + 32)
                        WindProbString &= Chr(AdvisoryTemp(i).WindProb34kt(WindProbLoc) + 32)
                        WindProbString &= Chr(AdvisoryTemp(i).WindProb50kt(WindProbLoc) + 32)
                        WindProbString &= Chr(AdvisoryTemp(i).WindProb64kt(WindProbLoc) + 32)

                        ProbStatus = ProbStatus + 1

                    End If

                Next

                '-----------------------------------------------------------------
                ' Now Look for Post-Tropical Probs
                '-----------------------------------------------------------------

                For WindProbLoc = 1 To TotalWindProbLocs

                    If WindProbLoc > 252 Then Continue For

                    If WindProb(WindProbLoc).Basin = 9 Then

                        If AdvisoryTemp(i).WindProb34kt(WindProbLoc) < 0 Then AdvisoryTemp(i).WindProb34kt(WindProbLoc) = 0
                        If AdvisoryTemp(i).WindProb50kt(WindProbLoc) < 0 Then AdvisoryTemp(i).WindProb50kt(WindProbLoc) = 0
                        If AdvisoryTemp(i).WindProb64kt(WindProbLoc) < 0 Then AdvisoryTemp(i).WindProb64kt(WindProbLoc) = 0

                        ' Post-tropical entries use a space, which decodes as location 0, in place
                        ' of a location number. Like the other entries, each one takes four
                        ' characters.
                        WindProbString &= " "
                        WindProbString &= Chr(AdvisoryTemp(i).WindProb34kt(WindProbLoc) + 32)
                        WindProbString &= Chr(AdvisoryTemp(i).WindProb50kt(WindProbLoc) + 32)
                        WindProbString &= Chr(AdvisoryTemp(i).WindProb64kt(WindProbLoc) + 32)
                        ProbStatus = ProbStatus + 1

                    End If

                Next

                If ProbStatus > 252 Then ProbStatus = 252

                If ProbStatus > 0 Then

                    ' The block starts with the entry count and a single basin number, followed by
                    ' four characters per entry. BasinNum comes from the last location that was
                    ' not post-tropical. For example, two basin 1 entries start with Chr(34)
                    ' Chr(33), followed by 8 characters.
                    WindProbString = Chr(ProbStatus + 32) & Chr(BasinNum + 32) & WindProbString

                Else

                    ' With no entries, even the count and basin characters are left out, so the
                    ' line ends after the speed character.
                    WindProbString = ""         'no probs exist

                End If

                LineData &= WindProbString      'tacked wind prob string to end of line data

                PrintLine(1, LineData)

            Next i
            FileClose()

            ' This flag is cleared only after a complete write. If an exception occurs, the Catch
            ' skips this line and the flag stays True.
            WritingExerciseData = False

        Catch ex As Exception
            ' FileClose with no arguments closes every file opened by FileOpen, not only number 1.
            FileClose()
            Throw
        End Try

    End Sub


End Class
