Imports System.Text.Encoding
Imports System.Text.RegularExpressions
Imports System.Text
''' <summary>
''' Cuts one advisory into sections by finding heading phrases and slicing from each heading to the
''' next one. A section is empty unless both its own heading and the following heading are found in
''' order. Winds, watches and dates come from shared state indexed by FcstHour and
''' CurrentStormThisRecord, not from the text.
''' </summary>
Public Class AdvisorySplitter
#Region "Class Level Declarations"
    Private _advText As String = String.Empty
    ''' <summary>
    ''' Each loc field is a 1-based InStr position, with 0 meaning not found. The slicing code
    ''' subtracts 1 to get a 0-based Substring index.
    ''' </summary>
    Private locPreInfo As Integer = 0
    Private locBulletin As Integer
    Private locSummary As Integer
    Private locWatchWarn As Integer
    Private locDiscussion48Outlook As Integer
    Private locHazards As Integer
    Private locNextAdvisory As Integer
    Private locForecaster As Integer
    Private locDiscussionNumber As Integer
    Private locForecastPositions As Integer
    Private locForecaster2 As Integer
    Private locDiscussNumAll As Integer
    Private locForecasterToBreak As Integer

    Private _stormName As String = String.Empty
    Private _storm As Storm

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Returns whether or not there is an advisory loaded
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AdvisoryTextLoaded() As Boolean
        Get
            ' This stays False when the constructor exits early, because _advText then keeps its
            ' empty default.
            Return _advText.Trim.Length > 0
        End Get
    End Property
    ''' <summary>
    ''' Attempts to get a storm title from the advisory text
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property StormTitle() As String
        Get
            If BulletinText.Length > 0 Then
                ' If the bulletin lacks "advisory", InStr returns 0 and Substring(0, -1) throws.
                Return BulletinText.Substring(0, InStr(BulletinText, "advisory", CompareMethod.Text) - 1).Trim
            Else
                Return "<Storm name not found>"
            End If

        End Get
    End Property
    ''' <summary>
    ''' Gets the current SelectedStorm
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property StormName() As String
        Get
            ' Only HeaderText assigns this. ProperCaseText and FindStormName read it, so
            ' HeaderText must run first.
            Return _stormName
        End Get
    End Property
    ''' <summary>
    ''' An integer that represents the maximum sustained wind speed for this advisory 
    ''' </summary>
    ''' <value></value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MaxSustainedWindsMPH() As Integer
        Get
            ' MaxWind is read at FcstHour as knots, the unit MaxSustainedWindsKTS returns
            ' unconverted.
            Return MaxPublicWindMPH(MaxWind(FcstHour))
        End Get
    End Property
    Public ReadOnly Property MaxSustainedWindsKTS() As Integer
        Get
            Return MaxWind(FcstHour)
        End Get
    End Property
    ''' <summary>
    ''' Returns whether this advisory has watches and warnings in place. 
    ''' </summary>
    ''' <value></value>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasWatchesAndWarnings() As Boolean
        Get
            ' Any nonzero code counts, including codes outside the four matched by the Has
            ' properties below.
            For Each w As WarningTypes In Advisory1(CurrentStormThisRecord).WatchWarnType
                If w > 0 Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Returns whether or not this storm has a hurricane warning. 
    ''' </summary>
    ''' <value></value>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasHurricaneWarning() As Boolean
        Get
            ' Array.Find returns 0, the Short default, when nothing matches. The match codes are 1
            ' to 4, so a nonzero result means found.
            Return (Array.Find(Advisory1(CurrentStormThisRecord).WatchWarnType, AddressOf HurricaneWarningMatch) <> 0)
        End Get
    End Property
    ''' <summary>
    ''' Returns whether or not this storm has a hurricane watch
    ''' </summary>
    ''' <value></value>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasHurricaneWatch() As Boolean
        Get
            Return (Array.Find(Advisory1(CurrentStormThisRecord).WatchWarnType, AddressOf HurricaneWatchMatch) <> 0)
        End Get
    End Property
    ''' <summary>
    ''' Returns whether or not this storm has a Tropical Storm Warning
    ''' </summary>
    ''' <value></value>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasTropicalStormWarning() As Boolean
        Get
            Return (Array.Find(Advisory1(CurrentStormThisRecord).WatchWarnType, AddressOf TropicalStormWarningMatch) <> 0)
        End Get
    End Property
    ''' <summary>
    ''' Returns whether or not this storm has a Tropical Storm Watch
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasTropicalStormWatch() As Boolean
        Get
            Return (Array.Find(Advisory1(CurrentStormThisRecord).WatchWarnType, AddressOf TropicalStormWatchMatch) <> 0)
        End Get
    End Property
    ''' <summary>
    ''' Return the Storm Category this advisory is for
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property StormCategory() As Integer
        Get
            Return StormCat(MaxWind(FcstHour))
        End Get

    End Property
    ''' <summary>
    ''' Returns the actual storm category literally (Hurricane, Tropical Storm, etc.. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property StormCategroyDesc() As String
        Get
            Dim StormCatBegin As String = "Depression "
            Dim SelectedStorm As Short = CurrentStormThisRecord
            ' 34 and 64 knots are the tropical storm and hurricane thresholds. Below 34 the text
            ' stays "Depression ".
            If MaxWind(FcstHour) >= 34 Then
                StormCatBegin = "Tropical Storm "
            End If
            If MaxWind(FcstHour) >= 64 Then
                StormCatBegin = "Hurricane "
                ' The name only changes at hurricane strength. The Cyclone test runs last, so it
                ' overrides Typhoon when both conditions hold.
                If Advisory1(SelectedStorm).InitLon > 180 Then
                    StormCatBegin = "Typhoon "
                End If
                If Advisory1(SelectedStorm).InitLat < 0 Or Advisory1(SelectedStorm).InitLon > 260 Then
                    StormCatBegin = "Cyclone "
                End If
            End If
            ' The result keeps a trailing space, e.g. "Typhoon ". Callers comparing it must trim.
            Return StormCatBegin
        End Get

    End Property
    ''' <summary>
    ''' Returns the advisory number and suffix of the current advisory
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AdvisoryNumber() As String
        Get
            ' Str puts a leading space before non-negative numbers, and Trim removes it. Example:
            ' number 12 with suffix "A" gives "#12A".
            Return "#" & (Str(Advisory1(CurrentStormThisRecord).AdvyNumber) & Advisory1(CurrentStormThisRecord).AdvySuffix).Trim
        End Get
    End Property
    Public ReadOnly Property MaxCategory() As Integer
        Get
            If MaxWind Is Nothing OrElse MaxWind.Length = 0 Then Return 0
            ' A VB array bound is the upper index, so temppoints has Length + 1 slots and the
            ' extra one stays 0. Example: winds {45, 80, 65} sort to {0, 45, 65, 80}, and the last
            ' element, 80, is the maximum.
            Dim temppoints(MaxWind.Length) As Short
            ' The sort works on a copy so the shared MaxWind array keeps its forecast-hour order.
            Array.Copy(MaxWind, temppoints, MaxWind.Length)
            Array.Sort(temppoints)
            Dim i As Integer = temppoints(temppoints.Length - 1)

            Return StormCat(i)
        End Get
    End Property
    ''' <summary>
    ''' Using FcstHour, returns a date object based on the Current Advisory. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AdvisoryDate() As Date
        Get
            Dim tmp1 As String = String.Empty
            Dim tmp2 As String = String.Empty
            Dim tmp3 As String = String.Empty

            GetLongDayDate(FcstHour, tmp1, tmp2, tmp3)
            ' GetLongDayDate fills the day, date and time strings that AdvisoryDateTime joins as
            ' "day, date at time". Only the date string is returned here, converted implicitly to
            ' Date.
            Return tmp2
        End Get
    End Property
    ''' <summary>
    ''' Using fcsthour, returns a date object containing day and EsToTimeString
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AdvisoryDateAndTime() As Date
        Get
            Dim tmp1 As String = String.Empty
            Dim tmp2 As String = String.Empty
            Dim tmp3 As String = String.Empty

            GetLongDayDate(FcstHour, tmp1, tmp2, tmp3)
            Dim M As DateTime = CDate(tmp2)
            ' Only the hour is used. With fewer than three space-separated parts, the result is
            ' midnight of the date.
            Dim theTime() As String = tmp3.TrimStart.Split(" ")
            If theTime.Length > 2 Then
                If theTime(1).Trim.ToUpper = "AM" Then
                    M = M.AddHours(CInt(theTime(0)) Mod 12)
                Else
                    ' Example: "5 PM" followed by one more part adds 17 hours.
                    M = M.AddHours((CInt(theTime(0)) Mod 12) + 12)
                End If
            End If
            Return M
        End Get
    End Property
    ''' <summary>
    ''' Returns the Selected Storm for this advisory
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Storm() As Storm
        Get
            Return _storm
        End Get
    End Property
#End Region

#Region "New"

    Public Sub New(ByVal advisoryText As String, ByVal theStorm As Storm)
        ' An early exit leaves _advText empty and _storm Nothing. Every section method then
        ' returns String.Empty, and HeaderText cannot read Storm.Name.
        If advisoryText Is Nothing Then Exit Sub
        If advisoryText.Trim.Length = 0 Then Exit Sub
        If advisoryText.Contains("was not downloaded") Then Exit Sub

        _advText = advisoryText
        _storm = theStorm

        ' CompareMethod.Text makes each search case-insensitive and returns the first match only.
        ' The first "..." marks where the bulletin starts.
        locBulletin = InStr(_advText, "...", CompareMethod.Text)
        locSummary = InStr(_advText, "summary of", CompareMethod.Text)
        locWatchWarn = InStr(_advText, "watches and warn", CompareMethod.Text)
        locDiscussion48Outlook = InStr(_advText, "discussion and 48", CompareMethod.Text)
        locHazards = InStr(_advText, "hazards aff", CompareMethod.Text)
        locNextAdvisory = InStr(_advText, "next adv", CompareMethod.Text)
        locForecaster = InStr(_advText, "forecaster", CompareMethod.Text)
        If locForecaster > 0 Then
            ' InStr throws for a start below 1, so the search is skipped when the heading is
            ' missing. It finds the carriage return that ends the forecaster line.
            locForecasterToBreak = InStr(locForecaster, _advText, vbCr)
        End If

        locDiscussionNumber = InStr(_advText, "discussion number", CompareMethod.Text)
        locForecastPositions = InStr(_advText, "forecast positions", CompareMethod.Text)
        If locForecastPositions > 0 Then
            ' "$$" after the forecast positions heading ends that section and starts
            ' PositionsForecaster.
            locForecaster2 = InStr(locForecastPositions, _advText, "$$")

        End If

    End Sub


#End Region

#Region "Functions"

    ''' <summary>
    ''' Returns the Header Text for the advisory
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HeaderText() As String
        Dim sb As New StringBuilder(100)
        sb.Append("Storm Summary for ")
        Dim selectedstorm As Short = CurrentStormThisRecord
        ' This repeats the StormCategroyDesc rules, so the two must change together.
        Dim stormCatBegin = "Depression "
        If MaxWind(FcstHour) >= 34 Then
            stormCatBegin = "Tropical Storm "
        End If
        If MaxWind(FcstHour) >= 64 Then
            stormCatBegin = "Hurricane "
            If Advisory1(selectedstorm).InitLon > 180 Then
                stormCatBegin = "Typhoon "
            End If
            If Advisory1(selectedstorm).InitLat < 0 Or Advisory1(selectedstorm).InitLon > 260 Then
                stormCatBegin = "Cyclone "
            End If
        End If
        ' This also sets _stormName, which ProperCaseText and StormBasin depend on.
        Dim sName As String = StrConv(Storm.Name, VbStrConv.ProperCase)
        _stormName = sName
        sb.Append(stormCatBegin)
        sb.Append(sName)
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Returns the Advisory Date and Time for the current Advisory
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function AdvisoryDateTime() As String
        Dim sb As New StringBuilder(100)
        Dim tmp1 As String = String.Empty
        Dim tmp2 As String = String.Empty
        Dim tmp3 As String = String.Empty

        GetLongDayDate(FcstHour, tmp1, tmp2, tmp3)
        sb.Append(tmp1)
        sb.Append(", ")
        sb.Append(tmp2)
        sb.Append(" at ")
        sb.Append(tmp3)

        Return sb.ToString

    End Function
    ''' <summary>
    ''' Returns information about the Advisory number and basin associated with this advisory
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function InformationOutput() As String
        Dim sb As New StringBuilder(100)
        sb.Append("(Output from Hurrevac, based on ")
        ' The basin comes from the shared SelectedStorm, not from the Storm passed to the
        ' constructor.
        Select Case SelectedStorm.BasinID
            Case A_PublicSubs.StormBasin.Atlantic, A_PublicSubs.StormBasin.EastPac
                sb.Append("National Hurricane Center Forecast Advisory #")
            Case A_PublicSubs.StormBasin.CentPac
                sb.Append("Central Pacific Hurricane Center Forecast Advisory #")
            Case Else
                sb.Append("Joint Typhoon Warning Center Forecast Advisory #")
        End Select
        ' Unlike AdvisoryNumber, nothing trims Str's leading space here. Example: "Advisory #
        ' 12A".
        sb.Append(Str(Advisory1(CurrentStormThisRecord).AdvyNumber) & Advisory1(CurrentStormThisRecord).AdvySuffix)
        sb.Append(")")
        sb.Append(vbCrLf)
        Return sb.ToString

    End Function
    ''' <summary>
    ''' Returns whether or not a storm is a major storm (major hurricane)
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function MajorStormModifier() As String
        ' Categories 3 and above count as major. Outside the three listed basins the text is
        ' "super ", except for cyclones.
        If StormCategory > 2 Then
            Select Case SelectedStorm.BasinID
                Case A_PublicSubs.StormBasin.Atlantic, A_PublicSubs.StormBasin.CentPac, A_PublicSubs.StormBasin.EastPac
                    Return "major "
                Case Else
                    ' StormCategroyDesc ends with a space, so Trim is needed for the comparison to
                    ' match.
                    If StormCategroyDesc.ToLower.Trim = "cyclone" Then
                        Return String.Empty
                    End If
                    Return "super "
            End Select

        End If
        Return String.Empty
    End Function
    ''' <summary>
    ''' Returns the text before the bulletin text. Typically this will return the
    ''' issuance time but could return other information. 
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function PreInformation() As String
        Dim tmp1 As String = String.Empty
        Dim tmp2 As String = String.Empty
        If locBulletin > 0 Then
            Return _advText.Substring(0, locBulletin - 1).Trim
        End If
        Return String.Empty

    End Function
    ''' <summary>
    ''' Return the bulletin text
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function BulletinText() As String
        Dim tmp1 As String = String.Empty
        Dim result As String = String.Empty
        If locBulletin > 0 AndAlso locSummary > locBulletin Then
            ' locBulletin + 2 is the 0-based index just past the three dots. Example: "..." at
            ' position 5 occupies indexes 4 to 6, so text starts at 7. The length stops right
            ' before "summary of".
            result = _advText.Substring(locBulletin + 2, locSummary - (locBulletin + 2) - 1).Trim
        Else
            Return String.Empty
        End If
        ' Line breaks are removed without adding a space, so words at line ends join unless the
        ' source has spaces there.
        tmp1 = result.Replace(vbCrLf, String.Empty)
        Return tmp1
    End Function
    ''' <summary>
    ''' Return the Summary Text of the current Advisory in Formatted Text
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function SummaryText() As String
        Dim sreturn As String = String.Empty
        Dim result() As String = Nothing
        If locSummary > 0 AndAlso locWatchWarn > locSummary Then
            ' The slice starts at its own heading and stops one character before the next heading,
            ' dropping that character. Splitting on vbCr and rejoining removes carriage returns
            ' but keeps line feeds.
            result = _advText.Substring(locSummary - 1, locWatchWarn - locSummary - 1).Trim.Split(vbCr)
        Else
            Return String.Empty
        End If
        For Each l As String In result
            sreturn = sreturn & l
        Next
        Return sreturn

    End Function
    ''' <summary>
    ''' Return the Watches and Warning text for this advisory. 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WatchesAndWarningsText() As String
        Dim sreturn As String = String.Empty
        Dim result() As String = Nothing
        If locWatchWarn > 0 AndAlso locDiscussion48Outlook > locWatchWarn Then
            result = _advText.Substring(locWatchWarn - 1, locDiscussion48Outlook - locWatchWarn - 1).Trim.Split(vbCr)
        Else
            Return String.Empty
        End If
        For Each l As String In result
            sreturn = sreturn & l
        Next
        Return sreturn

    End Function
    ''' <summary>
    ''' Returns the Discussion and 48 Hour Outlook Portions of the current advisory in non formatted text
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function DiscussionsAnd48HourOutlook() As String
        Dim sreturn As String = String.Empty
        Dim result() As String = Nothing
        ' Unlike the formatted version, this also requires the watches heading. Blank lines gain
        ' one space.
        If locWatchWarn > 0 AndAlso locDiscussion48Outlook > locWatchWarn AndAlso locHazards > locDiscussion48Outlook Then
            result = _advText.Substring(locDiscussion48Outlook - 1, locHazards - locDiscussion48Outlook - 1).Trim.Split(vbCr)
        Else
            Return String.Empty
        End If
        For Each l As String In result
            If l.Trim.Length = 0 Then
                l = l & " "
            End If
            sreturn = sreturn & l
        Next

        Return sreturn

    End Function
    ''' <summary>
    ''' Returns the Discussion and 48 Hour Outlook Portions of the current advisory in formatted text.
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function DiscussionsAnd48HourOutlookFormatted() As String
        Dim sreturn As String = String.Empty
        Dim result() As String = Nothing

        If locDiscussion48Outlook > 0 AndAlso locHazards > locDiscussion48Outlook Then
            sreturn = _advText.Substring(locDiscussion48Outlook - 1, locHazards - locDiscussion48Outlook - 1).Trim
        Else
            Return String.Empty
        End If
        ' Order matters. "..." becomes ", " before double spaces collapse, and dashes then become
        ' line breaks. The collapse runs once, so four spaces become two.
        sreturn = sreturn.Replace("...", ", ")
        sreturn = sreturn.Replace(vbCrLf, " ")
        sreturn = sreturn.Replace("  ", " ")
        sreturn = sreturn.Replace(" -", vbCrLf)
        sreturn = sreturn.Replace("- ", vbCrLf)
        sreturn = sreturn.Replace(".  ", ". ")
        Return ProperCaseText(sreturn)

    End Function
    ''' <summary>
    ''' Returns the Hazards portion of the Advisory text
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function HazardsText() As String
        Dim sreturn As String = String.Empty
        Dim result() As String = Nothing
        If locHazards > 0 AndAlso locNextAdvisory > locHazards Then
            result = _advText.Substring(locHazards - 1, locNextAdvisory - locHazards - 1).Trim.Split(vbCr)
        Else
            Return String.Empty
        End If
        For Each l As String In result
            sreturn = sreturn & l
        Next
        Return sreturn

    End Function
    ''' <summary>
    ''' Returns the Next Advisory Portion of the Advisory Text
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function NextAdvisoryText() As String
        Dim sreturn As String = String.Empty
        Dim result() As String = Nothing
        If locNextAdvisory > 0 AndAlso locForecaster > locNextAdvisory Then
            result = _advText.Substring(locNextAdvisory - 1, locForecaster - locNextAdvisory - 1).Trim.Split(vbCr)
        Else
            Return String.Empty
        End If
        For Each l As String In result
            sreturn = sreturn & l
        Next

        Return sreturn
    End Function
    ''' <summary>
    ''' Returns the Forecaster's name(s) for the current Advisory (if available)
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function Forecaster() As String
        Dim sreturn As String = String.Empty
        Dim result() As String = Nothing
        ' There is no -1 here, so the slice ends exactly at the carriage return and keeps the
        ' whole forecaster line.
        If locForecaster > 0 AndAlso locForecasterToBreak > locForecaster Then
            result = _advText.Substring(locForecaster - 1, locForecasterToBreak - locForecaster).Trim.Split(vbCr)
        Else
            Return String.Empty
        End If
        For Each l As String In result
            sreturn = sreturn & l

        Next
        Return sreturn
    End Function
    ''' <summary>
    ''' Returns the Discussion Number text for the current advisory
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function DiscussionNumberText() As String
        Dim sreturn As String = String.Empty
        Dim result() As String = Nothing
        If locForecaster > 0 AndAlso locDiscussionNumber > locForecaster AndAlso locForecastPositions > locDiscussionNumber Then
            result = _advText.Substring(locDiscussionNumber - 1, locForecastPositions - locDiscussionNumber - 1).Trim.Split(vbCr)
        Else
            Return String.Empty
        End If
        For Each l As String In result
            sreturn = sreturn & l
        Next
        Return sreturn
    End Function
    ''' <summary>
    ''' Returns the discussion number for the current advisory in formatted text
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function DiscussionNumberAllText() As String
        Dim sreturn As String = String.Empty
        Dim result() As String = Nothing
        If locForecasterToBreak > 0 AndAlso locForecastPositions > locForecasterToBreak Then
            ' Starts at the carriage return that ends the forecaster line and runs to the forecast
            ' positions heading.
            result = _advText.Substring(locForecasterToBreak - 1, locForecastPositions - locForecasterToBreak - 1).Trim.Split(vbCr)
        Else
            Return String.Empty
        End If
        For Each l As String In result
            If l.Trim.Length = 0 Then
                l = l & " "
            End If
            sreturn = sreturn & l
        Next

        Return sreturn
    End Function
    ''' <summary>
    ''' Returns the Discussion Number Text in Formatted Sections
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function DiscussionNumberTextFormatted() As String
        Dim sreturn As String = String.Empty
        Dim mystring As String = String.Empty
        Dim result() As String = Nothing
        If locDiscussionNumber > 0 AndAlso locForecastPositions > locDiscussionNumber Then
            result = _advText.Substring(locDiscussionNumber - 1, locForecastPositions - locDiscussionNumber - 1).Trim.Split(vbCr)
            mystring = _advText.Substring(locDiscussionNumber - 1, locForecastPositions - locDiscussionNumber - 1).Trim
        Else
            Return String.Empty
        End If

        If result.Length > 3 Then
            Dim myLoc As Integer = InStr(mystring, result(2))
            If myLoc > 0 Then
                ' myLoc is 1-based, so myLoc + length skips the third line and the carriage return
                ' after it.
                mystring = mystring.Substring(myLoc + result(2).Length, mystring.Length - (myLoc + result(2).Length)).Trim
                mystring = mystring.Replace("...", ", ")
                mystring = mystring.Replace(vbCrLf, " ")
                mystring = mystring.Replace("  ", " ")
                mystring = mystring.Replace(" -", vbCrLf)
                mystring = mystring.Replace("- ", vbCrLf)
                mystring = mystring.Replace(".  ", ". ")


                mystring = result(0) & vbCrLf & "-----------------------" & result(1) & result(2) & vbCrLf & vbCrLf & mystring
            End If
        End If
        Return ProperCaseText(mystring)

    End Function
    ''' <summary>
    ''' Returns any text pertaining to remaining advisory positions. 
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function ForecastPositionsText() As String
        Dim sreturn As String = String.Empty
        Dim result() As String = Nothing
        If locForecastPositions > 0 AndAlso locForecaster2 > locForecastPositions Then
            result = _advText.Substring(locForecastPositions - 1, locForecaster2 - locForecastPositions - 1).Trim.Split(vbCr)

        Else
            Return String.Empty
        End If
        For Each l As String In result
            If l.Trim.Length = 0 Then
                l = l & " "
            End If
            sreturn = sreturn & l
        Next

        Return sreturn

    End Function
    ''' <summary>
    ''' Returns the List of Forecasters from the Positions Portion of the advisory (if available)
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function PositionsForecaster() As String
        Dim sreturn As String = String.Empty
        Dim result() As String = Nothing

        If locForecaster2 > 0 Then
            ' Runs from "$$" to the end of the text but leaves off the final character.
            result = _advText.Substring(locForecaster2 - 1, _advText.Length - locForecaster2 - 1).Trim.Split(vbCr)
        Else
            Return String.Empty
        End If
        For Each l As String In result
            ' Blank and whitespace-only lines are dropped.
            If l.Trim.Length > 0 AndAlso l.Trim <> vbCrLf Then
                sreturn = sreturn & l
            End If
        Next
        Return sreturn

    End Function

    ''' <summary>
    ''' Returns the full text of the Advisory 
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function FullAdvisoryText() As String
        ' Each piece keeps its line feed after the split. Blank pieces gain one space.
        Dim result() As String = _advText.Split(vbCr)
        Dim sreturn As String = String.Empty
        For Each l As String In result
            If l.Trim.Length = 0 Then
                l = l & " "
            End If
            sreturn = sreturn & l
        Next
        Return sreturn
    End Function

    ''' <summary>
    ''' Returns any text passed into it and proper cases the text. 
    ''' </summary>
    ''' <param name="theText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ProperCaseText(ByVal theText As String) As String
        ' Capitalises the first letter of each line, the character after ". ", and a lone " i ".
        ' The text is lowered before the pattern runs.
        Dim r As Regex = New Regex("^[a-z]|\b\. [a-z0-9]?| i ", RegexOptions.Multiline)
        theText = theText.ToUpper
        theText = r.Replace(theText.ToLower(), New MatchEvaluator(AddressOf eval))
        ' Restores the storm name's capitals. String.Replace throws on an empty search string, so
        ' StormName must be set first.
        theText = theText.Replace(StormName.ToLower, StormName)
        theText = theText.Replace("monday", "Monday")
        theText = theText.Replace("tuesday", "Tuesday")
        theText = theText.Replace("wednesday", "Wednesday")
        theText = theText.Replace("thursday", "Thursday")
        theText = theText.Replace("friday", "Friday")
        theText = theText.Replace("saturday", "Saturday")
        theText = theText.Replace("sunday", "Sunday")


        Return theText
    End Function

    Private Function StormBasin() As String
        ' Matching is by StormName, so HeaderText must have run first.
        Dim theStorm As StormInfo = Array.Find(ArchiveStormStats, AddressOf FindStormName)
        Select Case theStorm.BasinID
            Case A_PublicSubs.StormBasin.Atlantic
                Return "Atlantic"
            Case A_PublicSubs.StormBasin.CentPac
                Return "Central Pacific"
            Case A_PublicSubs.StormBasin.EastPac
                Return "East Pacific"
            Case A_PublicSubs.StormBasin.SouthPac
                Return "South Pacific"
            Case A_PublicSubs.StormBasin.WestPac
                Return "West Pacific"
            Case Else
                Return String.Empty
        End Select

    End Function
    Private Function StormBasinID() As A_PublicSubs.StormBasin
        Return SelectedStorm.BasinID

    End Function

    Private Function FindStormName(ByVal theStorm As StormInfo) As Boolean
        If theStorm.StormName Is Nothing Then
            Return False
        End If

        ' Case and surrounding spaces are ignored. Entries with no name never match.
        Return theStorm.StormName.Trim.ToLower = StormName.Trim.ToLower


    End Function

    Private Function eval(ByVal m As Match) As String
        Return m.ToString.ToUpper
    End Function
    ''' <summary>
    ''' Matching function used to match Hurricane Warning in an array
    ''' </summary>
    ''' <param name="warnings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function HurricaneWarningMatch(ByVal warnings As Short) As Boolean
        ' From these matchers: 1 is a hurricane warning, 2 a hurricane watch, 3 a tropical storm
        ' warning and 4 a tropical storm watch.
        Return warnings = 1
    End Function
    ''' <summary>
    ''' Matching function used to match Hurricane Watch in an array
    ''' </summary>
    ''' <param name="warnings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function HurricaneWatchMatch(ByVal warnings As Short) As Boolean
        Return warnings = 2
    End Function
    ''' <summary>
    ''' Matching function used to match Tropical Storm Warning in an array
    ''' </summary>
    ''' <param name="warnings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TropicalStormWarningMatch(ByVal warnings As Short) As Boolean
        Return warnings = 3
    End Function
    ''' <summary>
    ''' Matching function used to match Tropical Storm Watch in an array
    ''' </summary>
    ''' <param name="warnings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TropicalStormWatchMatch(ByVal warnings As Short) As Boolean
        Return warnings = 4
    End Function
#End Region

End Class
