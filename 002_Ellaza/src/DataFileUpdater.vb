' Decides whether a remote data file is newer than the local copy by reading the HTTP
' Last-Modified header and comparing it with the local file's last write time under
' DataFileLocation, and downloads the file into that folder when it is newer. Each call creates
' its own WebClient, clears ErrorMessage first, and on an exception stores the message there and
' returns False. The settings object must come through the constructor that takes it, because
' every method reads DataFileLocation from it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Net
Imports System.IO

Public Class DataFileUpdater
    ''' <summary>
    ''' Passed to the settings' Password member when DownloadFileLatestVersionPW builds its
    ''' credentials.
    ''' </summary>
    Private _key As String = "frodo"
    Private _settings As DataDownloadUpdateSettings
    ''' <summary>
    ''' Holds the message of the last exception caught by a check or download, and is reset to
    ''' Nothing at the start of each call.
    ''' </summary>
    Public Property ErrorMessage As String

    Sub New(ByVal settings As DataDownloadUpdateSettings)
        _settings = settings
    End Sub
    Sub New()
    End Sub

    ''' <summary>
    ''' fileLocation is joined to fileName with no separator, so it must end with one. Returns True
    ''' only after a download.
    ''' </summary>
    Public Function DownloadFileLatestVersionPW(ByVal fileLocation As String, ByVal fileName As String) As Boolean
        ErrorMessage = Nothing
        Dim client As WebClient = New WebClient()
        ' This is set before the Try, so an exception raised here reaches the caller rather than
        ' ErrorMessage.
        client.Credentials = New NetworkCredential(_settings.UserName, _settings.Password(_key))
        Try
            Dim remoteFileDate As DateTime
            ' The stream is opened only so that ResponseHeaders gets filled. Its body is never
            ' read, and DownloadFile requests the file a second time.
            Using st As System.IO.Stream = client.OpenRead(fileLocation & fileName)
                ' A missing Last-Modified header converts to DateTime.MinValue, which never
                ' compares as newer, so no download follows.
                remoteFileDate = Convert.ToDateTime(client.ResponseHeaders("Last-Modified"))
            End Using
            ' If the local file is absent, GetLastWriteTime gives a date in 1601, so any dated
            ' remote file counts as newer and is downloaded. Equal times return False.
            If DateTime.Compare(remoteFileDate, File.GetLastWriteTime(_settings.DataFileLocation & "\" & fileName)) > 0 Then
                client.DownloadFile(fileLocation & fileName, _settings.DataFileLocation & "\" & fileName)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorMessage = ex.Message
        Finally
            client.Dispose()
        End Try
        ' Reached only after an exception. By then Finally has already disposed the client.
        Return False
    End Function
    ''' <summary>
    ''' Runs the same date check as the download methods, but sends no credentials and downloads
    ''' nothing. An error returns False with ErrorMessage set.
    ''' </summary>
    Public Function CheckForNewFileVersion(ByVal fileLocation As String, ByVal fileName As String) As Boolean
        ErrorMessage = Nothing
        Dim client As WebClient = New WebClient()
        Try
            Dim remoteFileDate As DateTime
            Using st As System.IO.Stream = client.OpenRead(fileLocation & fileName)
                remoteFileDate = Convert.ToDateTime(client.ResponseHeaders("Last-Modified"))
            End Using
            Return (DateTime.Compare(remoteFileDate, File.GetLastWriteTime(_settings.DataFileLocation & "\" & fileName)) > 0)
        Catch ex As Exception
            ErrorMessage = ex.Message
            Return False
        Finally
            client.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Same steps as DownloadFileLatestVersionPW, except that the requests carry no credentials.
    ''' </summary>
    Public Function DownloadFileLatestVersion(ByVal fileLocation As String, ByVal fileName As String) As Boolean
        ErrorMessage = Nothing
        Dim client As WebClient = New WebClient()

        Try
            Dim remoteFileDate As DateTime
            Using st As System.IO.Stream = client.OpenRead(fileLocation & fileName)
                remoteFileDate = Convert.ToDateTime(client.ResponseHeaders("Last-Modified"))
            End Using
            If DateTime.Compare(remoteFileDate, File.GetLastWriteTime(_settings.DataFileLocation & "\" & fileName)) > 0 Then
                client.DownloadFile(fileLocation & fileName, _settings.DataFileLocation & "\" & fileName)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorMessage = ex.Message
        Finally
            client.Dispose()
        End Try
        Return False
    End Function
End Class
