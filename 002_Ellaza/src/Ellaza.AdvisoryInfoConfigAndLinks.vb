' Decodes one packed advisory record into the per-storm arrays, reads the communication and alert
' settings files into form fields, and rebuilds the web-link branches of two settings trees from
' an XML list. In the advisory record each field is one character whose code minus 32 is the
' value, so a field's position in the line fixes its meaning. LoadAdvisoryInfo writes
' AdvisoryStats for any advisory but fills FcstPoints only for a storm's last advisory.
' LoadConfigFile reuses file number 1 for every read and pauses MainTimer while it runs, then
' restores the timer's earlier state.
Imports System.Data.OleDb
Imports MapSuiteCore
Imports euro.methods
Imports System.Windows.Forms
Imports System.Xml
Imports System.Threading
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports System.Windows.Forms.DataVisualization.Charting
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports System.Drawing.Drawing2D
Imports Syncfusion.Windows.Forms.Tools.TreeNavigator
Imports PowerTCP
Imports GemBox
Imports EO.Pdf
Imports Syncfusion.Windows.Forms.PivotGrid
Imports PowerTCP.Zip.X
Imports PowerTCP.Zip
Imports System.Security.Permissions

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Relies on stormNumber and advNumber indexing existing AdvisoryStats entries, and on
    ''' StormStats(stormNumber).NumberOfAdvisories being set before the call, since that count
    ''' decides whether the forecast points are rebuilt.
    ''' </summary>
    Private Sub LoadAdvisoryInfo(ByVal stormNumber As Integer, ByVal advNumber As Integer, ByVal ThisAdvisoryLine As String, ByVal stmFileName As String)
        Dim MoHold As String = String.Empty
        Dim DayHold As String = String.Empty
        Dim YrHold As String = String.Empty
        Dim HrHold As String = String.Empty

        Dim AdvNumHold As Short
        Dim Adv2NumHold As Short
        Dim AdvSubHold As String
        Dim ValHold As Short
        Dim BasinSelectHold As Short

        Dim theDate As DateTime

        Dim ALatHold As Single
        Dim ALonHold As Single


        ' The first character picks a suffix for the advisory number: a decoded value of 3, 4 or 5
        ' adds A, B or C, and any other value adds nothing. For example "#" (code 35) decodes to 3
        ' and gives suffix A.
        ValHold = Asc(Mid(ThisAdvisoryLine, 1, 1)) - 32
        AdvNumHold = ValHold
        Select Case AdvNumHold
            Case Is = 1
                AdvSubHold = ""
            Case Is = 3
                AdvSubHold = "A"
            Case Is = 4
                AdvSubHold = "B"
            Case Is = 5
                AdvSubHold = "C"
            Case Else
                AdvSubHold = ""
        End Select

        ValHold = Asc(Mid(ThisAdvisoryLine, 2, 1)) - 32
        Adv2NumHold = ValHold

        ' Str puts a leading space before a non-negative number, which Trim removes. A
        ' second-character value of 12 with suffix A gives "12A".
        AdvisoryStats(stormNumber, advNumber).AdvisoryNumber = Trim(Str(Adv2NumHold) & AdvSubHold)
        ValHold = Asc(Mid(ThisAdvisoryLine, 9, 1)) - 32
        AdvisoryStats(stormNumber, advNumber).MaxWindKts = ValHold

        ValHold = Asc(Mid(ThisAdvisoryLine, 4, 1)) - 32
        ' Month, day and hour are zero-padded to two digits by prefixing 0 and keeping the last
        ' two characters: 3 gives "03" and 11 gives "11".
        MoHold = Strings.Right("0" & Trim(Str(ValHold)), 2)

        ValHold = Asc(Mid(ThisAdvisoryLine, 5, 1)) - 32
        DayHold = Strings.Right("0" & Trim(Str(ValHold)), 2)

        ValHold = Asc(Mid(ThisAdvisoryLine, 6, 1)) - 32
        HrHold = Strings.Right("0" & Trim(Str(ValHold)), 2)

        ' The two-digit year is the pair of characters just before ".stm" in the file name,
        ' matched without regard to case. For "ab1234.stm" InStr returns 7, and Mid from position
        ' 5 yields "12". Without ".stm" YrHold stays empty, and CInt on it below throws.
        BasinSelectHold = InStr(LCase(stmFileName), ".stm")
        If BasinSelectHold > 0 Then YrHold = Mid(stmFileName, BasinSelectHold - 2, 2)
        AdvisoryStats(stormNumber, advNumber).DateTimeZ = MoHold & "/" & DayHold & "/" & YrHold & " " & HrHold

        ' ToFourDigitYear expands the two-digit year by the invariant calendar's two-digit-year
        ' rule. The month, day and hour strings convert implicitly to integers, and an
        ' out-of-range value such as month 13 makes the constructor throw.
        theDate = New DateTime(System.Globalization.CultureInfo.InvariantCulture.Calendar.ToFourDigitYear(CInt(YrHold)), MoHold, DayHold, HrHold, 0&, 0&)

        ' Basin codes above 6 make latitudes negative. Codes above 3 store longitudes as 360 minus
        ' the value. These tests are repeated for every position read below.
        BasinSelectHold = Asc(Mid(ThisAdvisoryLine, 3, 1)) - 32

        ' Each coordinate is a whole-degree character plus a hundredths character. Latitude 25 and
        ' 50 give 25.5, which basin code 7 turns into -25.5. Longitude 80 and 30 give 80.3, which
        ' basin code 4 turns into 279.7.
        ALatHold = Asc(Mid(ThisAdvisoryLine, 10, 1)) - 32
        ValHold = Asc(Mid(ThisAdvisoryLine, 11, 1)) - 32
        AdvisoryStats(stormNumber, advNumber).PastPoints.Lat = ALatHold + (ValHold / 100)
        If BasinSelectHold > 6 Then AdvisoryStats(stormNumber, advNumber).PastPoints.Lat = -AdvisoryStats(stormNumber, advNumber).PastPoints.Lat

        ALonHold = Asc(Mid(ThisAdvisoryLine, 12, 1)) - 32
        ValHold = Asc(Mid(ThisAdvisoryLine, 13, 1)) - 32
        AdvisoryStats(stormNumber, advNumber).PastPoints.Lon = ALonHold + (ValHold / 100)
        If BasinSelectHold > 3 Then AdvisoryStats(stormNumber, advNumber).PastPoints.Lon = 360 - AdvisoryStats(stormNumber, advNumber).PastPoints.Lon

        ' Only a storm's most recent advisory refreshes the forecast track. Slot 0 repeats the
        ' current wind and position just stored in AdvisoryStats.
        If advNumber = StormStats(stormNumber).NumberOfAdvisories Then
            FcstPoints(stormNumber, 0).MaxWnd = AdvisoryStats(stormNumber, advNumber).MaxWindKts
            FcstPoints(stormNumber, 0).Lat = AdvisoryStats(stormNumber, advNumber).PastPoints.Lat
            FcstPoints(stormNumber, 0).Lon = AdvisoryStats(stormNumber, advNumber).PastPoints.Lon

            ' Forecast slots 1 to 5 each read five characters starting 17 positions apart (26, 43,
            ' 60, 77, 94): wind, whole latitude, hundredths of latitude, whole longitude and
            ' hundredths of longitude. They follow the same basin sign and 360 rules as the
            ' current position.
            FcstPoints(stormNumber, 1).MaxWnd = Asc(Mid(ThisAdvisoryLine, 26, 1)) - 32
            ALatHold = Asc(Mid(ThisAdvisoryLine, 27, 1)) - 32
            ValHold = Asc(Mid(ThisAdvisoryLine, 28, 1)) - 32
            If BasinSelectHold > 6 Then FcstPoints(stormNumber, 1).Lat = -(ALatHold + (ValHold / 100)) Else FcstPoints(stormNumber, 1).Lat = ALatHold + (ValHold / 100)

            ALonHold = Asc(Mid(ThisAdvisoryLine, 29, 1)) - 32
            ValHold = Asc(Mid(ThisAdvisoryLine, 30, 1)) - 32
            If BasinSelectHold > 3 Then FcstPoints(stormNumber, 1).Lon = 360 - (ALonHold + (ValHold / 100)) Else FcstPoints(stormNumber, 1).Lon = ALonHold + (ValHold / 100)

            FcstPoints(stormNumber, 2).MaxWnd = Asc(Mid(ThisAdvisoryLine, 43, 1)) - 32
            ALatHold = Asc(Mid(ThisAdvisoryLine, 44, 1)) - 32
            ValHold = Asc(Mid(ThisAdvisoryLine, 45, 1)) - 32
            If BasinSelectHold > 6 Then FcstPoints(stormNumber, 2).Lat = -(ALatHold + (ValHold / 100)) Else FcstPoints(stormNumber, 2).Lat = ALatHold + (ValHold / 100)

            ALonHold = Asc(Mid(ThisAdvisoryLine, 46, 1)) - 32
            ValHold = Asc(Mid(ThisAdvisoryLine, 47, 1)) - 32
            If BasinSelectHold > 3 Then FcstPoints(stormNumber, 2).Lon = 360 - (ALonHold + (ValHold / 100)) Else FcstPoints(stormNumber, 2).Lon = ALonHold + (ValHold / 100)

            FcstPoints(stormNumber, 3).MaxWnd = Asc(Mid(ThisAdvisoryLine, 60, 1)) - 32
            ALatHold = Asc(Mid(ThisAdvisoryLine, 61, 1)) - 32
            ValHold = Asc(Mid(ThisAdvisoryLine, 62, 1)) - 32
            If BasinSelectHold > 6 Then FcstPoints(stormNumber, 3).Lat = -(ALatHold + (ValHold / 100)) Else FcstPoints(stormNumber, 3).Lat = ALatHold + (ValHold / 100)

            ALonHold = Asc(Mid(ThisAdvisoryLine, 63, 1)) - 32
            ValHold = Asc(Mid(ThisAdvisoryLine, 64, 1)) - 32
            If BasinSelectHold > 3 Then FcstPoints(stormNumber, 3).Lon = 360 - (ALonHold + (ValHold / 100)) Else FcstPoints(stormNumber, 3).Lon = ALonHold + (ValHold / 100)

            FcstPoints(stormNumber, 4).MaxWnd = Asc(Mid(ThisAdvisoryLine, 77, 1)) - 32
            ALatHold = Asc(Mid(ThisAdvisoryLine, 78, 1)) - 32
            ValHold = Asc(Mid(ThisAdvisoryLine, 79, 1)) - 32
            If BasinSelectHold > 6 Then FcstPoints(stormNumber, 4).Lat = -(ALatHold + (ValHold / 100)) Else FcstPoints(stormNumber, 4).Lat = ALatHold + (ValHold / 100)

            ALonHold = Asc(Mid(ThisAdvisoryLine, 80, 1)) - 32
            ValHold = Asc(Mid(ThisAdvisoryLine, 81, 1)) - 32
            If BasinSelectHold > 3 Then FcstPoints(stormNumber, 4).Lon = 360 - (ALonHold + (ValHold / 100)) Else FcstPoints(stormNumber, 4).Lon = ALonHold + (ValHold / 100)

            FcstPoints(stormNumber, 5).MaxWnd = Asc(Mid(ThisAdvisoryLine, 94, 1)) - 32
            ALatHold = Asc(Mid(ThisAdvisoryLine, 95, 1)) - 32
            ValHold = Asc(Mid(ThisAdvisoryLine, 96, 1)) - 32
            If BasinSelectHold > 6 Then FcstPoints(stormNumber, 5).Lat = -(ALatHold + (ValHold / 100)) Else FcstPoints(stormNumber, 5).Lat = ALatHold + (ValHold / 100)

            ALonHold = Asc(Mid(ThisAdvisoryLine, 97, 1)) - 32
            ValHold = Asc(Mid(ThisAdvisoryLine, 98, 1)) - 32
            If BasinSelectHold > 3 Then FcstPoints(stormNumber, 5).Lon = 360 - (ALonHold + (ValHold / 100)) Else FcstPoints(stormNumber, 5).Lon = ALonHold + (ValHold / 100)

            ' Slots 6 and 7 take slot 5's position. Their MaxWnd values are not set here.
            FcstPoints(stormNumber, 6).Lon = FcstPoints(stormNumber, 5).Lon
            FcstPoints(stormNumber, 6).Lat = FcstPoints(stormNumber, 5).Lat
            FcstPoints(stormNumber, 7).Lon = FcstPoints(stormNumber, 6).Lon
            FcstPoints(stormNumber, 7).Lat = FcstPoints(stormNumber, 6).Lat
        End If
    End Sub

    Private Sub LoadConfigFile()
        Dim ResultHold As String
        Dim DecodedText As String
        Dim TextHold As String
        Dim DecodeFileName As String
        Dim CountHold As Short
        Dim LineHold As String
        Dim ConfigFileName As String
        Dim TimerWasOn As Boolean
        Dim ErrorMessage As String

        ' The timer is paused while the files are read and restored at the end, even when a read
        ' fails, because each Try catches its own errors.
        If MainTimer.Enabled Then TimerWasOn = True Else TimerWasOn = False
        MainTimer.Enabled = False

        ConfigFileName = " "
        LineHold = " "
        CountHold = 0
        TextHold = " "

        Try
            ConfigFileName = Folders.HurrevacAppDataDirectory & "\comms.cfg"
            ' Input reads fields in sequence, so this order must match the layout of comms.cfg. A
            ' short or malformed file jumps to the Catch: fields already read keep their new
            ' values, while later fields and the basin paths keep their previous ones.
            FileOpen(1, ConfigFileName, OpenMode.Input)
            Input(1, AutoStatusCheck)
            Input(1, AutoStatusIntervalMinutes)
            Input(1, AutoDownloadWanted)
            Input(1, ProxySetting)
            Input(1, ProxyUserName)
            Input(1, ProxyPassword)
            Input(1, HurrevacUserName)
            FileClose()
            ' Basin directory slots 1 to 5 are assigned only after comms.cfg has been read
            ' completely.
            BasinSTMFilePath(1) = Folders.STMFileDirectoryATL
            BasinSTMFilePath(2) = Folders.STMFileDirectoryEPC
            BasinSTMFilePath(3) = Folders.STMFileDirectoryCPC
            BasinSTMFilePath(4) = Folders.STMFileDirectoryWPC
            BasinSTMFilePath(5) = Folders.STMFileDirectorySPC
        Catch ex As Exception
            ' FileClose with no argument closes every open file, which frees file number 1 so the
            ' next FileOpen on it can succeed. After a failure a message is shown and loading goes
            ' on with the next file.
            FileClose()
            ErrorMessage = " An error has occurred in loading " & ConfigFileName
            MsgBox(ErrorMessage, MsgBoxStyle.OkOnly)
        End Try

        ResultHold = ""

        Try
            ConfigFileName = Folders.HurrevacAppDataDirectory & "\comms3.cfg"
            FileOpen(1, ConfigFileName, OpenMode.Input)
            Input(1, HTTPSWanted)
            FileClose()
        Catch ex As Exception
            FileClose()
            MsgBox(" An error has occurred in loading " & ConfigFileName & CRLF(1) & "Error: " & ex.Message, MsgBoxStyle.OkOnly)
        End Try

        DecodedText = " "
        DecodeFileName = Folders.HurrevacAppDataDirectory & "\comms2.cfg"
        ' DecodedText is reset to a single space before each DecodeText call, and whatever it
        ' holds afterwards is stored. As a result the value decoded from comms2a.cfg replaces the
        ' ProxyPassword read from comms.cfg.
        DecodeText(DecodedText, DecodeFileName)
        HurrevacPassword = DecodedText

        DecodedText = " "
        DecodeFileName = Folders.HurrevacAppDataDirectory & "\comms2a.cfg"
        DecodeText(DecodedText, DecodeFileName)
        ProxyPassword = DecodedText

        Try
            ConfigFileName = Folders.HurrevacAppDataDirectory & "\alerts.cfg"
            FileOpen(1, ConfigFileName, OpenMode.Input)
            ' The ten alert settings are read into AlertMessage in file order. The email password
            ' comes separately from alerts2.cfg below.
            Input(1, AlertMessage.EmailHost)
            Input(1, AlertMessage.EmailUserName)
            Input(1, AlertMessage.SenderEmailAddress)
            Input(1, AlertMessage.RecipientEmailAddress)
            Input(1, AlertMessage.AlertMessagingOn)
            Input(1, AlertMessage.ATLAlertsOn)
            Input(1, AlertMessage.EPACAlertsOn)
            Input(1, AlertMessage.CPACAlertsOn)
            Input(1, AlertMessage.WPACAlertsOn)
            Input(1, AlertMessage.SPACAlertsOn)
            FileClose()
        Catch ex As Exception
            FileClose()
            ErrorMessage = " An error has occurred in loading " & ConfigFileName
            MsgBox(ErrorMessage, MsgBoxStyle.OkOnly)
        End Try

        DecodedText = " "
        DecodeFileName = Folders.HurrevacAppDataDirectory & "\alerts2.cfg"
        DecodeText(DecodedText, DecodeFileName)
        AlertMessage.EmailPassword = DecodedText

        If TimerWasOn Then MainTimer.Enabled = True Else MainTimer.Enabled = False
    End Sub

    Private Sub LoadLinks()
        ' Both trees' "web resources" nodes are filled from the same WebLink list. A link with no
        ' Name or Url attribute gets an empty string from GetAttribute.
        Dim doc As XmlDocument = xmlFiles.LoadXMLFile(CurrentUserFolders.HurrevacAppDataDirectory + "\ExternalLinks.xml")
        Dim linkList As XmlNodeList = doc.SelectNodes("/HurrevacLinks/WebLink")
        Dim templateNode As TreeNodeAdv = FindTopLevelNodeByText("web resources", ActiveSettingsTreeView)
        Dim ArchivetemplateNode As TreeNodeAdv = FindTopLevelNodeByText("web resources", ArchiveSettingsTreeView)
        ActiveSettingsTreeView.Nodes.Remove(templateNode)
        ArchiveSettingsTreeView.Nodes.Remove(ArchivetemplateNode)
        ' Each template gets one child per link (its name, with the address in Tag) and goes back
        ' at the end of its tree.
        For Each webNode As TreeNodeAdv In New TreeNodeAdv() {templateNode, ArchivetemplateNode}
            ' Clearing the old children first keeps repeated calls from duplicating links.
            webNode.Nodes.Clear()
            For Each link As XmlElement In linkList
                Dim linkNode As New TreeNodeAdv(link.GetAttribute("Name"))
                linkNode.Tag = link.GetAttribute("Url")
                webNode.Nodes.Add(linkNode)
            Next
        Next
        ActiveSettingsTreeView.Nodes.Add(templateNode)
        ArchiveSettingsTreeView.Nodes.Add(ArchivetemplateNode)
    End Sub

End Class
