' Gathers the program's shared state in one module: constants, enumerations, public fields and
' structure types that other code reads and writes directly, plus two small helper routines. Every
' field is shared, so a value set by one routine is what the next reader sees. This makes the
' order in which callers assign and read these fields part of how data moves between forms and
' classes. Arrays declared with bounds are allocated when the module's fields are initialized.
' Arrays declared with empty parentheses stay Nothing until some caller ReDims them. Many arrays
' come in parallel groups that share an upper bound and are walked with one index.
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.IO

''' <summary>
''' As a VB module, its members are shared and can be reached without qualification from anywhere in
''' the project, so each field name here works as a global; changing the type or bounds of one
''' affects every place that uses it.
''' </summary>
Module A_PublicSubs

#Region " Program Constants "

    ''' <summary>
    ''' Multiplying a nautical-mile figure by this gives statute miles: 100 nautical becomes 115.08
    ''' statute.
    ''' </summary>
    Public Const NAUTICAL_TO_STATUTE As Single = 1.1508
    ''' <summary>
    ''' This is a near-reciprocal of NAUTICAL_TO_STATUTE, not its exact inverse: 1.1508 × 0.869 =
    ''' 1.00004. Converting 100 nautical to statute and back therefore yields about 100.005, and the
    ''' difference grows if a value is converted back and forth repeatedly.
    ''' </summary>
    Public Const STATUTE_TO_NAUTICAL As Single = 0.869
    ''' <summary>
    ''' These are layer-name strings. Any lookup by one of these names matches only the exact text,
    ''' including the '#2' suffix of the last one.
    ''' </summary>
    Public Const MAP_LAYER_CITIES_MAJOR As String = "MajorCities"
    Public Const MAP_LAYER_CITIES_MINOR As String = "MinorCities"
    Public Const MAP_LAYER_PLACES As String = "PlacesNames"
    Public Const MAP_LAYER_PLACES_2 As String = "PlacesNames#2"

    ''' <summary>
    ''' Degrees times this factor gives radians: 90 × 0.0174533 = 1.570797, and 180 × 0.0174533 =
    ''' 3.141594, which agrees with the PI constant below to four decimals.
    ''' </summary>
    Public Const RADIANFACTOR As Single = 0.0174533
    ''' <summary>
    ''' There is one hourly error Single for each of four basin prefixes, while StormBasin has five
    ''' members, so a lookup by basin finds no constant for the fifth.
    ''' </summary>
    Public Const ATLHRLYERROR As Single = 0.0414
    Public Const CPCHRLYERROR As Single = 0.045
    Public Const EPCHRLYERROR As Single = 0.037
    Public Const WPCHRLYERROR As Single = 0.038

    ''' <summary>
    ''' This is a four-decimal Single approximation that differs from Math.PI by about 0.0000073.
    ''' Results computed with it and with Math.PI disagree slightly: 2 × PI × 1000 gives 6283.2 here
    ''' against 6283.185.
    ''' </summary>
    Public Const PI As Single = 3.1416
    ''' <summary>
    ''' This is a bare folder name with no separator, so it has to be joined to a parent path before
    ''' it names a real directory.
    ''' </summary>
    Public Const EXERCISE_FILE_FOLDER As String = "ExerciseSTMFiles"
    Public Const MAXNUMCUSTOMANNOTATIONS As Integer = 30
    ''' <summary>
    ''' These are ordinal selectors 1 to 3 for the three wind thresholds. WindCategory below instead
    ''' uses the knot numbers themselves, so the two sets must not be mixed: do50Kt is 2 while
    ''' WindCategory.wc50Knot is 50.
    ''' </summary>
    Public Const do34Kt As Integer = 1
    Public Const do50Kt As Integer = 2
    Public Const do64Kt As Integer = 3
    ''' <summary>
    ''' These are fixed Integer design dimensions, separate from the Single ScreenWidth and
    ''' ScreenHeight fields. 762 / 1000 gives a height-to-width ratio of 0.762.
    ''' </summary>
    Public Const SCREEN_HEIGHT As Integer = 762 ' previous screen size 
    Public Const SCREEN_WIDTH As Integer = 1000

    ''' <summary>
    ''' Basin codes start at 1, so a StormBasin field that was never assigned holds 0, which matches
    ''' no member. CurrentBasin below uses the same five values in the same order, so a cast through
    ''' Integer maps one enum onto the other.
    ''' </summary>
    Public Enum StormBasin
        Atlantic = 1
        EastPac = 2
        CentPac = 3
        WestPac = 4
        SouthPac = 5
    End Enum
    ''' <summary>
    ''' Numbering starts at 1, so a default-initialized variable of this type holds 0 and names no
    ''' docking choice.
    ''' </summary>
    Public Enum ToolBarLocation
        Floating = 1
        DockLeft = 2
        DockTop = 3
        DockRight = 4
        DockBottom = 5
    End Enum
    ''' <summary>
    ''' Only the first two members carry a year; the last three all equal 0. Once converted to a
    ''' number, those three cannot be told apart, and ToString or Enum.GetName on 0 returns one of
    ''' the three names without saying which.
    ''' </summary>
    Public Enum HistoricScanBegin
        bsAtlantic = 1851
        bsEastPac = 1949
        bsCentPac = 0
        bsWestPac = 0
        bsSouthPac = 0
    End Enum
    ''' <summary>
    ''' Unlike HistoricScanBegin, every member here is a nonzero year, so each basin has a distinct
    ''' last year to scan.
    ''' </summary>
    Public Enum HistoricScanEnd
        hsAtlantic = 2008
        hsEastPac = 1998
        hsCentPac = 1998
        hsWestPac = 2000
        hsSouthPac = 2003
    End Enum
    ''' <summary>
    ''' Numbering is zero-based, so a variable of this type that was never set reads as NewTab.
    ''' </summary>
    Public Enum ReportLocation
        NewTab = 0
        ExistingTab = 1
        Floating = 2
        Summary = 3
    End Enum
    ''' <summary>
    ''' Numbering starts at 1. PrintSelection below is typed with this enum, so until it is assigned
    ''' it holds 0, which is no print type.
    ''' </summary>
    Public Enum TypeOfPrint
        PrintAdvisoryText = 1
        PrintMap = 2
        PrintTropOutlookText = 3
        PrintReport = 4
        PrintReportGraph = 5
        PrintClrTimeText = 6
        PrintRiverGageGraph = 7
        PrintDALMELIATideGageGraph = 8
        PrintRiverGageMap = 9
        PrintRasterViewerMap = 10
        PrintRiskProfile = 11
    End Enum
    Public Enum DiminishWindType
        dLinear = 1
        dWith34Knot = 2
        dImmediate = 3
    End Enum
    ''' <summary>
    ''' Numbering is zero-based, so TidesWanted starts as CurrentGages until something assigns it.
    ''' </summary>
    Public Enum TideGagesWanted
        CurrentGages = 0
        OldGages = 1
        NOGages = 2
    End Enum
    ''' <summary>
    ''' Values rise in declared order from rcNone to rcMajorFlood, so a numeric test such as value
    ''' &gt;= rcMinorFlood picks exactly the three flood members. The RiverGageColor fields further
    ''' down supply one Color per member, six in all.
    ''' </summary>
    Public Enum RiverCondition
        rcNone = 0
        rcBelow5BelowFS = 1
        rcBelowFS = 2
        rcMinorFlood = 3
        rcModerateFlood = 4
        rcMajorFlood = 5
    End Enum
    ''' <summary>
    ''' None is 0, so the default of any WarningTypes variable means no warning. The other four pair
    ''' hurricane and tropical storm with warning and watch, alongside the four warning and watch
    ''' line color fields declared later.
    ''' </summary>
    Public Enum WarningTypes
        None = 0
        HurricaneWarning = 1
        HurricaneWatch = 2
        TropicalStormWarning = 3
        TropicalStormWatch = 4
    End Enum
    Public Enum CurrentBasin
        cbAtlantic = 1
        cbEastPac = 2
        cbCentPac = 3
        cbWestPac = 4
        cbSouthPac = 5
    End Enum
    Public Enum AreaOfMEOW
        Northeast = 1
        Southeast = 2
        Gulf = 3
    End Enum
    ''' <summary>
    ''' There are ten export kinds numbered 1 to 10 with no gaps, so a loop from 1 to 10 visits
    ''' every member once.
    ''' </summary>
    Public Enum GISExport
        GISFcstTrack = 1
        GISPastTrack = 2
        GISTotalTrack = 3
        GISWindHr = 4
        GISWindSwath = 5
        GISError = 6
        GISMEW = 7
        GISRainDay = 8
        GISFlood = 9
        GISErrorEllipse = 10
    End Enum
    ''' <summary>
    ''' Members 0 to 7 go around the border: along the top from left to right, down the right side,
    ''' along the bottom from right to left, and up the left side. So (value + 1) Mod 8 steps
    ''' clockwise to the next edge position. CustomLocation, NearStorm and BannerAtTop (8 to 10) sit
    ''' outside that cycle.
    ''' </summary>
    Public Enum ScreenLocation
        UpperLeft = 0
        UpperMiddle = 1
        UpperRight = 2
        MiddleRight = 3
        LowerRight = 4
        LowerMiddle = 5
        LowerLeft = 6
        MiddleLeft = 7
        CustomLocation = 8
        NearStorm = 9
        BannerAtTop = 10
    End Enum
    Public Enum AlternateTrackType
        atErrorLeft = 1
        atErrorRight = 2
        atDirectHit = 3
    End Enum
    ''' <summary>
    ''' The values act like two bits even though the enum has no Flags attribute: WindRingsAndDonuts
    ''' (3) equals WindDonutsOnly (1) Or WindRingsOnly (2). So value And WindRingsOnly is nonzero
    ''' for both ring settings, and value And WindDonutsOnly is nonzero for both donut settings.
    ''' WindDisplayType and LastWindDisplayType are Short, so they hold these numbers only after a
    ''' conversion.
    ''' </summary>
    Public Enum WindDisplay
        NoWindRings = 0
        WindDonutsOnly = 1
        WindRingsOnly = 2
        WindRingsAndDonuts = 3
    End Enum
    ''' <summary>
    ''' Each value is the knot threshold itself, so CInt(wcHurricane) is 64 and can be compared
    ''' directly with a wind figure in the same units.
    ''' </summary>
    Public Enum WindCategory
        wcTropStorm = 34
        wc50Knot = 50
        wcHurricane = 64
    End Enum
    Public Enum SortType
        SortByEarliest = 1
        SortByClosest = 2
        SortByAlphabetical = 3
        SortByMobilize = 4
        SortByClose = 5
        SortByStrongest = 6
    End Enum

#End Region

#Region " Program Variables "

    ''' <summary>
    ''' These start as empty strings rather than Nothing, so Length and other string methods work on
    ''' them before anything is assigned.
    ''' </summary>
    Public windProbsDir As String = String.Empty
    Public windProbsDirArchive As String = String.Empty
    Public archiveWindProbs As Boolean = False
    Public SelectedTimeZoneAbbrv As String = String.Empty
    Public DownloaderErrorMessage As String = String.Empty
    ''' <summary>
    ''' The version is held as text. Ordered as strings against LatestVersionString, '1.10' sorts
    ''' before '1.3', so a numeric ordering needs a conversion first.
    ''' </summary>
    Public VersionString As String = "1.3"
    ''' <summary>
    ''' Declared without bounds, both arrays stay Nothing until a ReDim; reading an element before
    ''' that throws NullReferenceException.
    ''' </summary>
    Public FcstAkimaLat() As Single
    Public FcstAkimaLon() As Single
    Public currentActiveStorm As Storm
    Public currentArchiveStorm As Storm

    Public activeStorms As StormCollection
    Public archiveStorms As StormCollection

    Public GISExportFieldType As Int16 '= 0 ForGeoMedia  = 1 Shape file format
    Public CurrentSetupSettings As settingsImportExport 'Copy of current settings used to compare for change
    Public UserSetupSetting As settingsImportExport  'Copy of current settings set after user setup is closed 

    'NHC parameters
    Public UserSelectedTimeZone As System.TimeZoneInfo 'americal timezone  (id String array)
    Public TimeZoneHolder As System.TimeZoneInfo 'americal timezone  (id String array)

    Public HTTPSWanted As Boolean

    Public LatestVersionString As String
    Public AlertForLaterVersion As Boolean

    'Mappuite object variables
    Public MapStandardExtent As ThinkGeo.MapSuite.Core.RectangleShape
    ''' <summary>
    ''' RectangleShape is a ThinkGeo class. Assigning one of these extent fields from another makes
    ''' both names refer to a single rectangle, so a change made through either shows in both unless
    ''' a copy is made.
    ''' </summary>
    Public MapLocalExtent As ThinkGeo.MapSuite.Core.RectangleShape
    Public MapCurrentExtent As ThinkGeo.MapSuite.Core.RectangleShape
    Public MapBeginExtent As ThinkGeo.MapSuite.Core.RectangleShape
    ''' <summary>
    ''' Point is a structure, so unlike the extent fields above, storing a panel location here keeps
    ''' an independent copy.
    ''' </summary>
    Public OriginalPanelLocation As Point
    Public OriginalPanelHeight As Int32
    Public OriginalPanelWidth As Int32

    'Variables to determine number of active/archive storms for each basin.
    Public DoingInitialLoading As Boolean = True  ' True only when program is first running or sebsequent mode changes.
    ''' <summary>
    ''' These Int16 counters each top out at 32767. The totals and the per-basin counts are separate
    ''' fields, so nothing here makes a total equal the sum of its basins.
    ''' </summary>
    Public NumberActiveStorms As Int16
    Public NumberArchiveStorms As Int16
    Public NumberActiveATLStorms As Int16
    Public NumberActiveEPCStorms As Int16
    Public NumberActiveCPCStorms As Int16
    Public NumberActiveWPCStorms As Int16
    Public NumberActiveSPCStorms As Int16
    Public NumberArchiveATLStorms As Int16
    Public NumberArchiveEPCStorms As Int16
    Public NumberArchiveCPCStorms As Int16
    Public NumberArchiveWPCStorms As Int16
    Public NumberArchiveSPCStorms As Int16
    Public NumberCustomAnnotationShapes As Int16
    Public TotalMEOWShapes As Int32
    Public ArchiveYearLabelOn As Boolean
    Public NumberLatHackLines As Int16
    Public NumberLonHackLines As Int16
    Public NumberOfNHCDesignatorShapes As Int16
    Public ActiveStatusFileNeeded As Boolean
    Public PastYearsArchiveFileNeeded As Boolean
    Public ForceDownloadOfAllItems As Boolean
    Public ArchivesTreeViewRefreshNeeded As Boolean
    Public ActivesTreeViewRefreshNeeded As Boolean
    Public YearsInArchiveStr As String
    Public PreviousArchiveYearFileLoaded As String

    Public AnalysisDisplayIsOn As Boolean
    Public DontRemindMeHowErrorEllipseWorks As Boolean
    Public Num34KtPolygonsDone As Int16
    Public Num50KtPolygonsDone As Int16
    Public Num64KtPolygonsDone As Int16
    Public CurrentAnalyzedArchiveStormNumber As Int16
    Public CurrentAnalyzedActiveStormNumber As Int16
    ''' <summary>
    ''' These Singles are separate from the SCREEN_WIDTH and SCREEN_HEIGHT Integer constants. Both
    ''' start at 0, so a ratio that divides by one of them before it is assigned gives a Single
    ''' infinity or NaN rather than an exception.
    ''' </summary>
    Public ScreenWidth As Single
    Public ScreenHeight As Single
    Public MapBoundaryLimitReached As Boolean
    Public LimitedBoundaryExtent As ThinkGeo.MapSuite.Core.RectangleShape 'variable for saving the max boundary limits, both screen and inches/meters


    Public ActiveStormShapesAreLoaded As Boolean
    Public ArchiveStormShapesAreLoaded As Boolean
    Public ThisYearString As String
    Public PermissionString As String
    Public RootGISFilePath As String

    'Program preferences  for updating
    Public AutoStatusCheck As Boolean
    Public AutoStatusIntervalMinutes As Int16
    Public AutoDownloadWanted As Boolean
    Public HurrevacUserName As String
    Public HurrevacPassword As String
    Public ProxySetting As String
    Public ProxyUserName As String
    Public ProxyPassword As String

    'Used for errors to be displayed in the clsDALMELIAData class
    Public ErrorString As String

    'Used for the web browser timer to track the status of the clsDALMELIADownloader data
    Public PollTimerStats As TimerStats

    'Stores which TabPages are visible on the user Control MapAndText.vb
    Public TabsVisible As ItemsVisible
    Public PrintSelection As TypeOfPrint  ' Used to transmit to printing class.
    Public AdvisoryTextFile As String
    Public TropOutlookFile As String
    Public ClrTimeTextFile As String
    Public NewFilesBlinkerOn As Boolean
    Public NewFilesBlinkerIsRed As Boolean

    'Num of year archive file loaded
    Public YearOfThisArchiveFile As String
    ''' <summary>
    ''' This is a Short count, separate from the AdvisoryToDownload string array further down, which
    ''' has 101 slots (0 to 100).
    ''' </summary>
    Public AdvisoriesToDownload As Short

    Public WaitCursorIsOn As Boolean
    Public StormMapCursor As Cursor

    Public AlertMessage As MessageParams
    Public TurnOffAlertSelectionCapability As Boolean

    'Used for setting the command line file
    Public CmdLineArgs As CommandLineArgs

    Public TimeoutTimerCountSecs As Short

    'Hurrevac Settings
    Public HurrevacToolbarDockStyle As Int16
    Public MouseActionVariable As Int16
    Public ActiveTreeCheckedNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv

#End Region

#Region " Map State Variables "

    ''' <summary>
    ''' DisplayModes is a structure of Booleans, so reading DisplayMode into a local gives a copy.
    ''' Setting a field on that copy leaves DisplayMode unchanged, so changes must be made on
    ''' DisplayMode itself.
    ''' </summary>
    Public DisplayMode As DisplayModes

    ' Optional time select variables

    Public UseOptionalTimeZone As Boolean
    Public OptionalTimeZoneAbbrev As String
    Public OptionalTimeZoneStandardOffset As Int16
    Public OptionalTimeZoneDaylightOffset As Int16

#End Region

#Region " Temporary region variables for error regions "

    ''' <summary>
    ''' System.Drawing.Region is disposable, and these fields start as Nothing. Overwriting one does
    ''' not release the previous region's resources.
    ''' </summary>
    Public AverageErrorRegion As System.Drawing.Region
    Public AverageErrorPlus34KtRegion As System.Drawing.Region
    Public AverageErrorEXTRegion As System.Drawing.Region

#End Region

#Region " Analyzed Storm Info "

    ' Stores attributes for data displayed on plot
    ' Wind Swaths
    Public FcstHourDateTime(120) As System.DateTime
    ''' <summary>
    ''' These hourly arrays all share the bound 120. That gives 121 slots, indices 0 to 120, so one
    ''' loop variable from 0 to 120 covers each of them.
    ''' </summary>
    Public FcstHourDateTimeZ(120) As System.DateTime
    Public FcstHourDateTimeString(120) As String
    Public FcstHourSuffix(120) As String
    Public PrevHoursSuffix(120) As String
    ''' <summary>
    ''' There are six slots, 0 to 5, so a StormBasin value (1 to 5) can index the array directly,
    ''' and slot 0 is left outside that scheme.
    ''' </summary>
    Public BasinSTMFilePath(5) As String
    ''' <summary>
    ''' ItemsDisplayed holds only Booleans and Shorts, so assigning the wanted items to the Saved
    ''' copy takes a complete, independent snapshot, and restoring is a plain assignment back. VB
    ''' defines no = between structures, so any check for change has to compare the fields one by
    ''' one.
    ''' </summary>
    Public AnalyzedStorm_DisplayedItems As ItemsDisplayed
    Public AnalyzedStorm_WantedItems As ItemsDisplayed
    Public SavedAnalyzedStorm_WantedItems As ItemsDisplayed
    Public DisplayValuesNeedRestoring As Boolean
    Public OtherDisplayedItems As ItemsDisplayed
    Public OtherWantedItems As ItemsDisplayed
    Public SavedOtherWantedItems As ItemsDisplayed
    ''' <summary>
    ''' FcstError members are typed Object, so each value read from them is late-bound or needs an
    ''' explicit conversion. There are four of these variables, while StormBasin has five members.
    ''' </summary>
    Public AtlanticFcstError As FcstError
    Public EastPacFcstError As FcstError
    Public CentPacFcstError As FcstError
    Public WestPacFcstError As FcstError
    Public WindDisplayType As Short
    Public LastWindDisplayType As Short
    Public DownloadFilesNeeded As DownloadTypes
    Public PlotIsForActives As Boolean
    Public EvacScenarioFormSelectedItem As Short
    Public AnalysisTabCount As Short
    Public CurrentReportName As String
    Public WantedReportName As String
    Public CurrentReportLocation As Short
    Public ReportExplanation() As ReportInfo
    Public ActiveReportTitle As String
    Public LocalRetrieveMARFilSpec As String
    Public LocalRetrievePUBFilSpec As String
    Public RemoteRetrieveMARFilSpec As String
    Public RemoteRetrievePUBFilSpec As String
    ''' <summary>
    ''' The polygon arrays for the three thresholds have different bounds: 11 slots for 34 kt and 21
    ''' each for 50 kt and 64 kt. A loop over all three therefore has to use each array's own
    ''' UBound.
    ''' </summary>
    Public AnalyzedStorm_WindSwath34KtPolygon(10) As ThinkGeo.MapSuite.Core.PolygonShape
    ''' <summary>
    ''' Each point grid is 11 × 501 LatLon. The first index picks the polygon, and the matching
    ''' *Points array holds that polygon's vertex count. At 12 bytes per LatLon (two Singles and an
    ''' Integer), each grid is about 66 KB, allocated when the module initializes.
    ''' </summary>
    Public GISWindSwath34Kt(10, 500) As LatLon   'from 1 to x
    Public GISWindSwath34KtPoints(10) As Short   'for each of possible 10 polygons
    Public GISWindSwath50Kt(10, 500) As LatLon   'from 1 to x
    Public GISWindSwath50KtPoints(10) As Short   'for each of possible 10 polygons
    Public GISWindSwath64Kt(10, 500) As LatLon   'from 1 to x
    Public GISWindSwath64KtPoints(10) As Short   'for each of possible 10 polygons
    Public AnalyzedStorm_WindSwath50KtPolygon(20) As ThinkGeo.MapSuite.Core.PolygonShape
    Public AnalyzedStorm_WindSwath64KtPolygon(20) As ThinkGeo.MapSuite.Core.PolygonShape

    ''' <summary>
    ''' Both arrays hold 2632 points (0 to 2631); AvgErrPlotEXT below holds 1768 (0 to 1767).
    ''' </summary>
    Public AvgErrPlot(2631) As LatLon
    Public WindSwathPlot(2631) As LatLon

    ' Error Track
    Public AvgErrPlotEXT(1767) As LatLon

#End Region

#Region "  Exercise Files Info "

    Public ExerciseBeginDate As System.DateTime
    Public ExerciseDTGStartIndex As Short
    Public ExerciseEndDate As System.DateTime
    Public ExerciseNumRegAdvys As Short
    Public ExerWizard3Lats() As Single
    Public ExerWizard3Lons() As Single
    Public ExerWizard3Cats() As Short
    Public ExerWizard4Fcsts(,) As LatLon
    Public ExerWizard4Cats(,) As Short
    Public ExerciseWizardOn As Boolean
    Public MovingStormLabelsOn As Boolean
    Public MovingBetweenExerWizardForms As Boolean
    Public ExerciseWizardActivePanel As Short
    Public ExerciseThisAdvisory As Short
    Public NewExerciseTrack As Boolean
    Public ExerciseFcstsNew() As Boolean
    Public ExerciseForm4FirstTimeThru As Boolean
    Public ExerFcstAdjustType As Short
    Public ResetWizard4Fcsts(,) As LatLon
    Public ExerciseIntermediateWanted() As Boolean
    Public ExerciseStormName As String
    Public ExerInitSpeed() As Short
    Public WritingExerciseData As Boolean

#End Region

#Region " Plotting Arrays "

#End Region

#Region " Forecast Points and Errors Info "

    ' Stores attributes, points, and error ellipses for loaded storms.

    Public StormStats(20) As StormInfo
    ''' <summary>
    ''' FcstPoints(storm, point) has 8 point slots, 0 to 7. That equals the number of position
    ''' groups in AdvisoryRecord: Init plus the 12, 24, 36, 48, 72, 96 and 120-hour groups.
    ''' FcstErrEllipse adds a third index with 37 slots, 0 to 36, giving 21 × 8 × 37 = 6216 LatLon
    ''' values.
    ''' </summary>
    Public FcstPoints(20, 7) As LatLon
    Public FcstErrEllipse(20, 7, 36) As LatLon
    'Required for RiskProfile so fit into normal array sizes to not cause array over run
    ' Forecast error swath/points
    Public ErrorSwath(20, 200) As LatLon
    ''' <summary>
    ''' Both swath arrays are 21 × 201, and their first index has the same 21 slots as StormStats.
    ''' </summary>
    Public ErrorSwathEXT(20, 200) As LatLon

    ''' <summary>
    ''' AdvisoryStats is 21 × 201 and ArchiveAdvisoryStats is 201 × 201, so the archive table alone
    ''' holds 40,401 AdvisoryInfo values created at module initialization. In each value, the three
    ''' String fields start as Nothing.
    ''' </summary>
    Public AdvisoryStats(20, 200) As AdvisoryInfo
    Public ArchiveStormStats(200) As StormInfo
    Public ArchiveAdvisoryStats(200, 200) As AdvisoryInfo

#End Region

#Region " Storm stats variables"

    Public HistoricScanFirstYear As Short
    Public HistoricScanLastYear As Short
    Public HistoricScanFirstMonth As Short
    Public HistoricScanLastMonth As Short
    Public HistoricScanAreaWidth As Short
    Public HistoricScanAreaHeight As Short
    Public HistoricScanAllAreas As Boolean
    Public HistoricScanStormName As String
    Public HistoricScanUprLeftPoint As LatLon
    Public HistoricScanLwrRightPoint As LatLon
    Public HistoricScanAreaPlaced As Boolean
    Public HistoricScanTotalHits As Short
    Public HistoricScanSelectedHits As Short
    Public HistoricPlotOn As Boolean
    Public HistoricPlotLoaded As Boolean
    Public HistoricPlotShowNameBoxes As Boolean
    Public HistoricScanPanelOn As Boolean
    Public LoadingScanItems As Boolean
    ''' <summary>
    ''' These unbounded arrays are Nothing until a ReDim. A ReDim without Preserve discards whatever
    ''' the array held before.
    ''' </summary>
    Public HistoricPlotIndex() As HistoricalDataHits
    Public HistoricPlotData() As HistoricPlot
    Public HistoricScanPlacement As LatLon
    ''' <summary>
    ''' Short holds up to 32767, so years fit. HistoricScanBegin and HistoricScanEnd are Integer
    ''' enums, so storing one of their members here is a narrowing conversion, which succeeds for
    ''' every member shown.
    ''' </summary>
    Public HistoricScanBasinFirstYear As Short
    Public HistoricScanBasinLastYear As Short
    Public HistoricScanCatInTargetArea As Boolean
    Public ProgramHasTides As Boolean
    Public TotalInundationLocations As Short
    Public TidalRecord() As TidalHarmonicRecord
    Public TidalInundationLocation() As InundationLocation
    Public FirstTidalYear As Short
    Public NumTidalYears As Short
    ''' <summary>
    ''' This two-dimensional array has no bounds yet. ReDim Preserve can change only its last
    ''' dimension, so growing the first dimension needs a fresh ReDim and a manual copy.
    ''' </summary>
    Public TideYearlyEpoch(,) As Single
    Public DisplayTideNote As Boolean
    Public TidalNoteDone As Boolean
    Public LastDALMELIATideGageDT As System.DateTime
    Public LoadOldDALMELIATideFile As Boolean
    Public TidesWanted As TideGagesWanted
    Public DALMELIATideGageDataLoaded As Boolean
    Public DALMELIATidesLoaded As Boolean
    Public DALMELIATideLocsLoaded As Boolean
    Public GetFullDALMELIATideConfig As Boolean
    Public DALMELIATideGagesOn As Boolean
    Public NumberDALMELIATideRecords As Short
    Public DALMELIATidalData() As BasicTidalRecord
    Public DALMELIATidalConfig() As DALMELIATidalHarmonicRecord
    Public DALMELIATidalLocs() As LatLon
    Public DALMELIAStormSurge() As SLOSHRecord
    Public NumberSLOSHLocsInFile As Short
    Public SelectedDALMELIATideGage As Short
    Public WindProb() As WindProbability
    Public TotalWindProbLocs As Short
    Public ProbsBoxCount As Short
    Public NumWindProbsAtlanticBasin As Short
    Public NumWindProbsEastPacBasin As Short
    Public NumWindProbsCentPacBasin As Short
    Public NumWindProbsFcstLocations As Short
    Public SettingMenuValues As Boolean
    Public MenuResetNeeded As Boolean
    ''' <summary>
    ''' LabelTypes holds only Booleans, so SavedLabelsWanted = LabelsWanted takes a full,
    ''' independent copy that later edits to LabelsWanted do not reach.
    ''' </summary>
    Public LabelsWanted As LabelTypes
    Public ArchiveLabelsWanted As LabelTypes
    Public SavedLabelsWanted As LabelTypes
    Public LabelsDisplayed As LabelTypes
    ''' <summary>
    ''' MapLocation combines a ScreenLocation with a LatLon, both value types, so the saved location
    ''' is an independent copy as well.
    ''' </summary>
    Public StormInfoLabelLocation As MapLocation
    Public SavedStormInfoLabelLocation As MapLocation
    Public AdvisoryLabelsWanted As AdvisoryLabelTypes
    Public AdvisoryLabelComponents As AdvyLabelStrings
    Public LastClickedMapPosition As LatLonAndPct
    Public ScanTargetRectangleShapeIsOn As Boolean
    Public NumberCoordinatesMeasurementCircleShapes As Short
    Public NumberCoordinatesMeasurementLineShapes As Short
    Public PreviousSegNauticalText As String
    Public PreviousSegStatuteText As String
    Public PreviousTotNauticalText As String
    Public PreviousTotStatuteText As String
    Public PreviousBearingToText As String
    Public SettingAnnotationLocation As Boolean
    Public ErasingAnnotationLocation As Boolean
    Public SettingClearanceTimeLocation As Boolean
    Public SettingHistoricalScanLocation As Boolean
    Public HistoricalScanSetupSettings As HistoricalScanSetupType
    Public SettingCoordinatesMeasurement As Boolean
    Public CoordinatesMeasurementLines As Short
    Public CoordinatesMeasurementLineOn As Boolean
    Public SettingWindTags As Boolean
    Public DeletingWindTags As Boolean
    Public ThisAnnotationNumber As Short
    Public TotalAnnotations As Short
    Public TextAnnotationPositionDone As Boolean
    Public LatitudeHeight As Single
    Public LongitudeWidth As Single
    Public LastActiveStormName As String
    Public LastActiveStormBasin As String
    Public ErrorFoundInStormComputation As Boolean
    Public RadiusOfMaxTropStormWindIncreaseDone As Boolean
    Public RadiusOfMaxHurricaneWindIncreaseDone As Boolean
    Public AmountOfRainfallForCountyInchesDone As Boolean
    Public MaxAmountOfRainfallInStateInchesDone As Boolean
    Public HighestTide24HoursBeforeClosestApchDone As Boolean
    Public TideCycleFromHighAtClosestApproachDone As Boolean

#End Region

#Region " File Control/Selection Variables "

    ''' <summary>
    ''' This field starts as String.Empty, while CurrentArchiveSTMFile starts as Nothing. VB's = and
    ''' &lt;&gt; treat Nothing as equal to an empty string, but calling Length or another member on
    ''' the archive field before it is assigned throws.
    ''' </summary>
    Public CurrentActiveSTMFile As String = String.Empty
    Public CurrentArchiveSTMFile As String ' Name of Current storm file.
    Public PreviousStormFile As String ' Name of previous storm file to look for list change.

    ''' <summary>
    ''' New on a structure gives its default value: every String is Nothing, every number is 0, and
    ''' BasinID is 0, which is not a StormBasin member. SelectedStormStats has no array fields, so
    ''' copying SelectedActiveStorm into SelectedStorm copies every value independently.
    ''' </summary>
    Public SelectedStorm As New SelectedStormStats  'Temporary list values (active or archive)
    Public SelectedActiveStorm As New SelectedStormStats 'List values for active storms
    Public SelectedArchiveStorm As New SelectedStormStats 'List values for archive storms
#End Region

#Region "  Variables loaded from \bin\Data\user.ini "

#End Region

#Region " Variables for Map Display "

    Public WarningsWantedOn As Boolean
    Public NumberOfQPFLabels As Short
    Public NumberOfPastLabels As Short
    Public NumberOfFcstLabels As Short
    Public NumberOfPastLabelLines As Short
    Public NumberOfFcstLabelLines As Short
    Public DecArcNumberOfLines As Short
    Public SentFromDecArcToggle As Boolean
    ''' <summary>
    ''' DialogResult's zero value is DialogResult.None, so this field reads None until a dialog
    ''' result is stored.
    ''' </summary>
    Public MsgBoxResponse As DialogResult
    Public JustRefreshTheAnalysis As Boolean
    Public CurrentDataGridView As DataGridView
    Public PrintCalledFromFloatingReport As Boolean
    Public LoadingRemovingNewTabs As Boolean
    Public PreviousTextAndMapTabIndex As Short
    Public CalledFromDoAnalysisReport As Boolean
    Public AnalysisSortType As Short
    Public UncheckingOtherYears As Boolean
    Public PrimaryWebSiteURL As String
    Public RecordingClicksToLatLonFile As Boolean
    Public HandMoveCursor As Cursor
    Public NumberOfStateReferencesLoaded As Short
    Public RiskProfileStateReferences() As RiskProfileReferences
    Public RiskProfileSummaryShowAllAdvys As Boolean
    Public LastStormRoutineHasBeenCalled As Boolean
    Public ACurrentStormHasBeenLoaded As Boolean
    ''' <summary>
    ''' FilePaths is a structure of Strings, so Folders, CurrentUserFolders and AllUserFolders are
    ''' three independent sets. Changing one directory in CurrentUserFolders leaves Folders
    ''' unchanged.
    ''' </summary>
    Public Folders As FilePaths
    Public CurrentUserFolders As FilePaths
    Public AllUserFolders As FilePaths
    Public NumberPastLabels As Short
    Public NumberFcstLabels As Short
    Public MapHistory As MapStack
    Public MapHistoryArchive As MapStack

    ''' <summary>
    ''' There are 101 name slots, indices 0 to 100.
    ''' </summary>
    Public AdvisoryToDownload(100) As String
    ''' <summary>
    ''' TimeZone.CurrentTimeZone is read once when the module's fields are initialized. Nothing in
    ''' this module refreshes the field, so it keeps the object obtained at that moment.
    ''' </summary>
    Public LocalTimeZone As TimeZone = TimeZone.CurrentTimeZone

#End Region

#Region " Storm Files struture"

#End Region

#Region " Risk Profile Variables"

    Public TimeLines() As TimeLineData
    Public NumTimeLines As Short
    Public TimeLineOn As Boolean
    Public RPCountyStats() As RiskProfileStats
    Public RiskProfCountyScenarios As Short
    Public RiskProfileClickOption As RiskProfileClick
    Public RPDecisionTimePanelActive As Boolean
    Public NumberOfRiskProfiles As Short
    Public RPNamesAddedAlready As Boolean
    Public Stats() As OldStormStats
    Public GraphDays As Short
    Public LocationSpeedDone As Boolean
    Public LoadingLocSpeedGraph As Boolean
    ''' <summary>
    ''' There are three separate point arrays, each with its own Total and MaxGroup counters below.
    ''' AreaOfMEOW numbers the areas Northeast 1, Southeast 2 and Gulf 3.
    ''' </summary>
    Public GulfMEOWArray() As MEOWData
    Public SEMEOWArray() As MEOWData
    Public NEMEOWArray() As MEOWData
    Public MEOWGIS() As LatLon
    Public TotalGulfMEOWItems As Short
    Public TotalSEMEOWItems As Short
    Public TotalNEMEOWItems As Short
    Public MaxGulfMEOWGroupItems As Short
    Public MaxSEMEOWGroupItems As Short
    Public MaxNEMEOWGroupItems As Short
    Public CurrentMEOWArea As Short
    Public CurrentMEOWAreaText As String
    Public CurrentMEOWWindSpeed As Short
    Public CurrentMEOWFwdSpeed As Short
    Public NumMEOWTitles As Short
    Public AffectedThisMEOW As Short
    Public MEOWEffectsLocalAreas As Boolean
    Public PreviousSelectedCounty As Short
    Public WindTimingLocalAreas As Boolean
    Public ErrorSwathLocalAreas As Boolean
    Public EvacEffectsLocalAreas As Boolean
    Public EvacEffectsErrorCone As Boolean
    Public WindEffectsErrorCone As Boolean
    Public ClosestApchLocalAreas As Boolean
    Public ChosenEvacLocationToAlertFor As Short
    Public AlertLocationCoordsArrayIndex As Short
    Public AlertCountyInNHCErrorCone As Boolean
    Public ShowDecisionTimeAlerts As Boolean
    Public DefaultDecArcSpeed As Short
    Public DecArcCustomSpeed As Short
    Public DecArcCustomSpeedOn As Boolean
    Public DecArcComputed As Boolean
    Public DecisionArcsOn As Boolean
    Public DecArcLocked As Boolean
    Public NumberDecArcs As Short
    Public DefaultDecArcListItem As Short
    Public DefaultEvacOptionsListItem As Short
    Public DefaultSingleLocStateItem As Short
    Public DefaultSingleLocCountyItem As Short
    Public DoSingleEvacLocation As Boolean
    Public TotalEvacScenarios As Short
    Public EvacScenario() As EvacRecord
    Public TotalFacilities As Short
    Public FacilityData() As FacilityRecord
    Public FacilityFilter As FacilityFilterRecord
    Public FacilityIncluded As Boolean
    Public EvacBufferAmount As Short
    Public UseEvacBuffer As Boolean
    Public AlternateTrack As Short
    Public AlternateTrackOn As Boolean
    Public OriginalTrackName As String
    Public ProbabilitiesOn As Boolean
    Public FcstPositProbsOff As Boolean
    Public TempCountyList() As TempCountyData
    Public DefaultCounties As Short
    Public EvacDataSetupChanged As Boolean
    Public YearlyPlot() As YearlyPlotData
    Public YearlyPlotYear As Integer
    Public YearlyPlotRequested As Boolean
    Public YearlyPlotTempBasin As Short
    Public EdgeCoordsArray() As CountyEdgeData
    Public State() As StateName
    Public NumStatesWithWindsComputed As Integer
    Public NumCountiesWithWindsComputed As Integer
    Public RiskStateAbbrev As String
    Public RPSummaryOn As Boolean
    Public pix_per_unit_x As Single
    Public MapAspectRatio As Single
    Public WindProbLoc() As ProbabilityLocation
    Public NumAtlanticWindProbLocs As Short
    Public NumEastPacWindProbLocs As Short
    Public NumCentPacWindProbLocs As Short
    Public NumForecastWindProbLocs As Short
    Public TotalWindProbabilityLocations As Short
    Public ProbsEdited As Boolean
    Public NumberOfWarnLocations As Short
    Public WarnLoc() As WarnLocation
    Public WarnLineLoc() As WarnLineLocation
    Public WarnLineNameList() As String
    Public WarnPointBasin() As Short
    Public WarnEdited As Boolean
    Public CountiesWith34Kt As Short
    Public CountiesWith50Kt As Short
    Public CountiesWith64Kt As Short
    Public GridItems As Integer
    Public RPLocalOrState As String
    Public RPCounty As String
    Public RPCountyStateAbbrev As String
    Public PreviousRPCounty As String
    Public RPGroup As Short
    Public RPCriteria As Short
    Public RiskProfileDefaultItem As Short
    Public RiskProfSpecialEventForced As Short
    Public RPSummaryResultsDone As Boolean
    Public RiskStateFullName As String
    Public RPMaxAdjustedCat As Short

    Public DontWantResults As Boolean
    Public StateGetTouristOccupancyDone As Boolean
    Public StormForwardSpeedDone As Boolean
    Public RPMEOWArea As Integer
    Public MaxRPCounties As Integer
    Public NumLocalCriteria() As Integer
    Public NumberLocalGroups As Integer
    Public LocalGroupTitle() As String
    ''' <summary>
    ''' The two-dimensional Question, Routine, RoutineStates and NumParams arrays sit beside the
    ''' three-dimensional Answer, Range, Range2, Color and Critical arrays, for both the Local and
    ''' the State sets. The code that ReDims them has to keep their shared leading dimensions in
    ''' step, or one index pair will address different entries.
    ''' </summary>
    Public LocalCriteriaQuestion(,) As String
    Public LocalCriteriaRoutine(,) As String
    Public LocalCriteriaRoutineStates(,) As String
    Public LocalCriteriaRoutineStatesAllowed As String
    Public LocalCriteriaNumParams(,) As Integer
    Public LocalCriteriaAnswer(,,) As String
    Public LocalCriteriaRange(,,) As String
    Public LocalCriteriaRange2(,,) As String
    Public LocalCriteriaColor(,,) As String
    Public LocalCriteriaCritical(,,) As Integer
    Public StateCriteriaCritical(,,) As Integer
    Public LocalResult(,) As Integer
    Public LocalResultAmount(,) As String
    Public StateGroupTitle() As String
    Public NumStateCriteria() As Integer
    Public NumberStateGroups As Integer
    Public StateCriteriaQuestion(,) As String
    Public StateCriteriaRoutine(,) As String
    Public StateCriteriaRoutineStatesAllowed As String
    Public StateCriteriaRoutineStates(,) As String
    Public StateCriteriaNumParams(,) As Integer
    Public StateCriteriaAnswer(,,) As String
    Public StateCriteriaRange(,,) As String
    Public StateCriteriaRange2(,,) As String
    Public StateCriteriaColor(,,) As String
    Public StateResult(,) As Integer
    Public StateResultAmount(,) As String
    Public LineIncrement As Single
    Public MaxClearanceCounty As String
    Public CountyMaxClearanceTimeHrs As Single
    Public CPAHoursToLandfall As Integer
    Public OneWaySetupHrsNeeded As Integer
    Public OneWaySetupHoursToDecision As Integer
    Public CountyCPATSWindHrs As Integer
    Public StateCPATSWindHrs As Integer
    Public CountyMaxWindMPH() As Integer
    Public CountyCPAWindHours() As Integer
    Public CountyMaxClearanceHrs() As Single
    Public CountyDTPHrsToDec As Single
    Public StateDTPHrsToDec As Single
    Public StateCPAHrsToDec As Single
    Public CountyCPAHour As Integer
    Public StateMinErrorEllipseHours As Integer
    ''' <summary>
    ''' Each ...Done flag is a separate Boolean that defaults to False. They are independent fields,
    ''' so resetting them for a new computation means assigning each one.
    ''' </summary>
    Public CountyInErrorConeHoursDone As Boolean
    Public CountyInWatchOrWarnDone As Boolean
    Public CountyStrikeProbAbsoluteDone As Boolean
    Public CountyStrikeProbRelativeDone As Boolean
    Public CountyStrikeProbAbsoluteChangeDone As Boolean
    Public CountyCPAMaxWindMphDone As Boolean
    Public CountyCPARelativeMovementDone As Boolean
    Public CurrentCatOfStormDone As Boolean
    Public CatOfStormChangeFromCurrentDone As Boolean
    Public WithinMPHOfNextCatDone As Boolean
    Public EvacZoneUpOneCatDone As Boolean
    Public CountyGetTouristOccupancyDone As Boolean
    Public CountyCPATropStormWindHoursDone As Boolean
    Public CountyGetClearanceTimeDone As Boolean
    Public CountyCPAHoursToDecisionDone As Boolean
    Public CountyDTPHoursToDecisionDone As Boolean
    Public CountyDTPDecisionTimeOfDayDone As Boolean
    Public RPCountiesWithHurWarns As Short
    Public RPCountiesWithHurWatches As Short
    Public StormFwdSpeedChangeDone As Boolean
    Public StateSpecialEventsHolidaysFLDone As Boolean
    Public StatePreLandfallDeclarationDone As Boolean
    Public CountyMaxMEOWForceDone As Boolean
    Public CountiesInWatchOrWarnDone As Boolean
    Public StateRegionsInErrorConeDone As Boolean
    Public StateInErrorConeHoursDone As Boolean
    Public StateInWatchOrWarnDone As Boolean
    Public StateStrikeProbAbsoluteDone As Boolean
    Public RangeOfLocationsWindProbMaxDone As Boolean
    Public CategoryOfStormAtClosestApproachDone As Boolean
    Public StateStrikeProbRelativeDone As Boolean
    Public StateStrikeProbAbsoluteChangeDone As Boolean
    Public StateCPAMaxWindMphDone As Boolean
    Public StateCPARelativeMovementDone As Boolean
    Public StateCPAHoursToLandfallDone As Boolean
    Public StateMaxClearanceTimeInErrorConeDone As Boolean
    Public StateCPATropStormWindHoursDone As Boolean
    Public StateCPAHoursToDecisionDone As Boolean
    Public StateDTPHoursToDecisionDone As Boolean
    Public StateDTPDecisionTimeOfDayDone As Boolean
    Public StateMaxMEOWForceDone As Boolean
    Public IsOrWillBeCat4Or5BeforeLandfallDone As Boolean
    Public StateRegionsInWindSwathDone As Boolean
    Public StateHrsLeftForOneWayOptionDone As Boolean
    Public StateHrsDaylightAfterOneWaySetupDone As Boolean
    Public StateCloseToOneWaySetupDone As Boolean
    Public AngleToCoastlineDone As Boolean
    Public TimeOfAdvisoryLocalTimeDone As Boolean
    Public EvacZoneUpOneCatVADone As Boolean
    Public StateDTPTropStormWindHoursDone As Boolean
    Public StateCPADecisionTimeOfDayDone As Boolean
    Public StateMEOWInlandExtentOf64KtVADone As Boolean
    Public CPAHoursToLandfallVADone As Boolean
    Public PressureDifferenceDone As Boolean
    Public RiskProfNumLoc As Single
    Public RiskProfCriteriaLoc As Single
    Public RiskProfCondsLoc As Single
    Public RiskProfCondsEnd As Single
    Public RiskProfCondsLoc2 As Single
    Public RiskProfRedResultBoxLoc As Single
    Public RiskProfYellowResultBoxLoc As Single
    Public RiskProfGreenResultBoxLoc As Single
    Public RiskProfBoxInnerTop As Single
    Public RiskProfBoxLeft As Single
    Public RiskProfBoxRight As Single
    Public RiskProfDividerInc As Single
    Public RPAdjustY As Single
    Public RPRealTimeDiff As Integer
    Public WatchWarnCounties As Integer
    Public ProbCounties As Integer
    Public MaxProbCounty As Integer
    ''' <summary>
    ''' These are parallel unbounded arrays for counties. Their lengths are set only by ReDim, and a
    ''' shared index is valid only while every array in the group has at least that many slots.
    ''' </summary>
    Public WatchWarnCountyName() As String
    Public WatchWarnCountyStateAbbrev() As String
    Public WatchWarnCountyBegin() As Single
    Public WatchWarnCountyEnd() As Single
    Public RPCCounties As Integer
    Public ProbCountyName() As String
    Public ProbCountyStateAbbrev() As String
    Public ProbCountyBegin() As Single
    Public NumRPOtherCounties As Short
    Public NumRPSubstitutions As Short
    Public RPCSubstitutions() As RPSubstitution
    Public RPSubstituteGroup As Short
    Public RPSubstituteCriteria As Short
    Public RPCOtherCountyStateAbbrev() As String
    Public RPCOtherCountyName() As String
    Public ProbCountyPctWeight() As Single
    Public ProbCountyEnd() As Single
    Public RPCCountyName() As String
    Public RPCCountyStateAbbrev() As String
    Public RPCCountyEdgeCoordsIndex() As Integer
    Public ThisRPCounty As Short
    Public RPCEvacScenarioIndex() As Integer
    Public RPCCountyInErrorCone() As Integer
    Public RPCCountyInErrPlusWinds() As Boolean
    Public RPCRegions As Integer
    Public RPCRegionName() As String
    Public RPCRegionAbbrev() As String
    Public RPStateSummarySettings(,) As Integer
    Public RPLocalSummarySettings(,) As Integer
    Public NumberOfLocalSubstituteCriteria As Short
    Public RPStateSummaryAnswers(,) As String
    Public RPLocalSummaryAnswers(,) As String
    Public NumInRegion() As Integer

#End Region

#Region " Advisory data structure "

    ''' <summary>
    ''' Each array holds 151 records (0 to 150), the same bound as PastPositDTG and PastLabelData.
    ''' AdvisoryRecord contains array fields, so copying a record from Advisory1 into AdvisoryTemp
    ''' copies only those array references. Both records then share FcstPoint, Probability and the
    ''' other arrays until one of them is given a new array.
    ''' </summary>
    Public Advisory1(150) As AdvisoryRecord
    Public AdvisoryTemp(150) As AdvisoryRecord
#End Region

#Region " Wind Radii/Ellipse structures "

    ' Storage arrays for wind/ellipse disk

    Public DecArcMessage(3) As String

    ''' <summary>
    ''' These are four grids of 121 × 37 LatLon. The first bound matches the 0 to 120 hourly arrays,
    ''' and the second matches the 37 slots of FcstErrEllipse and Fcst64Kt.
    ''' </summary>
    Public WindEdge64Kt(120, 36) As LatLon
    Public WindEdge50Kt(120, 36) As LatLon
    Public WindEdge34Kt(120, 36) As LatLon
    Public WindEdgeAvgError34Kt(120, 36) As LatLon
    Public BoundaryArray(250) As LatLon
#End Region

#Region " Forecast variables and constants "

    Public DefaultQPFDir As String
    Public DefaultImageDirectory As String
    Public DefaultGISDirectory As String
    Public DefaultImageType As Short
    Public DefaultTidesDir As String
    Public ZtoStandardOffset As Short
    Public ZtoDaylightOffset As Short
    Public CurrentStormTotalRecords As Short
    Public CurrentStormThisRecord As Integer
    Public PreviousAdvyRecord As Integer
    Public FcstHour As Short
    Public Had5DayFcstOnEntry As Boolean
    Public Has5DayFcst As Boolean
    Public ActiveStormYear As String
    Public SelectedLocation As LatLon
    Public SingleLocIsLatLon As Boolean
    Public BumpOutRange As Short
    Public GISFileToWrite As String
    Public ProgramLoadWaitCursorOn As Boolean
    Public InitFcstOffset As Short
    Public FcstOnNextCycle As Boolean
    Public MaxForecastWindThisAdvisory As Short
    Public MaxForecastCatThisAdvisory As Short
    Public FwdSpeedNext36Hrs As Short
    Public DataIsOk As Boolean
    Public DefaultBasin As Short
    Public TempDefaultBasin As Short
    Public HurCntrName As String
    Public ManualDataEntryEdited As Boolean
    Public KillFile As String
    Public WarnFlagsOn As Boolean
    Public WarnLineOn As Boolean
    Public DisplayWithoutStorm As Boolean
    Public DistN As Short
    Public DistS As Short
    Public TotLenS As Integer
    Public TotLenN As Integer

#End Region

#Region " MiscMapping Variables "

    ' Disk operations display settings
    Public CurrentFilePath As String
    Public CurrentSTMFileWithoutPath As String   ' Current storm file without the path

    Public HurrDir As String   'Base application directory
    Public HurrDataDir As String

    Public CurrentDataDir As String

    Public HurrEPacDataDir As String
    Public HurrCPacDataDir As String  ' Central Pac hurricanes subdirectory
    Public HurrWPacDataDir As String  ' West Pac hurricanes subdirectory
    Public HurrSPacDataDir As String

#End Region

#Region " Wind point Probability variables "

    Public LoadedFileFromExerciseFolder As Boolean
#End Region

#Region " RiskProfile Variables "

    Public QPFPolygonPoints() As LatLon
    Public QPFPolygons As Short
    Public QPFPolyRainAmount() As String
    Public QPFPolyNumItems() As Short
    Public NumQPFDays As Short
    Public QPFDayNumber() As Short
    Public PlotQPFTitleOnly As Boolean
    Public ChooseQPFFile As Boolean
    Public ActiveQPFDataLoaded As Boolean
    Public ArcQPFDataLoaded As Boolean
    Public QPFOldDataUsed As Boolean
    Public QPFDayChosen As Short
    Public ActiveQPFDayChosen As Short
    Public ArcQPFDayChosen As Short
    Public QPFIssuedDTG As String
    Public QPFLocalAreas As Boolean

#End Region

#Region " Advisory file date/time stuff "

    Public PrevHoursDateTime(120) As System.DateTime
    Public PrevHoursDateTimeZ(120) As System.DateTime
    Public Next24HrsDateTime(23) As System.DateTime
    Public Next24HrsDateTimeSuffix(23) As String
    Public StandardDTG(8) As String
    Public PastPositDTG(150) As String
    Public ForecastedHours(8) As Short

#End Region

#Region " QPF overlay Info "

    Public FloodOutlookOn As Boolean
    Public FloodLocalAreas As Boolean
    Public FloodOutlookLoaded As Boolean
    Public NumOutlookPolygons As Short
    Public NumPointsInOutlookPolygon() As Short
    Public TotalNumOutlookPoints As Short
    Public FloodOutlookData() As LatLon
    Public FloodOutlookType() As Short
    Public FloodOutlookDate() As String
    Public FloodOutlookIssueTime As String
    Public NoFloodingExpected As Boolean
#End Region

#Region " For speed over time Dialog "

#End Region

#Region " Disk operations fields "

    Public AvailableEvacData(250) As EvacDataInfo
    Public AvailableInundationMaps(200) As InundationMapInfo
    Public AvailableGageMaps(30) As InundationMapInfo

#End Region

#Region " Advisory display stats used to dimension array "

    ''' <summary>
    ''' There are 121 Single slots, matching BasinHrlyErrorDeg further down.
    ''' </summary>
    Public NHCHrlyErrorDeg(120) As Single
    Public WarnLine(10) As String
    ''' <summary>
    ''' The label arrays have 151 slots for past positions and 121 for forecast hours, the same
    ''' bounds as PastPositDTG and the hourly arrays.
    ''' </summary>
    Public PastLabelData(150) As PastLabelStats
    Public FcstLabelData(120) As FcstLabelStats

#End Region

#Region " Local Data Variables "

    Public LonWidth As Single
    Public WarningsLineWidth As Short
    Public LonToLatRatio As Single
    Public HurWarnLineColor As Color
    Public HurWatchLineColor As Color
    Public TSWarnLineColor As Color
    Public TSWatchLineColor As Color
    Public TSWatchLineBorderColor As Color
    ''' <summary>
    ''' There is one color per RiverCondition member, six in all, each starting as an empty Color
    ''' until assigned.
    ''' </summary>
    Public RiverGageColorMAJORFLOOD As Color
    Public RiverGageColorMODERATEFLOOD As Color
    Public RiverGageColorMINORFLOOD As Color
    Public RiverGageColorBELOWFS As Color
    Public RiverGageColorBELOW5BELOWFS As Color
    Public RiverGageColorNONE As Color
    Public SelectedRiverGage As Short
    Public RiverGage() As RiverGageRecord
    Public GageConfigCount As Short
    Public RiverGagesOn As Boolean
    Public GageViewerFileToLoad As String
    Public TotalRiverGageCount As Integer
    Public HaveRiverGageConfig As Boolean
    Public DoAvgErrorPlus34Kt As Boolean
    Public DoAvgErrorPlus64Kt As Boolean
    Public BasinHrlyError As Single
    ''' <summary>
    ''' These ten Short error distances have suffixes, 0 through 120Plus3, that match the ten Object
    ''' members of FcstError one for one.
    ''' </summary>
    Public BasinErrorMiles0 As Short
    Public BasinErrorMiles12 As Short
    Public BasinErrorMiles24 As Short
    Public BasinErrorMiles36 As Short
    Public BasinErrorMiles48 As Short
    Public BasinErrorMiles72 As Short
    Public BasinErrorMiles72Plus3 As Short
    Public BasinErrorMiles96 As Short
    Public BasinErrorMiles120 As Short
    Public BasinErrorMiles120Plus3 As Short
    Public EllipseHr As Short

#End Region

#Region " Previous Storm Info "

    Public FcstLat(120) As Single
    Public FcstLon(120) As Single
    Public TempFcstLat(120) As Single
    Public TempFcstLon(120) As Single
    Public MaxWind(120) As Short
    ''' <summary>
    ''' The table has 37 entries, indices 0 to 36, with N at both ends. Taking index = degrees / 10
    ''' gives 0 → "N", 90 → entry 9 "E", 180 → entry 18 "S", 225 → entry 22 "SW", 270 → entry 27 "W"
    ''' and 360 → entry 36 "N".
    ''' </summary>
    Public WindDirection() As String = {"N", "N", "NNE", "NNE", "NE", "NE", "ENE", "ENE", "E", "E", "E", "ESE", "ESE", "SE", "SE", "SSE", "SSE", "S", "S", "S", "SSW", "SSW", "SW", "SW", "WSW", "WSW", "W", "W", "W", "WNW", "WNW", "NW", "NW", "NNW", "NNW", "N", "N"}

    ' Stats from past advisories
    Public Fcst64Kt(120, 36) As Short
    ''' <summary>
    ''' These radius tables are 121 × 37 Shorts, 4477 values each, one table each for the 64, 50 and
    ''' 34-knot thresholds.
    ''' </summary>
    Public Fcst50Kt(120, 36) As Short
    Public Fcst34Kt(120, 36) As Short

#End Region

#Region "Misc Mapping Variables "

    Public StormSpeed(120) As Single ' Speed of storm in m/s or knots

    ' Validity of latitude/longitude values
    Public OverLandThisHour(120) As Boolean
    ''' <summary>
    ''' There are nine slots, 0 to 8, the same as AvgErrorTrack, StandardDTG and ForecastedHours.
    ''' </summary>
    Public OriginalTrack(8) As LatLon
#End Region

#Region " Tropical Outlook Variables "

    ''' <summary>
    ''' There are 64 slots, 0 to 63, matching ProbLoc below.
    ''' </summary>
    Public TempProbability(63) As Short
    Public QPFTitle(3) As String
    Public QPFVT(3) As String
    Public QPFDTG(3) As System.DateTime

    ''' <summary>
    ''' These are default colors for the three thresholds. As fields rather than constants, they can
    ''' be reassigned at run time.
    ''' </summary>
    Public Current34KtColor As Color = Color.Blue
    Public Current50KtColor As Color = Color.Yellow
    Public Current64KtColor As Color = Color.Red

#End Region

#Region " Probability Locations Temp Variables "

    Public ReportBottomButtonHeight As Short = 25
    Public SavedTextToAnnotate As String
    Public StormStoppedThisHour As Short
    Public TempStormStoppedThisHour As Short

    Public BasinHrlyErrorDeg(120) As Single
    Public PointForecast(120) As HourlyForecast
    ''' <summary>
    ''' Both start at -1 instead of the default 0, so no zero-based index counts as chosen before a
    ''' choice is stored.
    ''' </summary>
    Public SelectedCounty As Short = -1
    Public ChosenEvacLocation As Short = -1
    Public DecArcEvacLocation(3) As Short
    Public OccupancyTitle(4) As String
    Public ResponseTitle(4) As String
    Public DirectDistanceTo34Kt(120) As Short
    Public DirectDistanceTo50Kt(120) As Short
    Public DirectDistanceTo64Kt(120) As Short
    Public DirectDistanceToEye(120) As Short
    Public ProbLoc(63) As ProbabilityLocation
    ''' <summary>
    ''' These four parallel 11-slot arrays have names that mirror AdvisoryRecord's WatchWarnType,
    ''' FromLoc, ToLoc and Basin arrays.
    ''' </summary>
    Public TempWWType(10) As Short
    Public TempFromLoc(10) As Short
    Public TempToLoc(10) As Short
    Public TempBasinNum(10) As Short
    Public ExerciseTimeGrp(4) As String
    Public ExerWizard1IntParams(4) As Short
    Public ExerWizard2IntParams(4) As Short
    Public ExerWizard1SngParams(2) As Single
    Public ExerWizard2SngParams(2) As Single
    ''' <summary>
    ''' There are six flags, indices 0 to 5, the same count as the ScanForTS and ScanForCat1 to
    ''' ScanForCat5 flags of HistoricalScanSetupType.
    ''' </summary>
    Public HistoricScanCats(5) As Boolean
    ''' <summary>
    ''' There are 501 hit slots, 0 to 500.
    ''' </summary>
    Public HistoricScanHit(500) As HistoricalDataHits
    Public HistoricScanPlotLinesOnly As Boolean = True
    Public HistoricPlotShowColors As Boolean = True
    Public TotalTideValue(120) As Single
    ''' <summary>
    ''' This array has 169 slots, against 121 for TotalTideValue, so a loop bounded by one array's
    ''' UBound does not fit the other.
    ''' </summary>
    Public TotalDALMELIATideValue(168) As Single
    Public CustomAnnotation(10) As Annotations
    Public UserAnnotations As New AnnotationCollection
    Public CoordinatesMeasurePoints(30) As LatLon

#End Region

    ''' <summary>
    ''' The three-argument FromArgb gives an opaque color with red, green and blue all 235.
    ''' </summary>
    Public HurrevacListColor As Color = Color.FromArgb(235, 235, 235)

    Public RiskProfileFileNames(30) As String
    Public RiskProfileReportNames(30) As String
    ''' <summary>
    ''' MEOWTitle and MEOWKey are parallel, with 61 slots each.
    ''' </summary>
    Public MEOWTitle(60) As String
    Public MEOWKey(60) As String

    Public AvgErrorTrack(8) As ErrorTrack
    Public AvgErrorEndPoint(3) As LatLon

#Region " Routines "

    ''' <summary>
    ''' Builds a string of line breaks by repeated concatenation, one pair per unit of amount.
    ''' </summary>
    Public Function CRLF(ByVal amount As Integer) As String
        Dim result As String = String.Empty
        ' Zero or a negative amount skips the loop and returns the empty string.
        If amount > 0 Then
            For i As Integer = 0 To amount - 1
                ' Each pass appends the two-character carriage-return and line-feed pair, so
                ' CRLF(3) returns six characters.
                result &= vbCrLf
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Writes one entry to the Windows event log and reports success as a Boolean instead of
    ''' throwing. The source is registered first if it does not exist.
    ''' </summary>
    Public Function WriteToEventLog(ByVal Entry As String, Optional ByVal AppName As String = "VB.NET Application", Optional ByVal EventType As EventLogEntryType = EventLogEntryType.Information, Optional ByVal LogName As String = "Application") As Boolean
        Dim objEventLog As New EventLog()
        Try
            ' SourceExists and CreateEventSource can throw, for instance when the process lacks
            ' the rights to read or register event sources; the Catch below turns that into False.
            If Not EventLog.SourceExists(AppName) Then
                ' LogName matters only here. If AppName is already registered, entries go to the
                ' log it was registered under, whatever LogName says.
                EventLog.CreateEventSource(AppName, LogName)
            End If
            objEventLog.Source = AppName
            objEventLog.WriteEntry(Entry, EventType)
            ' Returning from inside Try still runs Finally before the caller receives True.
            Return True
        Catch Ex As Exception
            ' The exception is discarded, so the caller learns only that the write failed.
            Return False
        Finally
            ' This runs on both success and failure and releases the EventLog component created
            ' before Try.
            objEventLog.Dispose()
        End Try
    End Function

#End Region

#Region " Structures "

    ''' <summary>
    ''' AdvisoryStats and ArchiveAdvisoryStats store this per-advisory summary. DateTimeZ and
    ''' AdvisoryNumber are text, not DateTime or numbers, so ordering them as strings compares
    ''' characters: '10' sorts before '9'.
    ''' </summary>
    Public Structure AdvisoryInfo
        Public MaxWindKts As Integer
        Public DateTimeZ As String
        Public AdvisoryNumber As String
        Public PastPoints As LatLon
        Public StormType As String
        Public AdvyStoredOnDisk As Boolean
    End Structure

    Public Structure AdvisoryLabelTypes
        Public AdvisoryLabelsOn As Boolean
        Public TextAdvisoryNumber As Boolean
        Public TextDayOfWeek As Boolean
        Public TextDate As Boolean
        Public TextTime As Boolean
        Public TextMaxWind As Boolean
        Public TextSSCat As Boolean
        Public TextPressure As Boolean
        Public TextFwdSpeed As Boolean
        Public LabelForecastPoints As Boolean
        Public LabelPastAdvisories As Boolean
        Public FontBold As Boolean
        Public SpeedsInMPH As Boolean
        Public PlotInterval As Short
        Public FcstLabelsMasked As Boolean
    End Structure

    Public Structure AdvisoryLabelsGrid
        Public Lat As Single
        Public Lon As Single
        Public XPixelPosition As Short
        Public YPixelPosition As Short
        Public IsInTrackBufferZone As Boolean
        Public CanAcceptLEFT As Boolean
        Public CanAcceptMIDDLE As Boolean
        Public CanAcceptRIGHT As Boolean
        Public IsInEdgeBufferZone As Boolean
        Public IsOccupiedByWhiteSpace As Boolean
        Public IsOccupiedByText As Boolean
    End Structure

    ''' <summary>
    ''' One advisory is held as eight position groups: Init and the forecasts at 12, 24, 36, 48, 72,
    ''' 96 and 120 hours. Each group has a maximum wind, a latitude, a longitude and twelve Shorts
    ''' for 64, 50 and 34 knots by quadrant NE, SE, SW and NW. The fixed fields cannot be looped
    ''' over, so reading a group means naming its fields or copying them into an array such as
    ''' FcstPoint.
    ''' </summary>
    Public Structure AdvisoryRecord
        Public StormName As String
        Public AdvyType As Short
        Public AdvySuffix As String
        Public AdvyNumber As Short
        Public StatusOfStorm As Short
        Public AdvyYear As Short
        Public AdvyMonth As Short
        Public AdvyDate As Short
        Public AdvyTimeZ As Short
        ''' <summary>
        ''' Two DateTime fields sit beside the separate year, month, date and TimeZ Shorts and a Z
        ''' string. Nothing in the structure keeps these in agreement.
        ''' </summary>
        Public AdvyDateTimeZ As System.DateTime
        Public AdvyDateTimeL As System.DateTime
        Public AdvyDateTimeZString As String
        Public AdvyDTLocalSuffix As String
        Public AdvyPress As Short
        Public AdvyDirection As Short
        Public AdvySpeed As Short
        Public InitMaxWind As Short
        Public InitLat As Single
        Public InitLon As Single
        ''' <summary>
        ''' This array field is Nothing in a default record and must be allocated before an element
        ''' is read or written.
        ''' </summary>
        Public FcstPoint() As LatLon
        Public Init64NE As Short
        Public Init64SE As Short
        Public Init64SW As Short
        Public Init64NW As Short
        Public Init50NE As Short
        Public Init50SE As Short
        Public Init50SW As Short
        Public Init50NW As Short
        Public Init34NE As Short
        Public Init34SE As Short
        Public Init34SW As Short
        Public Init34NW As Short
        Public F12HrMaxWind As Short
        Public F12HrLat As Single
        Public F12HrLon As Single
        Public F12Hr64NE As Short
        Public F12Hr64SE As Short
        Public F12Hr64SW As Short
        Public F12Hr64NW As Short
        Public F12Hr50NE As Short
        Public F12Hr50SE As Short
        Public F12Hr50SW As Short
        Public F12Hr50NW As Short
        Public F12Hr34NE As Short
        Public F12Hr34SE As Short
        Public F12Hr34SW As Short
        Public F12Hr34NW As Short
        Public F24HrMaxWind As Short
        Public F24HrLat As Single
        Public F24HrLon As Single
        Public F24Hr64NE As Short
        Public F24Hr64SE As Short
        Public F24Hr64SW As Short
        Public F24Hr64NW As Short
        Public F24Hr50NE As Short
        Public F24Hr50SE As Short
        Public F24Hr50SW As Short
        Public F24Hr50NW As Short
        Public F24Hr34NE As Short
        Public F24Hr34SE As Short
        Public F24Hr34SW As Short
        Public F24Hr34NW As Short
        Public F36HrMaxWind As Short
        Public F36HrLat As Single
        Public F36HrLon As Single
        Public F36Hr64NE As Short
        Public F36Hr64SE As Short
        Public F36Hr64SW As Short
        Public F36Hr64NW As Short
        Public F36Hr50NE As Short
        Public F36Hr50SE As Short
        Public F36Hr50SW As Short
        Public F36Hr50NW As Short
        Public F36Hr34NE As Short
        Public F36Hr34SE As Short
        Public F36Hr34SW As Short
        Public F36Hr34NW As Short
        Public F48HrMaxWind As Short
        Public F48HrLat As Single
        Public F48HrLon As Single
        Public F48Hr64NE As Short
        Public F48Hr64SE As Short
        Public F48Hr64SW As Short
        Public F48Hr64NW As Short
        Public F48Hr50NE As Short
        Public F48Hr50SE As Short
        Public F48Hr50SW As Short
        Public F48Hr50NW As Short
        Public F48Hr34NE As Short
        Public F48Hr34SE As Short
        Public F48Hr34SW As Short
        Public F48Hr34NW As Short
        Public F72HrMaxWind As Short
        Public F72HrLat As Single
        Public F72HrLon As Single
        Public F72Hr64NE As Short
        Public F72Hr64SE As Short
        Public F72Hr64SW As Short
        Public F72Hr64NW As Short
        Public F72Hr50NE As Short
        Public F72Hr50SE As Short
        Public F72Hr50SW As Short
        Public F72Hr50NW As Short
        Public F72Hr34NE As Short
        Public F72Hr34SE As Short
        Public F72Hr34SW As Short
        Public F72Hr34NW As Short
        Public F96HrMaxWind As Short
        Public F96HrLat As Single
        Public F96HrLon As Single
        Public F96Hr64NE As Short
        Public F96Hr64SE As Short
        Public F96Hr64SW As Short
        Public F96Hr64NW As Short
        Public F96Hr50NE As Short
        Public F96Hr50SE As Short
        Public F96Hr50SW As Short
        Public F96Hr50NW As Short
        Public F96Hr34NE As Short
        Public F96Hr34SE As Short
        Public F96Hr34SW As Short
        Public F96Hr34NW As Short
        Public F120HrMaxWind As Short
        Public F120HrLat As Single
        Public F120HrLon As Single
        Public F120Hr64NE As Short
        Public F120Hr64SE As Short
        Public F120Hr64SW As Short
        Public F120Hr64NW As Short
        Public F120Hr50NE As Short
        Public F120Hr50SE As Short
        Public F120Hr50SW As Short
        Public F120Hr50NW As Short
        Public F120Hr34NE As Short
        Public F120Hr34SE As Short
        Public F120Hr34SW As Short
        Public F120Hr34NW As Short
        ''' <summary>
        ''' Probability, WatchWarnType, FromLoc, ToLoc, Basin and EastOrWestLon are each a separate
        ''' allocation that starts as Nothing. A shared index is valid only where all of them have
        ''' been sized to reach it.
        ''' </summary>
        Public Probability() As Short
        Public WatchWarnType() As Short
        Public FromLoc() As Short
        Public ToLoc() As Short
        Public Basin() As Short
        Public EastOrWestLon() As Boolean
        Public HasWindProbs As Boolean
        Public WindProb34kt() As Short
        Public WindProb50kt() As Short
        Public WindProb64kt() As Short
    End Structure

    Public Structure AdvyLabelStrings
        Public AdvyNum As String
        Public DayOfWk As String
        Public ThisDate As String
        Public ThisTime As String
        Public MaxWnd As String
        Public SSCat As String
        Public Press As String
        Public FwdSpd As String
    End Structure

    ''' <summary>
    ''' There are three separate size flags rather than one value, so more than one can be True at
    ''' once. TextLocation carries both coordinates and percentages for placement.
    ''' </summary>
    Public Structure Annotations
        Public FontSmall As Boolean
        Public FontMedium As Boolean
        Public FontLarge As Boolean
        Public TextAtLatLon As Boolean
        Public TextColor As Color
        Public Text As String
        Public FontBold As Boolean
        Public TextOn As Boolean
        Public TextLocation As LatLonAndPct
    End Structure

    Public Structure BasicTidalRecord
        Public GageID As String
        Public ObsTimeZ As String
        Public ObsTide() As Single
        Public PredTide() As Single
        Public ObsWindDir() As Short
        Public ObsWindSpeed() As Short
    End Structure

    ''' <summary>
    ''' NumRetries and PollingFreqMinutes are Integers that default to 0. OnlyStorm1 to OnlyStorm3
    ''' are three fixed String slots, not a list, so a fourth name has nowhere to go.
    ''' </summary>
    Public Structure CommandLineArgs
        Public UserName As String
        Public Password As String
        Public SpecialBasinsWanted As Boolean
        Public ATLWanted As Boolean
        Public EPACWanted As Boolean
        Public CPACWanted As Boolean
        Public WPACWanted As Boolean
        Public SPACWanted As Boolean
        Public OnlyStorm1 As String
        Public OnlyStorm2 As String
        Public OnlyStorm3 As String
        Public OutputDirectory As String
        Public DontUnzipFiles As Boolean
        Public NumRetries As Integer
        Public PollingFreqMinutes As Integer
        Public MinimizeDisplay As Boolean
    End Structure

    ''' <summary>
    ''' The Lat and Lon arrays are parallel and allocated per county. The Begin and End hour Shorts
    ''' for 34, 50 and 64 knots default to 0 in a new record.
    ''' </summary>
    Public Structure CountyEdgeData
        Public StateNumber As Short
        Public CountyNumber As Short
        Public CountyFIPS As String
        Public CountyName As String
        Public DefaultCounty As Boolean
        Public Lat() As Single
        Public Lon() As Single
        Public BeginHour34Kt As Short
        Public BeginHour50Kt As Short
        Public BeginHour64Kt As Short
        Public EndHour64Kt As Short
        Public EndHour50Kt As Short
        Public EndHour34Kt As Short
        Public MaxWindSpd As Short
        Public MaxWindDir As Short
        Public MaxWindHour As Short
        Public InErrorSwath As Boolean
        Public InErrorPlus34Kt As Boolean
        Public MaxMEOWCat As Short
        Public ClosestHr As Short
        Public ErrorEarliestHr As Short
        Public ErrorLatestHr As Short
        Public QPFAmountDay() As Short
        Public FloodOutlookCat As Short
        Public FloodOutlookDate As String
        Public MinDistance As Short
        Public ClosestDirection As String
        ''' <summary>
        ''' WindProb is a Decimal, unlike the Short probabilities in WindProbability and
        ''' AdvisoryRecord, so moving a value between them needs a conversion.
        ''' </summary>
        Public WindProb As Decimal
    End Structure

    Public Structure DisplayModes
        Public WindRingsON As Boolean
        Public WindEllipseON As Boolean
        Public WindSwathON As Boolean
        Public MEOWDisplayON As Boolean
        Public ErrorSwathON As Boolean
        Public ErrorPlusMEOWON As Boolean
        Public ErrorEllipseON As Boolean
        Public YearlyPlotON As Boolean
        Public HistoricPlotON As Boolean
    End Structure

    Public Structure DownloadTypes
        Public ActivePlot As Boolean
        Public Outlook As Boolean
        Public QPF As Boolean
        Public RainDiscuss As Boolean
        Public ETIS As Boolean
        Public Flood As Boolean
        Public RiverGage As Boolean
        Public TideGage As Boolean
    End Structure

    ''' <summary>
    ''' Holds a left point and a right point as four Singles; AvgErrorTrack stores nine of these.
    ''' </summary>
    Public Structure ErrorTrack
        Public LatLeft As Single
        Public LonLeft As Single
        Public LatRight As Single
        Public LonRight As Single
    End Structure

    Public Structure EvacDataInfo
        Public PlugInWanted As Boolean
        Public StateAbbrev As String
        Public StateName As String
        Public County As String
        Public Year As String
    End Structure

    Public Structure EvacRecord
        Public StateAbbrev As String
        Public CountyName As String
        Public ScenarioName As String
        Public ScenarioAbbrev As String
        Public SSCat As Short
        Public UserSSCat As Short
        Public RPCatChanged As Boolean
        Public Occupancy As Short
        Public Response As Short
        Public DecisionHr As Short
        Public ArriveHr34Kt As Short
        Public ArriveHr50Kt As Short
        Public ArriveHr64Kt As Short
        Public ArriveHrEye As Short
        Public MinDistance As Short
        Public ClosestHr As Short
        Public DarkHrsDurgEvac As Short
        Public EdgeCoordsNumber As Short
        ''' <summary>
        ''' ClrTime is a reference to a three-dimensional array, so two EvacRecord copies made by
        ''' assignment share the same clearance-time array.
        ''' </summary>
        Public ClrTime(,,) As Single
        Public BufferHrs As Short
        Public NeedTides As Boolean
        Public HasTideProblem As Boolean
        Public Facility As Boolean
        Public FacilityNumber As Short
    End Structure

    ''' <summary>
    ''' The edges are Doubles. Width is Right − Left, and height is Top − Bottom when Top is the
    ''' larger: Left −90 with Right −80 gives a width of 10.
    ''' </summary>
    Public Structure Extent
        Public Right As Double
        Public Left As Double
        Public Top As Double
        Public Bottom As Double
    End Structure

    Public Structure FacilityFilterRecord
        Public ListSelectedOnly As Boolean
        Public SelectedJurisdiction As String
        Public SelectedOwner As String
        Public SelectedFacilityType As String
        Public SelectedHazardType As String
    End Structure

    ''' <summary>
    ''' EvacTime and PreviousEvacTime are three-dimensional, but OriginalEvacTime is
    ''' one-dimensional, so one cannot be assigned to the other. For the other arrays,
    ''' assigning MobilizeTime to
    ''' OriginalMobilizeTime makes both names share one array, so later edits change both unless the
    ''' array is cloned.
    ''' </summary>
    Public Structure FacilityRecord
        Public StateAbbrev As String
        Public OemID As Short
        Public Owner As String
        Public OwnerUsageName As String
        Public AbbrevFacilityName As String
        Public ScenarioAbbrev As String
        Public FullFacilityName As String
        Public FacilityName As String
        Public County As String
        Public TypeAbbrev As String
        Public AffectedType As Short
        Public HazardType As String
        Public HazardTypeNumber As Short
        Public MobilizeTime() As Single
        Public EvacTime(,,) As Single
        Public CloseTime() As Single
        Public OriginalMobilizeTime() As Single
        Public OriginalEvacTime() As Single
        Public OriginalCloseTime() As Single
        Public PreviousMobilizeTime() As Single
        Public PreviousEvacTime(,,) As Single
        Public PreviousCloseTime() As Single
        Public PreLandfallHazards() As Single
        ''' <summary>
        ''' FloodHrsBefore is two-dimensional and PreLandfallHazards is one-dimensional; both are
        ''' Nothing until allocated.
        ''' </summary>
        Public FloodHrsBefore(,) As Single
        Public Location As LatLon
        Public MobilizeHr As Short
        Public EvacuationHr As Short
        Public CloseHr As Short
        Public FloodHr As Short
        Public WindHr As Short
        Public ArriveHr34Kt As Short
        Public ArriveHrEye As Short
    End Structure

    ''' <summary>
    ''' The ten members are Object. A numeric value stored here is boxed, and reading it back into a
    ''' Short or Single is a runtime conversion that throws if the stored object cannot convert.
    ''' </summary>
    Public Structure FcstError
        Public errTime0 As Object
        Public errTime12 As Object
        Public errTime24 As Object
        Public errTime36 As Object
        Public errTime48 As Object
        Public errTime72 As Object
        Public errTime72plus3 As Object
        Public errTime96 As Object
        Public errTime120 As Object
        Public errTime120plus3 As Object
    End Structure

    ''' <summary>
    ''' FcstLabelStats and PastLabelStats have identical fields but are distinct types, so one
    ''' cannot be assigned to the other without copying field by field.
    ''' </summary>
    Public Structure FcstLabelStats
        Public OriginalLocation As LatLon
        Public Index As Short
        Public Title As String
        Public LocationChanged As Boolean
        Public MovedToLocation As LatLon
    End Structure

    Public Structure FilePaths
        Public HurrevacProgramDirectory As String
        Public BackupDirectory As String
        Public HurrevacAppDataDirectory As String
        Public HurrevacAppDataBackupDirectory As String
        Public LegendImagesDIrectory As String
        Public EvacDataDirectory As String
        Public STMFileDirectory As String
        Public STMFileDirectoryATL As String
        Public STMFileDirectoryEPC As String
        Public STMFileDirectoryCPC As String
        Public STMFileDirectoryWPC As String
        Public STMFileDirectorySPC As String
        Public ExerciseSTMFileDirectory As String
        Public ExerciseSTMFileDirectoryATL As String
        Public ExerciseSTMFileDirectoryEPC As String
        Public ExerciseSTMFileDirectoryCPC As String
        Public ExerciseSTMFileDirectoryWPC As String
        Public ExerciseSTMFileDirectorySPC As String
        Public TextFileDirectory As String
        Public TextFileDirectoryATL As String
        Public TextFileDirectoryEPC As String
        Public TextFileDirectoryCPC As String
        Public TextFileDirectoryWPC As String
        Public TextFileDirectorySPC As String
        Public GISFileDirectory As String
        Public ImagesFileDirectory As String
        Public MapsFileDirectory As String
        Public TidesDirectory As String
        Public RiversDirectory As String
        Public WindProbabilitiesDirectory As String
        Public RainDirectory As String
        Public FloodDirectory As String
        Public ETISDirectory As String
        Public DocumentExportFolder As String
        Public HurrevacDocumentExportFolder As String
        Public UserDocumentsFolder As String
    End Structure

    Public Structure GISAttributeArray
        Public Text As String
        Public Num As Short
    End Structure

    Public Structure HistoricPlot
        Public Lat As Single
        Public Lon As Single
        Public WindSpeed As Short
        Public MonthDate As String
        Public TimeZ As String
    End Structure

    Public Structure HistoricalDataHits
        Public StormName As String
        Public StormYear As Short
        Public BeginLine As Short
        Public Lines As Short
        Public MaxCat As Short
        Public StartDate As String
        Public EndDate As String
        Public RefFile As String
    End Structure

    Public Structure HistoricalScanSetupType
        Public TargetAreaWidth As Short
        Public TargetAreaHeight As Short
        Public TargetAllAreas As Boolean
        Public ScanAllYears As Boolean
        Public ScanAllMonths As Boolean
        Public ScanForTS As Boolean
        Public ScanForCat1 As Boolean
        Public ScanForCat2 As Boolean
        Public ScanForCat3 As Boolean
        Public ScanForCat4 As Boolean
        Public ScanForCat5 As Boolean
        Public ReachedInTargetArea As Boolean
        Public ReachedAnywhere As Boolean
        Public DisplayLinesOnly As Boolean
        Public Display6HrBoxes As Boolean
        Public DisplayColorLines As Boolean
        Public DisplayNameTags As Boolean
    End Structure

    Public Structure HourlyForecast
        Public MilesTo34Kt As Short
        Public MilesTo50Kt As Short
        Public MilesTo64Kt As Short
        Public MilesToCenter As Short
        Public WindDirection As Short
        Public WindSpeed As Short
    End Structure

    Public Structure InundationLocation
        Public State As String
        Public County As String
        Public Location As String
        Public Lat As Single
        Public Lon As Single
        Public Roadway As String
        Public Elevation As Single
        Public HarmonicFileNum As Short
        Public HighTideTimeOffset As Short
        Public HighTideHeightFactor As Single
        Public LowTideTimeOffset As Short
        Public LowTideHeightFactor As Single
        Public Pre34KtFlood As Short
        Public TideAnomaly As Single
        Public FudgeFactor As Single
    End Structure

    Public Structure InundationMapInfo
        Public PlugInWanted As Boolean
        Public StateAbbrev As String
        Public StateName As String
        Public County As String
        Public NumberFiles As Short
        Public TypeFile As String
        Public Size As Integer
    End Structure

    Public Structure ItemsDisplayed
        Public AdvisoryOverlays As Boolean
        Public BriefingDisplay As Boolean
        Public BriefingDisplayTypeLessSpecific As Boolean
        Public CustomAnnotations As Boolean
        Public ErrorEllipse As Boolean
        Public ErrorEllipsePlus34 As Boolean
        Public ErrorSwath As Boolean
        Public ErrorSwathEXT As Boolean
        Public ErrorSwathPlus34 As Boolean
        Public FutureTrackAhead As Boolean
        Public LatLonHacks As Boolean
        Public MEOWs As Boolean
        Public DALMELIATides As Boolean
        Public NumberOfAnalyzedStorm_34KtSwaths As Short
        Public NumberOfAnalyzedStorm_50KtSwaths As Short
        Public NumberOfAnalyzedStorm_64KtSwaths As Short
        Public NumberOfAnalyzedStorm_AdvyOverlays As Short
        Public NumberOfAnalyzedStorm_FcstLabels As Short
        Public NumberOfAnalyzedStorm_FcstLines As Short
        Public NumberOfAnalyzedStorm_FcstPoints As Short
        Public NumberOfAnalyzedStorm_Lines As Short
        Public NumberOfAnalyzedStorm_Points As Short
        Public PlaceNames As Boolean
        Public RainDay1 As Boolean
        Public RainDay2 As Boolean
        Public RainDay3 As Boolean
        Public RangeMarks As Boolean
        Public RiverGages As Boolean
        Public RiversLayers As Boolean
        Public StormLabel As Boolean
        Public StormSymbol As Boolean
        Public WindDonutEllipse As Boolean
        Public WindRingEllipse As Boolean
        Public WindSwath As Boolean
        Public WindTags As Boolean
    End Structure

    Public Structure ItemsVisible
        Public AdvyTextTabVisible As Boolean
        Public TropOutlookTextTabVisible As Boolean
    End Structure

    Public Structure LabelTypes
        Public WarningsLegend As Boolean
        Public QPFLegend As Boolean
        Public QPFLabels As Boolean
        Public ProbabilitiesLegend As Boolean
        Public StormInfoLegend As Boolean
        Public StormInfoBanner As Boolean
        Public NHCDisclaimer As Boolean
        Public MEOWLegend As Boolean
        Public HistoricScanLegend As Boolean
        Public RiversLegend As Boolean
        Public FloodOutlookLegend As Boolean
        Public DecisionArcLegend As Boolean
        Public PastAdvyLabels As Boolean
        Public FcstLabels As Boolean
        Public YearlyPlotLegend As Boolean
        Public WindSwathLegend As Boolean
    End Structure

    ''' <summary>
    ''' This is the basic point type: two Singles and an Integer, 12 bytes, copied whole on
    ''' assignment. MaxWnd rides along with every point, including arrays that use only the
    ''' position.
    ''' </summary>
    Public Structure LatLon
        Public Lat As Single
        Public Lon As Single
        Public MaxWnd As Integer
    End Structure

    Public Structure LatLonAndPct
        Public Lat As Single
        Public Lon As Single
        Public PctLat As Single
        Public PctLon As Single
    End Structure

    Public Structure MEOWData
        Public Lat As Single
        Public Lon As Single
        Public MEOWWindSpeed As Short
        Public MEOWFwdSpeed As Short
        Public MEOWCat As Short
    End Structure

    Public Structure MapLocation
        Public ScreenLocation As ScreenLocation
        Public CustomLocation As LatLon
    End Structure

    Public Structure MessageParams
        Public EmailHost As String
        Public EmailUserName As String
        Public EmailPassword As String
        Public RecipientEmailAddress As String
        Public SenderEmailAddress As String
        Public AlertMessagingOn As Boolean
        Public ATLAlertsOn As Boolean
        Public EPACAlertsOn As Boolean
        Public CPACAlertsOn As Boolean
        Public WPACAlertsOn As Boolean
        Public SPACAlertsOn As Boolean
    End Structure

    ''' <summary>
    ''' It has the same Amplitude, Epoch and Speed arrays as TidalHarmonicRecord, plus gage and
    ''' datum fields. The three arrays are separate allocations, so whoever fills them has to keep
    ''' their lengths and order in step.
    ''' </summary>
    Public Structure DALMELIATidalHarmonicRecord
        Public GageID As String
        Public State As String
        Public Name As String
        Public DatumName As String
        Public MLLWConversion As Single
        Public Lat As Single
        Public Lon As Single
        Public Amplitude() As Single
        Public Epoch() As Single
        Public Speed() As Single
    End Structure

    Public Structure OldStormStats
        Public Month As String
        Public ThisDate As String
        Public Time As String
        Public Year As String
        Public Lat As Single
        Public Lon As Single
        Public Movement As Single
        Public MaxWind As Short
        Public Press As Short
        Public GraphPoint As Single
    End Structure

    Public Structure PastLabelStats
        Public OriginalLocation As LatLon
        Public Index As Short
        Public Title As String
        Public LocationChanged As Boolean
        Public MovedToLocation As LatLon
    End Structure

    Public Structure ProbabilityLocation
        Public Name As String
        Public Lat As Single
        Public Lon As Single
        Public Basin As Short
    End Structure

    Public Structure RPSubstitution
        Public State As String
        Public County As String
        Public SourceGroup As Short
        Public TargetGroup As Short
        Public SourceCriteria As Short
        Public TargetCriteria As Short
    End Structure

    Public Structure ReportInfo
        Public ReportName As String
        Public ReportExplain As String
        Public ReportCautions As String
    End Structure

    ''' <summary>
    ''' Four parallel Single arrays give rectangle edges, and ClickType adds one value per
    ''' rectangle. Index i names one clickable region only while all five arrays are allocated to
    ''' the same length.
    ''' </summary>
    Public Structure RiskProfileClick
        Public TopLoc() As Single
        Public BotLoc() As Single
        Public LeftLoc() As Single
        Public RightLoc() As Single
        Public CategoryNum As Short
        Public ClickType() As Short
    End Structure

    Public Structure RiskProfileReferences
        Public TypeOfReference As String
        Public VisibleName As String
        Public ActionString As String
    End Structure

    Public Structure RiskProfileStats
        Public CountyName As String
        Public RPIndex As Short
        Public EvacType As String
        Public EvacHrs As Single
        Public DTPDecisionTime As String
        Public CPADecisionTime As String
        Public DTP34KtArrive As String
        Public CPA34KtArrive As String
        Public InErrPlusWinds As Boolean
    End Structure

    ''' <summary>
    ''' The record holds many separately allocated arrays. In a default record all of them are
    ''' Nothing and ValidData is False.
    ''' </summary>
    Public Structure RiverGageRecord
        Public ID As String
        Public ValidData As Boolean
        Public RiverState As Short
        Public RiverTrend As Short
        Public StateAbbrev As String
        Public Location As String
        Public Lat As Single
        Public Lon As Single
        Public FloodStage As Single
        Public MSL As Single
        Public Forecasts As Boolean
        Public ObsDataOnly As Boolean
        Public FloodCats() As Single
        Public Impacts() As String
        Public Crests() As String
        Public LowWaters() As String
        Public ObsData() As Single
        Public ObsDataLatestDTG As String
        Public FcstData() As Single
        Public FcstDataDTGHrsOffset As Short
        Public FcstRainDTGHrsOffset As Short
        Public ObsRainDTGHrsOffset As Short
        Public RainObs() As Single
        Public RainFcst() As Single
    End Structure

    Public Structure SLOSHRecord
        Public GageID As String
        Public ObsTimeZ As String
        Public Datum As Single
        Public Surge() As Single
    End Structure

    Public Structure SelectedStormStats
        Public BasinID As StormBasin
        Public BasinName As String
        Public FullBasinName As String
        Public Year As String
        Public StormName As String
        Public AdvisoryNumber As String
        Public STMFileName As String
        Public STMFileFolder As String
        Public ArchiveIndex As Short
        Public ActiveIndex As Short
        Public CurrentRecord As Short
    End Structure

    Public Structure StateName
        Public Name As String
        Public Abbrev As String
    End Structure

    ''' <summary>
    ''' BasinID and the Basin string both describe the basin, and nothing in the structure ties them
    ''' together, so code that sets one has to set the other.
    ''' </summary>
    Public Structure StormInfo
        Public Basin As String
        Public BasinID As StormBasin
        Public StormName As String
        Public STMFileFullPath As String
        Public STMFileName As String
        Public STMFileSize As Integer
        Public StormType As String
        Public NumberOfAdvisories As Integer
        Public NumberErrorPoints As Integer
        Public NumberErrorEXTPoints As Integer
        Public ZipFileSize As Integer
        Public StormDisplayed As Boolean
        Public StormSelected As Boolean
        Public StormDownloadWanted As Boolean
        Public AdvisorySelected As String
        Public AdvisoryHighlightDisplayed As Boolean
        Public ActiveStormToAnalyze As Boolean
        Public ArchiveStormToAnalyze As Boolean
        Public PreviousActiveStormToAnalyze As Boolean
        Public PreviousArchiveStormToAnalyze As Boolean
        Public AnalyzeDisplayIsON As Boolean
    End Structure

    Public Structure TempCountyData
        Public StateNumber As Short
        Public CountyName As String
        Public DefaultCounty As Boolean
        Public CountyFIPS As String
    End Structure

    Public Structure TidalHarmonicRecord
        Public State As String
        Public County As String
        Public IndexNumber As Short
        Public Name As String
        Public Amplitude() As Single
        Public Epoch() As Single
        Public Speed() As Single
    End Structure

    Public Structure TimeLineData
        Public ThisEvent As String
        Public Offset As Short
        Public Action As String
    End Structure

    ''' <summary>
    ''' Every duration is a Long count of seconds. A Short would top out at 32767 seconds, about 9.1
    ''' hours, which is well within the Long range used here.
    ''' </summary>
    Public Structure TimerStats
        Public TimeLeftUntilPollSeconds As Long
        Public TickIntervalInSeconds As Long
        Public PollTimerEnabled As Boolean
        Public PollIntervalInSeconds As Long
        Public ElapsedTimeInSeconds As Long
    End Structure

    Public Structure WarnLineLocation
        Public Behavior As Short
        Public NumLocs As Short
        Public Lat As Single
        Public Lon As Single
    End Structure

    Public Structure WarnLocation
        Public Name As String
        Public Lat As Single
        Public Lon As Single
        Public BeginLine As Short
        Public EndLine As Short
        Public Basin As Short
    End Structure

    Public Structure WindProbability
        Public Name As String
        Public Basin As Short
        Public Prob34Kt As Short
        Public Prob50kt As Short
        Public Prob64kt As Short
    End Structure

    ''' <summary>
    ''' NumPastPosits is a Short kept beside four parallel arrays and is separate from their
    ''' lengths. A loop bounded by it stays in range only while it does not exceed the arrays'
    ''' UBound.
    ''' </summary>
    Public Structure YearlyPlotData
        Public StormTitle As String
        Public AdvyYear As Short
        Public Basin As Short
        Public NumPastPosits As Short
        Public PastDTG() As String
        Public PastLat() As Single
        Public PastLon() As Single
        Public PastMaxWind() As Short
    End Structure

#End Region

End Module
