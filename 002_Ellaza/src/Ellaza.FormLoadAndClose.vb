Imports System.IO

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Runs the start-up routines in the order they need each other: the folders first, then the
    ''' settings and config files that live in them, then the map wrapper and the data it draws,
    ''' then the status, the trees and the first map. Step_Renamed names the step under way for the
    ''' message shown if one fails, as AfterLoadHandler does for the steps it runs once the form is
    ''' idle; a failed settings or status step does not keep the map and the trees from being built.
    ''' On the first run (no config file yet) the config files, the plugins and the status come from
    ''' the web site.
    ''' </summary>
    Private Sub Ellaza_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Step_Renamed As String = String.Empty
        Dim FirstRun As Boolean = False
        Try
            ' The year of the active storms, whose advisory text folders are named after it.
            ThisYearString = LTrim(Str(Year(Now)))

            ' CurrentUserFolders, which the settings file routines read.
            Step_Renamed = "user folders"
            DoUserAppDataSetup()

            ' On the first run no config file is there yet; they come from the web site.
            Step_Renamed = "initial config files"
            FirstRun = Not File.Exists(CurrentUserFolders.HurrevacAppDataDirectory & "\comms.cfg")
            If FirstRun Then GetInitialConfigFiles()

            ' Folders, between which TransferPreviousConfig copies; GetDefaultSetup sets them again.
            Step_Renamed = "program paths"
            DefaultSetup_ProgramPaths()

            ' Configs kept in the backup folder are put back before anything reads them.
            Step_Renamed = "transfer previous config"
            TransferPreviousConfig()

            Step_Renamed = "default setup"
            GetDefaultSetup(_mapSettings)

            ' The converter merges an existing UserSettings.xml into the current layout and reads it
            ' again. It writes a default settings object first, whose extents are those
            ' DefaultSetup_MapDefaults has just set.
            Step_Renamed = "convert settings file"
            If File.Exists(CurrentUserFolders.HurrevacAppDataDirectory & settingsImportExport.UserSettingsFileName) Then
                SettingsFileConverter.ConvertSettingsFile()
                If CurrentSetupSettings IsNot Nothing Then UserSetupSetting = CurrentSetupSettings.Clone
            End If

            ' Sets the download settings and BasinSTMFilePath, which CheckForInitialSetup checks.
            Step_Renamed = "load config file"
            LoadConfigFile()

            Step_Renamed = "check for initial setup"
            CheckForInitialSetup()

            ' A new plugins.cfg is followed by the plugin updates, as in GetStatusFilesIfNeeded; the
            ' evacuation data they unzip is then read as at the next start.
            Step_Renamed = "plugin updates"
            If FirstRun Then
                CheckForPluginUpdates()
                GetDefaultSetup(_mapSettings)
            End If
        Catch ex As Exception
            ShowStartUpError(ex, Step_Renamed)
        End Try

        ' Without a settings file or timelines no settings object was made; the defaults are
        ' used, as SetExistingTimelineItems does.
        If CurrentSetupSettings Is Nothing Then CurrentSetupSettings = New settingsImportExport
        If UserSetupSetting Is Nothing Then UserSetupSetting = CurrentSetupSettings.Clone

        Try
            Step_Renamed = "create map"
            MapHistory = New MapStack
            MapHistoryArchive = New MapStack
            _mapMaster = New mapDraw_ThinkGeoV6(StormMap, lblWindProb, MapHistory, MapHistoryArchive, lblLocationLat, lblLocationLon)
            ' The extent the map opens on, as DefaultSetup_MapDefaults set it.
            _mapMaster.StandardExtent = MapStandardExtent
            _mapMaster.InitializeMap()

            ' The storm that draws the items not tied to a storm, and the current rain, flood and
            ' river gage data that the tree items switch on.
            Step_Renamed = "create map items"
            _basicItemsStorm = New Storm(_mapMaster)
            _rain = New Rain
            _flood = New Floods
            _riverGages = New RiverGageCollection

            Step_Renamed = "initialize form data items"
            InitializeFormDataItems()

            Step_Renamed = "set tool tips"
            SetToolTipTexts()
        Catch ex As Exception
            ShowStartUpError(ex, Step_Renamed)
        End Try

        ' The status checks fetch the active storms' status file and the listed archive years when
        ' the listing shows them changed; nothing else sets these two flags (only a forced update).
        ActiveStatusFileNeeded = True
        PastYearsArchiveFileNeeded = True

        ' The storms listed in GISStatus.txt, which the active tree shows. On the first run the
        ' status and its files are fetched from the web site, as Update Now does.
        Try
            Step_Renamed = "load status file"
            If FirstRun Then GetStatusCheck() Else LoadStatusFile()
            LoadTropicalOutlookText()
        Catch ex As Exception
            ShowStartUpError(ex, Step_Renamed)
        End Try

        Try
            Step_Renamed = "initialize tree views"
            ' The archive tree first: its year node, selected last, sets the plot for archives, and
            ' the active storms, loaded after it, set it back for the storm shown.
            InitializeArchiveTreeView()
            InitializeTreeViews(True)

            Step_Renamed = "default storm displays"
            DefaultStormDisplays()
            FinalizeMap(False)
        Catch ex As Exception
            ShowStartUpError(ex, Step_Renamed)
        End Try

        ' Initial loading is over: from now on new advisories raise alerts and the map history is
        ' recorded.
        DoingInitialLoading = False
        preLoad = False

        ' The polling counters start from the download schedule, in minutes, as after Setup.
        PollTimerStats.ElapsedTimeInSeconds = 0
        PollTimerStats.TimeLeftUntilPollSeconds = CurrentSetupSettings.DownLoadScheduleTime * 60
        PollTimerStats.PollIntervalInSeconds = CurrentSetupSettings.DownLoadScheduleTime * 60
        MainTimer.Enabled = CurrentSetupSettings.AutoStatusCheck

        AddHandler Application.Idle, AddressOf AfterLoadHandler
    End Sub

    ''' <summary>
    ''' Fetches the config files that the web site's filesizes.txt lists from its Configs folder, into
    ''' the folders GetStatusFilesIfNeeded puts them in, so that they are there before anything reads
    ''' them. The listing itself is not kept, so the first status check still finds every item new.
    ''' </summary>
    Private Sub GetInitialConfigFiles()
        ' DefaultSetup_ProgramPaths has not set PrimaryWebSiteURL yet; on a first start it is plain http.
        Dim WebSite As String = "http://" & My.Settings.DataHostAddress
        Dim Listing As String = CurrentUserFolders.HurrevacAppDataDirectory & "\initialfilesizes.txt"
        Dim EntryName As String = String.Empty
        Dim ConfigFolder As String
        Dim Received As Boolean

        GetWebFile(WebSite & "/filesizes.txt", Listing, Received)
        If Not Received Then Exit Sub
        FileOpen(1, Listing, OpenMode.Input)
        Do Until EOF(1)
            ' Every field is read in turn; a "ConfigFile" tag is followed by the name and the date.
            Input(1, EntryName)
            If EntryName = "ConfigFile" Then
                Input(1, EntryName)
                ConfigFolder = CurrentUserFolders.HurrevacAppDataDirectory
                If InStr(LCase(EntryName), ".rvr") > 0 Then ConfigFolder = CurrentUserFolders.RiversDirectory
                If InStr(LCase(EntryName), ".hgt") > 0 Then ConfigFolder = CurrentUserFolders.TidesDirectory
                If IsFileInsideFolder(ConfigFolder, EntryName) AndAlso Not File.Exists(ConfigFolder & "\" & EntryName) Then
                    GetWebFile(WebSite & "/Configs/" & EntryName, ConfigFolder & "\" & EntryName)
                End If
                Input(1, EntryName)
            End If
        Loop
        FileClose(1)
        Kill(Listing)
    End Sub

    Private Sub ShowStartUpError(ByVal ex As Exception, ByVal Step_Renamed As String)
        MsgBox("An error has occurred during the program's start up process." _
               & "  Please relay the contents of this message to user support." _
             & CRLF(2) _
             & "Error: " & ex.Message _
             & CRLF(2) _
             & "At: " & Step_Renamed)
    End Sub

    ''' <summary>
    ''' Keeps the backup copies of the config files current, so that TransferPreviousConfig puts
    ''' back this session's settings at the next start.
    ''' </summary>
    Private Sub Ellaza_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        SaveCurrentConfig()
    End Sub

End Class
