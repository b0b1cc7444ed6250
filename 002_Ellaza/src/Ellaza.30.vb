Imports System.IO

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Runs the start-up routines in the order they need each other: the folders first, then the
    ''' settings and config files that live in them, then the map wrapper and the data it draws,
    ''' then the trees and the first map. Step_Renamed names the step under way for the message
    ''' shown if one fails, as AfterLoadHandler does for the steps it runs once the form is idle;
    ''' a failed settings step does not keep the map and the trees from being built.
    ''' </summary>
    Private Sub Ellaza_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Step_Renamed As String = String.Empty
        Try
            ' CurrentUserFolders, which the settings file routines read.
            Step_Renamed = "user folders"
            DoUserAppDataSetup()

            ' Folders, between which TransferPreviousConfig copies; GetDefaultSetup sets them again.
            Step_Renamed = "program paths"
            DefaultSetup_ProgramPaths()

            ' Configs kept in the backup folder are put back before anything reads them.
            Step_Renamed = "transfer previous config"
            TransferPreviousConfig()

            ' The converter merges an existing UserSettings.xml into the current layout. Its
            ' snapshot lets DefaultSetup_ProgramPaths choose https when secure downloads are set.
            Step_Renamed = "convert settings file"
            If File.Exists(CurrentUserFolders.HurrevacAppDataDirectory & settingsImportExport.UserSettingsFileName) Then
                SettingsFileConverter.ConvertSettingsFile()
                If CurrentSetupSettings IsNot Nothing Then UserSetupSetting = CurrentSetupSettings.Clone
            End If

            Step_Renamed = "default setup"
            GetDefaultSetup(_mapSettings)

            ' Sets the download settings and BasinSTMFilePath, which CheckForInitialSetup checks.
            Step_Renamed = "load config file"
            LoadConfigFile()

            Step_Renamed = "check for initial setup"
            CheckForInitialSetup()
        Catch ex As Exception
            ShowStartUpError(ex, Step_Renamed)
        End Try
        ' Without a settings file or timelines no settings object was made; the defaults are
        ' used, as SetExistingTimelineItems does.
        If CurrentSetupSettings Is Nothing Then CurrentSetupSettings = New settingsImportExport
        If UserSetupSetting Is Nothing Then UserSetupSetting = CurrentSetupSettings.Clone

        ' The map and the trees are still built when a settings step above has failed.
        Try
            Step_Renamed = "create map"
            MapHistory = New MapStack
            MapHistoryArchive = New MapStack
            _mapMaster = New mapDraw_ThinkGeoV6(StormMap, lblWindProb, MapHistory, MapHistoryArchive, lblLocationLat, lblLocationLon)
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

            ' The storms listed in GISStatus.txt, which the active tree shows.
            Step_Renamed = "load status file"
            LoadStatusFile()
            LoadTropicalOutlookText()

            Step_Renamed = "initialize tree views"
            InitializeTreeViews(True)
            InitializeArchiveTreeView()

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
