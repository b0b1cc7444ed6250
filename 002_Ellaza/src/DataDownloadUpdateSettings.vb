Imports System.Xml

''' <summary>
''' Holds the data-download settings and stores them in an XML file at FilePath. Each persisted
''' setter sets _dataChanged only when the new value differs from the old one. SaveSettings and
''' LoadSettings clear the flag after they succeed, so it tracks unsaved edits.
''' </summary>
Public Class DataDownloadUpdateSettings

    Public Const SETTING_FILE_NAME As String = "HMSettings.XML"

    Private _key As String = "KEY_PLACEHOLDER"
    Private _userName As String = String.Empty
    ''' <summary>
    ''' Holds the encrypted form of the password. SaveSettings writes this text to the file as it
    ''' is, and LoadSettings reads it back the same way.
    ''' </summary>
    Private _password As String = String.Empty
    Private _dataFolder As String = String.Empty
    Private _proxyHost As String = String.Empty
    Private _proxyUserName As String = String.Empty
    Private _proxyPassword As String = String.Empty

    Private _SHP As Boolean
    Private _shpPath As String = String.Empty
    Private _KML As Boolean
    Private _kmlPath As String = String.Empty
    Private _XML As Boolean
    Private _xmlPath As String = String.Empty

    Private _scheduleTime As Integer
    Private _pauseDownload As Boolean = False

    Private _filePath As String = String.Empty
    Private _errorMessage As String = String.Empty
    ''' <summary>
    ''' Set by the property setters when a value changes, and cleared after a successful load or
    ''' save.
    ''' </summary>
    Private _dataChanged As Boolean
    Private _scriptFile As String = String.Empty
    ''' <summary>
    ''' Set to True only when LoadSettings finds no file at FilePath.
    ''' </summary>
    Private _newSettingsFile As Boolean

    ''' <summary>
    ''' Not part of change tracking, and never written to or read from the settings file.
    ''' </summary>
    Private _dataFileLocation As String

#Region " Properties "

    Public Property UserName() As String
        Get
            Return _userName
        End Get
        Set(ByVal Value As String)
            If _userName <> Value Then Me._DataChanged = True
            _userName = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter decrypts the stored text with a Simple3Des built from the caller's key, and a
    ''' blank stored value returns empty without decrypting. The setter encrypts with that key, so
    ''' the same key must be used to read the value back. The setter ignores blank input, so this
    ''' property can't clear a password, and it never sets _dataChanged.
    ''' </summary>
    Default Public Property Password(ByVal key As String) As String
        Get
            If _password.Trim.Length = 0 Then Return String.Empty
            Dim s3Des As New Simple3Des(key)
            Return s3Des.DecryptData(_password)
        End Get
        Set(ByVal p As String)
            If p.Trim.Length = 0 Then Exit Property
            Dim s3Des As New Simple3Des(key)
            _password = s3Des.EncryptData(p)
        End Set
    End Property

    Public Property DataFolder() As String
        Get
            Return _dataFolder
        End Get
        Set(ByVal Value As String)
            If _dataFolder <> Value Then Me._DataChanged = True
            _dataFolder = Value
        End Set
    End Property

    Public Property ProxyHost() As String
        Get
            Return _proxyHost
        End Get
        Set(ByVal Value As String)
            If _proxyHost <> Value Then Me._DataChanged = True
            _proxyHost = Value
        End Set
    End Property

    Public Property ProxyUserName() As String
        Get
            Return _proxyUserName
        End Get
        Set(ByVal Value As String)
            If _proxyUserName <> Value Then Me._DataChanged = True
            _proxyUserName = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same encrypt-on-set and decrypt-on-get pattern with a caller-supplied key as
    ''' Password, and blank input is ignored in the same way.
    ''' </summary>
    Public Property ProxyPassword(ByVal key As String) As String
        Get
            If _proxyPassword.Trim.Length = 0 Then Return String.Empty
            Dim s3Des As New Simple3Des(key)
            Return s3Des.DecryptData(_proxyPassword)
        End Get
        Set(ByVal p As String)
            If p.Trim.Length = 0 Then Exit Property
            Dim s3Des As New Simple3Des(key)
            _proxyPassword = s3Des.EncryptData(p)
        End Set
    End Property

    Public Property SHP() As Boolean
        Get
            Return _SHP
        End Get
        Set(ByVal Value As Boolean)
            If _SHP <> Value Then Me._DataChanged = True
            _SHP = Value
        End Set
    End Property

    Public Property SHPPath() As String
        Get
            Return _shpPath
        End Get
        Set(ByVal Value As String)
            If _shpPath <> Value Then Me._DataChanged = True
            _shpPath = Value
        End Set
    End Property

    Public Property KML() As String
        Get
            Return _KML
        End Get
        Set(ByVal Value As String)
            If _KML <> Value Then Me._DataChanged = True
            _KML = Value
        End Set
    End Property

    Public Property KMLPath() As String
        Get
            Return _kmlPath
        End Get
        Set(ByVal Value As String)
            If _kmlPath <> Value Then Me._DataChanged = True
            _kmlPath = Value
        End Set
    End Property

    Public Property XML() As Boolean
        Get
            Return _XML
        End Get
        Set(ByVal Value As Boolean)
            If _XML <> Value Then Me._DataChanged = True
            _XML = Value
        End Set
    End Property

    Public Property XMLPath() As String
        Get
            Return _xmlPath
        End Get
        Set(ByVal Value As String)
            If _xmlPath <> Value Then Me._DataChanged = True
            _xmlPath = Value
        End Set
    End Property

    Public Property ScheduleTime() As Integer
        Get
            Return _scheduleTime
        End Get
        Set(ByVal Value As Integer)
            If _scheduleTime <> Value Then Me._DataChanged = True
            _scheduleTime = Value
        End Set
    End Property

    Public Property PauseDownload() As Boolean
        Get
            Return _pauseDownload
        End Get
        Set(ByVal value As Boolean)
            If _pauseDownload <> value Then Me._DataChanged = True
            _pauseDownload = value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal Value As String)
            If _filePath <> Value Then Me._DataChanged = True
            _filePath = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return _errorMessage
        End Get
    End Property

    ''' <summary>
    ''' Public so callers can clear or force the unsaved-changes flag themselves.
    ''' </summary>
    Public Property DataChanged() As Boolean
        Get
            Return _dataChanged
        End Get
        Set(ByVal Value As Boolean)
            _dataChanged = Value
        End Set
    End Property

    ''' <summary>
    ''' Turns Nothing into an empty string, so SaveSettings can call Trim on the result.
    ''' </summary>
    Public Property ScriptFile() As String
        Get
            If _scriptFile Is Nothing Then _scriptFile = String.Empty
            Return _scriptFile
        End Get
        Set(ByVal Value As String)
            If _scriptFile <> Value Then Me._DataChanged = True
            _scriptFile = Value
        End Set
    End Property

    Public ReadOnly Property NewSettingsFile() As Boolean
        Get
            Return _newSettingsFile
        End Get
    End Property

    Public Property DataFileLocation() As String
        Get
            Return _dataFileLocation
        End Get
        Set(ByVal Value As String)
            _dataFileLocation = Value
        End Set
    End Property

#End Region

#Region " New Subs "

    ''' <summary>
    ''' Loads from FilePath before anything has assigned it, so the path is still the empty string
    ''' set at its declaration.
    ''' </summary>
    Public Sub New()
        LoadSettings()
    End Sub

    Public Sub New(ByVal filePath As String)
        ' A blank path returns before loading. Every field keeps its default, and NewSettingsFile
        ' stays False.
        If filePath.Trim.Length = 0 Then Exit Sub

        ' Must come before LoadSettings, which reads Me.FilePath. The setter marks the data as
        ' changed, but a successful load clears that again.
        Me.FilePath = filePath

        LoadSettings()

    End Sub

#End Region

#Region " Save/Load Settings "

    ''' <summary>
    ''' Writes one child element per setting under a single root. Both passwords are written as
    ''' their stored encrypted text, so the key is not needed to encrypt them here. On failure it
    ''' returns False, sets ErrorMessage, and leaves DataChanged as it was.
    ''' </summary>
    Public Function SaveSettings(ByVal key As String) As Boolean
        Dim s3Des As New Simple3Des(key)
        Try
            ' Disposing the writer at the end of the Using block closes the still-open root
            ' element and flushes the file.
            Using textWriter As XmlWriter = XmlWriter.Create(Me.FilePath)
                textWriter.WriteStartDocument()
                textWriter.WriteStartElement("HurricaneMappingSettings")

                textWriter.WriteElementString("UserName", Me.UserName.Trim)
                textWriter.WriteElementString("PW", Me._password)
                textWriter.WriteElementString("DataFolder", Me.DataFolder.Trim)
                ' A host made only of spaces is written as an empty element. Any other host is
                ' written trimmed.
                textWriter.WriteElementString("ProxyHost", CStr(IIf(Me.ProxyHost.Trim.Length = 0, String.Empty, Me.ProxyHost.Trim)))
                textWriter.WriteElementString("ProxyUserName", CStr(IIf(Me.ProxyUserName.Trim.Length = 0, String.Empty, Me.ProxyUserName.Trim)))
                textWriter.WriteElementString("ProxyPW", CStr(IIf(Me._proxyPassword.Trim.Length = 0, String.Empty, Me._proxyPassword.Trim)))
                textWriter.WriteElementString("SHP", CStr(IIf(Me.SHP, "True", "False")))
                ' The path is saved only while its format flag is on. If SHP is False, SHPPath is
                ' written as empty, so after a reload the path is gone. The KML and XML pairs
                ' below follow the same rule.
                textWriter.WriteElementString("SHPPath", CStr(IIf(Me.SHP, Me.SHPPath.Trim, String.Empty)))
                textWriter.WriteElementString("KML", CStr(IIf(Me.KML, "True", "False")))
                textWriter.WriteElementString("KMLPath", CStr(IIf(Me.KML, Me.KMLPath.Trim, String.Empty)))
                textWriter.WriteElementString("XML", CStr(IIf(Me.XML, "True", "False")))
                textWriter.WriteElementString("XMLPath", CStr(IIf(Me.XML, Me.XMLPath.Trim, String.Empty)))
                textWriter.WriteElementString("ScheduleTime", Me.ScheduleTime.ToString.Trim)
                textWriter.WriteElementString("PauseDownload", CStr(IIf(Me.PauseDownload, "True", "False")))
                textWriter.WriteElementString("ScriptFile", Me.ScriptFile.Trim)

            End Using
        Catch ex As System.IO.IOException
            Me._errorMessage = "The settings file is already in use, and cannot be updated.  Please close any programs using the settings file, and try the save again." + vbCrLf + vbCrLf + "Error: " + ex.Message
            Return False
        Catch ex As Exception
            Me._errorMessage = "An error occurred saving the settings.  Please try the save again, or close and reopen the settings application, and try again.  If this problem persists, please contact Brightwater Labs" + vbCrLf + vbCrLf + "Error: " + ex.Message
            Return False
        End Try

        ' Runs only after the writer has been disposed without error, so the flag is cleared only
        ' once the file has been written.
        Me.DataChanged = False
        Return True

    End Function

    ''' <summary>
    ''' Walks every node and acts only on start elements whose names match a known setting. Element
    ''' order doesn't matter, names it doesn't know are ignored, and a repeated element overwrites
    ''' the earlier value. If an error happens partway through, the fields read so far keep their
    ''' new values.
    ''' </summary>
    Private Function LoadSettings() As Boolean

        Try
            Using textReader As XmlReader = XmlReader.Create(Me.FilePath)

                While textReader.Read()

                    ' The root element also passes this check, but it matches no case and is
                    ' skipped.
                    If Not textReader.IsStartElement Then Continue While
                    Select Case textReader.Name
                        Case "UserName" : Me.UserName = textReader.ReadString()
                        ' Assigns the encrypted text directly instead of going through the
                        ' Password setter, which would encrypt it a second time.
                        Case "PW" : Me._password = textReader.ReadString()
                        Case "DataFolder" : Me.DataFolder = textReader.ReadString()
                        Case "ProxyHost" : Me.ProxyHost = textReader.ReadString()
                        Case "ProxyUserName" : Me.ProxyUserName = textReader.ReadString()
                        Case "ProxyPW" : Me._proxyPassword = textReader.ReadString()
                        ' Converts the text to Boolean implicitly. "True" and "False", as
                        ' SaveSettings writes them, convert correctly. Any other text throws,
                        ' which the general handler catches.
                        Case "SHP" : Me.SHP = textReader.ReadString()
                        Case "SHPPath" : Me.SHPPath = textReader.ReadString()
                        Case "KML" : Me.KML = textReader.ReadString()
                        Case "KMLPath" : Me.KMLPath = textReader.ReadString()
                        Case "XML" : Me.XML = textReader.ReadString()
                        Case "XMLPath" : Me.XMLPath = textReader.ReadString()
                        ' An empty or non-numeric value makes CInt throw, and the general handler
                        ' catches it. Settings read before this element keep their values.
                        Case "ScheduleTime" : Me.ScheduleTime = CInt(textReader.ReadString())
                        Case "PauseDownload" : Me.PauseDownload = textReader.ReadString()
                        Case "ScriptFile" : Me.ScriptFile = textReader.ReadString()
                    End Select

                End While
            End Using

        Catch ex As System.IO.FileNotFoundException
            Me._newSettingsFile = True
        Catch ex As System.IO.IOException
            Me._errorMessage = "There was an error loading the download settings from the settings file.  You can try again, or input the settings and press 'Save'." + vbCrLf + vbCrLf + "Error: " + ex.Message
            Return False
        Catch ex As Exception
            Me._errorMessage = "There was an error loading the download settings from the settings file.  You can try again, or input the settings and press 'Save'." + vbCrLf + vbCrLf + "Error: " + ex.Message
            Return False
        End Try
        ' Clears the change flag that the property setters raised while the file was being read.
        Me.DataChanged = False
        Return True

    End Function

#End Region

End Class
