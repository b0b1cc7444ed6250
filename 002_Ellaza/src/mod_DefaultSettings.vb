Imports System.IO
Imports ThinkGeo.MapSuite.Core

Module mod_DefaultSettings
    ''' <summary>
    ''' Reads plugins.cfg into the AvailableEvacData, AvailableInundationMaps and AvailableGageMaps
    ''' catalogs, then, only when no XML user settings were loaded and selplugins.cfg exists, sets
    ''' PlugInWanted on the catalog rows named there. The catalog file begins with three
    ''' header-and-count pairs, followed by sections that each start with a keyword line.
    ''' </summary>
    Public Sub DefaultSetup_PlugIns()
        Dim File_Number As Short
        Dim Temp_String, Answer, Header_Text As String
        Dim ItemCount As Short

        ' Both paths depend on Folders.HurrevacAppDataDirectory, which DefaultSetup_ProgramPaths
        ' sets; GetDefaultSetup calls that routine before this one.
        Dim PlugInFile As String = Folders.HurrevacAppDataDirectory & "\plugins.cfg"
        Dim SelectedPlugInFile As String = Folders.HurrevacAppDataDirectory & "\selplugins.cfg"
        Dim ItemNum As Short
        Dim A As Short
        Dim NumItems As Short, MaxAreas As Short, TextName As String
        Dim NumStatesWithPlugIns, NumInundationMaps, NumGageMaps As Short
        Dim Temp As String
        Dim Temp_Text As String = ""
        ItemNum = 0
        Temp_String = ""
        Answer = ""
        Header_Text = ""
        MaxAreas = 0
        File_Number = 0
        NumStatesWithPlugIns = 0
        NumInundationMaps = 0
        NumGageMaps = 0
        TextName = ""
        Temp = ""
        Try
            ' The three catalog arrays are indexed from 1 and are not resized in this routine, so
            ' their size is set elsewhere; a section with more rows than an array holds raises an
            ' error that the handler below reports.
            FileOpen(1, PlugInFile, OpenMode.Input)
            Input(1, Header_Text)
            Input(1, NumStatesWithPlugIns)
            Input(1, Header_Text)
            Input(1, NumInundationMaps)
            Input(1, Header_Text)
            Input(1, NumGageMaps)
            ' Sections may come in any order. A keyword matching no Case is skipped, and the value
            ' after it is then read as the next keyword.
            Do Until EOF(1)
                Input(1, Temp_Text)
                ' Keywords are matched after trimming and lower-casing, so "EvacData " and
                ' "evacdata" select the same section.
                Temp_Text = Trim(LCase(Temp_Text))
                Select Case Temp_Text
                    Case "evacdata"
                        ' An evacdata section is a state count, then for each state its
                        ' abbreviation, name and area count, followed by that many county/year
                        ' pairs. The state fields are copied onto every county row, so the array
                        ' is flat with one row per county. For example, states with 2 and 3
                        ' counties fill rows 1 to 5.
                        Input(1, ItemNum)
                        ' The row counter restarts at 0 each time the keyword appears, so a
                        ' repeated section writes over the rows of the earlier one, starting from
                        ' row 1.
                        ItemCount = 0
                        For A = 1 To ItemNum
                            Input(1, Temp_String)
                            Input(1, Answer)
                            Input(1, MaxAreas)
                            For NumItems = 1 To MaxAreas
                                ItemCount = ItemCount + 1
                                AvailableEvacData(ItemCount).StateAbbrev = Temp_String
                                AvailableEvacData(ItemCount).StateName = Answer
                                Input(1, AvailableEvacData(ItemCount).County)
                                Input(1, AvailableEvacData(ItemCount).Year)
                            Next NumItems
                        Next A
                    ' Same state-then-areas shape as evacdata, but each county row carries a
                    ' county name, a file count, a file type and a size in place of the year.
                    Case "inundationmaps"
                        Input(1, ItemNum)
                        ItemCount = 0
                        For A = 1 To ItemNum
                            Input(1, Temp_String)
                            Input(1, Answer)
                            Input(1, MaxAreas)
                            For NumItems = 1 To MaxAreas
                                ItemCount = ItemCount + 1
                                AvailableInundationMaps(ItemCount).StateAbbrev = Temp_String
                                AvailableInundationMaps(ItemCount).StateName = Answer
                                Input(1, AvailableInundationMaps(ItemCount).County)
                                Input(1, AvailableInundationMaps(ItemCount).NumberFiles)
                                Input(1, AvailableInundationMaps(ItemCount).TypeFile)
                                Input(1, AvailableInundationMaps(ItemCount).Size)
                            Next NumItems
                        Next A
                    ' Gage maps have no per-county list: each state entry fills exactly one row
                    ' with its file count, type and size.
                    Case "gagemaps"
                        Input(1, ItemNum)
                        ItemCount = 0
                        For A = 1 To ItemNum
                            Input(1, Temp_String)
                            Input(1, Answer)
                            ItemCount = ItemCount + 1
                            AvailableGageMaps(ItemCount).StateAbbrev = Temp_String
                            AvailableGageMaps(ItemCount).StateName = Answer
                            Input(1, AvailableGageMaps(ItemCount).NumberFiles)
                            Input(1, AvailableGageMaps(ItemCount).TypeFile)
                            Input(1, AvailableGageMaps(ItemCount).Size)
                        Next A
                End Select
            Loop
            ' FileClose without arguments closes every file opened through the Visual Basic file
            ' functions, so file number 1 is free to be reopened below.
            FileClose()

            RiskProfile.CheckForRiskProfiles()
            ' When XML user settings were loaded, selplugins.cfg is not read, and this routine
            ' flags no catalog rows as wanted.
            If CurrentSetupSettings IsNot Nothing Then Exit Sub
            ' With no selection file, every PlugInWanted flag keeps the value it had before this
            ' routine ran.
            If Not File.Exists(SelectedPlugInFile) Then Exit Sub
            'Check the available tiles list.  For those that were previously selected, mark them as selected (PlugInWanted) in the array of available tiles
            FileOpen(1, SelectedPlugInFile, OpenMode.Input)
            ' selplugins.cfg is a list of kind/name pairs. "evac" and "gagemap" are matched
            ' against StateName and "imap" against County, so a single "evac" line flags every
            ' county row of that state. For example, "evac","Florida" flags all evac rows whose
            ' StateName is Florida.
            Do Until EOF(1)
                Input(1, TextName)
                Input(1, Temp)
                Select Case LCase(TextName)
                    Case "evac"
                        ' The search runs from index 1 to UBound, matching the 1-based filling
                        ' above, and compares names with case and surrounding spaces ignored.
                        ' Every matching row is flagged, not only the first one.
                        For A = 1 To UBound(AvailableEvacData)
                            If LCase(Trim(AvailableEvacData(A).StateName)) = LCase(Trim(Temp)) Then AvailableEvacData(A).PlugInWanted = True
                        Next A
                    Case "imap"
                        For A = 1 To UBound(AvailableInundationMaps)
                            If LCase(Trim(AvailableInundationMaps(A).County)) = LCase(Trim(Temp)) Then AvailableInundationMaps(A).PlugInWanted = True
                        Next A
                    Case "gagemap"
                        For A = 1 To UBound(AvailableGageMaps)
                            If LCase(Trim(AvailableGageMaps(A).StateName)) = LCase(Trim(Temp)) Then AvailableGageMaps(A).PlugInWanted = True
                        Next A
                End Select
            Loop
            FileClose()
        Catch ex As Exception
            ' Rows read before the error stay in the catalogs; only the rest of the file is
            ' skipped. The alert names plugins.cfg even when the failure happened in
            ' selplugins.cfg.
            FileClose()
            TimedAlert("There was an error generated in DefaultSetup_PlugIns routine" & vbCrLf & "File was " & PlugInFile & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds every data folder path from the user's application-data folder, sets the download
    ''' host URL, and reads userdirs.cfg for the default image and GIS folders and the image type.
    ''' Every later routine that reads Folders depends on this one running first.
    ''' </summary>
    Public Sub DefaultSetup_ProgramPaths()
        Dim LongUserFolder As String = ""
        Dim ColonLocation As Short
        Dim TextLine As String = ""
        Try
            ' UserSetupSetting can be Nothing at this point, for example before any settings
            ' exist; the scheme then defaults to http.
            If UserSetupSetting IsNot Nothing AndAlso UserSetupSetting.SecureDownloads Then
                PrimaryWebSiteURL = "https://" & My.Settings.DataHostAddress
            Else
                PrimaryWebSiteURL = "http://" & My.Settings.DataHostAddress
            End If

            ' The program directory is the folder holding the executable; DefaultSetup_Cursors
            ' looks there for its icon file.
            Folders.HurrevacProgramDirectory = My.Application.Info.DirectoryPath
            LongUserFolder = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
            ' InStr gives the 1-based position of the separator, and the marker "\Ellaza" is
            ' 7 characters long, so adding 6 points at its last character. For
            ' "C:\Data\Ellaza\Roaming" the marker starts at 8, giving 14, and Left keeps
            ' "C:\Data\Ellaza". Forward slashes count as backslashes in the search. If the
            ' marker is absent, InStr returns 0 and only the first 6 characters are kept.
            ColonLocation = InStr(Replace(LongUserFolder, "/", "\"), "\Ellaza") + 6

            Folders.UserDocumentsFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            ' Every path below is built from this value. It has no trailing separator, so each
            ' subfolder string starts with a backslash.
            Folders.HurrevacAppDataDirectory = Left(LongUserFolder, ColonLocation)
            Folders.HurrevacAppDataBackupDirectory = Folders.HurrevacAppDataDirectory & "\backup"
            Folders.STMFileDirectoryATL = Folders.HurrevacAppDataDirectory & "\STMFiles\Atlantic"
            Folders.STMFileDirectoryEPC = Folders.HurrevacAppDataDirectory & "\STMFiles\EastPac"
            Folders.STMFileDirectoryCPC = Folders.HurrevacAppDataDirectory & "\STMFiles\CentPac"
            Folders.STMFileDirectoryWPC = Folders.HurrevacAppDataDirectory & "\STMFiles\WestPac"
            Folders.STMFileDirectorySPC = Folders.HurrevacAppDataDirectory & "\STMFiles\SouthPac"
            Folders.ExerciseSTMFileDirectoryATL = Folders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\Atlantic"
            Folders.ExerciseSTMFileDirectoryEPC = Folders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\EastPac"
            Folders.ExerciseSTMFileDirectoryCPC = Folders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\CentPac"
            Folders.ExerciseSTMFileDirectoryWPC = Folders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\WestPac"
            Folders.ExerciseSTMFileDirectorySPC = Folders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\SouthPac"

            Folders.TextFileDirectory = Folders.HurrevacAppDataDirectory & "\AdvyText"
            Folders.TextFileDirectoryATL = Folders.HurrevacAppDataDirectory & "\AdvyText\Atlantic"
            Folders.TextFileDirectoryEPC = Folders.HurrevacAppDataDirectory & "\AdvyText\EastPac"
            Folders.TextFileDirectoryCPC = Folders.HurrevacAppDataDirectory & "\AdvyText\CentPac"
            Folders.TextFileDirectoryWPC = Folders.HurrevacAppDataDirectory & "\AdvyText\WestPac"
            Folders.TextFileDirectorySPC = Folders.HurrevacAppDataDirectory & "\AdvyText\SouthPac"
            Folders.RainDirectory = Folders.HurrevacAppDataDirectory & "\rain"
            Folders.FloodDirectory = Folders.HurrevacAppDataDirectory & "\flood"
            Folders.TidesDirectory = Folders.HurrevacAppDataDirectory & "\tides"
            Folders.RiversDirectory = Folders.HurrevacAppDataDirectory & "\rivers"
            Folders.GISFileDirectory = Folders.HurrevacAppDataDirectory & "\gis"
            Folders.ETISDirectory = Folders.HurrevacAppDataDirectory & "\etis"
            Folders.EvacDataDirectory = Folders.HurrevacAppDataDirectory & "\evacdata"
            Folders.MapsFileDirectory = Folders.HurrevacAppDataDirectory & "\maps"
            Folders.BackupDirectory = Folders.HurrevacAppDataDirectory & "\backup"
            Folders.WindProbabilitiesDirectory = Folders.HurrevacAppDataDirectory & "\WindProbs"
            ' Setup the file directory paths
            HurrDir = Folders.HurrevacProgramDirectory
            ' These globals receive copies of the Folders strings as they are now; assigning a new
            ' value to a Folders field later does not change them.
            HurrDataDir = Folders.STMFileDirectoryATL
            HurrEPacDataDir = Folders.STMFileDirectoryEPC
            HurrCPacDataDir = Folders.STMFileDirectoryCPC
            HurrWPacDataDir = Folders.STMFileDirectoryWPC
            HurrSPacDataDir = Folders.STMFileDirectorySPC
            DefaultQPFDir = Folders.RainDirectory
            DefaultTidesDir = Folders.TidesDirectory

            ' Get the directory path data
            Dim DirectoryDataFile As String = Folders.HurrevacAppDataDirectory & "\userdirs.cfg"
            ' userdirs.cfg holds the image folder, the image type and the GIS folder, in that
            ' order. If the file is missing or short, control jumps to the outer handler, and the
            ' blank-value defaults and export folders below are not set; the Folders paths
            ' assigned above are kept.
            FileOpen(1, DirectoryDataFile, OpenMode.Input)
            Input(1, DefaultImageDirectory)
            Input(1, DefaultImageType)
            Input(1, DefaultGISDirectory)
            FileClose()
            ' Trimming both ends makes a value of only spaces count as blank, so it falls back to
            ' the default folder below.
            DefaultImageDirectory = LTrim(RTrim(DefaultImageDirectory))
            DefaultGISDirectory = LTrim(RTrim(DefaultGISDirectory))
            ' If either the Default image directory or the GIS directory is null then change to the user appdatadirectory
            If DefaultImageDirectory = "" Then DefaultImageDirectory = Folders.HurrevacAppDataDirectory & "\images"
            If DefaultGISDirectory = "" Then DefaultGISDirectory = Folders.HurrevacAppDataDirectory & "\gis"
            ' A zero image type, as left by an empty field, is replaced by type 1.
            If DefaultImageType = 0 Then DefaultImageType = 1
            ' Use this block if we want to export data files to a documents folder
            Try
                ' If the Documents folder cannot be resolved, both export folders fall back to the
                ' advisory text folder set above.
                TextLine = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                Folders.DocumentExportFolder = TextLine
                Folders.HurrevacDocumentExportFolder = TextLine & "\Ellaza"
            Catch ex As Exception
                TextLine = Folders.TextFileDirectory
                Folders.DocumentExportFolder = TextLine
                Folders.HurrevacDocumentExportFolder = TextLine
            End Try
        Catch ex As Exception
            TimedAlert("There was an error generated in DefaultSetup_ProgramPaths routine: " & ex.Message)
        End Try
        ' This FileClose runs after both the success path and the outer handler, so file 1 is
        ' released even when userdirs.cfg failed partway through.
        FileClose()
    End Sub

    ''' <summary>
    ''' Entry point for startup configuration. The flags set first are defaults, and some of them
    ''' are changed again by the routines called below: DefaultSetup_MapDefaults resets the wind
    ''' display and error swath flags, and DefaultSetup_CountyData can turn ShowDecisionTimeAlerts
    ''' off. The optional XML settings file is loaded before the routines run, because their
    ''' branches test CurrentSetupSettings.
    ''' </summary>
    Public Sub GetDefaultSetup(ByVal mapSettings As MapSettings)
        WarningsWantedOn = True
        WarnLineOn = True
        WarnFlagsOn = False
        OtherWantedItems.RainDay1 = True
        WindDisplayType = WindDisplay.WindDonutsOnly
        AnalyzedStorm_WantedItems.ErrorSwath = True
        AnalyzedStorm_WantedItems.ErrorSwathEXT = True
        AnalyzedStorm_WantedItems.FutureTrackAhead = True
        LabelsWanted.NHCDisclaimer = False
        ShowDecisionTimeAlerts = True
        AnalyzedStorm_WantedItems.AdvisoryOverlays = False
        AnalyzedStorm_WantedItems.NumberOfAnalyzedStorm_AdvyOverlays = 3

        'See if a user settings file exists.  If so, use those settings.
        If File.Exists(CurrentUserFolders.HurrevacAppDataDirectory & settingsImportExport.UserSettingsFileName) Then
            Try
                ' If the XML cannot be loaded, the failure goes to the event log rather than to a
                ' user alert, and startup continues as if no settings file existed.
                CurrentSetupSettings = CType(xmlFiles.LoadSettingsFile(CurrentUserFolders.HurrevacAppDataDirectory & settingsImportExport.UserSettingsFileName, New settingsImportExport), settingsImportExport)
            Catch ex As Exception
                WriteToEventLog("GetDefaultSetup, Reading user settings file: " & ex.Message, "Hurrevac", EventLogEntryType.Error, "Application")
                CurrentSetupSettings = Nothing
            End Try
        Else
            CurrentSetupSettings = Nothing
        End If

        ' Both storm collections are replaced, so storms held from any earlier setup are dropped.
        activeStorms = New StormCollection
        archiveStorms = New StormCollection

        Call DefaultSetup_Colors()
        ' Must come before every routine below that builds a file name from Folders.
        Call DefaultSetup_ProgramPaths()
        Call DefaultSetup_FcstError()
        Call DefaultSetup_MapDefaults()
        Call DefaultSetup_ReportExplain()
        Call DefaultSetup_MapLabels()
        Call DefaultSetup_InfoBox(mapSettings)
        ' Fills State and EdgeCoordsArray, which DefaultSetup_EvacData searches further down, so
        ' the two calls must keep this order.
        Call DefaultSetup_CountyData()
        Call DefaultSetup_Timeline()
        Call DefaultSetup_Probabilities()
        Call DefaultSetup_Warnings()
        Call DefaultSetup_Rivers()
        ' Runs after CurrentSetupSettings is decided, because that value decides whether the
        ' selected plug-ins are read from file.
        Call DefaultSetup_PlugIns()
        Call DefaultSetup_EvacData()
        Call DefaultSetup_MEOWData()
        Call DefaultSetup_Cursors()
        ' Must run last. It can create CurrentSetupSettings from timeline.cfg entries and write
        ' the XML settings file, so that the next start takes the XML path.
        SetExistingTimelineItems()
    End Sub
    ''' <summary>
    ''' Returns a time zone abbreviation made from the first letter of each space-separated word of
    ''' the zone name, so "Eastern Daylight Time" gives "EDT". The daylight name is used only when
    ''' the user's zone observes daylight saving and whatTime falls inside it. When a custom zone
    ''' from settings is active, its standard name, which is the stored abbreviation, is returned
    ''' unchanged.
    ''' </summary>
    Public Function TimeZoneAbbreviation(ByVal whatTime As DateTime) As String
        Dim longName As String()
        If UseOptionalTimeZone AndAlso UserSelectedTimeZone IsNot Nothing Then Return UserSelectedTimeZone.StandardName
        If UserSelectedTimeZone Is Nothing Then
            ' With no user-selected zone, the local zone's standard name is used whatever the
            ' date, so whatTime has no effect in this branch.
            longName = LocalTimeZone.StandardName.Split(" ")
        ElseIf Not UserSelectedTimeZone.SupportsDaylightSavingTime Then 'Arizona for instance 
            longName = UserSelectedTimeZone.StandardName.Split(" ")
        Else
            'check if it's daylight saving
            If UserSelectedTimeZone.IsDaylightSavingTime(whatTime) Then
                longName = UserSelectedTimeZone.DaylightName.Split(" ")
            Else
                longName = UserSelectedTimeZone.StandardName.Split(" ")
            End If
        End If
        Dim shortName As String = String.Empty
        For Each s As String In longName
            ' Each word contributes its upper-cased first character; "Central Standard Time"
            ' becomes "C", "S", "T", giving "CST".
            shortName = shortName & s.Substring(0, 1).ToUpper
        Next
        Return shortName
    End Function
    ''' <summary>
    ''' Sets the fixed colors used for the river gage flood categories; no file is read.
    ''' </summary>
    Private Sub DefaultSetup_Colors()
        Try
            RiverGageColorMAJORFLOOD = Color.FromArgb(255, 200, 160, 200)
            RiverGageColorMODERATEFLOOD = Color.FromArgb(255, 255, 60, 60)
            RiverGageColorMINORFLOOD = Color.Yellow
            RiverGageColorBELOWFS = Color.FromArgb(255, 100, 100, 255)
            RiverGageColorBELOW5BELOWFS = Color.FromArgb(255, 120, 255, 120)
            RiverGageColorNONE = Color.White
        Catch ex As Exception
            TimedAlert("There was an error generated in DefaultSetup_Colors routine: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads countyedges.cfg: a state count and a county count, then each state's name and
    ''' abbreviation, then for each county its state number, county number, name, FIPS code and five
    ''' latitude/longitude points. It then reads selcounties.cfg for the default counties and
    ''' several remembered list selections.
    ''' </summary>
    Private Sub DefaultSetup_CountyData()
        Dim countySelection As Short
        Dim A As Short
        Dim TextDir As String = Folders.HurrevacAppDataDirectory & "\countyedges.cfg"
        Dim Count As Short
        Dim TempFloat() As Single
        Try
            FileOpen(1, TextDir, OpenMode.Input)
            Input(1, NumStatesWithWindsComputed)
            Input(1, NumCountiesWithWindsComputed)
            ' EdgeCoordsArray and TempCountyList are 0-based with one element per county. State is
            ' 1-based with index 0 not filled, so a county's StateNumber from the file indexes
            ' State directly, as DefaultSetup_EvacData does.
            ReDim EdgeCoordsArray(NumCountiesWithWindsComputed - 1)
            ReDim TempCountyList(NumCountiesWithWindsComputed - 1)
            ReDim TempFloat(4)
            ReDim State(NumStatesWithWindsComputed)
            For A = 1 To NumStatesWithWindsComputed
                Input(1, State(A).Name)
                Input(1, State(A).Abbrev)
            Next A
            For A = 0 To NumCountiesWithWindsComputed - 1
                Input(1, EdgeCoordsArray(A).StateNumber)
                Input(1, EdgeCoordsArray(A).CountyNumber)
                Input(1, EdgeCoordsArray(A).CountyName)
                Input(1, EdgeCoordsArray(A).CountyFIPS)
                ReDim EdgeCoordsArray(A).Lat(4)
                ReDim EdgeCoordsArray(A).Lon(4)
                ' QPFAmountDay is sized to four entries here but is not read from the file; its
                ' values are filled in elsewhere.
                ReDim EdgeCoordsArray(A).QPFAmountDay(3)
                ' The five points are stored as alternating latitude and longitude values, both
                ' indexed 0 to 4.
                For Count = 0 To 4
                    Input(1, EdgeCoordsArray(A).Lat(Count))
                    Input(1, EdgeCoordsArray(A).Lon(Count))
                Next Count
            Next A
            FileClose()

            ' Retrieve the current default counties
            TextDir = Folders.HurrevacAppDataDirectory & "\selcounties.cfg"
            FileOpen(1, TextDir, OpenMode.Input)
            ' The county count is read in both branches, so selcounties.cfg must exist even when
            ' the XML settings supply the counties. If it is missing, the handler runs and none of
            ' the remembered selections below are read.
            Input(1, DefaultCounties)
            If CurrentSetupSettings IsNot Nothing Then
                If CurrentSetupSettings.SelectedCounties IsNot Nothing Then
                    ' The XML list holds 0-based EdgeCoordsArray indexes, which are used as given.
                    For Each c As Integer In CurrentSetupSettings.SelectedCounties
                        EdgeCoordsArray(c).DefaultCounty = True
                    Next
                End If
            Else
                For A = 1 To DefaultCounties
                    Input(1, countySelection)
                    ' Indices of NumCountiesWithWindsComputed or above are skipped.
                    If countySelection < NumCountiesWithWindsComputed Then
                        EdgeCoordsArray(countySelection).DefaultCounty = True
                    End If
                Next A
            End If

            Input(1, DefaultDecArcListItem)
            Input(1, DefaultEvacOptionsListItem)
            Input(1, DefaultSingleLocStateItem)
            Input(1, DefaultSingleLocCountyItem)
            ' Get the last selected county/state to locate the evacuation location
            Input(1, ChosenEvacLocation)
            Input(1, ChosenEvacLocationToAlertFor)
            FileClose()
            ' A negative alert location means no location is chosen, so the decision-time alerts
            ' that GetDefaultSetup turned on are turned off again.
            If ChosenEvacLocationToAlertFor < 0 Then
                ShowDecisionTimeAlerts = False
            End If
        Catch ex As Exception
            FileClose()
            TimedAlert("There was an error generated in DefaultSetup_CountyData routine: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the hand cursor from the program directory if the icon file exists; otherwise
    ''' HandMoveCursor keeps whatever value it had.
    ''' </summary>
    Private Sub DefaultSetup_Cursors()
        Dim handMovePtr As String
        handMovePtr = Folders.HurrevacProgramDirectory & "\Hand_Move.ico"
        If File.Exists(handMovePtr) Then
            HandMoveCursor = New Cursor(handMovePtr)
        End If
    End Sub

    ''' <summary>
    ''' Loads every county clearance-time file (evacdata\*.ctt, in name order) into the 0-based
    ''' EvacScenario and FacilityData arrays and sets TotalEvacScenarios and TotalFacilities. Each
    ''' file holds the state abbreviation, county name, scenario count and facility count. A
    ''' scenario is its name and abbreviation followed by 80 clearance hours: for each category 1
    ''' to 5, for each response (Immediate, Rapid, Medium, Slow), the four occupancies (Low,
    ''' Medium, High, Worst). A facility is its location name (a countyedges.cfg entry), full name,
    ''' evacuation type, owner, owner usage name, type, hazard type and affected type; then for
    ''' each category its mobilize, close and pre-landfall hazard hours; then for each category
    ''' the flood hours for the six approach directions; then 80 evacuation hours laid out like a
    ''' scenario's. Each facility is also listed as a scenario under its location name, after
    ''' all files' ordinary scenarios (the evacuation options grid takes the index as its row).
    ''' </summary>
    Public Sub DefaultSetup_EvacData()
        Dim CTTFiles() As String
        Dim StateAbbrev As String = ""
        Dim CountyName As String = ""
        Dim NumScenarios, NumFacilities As Short
        Dim A, Cat, Resp, Occ, Direction As Short
        Dim Edge As Integer
        Dim ThisScenario As EvacRecord
        Dim ThisFacility As FacilityRecord
        Dim FacilityScenarios As New List(Of EvacRecord)

        ' The title arrays are indexed from 1, matching the 1-based Occupancy and Response values
        ' set on each scenario below.
        OccupancyTitle(1) = "Low" : OccupancyTitle(2) = "Medium" : OccupancyTitle(3) = "High" : OccupancyTitle(4) = "Worst"
        ResponseTitle(1) = "Immediate" : ResponseTitle(2) = "Rapid" : ResponseTitle(3) = "Medium" : ResponseTitle(4) = "Slow"
        TotalEvacScenarios = 0
        TotalFacilities = 0
        ' Sizing to -1 gives empty arrays rather than Nothing, so a missing evacdata folder leaves
        ' zero scenarios and zero facilities.
        ReDim EvacScenario(-1)
        ReDim FacilityData(-1)
        If Not Directory.Exists(Folders.EvacDataDirectory) Then Exit Sub
        CTTFiles = Directory.GetFiles(Folders.EvacDataDirectory, "*.ctt")
        ' Sorting with the default string comparison gives the files a fixed order, so scenario
        ' indexes stay the same between runs for the same set of files.
        Array.Sort(CTTFiles)
        For Each CTTFile As String In CTTFiles
            Try
                FileOpen(1, CTTFile, OpenMode.Input)
                Input(1, StateAbbrev)
                Input(1, CountyName)
                Input(1, NumScenarios)
                Input(1, NumFacilities)
                ' The first NumScenarios records of a file are ordinary scenarios, and the
                ' NumFacilities records after them are facilities.
                For A = 1 To NumScenarios + NumFacilities
                    ThisScenario = New EvacRecord
                    ThisScenario.StateAbbrev = StateAbbrev
                    ThisScenario.CountyName = CountyName
                    ' The evacuation options dialog opens on Medium occupancy and Medium response.
                    ThisScenario.Occupancy = 2
                    ThisScenario.Response = 3
                    ' ClrTime is indexed (response, occupancy, category), using 0-3, 0-3 and 0-4.
                    ' The file nests occupancy innermost, then response, then category, so the
                    ' fifth value read lands in ClrTime(1, 0, 0).
                    ReDim ThisScenario.ClrTime(3, 3, 4)
                    If A > NumScenarios Then
                        ThisFacility = New FacilityRecord
                        ThisFacility.StateAbbrev = StateAbbrev
                        ThisFacility.County = CountyName
                        Input(1, ThisFacility.AbbrevFacilityName)
                        Input(1, ThisFacility.FullFacilityName)
                        Input(1, ThisFacility.ScenarioAbbrev)
                        Input(1, ThisFacility.Owner)
                        Input(1, ThisFacility.OwnerUsageName)
                        Input(1, ThisFacility.TypeAbbrev)
                        Input(1, ThisFacility.HazardType)
                        Input(1, ThisFacility.AffectedType)
                        ThisFacility.FacilityName = ThisFacility.AbbrevFacilityName
                        ReDim ThisFacility.MobilizeTime(4)
                        ReDim ThisFacility.CloseTime(4)
                        ReDim ThisFacility.PreLandfallHazards(4)
                        ' Flood hours are indexed (direction, category) and read with the
                        ' direction varying fastest: six values for category 0, then six for
                        ' category 1, and so on.
                        ReDim ThisFacility.FloodHrsBefore(5, 4)
                        ReDim ThisFacility.EvacTime(3, 3, 4)
                        For Cat = 0 To 4
                            Input(1, ThisFacility.MobilizeTime(Cat))
                            Input(1, ThisFacility.CloseTime(Cat))
                            Input(1, ThisFacility.PreLandfallHazards(Cat))
                        Next Cat
                        For Cat = 0 To 4
                            For Direction = 0 To 5
                                Input(1, ThisFacility.FloodHrsBefore(Direction, Cat))
                            Next Direction
                        Next Cat
                        For Cat = 0 To 4
                            For Resp = 0 To 3
                                For Occ = 0 To 3
                                    Input(1, ThisFacility.EvacTime(Resp, Occ, Cat))
                                    ' Each facility evacuation time is also copied into the
                                    ' scenario's ClrTime, so facility scenarios can be shown in
                                    ' the same grid as ordinary ones.
                                    ThisScenario.ClrTime(Resp, Occ, Cat) = ThisFacility.EvacTime(Resp, Occ, Cat)
                                Next Occ
                            Next Resp
                        Next Cat
                        ' The original and previous times start as copies; the options form
                        ' compares them with the edited ones. The original evacuation copy keeps
                        ' the Immediate/Low column.
                        ThisFacility.OriginalMobilizeTime = ThisFacility.MobilizeTime.Clone
                        ' Clone gives each copy its own array, so edits to MobilizeTime, CloseTime
                        ' or EvacTime do not change the original and previous copies.
                        ThisFacility.PreviousMobilizeTime = ThisFacility.MobilizeTime.Clone
                        ThisFacility.OriginalCloseTime = ThisFacility.CloseTime.Clone
                        ThisFacility.PreviousCloseTime = ThisFacility.CloseTime.Clone
                        ThisFacility.PreviousEvacTime = ThisFacility.EvacTime.Clone
                        ReDim ThisFacility.OriginalEvacTime(4)
                        For Cat = 0 To 4
                            ThisFacility.OriginalEvacTime(Cat) = ThisFacility.EvacTime(0, 0, Cat)
                        Next Cat
                        ' The facility scenario takes the facility's location name as its county
                        ' name, so the edge lookup below finds the county entry that location
                        ' names.
                        ThisScenario.CountyName = ThisFacility.AbbrevFacilityName
                        ThisScenario.ScenarioName = ThisFacility.FullFacilityName
                        ThisScenario.ScenarioAbbrev = ThisFacility.ScenarioAbbrev
                        ThisScenario.Facility = True
                        ' FacilityNumber is the 0-based index this facility gets in FacilityData,
                        ' which counts facilities across all files read so far.
                        ThisScenario.FacilityNumber = TotalFacilities
                        ' FacilityData grows by one element for each facility, with its contents
                        ' kept.
                        ReDim Preserve FacilityData(TotalFacilities)
                        FacilityData(TotalFacilities) = ThisFacility
                        TotalFacilities = TotalFacilities + 1
                    Else
                        Input(1, ThisScenario.ScenarioName)
                        Input(1, ThisScenario.ScenarioAbbrev)
                        For Cat = 0 To 4
                            For Resp = 0 To 3
                                For Occ = 0 To 3
                                    Input(1, ThisScenario.ClrTime(Resp, Occ, Cat))
                                Next Occ
                            Next Resp
                        Next Cat
                    End If
                    ' The county (or facility location) is looked up as ComputeDirectHitTimes does.
                    For Edge = 0 To NumCountiesWithWindsComputed - 1
                        ' Matches on the state abbreviation and on the county name with case and
                        ' trailing spaces ignored, and stops at the first match. If nothing
                        ' matches, EdgeCoordsNumber keeps the value New EvacRecord gave it.
                        If State(EdgeCoordsArray(Edge).StateNumber).Abbrev = ThisScenario.StateAbbrev AndAlso UCase(RTrim(EdgeCoordsArray(Edge).CountyName)) = UCase(RTrim(ThisScenario.CountyName)) Then
                            ThisScenario.EdgeCoordsNumber = Edge
                            Exit For
                        End If
                    Next Edge
                    ' Facility scenarios are held back until every file has been read, so ordinary
                    ' scenarios take the lowest indexes. For example, file A with 2 scenarios and
                    ' 1 facility and file B with 3 scenarios give ordinary scenarios 0 to 4 and
                    ' the facility scenario at 5.
                    If ThisScenario.Facility Then FacilityScenarios.Add(ThisScenario) : Continue For
                    ' EvacScenario grows by one element for each record, with earlier entries
                    ' kept.
                    ReDim Preserve EvacScenario(TotalEvacScenarios)
                    EvacScenario(TotalEvacScenarios) = ThisScenario
                    TotalEvacScenarios = TotalEvacScenarios + 1
                Next A
            Catch ex As Exception
                ' A read error ends only the current file: records already added from it stay, and
                ' the loop moves on to the next file.
                TimedAlert("There was an error generated in DefaultSetup_EvacData routine" & vbCrLf & "File was " & CTTFile & " : " & ex.Message)
            End Try
            ' Runs after each file whether or not it failed, so file 1 is free for the next
            ' FileOpen.
            FileClose()
        Next CTTFile
        For Each ThisScenario In FacilityScenarios
            ReDim Preserve EvacScenario(TotalEvacScenarios)
            EvacScenario(TotalEvacScenarios) = ThisScenario
            TotalEvacScenarios = TotalEvacScenarios + 1
        Next ThisScenario
    End Sub

    ''' <summary>
    ''' Loads default track error values for four basins, then overrides any basin listed in
    ''' fcsterr.cfg. A section is a basin keyword ("atl", "epac", "cpac" or "wpac") followed by ten
    ''' values in the order shown. Basins missing from the file keep their defaults, and if the file
    ''' is missing the defaults stay in force after the alert.
    ''' </summary>
    Private Sub DefaultSetup_FcstError()
        Dim ErrDir As String
        Dim ErrOrder As String

        ErrDir = Folders.HurrevacAppDataDirectory & "\fcsterr.cfg"
        ' Initialize default values - incase should be manually editing the error file
        ErrOrder = String.Empty
        AtlanticFcstError.errTime0 = 10
        AtlanticFcstError.errTime12 = 33
        AtlanticFcstError.errTime24 = 52
        AtlanticFcstError.errTime36 = 72
        AtlanticFcstError.errTime48 = 92
        AtlanticFcstError.errTime72 = 128
        AtlanticFcstError.errTime72plus3 = 134
        AtlanticFcstError.errTime96 = 177
        AtlanticFcstError.errTime120 = 229
        AtlanticFcstError.errTime120plus3 = 235
        EastPacFcstError.errTime0 = 10
        EastPacFcstError.errTime12 = 30
        EastPacFcstError.errTime24 = 49
        EastPacFcstError.errTime36 = 66
        EastPacFcstError.errTime48 = 82
        EastPacFcstError.errTime72 = 111
        EastPacFcstError.errTime72plus3 = 117
        EastPacFcstError.errTime96 = 157
        EastPacFcstError.errTime120 = 197
        EastPacFcstError.errTime120plus3 = 202
        CentPacFcstError.errTime0 = 20
        CentPacFcstError.errTime12 = 55
        CentPacFcstError.errTime24 = 90
        CentPacFcstError.errTime36 = 125
        CentPacFcstError.errTime48 = 160
        CentPacFcstError.errTime72 = 205
        CentPacFcstError.errTime72plus3 = 215
        CentPacFcstError.errTime96 = 250
        CentPacFcstError.errTime120 = 295
        CentPacFcstError.errTime120plus3 = 305
        WestPacFcstError.errTime0 = 15
        WestPacFcstError.errTime12 = 40
        WestPacFcstError.errTime24 = 65
        WestPacFcstError.errTime36 = 90
        WestPacFcstError.errTime48 = 115
        WestPacFcstError.errTime72 = 165
        WestPacFcstError.errTime72plus3 = 170
        WestPacFcstError.errTime96 = 220
        WestPacFcstError.errTime120 = 290
        WestPacFcstError.errTime120plus3 = 300
        Try
            FileOpen(1, ErrDir, OpenMode.Input)
            Do Until EOF(1)
                Input(1, ErrOrder)
                ' Keywords are trimmed and lower-cased. An unknown keyword is skipped, and the
                ' next value is then read as a keyword.
                Select Case ErrOrder.Trim.ToLower
                    Case "atl"
                        Input(1, AtlanticFcstError.errTime0)
                        Input(1, AtlanticFcstError.errTime12)
                        Input(1, AtlanticFcstError.errTime24)
                        Input(1, AtlanticFcstError.errTime36)
                        Input(1, AtlanticFcstError.errTime48)
                        Input(1, AtlanticFcstError.errTime72)
                        Input(1, AtlanticFcstError.errTime72plus3)
                        Input(1, AtlanticFcstError.errTime96)
                        Input(1, AtlanticFcstError.errTime120)
                        Input(1, AtlanticFcstError.errTime120plus3)
                    Case "epac"
                        Input(1, EastPacFcstError.errTime0)
                        Input(1, EastPacFcstError.errTime12)
                        Input(1, EastPacFcstError.errTime24)
                        Input(1, EastPacFcstError.errTime36)
                        Input(1, EastPacFcstError.errTime48)
                        Input(1, EastPacFcstError.errTime72)
                        Input(1, EastPacFcstError.errTime72plus3)
                        Input(1, EastPacFcstError.errTime96)
                        Input(1, EastPacFcstError.errTime120)
                        Input(1, EastPacFcstError.errTime120plus3)
                    Case "cpac"
                        Input(1, CentPacFcstError.errTime0)
                        Input(1, CentPacFcstError.errTime12)
                        Input(1, CentPacFcstError.errTime24)
                        Input(1, CentPacFcstError.errTime36)
                        Input(1, CentPacFcstError.errTime48)
                        Input(1, CentPacFcstError.errTime72)
                        Input(1, CentPacFcstError.errTime72plus3)
                        Input(1, CentPacFcstError.errTime96)
                        Input(1, CentPacFcstError.errTime120)
                        Input(1, CentPacFcstError.errTime120plus3)
                    Case "wpac"
                        Input(1, WestPacFcstError.errTime0)
                        Input(1, WestPacFcstError.errTime12)
                        Input(1, WestPacFcstError.errTime24)
                        Input(1, WestPacFcstError.errTime36)
                        Input(1, WestPacFcstError.errTime48)
                        Input(1, WestPacFcstError.errTime72)
                        Input(1, WestPacFcstError.errTime72plus3)
                        Input(1, WestPacFcstError.errTime96)
                        Input(1, WestPacFcstError.errTime120)
                        Input(1, WestPacFcstError.errTime120plus3)
                End Select
            Loop

            FileClose()
        Catch ex As Exception
            FileClose()
            TimedAlert("There was an error generated in DefaultSetup_FcstError routine: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the storm info legend and banner flags and the info box location from infobox.cfg into
    ''' the shared labels and the passed map settings. The box X/Y position is taken from
    ''' UserSetupSetting, and only if the file was read without error.
    ''' </summary>
    Private Sub DefaultSetup_InfoBox(ByVal mapSettings As MapSettings)
        Dim fileName As String
        Try
            fileName = Folders.HurrevacAppDataDirectory & "\infobox.cfg"
            FileOpen(1, fileName, OpenMode.Input)
            Input(1, LabelsWanted.StormInfoLegend)
            Input(1, LabelsWanted.StormInfoBanner)
            Input(1, mapSettings.StormInfoBoxLocation)
            FileClose()
            If UserSetupSetting IsNot Nothing Then
                mapSettings.StormInfoBox_X = UserSetupSetting.StormInfoBox_X
                mapSettings.StormInfoBox_Y = UserSetupSetting.StormInfoBox_Y
            End If
        Catch ex As Exception
            FileClose()
            TimedAlert("There was an error generated in DefaultSetup_InfoBox: " & ex.Message)
        End Try
    End Sub

    Private Sub DefaultSetup_MapDefaults()
        ' These display flags are set here whether or not XML settings exist, and they replace the
        ' ones GetDefaultSetup set earlier.
        WindDisplayType = WindDisplay.WindDonutsOnly
        AnalyzedStorm_WantedItems.WindRingEllipse = False
        AnalyzedStorm_WantedItems.WindDonutEllipse = True
        AnalyzedStorm_WantedItems.ErrorSwath = True
        AnalyzedStorm_WantedItems.ErrorSwathEXT = True
        If CurrentSetupSettings IsNot Nothing Then
            ' With XML settings, both extents come straight from them, and usermaps.cfg is not
            ' read.
            MapStandardExtent = CurrentSetupSettings.StandardExtent
            MapLocalExtent = CurrentSetupSettings.LocalExtent
        Else
            Dim mapExtentFile As String = Folders.HurrevacAppDataDirectory & "\usermaps.cfg"

            If File.Exists(mapExtentFile) Then
                Dim mapExtent As RectangleShape
                Dim mapLeft As Integer
                Dim mapTop As Integer
                Dim mapBottom As Integer
                Dim mapRight As Integer
                Dim mapEXTLeft As Integer
                Dim mapEXTTop As Integer
                Dim mapEXTBottom As Integer
                Dim mapEXTRight As Integer
                Try
                    FileOpen(1, mapExtentFile, OpenMode.Input)
                    ' The file holds the standard extent and then the local extent, each as left,
                    ' top, right, bottom. RectangleShape takes the upper-left X/Y and then the
                    ' lower-right X/Y in that same order.
                    Input(1, mapLeft)
                    Input(1, mapTop)
                    Input(1, mapRight)
                    Input(1, mapBottom)
                    Input(1, mapEXTLeft)
                    Input(1, mapEXTTop)
                    Input(1, mapEXTRight)
                    Input(1, mapEXTBottom)
                    FileClose(1)
                    mapExtent = New RectangleShape(mapLeft, mapTop, mapRight, mapBottom)
                    MapStandardExtent = mapExtent
                    mapExtent = New RectangleShape(mapEXTLeft, mapEXTTop, mapEXTRight, mapEXTBottom)
                    MapLocalExtent = mapExtent
                    MapCurrentExtent = MapStandardExtent
                Catch ex As Exception
                    FileClose(1)
                    ' On a read error both extents fall back to the fixed rectangle with left
                    ' -140, top 63, right -10 and bottom -30, the same one used when the file is
                    ' missing.
                    mapExtent = New RectangleShape(-140, 63, -10, -30)
                    MapStandardExtent = mapExtent
                    MapLocalExtent = mapExtent
                    MapCurrentExtent = MapStandardExtent
                End Try
            Else
                Dim mapExtent As RectangleShape = New RectangleShape(-140, 63, -10, -30)
                MapStandardExtent = mapExtent
                MapLocalExtent = mapExtent
                MapCurrentExtent = MapStandardExtent
            End If
        End If
        ' Don't want to save how the user set the historical scan the last time, so just set the defaults here.
        HistoricalScanSetupSettings.TargetAreaHeight = 300
        HistoricalScanSetupSettings.TargetAreaWidth = 300
        HistoricalScanSetupSettings.TargetAllAreas = False
        HistoricalScanSetupSettings.ScanAllYears = False
        HistoricalScanSetupSettings.ScanAllMonths = False
        HistoricalScanSetupSettings.ScanForTS = False
        HistoricalScanSetupSettings.ScanForCat1 = False
        HistoricalScanSetupSettings.ScanForCat2 = False
        HistoricalScanSetupSettings.ScanForCat3 = True
        HistoricalScanSetupSettings.ScanForCat4 = True
        HistoricalScanSetupSettings.ScanForCat5 = True
        HistoricalScanSetupSettings.ReachedInTargetArea = True
        HistoricalScanSetupSettings.ReachedAnywhere = False
        HistoricalScanSetupSettings.DisplayLinesOnly = True
        HistoricalScanSetupSettings.Display6HrBoxes = False
        HistoricalScanSetupSettings.DisplayColorLines = False
        HistoricalScanSetupSettings.DisplayNameTags = False
    End Sub

    ''' <summary>
    ''' Label flags are set to defaults inside the Try, then overwritten in order from
    ''' userlabels.cfg. If the file ends early, the fields read before the error keep the file's
    ''' values and the rest keep these defaults. If the file is missing, all the defaults stay after
    ''' the alert.
    ''' </summary>
    Private Sub DefaultSetup_MapLabels()
        Dim userMapLabelFile As String

        userMapLabelFile = Folders.HurrevacAppDataDirectory & "\userlabels.cfg"
        Try
            AdvisoryLabelsWanted.AdvisoryLabelsOn = True
            AdvisoryLabelsWanted.TextAdvisoryNumber = False
            AdvisoryLabelsWanted.TextDayOfWeek = True
            AdvisoryLabelsWanted.TextDate = True
            AdvisoryLabelsWanted.TextTime = True
            AdvisoryLabelsWanted.TextMaxWind = True
            AdvisoryLabelsWanted.TextSSCat = True
            AdvisoryLabelsWanted.TextPressure = False
            AdvisoryLabelsWanted.TextFwdSpeed = False
            AdvisoryLabelsWanted.LabelForecastPoints = True
            AdvisoryLabelsWanted.LabelPastAdvisories = False
            AdvisoryLabelsWanted.PlotInterval = 12
            AdvisoryLabelsWanted.FontBold = False
            AdvisoryLabelsWanted.SpeedsInMPH = True
            AdvisoryLabelsWanted.FcstLabelsMasked = True
            FileOpen(1, userMapLabelFile, OpenMode.Input)
            Input(1, AdvisoryLabelsWanted.AdvisoryLabelsOn)
            Input(1, AdvisoryLabelsWanted.TextAdvisoryNumber)
            Input(1, AdvisoryLabelsWanted.TextDayOfWeek)
            Input(1, AdvisoryLabelsWanted.TextDate)
            Input(1, AdvisoryLabelsWanted.TextTime)
            Input(1, AdvisoryLabelsWanted.TextMaxWind)
            Input(1, AdvisoryLabelsWanted.TextSSCat)
            Input(1, AdvisoryLabelsWanted.TextPressure)
            Input(1, AdvisoryLabelsWanted.TextFwdSpeed)
            Input(1, AdvisoryLabelsWanted.LabelForecastPoints)
            Input(1, AdvisoryLabelsWanted.LabelPastAdvisories)
            Input(1, AdvisoryLabelsWanted.PlotInterval)
            Input(1, AdvisoryLabelsWanted.FontBold)
            Input(1, AdvisoryLabelsWanted.SpeedsInMPH)
            Input(1, AdvisoryLabelsWanted.FcstLabelsMasked)
            FileClose()
        Catch ex As Exception
            TimedAlert("There was an error generated in DefaultSetup_MapLabels: " & ex.Message)
        End Try

        ' This FileClose also covers the path through the handler, which does not close the file
        ' itself.
        FileClose()
    End Sub

    ''' <summary>
    ''' Reads the three MEOW files gulf.mew, se.mew and ne.mew. Each starts with a total point
    ''' count, followed by groups made of wind speed, forward speed, category and point count, then
    ''' that many latitude/longitude pairs. Every point is tagged with its group's speeds and
    ''' category. Category 1 groups also add a display title and a lookup key to the shared
    ''' MEOWTitle and MEOWKey lists.
    ''' </summary>
    Private Sub DefaultSetup_MEOWData()
        Dim press As Short
        Dim cat As Short
        Dim ItemCount As Short
        Dim FwdSpeed As Short
        Dim WindSpd As Short
        Dim Loop1 As Short
        Dim TextDir As String = ""

        ' Setup the Gulf Coast MEOW information
        Try
            TextDir = Folders.HurrevacAppDataDirectory & "\gulf.mew"
            FileOpen(1, TextDir, OpenMode.Input)
            ' The point array is 0-based and sized to exactly the declared total, so ItemCount
            ' runs from 0 to the total minus 1.
            Input(1, TotalGulfMEOWItems)
            ReDim GulfMEOWArray(TotalGulfMEOWItems - 1)
            NumMEOWTitles = 0

            Dim tempTitle As String = ""
            Do
                Input(1, WindSpd)
                Input(1, FwdSpeed)
                Input(1, cat)
                ' The fourth group value is the group's point count; the loop below reads that
                ' many points.
                Input(1, press)
                If cat = 1 Then
                    ' Only cat 1 groups add a title and key. Speeds are padded to a fixed width,
                    ' and NAUTICAL_TO_STATUTE converts knots to miles per hour, so 100 kt shows as
                    ' "100kt (115mph)".
                    tempTitle = "Gulf Coast Approach -     " & _
                        "Max Wind " & Right("  " & Str(WindSpd), 3) & "kt (" & _
                        Right("  " & Str(CInt(WindSpd * NAUTICAL_TO_STATUTE)), 3) & "mph)" & _
                        "     Forward Spd " & Right("  " & Str(FwdSpeed), 2) & "kt (" & _
                        Right("  " & Str(CInt(FwdSpeed * NAUTICAL_TO_STATUTE)), 2) & "mph)"
                    ' Titles from the three files accumulate in one list, counted from the zero
                    ' set above.
                    NumMEOWTitles = NumMEOWTitles + 1
                    ' The key is the region prefix, then the wind speed padded to three digits,
                    ' then the forward speed padded to two. For example, 100 kt at 12 kt gives
                    ' "GULF10012", and 95 kt at 5 kt gives "GULF09505".
                    MEOWKey(NumMEOWTitles) = "GULF" & Right("0" & LTrim(Str(WindSpd)), 3) & Right("0" & LTrim(Str(FwdSpeed)), 2)
                    MEOWTitle(NumMEOWTitles) = tempTitle
                End If
                ' The largest group size is only ever raised, never reset here, so it holds the
                ' biggest group seen in any call.
                If press > MaxGulfMEOWGroupItems Then MaxGulfMEOWGroupItems = press
                For Loop1 = 1 To press
                    Input(1, GulfMEOWArray(ItemCount).Lat)
                    Input(1, GulfMEOWArray(ItemCount).Lon)
                    GulfMEOWArray(ItemCount).MEOWWindSpeed = WindSpd
                    GulfMEOWArray(ItemCount).MEOWFwdSpeed = FwdSpeed
                    GulfMEOWArray(ItemCount).MEOWCat = cat
                    ItemCount = ItemCount + 1
                    ' Reading stops as soon as the declared total is reached, even partway through
                    ' a group. A file with more groups than the total leaves the rest unread, and
                    ' one with fewer points hits end of file and goes to the handler.
                    If ItemCount >= TotalGulfMEOWItems Then Exit For
                Next Loop1
                If ItemCount >= TotalGulfMEOWItems Then Exit Do
            Loop
            FileClose()

            ' Setup the SE MEOW information
            ItemCount = 0
            TextDir = Folders.HurrevacAppDataDirectory & "\se.mew"
            FileOpen(1, TextDir, OpenMode.Input)
            Input(1, TotalSEMEOWItems)
            ReDim SEMEOWArray(TotalSEMEOWItems - 1)

            Do
                Input(1, WindSpd)
                Input(1, FwdSpeed)
                Input(1, cat)
                Input(1, press)
                If cat = 1 Then
                    tempTitle = "SE U.S.Coast Approach -   " & _
                        "Max Wind " & Right("  " & Str(WindSpd), 3) & "kt (" & _
                        Right("  " & Str(CInt(WindSpd * NAUTICAL_TO_STATUTE)), 3) & "mph)" & _
                        "     Forward Spd " & Right("  " & Str(FwdSpeed), 2) & "kt (" & _
                        Right("  " & Str(CInt(FwdSpeed * NAUTICAL_TO_STATUTE)), 2) & "mph)"
                    NumMEOWTitles = NumMEOWTitles + 1
                    MEOWKey(NumMEOWTitles) = "SEUS" & _
                        Right("0" & LTrim(Str(WindSpd)), 3) & Right("0" & LTrim(Str(FwdSpeed)), 2)
                    MEOWTitle(NumMEOWTitles) = tempTitle
                End If
                If press > MaxSEMEOWGroupItems Then MaxSEMEOWGroupItems = press
                For Loop1 = 1 To press
                    Input(1, SEMEOWArray(ItemCount).Lat)
                    Input(1, SEMEOWArray(ItemCount).Lon)
                    SEMEOWArray(ItemCount).MEOWWindSpeed = WindSpd
                    SEMEOWArray(ItemCount).MEOWFwdSpeed = FwdSpeed
                    SEMEOWArray(ItemCount).MEOWCat = cat
                    ItemCount = ItemCount + 1
                    If ItemCount >= TotalSEMEOWItems Then Exit For
                Next Loop1
                If ItemCount >= TotalSEMEOWItems Then Exit Do
            Loop
            FileClose()

            ' Setup the NE MEOW information
            ItemCount = 0
            TextDir = Folders.HurrevacAppDataDirectory & "\ne.mew"
            FileOpen(1, TextDir, OpenMode.Input)
            Input(1, TotalNEMEOWItems)
            ReDim NEMEOWArray(TotalNEMEOWItems - 1)

            Do
                Input(1, WindSpd)
                Input(1, FwdSpeed)
                Input(1, cat)
                Input(1, press)
                If cat = 1 Then
                    tempTitle = "NE U.S.Coast Approach -   " & _
                        "Max Wind " & Right("  " & Str(WindSpd), 3) & "kt (" & _
                        Right("  " & Str(CInt(WindSpd * NAUTICAL_TO_STATUTE)), 3) & "mph)" & _
                        "     Forward Spd " & Right("  " & Str(FwdSpeed), 2) & "kt (" & _
                        Right("  " & Str(CInt(FwdSpeed * NAUTICAL_TO_STATUTE)), 2) & "mph)"
                    NumMEOWTitles = NumMEOWTitles + 1
                    MEOWKey(NumMEOWTitles) = "NEUS" & _
                        Right("0" & LTrim(Str(WindSpd)), 3) & Right("0" & LTrim(Str(FwdSpeed)), 2)
                    MEOWTitle(NumMEOWTitles) = tempTitle
                End If
                If press > MaxNEMEOWGroupItems Then MaxNEMEOWGroupItems = press
                For Loop1 = 1 To press
                    Input(1, NEMEOWArray(ItemCount).Lat)
                    Input(1, NEMEOWArray(ItemCount).Lon)
                    NEMEOWArray(ItemCount).MEOWWindSpeed = WindSpd
                    NEMEOWArray(ItemCount).MEOWFwdSpeed = FwdSpeed
                    NEMEOWArray(ItemCount).MEOWCat = cat
                    ItemCount = ItemCount + 1
                    If ItemCount >= TotalNEMEOWItems Then Exit For
                Next Loop1
                If ItemCount >= TotalNEMEOWItems Then Exit Do
            Loop
            FileClose()

        Catch ex As Exception
            ' One handler covers all three files, so a failure in gulf.mew also leaves the SE and
            ' NE data unread.
            FileClose()
            TimedAlert("There was an error in DefaultSetup_MEOWData" & vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf & "File: " & HurrDir & "\gulf.mew")
        End Try
    End Sub

    ' Get the probability default data
    Private Sub DefaultSetup_Probabilities()
        Dim TextLine As String = ""
        Dim Temp_String As String = ""
        Dim A As Short
        Dim locNum As Short

        Try
            ' Setup Probabilities
            FileOpen(1, Folders.HurrevacAppDataDirectory & "\problocs.cfg", OpenMode.Input)
            ' problocs.cfg must hold at least 63 latitude/longitude/name triples, stored in
            ' ProbLoc(1) to ProbLoc(63).
            For A = 1 To 63
                Input(1, ProbLoc(A).Lat)
                Input(1, ProbLoc(A).Lon)
                Input(1, ProbLoc(A).Name)
            Next A
            FileClose()
            ' Setup Wind Probabilities
            FileOpen(1, Folders.HurrevacAppDataDirectory & "\windprob.cfg", OpenMode.Input)
            Input(1, TotalWindProbabilityLocations)
            ' The array has Total + 1 elements with index 0 not filled, so the four section counts
            ' together must not exceed the declared total.
            ReDim WindProbLoc(TotalWindProbabilityLocations)
            Input(1, TextLine)
            Input(1, NumAtlanticWindProbLocs)
            For A = 1 To NumAtlanticWindProbLocs
                Input(1, WindProbLoc(A).Name)
                Input(1, WindProbLoc(A).Lat)
                Input(1, WindProbLoc(A).Lon)
                ' Longitudes are converted to a scale measured westward: a negative value changes
                ' sign and a positive one is taken from 360. For example, -80 becomes 80 and 150
                ' becomes 210.
                If WindProbLoc(A).Lon < 0 Then
                    WindProbLoc(A).Lon = -WindProbLoc(A).Lon
                Else
                    WindProbLoc(A).Lon = 360 - WindProbLoc(A).Lon
                End If
                WindProbLoc(A).Basin = 1
            Next A
            Input(1, TextLine)
            Input(1, NumEastPacWindProbLocs)
            For A = 1 To NumEastPacWindProbLocs
                ' Entries continue from where the previous section ended: with 10 Atlantic
                ' locations, East Pacific entries occupy 11 onward, and the Central Pacific
                ' section starts after both counts.
                locNum = NumAtlanticWindProbLocs + A
                Input(1, WindProbLoc(locNum).Name)
                Input(1, WindProbLoc(locNum).Lat)
                Input(1, WindProbLoc(locNum).Lon)
                If WindProbLoc(locNum).Lon < 0 Then
                    WindProbLoc(locNum).Lon = -WindProbLoc(locNum).Lon
                Else
                    WindProbLoc(locNum).Lon = 360 - WindProbLoc(locNum).Lon
                End If
                WindProbLoc(locNum).Basin = 2
            Next A
            Input(1, TextLine)
            Input(1, NumCentPacWindProbLocs)
            For A = 1 To NumCentPacWindProbLocs
                locNum = NumAtlanticWindProbLocs + NumEastPacWindProbLocs + A
                Input(1, WindProbLoc(locNum).Name)
                Input(1, WindProbLoc(locNum).Lat)
                Input(1, WindProbLoc(locNum).Lon)
                If WindProbLoc(locNum).Lon < 0 Then
                    WindProbLoc(locNum).Lon = -WindProbLoc(locNum).Lon
                Else
                    WindProbLoc(locNum).Lon = 360 - WindProbLoc(locNum).Lon
                End If
                WindProbLoc(locNum).Basin = 3
            Next A
            Input(1, TextLine)
            Input(1, NumForecastWindProbLocs)
            For A = 1 To NumForecastWindProbLocs
                locNum = NumAtlanticWindProbLocs + NumEastPacWindProbLocs + NumCentPacWindProbLocs + A
                Input(1, WindProbLoc(locNum).Name)
                Input(1, WindProbLoc(locNum).Lat)
                Input(1, WindProbLoc(locNum).Lon)
                If WindProbLoc(locNum).Lon < 0 Then
                    WindProbLoc(locNum).Lon = -WindProbLoc(locNum).Lon
                Else
                    WindProbLoc(locNum).Lon = 360 - WindProbLoc(locNum).Lon
                End If
                WindProbLoc(locNum).Basin = 9
            Next A
            FileClose()
        Catch ex As Exception
            FileClose()
            TimedAlert("There was an error generated in DefaultSetup_Probabilities routine: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Makes two passes over the *.rvr files in the rivers folder. The first pass adds each file's
    ''' leading gage count to TotalRiverGageCount; the array is then sized, and the second pass
    ''' parses every file with GetRiverGageConfig_2. Dir() with no argument continues the most
    ''' recent pattern search, so nothing called inside either loop may start a new Dir search.
    ''' </summary>
    Private Sub DefaultSetup_Rivers()
        ' GetRiverGageConfig_2 adds one to this count before it fills each gage, so gages from all
        ' files go into one array starting at index 1.
        GageConfigCount = 0
        Try
            ' With no .rvr files, the routine returns before RiverGage is resized.
            Dim TextLine As String = Dir(Folders.RiversDirectory & "\*.rvr").Trim
            If TextLine = "" Then Exit Sub
            Dim NA As Short
            Dim GageNum As Integer
            FileOpen(1, Folders.RiversDirectory & "\" & TextLine, OpenMode.Input)
            Input(1, NA)
            FileClose()
            TotalRiverGageCount += NA
            Do
                TextLine = Dir()
                If TextLine = "" Then Exit Do
                FileOpen(1, Folders.RiversDirectory & "\" & TextLine, OpenMode.Input)
                Input(1, NA)
                FileClose()
                TotalRiverGageCount += NA
            Loop
            ' RiverGage has TotalRiverGageCount + 1 elements; index 0 is not filled by the parser,
            ' because the count is raised before each gage is stored.
            ReDim RiverGage(TotalRiverGageCount)
            For GageNum = 0 To TotalRiverGageCount
                ' Sub-arrays are sized up front so the parser can write to them directly: Impacts
                ' holds 1 to 8, and Crests and LowWaters hold 1 to 5.
                ReDim RiverGage(GageNum).FloodCats(4)
                ReDim RiverGage(GageNum).Impacts(8)
                ReDim RiverGage(GageNum).Crests(5)
                ReDim RiverGage(GageNum).LowWaters(5)
                ReDim RiverGage(GageNum).ObsData(36)
                ReDim RiverGage(GageNum).FcstData(20)
                ReDim RiverGage(GageNum).RainObs(4)
                ReDim RiverGage(GageNum).RainFcst(4)
            Next GageNum
            TextLine = Dir(Folders.RiversDirectory & "\*.rvr")
            If TextLine = "" Then Exit Sub
            GetRiverGageConfig_2(TextLine)
            Do
                TextLine = Dir()
                ' The second pass ends only here, through Exit Sub, once Dir runs out of file
                ' names.
                If TextLine = "" Then Exit Sub
                GetRiverGageConfig_2(TextLine)
            Loop
        Catch ex As Exception
            FileClose()
            TimedAlert("There was an error generated in GetRiverGageConfig routine: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the 1-based TimeLines array and NumTimeLines, from the XML settings when they were
    ''' loaded and from timeline.cfg otherwise, then chooses the user time zone. Index 0 of
    ''' TimeLines is never filled.
    ''' </summary>
    Private Sub DefaultSetup_Timeline()
        If CurrentSetupSettings Is Nothing Then
            Dim timeLineFl As String
            timeLineFl = Folders.HurrevacAppDataDirectory & "\timeline.cfg"
            If File.Exists(timeLineFl) Then
                Dim Count As Integer

                Try
                    ' Any read error raises an alert and discards whatever entries were already
                    ' read.
                    FileOpen(1, timeLineFl, OpenMode.Input)
                    Input(1, NumTimeLines)
                    ' A zero or negative count leaves TimeLines as it was; a positive one sizes it
                    ' to count + 1 so entries go in 1 to count.
                    If NumTimeLines > 0 Then
                        ReDim TimeLines(NumTimeLines)
                        For Count = 1 To NumTimeLines
                            Input(1, TimeLines(Count).ThisEvent)
                            Input(1, TimeLines(Count).Offset)
                            Input(1, TimeLines(Count).Action)
                        Next Count
                    End If
                    FileClose()
                Catch ex As Exception
                    FileClose()
                    ReDim TimeLines(0)
                    NumTimeLines = 0
                    TimedAlert("There was an error generated in DefaultSetup_Timeline routine: " & ex.Message)
                End Try
            End If
        Else
            If CurrentSetupSettings.TimeLines.Length > 0 Then
                Dim A As Integer = 1
                ' ReDim to the settings length gives one more element than there are items, so
                ' NumTimeLines equals the item count. For example, 3 items give TimeLines(0 To 3),
                ' filled from 1 to 3.
                ReDim TimeLines(CurrentSetupSettings.TimeLines.Length)
                NumTimeLines = TimeLines.Length - 1
                For Each tl As TimeLineItem In CurrentSetupSettings.TimeLines
                    TimeLines(A).ThisEvent = tl.StormEvent
                    ' The offset is stored as a 16-bit value.
                    TimeLines(A).Offset = CType(tl.Offset, Int16)
                    TimeLines(A).Action = tl.Action
                    A += 1
                Next
            Else
                ReDim TimeLines(0)
                NumTimeLines = 0
            End If
        End If
        ' With settings, a stored zone ID that Windows recognises is used as is. One it does not
        ' recognise produces a custom zone whose every name is the stored text and whose offset is
        ' the stored hours. Without settings, the machine's zone is used.
        If CurrentSetupSettings IsNot Nothing Then
            If CurrentSetupSettings.TimeZoneName.Trim.Length = 0 Then
                ' An empty name falls back to the machine's zone.
                UserSelectedTimeZone = TimeZoneInfo.Local
            Else
                Try
                    UserSelectedTimeZone = TimeZoneInfo.FindSystemTimeZoneById(CurrentSetupSettings.TimeZoneName)
                    SetTimeZoneAbbreviation()
                Catch ex As Exception
                    ' TimeZoneOffset is taken as whole hours, so -5 becomes a -5:00 base offset.
                    Dim tz As TimeSpan = New TimeSpan(CurrentSetupSettings.TimeZoneOffset, 0, 0)
                    UserSelectedTimeZone = TimeZoneInfo.CreateCustomTimeZone(CurrentSetupSettings.TimeZoneName, tz, CurrentSetupSettings.TimeZoneName, CurrentSetupSettings.TimeZoneName)
                    ' This flag makes TimeZoneAbbreviation return the stored name whole rather
                    ' than building initials from it.
                    UseOptionalTimeZone = True
                    SelectedTimeZoneAbbrv = CurrentSetupSettings.TimeZoneName
                End Try
            End If
        Else
            UserSelectedTimeZone = TimeZoneInfo.Local
            SetTimeZoneAbbreviation()
        End If
    End Sub

    ''' <summary>
    ''' Reads warnlocs.cfg: the warning locations with latitude, longitude and name, then a total
    ''' count of line points, then named line blocks until end of file. Each block is a name, basin,
    ''' behavior and point count, followed by that many latitude/longitude points. All points go one
    ''' after another into WarnLineLoc, and each location whose name matches a block gets that
    ''' block's point range and basin.
    ''' </summary>
    Private Sub DefaultSetup_Warnings()
        Dim TotalWarnLineLocs As Short, NumPoints As Short, WarnNum As Short, LineLoc As Short
        Dim ThisPoint As Integer
        Dim Behavior As Short
        Dim BeginPoint(), EndPoint() As Short

        ' Load the Warning Locations
        Try
            FileOpen(1, Folders.HurrevacAppDataDirectory & "\warnlocs.cfg", OpenMode.Input)
            Input(1, NumberOfWarnLocations)
            ReDim WarnLoc(NumberOfWarnLocations)
            For Count As Integer = 1 To NumberOfWarnLocations
                Input(1, WarnLoc(Count).Lat)
                Input(1, WarnLoc(Count).Lon)
                Input(1, WarnLoc(Count).Name)
            Next
            Input(1, TotalWarnLineLocs)
            ReDim WarnLineLoc(TotalWarnLineLocs)
            ' The per-block arrays are sized by the number of warning locations, so the file may
            ' hold at most that many blocks.
            ReDim WarnLineNameList(NumberOfWarnLocations)
            ReDim WarnPointBasin(NumberOfWarnLocations)
            ReDim BeginPoint(NumberOfWarnLocations)
            ReDim EndPoint(NumberOfWarnLocations)
            Do Until EOF(1)
                WarnNum = WarnNum + 1
                Input(1, WarnLineNameList(WarnNum))
                Input(1, WarnPointBasin(WarnNum))
                Input(1, Behavior)
                Input(1, NumPoints)
                ' A block's points take the next free WarnLineLoc slots: a first block of 4 points
                ' gets 1 to 4, and a second block of 3 gets 5 to 7.
                BeginPoint(WarnNum) = LineLoc + 1
                EndPoint(WarnNum) = BeginPoint(WarnNum) + NumPoints - 1
                For ThisPoint = 1 To NumPoints
                    LineLoc = LineLoc + 1
                    Input(1, WarnLineLoc(LineLoc).Lat)
                    Input(1, WarnLineLoc(LineLoc).Lon)
                    ' Every point also stores its block's point count and behavior, so code that
                    ' starts from any one point can find the block's size.
                    WarnLineLoc(LineLoc).NumLocs = NumPoints
                    WarnLineLoc(LineLoc).Behavior = Behavior
                Next ThisPoint
            Loop
            FileClose()
            For loopA As Integer = 1 To NumberOfWarnLocations
                For loopW As Integer = 1 To NumberOfWarnLocations
                    ' Names are compared with case and trailing spaces ignored, and only the first
                    ' location with a matching name receives the range. Locations that match no
                    ' block keep their earlier BeginLine, EndLine and Basin.
                    If UCase(RTrim(WarnLineNameList(loopA))) = UCase(RTrim(WarnLoc(loopW).Name)) Then
                        WarnLoc(loopW).BeginLine = BeginPoint(loopA)
                        WarnLoc(loopW).EndLine = EndPoint(loopA)
                        WarnLoc(loopW).Basin = WarnPointBasin(loopA)
                        Exit For
                    End If
                Next loopW
            Next loopA
        Catch ex As Exception
            FileClose()
            TimedAlert("There was an error generated in DefaultSetup_Warnings routine: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Parses one .rvr file line by line after two leading values; the second of these is the state
    ''' abbreviation given to each gage. Each line is classified by the first keyword found anywhere
    ''' in its upper-cased text, tested in the order below. A NWSID line starts a new gage, and the
    ''' lines after it fill that gage's fields. An END line finishes the file and sets
    ''' HaveRiverGageConfig. Any other line stops parsing with an error that the handler reports.
    ''' </summary>
    Private Sub GetRiverGageConfig_2(ByVal RiverFil As String)
        Dim tempT As String = "NWSID "
        Dim tempL As String = "LOC "
        Dim tempLL As String = "LATS "
        Dim loc1 As String
        Dim loc2 As String
        Dim tempFS As String = "FS "
        Dim tempM As String = "MSL "
        Dim temp100Yr As String = "100YR"
        Dim tempF As String = "FCSTS "
        Dim tempC As String = "CATS "
        Dim tempI As String = "IMPACTS "
        Dim tempEF As String = "CRESTS "
        Dim tempLW As String = "LOW WATER "
        Dim tempN As String = ""

        Dim temp2 As String
        Dim temp3, Temps As String
        Dim StateAbbrv As String = ""
        Dim tempP As Short
        Dim ImpactCount As Short
        Dim temp As String
        Dim StartP, StartP2, StartP3 As Short
        Dim DayText, MonthText As String
        Dim Loop1 As Integer
        Try
            FileOpen(1, Folders.RiversDirectory & "\" & RiverFil, OpenMode.Input)
            Input(1, tempN)
            Input(1, StateAbbrv)
            Do
                temp = LineInput(1)
                temp = Trim(temp)
                tempP = Len(temp)
                If Left(temp, 3) = "END" Then
                    FileClose()
                    GoTo foo
                ElseIf InStr(UCase(temp), tempT) > 0 Then
                    temp2 = tempT
                    GageConfigCount += 1
                    RiverGage(GageConfigCount).StateAbbrev = StateAbbrv
                    MonthText = Right("0" & LTrim(Str(Month(Now))), 2)
                    DayText = Right("0" & LTrim(Str(DateAndTime.Day(Now))), 2)
                    RiverGage(GageConfigCount).ObsDataLatestDTG = MonthText & "/" & DayText & "/12"
                    ' Each impact, crest and low-water slot is first set to a fixed run of spaces,
                    ' so slots the file does not supply hold blanks rather than Nothing.
                    Temps = "                                                                                          "
                    For Loop1 = 1 To 8
                        RiverGage(GageConfigCount).Impacts(Loop1) = Temps
                    Next Loop1
                    For Loop1 = 1 To 5
                        RiverGage(GageConfigCount).Crests(Loop1) = Temps
                        RiverGage(GageConfigCount).LowWaters(Loop1) = Temps
                    Next Loop1
                    ' The gage ID is the last five characters of the trimmed line, so "NWSID
                    ' ABCD1" gives "ABCD1".
                    RiverGage(GageConfigCount).ID = Right(temp, 5)
                    temp3 = RiverGage(GageConfigCount).ID
                ElseIf InStr(UCase(temp), tempL) > 0 Then
                    temp2 = tempL
                    If tempP > 4 Then
                        ' The location is everything after the first four characters: "LOC Some
                        ' Town" has length 13 and keeps the last 9 characters, "Some Town".
                        RiverGage(GageConfigCount).Location = Right(temp, tempP - 4)
                    End If
                ElseIf InStr(UCase(temp), tempLL) > 0 Then
                    temp2 = tempLL
                    StartP = InStr(temp, " ")
                    ' For "LATS 30.5 -90.1" the first space is at 5 and the next one, searched
                    ' from 7, is at 10. Mid then takes "30.5" as the latitude, and Right takes the
                    ' last 5 characters, "-90.1", as the longitude.
                    StartP2 = InStr(StartP + 2, temp, " ")
                    loc2 = Right(temp, tempP - StartP2)
                    loc1 = Mid(temp, StartP + 1, StartP2 - StartP - 1)
                    RiverGage(GageConfigCount).Lon = Val(loc2)
                    RiverGage(GageConfigCount).Lat = Val(loc1)
                ElseIf InStr(UCase(temp), temp100Yr) > 0 Then
                    temp2 = temp100Yr
                    StartP = InStr(temp, " ")
                    ' The 100-year value is whatever follows the first space; it is stored in
                    ' FloodCats(4), next to the three category stages read from the CATS line.
                    RiverGage(GageConfigCount).FloodCats(4) = Val(Right(temp, tempP - StartP))
                ElseIf InStr(UCase(temp), tempFS) > 0 Then
                    temp2 = tempFS
                    ' Dropping the first two characters leaves the value with a leading space,
                    ' which Val skips, so "FS 12.5" gives 12.5; the MSL line works the same way
                    ' but drops three characters.
                    loc1 = Right(temp, tempP - 2)
                    RiverGage(GageConfigCount).FloodStage = Val(loc1)
                ElseIf InStr(UCase(temp), tempM) > 0 Then
                    temp2 = tempM
                    loc1 = Right(temp, tempP - 3)
                    RiverGage(GageConfigCount).MSL = Val(loc1)
                ElseIf InStr(UCase(temp), tempF) > 0 Then
                    temp2 = tempF
                    ' Forecasts are flagged only when the line contains the word ROUTINE; any
                    ' other FCSTS line clears the flag.
                    If InStr(UCase(temp), "ROUTINE") > 0 Then
                        RiverGage(GageConfigCount).Forecasts = True
                    Else
                        RiverGage(GageConfigCount).Forecasts = False
                    End If
                ElseIf InStr(UCase(temp), tempC) > 0 Then
                    temp2 = tempC
                    ' Three space-separated values follow the keyword. For "CATS 10 15 20" the
                    ' spaces are at 5, 8 and 11, giving 10, 15 and 20 in FloodCats(1) to
                    ' FloodCats(3).
                    StartP = InStr(temp, " ")
                    StartP2 = InStr(StartP + 1, temp, " ")
                    StartP3 = InStr(StartP2 + 1, temp, " ")
                    RiverGage(GageConfigCount).FloodCats(1) = Val(Mid(temp, StartP + 1, StartP2 - StartP - 1))
                    RiverGage(GageConfigCount).FloodCats(2) = Val(Mid(temp, StartP2 + 1, StartP3 - StartP2 - 1))
                    RiverGage(GageConfigCount).FloodCats(3) = Val(Mid(temp, StartP3 + 1, tempP - StartP3))
                ElseIf InStr(UCase(temp), tempI) > 0 Then
                    temp2 = tempI
                    ' The count is the header's last character, so it is a single digit. The next
                    ' that many whole lines are taken as text, and the count must stay within the
                    ' slots sized in DefaultSetup_Rivers: 8 impacts, 5 crests, 5 low waters.
                    ImpactCount = Val(Right(temp, 1))
                    For Loop1 = 1 To ImpactCount
                        RiverGage(GageConfigCount).Impacts(Loop1) = LineInput(1)
                    Next Loop1
                ElseIf InStr(UCase(temp), tempEF) > 0 Then
                    temp2 = tempEF
                    ImpactCount = Val(Right(temp, 1))
                    For Loop1 = 1 To ImpactCount
                        RiverGage(GageConfigCount).Crests(Loop1) = LineInput(1)
                    Next Loop1
                ElseIf InStr(UCase(temp), tempLW) > 0 Then
                    temp2 = tempLW
                    ImpactCount = Val(Right(temp, 1))
                    For Loop1 = 1 To ImpactCount
                        RiverGage(GageConfigCount).LowWaters(Loop1) = LineInput(1)
                    Next Loop1
                Else
                    Exit Do
                End If
            Loop
            ' Reached only when the loop ends on an unrecognised line. The raised error sends
            ' control to the handler, so this file does not set HaveRiverGageConfig.
            Err.Raise(93)
foo:
            ' Reached by the GoTo on an END line. The file is already closed there, and this
            ' second FileClose finds nothing open.
            HaveRiverGageConfig = True
            FileClose()
        Catch ex As Exception
            FileClose()
            TimedAlert("There was an error generated in GetRiverGageConfig_2 routine: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When the timeline came from timeline.cfg rather than XML settings and holds at least one
    ''' entry (Length &gt; 1 because index 0 is not filled), copies the entries into a new settings
    ''' object. It then gives UserSetupSetting a clone of it and writes UserSettings.xml, so
    ''' GetDefaultSetup finds XML settings on the next start.
    ''' </summary>
    Private Sub SetExistingTimelineItems()
        If TimeLines IsNot Nothing AndAlso TimeLines.Length > 1 AndAlso CurrentSetupSettings Is Nothing Then
            CurrentSetupSettings = New settingsImportExport
            Dim timeLineList As New ArrayList(NumTimeLines)
            For A As Integer = 1 To TimeLines.Length - 1
                Dim stimeLine As New TimeLineItem
                stimeLine.StormEvent = TimeLines(A).ThisEvent
                stimeLine.Offset = TimeLines(A).Offset
                stimeLine.Action = TimeLines(A).Action
                timeLineList.Add(stimeLine)
            Next
            CurrentSetupSettings.TimeLines = CType(timeLineList.ToArray(GetType(TimeLineItem)), TimeLineItem())
            UserSetupSetting = CurrentSetupSettings.Clone
            xmlFiles.SaveSettingsFile(CurrentUserFolders.HurrevacAppDataDirectory & "\UserSettings.xml", CurrentSetupSettings)
        End If
    End Sub
    ''' <summary>
    ''' Builds the initials abbreviation for the current moment from UserSelectedTimeZone, using the
    ''' daylight name when daylight saving is in effect now, and stores it in SelectedTimeZoneAbbrv
    ''' as well as returning it. For example, "Mountain Standard Time" gives "MST".
    ''' DefaultSetup_Timeline calls it only after UserSelectedTimeZone has been set.
    ''' </summary>
    Private Function SetTimeZoneAbbreviation() As String
        Dim longName As String()
        If Not UserSelectedTimeZone.SupportsDaylightSavingTime Then 'Arizona for instance 
            longName = UserSelectedTimeZone.StandardName.Split(" ")
        Else
            'check if it's daylight saving
            If UserSelectedTimeZone.IsDaylightSavingTime(Now) Then
                longName = UserSelectedTimeZone.DaylightName.Split(" ")
            Else
                longName = UserSelectedTimeZone.StandardName.Split(" ")
            End If
        End If
        SelectedTimeZoneAbbrv = String.Empty
        For Each s As String In longName
            SelectedTimeZoneAbbrv = SelectedTimeZoneAbbrv & s.Substring(0, 1).ToUpper
        Next
        Return SelectedTimeZoneAbbrv
    End Function

End Module
