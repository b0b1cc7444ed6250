#Region "Imports"

Imports ThinkGeo.MapSuite
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition
Imports Microsoft.VisualBasic.FileSystem
Imports System.Runtime.InteropServices

#End Region

Partial Public Class mapDraw_ThinkGeoV6
    Implements IStormRenderHelper
    Implements IDisposable
    Public Event MapExtentChanged As MapExtentChangedEventHandler
    Public Event DisplayAdvisory As DisplayAdvisoryEventHandler
    Public Event DisplayForecastHour As DisplayForecastHourEventHandler
    Public Event MapLocationClicked As MapLocationClickedEventHandler
    Public Event RefreshMap As RefreshMapEventHandler
    Private Const FORECAST_POINT_SIZE As Double = 0.05
    Private Const OFFICIAL_FORECAST_POINT_SIZE As Double = 0.1
    Private Const HURRICANE_LINE_WIDTH As Integer = 12
    Private Const TS_LINE_WIDTH As Integer = 6
    Private Const LAT_LON_LINES As String = "LatLonLines"
    Private Const WIND_PROBABILITY_ALPHA As Integer = 255

    ''' <summary>
    ''' RectangleShape takes upper-left x, upper-left y, lower-right x, lower-right y, so this box
    ''' spans x from -111.713 to 2.5 and y from -24.987 to 75.705. It is Shared and not ReadOnly, so
    ''' a reassignment anywhere affects every instance.
    ''' </summary>
    Public Shared World_Extent As New Core.RectangleShape(-111.713, 75.705, 2.5, -24.987)


    ''' <summary>
    ''' FromArgb takes alpha first and then red, green and blue, so every colour here with an alpha
    ''' of 255 is fully opaque. All of these colours are Shared and writable, so changing one
    ''' recolours every instance of the class.
    ''' </summary>
    Public Shared HURR_WARNING_LINE_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 255, 0, 0)
    Public Shared HURR_WATCH_LINE_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 255, 174, 185)
    Public Shared TS_WARNING_LINE_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 0, 0, 255)
    Public Shared TS_WATCH_LINE_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 238, 238, 0)
    ''' <summary>
    ''' Shared field initializers run in the order they are written. This line must therefore stay
    ''' below TS_WATCH_LINE_COLOR; placed above it, this field would take the colour's default value
    ''' instead.
    ''' </summary>
    Public Shared TS_WATCH_LINE_BOARDER_COLOR As Core.GeoColor = TS_WATCH_LINE_COLOR
    Public Shared ERROR_CONE_COLOR As Core.GeoColor = Core.GeoColor.StandardColors.White
    Public Shared WIND64K_COLOR As Core.GeoColor = Core.GeoColor.StandardColors.Red
    Public Shared WIND50K_COLOR As Core.GeoColor = Core.GeoColor.StandardColors.Yellow
    Public Shared WIND34K_COLOR As Core.GeoColor = Core.GeoColor.StandardColors.Blue
    Public Shared WIND64K_COLOR_LIGHT As Core.GeoColor = Core.GeoColor.StandardColors.Pink
    Public Shared WIND50K_COLOR_LIGHT As Core.GeoColor = Core.GeoColor.StandardColors.LemonChiffon
    Public Shared WIND34K_COLOR_LIGHT As Core.GeoColor = Core.GeoColor.StandardColors.LightBlue

    ''' <summary>
    ''' The rain colours form an ordered ramp from RAIN_01 to RAIN_900, one opaque colour for each
    ''' named step.
    ''' </summary>
    Public Shared RAIN_01_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 127, 255, 0)
    Public Shared RAIN_10_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 0, 205, 0)
    Public Shared RAIN_25_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 0, 139, 0)
    Public Shared RAIN_50_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 16, 78, 139)
    Public Shared RAIN_75_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 30, 144, 255)
    Public Shared RAIN_100_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 0, 178, 238)
    Public Shared RAIN_125_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 0, 238, 238)
    Public Shared RAIN_150_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 137, 104, 205)
    Public Shared RAIN_175_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 145, 44, 238)
    Public Shared RAIN_200_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 139, 0, 139)
    Public Shared RAIN_250_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 139, 0, 0)
    Public Shared RAIN_300_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 205, 0, 0)
    Public Shared RAIN_400_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 238, 64, 0)
    Public Shared RAIN_500_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 255, 127, 0)
    Public Shared RAIN_600_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 205, 133, 0)
    Public Shared RAIN_700_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 255, 215, 0)
    Public Shared RAIN_800_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 238, 238, 0)
    Public Shared RAIN_900_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 255, 255, 0)

    ''' <summary>
    ''' The wind-probability colours are ordered from the 5 step to the 90 step. The same RGB values
    ''' also appear in the rain ramp, for example 5 matches RAIN_25 and 30 matches RAIN_900.
    ''' </summary>
    Public Shared WIND_PROBS_5_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 0, 139, 0)
    Public Shared WIND_PROBS_10_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 0, 205, 0)
    Public Shared WIND_PROBS_20_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 127, 255, 0)
    Public Shared WIND_PROBS_30_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 255, 255, 0)
    Public Shared WIND_PROBS_40_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 255, 215, 0)
    Public Shared WIND_PROBS_50_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 205, 133, 0)
    Public Shared WIND_PROBS_60_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 255, 127, 0)
    Public Shared WIND_PROBS_70_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 205, 0, 0)
    Public Shared WIND_PROBS_80_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 139, 0, 0)
    Public Shared WIND_PROBS_90_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 139, 0, 139)
    ''' <summary>
    ''' River gage colours, one for each flooding level named.
    ''' </summary>
    Public Shared RIVER_GAGES_NO_FLOODING_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 0, 255, 0)
    Public Shared RIVER_GAGES_MINOR_FLOODING_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 255, 153, 0)
    Public Shared RIVER_GAGES_MODERATE_FLOODING_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 255, 0, 0)
    Public Shared RIVER_GAGES_MAJOR_FLOODING_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 204, 51, 255)
    ''' <summary>
    ''' The flood outlook colours reuse values from other tables. Imminent has the same ARGB as
    ''' HURR_WARNING_LINE_COLOR and RIVER_GAGES_MODERATE_FLOODING_COLOR, and possible matches
    ''' TS_WATCH_LINE_COLOR.
    ''' </summary>
    Public Shared FLOODS_IMMINENT_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 255, 0, 0) 'Red
    Public Shared FLOODS_LIKELY_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 255, 165, 79) 'Orange
    Public Shared FLOODS_POSSIBLE_COLOR As Core.GeoColor = Core.GeoColor.FromArgb(255, 238, 238, 0) 'Yellow

    ''' <summary>
    ''' The wind probability detail level starts at Maximum until something in the class changes it.
    ''' </summary>
    Private degree_Divides As Storm.WindProbabilityDetail = Storm.WindProbabilityDetail.Maximum
    Private wind_prob_transparency As Integer = 150

    Private _mapSettings As MapSettings

    Private _lineHeight As Integer = 22

    Private _currentAdv As Advisory
    Private _probsLabel As System.Windows.Forms.ToolStripStatusLabel


    Private _locationLabelLat As System.Windows.Forms.ToolStripStatusLabel
    Private _locationLabelLon As System.Windows.Forms.ToolStripStatusLabel


    Private _showWindProbsHasData As Boolean

    ''' <summary>
    ''' The raw click coordinates are kept as Double. LastClickedPosition reads X as longitude and Y
    ''' as latitude.
    ''' </summary>
    Private _clickedX As Double
    Private _clickedY As Double
    Private _lastRain As Rain
    Private _currentFlood As Floods
    Private _currentWindProbs As Boolean = False

    Private _daLocation As String
    Private _daTime As Integer
    Private _daSpeed As Integer

    Private _wizardStep As Integer = 0


    ''' <summary>
    ''' The three public alpha constants are defined in terms of ALPHA_DEFAULT, so editing
    ''' ALPHA_DEFAULT changes all of them at once. With 255 they are all opaque.
    ''' </summary>
    Public Const ALPHA_DEFAULT As Integer = 255
    Public Const RAIN_ALPHA As Integer = ALPHA_DEFAULT
    Public Const WIND_PROBS_ALPHA As Integer = ALPHA_DEFAULT
    Public Const RIVER_GAGES_ALPHA As Integer = ALPHA_DEFAULT

    Private _advisoryOverlaysCount As Integer = 3
    Private _alternateTrackSelection As AlternateTrack = AlternateTrack.Normal
    Private _currentArchivedWindProbsFile As String
    Private _currentExtent As Core.RectangleShape
    Private _defaultAtlanticExtent As Core.RectangleShape
    Private _defaultCentPacExtent As Core.RectangleShape
    Private _defaultDisplaySettings As DisplaySettings
    Private _defaultEastPacExtent As Core.RectangleShape
    Private _defaultExtent As Core.RectangleShape
    Private _defaultSouthPacExtent As Core.RectangleShape
    Private _defaultWestPacExtent As Core.RectangleShape
    Private _lastMovedPosition As LatLonPoint
    Private _legendItems As MapLegendItems
    Private _mapDisplaySettings As DisplaySettings
    ''' <summary>
    ''' The field starts as Nothing and is filled by the constructor. Because of the Map setter's
    ''' rule, whatever the constructor stores here decides whether Map can ever be assigned later.
    ''' </summary>
    Private _theMap As ThinkGeo.MapSuite.DesktopEdition.WinformsMap = Nothing
    Private _mouseClickLocation As System.Windows.Forms.MouseEventArgs
    Private _standardExtent As Core.RectangleShape
    Private _archiveWindProbsFileDate As DateTime
    Private _windProbsDisplayed As NHCProduct.WindStrenghKts = NHCProduct.WindStrenghKts.TropicalStorm

    ''' <summary>
    ''' The names match the Win32 GetDeviceCaps indices for logical pixels per inch along x and y.
    ''' </summary>
    Private Const LOGPIXELSX As Integer = 88
    Private Const LOGPIXELSY As Integer = 90

#Region "Properties"

    Public Property AdvisoryOverlaysCount() As Integer
        Get
            Return _advisoryOverlaysCount
        End Get
        Set(ByVal value As Integer)
            _advisoryOverlaysCount = value
        End Set
    End Property

    Public Property AlternateTrackSelection() As AlternateTrack
        Get
            Return _alternateTrackSelection
        End Get
        Set(ByVal value As AlternateTrack)
            _alternateTrackSelection = value
        End Set
    End Property

    Public Property CurrentArchivedWindProbsFile() As String
        Get
            Return _currentArchivedWindProbsFile
        End Get
        Set(ByVal value As String)
            _currentArchivedWindProbsFile = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns only the value last assigned through this setter. It does not read the
    ''' map back, so it can differ from the map's live extent after the user pans or zooms.
    ''' </summary>
    Public Property CurrentExtent() As Core.RectangleShape
        Get
            Return _currentExtent
        End Get
        Set(ByVal value As Core.RectangleShape)
            ' The rectangle is stored first so that the next line, which reads the property
            ' getter, pushes this same rectangle to the map. Map must be non-null here or the
            ' assignment throws. The refresh then redraws the map at the new extent straight away.
            _currentExtent = value
            Map.CurrentExtent = CurrentExtent
            Map.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' The default extents are read-only from outside, so only code inside this class can set them.
    ''' </summary>
    Public ReadOnly Property DefaultAtlanticExtent() As Core.RectangleShape
        Get
            Return _defaultAtlanticExtent
        End Get
    End Property

    Public ReadOnly Property DefaultCentPacExtent() As Core.RectangleShape
        Get
            Return _defaultCentPacExtent
        End Get
    End Property

    Public Property DefaultDisplaySettings() As DisplaySettings
        Get
            Return _defaultDisplaySettings
        End Get
        Set(ByVal value As DisplaySettings)
            _defaultDisplaySettings = value
        End Set
    End Property

    Public ReadOnly Property DefaultEastPacExtent() As Core.RectangleShape
        Get
            Return _defaultEastPacExtent
        End Get
    End Property

    Public ReadOnly Property DefaultExtent() As Core.RectangleShape
        Get
            Return _defaultExtent
        End Get
    End Property

    Public ReadOnly Property DefaultSouthPacExtent() As Core.RectangleShape
        Get
            Return _defaultSouthPacExtent
        End Get
    End Property

    Public ReadOnly Property DefaultWestPacExtent() As Core.RectangleShape
        Get
            Return _defaultWestPacExtent
        End Get
    End Property

    ''' <summary>
    ''' Each call builds a new LatLonPoint from the stored Doubles, so callers never share an
    ''' instance. CSng narrows to Single, and a value such as -80.123456789 comes back as about
    ''' -80.12346.
    ''' </summary>
    Public ReadOnly Property LastClickedPosition() As LatLonPoint
        Get
            Dim clickedPoint As New LatLonPoint
            clickedPoint.Lon = CSng(_clickedX)
            clickedPoint.Lat = CSng(_clickedY)
            Return clickedPoint
        End Get
    End Property

    Public ReadOnly Property LastMovedPosition() As LatLonPoint
        Get
            Return _lastMovedPosition
        End Get
    End Property

    Public Property LegendItems() As MapLegendItems
        Get
            Return _legendItems
        End Get
        Set(ByVal value As MapLegendItems)
            _legendItems = value
        End Set
    End Property

    Public Property MapDisplaySettings() As DisplaySettings
        Get
            Return _mapDisplaySettings
        End Get
        Set(ByVal value As DisplaySettings)
            _mapDisplaySettings = value
        End Set
    End Property

    ''' <summary>
    ''' The setter is write-once. It stores a value only while the field is Nothing, and the
    ''' constructor normally fills the field, so later assignments are silently ignored. Assigning
    ''' Nothing never clears the map.
    ''' </summary>
    Public Property Map() As ThinkGeo.MapSuite.DesktopEdition.WinformsMap
        Get
            Return _theMap
        End Get
        Set(ByVal value As ThinkGeo.MapSuite.DesktopEdition.WinformsMap)
            If _theMap Is Nothing Then _theMap = value
        End Set
    End Property

    Public ReadOnly Property MouseClickLocation() As System.Windows.Forms.MouseEventArgs
        Get
            Return _mouseClickLocation
        End Get
    End Property

    Public Property StandardExtent() As Core.RectangleShape
        Get
            Return _standardExtent
        End Get
        Set(ByVal value As Core.RectangleShape)
            _standardExtent = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a display string of short time, zone abbreviation, weekday name and short date, in
    ''' that order, from the local-time form of the archive file date. Under standard DateTime
    ''' rules, a value whose Kind is Unspecified is treated as UTC before conversion, and a Local
    ''' value is left as is. The weekday is passed to DayOfTheWeek as the integer form of DayOfWeek,
    ''' where Sunday is 0.
    ''' </summary>
    Public ReadOnly Property WindProbabilitiesDate() As String
        Get
            Return _archiveWindProbsFileDate.ToLocalTime.ToShortTimeString & " " & mod_DefaultSettings.TimeZoneAbbreviation(_archiveWindProbsFileDate.ToLocalTime) & " " & mod_Miscellaneous.DayOfTheWeek(CInt(_archiveWindProbsFileDate.ToLocalTime.DayOfWeek)) & " " & _archiveWindProbsFileDate.ToLocalTime.ToShortDateString
        End Get
    End Property

    Public ReadOnly Property WindProbabilitiesDateAsDate() As DateTime
        Get
            Return _archiveWindProbsFileDate
        End Get
    End Property

    Public ReadOnly Property WindProbabilitiesDisplayed() As NHCProduct.WindStrenghKts
        Get
            Return _windProbsDisplayed
        End Get
    End Property

#End Region

#Region "Initialization"

    ''' <summary>
    ''' The constructor stores the map and the status labels and creates fresh settings and legend
    ''' objects. It does not subscribe to any map events; that happens only in InitializeMap, which
    ''' must be called afterwards.
    ''' </summary>
    Public Sub New(ByVal theMap As ThinkGeo.MapSuite.DesktopEdition.WinformsMap, ByVal probsLabel As System.Windows.Forms.ToolStripStatusLabel, ByRef activeStack As MapStack, ByRef archiveStack As MapStack, ByVal locationLabelLat As System.Windows.Forms.ToolStripStatusLabel, ByVal locationLabelLon As System.Windows.Forms.ToolStripStatusLabel)
        _theMap = theMap
        _probsLabel = probsLabel
        _mapSettings = New MapSettings

        _legendItems = New MapLegendItems

        _locationLabelLat = locationLabelLat
        _locationLabelLon = locationLabelLon

        ' Two separate DisplaySettings objects are created, so edits to MapDisplaySettings do not
        ' alter DefaultDisplaySettings. Both receive the same defaults, which gives the two a
        ' matching starting point.
        Me.DefaultDisplaySettings = New DisplaySettings
        Me.MapDisplaySettings = New DisplaySettings
        SetDisplayItemsDefaults(Me.MapDisplaySettings)
        SetDisplayItemsDefaults(Me.DefaultDisplaySettings)
    End Sub
    ''' <summary>
    ''' Call this to initialize all layers in the map
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitializeMap() Implements IStormRenderHelper.InitializeMap

        ' GeometryLibrary is a Shared setting on BaseShape, so choosing the managed library here
        ' applies to every shape in the process, not just this map.
        BaseShape.GeometryLibrary = GeometryLibrary.Managed

        ' Each call to InitializeMap adds another subscription to these map events. It is meant to
        ' run once per instance; a second call would make every handler fire twice for each event.
        AddHandler _theMap.CurrentExtentChanged, AddressOf Map_CurrentExtentChanged
        AddHandler _theMap.MouseUp, AddressOf Map_MouseUp
        AddHandler _theMap.MouseDown, AddressOf Map_MouseDown
        AddHandler _theMap.MouseMove, AddressOf Map_MouseMove
        AddHandler _theMap.MapClick, AddressOf Map_MapClick

        ' Default layers are created after the handlers are attached, so extent changes made while
        ' those layers are built can reach Map_CurrentExtentChanged.
        CreateMapDefaultLayers()
    End Sub

#End Region


    ''' <summary>
    ''' The annotation text is removed by the overlay name "_annotateText" rather than made
    ''' invisible. To show annotations again, that layer has to be built anew.
    ''' </summary>
    Protected Sub HideAllAnnotateText()
        Dim overlayName As String = "_annotateText"
        RemoveExistingMapLayer(overlayName)
    End Sub

    ''' <summary>
    ''' This private member implements the interface by forwarding to the protected method.
    ''' Interface callers and derived classes therefore run the same code.
    ''' </summary>
    Private Sub HideAllAnnotateText_02() Implements IStormRenderHelper.HideAllAnnotateText
        HideAllAnnotateText()
    End Sub

    ''' <summary>
    ''' Hides every overlay whose name is set and does not contain "DEFAULT_". Overlays with no name
    ''' stay visible. The test is case-sensitive and matches anywhere in the name, so a name like
    ''' "X_DEFAULT_Y" is also kept visible. Every adornment layer is hidden, whatever its name.
    ''' </summary>
    Protected Sub HideAllStormFeatures()
        For Each theOverlay As Overlay In Map.Overlays
            If (theOverlay.Name IsNot Nothing AndAlso Not theOverlay.Name.Contains("DEFAULT_")) Then
                theOverlay.IsVisible = False
            End If
        Next

        For Each theAdornmentLayer As AdornmentLayer In Map.AdornmentOverlay.Layers
            theAdornmentLayer.IsVisible = False
        Next
        ' A single refresh after all visibility flags are set redraws the map once instead of once
        ' per overlay.
        Map.Refresh()
    End Sub
    ''' <summary>
    ''' This private member forwards the interface call to the protected method, the same pattern
    ''' used for HideAllAnnotateText.
    ''' </summary>
    Private Sub HideAllStormFeatures_02() Implements IStormRenderHelper.HideAllStormFeatures
        HideAllStormFeatures()
    End Sub

End Class
