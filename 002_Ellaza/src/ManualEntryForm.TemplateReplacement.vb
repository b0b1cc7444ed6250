' Turns a bracketed template token such as "[00]" to "[87]" into text, reading the values from one
' entry of the Advisory1 array. GetReplacement picks the entry by index and matches the token in a
' single Select Case. Each branch builds a fixed-width string with Str, Format and Strings.Right
' and writes it into the ByRef Replace argument. The warning and watch tokens take their lines
' from GetWarnings and the WarnLine array, and the direction token uses ComputeAzimuth. The gust
' tokens hand Replace to GetGust, and the speed token writes the class-level LonToLatRatio before
' using it.
Partial Public Class ManualEntryForm
    Inherits HurrevacBaseForm


#Region "Subroutines GetReplacement"

    ''' <summary>
    ''' advis indexes Advisory1, and the direction token also reads entry advis - 1. Num must match
    ''' a Case label exactly, brackets and two digits included. There is no Case Else, so an unknown
    ''' token leaves Replace holding whatever the caller passed in.
    ''' </summary>
    Private Sub GetReplacement(ByVal advis As Short, ByVal Num As String, ByRef Replace As String)
        ' All of these are procedure locals, so they start at zero, Nothing or the Date default on
        ' every call. A value one Case computes is never visible when a later call handles a
        ' different token.
        Dim ad, ae, ac, c, DegDist As Short
        Dim TempTime, F12HrTime, F24HrTime, F36HrTime, F48HrTime, F72HrTime, F96HrTime, ForecastDate, Advisory72Time, F00HrTime As Date
        Dim af, af1, af2, ag, ah, PosCoord, ak, a, InitWind As Single
        Dim Dir, Az, Testdir As String
        Dim Start As Short
        Dim tTime As String = ""
        Dim MonthName As String = ""
        Dim WarnCount, Finish As Short
        Dim StatusStorm As String = ""
        Dim NumNE, NumSE, NumSW, NumNW As String
        ' The direction and radius strings start empty so a Case that skips assigning them still
        ' concatenates cleanly instead of hitting Nothing.
        Testdir = ""
        Dir = ""
        Az = ""
        NumNE = ""
        NumSE = ""
        NumSW = ""
        NumNW = ""
        Dim ft, ff, Al As Single
        ' Every dotted member below refers to this one advisory entry. Only the direction Case
        ' reaches outside it, to the previous entry.
        With Advisory1(advis)

            ' Comparison is a plain string match, so "[1]" or "[01 ]" falls through every Case and
            ' leaves Replace untouched.
            Select Case Num

                'Replace issued time...
                Case "[00]"
                    ' Str puts a leading space before a positive number and Right keeps two
                    ' characters. For example, 7 gives " 7", 12 gives "12", and 123 gives "23",
                    ' which keeps only the last two digits.
                    Replace = Strings.Right(Str(.AdvyNumber), 2)

                    'Replace Advisory Time...
                Case "[01]"

                    ' Builds an HHMM string with one zero of left padding. For example, AdvyTimeZ
                    ' 9 gives "0" & "9" & "00" = "0900", while 15 gives "01500", which Right trims
                    ' to "1500".
                    Replace = Strings.Right("0" & LTrim(Str(.AdvyTimeZ)) & "00", 4)

                    'replace day of week
                Case "[02]"
                    'Replace Advisory Day Of Week(3 letters)...
                    ad = Weekday(TempTime)
                    ' Weekday uses the default first day, so it returns 1 for Sunday through 7 for
                    ' Saturday. Subtracting 1 maps Sunday to Case 0.
                    Select Case ad - 1
                        Case 0
                            tTime = "SUN"
                        Case 1
                            tTime = "MON"
                        Case 2
                            tTime = "TUE"
                        Case 3
                            tTime = "WED"
                        Case 4
                            tTime = "THU"
                        Case 5
                            tTime = "FRI"
                        Case 6
                            tTime = "SAT"
                    End Select
                    Replace = tTime

                Case "[03]"
                    'Replace Advisory Month
                    MonthName = "JANFEBMARAPRMAYJUNJULAUGSEPOCTNOVDEC"
                    ad = Month(TempTime)
                    ' Each month takes three characters in the packed string, so month m starts at
                    ' m*3-2. For example, March (3) starts at 7 and yields "MAR".
                    Replace = Mid(MonthName, (ad * 3 - 2), 3)

                Case "[04]"
                    'Replace Advisory Day
                    ae = DateAndTime.Day(TempTime)
                    ' Day numbers become two characters wide, so day 5 gives " 5" and day 21 gives
                    ' "21".
                    Replace = Strings.Right(Str(ae), 2)

                Case "[05]"
                    'Replace Advisory Year
                    Dim intYear As Short = Year(TempTime)
                    ' Str(2005) is " 2005", and Right(…, 4) drops the sign space to leave "2005".
                    Replace = Strings.Right(Str(intYear), 4)

                Case "[06]"
                    'Replace Warning-Hurricane
                    Start = 1
                    ' Start is the category code passed to GetWarnings: 1 for hurricane warnings,
                    ' 2 for hurricane watches, 3 for tropical storm warnings and 4 for tropical
                    ' storm watches. After the call, entries 1 through WarnCount of WarnLine are
                    ' read.
                    GetWarnings(advis, Start, WarnCount)
                    Replace = ""
                    If WarnCount > 0 Then
                        ' Lines are joined with "|" between entries and none after the last. Two
                        ' lines A and B become "HURRICANE WARNING IN EFFECT A|HURRICANE WARNING IN
                        ' EFFECT B".
                        For Finish = 1 To WarnCount
                            If Finish = WarnCount Then
                                Testdir = ""
                            Else
                                Testdir = "|"
                            End If
                            Replace = Replace & "HURRICANE WARNING IN EFFECT " & WarnLine(Finish) & Testdir
                        Next Finish
                    Else
                        ' A count of zero or less yields the literal "NONE" rather than an empty
                        ' string.
                        Replace = "NONE"
                    End If

                Case "[07]"
                    'Replace Watch-Hurricane
                    Start = 2
                    GetWarnings(advis, Start, WarnCount)

                    Replace = ""
                    If WarnCount > 0 Then
                        ' Same join as the hurricane warning Case, with "|" only between entries,
                        ' using the lines GetWarnings returned for code 2.
                        For Finish = 1 To WarnCount
                            If Finish = WarnCount Then
                                Testdir = ""
                            Else
                                Testdir = "|"
                            End If
                            Replace = Replace & "HURRICANE WATCH IN EFFECT " & WarnLine(Finish) & Testdir
                        Next Finish
                    Else
                        Replace = "NONE"
                    End If

                Case "[08]"
                    'Replace Warning - Severe storm
                    Start = 3 : GetWarnings(advis, Start, WarnCount)
                    Replace = ""
                    If WarnCount > 0 Then
                        ' Same join rule, for the lines returned for code 3.
                        For Finish = 1 To WarnCount
                            If Finish = WarnCount Then
                                Testdir = ""
                            Else
                                Testdir = "|"
                            End If
                            Replace = Replace & "TROPICAL STORM WARNING IN EFFECT " & WarnLine(Finish) & Testdir
                        Next Finish
                    Else
                        Replace = "NONE"
                    End If

                Case "[09]"
                    'Replace watch - Severe storm
                    Start = 4 : GetWarnings(advis, Start, WarnCount)
                    Replace = ""
                    If WarnCount > 0 Then
                        ' Same join rule, for the lines returned for code 4.
                        For Finish = 1 To WarnCount
                            If Finish = WarnCount Then
                                Testdir = ""
                            Else
                                Testdir = "|"
                            End If
                            Replace = Replace & "TROPICAL STORM WATCH IN EFFECT " & WarnLine(Finish) & Testdir
                        Next Finish
                    Else
                        Replace = "NONE"
                    End If

                Case "[10]"
                    ' Replace States of storm
                    Select Case .StatusOfStorm
                        Case 1
                            StatusStorm = "DEPRESSION"
                        Case 2
                            StatusStorm = "TROPICAL STORM"
                        Case 3
                            StatusStorm = "HURRICANE"
                    End Select
                    ' A StatusOfStorm outside 1 to 3 matches no Case, so StatusStorm keeps its
                    ' initial "" and the token is replaced by an empty string.
                    Replace = StatusStorm

                Case "[11]"
                    'Replace Initial latitude
                    af = .InitLat
                    ' Format gives one decimal, then three spaces of padding are added and Right
                    ' keeps four characters. For example, 25.34 gives "25.3", and 5.2 gives "
                    ' 5.2".
                    Replace = Strings.Right("   " & Format(af, "##.0"), 4)
                Case "[12]"
                    'Replace Initial Longitude
                    ah = .InitLon
                    ' Longitude is five characters wide so three-digit values fit. For example,
                    ' 80.5 gives " 80.5" and 100.2 gives "100.2".
                    Replace = Strings.Right("    " & Format(ah, "###.0"), 5)

                Case "[13]"
                    'Replace storm direction
                    If advis > 1 Then
                        ' From the second advisory on, the previous entry's position is the start
                        ' point, so the direction is from the last fix to the current one.
                        af1 = Advisory1(advis - 1).InitLat
                        af2 = Advisory1(advis - 1).InitLon
                    Else
                        ' For the first advisory, af1 and af2 keep their zero defaults, so
                        ' ComputeAzimuth is still called with 0,0 as the start point. Dir is
                        ' preset to three spaces here.
                        Dir = "   "
                    End If
                    ' ComputeAzimuth receives the start and end positions and fills c and Az. Only
                    ' Az is used in this Case, to pick the spelled-out direction below.
                    ComputeAzimuth(af1, af2, .InitLat, .InitLon, c, Az)
                    ' Az is matched against the 16 compass-point abbreviations. A value outside
                    ' them leaves Dir as it was: three spaces for the first advisory, otherwise
                    ' "".
                    Select Case Az
                        Case "N"
                            Dir = "NORTH"
                        Case "NNE"
                            Dir = "NORTH-NORTHEAST"
                        Case "NE"
                            Dir = "NORTHEAST"
                        Case "ENE"
                            Dir = "EAST-NORTHEAST"
                        Case "E"
                            Dir = "EAST"
                        Case "ESE"
                            Dir = "EAST-SOUTHEAST"
                        Case "SE"
                            Dir = "SOUTHEAST"
                        Case "SSE"
                            Dir = "SOUTH-SOUTHEAST"
                        Case "S"
                            Dir = "SOUTH"
                        Case "SSW"
                            Dir = "SOUTH-SOUTHWEST"
                        Case "SW"
                            Dir = "SOUTHWEST"
                        Case "WSW"
                            Dir = "WEST-SOUTHWEST"
                        Case "W"
                            Dir = "WEST"
                        Case "WNW"
                            Dir = "WEST-NORTHWEST"
                        Case "NW"
                            Dir = "NORTHWEST"
                        Case "NNW"
                            Dir = "NORTH-NORTHWEST"
                    End Select
                    Replace = Dir

                ' Pads c to three characters. For example, 45 gives "    45", and Right keeps "
                ' 45".
                Case "[14]"
                    'Replace storm degrees
                    Replace = Strings.Right("   " & Str(c), 3)

                Case "[15]"
                    'Replace storm speed
                    ak = Math.Abs(.InitLat)
                    ' The factor gets smaller as latitude rises, because a degree of longitude
                    ' spans less distance away from the equator. Bands meet at x.0001, so a
                    ' latitude such as 15.00005 falls to the Else branch and gets 0.99; a
                    ' southern latitude is taken by its absolute value.
                    If ak >= 0 AndAlso ak <= 15 Then 'For latitudes closest to the equator
                        ' LonToLatRatio is a class-level field, so the value chosen here stays set
                        ' after the call returns.
                        LonToLatRatio = 0.99
                    ElseIf ak >= 15.0001 AndAlso ak <= 20 Then
                        LonToLatRatio = 0.975
                    ElseIf ak >= 20.0001 AndAlso ak <= 25 Then
                        LonToLatRatio = 0.95
                    ElseIf ak >= 25.0001 AndAlso ak <= 30 Then
                        LonToLatRatio = 0.92
                    ElseIf ak >= 30.0001 AndAlso ak <= 35 Then
                        LonToLatRatio = 0.88
                    ElseIf ak >= 35.0001 AndAlso ak <= 40 Then
                        LonToLatRatio = 0.83
                    ElseIf ak >= 40.0001 AndAlso ak <= 45 Then
                        LonToLatRatio = 0.77
                    ElseIf ak >= 45.0001 AndAlso ak <= 50 Then
                        LonToLatRatio = 0.69
                    ElseIf ak > 50 Then
                        LonToLatRatio = 0.69  'Changed from .55 to .69
                    Else
                        LonToLatRatio = 0.99  'for storms close to the equator
                    End If

                    'Replace speed
                    ft = .F12HrLat
                    ' The distance is measured from the current position to the F12Hr forecast
                    ' position.
                    ff = .F12HrLon
                    ' DegDist sets the divisor in the 60 / DegDist scale. AdvyType above 1 uses 6,
                    ' and any other type uses 9.
                    If .AdvyType > 1 Then
                        DegDist = 6
                    Else
                        DegDist = 9
                    End If
                    ' a is the latitude change in degrees, and Al is the longitude change scaled
                    ' by the ratio chosen above.
                    a = Math.Abs(ft - .InitLat)
                    Al = Math.Abs(ff - .InitLon) * LonToLatRatio
                    ' A zero longitude change would make a / Al divide by zero, so it is nudged to
                    ' 0.0001 and the angle comes out just under 90 degrees.
                    If Al = 0 Then Al = 0.0001
                    ' Both legs are non-negative, so the angle lies between 0 and 90 degrees. Al /
                    ' Cos of that angle is the hypotenuse, the straight-line degree distance.
                    Dim fAtan As Single = Math.Atan(a / Al)
                    Dim fCos As Single = Math.Cos(fAtan)
                    ' Worked case: a = 0.3 and Al = 0.4 give a hypotenuse of 0.5. With DegDist 6
                    ' that is 0.5 * 10 = 5, and assigning it to the Short ae rounds it to a whole
                    ' number.
                    If fCos <> 0 Then
                        ae = Al / fCos * (60 / DegDist)
                    End If
                    ' The text written out comes from the stored AdvySpeed. Right(Str(x), 2) gives
                    ' " 7" for 7 and "12" for 12.
                    ae = Advisory1(advis).AdvySpeed
                    Replace = Strings.Right(Str(ae), 2)


                ' Pressure is four characters wide. For example, 985 gives " 985" and 1005 gives
                ' "1005".
                Case "[16]"
                    'Replace pressure of storm
                    Replace = Strings.Right("   " & Str(.AdvyPress), 4)
                ' Wind is three characters wide. For example, 45 gives " 45" and 120 gives "120".
                Case "[17]"
                    'Replace max winds of storm
                    Replace = Strings.Right("   " & Str(.InitMaxWind), 3)
                Case "[18]"
                    'Replace Gusts
                    InitWind = .InitMaxWind
                    ' The wind is copied into InitWind first, and GetGust is handed Replace
                    ' directly, so the gust text is whatever GetGust leaves there.
                    GetGust(InitWind, Replace)

                Case "[19]"
                    'Replace 64 knot
                    NumNE = Strings.Right("   " & Str(.Init64NE), 3)
                    NumSE = Strings.Right("   " & Str(.Init64SE), 3)
                    NumSW = Strings.Right("   " & Str(.Init64SW), 3)
                    NumNW = Strings.Right("   " & Str(.Init64NW), 3)
                    ' Each radius is padded to three characters before its quadrant label. For
                    ' example, 60, 30, 0 and 45 give "64 KT....... 60NE  30SE   0SW  45NW.".
                    Replace = "64 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    ' The 64, 50 and 34 knot Cases each compare InitWind, as it stands at this
                    ' point in the call, against their own threshold and output "NONE" below it.
                    If InitWind < 64 Then Replace = "NONE"

                Case "[20]"
                    'Replace 50 knot
                    NumNE = Strings.Right("   " & Str(.Init50NE), 3)
                    NumSE = Strings.Right("   " & Str(.Init50SE), 3)
                    NumSW = Strings.Right("   " & Str(.Init50SW), 3)
                    NumNW = Strings.Right("   " & Str(.Init50NW), 3)
                    Replace = "50 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 50 Then Replace = "NONE"

                Case "[21]"
                    'Replace 34 knot
                    NumNE = Strings.Right("   " & Str(.Init34NE), 3)
                    NumSE = Strings.Right("   " & Str(.Init34SE), 3)
                    NumSW = Strings.Right("   " & Str(.Init34SW), 3)
                    NumNW = Strings.Right("   " & Str(.Init34NW), 3)
                    Replace = "34 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 34 Then Replace = "NONE"

                Case "[22]"
                    'Replace No-Gust winds
                    Replace = NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 35 Then Replace = "NONE"

                Case "[23]"
                    'Replace +36 HR Advisory Day
                    ae = DateAndTime.Day(ForecastDate)
                    ' Day numbers use two spaces of padding before Right, so day 5 becomes " 5".
                    Replace = Strings.Right("  " & Str(ae), 2)
                Case "[24]"
                    'Replace +36 Hr Advisory Hour
                    ac = Hour(ForecastDate)
                    ' Builds HHMM from the hour with two zeros of padding. For example, hour 6
                    ' gives "00600" and then "0600", and hour 18 gives "001800" and then "1800".
                    Replace = Strings.Right("00" & LTrim(Str(ac)) & "00", 4)
                Case "[25]"
                    'Replace +36 HR Advisory Latitude
                    PosCoord = .InitLat + ((af1 - .InitLat) / 2)
                    Replace = Strings.Right("   " & Format(PosCoord, "##.0"), 4)
                Case "[26]"
                    'Replace +36 Hr Advisory Longitude
                    ag = .InitLon + ((af2 - .InitLon) / 2)
                    Replace = Strings.Right("   " & Format(ag, "###.0"), 5)

                Case "[27]"
                    'Replace +24 HR Advisory Day
                    ae = DateAndTime.Day(F12HrTime)
                    Replace = Strings.Right("  " & Str(ae), 2)
                Case "[28]"
                    'Replace +24 Hr Advisory Hour
                    ac = Hour(F12HrTime)
                    Replace = Strings.Right("00" & LTrim(Str(ac)) & "00", 4)
                Case "[29]"
                    'Replace +24 HR Advisory Latitude
                    PosCoord = .F12HrLat
                    Replace = Strings.Right("   " & Format(PosCoord, "##.0"), 4)
                Case "[30]"
                    'Replace +24 Hr Advisory Longitude
                    ag = .F12HrLon
                    Replace = Strings.Right("   " & Format(ag, "###.0"), 5)

                Case "[31]"
                    'Replace +24 Hr Advisory WindSpeed
                    Replace = Strings.Right("   " & Str(.F12HrMaxWind), 3)
                Case "[32]"
                    'Replace +24 Hr Advisory Gust
                    InitWind = .F12HrMaxWind
                    GetGust(InitWind, Replace)

                Case "[33]"
                    'Replace +24 Hr Advisory Radial 64 Knot
                    NumNE = Strings.Right("   " & Str(.F12Hr64NE), 3)
                    NumSE = Strings.Right("   " & Str(.F12Hr64SE), 3)
                    NumSW = Strings.Right("   " & Str(.F12Hr64SW), 3)
                    NumNW = Strings.Right("   " & Str(.F12Hr64NW), 3)
                    Replace = "64 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 64 Then Replace = "NONE"

                Case "[34]"
                    'Replace +24 Hr Advisory Radial 50 Knot
                    NumNE = Strings.Right("   " & Str(.F12Hr50NE), 3)
                    NumSE = Strings.Right("   " & Str(.F12Hr50SE), 3)
                    NumSW = Strings.Right("   " & Str(.F12Hr50SW), 3)
                    NumNW = Strings.Right("   " & Str(.F12Hr50NW), 3)
                    Replace = "50 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 50 Then Replace = "NONE"

                Case "[35]"
                    'Replace +24 Hr Advisory Radial 34 Knot
                    NumNE = Strings.Right("   " & Str(.F12Hr34NE), 3)
                    NumSE = Strings.Right("   " & Str(.F12Hr34SE), 3)
                    NumSW = Strings.Right("   " & Str(.F12Hr34SW), 3)
                    NumNW = Strings.Right("   " & Str(.F12Hr34NW), 3)
                    Replace = "34 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 34 Then Replace = "NONE"

                Case "[36]"
                    'Replace +36 Hr Advisory Day
                    ae = DateAndTime.Day(F24HrTime)
                    Replace = Strings.Right("  " & Str(ae), 2)
                Case "[37]"
                    'Replace +36 Hr Advisory Hour
                    ac = Hour(F24HrTime)
                    Replace = Strings.Right("00" & LTrim(Str(ac)) & "00", 4)
                Case "[38]"
                    'Replace +36 Hr Advisory Latitude
                    PosCoord = .F24HrLat
                    Replace = Strings.Right("   " & Format(PosCoord, "##.0"), 4)
                Case "[39]"
                    'Replace +36 Hr Advisory Longitude
                    ag = .F24HrLon
                    Replace = Strings.Right("   " & Format(ag, "###.0"), 5)


                Case "[40]"
                    'Replace +36 Hr Advisory WindSpeed
                    Replace = Strings.Right("   " & Str(.F24HrMaxWind), 3)
                Case "[41]"
                    'Replace +36 Hr Advisory Gust
                    InitWind = .F24HrMaxWind
                    GetGust(InitWind, Replace)

                Case "[42]"
                    'Replace +36 Hr Advisory Radial 64 Knot
                    NumNE = Strings.Right("   " & Str(.F24Hr64NE), 3)
                    NumSE = Strings.Right("   " & Str(.F24Hr64SE), 3)
                    NumSW = Strings.Right("   " & Str(.F24Hr64SW), 3)
                    NumNW = Strings.Right("   " & Str(.F24Hr64NW), 3)
                    Replace = "64 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 64 Then Replace = "NONE"

                Case "[43]"
                    'Replace +36 Hr Advisory Radial 50 Knot
                    NumNE = Strings.Right("   " & Str(.F24Hr50NE), 3)
                    NumSE = Strings.Right("   " & Str(.F24Hr50SE), 3)
                    NumSW = Strings.Right("   " & Str(.F24Hr50SW), 3)
                    NumNW = Strings.Right("   " & Str(.F24Hr50NW), 3)
                    Replace = "50 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 50 Then Replace = "NONE"

                Case "[44]"
                    'Replace +36 Hr Advisory Radial 34 Knot
                    NumNE = Strings.Right("   " & Str(.F24Hr34NE), 3)
                    NumSE = Strings.Right("   " & Str(.F24Hr34SE), 3)
                    NumSW = Strings.Right("   " & Str(.F24Hr34SW), 3)
                    NumNW = Strings.Right("   " & Str(.F24Hr34NW), 3)
                    Replace = "34 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 34 Then Replace = "NONE"

                Case "[45]"
                    'Replace +48 HR Advisory Day
                    ae = DateAndTime.Day(F36HrTime)
                    Replace = Strings.Right("  " & Str(ae), 2)
                Case "[46]"
                    'Replace +48 Hr Advisory Hour
                    ac = Hour(F36HrTime)
                    Replace = Strings.Right("00" & LTrim(Str(ac)) & "00", 4)
                Case "[47]"
                    'Replace +48 HR Advisory Latitude
                    PosCoord = .F36HrLat
                    Replace = Strings.Right("   " & Format(PosCoord, "##.0"), 4)
                Case "[48]"
                    'Replace +48 Hr Advisory Longitude
                    ag = .F36HrLon
                    Replace = Strings.Right("   " & Format(ag, "###.0"), 5)


                Case "[49]"
                    'Replace +48 Hr Advisory WindSpeed
                    Replace = Strings.Right("   " & Str(.F36HrMaxWind), 3)
                Case "[50]"
                    'Replace +48 Hr Advisory Gust
                    InitWind = .F36HrMaxWind
                    GetGust(InitWind, Replace)

                Case "[51]"
                    'Replace +48 Hr Advisory Radial 64 Knot
                    NumNE = Strings.Right("   " & Str(.F36Hr64NE), 3)
                    NumSE = Strings.Right("   " & Str(.F36Hr64SE), 3)
                    NumSW = Strings.Right("   " & Str(.F36Hr64SW), 3)
                    NumNW = Strings.Right("   " & Str(.F36Hr64NW), 3)
                    Replace = "64 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 64 Then Replace = "NONE"

                Case "[52]"
                    'Replace +48 Hr Advisory Radial 50 Knot
                    NumNE = Strings.Right("   " & Str(.F36Hr50NE), 3)
                    NumSE = Strings.Right("   " & Str(.F36Hr50SE), 3)
                    NumSW = Strings.Right("   " & Str(.F36Hr50SW), 3)
                    NumNW = Strings.Right("   " & Str(.F36Hr50NW), 3)
                    Replace = "50 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 50 Then Replace = "NONE"

                Case "[53]"
                    'Replace +48 Hr Advisory Radial 34 Knot
                    NumNE = Strings.Right("   " & Str(.F36Hr34NE), 3)
                    NumSE = Strings.Right("   " & Str(.F36Hr34SE), 3)
                    NumSW = Strings.Right("   " & Str(.F36Hr34SW), 3)
                    NumNW = Strings.Right("   " & Str(.F36Hr34NW), 3)
                    Replace = "34 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 34 Then Replace = "NONE"

                Case "[54]"
                    'Replace +60 HR Advisory Day
                    ae = DateAndTime.Day(F48HrTime)
                    Replace = Strings.Right("  " & Str(ae), 2)
                Case "[55]"
                    'Replace +60 Hr Advisory Hour
                    ac = Hour(F48HrTime)
                    Replace = Strings.Right("00" & LTrim(Str(ac)) & "00", 4)
                Case "[56]"
                    'Replace +60 HR Advisory Latitude
                    PosCoord = .F48HrLat
                    Replace = Strings.Right("   " & Format(PosCoord, "##.0"), 4)
                Case "[57]"
                    'Replace +60 Hr Advisory Longitude
                    ag = .F48HrLon
                    Replace = Strings.Right("   " & Format(ag, "###.0"), 5)


                Case "[58]"
                    'Replace +60 Hr Advisory WindSpeed
                    Replace = Strings.Right("   " & Str(.F48HrMaxWind), 3)
                Case "[59]"
                    'Replace +60 Hr Advisory Gust
                    InitWind = .F48HrMaxWind
                    GetGust(InitWind, Replace)

                Case "[60]"
                    'Replace +60 Hr Advisory Radial 64 Knot
                    NumNE = Strings.Right("   " & Str(.F48Hr64NE), 3)
                    NumSE = Strings.Right("   " & Str(.F48Hr64SE), 3)
                    NumSW = Strings.Right("   " & Str(.F48Hr64SW), 3)
                    NumNW = Strings.Right("   " & Str(.F48Hr64NW), 3)
                    Replace = "64 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 64 Then Replace = "NONE"

                Case "[61]"
                    'Replace +60 Hr Advisory Radial 50 Knot
                    NumNE = Strings.Right("   " & Str(.F48Hr50NE), 3)
                    NumSE = Strings.Right("   " & Str(.F48Hr50SE), 3)
                    NumSW = Strings.Right("   " & Str(.F48Hr50SW), 3)
                    NumNW = Strings.Right("   " & Str(.F48Hr50NW), 3)
                    Replace = "50 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 50 Then Replace = "NONE"

                Case "[62]"
                    'Replace +60 Hr Advisory Radial 34 Knot
                    NumNE = Strings.Right("   " & Str(.F48Hr34NE), 3)
                    NumSE = Strings.Right("   " & Str(.F48Hr34SE), 3)
                    NumSW = Strings.Right("   " & Str(.F48Hr34SW), 3)
                    NumNW = Strings.Right("   " & Str(.F48Hr34NW), 3)
                    Replace = "34 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 34 Then Replace = "NONE"

                Case "[63]"
                    'Replace +72 HR Advisory Day
                    ae = DateAndTime.Day(F72HrTime)
                    Replace = Strings.Right("  " & Str(ae), 2)
                Case "[64]"
                    'Replace +72 Hr Advisory Hour
                    ac = Hour(F72HrTime)
                    Replace = Strings.Right("00" & LTrim(Str(ac)) & "00", 4)
                Case "[65]"
                    'Replace +72 HR Advisory Latitude
                    PosCoord = .F72HrLat
                    Replace = Strings.Right("   " & Format(PosCoord, "##.0"), 4)
                Case "[66]"
                    'Replace +72 Hr Advisory Longitude
                    ag = .F72HrLon
                    Replace = Strings.Right("   " & Format(ag, "###.0"), 5)


                Case "[67]"
                    'Replace +72 Hr Advisory WindSpeed
                    Replace = Strings.Right("   " & Str(.F72HrMaxWind), 3)
                Case "[68]"
                    'Replace +72 Hr Advisory Gust
                    InitWind = .F72HrMaxWind
                    GetGust(InitWind, Replace)

                Case "[69]"
                    'Replace +72 Hr Advisory Radial 64 Knot
                    NumNE = Strings.Right("   " & Str(.F72Hr64NE), 3)
                    NumSE = Strings.Right("   " & Str(.F72Hr64SE), 3)
                    NumSW = Strings.Right("   " & Str(.F72Hr64SW), 3)
                    NumNW = Strings.Right("   " & Str(.F72Hr64NW), 3)
                    Replace = "64 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 64 Then Replace = "NONE"

                Case "[70]"
                    'Replace +72 Hr Advisory Radial 50 Knot
                    NumNE = Strings.Right("   " & Str(.F72Hr50NE), 3)
                    NumSE = Strings.Right("   " & Str(.F72Hr50SE), 3)
                    NumSW = Strings.Right("   " & Str(.F72Hr50SW), 3)
                    NumNW = Strings.Right("   " & Str(.F72Hr50NW), 3)
                    Replace = "50 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 50 Then Replace = "NONE"

                Case "[71]"
                    'Replace +72 Hr Advisory Radial 34 Knot
                    NumNE = Strings.Right("   " & Str(.F72Hr34NE), 3)
                    NumSE = Strings.Right("   " & Str(.F72Hr34SE), 3)
                    NumSW = Strings.Right("   " & Str(.F72Hr34SW), 3)
                    NumNW = Strings.Right("   " & Str(.F72Hr34NW), 3)
                    Replace = "34 KT......." & NumNE & "NE " & NumSE & "SE " & NumSW & "SW " & NumNW & "NW."
                    If InitWind < 34 Then Replace = "NONE"

                Case "[72]"
                    'Replace +96 HR Advisory Day
                    ae = DateAndTime.Day(F96HrTime)
                    Replace = Strings.Right("  " & Str(ae), 2)
                Case "[73]"
                    'Replace +96 Hr Advisory Hour
                    ac = Hour(F96HrTime)
                    Replace = Strings.Right("00" & LTrim(Str(ac)) & "00", 4)
                Case "[74]"
                    'Replace +96 HR Advisory Latitude
                    PosCoord = .F96HrLat
                    ' A stored value of exactly 0 is treated as absent and replaced by the F72Hr
                    ' latitude, so a true 0.0 latitude also falls back.
                    If PosCoord = 0 Then
                        PosCoord = .F72HrLat
                    End If
                    Replace = Strings.Right("   " & Format(PosCoord, "##.0"), 4)
                Case "[75]"
                    'Replace +96 Hr Advisory Longitude
                    ag = .F96HrLon
                    ' Same fallback for longitude: exactly 0 takes the F72Hr longitude.
                    If ag = 0 Then
                        ag = .F72HrLon
                    End If
                    Replace = Strings.Right("   " & Format(ag, "###.0"), 5)

                Case "[76]"
                    'Replace +96 Hr Advisory WindSpeed
                    InitWind = .F96HrMaxWind
                    ' An F96Hr wind of 0 falls back to the F72Hr wind, and InitWind keeps
                    ' whichever value was printed.
                    If InitWind = 0 Then
                        InitWind = .F72HrMaxWind
                    End If
                    Replace = Strings.Right("   " & Str(InitWind), 3)
                Case "[77]"
                    'Replace +96 Hr Advisory Gust
                    GetGust(InitWind, Replace)

                Case "[78]"
                    'Replace +96 Hr Advisory Day
                    ae = DateAndTime.Day(F00HrTime)
                    Replace = Strings.Right("  " & Str(ae), 2)
                Case "[79]"
                    'Replace +96 Hr Advisory Hour
                    ac = Hour(F00HrTime)
                    Replace = Strings.Right("00" & LTrim(Str(ac)) & "00", 4)
                Case "[80]"
                    'Replace +120 HR Advisory Latitude
                    PosCoord = .F120HrLat
                    ' The 120-hour position falls back to the 72-hour one, not the 96-hour one,
                    ' when the stored value is exactly 0.
                    If PosCoord = 0 Then PosCoord = .F72HrLat
                    Replace = Strings.Right("   " & Format(PosCoord, "##.0"), 4)
                Case "[81]"
                    'Replace +120 Hr Advisory Longitude
                    ag = .F120HrLon
                    If ag = 0 Then ag = .F72HrLon
                    Replace = Strings.Right("   " & Format(ag, "###.0"), 5)

                Case "[82]"
                    'Replace +120 Hr Advisory WindSpeed
                    InitWind = .F120HrMaxWind
                    ' Same rule for wind: a zero F120Hr wind prints the F72Hr wind instead.
                    If InitWind = 0 Then InitWind = .F72HrMaxWind
                    Replace = Strings.Right("   " & Str(InitWind), 3)
                Case "[83]"
                    'Replace +120 Hr Advisory Gust
                    GetGust(InitWind, Replace)

                Case "[84]"
                    'Replace +72 HR Advisory Day
                    ae = DateAndTime.Day(Advisory72Time)
                    Replace = Strings.Right("  " & Str(ae), 2)

                Case "[85]"
                    'Replace +72 Hr Advisory Hour
                    ac = Hour(Advisory72Time)
                    Replace = Strings.Right("00" & LTrim(Str(ac)) & "00", 4)

                ' Reads the current StatusOfStorm, not a forecast field. Status 1 is spelled
                ' "TROPICAL DEPRESSION" here but only "DEPRESSION" in the "[10]" Case, and other
                ' values give "".
                Case "[86]"
                    'Replace +72 Hr Storm Status
                    'Replace states of storm at 72hr
                    Select Case .StatusOfStorm
                        Case 1
                            StatusStorm = "TROPICAL DEPRESSION"
                        Case 2
                            StatusStorm = "TROPICAL STORM"
                        Case 3
                            StatusStorm = "HURRICANE"
                    End Select
                    Replace = StatusStorm

                ' Trailing spaces are trimmed from the name, leading ones are kept, and the result
                ' is upper-cased.
                Case "[87]"
                    'Replace Storm Name
                    Replace = UCase(RTrim(.StormName))


            End Select
        End With
    End Sub

#End Region 'Subroutines GetReplacement

End Class
