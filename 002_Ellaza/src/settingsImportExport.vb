' Defines settingsImportExport, the object that the XmlSerializer-based helpers in xmlFiles write
' to and read from the user's settings file, along with the TimeLineItem entries it holds. Its
' public read/write properties are what gets serialized, while read-only ones such as
' StandardExtent, LocalExtent and the two Rectangle properties are not written. Several getters do
' not simply return their field. Time zone values fall back to UserSelectedTimeZone when a
' sentinel is stored. The extent coordinates are read from MapStandardExtent and MapLocalExtent,
' so saving captures the current map state, while loading fills the private fields behind
' StandardExtent and LocalExtent.
Imports System.Xml
Imports ThinkGeo.MapSuite.Core

Public Class settingsImportExport
    ''' <summary>
    ''' Sentinel meaning no time zone name has been stored. TimeZoneName then reports the selected
    ''' zone's standard name instead.
    ''' </summary>
    Private Const DEFVAL As String = "DEFAULT_VALUE"

    'Main map extents to save a user's extent settings
    'as well a Local Area extent
    Private _autoStatusCheck As Boolean = True
    Private _downloadSchedule As Integer = 10
    Private _httpProxy As String = String.Empty
    Private _https As Boolean = False
    Private _timeZoneName As String = DEFVAL
    ''' <summary>
    ''' -99 is the sentinel checked by TimeZoneOffset. Any other stored value is returned as is.
    ''' </summary>
    Private _TimeZoneOffset As Nullable(Of Integer) = -99

    Private _selectedCounties() As Integer
    Private _riverGageStates() As String
    Private _inundationCounties() As String
    ''' <summary>
    ''' Stays Nothing until the TimeLines getter first runs.
    ''' </summary>
    Private _timeLines() As TimeLineItem


    Private _useCustomSet As Boolean = False
    Private _useAutoStatusCheck As Boolean
    Private _useDownloadScheduleTime As Boolean
    Private _useSecureDownloads As Boolean
    Private _useSelectedTimezone As Boolean
    Private _useCustomTimezoneOffset As Boolean

    ''' <summary>
    ''' Backing coordinates for StandardExtent. They are written only by the StandardExtent
    ''' coordinate setters, which deserialization calls.
    ''' </summary>
    Private _stdULX As Double
    Private _stdULY As Double
    Private _stdLRX As Double
    Private _stdLRY As Double

    ''' <summary>
    ''' Backing coordinates for LocalExtent, filled the same way by the LocalExtent coordinate
    ''' setters.
    ''' </summary>
    Private _locULX As Double
    Private _locULY As Double
    Private _locLRX As Double
    Private _locLRY As Double

    Private _useFullMapExtent As Boolean
    Private _useLocalMapExtent As Boolean

    Private _countyID As Integer

    ''' <summary>
    ''' These reference-type fields start as new instances, unlike the array fields above, which
    ''' stay Nothing until assigned.
    ''' </summary>
    Private _legendItems As New MapLegendItems()
    Private _autoDetectProxy As Boolean = True

    Private _autoStatusChanged As Boolean = False
    Private _decisionArcLocation As Integer = 1
    Private _defaultAtlantic As Boolean = True
    Private _defaultCentPac As Boolean
    Private _defaultEastPac As Boolean
    Private _defaultSouthPac As Boolean
    Private _defaultWestPac As Boolean
    Private _displayWindTags As Boolean
    Private _lastWindProbsDate As Date
    Private _lastWindProbsFileName As String
    Private _rangeMark As New RangeMark
    Private _stormInfoBox_X As Integer = 18
    Private _stormInfoBox_Y As Integer = 16
    Private _windSpeedMPH As Boolean = True
    Private _windTagsActive As New WindTagCollection
    Private _windTagsArchive As New WindTagCollection

#Region " Properties "
    Public Property LegendItems() As MapLegendItems
        Get
            Return _legendItems
        End Get
        Set(ByVal value As MapLegendItems)
            _legendItems = value
        End Set
    End Property

    Public Property AutoDetectProxySettings() As Boolean
        Get
            Return _autoDetectProxy
        End Get
        Set(ByVal value As Boolean)
            _autoDetectProxy = value
        End Set
    End Property

    Public Property AutoStatusChanged() As Boolean
        Get
            Return _autoStatusChanged
        End Get
        Set(ByVal value As Boolean)
            _autoStatusChanged = value
        End Set
    End Property

    Public Property AutoStatusCheck() As Boolean
        Get
            Return Me._autoStatusCheck
        End Get
        Set(ByVal value As Boolean)
            Me._autoStatusCheck = value
        End Set
    End Property

    Public Property DecisionArcLocation() As Integer
        Get
            Return _decisionArcLocation
        End Get
        Set(ByVal value As Integer)
            _decisionArcLocation = value
        End Set
    End Property

    Public Property DefaultAtlantic() As Boolean
        Get
            Return _defaultAtlantic
        End Get
        Set(ByVal value As Boolean)
            _defaultAtlantic = value
        End Set
    End Property

    Public Property DefaultCentralPacific() As Boolean
        Get
            Return _defaultCentPac
        End Get
        Set(ByVal value As Boolean)
            _defaultCentPac = value
        End Set
    End Property

    Public Property DefaultEastPacific() As Boolean
        Get
            Return _defaultEastPac
        End Get
        Set(ByVal value As Boolean)
            _defaultEastPac = value
        End Set
    End Property

    Public Property DefaultSouthPacific() As Boolean
        Get
            Return _defaultSouthPac
        End Get
        Set(ByVal value As Boolean)
            _defaultSouthPac = value
        End Set
    End Property

    Public Property DefaultWestPacific() As Boolean
        Get
            Return _defaultWestPac
        End Get
        Set(ByVal value As Boolean)
            _defaultWestPac = value
        End Set
    End Property

    Public Property DisplayWindTags() As Boolean
        Get
            Return _displayWindTags
        End Get
        Set(ByVal value As Boolean)
            _displayWindTags = value
        End Set
    End Property

    Public Property DownLoadScheduleTime() As Integer
        Get
            Return Me._downloadSchedule
        End Get
        Set(ByVal value As Integer)
            Me._downloadSchedule = value
        End Set
    End Property

    Public Property HTTPProxy() As String
        Get
            Return Me._httpProxy
        End Get
        Set(ByVal value As String)
            Me._httpProxy = value
        End Set
    End Property

    Public Property InundationCounties() As String()
        Get
            Return _inundationCounties
        End Get
        Set(ByVal value As String())
            _inundationCounties = value
        End Set
    End Property

    Public Property LastWindProbabilities() As Date
        Get
            Return _lastWindProbsDate
        End Get
        Set(ByVal value As Date)
            _lastWindProbsDate = value
        End Set
    End Property

    Public Property LastWindProbabilitiesFileName() As String
        Get
            Return _lastWindProbsFileName
        End Get
        Set(ByVal value As String)
            _lastWindProbsFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Built from the private fields on every call, so it reflects the values last loaded through
    ''' the LocalExtent coordinate setters, not MapLocalExtent. Being read-only, it is not saved by
    ''' XmlSerializer.
    ''' </summary>
    Public ReadOnly Property LocalExtent() As RectangleShape
        Get
            Return New RectangleShape(_locULX, _locULY, _locLRX, _locLRY)
        End Get
    End Property

    ''' <summary>
    ''' Getter and setter use different storage. Serialization reads the X of MapLocalExtent's
    ''' upper-left point, while deserialization stores into _locULX for LocalExtent. Reading this
    ''' property right after setting it returns the map value, not the one just set.
    ''' </summary>
    Public Property LocalExtentULX() As Double
        Get
            Return MapLocalExtent.UpperLeftPoint.X
        End Get
        Set(ByVal value As Double)
            _locULX = value
        End Set
    End Property

    Public Property LocalExtentULY() As Double
        Get
            Return MapLocalExtent.UpperLeftPoint.Y
        End Get
        Set(ByVal value As Double)
            _locULY = value
        End Set
    End Property

    Public Property LocalExtentLRX() As Double
        Get
            Return MapLocalExtent.LowerRightPoint.X
        End Get
        Set(ByVal value As Double)
            _locLRX = value
        End Set
    End Property

    Public Property LocalExtentLRY() As Double
        Get
            Return MapLocalExtent.LowerRightPoint.Y
        End Get
        Set(ByVal value As Double)
            _locLRY = value
        End Set
    End Property

    Public Property Range_Mark() As RangeMark
        Get
            Return Me._rangeMark
        End Get
        Set(ByVal value As RangeMark)
            Me._rangeMark = value
        End Set
    End Property

    Public Property RiverGageStates() As String()
        Get
            Return Me._riverGageStates
        End Get
        Set(ByVal value As String())
            Me._riverGageStates = value
        End Set
    End Property

    Public Property SecureDownloads() As Boolean
        Get
            Return Me._https
        End Get
        Set(ByVal value As Boolean)
            Me._https = value
        End Set
    End Property

    Public Property SelectedCounties() As Integer()
        Get
            Return Me._selectedCounties
        End Get
        Set(ByVal value As Integer())
            Me._selectedCounties = value
        End Set
    End Property

    ''' <summary>
    ''' Built from the private fields, so it shows the coordinates last loaded from the file rather
    ''' than the current MapStandardExtent.
    ''' </summary>
    Public ReadOnly Property StandardExtent() As RectangleShape
        Get
            Return New RectangleShape(_stdULX, _stdULY, _stdLRX, _stdLRY)
        End Get
    End Property

    ''' <summary>
    ''' Example: saving writes MapStandardExtent.UpperLeftPoint.X. Loading passes that number to
    ''' this setter, which stores it in _stdULX, the first argument StandardExtent gives to
    ''' RectangleShape.
    ''' </summary>
    Public Property StandardExtentULX() As Double
        Get
            Return MapStandardExtent.UpperLeftPoint.X
        End Get
        Set(ByVal value As Double)
            _stdULX = value
        End Set
    End Property

    Public Property StandardExtentULY() As Double
        Get
            Return MapStandardExtent.UpperLeftPoint.Y
        End Get
        Set(ByVal value As Double)
            _stdULY = value
        End Set
    End Property

    Public Property StandardExtentLRX() As Double
        Get
            Return MapStandardExtent.LowerRightPoint.X
        End Get
        Set(ByVal value As Double)
            _stdLRX = value
        End Set
    End Property

    Public Property StandardExtentLRY() As Double
        Get
            Return MapStandardExtent.LowerRightPoint.Y
        End Get
        Set(ByVal value As Double)
            _stdLRY = value
        End Set
    End Property

    Public Property StormInfoBox_X() As Integer
        Get
            Return _stormInfoBox_X
        End Get
        Set(ByVal value As Integer)
            _stormInfoBox_X = value
        End Set
    End Property

    Public Property StormInfoBox_Y() As Integer
        Get
            Return _stormInfoBox_Y
        End Get
        Set(ByVal value As Integer)
            _stormInfoBox_Y = value
        End Set
    End Property

    ''' <summary>
    ''' Never returns Nothing: an empty array is created and kept on first read, so callers can loop
    ''' over it directly even after Nothing has been assigned.
    ''' </summary>
    Public Property TimeLines() As TimeLineItem()
        Get
            If _timeLines Is Nothing Then _timeLines = New TimeLineItem() {}
            Return _timeLines
        End Get
        Set(ByVal value As TimeLineItem())
            _timeLines = value
        End Set
    End Property

    ''' <summary>
    ''' With the sentinel stored, the getter reads UserSelectedTimeZone, first setting it to the
    ''' machine's local zone if it is Nothing, and returns its StandardName. Serializing therefore
    ''' writes a real zone name, and loading that file stores the name in place of the sentinel.
    ''' </summary>
    Public Property TimeZoneName() As String
        Get
            If _timeZoneName = DEFVAL Then
                If UserSelectedTimeZone Is Nothing Then UserSelectedTimeZone = TimeZoneInfo.Local
                Return UserSelectedTimeZone.StandardName
            Else
                Return _timeZoneName
            End If
        End Get
        Set(ByVal value As String)
            _timeZoneName = value
        End Set
    End Property

    ''' <summary>
    ''' Example: with -99 stored and UserSelectedTimeZone at a base offset of -3:30, TimeSpan.Hours
    ''' gives -3, so the minutes are dropped. A stored 5 returns 5. Assigning -99 through the setter
    ''' brings back the fallback.
    ''' </summary>
    Public Property TimeZoneOffset() As Integer
        Get
            Dim defOffset As Integer = -99
            If _TimeZoneOffset = defOffset Then
                Return UserSelectedTimeZone.BaseUtcOffset.Hours
            Else
                Return CInt(_TimeZoneOffset)
            End If
        End Get
        Set(ByVal value As Integer)
            _TimeZoneOffset = value
        End Set
    End Property

    Public Property UseAutoStatusCheck() As Boolean
        Get
            Return Me._useAutoStatusCheck
        End Get
        Set(ByVal value As Boolean)
            Me._useAutoStatusCheck = value
        End Set
    End Property

    Public Property UseCustomTimezonrOffset() As Boolean
        Get
            Return Me._useCustomTimezoneOffset
        End Get
        Set(ByVal value As Boolean)
            Me._useCustomTimezoneOffset = value
        End Set
    End Property

    Public Property UseDownloadScheduleTime() As Boolean
        Get
            Return Me._useDownloadScheduleTime
        End Get
        Set(ByVal value As Boolean)
            Me._useDownloadScheduleTime = value
        End Set
    End Property

    Public Property UseFullMapExtent() As Boolean
        Get
            Return _useFullMapExtent
        End Get
        Set(ByVal value As Boolean)
            _useFullMapExtent = value
        End Set
    End Property

    Public Property UseLocalMapExtent() As Boolean
        Get
            Return _useLocalMapExtent
        End Get
        Set(ByVal value As Boolean)
            _useLocalMapExtent = value
        End Set
    End Property

    Public Property UseSecureDownloads() As Boolean
        Get
            Return Me._useSecureDownloads
        End Get
        Set(ByVal value As Boolean)
            Me._useSecureDownloads = value
        End Set
    End Property

    Public Property UseSelectedTimeZone() As Boolean
        Get
            Return Me._useSelectedTimezone
        End Get
        Set(ByVal value As Boolean)
            Me._useSelectedTimezone = value
        End Set
    End Property

    ''' <summary>
    ''' Shared, so it is not part of the serialized settings. The leading backslash lets callers
    ''' append it directly to a folder path.
    ''' </summary>
    Public Shared ReadOnly Property UserSettingsFileName() As String
        Get
            Return "\UserSettings.xml"
        End Get
    End Property

    Public Property WindSpeedMPH() As Boolean
        Get
            Return _windSpeedMPH
        End Get
        Set(ByVal value As Boolean)
            _windSpeedMPH = value
        End Set
    End Property

    Public Property WindTagsActive() As WindTagCollection
        Get
            Return _windTagsActive
        End Get
        Set(ByVal value As WindTagCollection)
            _windTagsActive = value
        End Set
    End Property

    Public Property WindTagsArchive() As WindTagCollection
        Get
            Return _windTagsArchive
        End Get
        Set(ByVal value As WindTagCollection)
            _windTagsArchive = value
        End Set
    End Property

    ''' <summary>
    ''' Always Nothing. Being read-only, it is skipped by XmlSerializer.
    ''' </summary>
    Public ReadOnly Property StandardExtentRectangle() As Object
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property LocalExtentRectangle() As Object
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' MemberwiseClone copies fields shallowly. The arrays, LegendItems, Range_Mark and both wind
    ''' tag collections are shared with the original, so changing their contents through the clone
    ''' changes the original too.
    ''' </summary>
    Public Function Clone() As settingsImportExport
        Return DirectCast(Me.MemberwiseClone(), settingsImportExport)
    End Function
#End Region

End Class

''' <summary>
''' One time-line entry held in settingsImportExport.TimeLines and serialized with it. Each property
''' only stores its value.
''' </summary>
Public Class TimeLineItem
    Private _event As String
    Private _offset As Decimal
    Private _Action As String

    Public Property StormEvent() As String
        Get
            Return Me._event
        End Get
        Set(ByVal value As String)
            Me._event = value
        End Set
    End Property

    Public Property Offset() As Decimal
        Get
            Return Me._offset
        End Get
        Set(ByVal value As Decimal)
            Me._offset = value
        End Set
    End Property

    Public Property Action() As String
        Get
            Return Me._Action
        End Get
        Set(ByVal value As String)
            Me._Action = value
        End Set
    End Property
End Class

''' <summary>
''' Groups shared helpers that serialize or deserialize any object to an XML file with a plain
''' XmlDocument loader. It also keeps instance state for a file type and for a file name chosen in a
''' save dialog.
''' </summary>
Public Class xmlFiles
    Public Enum XMLFileType
        ImportExport
    End Enum

    ''' <summary>
    ''' Names returned by ImportExportItems. Each must be distinct, because Dictionary.Add throws
    ''' ArgumentException on a repeated key.
    ''' </summary>
    Private _importExport() As String = {"stormname", "advisory", "WindRingEllipse", "WindDonutEllipse", "WindSwath", _
                                         "ErrorSwath", "ErrorSwathPlus34", "ErrorSwathEXT", "ErrorEllipse", "ErrorEllipsePlus34", _
                                         "StormSymbol", "RainDay1", "RainDay2", "RainDay3", "RiverGages", "DALMELIATides", "NumberOfAnalyzedStorm_Lines", _
                                         "NumberOfAnalyzedStorm_Points", "NumberOfAnalyzedStorm_FcstLines", "NumberOfAnalyzedStorm_FcstPoints", "StormLabel", _
                                         "NumberOfAnalyzedStorm_FcstLabels", "NumberOfAnalyzedStorm_34KtSwaths", "NumberOfAnalyzedStorm_50KtSwaths", _
                                         "NumberOfAnalyzedStorm_64KtSwaths", "FutureTrackAhead", "RangeMarks", "CustomAnnotations", "WindTags", "MEOWs", _
                                         "AdvisoryOverlays", "PlaceNames", "NumberOfAnalyzedStorm_AdvyOverlays", "LatLonHacks", "BriefingDisplay", _
                                         "BriefingDisplayTypeLessSpecific", "RiversLayers"}
    ''' <summary>
    ''' Set only by GetFileName when the dialog is not cancelled.
    ''' </summary>
    Private _fileName As String

    Private _fileType As XMLFileType

    ''' <summary>
    ''' Returns an empty XmlDocument instead of failing when the file is missing or the path does
    ''' not end in ".xml". EndsWith is case-sensitive here, so "settings.XML" yields an empty
    ''' document. Setting XmlResolver to Nothing stops Load from fetching external DTDs or entities.
    ''' </summary>
    Public Shared Function LoadXMLFile(ByVal path As String) As XmlDocument
        If IO.File.Exists(path) AndAlso path.EndsWith(".xml") Then
            Dim triggerDoc As New XmlDocument()
            triggerDoc.XmlResolver = Nothing
            triggerDoc.Load(path)
            Return triggerDoc
        Else
            Return New XmlDocument()
        End If
    End Function

    ''' <summary>
    ''' The writer and serializer are created before the Try, so an unwritable path, or a type
    ''' XmlSerializer cannot handle, throws to the caller. Only a failure inside Serialize returns
    ''' False, and Using closes the writer whether Serialize succeeds or throws.
    ''' </summary>
    Public Shared Function SaveSettingsFile(ByVal path As String, ByVal settingsObj As Object) As Boolean
        Dim writer As New System.IO.StreamWriter(path)
        Dim x As New System.Xml.Serialization.XmlSerializer(settingsObj.GetType)
        Try
            Using writer
                x.Serialize(writer, settingsObj)
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' settingsObj supplies only the type; the result is the newly deserialized instance. A missing
    ''' file throws from the StreamReader constructor. A Deserialize failure instead returns the
    ''' Boolean False boxed as Object, so the result's type then differs from settingsObj's.
    ''' </summary>
    Public Shared Function LoadSettingsFile(ByVal path As String, ByVal settingsObj As Object) As Object
        Dim reader As New System.IO.StreamReader(path)
        Dim x As New System.Xml.Serialization.XmlSerializer(settingsObj.GetType)

        Try
            Using reader
                settingsObj = x.Deserialize(reader)
            End Using
        Catch ex As Exception
            Return False
        End Try

        Return settingsObj
    End Function

    ''' <summary>
    ''' Builds a new dictionary on each read, keyed by the names in _importExport with empty-string
    ''' values. Keys are case-sensitive by default.
    ''' </summary>
    Public ReadOnly Property ImportExportItems() As Dictionary(Of String, String)
        Get
            Dim retVar As New Dictionary(Of String, String)

            For Each itm As String In Me._importExport
                retVar.Add(itm, String.Empty)
            Next

            Return retVar
        End Get
    End Property

    ''' <summary>
    ''' Stores only the file type. _fileName stays Nothing until GetFileName runs.
    ''' </summary>
    Public Sub New(ByVal xmlType As XMLFileType)

        Me._fileType = xmlType
    End Sub

    ''' <summary>
    ''' Suggests the selected storm's name as the file name and opens in the user's personal
    ''' documents folder. Any dialog result other than Cancel stores and returns the chosen path. On
    ''' Cancel it returns an empty string and _fileName keeps its earlier value.
    ''' </summary>
    Private Function GetFileName() As String
        Dim sf As New SaveFileDialog
        Dim fname As String = String.Empty

        If SelectedStorm.StormName Is Nothing Then
            sf.FileName = String.Empty
        Else
            sf.FileName = SelectedStorm.StormName
        End If

        sf.DefaultExt = "xml"
        sf.Filter = "XML files (*.xml)|*.xml"
        sf.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        If sf.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            Me._fileName = sf.FileName
            fname = sf.FileName
        End If

        sf.Dispose()

        Return fname
    End Function

End Class
