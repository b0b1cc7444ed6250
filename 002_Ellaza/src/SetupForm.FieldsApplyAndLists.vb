' Holds the setup form's fields and the routines that fill its list boxes from the shared county,
' state and map tables, apply the chosen settings and fetch map plug-ins. AfterLoadHandler loads
' the state list before the county list, because LoadStatesListBox copies EdgeCoordsArray into
' TempCountyList and builds the "Name (n)" text that LoadCountiesListBox matches. It then keeps
' copies of both county arrays. ApplySettings stores map extents and downloads inundation and gage
' map files that are missing locally or that IsWebFileNewer reports as newer. It then writes the
' range mark and proxy values. SaveSelectedCountiesSetup writes the default counties and list
' choices to selcounties.cfg.
Option Explicit On

Imports ThinkGeo.MapSuite.Core

Partial Public Class SetupForm : Inherits HurrevacBaseForm

#Region "Class Level Variables"

    Private LoadingForm As Boolean
    ''' <summary>
    ''' True only while LoadCountiesListBox rebuilds the county list. It is reset after that
    ''' routine's Try block, so it goes back to False even when the rebuild fails.
    ''' </summary>
    Private LoadingBoxes As Boolean
    ''' <summary>
    ''' Set after each county list rebuild to the number of highlighted items, not checked ones.
    ''' </summary>
    Private TempSelectedThisState As Integer
    ''' <summary>
    ''' Running total of default counties counted by LoadStatesListBox; nothing in these routines
    ''' sets it back to zero.
    ''' </summary>
    Private TempSelectedCounties As Integer
    ''' <summary>
    ''' Indexed by state number from 1 to NumStatesWithWindsComputed; each entry counts the default
    ''' counties of that state.
    ''' </summary>
    Private NumSelectedThisState() As Integer
    ''' <summary>
    ''' Text of the chosen state list item, for example "Florida (3)". It is kept between calls, so
    ''' a rebuild with no state selected reuses the previous state.
    ''' </summary>
    Private ThisSelectedState As String
    ''' <summary>
    ''' Read right after CheckDownloadedFileForHTTP; only an empty value lets the plug-in loaders
    ''' unzip the file.
    ''' </summary>
    Private HttpError As String
    ''' <summary>
    ''' Copies of TempCountyList and EdgeCoordsArray made by AfterLoadHandler once the lists have
    ''' loaded.
    ''' </summary>
    Dim _tempCountyHolder() As TempCountyData
    Dim _edgeHolder() As CountyEdgeData
    ''' <summary>
    ''' ApplySettings checks the import flags before the apply flags, so when both are set for a map
    ''' the held extent is the one that stays.
    ''' </summary>
    Dim _applyFullMap As Boolean
    Dim _applyLocalMap As Boolean
    Dim _importFullMap As Boolean
    Dim _importLocalMap As Boolean
    Dim _imported As Boolean
    Dim _changed As Boolean ' variable used to check if previous range mark settings has changed so that we know to send notification to perspective

    ''' <summary>
    ''' Assigned to MapStandardExtent and MapLocalExtent by ApplySettings when the matching apply
    ''' flag is set.
    ''' </summary>
    Dim _fullExtentHolder As RectangleShape
    Dim _localExtentHolder As RectangleShape
#End Region


#Region "Controls"

    Friend WithEvents ProxySettingTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ProxyPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ProxyUserNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GageMapListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents InundationMapListBox As System.Windows.Forms.ListBox
    Friend WithEvents StatesListBox As System.Windows.Forms.ListBox
    Friend WithEvents CountiesListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label25 As System.Windows.Forms.Label

#End Region



#Region "Routines"

    Public Sub SaveSelectedCountiesSetup() 'This routine temporarily saves the current user county configurations in the selcounties.cfg file.

        Dim Ndx1 As Integer = 0
        Dim Ndx2 As Integer = 0
        Dim SelCountiesFile As String = ""
        Dim templist As New ArrayList

        Try

            ' Reset the default count
            DefaultCounties = 0

            'Build a list of the default counties
            For Ndx1 = 0 To NumCountiesWithWindsComputed - 1
                If EdgeCoordsArray(Ndx1).DefaultCounty = True Then
                    DefaultCounties += 1
                    templist.Add(Ndx1)
                End If
            Next

            SelCountiesFile = Folders.HurrevacAppDataDirectory & "\selcounties.cfg" 'Save to the user's selcounties.cfg file.

            ' File number 1 in output mode creates the file or replaces an existing one.
            FileOpen(1, SelCountiesFile, OpenMode.Output)
            PrintLine(1, DefaultCounties) 'Outputs the number of default counties in the list.

            'Save the counties to the file.
            For Each Ndx2 In templist
                PrintLine(1, Ndx2)
            Next

            'Save the settings for rangemarks and device default list settings to the selcounties file.
            PrintLine(1, DefaultDecArcListItem)
            PrintLine(1, DefaultEvacOptionsListItem)
            PrintLine(1, DefaultSingleLocStateItem)
            PrintLine(1, DefaultSingleLocCountyItem)
            PrintLine(1, ChosenEvacLocation)
            PrintLine(1, ChosenEvacLocationToAlertFor)

            FileClose(1)

        Catch ex As Exception
            ' The error is only shown with TimedAlert and is not rethrown, so the caller carries
            ' on as if the save worked.
            TimedAlert("There was an error generated in DefaultSetup_CountyData routine: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes itself from Application.Idle first, so the loading runs a single time. The state
    ''' list must load before the county list, since the county loader reads TempCountyList and the
    ''' "Name (n)" state text that LoadStatesListBox prepares.
    ''' </summary>
    Private Sub AfterLoadHandler(ByVal sender As Object, ByVal e As EventArgs)
        RemoveHandler Application.Idle, AddressOf AfterLoadHandler

        LoadInundationListBox()
        LoadGageMapsListBox()
        LoadStatesListBox()
        LoadCountiesListBox()
        LoadTimeZones()
        MapCoordLabels()

        ' The holders are sized to the full arrays and filled after the list loaders. They
        ' therefore capture TempCountyList with the check states that LoadCountiesListBox wrote
        ' back.
        ReDim _tempCountyHolder(TempCountyList.Length - 1)
        ReDim _edgeHolder(EdgeCoordsArray.Length - 1)

        Array.Copy(TempCountyList, _tempCountyHolder, TempCountyList.Length)
        Array.Copy(EdgeCoordsArray, _edgeHolder, EdgeCoordsArray.Length)

        txtInterval.Text = UserSetupSetting.Range_Mark.Interval.ToString

        If UserSetupSetting.Range_Mark.Mileage = RangeMark.RangeMarkMilageType.Nautical Then
            optNautical.Checked = True
        Else
            optStatute.Checked = True
        End If

        ' With no CurrentSetupSettings, UpdateValuesShown fills the form; otherwise ShowSettings
        ' does.
        If CurrentSetupSettings Is Nothing Then
            UpdateValuesShown()
        Else
            ShowSettings()
        End If


        ' Cleared last, so nothing set while the form loaded counts as a change to the range
        ' marks.
        _changed = False
    End Sub

    ''' <summary>
    ''' Writes only the values that differ from UserSetupSetting and sets _changed for each one.
    ''' CInt throws on text such as "abc" and rounds halves to even, so "12.5" becomes 12 and "13.5"
    ''' becomes 14.
    ''' </summary>
    Private Sub ApplyRangeMarkSettings()

        If UserSetupSetting.Range_Mark.Interval <> CInt(txtInterval.Text) Then
            UserSetupSetting.Range_Mark.Interval = CInt(txtInterval.Text)
            _changed = True
        End If

        ' The unit is changed only when it differs, so applying the same choice again leaves
        ' _changed False.
        If optStatute.Checked AndAlso Not UserSetupSetting.Range_Mark.Mileage = RangeMark.RangeMarkMilageType.Statute Then
            UserSetupSetting.Range_Mark.Mileage = RangeMark.RangeMarkMilageType.Statute
            _changed = True

        End If

        If optNautical.Checked AndAlso Not UserSetupSetting.Range_Mark.Mileage = RangeMark.RangeMarkMilageType.Nautical Then
            UserSetupSetting.Range_Mark.Mileage = RangeMark.RangeMarkMilageType.Nautical
            _changed = True

        End If
    End Sub


    ''' <summary>
    ''' CurrentSetupSettings must not be Nothing, since its schedule time is read on every call. The
    ''' import extents are assigned before the held ones, so with both flags set the held extent
    ''' stays.
    ''' </summary>
    Private Sub ApplySettings()

        If _importFullMap Then
            MapStandardExtent = CurrentSetupSettings.StandardExtent
        End If

        If _importLocalMap Then
            MapLocalExtent = CurrentSetupSettings.LocalExtent
        End If

        If _applyFullMap Then
            MapStandardExtent = _fullExtentHolder
        End If

        If _applyLocalMap Then
            MapLocalExtent = _localExtentHolder
        End If

        ' Both downloads run on the form's own thread before any range mark or proxy value is
        ' stored; each file updates tsStatus and calls Refresh while it is fetched.
        GetIMapsPlugins()
        GetGageMapPlugins()

        ' The schedule time is taken as minutes and converted to seconds, so 15 gives a poll
        ' interval of 900.
        PollTimerStats.PollIntervalInSeconds = CurrentSetupSettings.DownLoadScheduleTime * 60

        ' Rangemark setting
        If UserSetupSetting.Range_Mark.Interval <> CInt(txtInterval.Text) Then
            _changed = True
        End If

        UserSetupSetting.Range_Mark.Interval = CInt(txtInterval.Text)

        If optStatute.Checked Then
            UserSetupSetting.Range_Mark.Mileage = RangeMark.RangeMarkMilageType.Statute
        End If

        If optNautical.Checked Then
            UserSetupSetting.Range_Mark.Mileage = RangeMark.RangeMarkMilageType.Nautical
        End If

        ' Proxy settings.
        ProxySetting = ProxySettingTextBox.Text
        ProxyUserName = ProxyUserNameTextBox.Text.Trim()
        ProxyPassword = ProxyPasswordTextBox.Text.Trim()

    End Sub

    ''' <summary>
    ''' The standard name serves as the new zone's id as well as its standard name.
    ''' </summary>
    Private Function CloneTimeZone(ByVal cloneMe As TimeZoneInfo) As TimeZoneInfo
        If cloneMe Is Nothing Then
            ' A missing zone falls back to the system zone.
            Return TimeZoneInfo.Local
        Else
            ' The custom zone copies the name, base offset and adjustment rules, so it shifts for
            ' daylight saving time like the original.
            Return TimeZoneInfo.CreateCustomTimeZone(cloneMe.StandardName, cloneMe.BaseUtcOffset, cloneMe.DisplayName, cloneMe.StandardName, cloneMe.DaylightName, cloneMe.GetAdjustmentRules())
        End If
    End Function

    ''' <summary>
    ''' Walks AvailableInundationMaps from index 1 and handles each wanted county once. It builds
    ''' NumberFiles file names for the county, downloads each missing or newer file into the maps
    ''' folder, and unzips it when its name contains ".zip".
    ''' </summary>
    Private Sub GetIMapsPlugins()

        Dim UnzipFailed As Boolean
        Dim ThisState As String = String.Empty
        Dim FipCode As String
        Dim State As String
        Dim NewsFlash As String = ""
        Dim FileName As String = ""
        Dim webFileSrc As String = ""
        Dim ImapZipFile As String = String.Empty
        Dim LocalMapFile As String = String.Empty
        Dim ErrMsg As String = ""
        Dim SelectedFolder As String = "headers"
        Dim FullPath As String = String.Empty


        Dim WebSite As String
        Dim localFolder As String
        Dim counter As Short
        Dim LastCountyDir As String
        Dim ThisCountyDir As String = String.Empty
        Dim CtyDirectory As String = Folders.MapsFileDirectory
        Dim imapTypeFile As String

        UnzipFailed = False

        WebSite = PrimaryWebSiteURL & "/Maps"
        localFolder = Folders.MapsFileDirectory


        'Get County Imap plug-ins

        ImapZipFile = String.Empty
        LocalMapFile = ""

        LastCountyDir = ""

        counter = UBound(AvailableInundationMaps)

        For mapNdx As Integer = 1 To counter
            ' LastCountyDir moves on before the wanted check. If entries 3 and 4 are both FL001
            ' and entry 3 is not wanted, entry 4 is still skipped as a repeat.
            LastCountyDir = ThisCountyDir
            ThisCountyDir = AvailableInundationMaps(mapNdx).County ' the county's FIPS code, e.g., FL001

            If AvailableInundationMaps(mapNdx).PlugInWanted = False Then Continue For

            ' Only adjacent entries with the same county are treated as repeats; a later,
            ' non-adjacent entry for that county is processed again.
            If ThisCountyDir = LastCountyDir Then Continue For

            For Ndx As Integer = 1 To AvailableInundationMaps(mapNdx).NumberFiles
                State = AvailableInundationMaps(mapNdx).StateAbbrev
                ' The file number is padded to two digits: Str(1) is " 1", which trims to "1" and
                ' gives "01", while 12 stays "12". Numbers above 99 keep only their last two
                ' digits.
                FipCode = Microsoft.VisualBasic.Right("0" & Trim(Str(Ndx)), 2)
                imapTypeFile = AvailableInundationMaps(mapNdx).TypeFile

                ' The name is upper-cased and the type kept as listed: county FL001, file 1 and type
                ' png give "FL001S01.png", which the raster map viewer lists (*.png).
                FileName = UCase(AvailableInundationMaps(mapNdx).County & "S" & FipCode) & "." & imapTypeFile ' - this is used for inundationmaps (local and full) after introduction of polygons replacing the 1/18/2011

                ' localFolder is reused as the full local path of the file, and both the download
                ' and the unzip use it.
                LocalMapFile = Folders.MapsFileDirectory & "\" & FileName
                webFileSrc = WebSite & "/" & State & "/" & FileName
                localFolder = LocalMapFile

                'If this is True we don't have to download the inundationmap
                If IO.File.Exists(localFolder) AndAlso IsWebFileNewer(webFileSrc, localFolder) = False Then
                    Continue For
                End If

                FullPath = webFileSrc
                ' From here LocalMapFile holds FileStringFromPath's result, which the log lines
                ' and the ".zip" test read.
                LocalMapFile = FileStringFromPath(FullPath, "/")

                My.Forms.LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Retrieving " & LocalMapFile)
                Me.tsStatus.Text = "Downloading file " & FullPath
                Me.Refresh()

                'Download the files
                DownloadFile(FullPath, localFolder)

                'Check downloaded file for a HTTP Error
                CheckDownloadedFileForHTTP(localFolder)

                Me.tsStatus.Text = "Unzipping file " & localFolder
                Me.Refresh()

                My.Forms.LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Downloaded  " & LocalMapFile)

                'Only unzip the file when the download did not report an HTTP error.
                If HttpError = "" Then
                    ' A nonzero InStr position counts as True, so any name containing ".zip" is
                    ' unzipped; a type such as png is kept as downloaded.
                    If InStr(LocalMapFile, ".zip") Then
                        ' The archive is unpacked into the same maps folder it was saved in.
                        UnzipThisFile(localFolder, CtyDirectory, UnzipFailed)
                        If UnzipFailed = True Then
                            NewsFlash = " Unzip " & LocalMapFile & " failed"
                            TimedAlert(NewsFlash)
                        Else
                            My.Forms.LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Unzipped " & LocalMapFile)
                        End If
                    End If
                End If

            Next

        Next

        Me.tsStatus.Text = String.Empty

    End Sub

    ''' <summary>
    ''' Looks up the abbreviation of each checked state, then fetches the first AvailableGageMaps
    ''' entry with that abbreviation. Its files are named like "FLgagemaps1.zip" and are downloaded
    ''' and unzipped when missing or newer.
    ''' </summary>
    Private Sub GetGageMapPlugins()

        Dim UnzipFailed As Boolean
        Dim GageStateAbbrev As String = ""
        Dim FileName As String
        Dim SelectedStateName As String
        Dim StateName As String
        Dim indexNum As Integer
        Dim NewsFlash As String = ""
        Dim FullPath As String = ""
        Dim GageMapSubFolder As String = Folders.MapsFileDirectory
        Dim mapFileName As String = ""
        Dim webFileSrc As String = ""
        Dim ErrMsg As String = ""
        Dim localMap As String = ""
        Dim SelectedFolder As String = "headers"
        Dim WebSite As String = PrimaryWebSiteURL & "/Maps"
        Dim localFolder As String = Folders.MapsFileDirectory

        Dim counter As Short
        Dim gageMapsState As String

        counter = UBound(AvailableGageMaps)

        'Get selected state list 
        For Each indexNum In GageMapListBox.CheckedIndices

            SelectedStateName = GageMapListBox.Items(indexNum)

            'Find the abbreviation of the selected state
            For stateNdx As Integer = 1 To counter

                ' Names match after trimming and lower-casing. If none match, GageStateAbbrev
                ' keeps the previous checked state's value, or "" for the first state.
                If Trim(LCase(SelectedStateName)) = Trim(LCase(AvailableGageMaps(stateNdx).StateName)) Then
                    GageStateAbbrev = UCase(AvailableGageMaps(stateNdx).StateAbbrev)
                    Exit For
                End If

            Next

            'We are going to grab each file
            For bloop As Integer = 1 To counter

                gageMapsState = AvailableGageMaps(bloop).StateAbbrev

                ' This comparison is case-sensitive against the upper-cased abbreviation, so an
                ' entry stored in lower case does not match.
                If gageMapsState = GageStateAbbrev Then

                    For Ndx As Integer = 1 To AvailableGageMaps(bloop).NumberFiles

                        ' The file number is not padded: 1 gives "FLgagemaps1.zip" and 10 gives
                        ' "FLgagemaps10.zip".
                        mapFileName = GageStateAbbrev & "gagemaps" & Trim(Str(Ndx)) & ".zip"

                        localMap = Folders.MapsFileDirectory & "\" & mapFileName
                        webFileSrc = WebSite & "/" & GageStateAbbrev & "/" & mapFileName
                        localFolder = localMap

                        'If this is True we don't have to download the gagemap
                        If IO.File.Exists(localFolder) AndAlso IsWebFileNewer(webFileSrc, localFolder) = False Then
                            Continue For
                        End If

                        FullPath = webFileSrc
                        localMap = FileStringFromPath(FullPath, "/")

                        My.Forms.LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Retrieving " & localMap)
                        Me.tsStatus.Text = "Downloading file " & FullPath
                        Me.Refresh()

                        'Download the files
                        DownloadFile(FullPath, localFolder)

                        'Check downloaded file for a HTTP Error
                        CheckDownloadedFileForHTTP(localFolder)

                        My.Forms.LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Downloaded  " & localMap)

                        'Only unzip the file when the download did not report an HTTP error.
                        If HttpError = "" Then
                            If InStr(localMap, ".zip") Then
                                Me.tsStatus.Text = "Unzipping file " & localFolder
                                Me.Refresh()

                                'Unzip the file
                                UnzipThisFile(localFolder, GageMapSubFolder, UnzipFailed)

                                If UnzipFailed = True Then
                                    FileName = " Unzip " & localMap & " failed"
                                    TimedAlert(FileName)
                                Else
                                    My.Forms.LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Unzipped " & localMap)
                                End If

                            End If
                        End If
                    Next

                    ' Stops at the first matching entry, so only that entry's NumberFiles is used
                    ' for the state.
                    Exit For

                End If

            Next

        Next

        ' FullPath is set only when a download was attempted, so the alert appears only if this
        ' call fetched at least one file.
        If FullPath.Length > 0 Then
            NewsFlash = "Requested Gage Maps Plugins have been updated"
            TimedAlert(NewsFlash)
        End If

        Me.tsStatus.Text = String.Empty

    End Sub

    ''' <summary>
    ''' Rebuilds the checked county list for the chosen state. Each item's text ends with its
    ''' TempCountyList index, so after sorting the index can be read back to copy each check state
    ''' into TempCountyList(index).DefaultCounty.
    ''' </summary>
    Private Sub LoadCountiesListBox()

        Dim tempCounty As String = ""
        Dim CountyFIPSStr As String
        Dim CountyFIPS As Short = 0
        Dim DefaultCounty As Boolean  'True means it is one of the default counties that we will do calcs for on startup.
        Dim TempStateNumber As Short
        Dim lb2 As Integer
        Dim lb As Integer 'index variable
        Dim tNdx As Integer 'temp County counter index into data.


        CountiesListBox.Items.Clear()
        LoadingBoxes = True ' Prevents cascading events from firing while loading the list box


        Try 'garbage in = garbage out
            ' A missing selection compares equal to "", so ThisSelectedState keeps its previous
            ' value.
            If StatesListBox.SelectedItem = "" Then
            Else
                ThisSelectedState = StatesListBox.Items(StatesListBox.SelectedIndex)
            End If

            tempCounty = ThisSelectedState
            ' When no state matches, TempStateNumber stays 0, and the list then holds only
            ' counties whose StateNumber is 0.
            For lb = 1 To NumStatesWithWindsComputed
                ' The state is found by matching its trimmed name at the start of the list text, which
                ' has the form "Name (n)" built in LoadStatesListBox. If nothing matches,
                ' TempStateNumber stays 0.
                If InStr(tempCounty, Trim(State(lb).Name) & " (") = 1 Then
                    TempStateNumber = lb
                    Label25.Text = State(lb).Name & "  COUNTIES / PARISHES  Select"
                    Exit For
                End If
            Next

            CountiesListBox.Items.Clear()
            CountiesListBox.Sorted = False

            For tNdx = 0 To NumCountiesWithWindsComputed - 1
                If TempCountyList(tNdx).StateNumber = TempStateNumber Then

                    ' Str adds a leading space to the index, so index 42 ends the text with " 42"
                    ' after the padding. Taking the last five characters and applying Val returns
                    ' 42, and indexes of up to five digits read back whole.
                    tempCounty = TempCountyList(tNdx).CountyName & "                                           " & Str(tNdx)
                    ' Uses the last three digits of the trimmed FIPS code, so "12086" gives 86.
                    CountyFIPS = Val(Microsoft.VisualBasic.Right(RTrim(TempCountyList(tNdx).CountyFIPS), 3))   'Get the county portion out of the fips code
                    DefaultCounty = TempCountyList(tNdx).DefaultCounty
                    If FacilityIncluded = True Then
                        If TempStateNumber = 10 Or TempStateNumber = 8 Then 'Sorting out facilities from counties for LA and FL
                            If CountyFIPS < 500 Then
                                ' RTrim finds no trailing spaces here, because the text already
                                ' ends with the index. The index is appended again after "
                                ' County", so the last five characters still hold it.
                                tempCounty = RTrim(tempCounty) & " County                                           " & Str(tNdx)   'Append " County" if this is not a facility (kludge for sorting)
                            End If
                        End If
                    End If

                    If FacilityIncluded = True Then 'Facilities are included, so every county and facility is listed
                        CountiesListBox.Items.Add(tempCounty)
                        CountiesListBox.SetItemChecked(CountiesListBox.Items.Count - 1, DefaultCounty)
                    Else
                        ' FIPS county parts of 500 and above are left out unless FacilityIncluded
                        ' is True.
                        If CountyFIPS < 500 Then 'Facilities are not included, so only counties are listed
                            'Facilities have FIPS codes of 500 and above
                            CountiesListBox.Items.Add(tempCounty)
                            CountiesListBox.SetItemChecked(CountiesListBox.Items.Count - 1, DefaultCounty)
                        End If
                    End If
                End If

            Next

            ' Sorting is switched on only after filling; the order changes, but each item still
            ' carries its index.
            CountiesListBox.Sorted = True

            TempSelectedThisState = CountiesListBox.SelectedItems.Count

            'Sync TempCountyList Defaultcounty array with the checked items of the list box

            For lb2 = 0 To CountiesListBox.Items.Count - 1
                'Convert from the list box string to the index needed for the array assignments.

                CountyFIPSStr = Microsoft.VisualBasic.Right(CountiesListBox.Items(lb2), 5)
                CountyFIPS = Val(CountyFIPSStr)

                If CountiesListBox.GetItemChecked(lb2) = True Then
                    TempCountyList(CountyFIPS).DefaultCounty = True
                Else
                    TempCountyList(CountyFIPS).DefaultCounty = False

                End If
            Next

        Catch ex As Exception

        End Try

        ' Reset outside the Try, so a failure inside the empty Catch, which leaves a partly filled
        ' list, does not leave the flag set.
        LoadingBoxes = False

    End Sub

    ''' <summary>
    ''' Reads AvailableGageMaps from index 1 and stops at the first blank state name. A name is
    ''' added only when it differs, trimmed and case-insensitive, from the previous entry, and its
    ''' check box comes from that first entry's PlugInWanted.
    ''' </summary>
    Private Sub LoadGageMapsListBox()

        Dim Ndx As Short = UBound(AvailableGageMaps)
        Dim thisState As String = String.Empty
        Dim lastAbbrev As String = String.Empty

        GageMapListBox.Items.Clear()
        GageMapListBox.Sorted = False

        For Counter As Integer = 1 To Ndx

            If AvailableGageMaps(Counter).StateName Is Nothing Then
                thisState = String.Empty
            Else
                thisState = AvailableGageMaps(Counter).StateName.Trim()
            End If

            If thisState.Length > 0 Then
                If lastAbbrev.ToLower <> thisState.ToLower Then
                    ' The untrimmed name is added, and GetGageMapPlugins trims both sides when
                    ' matching it.
                    GageMapListBox.Items.Add(AvailableGageMaps(Counter).StateName, AvailableGageMaps(Counter).PlugInWanted)
                End If

                lastAbbrev = thisState

            Else
                Exit For
            End If


        Next

        GageMapListBox.Sorted = True
    End Sub

    ''' <summary>
    ''' Lists each run of entries for one state once, from index 1 up to the first blank state name;
    ''' adjacent entries are compared trimmed and case-insensitive.
    ''' </summary>
    Private Sub LoadInundationListBox()


        Dim Ndx As Short = UBound(AvailableInundationMaps)
        Dim thisState As String = String.Empty
        Dim lastState As String = String.Empty

        InundationMapListBox.Items.Clear()
        InundationMapListBox.Sorted = False

        For Counter As Integer = 1 To Ndx
            If AvailableInundationMaps(Counter).StateName Is Nothing Then
                thisState = String.Empty
            Else
                thisState = AvailableInundationMaps(Counter).StateName.Trim()
            End If

            If thisState.Length > 0 Then
                If lastState.ToLower <> thisState.ToLower Then
                    InundationMapListBox.Items.Add(AvailableInundationMaps(Counter).StateName)
                End If

                lastState = thisState

            Else
                Exit For
            End If


        Next

        InundationMapListBox.Sorted = True
    End Sub

    ''' <summary>
    ''' Copies the name, state number, default flag and FIPS code of each computed county from
    ''' EdgeCoordsArray to TempCountyList, counting default counties per state. It then lists each
    ''' state as "Name (n)", for example "Florida (3)".
    ''' </summary>
    Private Sub LoadStatesListBox()

        Dim SelCountyCntr As Integer
        Dim StateCntr As Integer


        ' ReDim without Preserve sets every count back to zero; the array size covers indexes 0 to
        ' NumStatesWithWindsComputed.
        ReDim NumSelectedThisState(NumStatesWithWindsComputed)

        For SelCountyCntr = 0 To NumCountiesWithWindsComputed - 1
            TempCountyList(SelCountyCntr).CountyName = EdgeCoordsArray(SelCountyCntr).CountyName
            TempCountyList(SelCountyCntr).StateNumber = EdgeCoordsArray(SelCountyCntr).StateNumber
            TempCountyList(SelCountyCntr).DefaultCounty = EdgeCoordsArray(SelCountyCntr).DefaultCounty
            TempCountyList(SelCountyCntr).CountyFIPS = EdgeCoordsArray(SelCountyCntr).CountyFIPS
            If TempCountyList(SelCountyCntr).DefaultCounty = True Then  'If county was selected as part of the county setup, increment the county count for the state of that county.
                TempSelectedCounties = TempSelectedCounties + 1
                NumSelectedThisState(TempCountyList(SelCountyCntr).StateNumber) += 1
            End If
        Next

        StatesListBox.Items.Clear()
        For StateCntr = 1 To NumStatesWithWindsComputed
            StatesListBox.Items.Add(State(StateCntr).Name.Trim() & " (" & NumSelectedThisState(StateCntr).ToString() & ")")
        Next

    End Sub

    Private Sub LoadTimeZones()

        ' The chosen zone is held in a local and written back after the DataSource is set, so it
        ' keeps the value it had before the binding.
        Dim keepTimeZone As TimeZoneInfo = UserSelectedTimeZone

        cboTimeZones.DataSource = TimeZoneInfo.GetSystemTimeZones()

        UserSelectedTimeZone = keepTimeZone

        SystemTimeRadioButton.Text = "System Time Zone: " & LocalTimeZone.StandardName

        ' With no chosen zone, none of the radio buttons is changed.
        If UserSelectedTimeZone Is Nothing Then
            Exit Sub

        ElseIf UserSelectedTimeZone.StandardName = TimeZoneInfo.Local.StandardName AndAlso _
                UserSelectedTimeZone.BaseUtcOffset = TimeZoneInfo.Local.BaseUtcOffset Then
            SystemTimeRadioButton.Checked = True

        Else

            ' A zone in the list is matched by standard name alone, and the first match is
            ' selected.
            For Each tzi As TimeZoneInfo In cboTimeZones.Items
                If tzi.StandardName = UserSelectedTimeZone.StandardName Then
                    ListTimeRadioButton.Checked = True
                    cboTimeZones.SelectedItem = tzi
                    Exit Sub
                End If
            Next

            ' Without a match the zone is shown as custom. The offset shows only whole hours, so
            ' an offset of -05:30 appears as "-5".
            CustomButton.Checked = True
            CustomAbbrevText.Text = UserSelectedTimeZone.StandardName
            CustomOffsetText.Text = UserSelectedTimeZone.BaseUtcOffset.Hours.ToString()

        End If
    End Sub
#End Region

End Class
