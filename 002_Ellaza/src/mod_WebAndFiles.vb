Imports System.IO
Imports System.Net

''' <summary>
''' Web downloads from the data site and the program's file routines. Every download goes through
''' a WebClient that carries the download settings read by LoadConfigFile: the user name and
''' password, the proxy with its own user name and password, and the HTTPS choice.
''' </summary>
Module mod_WebAndFiles

    '*************** Web downloads ****************

    ''' <summary>
    ''' Fetches url into localFile as DownloadFile does. ok is True once the server answered, with
    ''' the file or with its error page (which the callers find by its DOCTYPE line); when no answer
    ''' comes (no connection), ok is False, nothing is raised and no file is left behind.
    ''' </summary>
    Public Sub GetWebFile(ByVal url As String, ByVal localFile As String, Optional ByRef ok As Boolean = False)
        ok = False
        Try
            DownloadFile(url, localFile)
            ok = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fetches url into localFile. When the server answers with an error (401, 404 ...), its error
    ''' page is saved in place of the file: the callers then find it with
    ''' CheckDownloadedFileForHTTP, the TITLE test on filesizes.txt and the unzip check. When no
    ''' answer comes at all (no connection, proxy refused), the error is raised to the caller.
    ''' </summary>
    Public Sub DownloadFile(ByVal url As String, ByVal localFile As String)
        MakeFolderFor(localFile)
        Using client As WebClient = NewWebClient()
            Try
                client.DownloadFile(WebAddress(url), localFile)
            Catch ex As WebException When ex.Response IsNot Nothing
                SaveErrorPage(ex.Response, localFile)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' True when the file at url is newer (by its Last-Modified date) than localFile, or when
    ''' localFile does not exist. False when the server cannot be reached or has no such file.
    ''' </summary>
    Public Function IsWebFileNewer(ByVal url As String, ByVal localFile As String) As Boolean
        Try
            Using client As WebClient = NewWebClient()
                Dim remoteFileDate As DateTime
                ' The stream is opened only to get the response headers.
                Using st As Stream = client.OpenRead(WebAddress(url))
                    remoteFileDate = Convert.ToDateTime(client.ResponseHeaders("Last-Modified"))
                End Using
                If Not File.Exists(localFile) Then Return True
                Return DateTime.Compare(remoteFileDate, File.GetLastWriteTime(localFile)) > 0
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fetches url into localFile only when the web copy is newer than the local one.
    ''' </summary>
    Public Sub GetLatestFileVersion(ByVal url As String, ByVal localFile As String)
        If IsWebFileNewer(url, localFile) Then GetWebFile(url, localFile)
    End Sub

    ''' <summary>
    ''' Fetches the latest wind probabilities archive into WindProbabilitiesDirectory when the web
    ''' copy is newer. True only when a new LatestWindProbs.zip was received.
    ''' </summary>
    Public Function DownLoadLatestWindProbFile() As Boolean
        Dim WebFile As String = PrimaryWebSiteURL & "/WindProbs/LatestWindProbs.zip"
        Dim LocalFile As String = Folders.WindProbabilitiesDirectory & "\LatestWindProbs.zip"
        Dim Received As Boolean = False
        If IsWebFileNewer(WebFile, LocalFile) Then GetWebFile(WebFile, LocalFile, Received)
        Return Received
    End Function

    Private Function NewWebClient() As WebClient
        Dim client As New WebClient()
        If Not String.IsNullOrWhiteSpace(HurrevacUserName) Then
            client.Credentials = New NetworkCredential(HurrevacUserName.Trim, If(HurrevacPassword, String.Empty).Trim)
        End If
        ' With automatic detection the system proxy that WebClient uses by default is kept.
        Dim AutoDetect As Boolean = CurrentSetupSettings IsNot Nothing AndAlso CurrentSetupSettings.AutoDetectProxySettings
        If Not AutoDetect AndAlso Not String.IsNullOrWhiteSpace(ProxySetting) Then
            Dim proxy As New WebProxy(ProxySetting.Trim)
            If Not String.IsNullOrWhiteSpace(ProxyUserName) Then
                proxy.Credentials = New NetworkCredential(ProxyUserName.Trim, If(ProxyPassword, String.Empty).Trim)
            End If
            client.Proxy = proxy
        End If
        Return client
    End Function

    ''' <summary>
    ''' With HTTPS wanted, an http address is asked for over https.
    ''' </summary>
    Private Function WebAddress(ByVal url As String) As String
        If HTTPSWanted AndAlso url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Then Return "https://" & url.Substring(7)
        Return url
    End Function

    ''' <summary>
    ''' Creates the folder a download goes to (for example a new year's advisory text folder).
    ''' </summary>
    Private Sub MakeFolderFor(ByVal localFile As String)
        Dim NamePos As Integer = Math.Max(localFile.LastIndexOf("\"c), localFile.LastIndexOf("/"c))
        If NamePos > 0 Then Directory.CreateDirectory(localFile.Substring(0, NamePos))
    End Sub

    ''' <summary>
    ''' Writes the server's error page to localFile. A response without a body gets a one-line page
    ''' whose TITLE holds the status code and text, e.g. "401 Unauthorized".
    ''' </summary>
    Private Sub SaveErrorPage(ByVal response As WebResponse, ByVal localFile As String)
        Dim Body As New MemoryStream
        Try
            Using st As Stream = response.GetResponseStream()
                st.CopyTo(Body)
            End Using
        Catch ex As Exception
        End Try
        If Body.Length > 0 Then
            File.WriteAllBytes(localFile, Body.ToArray)
        Else
            Dim HttpResponse As HttpWebResponse = TryCast(response, HttpWebResponse)
            Dim Title As String = "Error"
            If HttpResponse IsNot Nothing Then Title = CInt(HttpResponse.StatusCode) & " " & HttpResponse.StatusDescription
            File.WriteAllText(localFile, "<!DOCTYPE HTML><HTML><HEAD><TITLE>" & Title & "</TITLE></HEAD><BODY></BODY></HTML>" & vbCrLf)
        End If
        response.Close()
    End Sub

    '*************** Setup settings ****************

    ''' <summary>
    ''' Writes the settings that LoadConfigFile reads back at start: comms.cfg, comms3.cfg and
    ''' alerts.cfg in its Input order, and the three passwords, each encrypted on its own in
    ''' comms2.cfg, comms2a.cfg and alerts2.cfg (read by DecodeText). The proxy password field of
    ''' comms.cfg is left empty, since the encrypted copy replaces it on reading.
    ''' </summary>
    Public Sub SaveSetupSettings()
        Dim ConfigFileName As String = String.Empty
        ' The setup form keeps these choices in CurrentSetupSettings.
        If CurrentSetupSettings IsNot Nothing Then
            AutoStatusCheck = CurrentSetupSettings.AutoStatusCheck
            AutoStatusIntervalMinutes = CShort(CurrentSetupSettings.DownLoadScheduleTime)
            HTTPSWanted = CurrentSetupSettings.SecureDownloads
        End If
        Try
            ConfigFileName = Folders.HurrevacAppDataDirectory & "\comms.cfg"
            FileOpen(1, ConfigFileName, OpenMode.Output)
            WriteLine(1, AutoStatusCheck, AutoStatusIntervalMinutes, AutoDownloadWanted, If(ProxySetting, String.Empty), If(ProxyUserName, String.Empty), String.Empty, If(HurrevacUserName, String.Empty))
            FileClose(1)

            ConfigFileName = Folders.HurrevacAppDataDirectory & "\comms3.cfg"
            FileOpen(1, ConfigFileName, OpenMode.Output)
            WriteLine(1, HTTPSWanted)
            FileClose(1)

            ConfigFileName = Folders.HurrevacAppDataDirectory & "\alerts.cfg"
            FileOpen(1, ConfigFileName, OpenMode.Output)
            With AlertMessage
                WriteLine(1, If(.EmailHost, String.Empty), If(.EmailUserName, String.Empty), If(.SenderEmailAddress, String.Empty), If(.RecipientEmailAddress, String.Empty), .AlertMessagingOn, .ATLAlertsOn, .EPACAlertsOn, .CPACAlertsOn, .WPACAlertsOn, .SPACAlertsOn)
            End With
            FileClose(1)

            ConfigFileName = Folders.HurrevacAppDataDirectory & "\comms2.cfg"
            EncodeText(HurrevacPassword, ConfigFileName)
            ConfigFileName = Folders.HurrevacAppDataDirectory & "\comms2a.cfg"
            EncodeText(ProxyPassword, ConfigFileName)
            ConfigFileName = Folders.HurrevacAppDataDirectory & "\alerts2.cfg"
            EncodeText(AlertMessage.EmailPassword, ConfigFileName)
        Catch ex As Exception
            FileClose(1)
            TimedAlert("There was an error saving the setup settings to " & ConfigFileName & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Encrypts a password with the key DecodeText decrypts with and writes it as the whole file.
    ''' </summary>
    Private Sub EncodeText(ByVal Passwd As String, ByVal PasswordPath As String)
        Dim PasswordKey As String = "<ENCRYPTION_KEY>"
        Dim simple3DES As Simple3Des = New Simple3Des(PasswordKey)
        File.WriteAllText(PasswordPath, simple3DES.EncryptData(If(Passwd, String.Empty).Trim))
    End Sub

    '*************** Files ****************

    ''' <summary>
    ''' Copying a source file is wanted only when it was written after the destination copy.
    ''' </summary>
    Public Function SourceFileIsNewer(ByVal SourceFile As String, ByVal DestinationFile As String) As Boolean
        Return File.GetLastWriteTime(SourceFile) > File.GetLastWriteTime(DestinationFile)
    End Function

    ''' <summary>
    ''' Returns the .stm file name of SelectedStorm and sets SelectedStorm.STMFileFolder to the
    ''' folder that holds it. An archived storm passes its file name and its path comes from
    ''' ArchiveStormStats(ArchiveIndex); an active storm passes an empty string and its path comes
    ''' from StormStats(ActiveIndex).
    ''' </summary>
    Public Function GetSTMFileName(ByVal STMFileName As String) As String
        Dim FullPath As String
        If String.IsNullOrEmpty(STMFileName) Then
            FullPath = StormStats(SelectedStorm.ActiveIndex).STMFileFullPath
        Else
            FullPath = ArchiveStormStats(SelectedStorm.ArchiveIndex).STMFileFullPath
        End If
        If String.IsNullOrEmpty(FullPath) Then Return STMFileName
        Dim NamePos As Integer = InStrRev(FullPath, "\")
        SelectedStorm.STMFileFolder = Left(FullPath, Math.Max(NamePos - 1, 0))
        Return Mid(FullPath, NamePos + 1)
    End Function

    ''' <summary>
    ''' Writes archive[ArchiveYear].txt (9998, the Exercise branch of the archive tree) from the
    ''' .stm files in the five exercise folders, in the layout LoadThisYearArchiveFile reads: the
    ''' storm count; for each storm its basin, name and advisory count, then one line per advisory
    ''' (number, max wind, date/time Z, lat, lon); then one line per storm with its index, name and
    ''' .stm file name. The advisory fields are decoded as LoadAdvisoryInfo does: each character's
    ''' code less 32. With no exercise storm the file is removed, so the branch is not shown.
    ''' </summary>
    Public Sub CreateArchiveFile(ByVal ArchiveYear As String)
        Dim BasinFolders() As String = {Folders.ExerciseSTMFileDirectoryATL, Folders.ExerciseSTMFileDirectoryEPC, Folders.ExerciseSTMFileDirectoryCPC, Folders.ExerciseSTMFileDirectoryWPC, Folders.ExerciseSTMFileDirectorySPC}
        Dim BasinCodes() As String = {"ATL", "EPC", "CPC", "WPC", "SPC"}
        Dim ArchiveFile As String = Folders.HurrevacAppDataDirectory & "\archive" & ArchiveYear & ".txt"
        Dim StormBasins As New List(Of String)
        Dim StormNames As New List(Of String)
        Dim StormFiles As New List(Of String)
        Dim StormAdvisories As New List(Of List(Of String))
        Dim FileNum As Integer
        Dim TextLine As String
        Dim i As Integer

        Try
            For i = 0 To BasinFolders.Length - 1
                If String.IsNullOrEmpty(BasinFolders(i)) OrElse Not Directory.Exists(BasinFolders(i)) Then Continue For
                For Each STMFile As String In Directory.GetFiles(BasinFolders(i))
                    If Not LCase(STMFile).EndsWith(".stm") Then Continue For
                    Dim Advisories As New List(Of String)
                    FileNum = FreeFile()
                    FileOpen(FileNum, STMFile, OpenMode.Input)
                    ' The first line is the storm name; every further line is one advisory.
                    TextLine = If(EOF(FileNum), String.Empty, LineInput(FileNum))
                    StormNames.Add(Trim(TextLine))
                    Do Until EOF(FileNum)
                        TextLine = LineInput(FileNum)
                        If Len(TextLine) >= 13 Then Advisories.Add(TextLine)
                    Loop
                    FileClose(FileNum)
                    StormBasins.Add(BasinCodes(i))
                    StormFiles.Add(Path.GetFileName(STMFile))
                    StormAdvisories.Add(Advisories)
                Next
            Next

            If StormNames.Count = 0 Then
                If File.Exists(ArchiveFile) Then File.Delete(ArchiveFile)
                Exit Sub
            End If

            FileNum = FreeFile()
            FileOpen(FileNum, ArchiveFile, OpenMode.Output)
            WriteLine(FileNum, StormNames.Count)
            For i = 0 To StormNames.Count - 1
                WriteLine(FileNum, StormBasins(i), StormNames(i))
                WriteLine(FileNum, StormAdvisories(i).Count)
                ' The year is the two characters before ".stm", as in "XA_2015.stm".
                Dim YrHold As String = Mid(StormFiles(i), Math.Max(InStr(LCase(StormFiles(i)), ".stm") - 2, 1), 2)
                For Each Advisory As String In StormAdvisories(i)
                    Dim AdvSubHold As String = String.Empty
                    Select Case STMValue(Advisory, 1)
                        Case 3 : AdvSubHold = "A"
                        Case 4 : AdvSubHold = "B"
                        Case 5 : AdvSubHold = "C"
                    End Select
                    Dim BasinSelectHold As Integer = STMValue(Advisory, 3)
                    Dim Lat As Single = STMValue(Advisory, 10) + (STMValue(Advisory, 11) / 100)
                    Dim Lon As Single = STMValue(Advisory, 12) + (STMValue(Advisory, 13) / 100)
                    If BasinSelectHold > 6 Then Lat = -Lat
                    If BasinSelectHold > 3 Then Lon = 360 - Lon
                    WriteLine(FileNum, Trim(Str(STMValue(Advisory, 2)) & AdvSubHold), STMValue(Advisory, 9),
                              Right("0" & Trim(Str(STMValue(Advisory, 4))), 2) & "/" & Right("0" & Trim(Str(STMValue(Advisory, 5))), 2) & "/" & YrHold & " " & Right("0" & Trim(Str(STMValue(Advisory, 6))), 2),
                              Lat, Lon)
                Next
            Next
            For i = 0 To StormNames.Count - 1
                WriteLine(FileNum, i + 1, StormNames(i), StormFiles(i))
            Next
            FileClose(FileNum)
        Catch ex As Exception
            FileClose()
            TimedAlert("There was an error creating " & ArchiveFile & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The value stored at 1-based position Pos of an .stm advisory line: its character code less 32.
    ''' </summary>
    Private Function STMValue(ByVal AdvisoryLine As String, ByVal Pos As Integer) As Integer
        Return Asc(Mid(AdvisoryLine, Pos, 1)) - 32
    End Function

End Module
