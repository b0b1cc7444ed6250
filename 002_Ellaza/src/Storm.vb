Imports System.IO
Imports Ellaza.NHCProduct
Imports ThinkGeo.MapSuite.Core
Imports System.Drawing.Drawing2D

''' <summary>
''' Storm implements IStormRenderHelper itself by passing each call on to the helper it holds, so a
''' Storm can stand wherever a render helper is expected; that helper must have been supplied
''' through one of the constructors that take it.
''' </summary>
Public Class Storm
    Implements IStormRenderHelper

#Region "Fields"

    Private Const NO_ADVISORY_SELECTED As Integer = -99

    ''' <summary>
    ''' Bounds for report filtering: the north and south limits, 50 and -15, apply to the first
    ''' field of a probability row, and the east and west limits, -50 and -175, apply to the second.
    ''' The forReport overload of LoadWindProjections tests the same numbers written as literals, so
    ''' changing these constants alone does not move that filter.
    ''' </summary>
    Public Const REPORT_WINDPROB_MAX_N As Decimal = 50D
    Public Const REPORT_WINDPROB_MAX_S As Decimal = -15D
    Public Const REPORT_WINDPROB_MAX_E As Decimal = -50D
    Public Const REPORT_WINDPROB_MAX_W As Decimal = -175D

    ''' <summary>
    ''' Detail levels stored as the integers 1, 3 and 5; no member shown here converts them, so what
    ''' each level controls is decided by the code that reads them.
    ''' </summary>
    Public Enum WindProbabilityDetail As Integer
        Maximum = 5
        Medium = 3
        Minimum = 1
    End Enum

    ''' <summary>
    ''' Last-write time of the storm file at the last load; compared by IsLatestStormFile.
    ''' </summary>
    Private _stormFileDate As DateTime

    ''' <summary>
    ''' Records that an alternate property was read; the first of them to be read saves
    ''' _regularSelectedAdvisory. RestoreStandardAdvisoryAsSelection clears it.
    ''' </summary>
    Private _regularAdvisorySaved As Boolean = False
    ''' <summary>
    ''' Clone of the regular selection, taken by the first alternate property read;
    ''' RestoreStandardAdvisoryAsSelection reselects it and then sets it back to Nothing.
    ''' </summary>
    Private _regularSelectedAdvisory As Advisory

#End Region

#Region " Hurrevac & GIS Related Properties "

    Private _advisories As AdvisoryCollection '
    Private _archivedStorm As Boolean '
    Private _archivedWindProbsLocation As String '
    Private _basinAbbreviation As String '
    Private _basinID As NHCProduct.StormBasins '
    Private _basinName As String '
    Private _checked As Boolean '
    Private _display As Boolean '
    Private _selected As Boolean = False '
    ''' <summary>
    ''' Nothing here means no explicit choice has been made; the SelectedAdvisory getter then
    ''' resolves it to the newest advisory and stores that object in this field.
    ''' </summary>
    Private _selectedAdvisory As Advisory = Nothing '
    Private _stormFolder As String '
    Private _stormFileName As String '
    Private _stormFileSize As Integer '
    Private _stormFileFullPath As String '
    Private _name As String '
    Private _stormYear As Integer '
    ''' <summary>
    ''' Created once with the instance and never replaced by any member shown, so callers can keep a
    ''' reference to the collection across reloads.
    ''' </summary>
    Private _products As NWSProductCollection = New NWSProductCollection() '
    Private _watchWarnLocations As WatchWarnLocationCollection '
    Private _numberOfAdvosories As Integer '
    Private _wasAHurricane As Boolean '

    ''' <summary>
    ''' The setter swaps in a collection without reading anything. LoadStormFileAndAdvisories clears
    ''' and refills whichever collection is current, so a collection assigned here is emptied on the
    ''' next load.
    ''' </summary>
    Public Property Advisories() As AdvisoryCollection
        Get
            Return _advisories
        End Get
        Set(ByVal value As AdvisoryCollection)
            _advisories = value
        End Set
    End Property

    Public Property ArchivedStorm() As Boolean
        Get
            Return _archivedStorm
        End Get
        Set(ByVal value As Boolean)
            _archivedStorm = value
        End Set
    End Property

    Public Property ArchivedWindProbsLocation() As String
        Get
            Return _archivedWindProbsLocation
        End Get
        Set(ByVal value As String)
            _archivedWindProbsLocation = value
        End Set
    End Property

    Public Property BasinAbbreviation() As String
        Get
            Return _basinAbbreviation
        End Get
        Set(ByVal value As String)
            ' The raw value is kept exactly as given, while the match below uses a trimmed
            ' upper-case copy, so " epc " selects the East Pacific branch yet BasinAbbreviation
            ' afterwards returns " epc " with its spaces. A Nothing value throws at ToUpper.
            _basinAbbreviation = value
            Dim bID As Object
            Select Case value.ToUpper().Trim()
                Case "ATL"
                    bID = NHCProduct.StormBasins.None
                    _basinID = bID.Atlantic
                    _basinName = "Atlantic"
                    StormFolder = Folders.STMFileDirectoryATL
                Case "CPC"
                    _basinID = NHCProduct.StormBasins.CentPac
                    _basinName = "Central Pacific"
                    StormFolder = Folders.STMFileDirectoryCPC
                Case "EPC"
                    _basinID = NHCProduct.StormBasins.EastPac
                    _basinName = "East Pacific"
                    StormFolder = Folders.STMFileDirectoryEPC
                Case "SPC"
                    _basinID = NHCProduct.StormBasins.SouthPac
                    _basinName = "South Pacific"
                    StormFolder = Folders.STMFileDirectorySPC
                Case "WPC"
                    _basinID = NHCProduct.StormBasins.WestPac
                    _basinName = "West Pacific/Indian"
                    StormFolder = Folders.STMFileDirectoryWPC
                ' Unknown codes, the empty string included, set the ID to None and the name to
                ' empty but leave StormFolder pointing wherever it pointed before.
                Case Else
                    _basinID = NHCProduct.StormBasins.None
                    _basinName = String.Empty
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Mirror of BasinAbbreviation: assigning the ID rewrites abbreviation, display name and
    ''' StormFolder together, so the three agree whichever of the two properties was set last.
    ''' Writing _basinID directly would bypass this.
    ''' </summary>
    Public Property BasinID() As NHCProduct.StormBasins
        Get
            Return _basinID
        End Get
        Set(ByVal value As NHCProduct.StormBasins)
            _basinID = value

            Select Case value
                Case NHCProduct.StormBasins.Atlantic
                    _basinAbbreviation = "ATL"
                    _basinName = "Atlantic"
                    StormFolder = Folders.STMFileDirectoryATL
                Case NHCProduct.StormBasins.CentPac
                    _basinAbbreviation = "CPC"
                    _basinName = "Central Pacific"
                    StormFolder = Folders.STMFileDirectoryCPC
                Case NHCProduct.StormBasins.EastPac
                    _basinAbbreviation = "EPC"
                    _basinName = "East Pacific"
                    StormFolder = Folders.STMFileDirectoryEPC
                Case NHCProduct.StormBasins.SouthPac
                    _basinAbbreviation = "SPC"
                    _basinName = "South Pacific"
                    StormFolder = Folders.STMFileDirectorySPC
                Case NHCProduct.StormBasins.WestPac
                    _basinAbbreviation = "WPC"
                    _basinName = "West Pacific/Indian"
                    StormFolder = Folders.STMFileDirectoryWPC
                ' None and any value not listed blank the abbreviation and the name; StormFolder
                ' keeps its previous value.
                Case Else
                    _basinAbbreviation = String.Empty
                    _basinName = String.Empty
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Filled only by the BasinAbbreviation and BasinID setters; it stays Nothing until one of them
    ''' runs.
    ''' </summary>
    Public ReadOnly Property BasinName() As String
        Get
            Return _basinName
        End Get
    End Property

    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            _checked = value
        End Set
    End Property

    Public Property Display() As Boolean
        Get
            Return _display
        End Get
        Set(ByVal value As Boolean)
            _display = value
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal value As Boolean)
            _selected = value
            ' Selecting a storm forces Display on, but clearing Selected leaves Display untouched,
            ' so a deselected storm may still be displayed.
            If _selected Then
                Display = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' String.Contains is an ordinal, case-sensitive test, so a path holding the folder name in
    ''' other casing is not treated as an exercise. The path must already be set, since a Nothing
    ''' path throws here.
    ''' </summary>
    Public ReadOnly Property IsExercise() As Boolean
        Get
            Return StormFileFullPath.Contains("ExerciseSTMFiles")
        End Get
    End Property

    ''' <summary>
    ''' Checks the disk on every read, so the answer can change between calls;
    ''' LoadStormFileAndAdvisories uses it to decide whether to read at all.
    ''' </summary>
    Public ReadOnly Property StormFileExists() As Boolean
        Get
            Return File.Exists(StormFileFullPath)
        End Get
    End Property

    Public Property SelectedAdvisory() As Advisory
        Get
            ' Lazy fallback: with no explicit selection the newest advisory is chosen and stored,
            ' so later reads keep returning that same object, even after a reload has put new
            ' advisory objects into the collection.
            If (_selectedAdvisory Is Nothing) Then
                _selectedAdvisory = CurrentAdvisory
            End If

            Return _selectedAdvisory
        End Get
        Set(ByVal value As Advisory)
            ' Assigning Nothing clears the choice, and the next read falls back to the newest
            ' advisory again.
            _selectedAdvisory = value
        End Set
    End Property

    Public ReadOnly Property CurrentAdvisory() As Advisory
        Get
            ' The newest advisory is the last one added, which is the last line read from the
            ' storm file. At least one advisory must be loaded, since an empty collection gives
            ' index -1.
            Return Advisories(Advisories.Count - 1)
        End Get
    End Property

    Public Property StormFolder() As String
        Get
            Return _stormFolder
        End Get
        Set(ByVal value As String)
            ' Stored trimmed; a Nothing value throws here. The BasinAbbreviation and BasinID
            ' setters overwrite this folder with the basin's configured directory.
            _stormFolder = value.Trim()
        End Set
    End Property

    Public Property StormFileName() As String
        Get
            Return _stormFileName
        End Get
        Set(ByVal value As String)
            _stormFileName = value.Trim()
            ' The year comes from the first four characters after the last underscore:
            ' "ALPHA_2005.stm" splits into "ALPHA" and "2005.stm", "2005" is numeric, and Year
            ' becomes 2005. When those four characters are not numeric, Year keeps its previous
            ' value.
            Dim fileParts() As String = StormFileName.Split("_".ToCharArray())
            If (fileParts.Length > 0) Then
                If (IsNumeric(fileParts(fileParts.Length - 1).Substring(0, 4))) Then
                    Year = fileParts(fileParts.Length - 1).Substring(0, 4)
                End If
            End If
        End Set
    End Property

    Public Property StormFileSize() As Integer
        Get
            Return _stormFileSize
        End Get
        Set(ByVal value As Integer)
            _stormFileSize = value
        End Set
    End Property

    Public Property StormFileFullPath() As String
        Get
            Return _stormFileFullPath
        End Get
        Set(ByVal value As String)
            ' The trimmed value is stored before the emptiness check, and every step after works
            ' on that stored copy rather than on value.
            _stormFileFullPath = value.Trim()

            If (value.Trim().Length = 0) Then
                Throw New FileNotFoundException("Storm file path is empty")
            End If

            ' Splits on backslashes. For "C:\Storms\ALPHA_2005.stm" (24 characters) the last part
            ' "ALPHA_2005.stm" (14) becomes the name, and Remove(24 - 14 - 1) keeps the first 9
            ' characters, "C:\Storms", dropping the separator. A path with no backslash makes the
            ' whole string the name, and Remove then gets a start of -1 and throws
            ' ArgumentOutOfRangeException.
            Dim pathParts() As String = StormFileFullPath.Split("\".ToCharArray())
            If (pathParts.Length > 0) Then
                StormFileName = pathParts(pathParts.Length - 1)
                StormFolder = StormFileFullPath.Remove(StormFileFullPath.Length - StormFileName.Length - 1)
            End If

            ' The same year parsing the StormFileName setter already did, so Year holds the parsed
            ' year before the load below hands it to every Advisory it builds.
            Dim fileParts() As String = StormFileName.Split("_".ToCharArray())
            If (fileParts.Length > 0) Then
                If (IsNumeric(fileParts(fileParts.Length - 1).Substring(0, 4))) Then
                    Year = fileParts(fileParts.Length - 1).Substring(0, 4)
                End If
            End If

            ' Every assignment of the path reloads the file. If the file is missing nothing is
            ' read and the advisories from before stay in place.
            LoadStormFileAndAdvisories()
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            ' Each load overwrites this with the first field of the storm file.
            _name = value
        End Set
    End Property

    Public Property Year() As Integer
        Get
            Return _stormYear
        End Get
        Set(ByVal value As Integer)
            ' The path setters pass a four-character string here, which Visual Basic converts to
            ' Integer on assignment.
            _stormYear = value
        End Set
    End Property

    Public ReadOnly Property NWS_Products() As NWSProductCollection
        Get
            Return _products
        End Get
    End Property

    Public ReadOnly Property WatchWarningLocations() As WatchWarnLocationCollection
        Get
            ' Built by the private constructor from warnlocs.cfg in the application data
            ' directory, once per instance.
            Return _watchWarnLocations
        End Get
    End Property

    Public Property NumberOfAdvisories() As Integer
        Get
            ' Only stored; loading does not update it, so it can differ from Advisories.Count.
            Return _numberOfAdvosories
        End Get
        Set(ByVal value As Integer)
            _numberOfAdvosories = value
        End Set
    End Property

    Public Property WasAHurricane() As Boolean
        Get
            ' LoadStormFileAndAdvisories only ever raises this to True, never lowers it, so once
            ' any advisory qualified it stays True across reloads.
            Return _wasAHurricane
        End Get
        Set(ByVal value As Boolean)
            _wasAHurricane = value
        End Set
    End Property

    Public ReadOnly Property ForwardSpeedNext36Hours() As Single
        Get
            ' Taken from the first advisory in file order, not from SelectedAdvisory; at least one
            ' advisory must be loaded.
            Return Advisories(0).ForwardSpeedNext36Hours
        End Get
    End Property

#End Region

#Region " GIS Landfall Shape "

    ''' <summary>
    ''' Stays Nothing until CreateLandfallPoloygon completes. Only the constructors that take a
    ''' render helper call it, so LandfallShape can return Nothing.
    ''' </summary>
    Private _poly As GraphicsPath

    Public ReadOnly Property LandfallShape() As Drawing2D.GraphicsPath
        Get
            Return _poly
        End Get
    End Property

    ''' <summary>
    ''' Builds a closed path from landfall.cfg in the application data directory: after one
    ''' discarded header line, each line of two comma-separated numbers becomes a vertex, and
    ''' consecutive vertices are joined by straight segments.
    ''' </summary>
    Private Sub CreateLandfallPoloygon()
        Dim curPoint As String
        Dim curLine() As String

        Dim x As New List(Of Single)
        Dim y As New List(Of Single)
        Try

            Using reader As New StreamReader(Folders.HurrevacAppDataDirectory & "\landfall.cfg")
                ' The first line is read and discarded. On an empty file ReadLine returns Nothing
                ' and Trim throws, which the catch at the end absorbs, so no shape is built.
                reader.ReadLine.Trim()
                Do While Not (reader.EndOfStream)
                    curPoint = reader.ReadLine.Trim()
                    curLine = curPoint.Split(",".ToCharArray())

                    ' Lines with any other number of fields, blank lines included, are skipped; a
                    ' field that is not a number makes CSng throw and ends the whole read.
                    If (curLine.Length = 2) Then
                        x.Add(CSng(curLine(0)))
                        y.Add(CSng(curLine(1)))
                    End If
                Loop
            End Using

            Dim minPoly As New Drawing2D.GraphicsPath()

            ' Joins vertex i to vertex i + 1, so n vertices give n - 1 segments; with fewer than
            ' two vertices this loop does not run at all.
            For i As Integer = 0 To x.Count - 2

                Dim startPointF As New PointF()
                Dim endPointF As New PointF()
                ' The second field, negated, becomes X and the first field becomes Y: a line
                ' "25.0,80.5" gives the point (-80.5, 25.0).
                startPointF.X = -y(i)
                startPointF.Y = x(i)
                endPointF.X = -y(i + 1)
                endPointF.Y = x(i + 1)
                minPoly.AddLine(startPointF, endPointF)
            Next
            ' Closing the figure adds the final segment from the last vertex back to the first.
            minPoly.CloseFigure()

            ' _poly is assigned only after the whole path is complete, so any exception while
            ' reading or parsing, caught below, leaves it unchanged.
            _poly = minPoly

        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Archived Storms"

    ''' <summary>
    ''' Utility function that denotes wether the storm and the latest advisory in it is the latest information
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsLatestStormFile() As Boolean
        ' True only while the file's last-write time still equals the one recorded at the last
        ' load.
        Return (_stormFileDate = File.GetLastWriteTime(StormFileFullPath))
    End Function

    ''' <summary>
    ''' Returns from an alternate track to the advisory saved when the alternate was first shown,
    ''' then forgets it, so the next return takes the selection of that time. The advisory is
    ''' reloaded, and the shared Advisory1, forecast and compass arrays are rewritten from it
    ''' before replotting.
    ''' </summary>
    Public Sub RestoreStandardAdvisoryAsSelection()

        ' With no saved regular advisory, meaning no alternate property was read since the last
        ' restore, the current selection is treated as the one to restore.
        If (_regularSelectedAdvisory Is Nothing) Then
            _regularSelectedAdvisory = _selectedAdvisory
        End If

        ' Clearing the flag makes the next read of an alternate property save a fresh clone of
        ' the selection.
        _regularAdvisorySaved = False
        ' The saved advisory is reloaded before it becomes the selection, and the saved field is
        ' cleared afterwards, so a later restore with no alternate read in between falls back to
        ' the current selection.
        _regularSelectedAdvisory.ReloadAdvisory()
        SelectedAdvisory = _regularSelectedAdvisory
        _regularSelectedAdvisory = Nothing
        ' Indexes 1 to 7 of OfficialForecasts go into the 12 to 120 hour fields below; the 96 and
        ' 120 hour fields only when the advisory has a five-day forecast.
        SelectedAdvisory.CurrentHour = 0
        'update the forecast hours back to regular values
        A_PublicSubs.Advisory1(A_PublicSubs.CurrentStormThisRecord).F12HrLat = SelectedAdvisory.OfficialForecasts(1).LatLon.Lat
        A_PublicSubs.Advisory1(A_PublicSubs.CurrentStormThisRecord).F12HrLon = SelectedAdvisory.OfficialForecasts(1).LatLon.Lon
        A_PublicSubs.Advisory1(A_PublicSubs.CurrentStormThisRecord).F24HrLat = SelectedAdvisory.OfficialForecasts(2).LatLon.Lat
        A_PublicSubs.Advisory1(A_PublicSubs.CurrentStormThisRecord).F24HrLon = SelectedAdvisory.OfficialForecasts(2).LatLon.Lon
        A_PublicSubs.Advisory1(A_PublicSubs.CurrentStormThisRecord).F36HrLat = SelectedAdvisory.OfficialForecasts(3).LatLon.Lat
        A_PublicSubs.Advisory1(A_PublicSubs.CurrentStormThisRecord).F36HrLon = SelectedAdvisory.OfficialForecasts(3).LatLon.Lon
        A_PublicSubs.Advisory1(A_PublicSubs.CurrentStormThisRecord).F48HrLat = SelectedAdvisory.OfficialForecasts(4).LatLon.Lat
        A_PublicSubs.Advisory1(A_PublicSubs.CurrentStormThisRecord).F48HrLon = SelectedAdvisory.OfficialForecasts(4).LatLon.Lon
        A_PublicSubs.Advisory1(A_PublicSubs.CurrentStormThisRecord).F72HrLat = SelectedAdvisory.OfficialForecasts(5).LatLon.Lat
        A_PublicSubs.Advisory1(A_PublicSubs.CurrentStormThisRecord).F72HrLon = SelectedAdvisory.OfficialForecasts(5).LatLon.Lon
        ' When this test fails, the 96 and 120 hour fields keep whatever an alternate computation
        ' last wrote, because ComputeAlteranteTrack and ComputeAlternateDirectHit always write all
        ' seven pairs.
        If SelectedAdvisory.OfficialForecasts.Count > 7 Then
            A_PublicSubs.Advisory1(A_PublicSubs.CurrentStormThisRecord).F96HrLat = SelectedAdvisory.OfficialForecasts(6).LatLon.Lat
            A_PublicSubs.Advisory1(A_PublicSubs.CurrentStormThisRecord).F96HrLon = SelectedAdvisory.OfficialForecasts(6).LatLon.Lon
            A_PublicSubs.Advisory1(A_PublicSubs.CurrentStormThisRecord).F120HrLat = SelectedAdvisory.OfficialForecasts(7).LatLon.Lat
            A_PublicSubs.Advisory1(A_PublicSubs.CurrentStormThisRecord).F120HrLon = SelectedAdvisory.OfficialForecasts(7).LatLon.Lon
        End If

        ' ForecastedHours is filled from index 1: OfficialForecasts(0).Hour lands in
        ' ForecastedHours(1), and index 0 of that array is not written here.
        For i As Integer = 0 To SelectedAdvisory.OfficialForecasts.Count - 1
            A_PublicSubs.ForecastedHours(i + 1) = SelectedAdvisory.OfficialForecasts(i).Hour
        Next

        ' Each entry of Forecasts is copied into the shared arrays; column j from 1 to 36 receives
        ' CompassPoint value j - 1, and Convert.ToInt16 throws OverflowException for any value
        ' outside the Int16 range.
        For i As Integer = 0 To SelectedAdvisory.Forecasts.Count - 1
            A_PublicSubs.FcstLat(i) = SelectedAdvisory.Forecasts(i).LatLon.Lat
            A_PublicSubs.FcstLon(i) = SelectedAdvisory.Forecasts(i).LatLon.Lon
            For j As Integer = 1 To 36

                A_PublicSubs.Fcst34Kt(i, j) = Convert.ToInt16(SelectedAdvisory.Forecasts(i).CompassPoint34k(j - 1))
                A_PublicSubs.Fcst50Kt(i, j) = Convert.ToInt16(SelectedAdvisory.Forecasts(i).CompassPoint50k(j - 1))
                A_PublicSubs.Fcst64Kt(i, j) = Convert.ToInt16(SelectedAdvisory.Forecasts(i).CompassPoint64k(j - 1))

            Next
        Next

        ' The follow-up routines run in this order on the restored selection.
        ' DoAnalysisPlotAlternate runs twice, first with ErrorEllipsePlus34 set and then with it
        ' cleared, so the flag is left False when this method returns.
        ComputeStormSpeed()
        AkimaSplineTrack()
        A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
        DoAnalysisPlotAlternate()

        A_PublicSubs.AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
        DoAnalysisPlotAlternate()

    End Sub

#End Region

    ''' <summary>
    ''' Every public constructor chains here first, so Advisories and WatchWarningLocations exist
    ''' before any property setter runs; the path setter's load relies on Advisories not being
    ''' Nothing.
    ''' </summary>
    Private Sub New()

        _advisories = New AdvisoryCollection
        _watchWarnLocations = New WatchWarnLocationCollection(Folders.HurrevacAppDataDirectory & "\warnlocs.cfg")
    End Sub

    ''' <summary>
    ''' Sets only the name: no file is read, no render helper is held and no landfall shape is
    ''' built.
    ''' </summary>
    Public Sub New(ByVal stormName As String, ByVal hold As Integer)

        Me.New()

        Me.Name = stormName
    End Sub

    ''' <summary>
    ''' Sets name and folder only. Advisories stays empty until a path is assigned;
    ''' UpdateStormFromFile reads nothing before that, since File.Exists is False for a path that
    ''' was never set.
    ''' </summary>
    Public Sub New(ByVal stormName As String, ByVal stormFolder As String)

        Me.New()

        Me.Name = stormName
        Me.StormFolder = stormFolder
    End Sub

#Region "Hurrevac & Map File Reading Related Methods"

    ''' <summary>
    ''' Holds the helper and builds the landfall shape but loads no storm file.
    ''' </summary>
    Public Sub New(ByVal stormRenderHelper As IStormRenderHelper)

        Me.New()
        _renderHelper = stormRenderHelper

        CreateLandfallPoloygon()

    End Sub

    Public Sub New(ByVal stormRenderHelper As IStormRenderHelper, ByVal stormFileFullPath As String, ByVal stormList As StormCollection)

        Me.New()

        ' The storm list and helper are stored before the path is assigned, so both are in place
        ' when the load below builds advisories with this Storm.
        _stormList = stormList
        _renderHelper = stormRenderHelper

        CreateLandfallPoloygon()

        ' Assigning the path here already splits it, parses the year and loads every advisory,
        ' before any basin is known. An empty path throws FileNotFoundException out of this
        ' constructor.
        Me.StormFileFullPath = stormFileFullPath
        Dim pathParts() As String = stormFileFullPath.Split("\".ToCharArray())
        ' The name is set again from the same split, which parses the year a second time with the
        ' same result.
        Me.StormFileName = pathParts(pathParts.Length - 1)

        ' The folder is rebuilt here with a trailing backslash, unlike the path setter's version:
        ' "C:\Storms\Atlantic\ALPHA_2005.stm" gives "C:\Storms\Atlantic\" here against
        ' "C:\Storms\Atlantic" there.
        Me.StormFolder = String.Empty
        For i As Integer = 0 To pathParts.Length - 2
            Me.StormFolder &= pathParts(i) & "\"
        Next

        'Try to parse basin from the path
        If (pathParts.Length > 1) Then
            ' The parent folder name picks the basin, compared trimmed and in lower case: for
            ' "C:\Storms\Atlantic\ALPHA_2005.stm" it is "atlantic". The BasinID setter then
            ' replaces StormFolder with that basin's configured directory; an unmatched name
            ' leaves the basin fields unset and the folder built above.
            Select Case pathParts(pathParts.Length - 2).Trim().ToLower()
                Case "atlantic"
                    BasinID = NHCProduct.StormBasins.Atlantic
                Case "centpac"
                    BasinID = NHCProduct.StormBasins.CentPac
                Case "westpac"
                    BasinID = NHCProduct.StormBasins.WestPac
                Case "eastpac"
                    BasinID = NHCProduct.StormBasins.EastPac
                Case "southpac"
                    BasinID = NHCProduct.StormBasins.SouthPac
            End Select
        End If

    End Sub

#End Region

    Public Function SelectSpecificAdvisory(ByVal advisoryNumber As String) As Boolean
        ' Looks the number up twice, once to test and once to select. On a miss the selection is
        ' unchanged and False is returned; on a hit CurrentHour is reset to 0, as every select
        ' method here does.
        If (Advisories.AdvisoryByNumber(advisoryNumber) IsNot Nothing) Then
            SelectedAdvisory = Advisories.AdvisoryByNumber(advisoryNumber)
            SelectedAdvisory.CurrentHour = 0
            Return True
        Else
            Return False
        End If
    End Function

    'Moves the selected advisory to the newly selected one.  If the jump goes past the last advisory then move to the current
    'advisory.
    Public Sub SelectNextAdvisory(ByVal jumpAhead As Integer)

        ' The selection is located by AdvisoryNumber, first match in collection order; if no
        ' advisory carries the selected number, nothing changes.
        For i As Integer = 0 To Advisories.Count - 1
            If (SelectedAdvisory.AdvisoryNumber = Advisories(i).AdvisoryNumber) Then
                ' The test reduces to i + jumpAhead < Count. With 10 advisories and the selection
                ' at index 7, a jump of 2 selects index 9; a jump of 3 fails the test and also
                ' ends at index 9, the newest.
                If (((i + jumpAhead) - 1) < (Advisories.Count - 1)) Then
                    SelectedAdvisory = Advisories(i + jumpAhead)
                    SelectedAdvisory.CurrentHour = 0
                    Exit For
                Else
                    SelectedAdvisory = Advisories(Advisories.Count - 1)
                    SelectedAdvisory.CurrentHour = 0
                    Exit For
                End If
            End If
        Next
    End Sub

    Public Sub SelectPreviousAdvisory(ByVal jumpBack As Integer)
        For i As Integer = 0 To Advisories.Count - 1
            If (SelectedAdvisory.AdvisoryNumber = Advisories(i).AdvisoryNumber) Then
                ' The test reduces to i - jumpBack >= 0. From index 2 a jump of 2 selects index 0;
                ' a jump of 3 fails and is clamped to index 0.
                If (i - jumpBack + 1 > 0) Then
                    SelectedAdvisory = Advisories(i - jumpBack)
                    SelectedAdvisory.CurrentHour = 0
                    Exit For
                Else
                    SelectedAdvisory = Advisories(0)
                    SelectedAdvisory.CurrentHour = 0
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Public reload entry point; IsLatestStormFile tells whether the file changed since the write
    ''' time recorded by the last load.
    ''' </summary>
    Public Sub UpdateStormFromFile()
        LoadStormFileAndAdvisories()
    End Sub

    Private Sub LoadStormFileAndAdvisories()
        ' A missing file skips everything, keeping the current advisories, name and recorded write
        ' time.
        If (StormFileExists) Then
            Dim tempString As String = String.Empty
            Dim archstorm As Boolean = True

            ' The write time is recorded before reading starts, so IsLatestStormFile compares
            ' against the file as it was when this load began.
            _stormFileDate = File.GetLastWriteTime(StormFileFullPath)

            ' Existing advisories are dropped first. SelectedAdvisory is not reset, so an explicit
            ' selection keeps pointing at an object from before the reload.
            Advisories.Clear()
            ' Uses the Visual Basic file number 1, so no other file may be open under number 1
            ' while this runs; the Finally below always releases it.
            FileOpen(1, StormFileFullPath, OpenMode.Input)
            Try
            ' Input reads one delimited field, which becomes the storm name passed to every
            ' advisory built below.
            Input(1, tempString)

            Name = tempString

            'Read the storm file and load the advisories collection
            Do While (Not EOF(1))
                ' Each remaining line builds one Advisory from the storm name, Year, the line text
                ' and this Storm; Year must already hold the parsed year, which the path setter
                ' ensures.
                tempString = LineInput(1)
                Dim newAdv As New Advisory(Name, Year, tempString, Me)
                Advisories.Add(newAdv)
            Loop

            Finally
                FileClose(1)
            End Try

            'Check if the storm was a Hurricane at any time
            For Each adv As Advisory In Advisories
                adv.ComputeMissingWindRanges()
                If (Me.WasAHurricane = False) Then
                    Me.WasAHurricane =
                            ((adv.StormStatus = Advisory.StormStatusTypes.Hurricane) OrElse _
                             (adv.StormStatus = Advisory.StormStatusTypes.Hurricane_SouthPac) OrElse _
                             (adv.StormStatus = Advisory.StormStatusTypes.Hurricane_WestPac))
                End If
            Next

        End If
    End Sub

#Region "Wind Probability Functions"


    ''' <summary>
    ''' Reads a probability file into twenty dictionaries, one per data column, keeping only rows
    ''' whose point lies within at least one default county's extremes. A missing file returns an
    ''' empty array, not twenty empty dictionaries, so callers must check Length before indexing.
    ''' </summary>
    Public Shared Function LoadWindProjections(ByVal probFile As String, ByVal windSpeed As NHCProduct.WindStrenghKts, ByVal allProbabilities As Boolean, ByVal specificHour As Integer, ByVal counties As CountyCoordinatesCollection) As Dictionary(Of PointShape, Double)()
        If Not (File.Exists(probFile)) Then
            Return New Dictionary(Of PointShape, Double)() {}
        Else
            Using sr As New StreamReader(probFile)
                ' windProjs(19) declares indexes 0 to 19, one dictionary for each data column.
                Dim windProjs(19) As Dictionary(Of PointShape, Double)
                For i As Integer = 0 To windProjs.Length - 1
                    windProjs(i) = New Dictionary(Of PointShape, Double)
                Next
                Do While Not sr.EndOfStream
                    Dim values() As String = sr.ReadLine().Split(",")
                    ' A usable row has exactly 22 fields: two coordinates followed by twenty
                    ' values. Rows of any other length, including blank lines, are ignored.
                    If (values.Length = 22) Then
                        Dim include As Boolean = False
                        ' The row is kept as soon as one county contains it; field 0 is passed as
                        ' the first argument and field 1 as the second.
                        For Each county As CountyCoordinates In counties.DefaultCounties
                            If (county.IsPointWithinCountyExtreems(CDec(Double.Parse(values(0))), CDec(Double.Parse(values(1))))) Then
                                include = True
                                Exit For
                            End If
                        Next

                        If (include) Then
                            For j As Integer = 0 To 19
                                ' A value must be above 0, and with allProbabilities False also at
                                ' least 0.1; specificHour -1 keeps every column, any other number
                                ' only that column index. Example: with allProbabilities False,
                                ' 0.05 is dropped while 0.1 is kept.
                                If (CDec(values(j + 2)) > 0) Then
                                    If (allProbabilities = True OrElse allProbabilities = False AndAlso CDec(values(j + 2)) >= 0.1D) Then
                                        If (specificHour = -1 OrElse j = specificHour) Then
                                            ' The key puts field 1 in X and field 0 in Y, so the
                                            ' stored point reads (second field, first field).
                                            windProjs(j).Add(New PointShape(Double.Parse(values(1)), Double.Parse(values(0))), Double.Parse(values(j + 2)))
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Loop

                Return windProjs
            End Using
        End If
    End Function

    ''' <summary>
    ''' Same rules as the county-collection overload but tests one county; rows outside it are
    ''' dropped before any column is read.
    ''' </summary>
    Public Shared Function LoadWindProjections(ByVal probFile As String, ByVal windSpeed As NHCProduct.WindStrenghKts, ByVal allProbabilities As Boolean, ByVal specificHour As Integer, ByVal county As CountyCoordinates) As Dictionary(Of PointShape, Double)()
        If Not (File.Exists(probFile)) Then
            Return New Dictionary(Of PointShape, Double)() {}
        Else
            Using sr As New StreamReader(probFile)
                Dim windProjs(19) As Dictionary(Of PointShape, Double)
                For i As Integer = 0 To windProjs.Length - 1
                    windProjs(i) = New Dictionary(Of PointShape, Double)
                Next
                Do While Not sr.EndOfStream
                    Dim values() As String = sr.ReadLine().Split(",")
                    If (values.Length = 22) Then
                        If (county.IsPointWithinCountyExtreems(CDec(Double.Parse(values(0))), CDec(Double.Parse(values(1))))) Then
                            For j As Integer = 0 To 19
                                If (CDec(values(j + 2)) > 0) Then
                                    If (allProbabilities = True OrElse allProbabilities = False AndAlso CDec(values(j + 2)) >= 0.1D) Then
                                        If (specificHour = -1 OrElse j = specificHour) Then
                                            windProjs(j).Add(New PointShape(Double.Parse(values(1)), Double.Parse(values(0))), Double.Parse(values(j + 2)))
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Loop

                Return windProjs
            End Using
        End If
    End Function

    ''' <summary>
    ''' Same row and value rules with no county test at all; with forReport True, points outside the
    ''' report bounds are left out as well.
    ''' </summary>
    Public Shared Function LoadWindProjections(ByVal probFile As String, ByVal windSpeed As NHCProduct.WindStrenghKts, ByVal allProbabilities As Boolean, ByVal specificHour As Integer, ByVal forReport As Boolean) As Dictionary(Of PointShape, Double)()
        If Not (File.Exists(probFile)) Then
            Return New Dictionary(Of PointShape, Double)() {}
        Else
            Using sr As New StreamReader(probFile)
                Dim windProjs(19) As Dictionary(Of PointShape, Double)
                For i As Integer = 0 To windProjs.Length - 1
                    windProjs(i) = New Dictionary(Of PointShape, Double)
                Next
                Do While Not sr.EndOfStream
                    Dim values() As String = sr.ReadLine().Split(",")
                    If (values.Length = 22) Then

                        For j As Integer = 0 To 19
                            If (CDec(values(j + 2)) > 0) Then
                                If (allProbabilities = True OrElse allProbabilities = False AndAlso CDec(values(j + 2)) >= 0.1D) Then
                                    If (specificHour = -1 OrElse j = specificHour) Then

                                        If (forReport) Then
                                            ' Keeps only field 1 from -175 to -50 and field 0 from
                                            ' -15 to 50. Example: a field 1 of -40 is above -50,
                                            ' so this column is skipped; since every column of a
                                            ' row shares its coordinates, the whole row ends up
                                            ' left out.
                                            If ((Double.Parse(values(1)) > -50 OrElse Double.Parse(values(1)) < -175) OrElse (Double.Parse(values(0)) > 50 OrElse Double.Parse(values(0)) < -15)) Then
                                                Continue For
                                            End If
                                        End If

                                        windProjs(j).Add(New PointShape(Double.Parse(values(1)), Double.Parse(values(0))), Double.Parse(values(j + 2)))
                                    End If
                                End If
                            End If
                        Next

                    End If
                Loop

                Return windProjs
            End Using
        End If
    End Function

    Public Shared Function LoadWindProjections(ByVal windSpeed As NHCProduct.WindStrenghKts, ByVal allProbabilities As Boolean, ByVal specificHour As Integer) As Dictionary(Of PointShape, Double)()
        ' The file name comes from windSpeed's hash code, so a hash of 34 gives "Latest_34k.csv"
        ' in the wind probabilities directory. The forReport False overload is used, so no county
        ' or area filter applies.
        Dim probFile As String = Folders.WindProbabilitiesDirectory & "\Latest_" & windSpeed.GetHashCode().ToString() & "k.csv"
        Return LoadWindProjections(probFile, windSpeed, allProbabilities, specificHour, False)
    End Function

    ''' <summary>
    ''' Densifies one column of probabilities: every source point is copied, its eight neighbours
    ''' 0.5 away are located, and each grid cell formed with them is filled by
    ''' AddInterpolatedDataPoints at spacing 0.5 / divides. A cell with one missing corner gets that
    ''' corner invented at value 0, and points under 1 are removed at the end.
    ''' </summary>
    Public Shared Function InterpolateWindProjections(ByVal windProjs As Dictionary(Of PointShape, Double), ByVal divides As Integer) As Dictionary(Of PointShape, Double)
        Dim interPolatedWindProbs As New Dictionary(Of PointShape, Double)
        Dim probSpacing As Decimal = 0.5D

        For Each forecastPoint As KeyValuePair(Of PointShape, Double) In windProjs

            ' The point may already be present, added earlier as a neighbour of another point, so
            ' it is added only once.
            If Not (interPolatedWindProbs.ContainsKey(forecastPoint.Key)) Then
                interPolatedWindProbs.Add(forecastPoint.Key, forecastPoint.Value)
            End If

            Dim east As New KeyValuePair(Of PointShape, Double)
            Dim south As New KeyValuePair(Of PointShape, Double)
            Dim west As New KeyValuePair(Of PointShape, Double)
            Dim north As New KeyValuePair(Of PointShape, Double)
            Dim southEast As New KeyValuePair(Of PointShape, Double)
            Dim southWest As New KeyValuePair(Of PointShape, Double)
            Dim northWest As New KeyValuePair(Of PointShape, Double)
            Dim northEast As New KeyValuePair(Of PointShape, Double)
            Dim hasEast As Boolean = False
            Dim hasWest As Boolean = False
            Dim hasNorth As Boolean = False
            Dim hasSouth As Boolean = False
            Dim hasNorthEast As Boolean = False
            Dim hasNorthWest As Boolean = False
            Dim hasSouthWest As Boolean = False
            Dim hasSouthEast As Boolean = False
            Dim foundBox As Boolean = False

            ' Neighbours are found by exact coordinate equality with steps of 0.5, which binary
            ' floating point represents exactly, so grid points such as 25.5 and 26.0 match. Each
            ' point scans the whole input, so the cost grows with the square of its size.
            For Each otherForecastPoint As KeyValuePair(Of PointShape, Double) In windProjs

                ' The ElseIf chain assigns each other point to at most one direction; by the names
                ' used here, X grows to the east and Y to the north.
                If (otherForecastPoint.Key.X = forecastPoint.Key.X AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y + CDbl(probSpacing)) Then
                    north = otherForecastPoint
                    hasNorth = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y - CDbl(probSpacing)) Then
                    south = otherForecastPoint
                    hasSouth = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X + CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y) Then
                    east = otherForecastPoint
                    hasEast = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X - CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y) Then
                    west = otherForecastPoint
                    hasWest = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X + CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y + CDbl(probSpacing)) Then
                    northEast = otherForecastPoint
                    hasNorthEast = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X + CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y - CDbl(probSpacing)) Then
                    southEast = otherForecastPoint
                    hasSouthEast = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X - CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y - CDbl(probSpacing)) Then
                    southWest = otherForecastPoint
                    hasSouthWest = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X - CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y + CDbl(probSpacing)) Then
                    northWest = otherForecastPoint
                    hasNorthWest = True
                End If

            Next

            ' A full cell needs all three neighbours of one quadrant. Corners are passed in the
            ' order north-west, north-east, south-east, south-west, so for this south-east cell
            ' the point itself is the north-west corner.
            If (hasEast AndAlso hasSouthEast AndAlso hasSouth) Then
                If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                    interPolatedWindProbs.Add(east.Key, east.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(southEast.Key)) Then
                    interPolatedWindProbs.Add(southEast.Key, southEast.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                    interPolatedWindProbs.Add(south.Key, south.Value)
                End If
                interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, forecastPoint, east, southEast, south, divides)
                foundBox = True
            End If

            ' South-west cell: the west neighbour is the north-west corner and the point itself
            ' the north-east corner.
            If (hasSouth AndAlso hasSouthWest AndAlso hasWest) Then
                If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                    interPolatedWindProbs.Add(west.Key, west.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(southWest.Key)) Then
                    interPolatedWindProbs.Add(southWest.Key, southWest.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                    interPolatedWindProbs.Add(south.Key, south.Value)
                End If
                interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, west, forecastPoint, south, southWest, divides)
                foundBox = True
            End If

            ' North-west cell: the point itself is the south-east corner.
            If (hasWest AndAlso hasNorthWest AndAlso hasNorth) Then
                If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                    interPolatedWindProbs.Add(west.Key, west.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(northWest.Key)) Then
                    interPolatedWindProbs.Add(northWest.Key, northWest.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                    interPolatedWindProbs.Add(north.Key, north.Value)
                End If
                interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, northWest, north, forecastPoint, west, divides)
                foundBox = True
            End If

            ' North-east cell: the point itself is the south-west corner. Up to four cells can be
            ' filled around one point.
            If (hasNorth AndAlso hasNorthEast AndAlso hasEast) Then
                If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                    interPolatedWindProbs.Add(east.Key, east.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(northEast.Key)) Then
                    interPolatedWindProbs.Add(northEast.Key, northEast.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                    interPolatedWindProbs.Add(north.Key, north.Value)
                End If
                interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, north, northEast, east, forecastPoint, divides)
                foundBox = True
            End If

            ' Only when no quadrant had all three neighbours, every quadrant holding exactly two
            ' of them is still filled, inventing the third corner at value 0. Because no quadrant
            ' was complete, at most one of each quadrant's three pair tests below can hold.
            If Not (foundBox) Then

                ' South-east quadrant pairs: east with south-east invents the south corner, east
                ' with south invents south-east, and south-east with south invents east.
                If (hasEast AndAlso hasSouthEast) Then
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(southEast.Key)) Then
                        interPolatedWindProbs.Add(southEast.Key, southEast.Value)
                    End If
                    ' The invented corner has value 0, so the fill fades toward it; filled points
                    ' under 1 and the zero corner itself are removed by the final pass.
                    south = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X, forecastPoint.Key.Y - CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, forecastPoint, east, southEast, south, divides)
                    foundBox = True
                End If

                If (hasEast AndAlso hasSouth) Then
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    southEast = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X + CDbl(probSpacing), forecastPoint.Key.Y - CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(southEast.Key)) Then
                        interPolatedWindProbs.Add(southEast.Key, southEast.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, forecastPoint, east, southEast, south, divides)
                    foundBox = True
                End If

                If (hasSouthEast AndAlso hasSouth) Then
                    east = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X + CDbl(probSpacing), forecastPoint.Key.Y), 0)
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(southEast.Key)) Then
                        interPolatedWindProbs.Add(southEast.Key, southEast.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, forecastPoint, east, southEast, south, divides)
                    foundBox = True
                End If

                ' South-west quadrant pairs: south with south-west invents west, south with west
                ' invents south-west, and south-west with west invents south.
                If (hasSouth AndAlso hasSouthWest) Then
                    west = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X - CDbl(probSpacing), forecastPoint.Key.Y), 0)
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(southWest.Key)) Then
                        interPolatedWindProbs.Add(southWest.Key, southWest.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, west, forecastPoint, south, southWest, divides)
                    foundBox = True
                End If

                If (hasSouth AndAlso hasWest) Then
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    southWest = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X - CDbl(probSpacing), forecastPoint.Key.Y - CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(southWest.Key)) Then
                        interPolatedWindProbs.Add(southWest.Key, southWest.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, west, forecastPoint, south, southWest, divides)
                    foundBox = True
                End If

                If (hasSouthWest AndAlso hasWest) Then
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(southWest.Key)) Then
                        interPolatedWindProbs.Add(southWest.Key, southWest.Value)
                    End If
                    south = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X, forecastPoint.Key.Y - CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, west, forecastPoint, south, southWest, divides)
                    foundBox = True
                End If

                ' North-west quadrant pairs: west with north-west invents north, west with north
                ' invents north-west, and north-west with north invents west.
                If (hasWest AndAlso hasNorthWest) Then
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(northWest.Key)) Then
                        interPolatedWindProbs.Add(northWest.Key, northWest.Value)
                    End If
                    north = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X, forecastPoint.Key.Y + CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, northWest, north, forecastPoint, west, divides)
                    foundBox = True
                End If

                If (hasWest AndAlso hasNorth) Then
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    northWest = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X - CDbl(probSpacing), forecastPoint.Key.Y + CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(northWest.Key)) Then
                        interPolatedWindProbs.Add(northWest.Key, northWest.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, northWest, north, forecastPoint, west, divides)
                    foundBox = True
                End If

                If (hasNorthWest AndAlso hasNorth) Then
                    west = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X - CDbl(probSpacing), forecastPoint.Key.Y), 0)
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(northWest.Key)) Then
                        interPolatedWindProbs.Add(northWest.Key, northWest.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, northWest, north, forecastPoint, west, divides)
                    foundBox = True
                End If

                ' North-east quadrant pairs: north with north-east invents east, north with east
                ' invents north-east, and north-east with east invents north.
                If (hasNorth AndAlso hasNorthEast) Then
                    east = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X + CDbl(probSpacing), forecastPoint.Key.Y), 0)
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(northEast.Key)) Then
                        interPolatedWindProbs.Add(northEast.Key, northEast.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, north, northEast, east, forecastPoint, divides)
                    foundBox = True
                End If

                If (hasNorth AndAlso hasEast) Then
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    northEast = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X + CDbl(probSpacing), forecastPoint.Key.Y + CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(northEast.Key)) Then
                        interPolatedWindProbs.Add(northEast.Key, northEast.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, north, northEast, east, forecastPoint, divides)
                    foundBox = True
                End If

                If (hasNorthEast AndAlso hasEast) Then
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(northEast.Key)) Then
                        interPolatedWindProbs.Add(northEast.Key, northEast.Value)
                    End If
                    north = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X, forecastPoint.Key.Y + CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPoints(interPolatedWindProbs, north, northEast, east, forecastPoint, divides)
                    foundBox = True
                End If

            End If

        Next

        'Remove any projections not above warning threshold
        Dim removeItems As New Dictionary(Of PointShape, Double)
        ' Keys are collected first because a Dictionary cannot be changed while it is being
        ' enumerated; this drops the invented zero corners along with every other value under 1.
        For Each w As KeyValuePair(Of PointShape, Double) In interPolatedWindProbs
            If w.Value < 1 Then
                removeItems.Add(w.Key, w.Value)
            End If
        Next
        For Each item As KeyValuePair(Of PointShape, Double) In removeItems
            interPolatedWindProbs.Remove(item.Key)
        Next

        Return interPolatedWindProbs

    End Function

    ''' <summary>
    ''' Report version limited to one county: it fills cells through
    ''' AddInterpolatedDataPointsForReports with minimum as the threshold and the west-only check
    ''' on, and applies minimum instead of 1 in the final pass.
    ''' </summary>
    Public Shared Function InterpolateWindProjectionsForReports(ByVal windProjs As Dictionary(Of PointShape, Double), ByVal divides As Integer, ByVal minimum As Decimal, ByVal county As CountyCoordinates) As Dictionary(Of PointShape, Double)
        Dim interPolatedWindProbs As New Dictionary(Of PointShape, Double)
        Dim probSpacing As Decimal = 0.5D

        For Each forecastPoint As KeyValuePair(Of PointShape, Double) In windProjs

            ' Only source points are filtered here: with minimum 5 a point of 4.9 is skipped, a
            ' point with X 0.5 is skipped, and the county test takes Y first and X second, the
            ' same order as field 0 then field 1 in LoadWindProjections.
            If (forecastPoint.Value < minimum) Then
                Continue For
            ElseIf (forecastPoint.Key.X > 0) Then
                Continue For
            ElseIf Not (county.IsPointWithinCountyExtreems(forecastPoint.Key.Y, forecastPoint.Key.X)) Then
                Continue For
            End If

            If Not (interPolatedWindProbs.ContainsKey(forecastPoint.Key)) Then
                interPolatedWindProbs.Add(forecastPoint.Key, forecastPoint.Value)
            End If

            Dim east As New KeyValuePair(Of PointShape, Double)
            Dim south As New KeyValuePair(Of PointShape, Double)
            Dim west As New KeyValuePair(Of PointShape, Double)
            Dim north As New KeyValuePair(Of PointShape, Double)
            Dim southEast As New KeyValuePair(Of PointShape, Double)
            Dim southWest As New KeyValuePair(Of PointShape, Double)
            Dim northWest As New KeyValuePair(Of PointShape, Double)
            Dim northEast As New KeyValuePair(Of PointShape, Double)
            Dim hasEast As Boolean = False
            Dim hasWest As Boolean = False
            Dim hasNorth As Boolean = False
            Dim hasSouth As Boolean = False
            Dim hasNorthEast As Boolean = False
            Dim hasNorthWest As Boolean = False
            Dim hasSouthWest As Boolean = False
            Dim hasSouthEast As Boolean = False
            Dim foundBox As Boolean = False

            ' Neighbours are searched in the unfiltered input, so a cell can use corners below
            ' minimum or outside the county. The final passes remove those under minimum or east
            ' of X 0, but a corner outside the county that meets minimum stays in the result.
            For Each otherForecastPoint As KeyValuePair(Of PointShape, Double) In windProjs

                If (otherForecastPoint.Key.X = forecastPoint.Key.X AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y + CDbl(probSpacing)) Then
                    north = otherForecastPoint
                    hasNorth = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y - CDbl(probSpacing)) Then
                    south = otherForecastPoint
                    hasSouth = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X + CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y) Then
                    east = otherForecastPoint
                    hasEast = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X - CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y) Then
                    west = otherForecastPoint
                    hasWest = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X + CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y + CDbl(probSpacing)) Then
                    northEast = otherForecastPoint
                    hasNorthEast = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X + CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y - CDbl(probSpacing)) Then
                    southEast = otherForecastPoint
                    hasSouthEast = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X - CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y - CDbl(probSpacing)) Then
                    southWest = otherForecastPoint
                    hasSouthWest = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X - CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y + CDbl(probSpacing)) Then
                    northWest = otherForecastPoint
                    hasNorthWest = True
                End If

            Next

            If (hasEast AndAlso hasSouthEast AndAlso hasSouth) Then
                If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                    interPolatedWindProbs.Add(east.Key, east.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(southEast.Key)) Then
                    interPolatedWindProbs.Add(southEast.Key, southEast.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                    interPolatedWindProbs.Add(south.Key, south.Value)
                End If
                ' Same corner order as the general version; the final True keeps filled points
                ' with X above 0 out of the dictionary.
                interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, forecastPoint, east, southEast, south, divides, minimum, True)
                foundBox = True
            End If

            If (hasSouth AndAlso hasSouthWest AndAlso hasWest) Then
                If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                    interPolatedWindProbs.Add(west.Key, west.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(southWest.Key)) Then
                    interPolatedWindProbs.Add(southWest.Key, southWest.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                    interPolatedWindProbs.Add(south.Key, south.Value)
                End If
                interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, west, forecastPoint, south, southWest, divides, minimum, True)
                foundBox = True
            End If

            If (hasWest AndAlso hasNorthWest AndAlso hasNorth) Then
                If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                    interPolatedWindProbs.Add(west.Key, west.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(northWest.Key)) Then
                    interPolatedWindProbs.Add(northWest.Key, northWest.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                    interPolatedWindProbs.Add(north.Key, north.Value)
                End If
                interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, northWest, north, forecastPoint, west, divides, minimum, True)
                foundBox = True
            End If

            If (hasNorth AndAlso hasNorthEast AndAlso hasEast) Then
                If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                    interPolatedWindProbs.Add(east.Key, east.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(northEast.Key)) Then
                    interPolatedWindProbs.Add(northEast.Key, northEast.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                    interPolatedWindProbs.Add(north.Key, north.Value)
                End If
                interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, north, northEast, east, forecastPoint, divides, minimum, True)
                foundBox = True
            End If

            ' As in the general version, missing corners are invented at value 0 and only
            ' quadrants holding two of their three neighbours are filled.
            If Not (foundBox) Then

                If (hasEast AndAlso hasSouthEast) Then
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(southEast.Key)) Then
                        interPolatedWindProbs.Add(southEast.Key, southEast.Value)
                    End If
                    south = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X, forecastPoint.Key.Y - CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, forecastPoint, east, southEast, south, divides, minimum, True)
                    foundBox = True
                End If

                If (hasEast AndAlso hasSouth) Then
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    southEast = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X + CDbl(probSpacing), forecastPoint.Key.Y - CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(southEast.Key)) Then
                        interPolatedWindProbs.Add(southEast.Key, southEast.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, forecastPoint, east, southEast, south, divides, minimum, True)
                    foundBox = True
                End If

                If (hasSouthEast AndAlso hasSouth) Then
                    east = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X + CDbl(probSpacing), forecastPoint.Key.Y), 0)
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(southEast.Key)) Then
                        interPolatedWindProbs.Add(southEast.Key, southEast.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, forecastPoint, east, southEast, south, divides, minimum, True)
                    foundBox = True
                End If

                If (hasSouth AndAlso hasSouthWest) Then
                    west = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X - CDbl(probSpacing), forecastPoint.Key.Y), 0)
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(southWest.Key)) Then
                        interPolatedWindProbs.Add(southWest.Key, southWest.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, west, forecastPoint, south, southWest, divides, minimum, True)
                    foundBox = True
                End If

                If (hasSouth AndAlso hasWest) Then
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    southWest = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X - CDbl(probSpacing), forecastPoint.Key.Y - CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(southWest.Key)) Then
                        interPolatedWindProbs.Add(southWest.Key, southWest.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, west, forecastPoint, south, southWest, divides, minimum, True)
                    foundBox = True
                End If

                If (hasSouthWest AndAlso hasWest) Then
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(southWest.Key)) Then
                        interPolatedWindProbs.Add(southWest.Key, southWest.Value)
                    End If
                    south = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X, forecastPoint.Key.Y - CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, west, forecastPoint, south, southWest, divides, minimum, True)
                    foundBox = True
                End If

                If (hasWest AndAlso hasNorthWest) Then
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(northWest.Key)) Then
                        interPolatedWindProbs.Add(northWest.Key, northWest.Value)
                    End If
                    north = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X, forecastPoint.Key.Y + CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, northWest, north, forecastPoint, west, divides, minimum, True)
                    foundBox = True
                End If

                If (hasWest AndAlso hasNorth) Then
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    northWest = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X - CDbl(probSpacing), forecastPoint.Key.Y + CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(northWest.Key)) Then
                        interPolatedWindProbs.Add(northWest.Key, northWest.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, northWest, north, forecastPoint, west, divides, minimum, True)
                    foundBox = True
                End If

                If (hasNorthWest AndAlso hasNorth) Then
                    west = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X - CDbl(probSpacing), forecastPoint.Key.Y), 0)
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(northWest.Key)) Then
                        interPolatedWindProbs.Add(northWest.Key, northWest.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, northWest, north, forecastPoint, west, divides, minimum, True)
                    foundBox = True
                End If

                If (hasNorth AndAlso hasNorthEast) Then
                    east = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X + CDbl(probSpacing), forecastPoint.Key.Y), 0)
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(northEast.Key)) Then
                        interPolatedWindProbs.Add(northEast.Key, northEast.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, north, northEast, east, forecastPoint, divides, minimum, True)
                    foundBox = True
                End If

                If (hasNorth AndAlso hasEast) Then
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    northEast = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X + CDbl(probSpacing), forecastPoint.Key.Y + CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(northEast.Key)) Then
                        interPolatedWindProbs.Add(northEast.Key, northEast.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, north, northEast, east, forecastPoint, divides, minimum, True)
                    foundBox = True
                End If

                If (hasNorthEast AndAlso hasEast) Then
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(northEast.Key)) Then
                        interPolatedWindProbs.Add(northEast.Key, northEast.Value)
                    End If
                    north = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X, forecastPoint.Key.Y + CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, north, northEast, east, forecastPoint, divides, minimum, True)
                    foundBox = True
                End If

            End If

        Next

        'Remove any projections not above warning threshold
        Dim removeItems As New Dictionary(Of PointShape, Double)
        ' Corners and neighbours were added without any threshold check, so those under minimum
        ' are removed here.
        For Each w As KeyValuePair(Of PointShape, Double) In interPolatedWindProbs
            If w.Value < minimum Then
                removeItems.Add(w.Key, w.Value)
            End If
        Next
        For Each item As KeyValuePair(Of PointShape, Double) In removeItems
            interPolatedWindProbs.Remove(item.Key)
        Next

        removeItems = New Dictionary(Of PointShape, Double)
        ' A second pass drops points with X above 0 that came in as neighbours or invented
        ' corners, since those additions bypass the west-only test.
        For Each w As KeyValuePair(Of PointShape, Double) In interPolatedWindProbs
            If w.Key.X > 0 Then
                removeItems.Add(w.Key, w.Value)
            End If
        Next
        For Each item As KeyValuePair(Of PointShape, Double) In removeItems
            interPolatedWindProbs.Remove(item.Key)
        Next

        Return interPolatedWindProbs

    End Function

    ''' <summary>
    ''' Same as the county report version without the county test: only minimum and the X above 0
    ''' check filter the source points.
    ''' </summary>
    Public Shared Function InterpolateWindProjectionsForReports(ByVal windProjs As Dictionary(Of PointShape, Double), ByVal divides As Integer, ByVal minimum As Decimal) As Dictionary(Of PointShape, Double)
        Dim interPolatedWindProbs As New Dictionary(Of PointShape, Double)
        Dim probSpacing As Decimal = 0.5D

        For Each forecastPoint As KeyValuePair(Of PointShape, Double) In windProjs

            ' Example: with minimum 10, a source point of 8 is neither copied nor used as a cell
            ' origin, though it can still become a corner of a neighbour's cell.
            If (forecastPoint.Value < minimum) Then
                Continue For
            ElseIf (forecastPoint.Key.X > 0) Then
                Continue For
            End If

            If Not (interPolatedWindProbs.ContainsKey(forecastPoint.Key)) Then
                interPolatedWindProbs.Add(forecastPoint.Key, forecastPoint.Value)
            End If

            Dim east As New KeyValuePair(Of PointShape, Double)
            Dim south As New KeyValuePair(Of PointShape, Double)
            Dim west As New KeyValuePair(Of PointShape, Double)
            Dim north As New KeyValuePair(Of PointShape, Double)
            Dim southEast As New KeyValuePair(Of PointShape, Double)
            Dim southWest As New KeyValuePair(Of PointShape, Double)
            Dim northWest As New KeyValuePair(Of PointShape, Double)
            Dim northEast As New KeyValuePair(Of PointShape, Double)
            Dim hasEast As Boolean = False
            Dim hasWest As Boolean = False
            Dim hasNorth As Boolean = False
            Dim hasSouth As Boolean = False
            Dim hasNorthEast As Boolean = False
            Dim hasNorthWest As Boolean = False
            Dim hasSouthWest As Boolean = False
            Dim hasSouthEast As Boolean = False
            Dim foundBox As Boolean = False

            ' Neighbours again come from the unfiltered input, as in the county version.
            For Each otherForecastPoint As KeyValuePair(Of PointShape, Double) In windProjs

                If (otherForecastPoint.Key.X = forecastPoint.Key.X AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y + CDbl(probSpacing)) Then
                    north = otherForecastPoint
                    hasNorth = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y - CDbl(probSpacing)) Then
                    south = otherForecastPoint
                    hasSouth = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X + CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y) Then
                    east = otherForecastPoint
                    hasEast = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X - CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y) Then
                    west = otherForecastPoint
                    hasWest = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X + CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y + CDbl(probSpacing)) Then
                    northEast = otherForecastPoint
                    hasNorthEast = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X + CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y - CDbl(probSpacing)) Then
                    southEast = otherForecastPoint
                    hasSouthEast = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X - CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y - CDbl(probSpacing)) Then
                    southWest = otherForecastPoint
                    hasSouthWest = True
                ElseIf (otherForecastPoint.Key.X = forecastPoint.Key.X - CDbl(probSpacing) AndAlso otherForecastPoint.Key.Y = forecastPoint.Key.Y + CDbl(probSpacing)) Then
                    northWest = otherForecastPoint
                    hasNorthWest = True
                End If

            Next

            If (hasEast AndAlso hasSouthEast AndAlso hasSouth) Then
                If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                    interPolatedWindProbs.Add(east.Key, east.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(southEast.Key)) Then
                    interPolatedWindProbs.Add(southEast.Key, southEast.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                    interPolatedWindProbs.Add(south.Key, south.Value)
                End If
                interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, forecastPoint, east, southEast, south, divides, minimum, True)
                foundBox = True
            End If

            If (hasSouth AndAlso hasSouthWest AndAlso hasWest) Then
                If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                    interPolatedWindProbs.Add(west.Key, west.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(southWest.Key)) Then
                    interPolatedWindProbs.Add(southWest.Key, southWest.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                    interPolatedWindProbs.Add(south.Key, south.Value)
                End If
                interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, west, forecastPoint, south, southWest, divides, minimum, True)
                foundBox = True
            End If

            If (hasWest AndAlso hasNorthWest AndAlso hasNorth) Then
                If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                    interPolatedWindProbs.Add(west.Key, west.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(northWest.Key)) Then
                    interPolatedWindProbs.Add(northWest.Key, northWest.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                    interPolatedWindProbs.Add(north.Key, north.Value)
                End If
                interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, northWest, north, forecastPoint, west, divides, minimum, True)
                foundBox = True
            End If

            If (hasNorth AndAlso hasNorthEast AndAlso hasEast) Then
                If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                    interPolatedWindProbs.Add(east.Key, east.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(northEast.Key)) Then
                    interPolatedWindProbs.Add(northEast.Key, northEast.Value)
                End If
                If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                    interPolatedWindProbs.Add(north.Key, north.Value)
                End If
                interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, north, northEast, east, forecastPoint, divides, minimum, True)
                foundBox = True
            End If

            If Not (foundBox) Then

                If (hasEast AndAlso hasSouthEast) Then
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(southEast.Key)) Then
                        interPolatedWindProbs.Add(southEast.Key, southEast.Value)
                    End If
                    south = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X, forecastPoint.Key.Y - CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, forecastPoint, east, southEast, south, divides, minimum, True)
                    foundBox = True
                End If

                If (hasEast AndAlso hasSouth) Then
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    southEast = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X + CDbl(probSpacing), forecastPoint.Key.Y - CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(southEast.Key)) Then
                        interPolatedWindProbs.Add(southEast.Key, southEast.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, forecastPoint, east, southEast, south, divides, minimum, True)
                    foundBox = True
                End If

                If (hasSouthEast AndAlso hasSouth) Then
                    east = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X + CDbl(probSpacing), forecastPoint.Key.Y), 0)
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(southEast.Key)) Then
                        interPolatedWindProbs.Add(southEast.Key, southEast.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, forecastPoint, east, southEast, south, divides, minimum, True)
                    foundBox = True
                End If

                If (hasSouth AndAlso hasSouthWest) Then
                    west = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X - CDbl(probSpacing), forecastPoint.Key.Y), 0)
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(southWest.Key)) Then
                        interPolatedWindProbs.Add(southWest.Key, southWest.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, west, forecastPoint, south, southWest, divides, minimum, True)
                    foundBox = True
                End If

                If (hasSouth AndAlso hasWest) Then
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    southWest = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X - CDbl(probSpacing), forecastPoint.Key.Y - CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(southWest.Key)) Then
                        interPolatedWindProbs.Add(southWest.Key, southWest.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, west, forecastPoint, south, southWest, divides, minimum, True)
                    foundBox = True
                End If

                If (hasSouthWest AndAlso hasWest) Then
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(southWest.Key)) Then
                        interPolatedWindProbs.Add(southWest.Key, southWest.Value)
                    End If
                    south = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X, forecastPoint.Key.Y - CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(south.Key)) Then
                        interPolatedWindProbs.Add(south.Key, south.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, west, forecastPoint, south, southWest, divides, minimum, True)
                    foundBox = True
                End If

                If (hasWest AndAlso hasNorthWest) Then
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(northWest.Key)) Then
                        interPolatedWindProbs.Add(northWest.Key, northWest.Value)
                    End If
                    north = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X, forecastPoint.Key.Y + CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, northWest, north, forecastPoint, west, divides, minimum, True)
                    foundBox = True
                End If

                If (hasWest AndAlso hasNorth) Then
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    northWest = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X - CDbl(probSpacing), forecastPoint.Key.Y + CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(northWest.Key)) Then
                        interPolatedWindProbs.Add(northWest.Key, northWest.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, northWest, north, forecastPoint, west, divides, minimum, True)
                    foundBox = True
                End If

                If (hasNorthWest AndAlso hasNorth) Then
                    west = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X - CDbl(probSpacing), forecastPoint.Key.Y), 0)
                    If Not (interPolatedWindProbs.ContainsKey(west.Key)) Then
                        interPolatedWindProbs.Add(west.Key, west.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(northWest.Key)) Then
                        interPolatedWindProbs.Add(northWest.Key, northWest.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, northWest, north, forecastPoint, west, divides, minimum, True)
                    foundBox = True
                End If

                If (hasNorth AndAlso hasNorthEast) Then
                    east = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X + CDbl(probSpacing), forecastPoint.Key.Y), 0)
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(northEast.Key)) Then
                        interPolatedWindProbs.Add(northEast.Key, northEast.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, north, northEast, east, forecastPoint, divides, minimum, True)
                    foundBox = True
                End If

                If (hasNorth AndAlso hasEast) Then
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    northEast = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X + CDbl(probSpacing), forecastPoint.Key.Y + CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(northEast.Key)) Then
                        interPolatedWindProbs.Add(northEast.Key, northEast.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, north, northEast, east, forecastPoint, divides, minimum, True)
                    foundBox = True
                End If

                If (hasNorthEast AndAlso hasEast) Then
                    If Not (interPolatedWindProbs.ContainsKey(east.Key)) Then
                        interPolatedWindProbs.Add(east.Key, east.Value)
                    End If
                    If Not (interPolatedWindProbs.ContainsKey(northEast.Key)) Then
                        interPolatedWindProbs.Add(northEast.Key, northEast.Value)
                    End If
                    north = New KeyValuePair(Of PointShape, Double)(New PointShape(forecastPoint.Key.X, forecastPoint.Key.Y + CDbl(probSpacing)), 0)
                    If Not (interPolatedWindProbs.ContainsKey(north.Key)) Then
                        interPolatedWindProbs.Add(north.Key, north.Value)
                    End If
                    interPolatedWindProbs = AddInterpolatedDataPointsForReports(interPolatedWindProbs, north, northEast, east, forecastPoint, divides, minimum, True)
                    foundBox = True
                End If

            End If

        Next

        'Remove any projections not above warning threshold
        Dim removeItems As New Dictionary(Of PointShape, Double)
        ' The two closing passes match the county version: first values under minimum, then points
        ' with X above 0.
        For Each w As KeyValuePair(Of PointShape, Double) In interPolatedWindProbs
            If w.Value < minimum Then
                removeItems.Add(w.Key, w.Value)
            End If
        Next
        For Each item As KeyValuePair(Of PointShape, Double) In removeItems
            interPolatedWindProbs.Remove(item.Key)
        Next

        removeItems = New Dictionary(Of PointShape, Double)
        For Each w As KeyValuePair(Of PointShape, Double) In interPolatedWindProbs
            If w.Key.X > 0 Then
                removeItems.Add(w.Key, w.Value)
            End If
        Next
        For Each item As KeyValuePair(Of PointShape, Double) In removeItems
            interPolatedWindProbs.Remove(item.Key)
        Next

        Return interPolatedWindProbs

    End Function

    ''' <summary>
    ''' Fills one cell bilinearly. values(a, b) holds the value a steps east and b steps south of
    ''' the north-west corner, with a and b from 0 to divides, so the corners sit at (0,0),
    ''' (divides,0), (divides,divides) and (0,divides). Every filled position except (0,0) with a
    ''' value of at least 1 is added.
    ''' </summary>
    Private Shared Function AddInterpolatedDataPoints(ByVal windProjs As Dictionary(Of PointShape, Double), ByVal nwPoint As KeyValuePair(Of PointShape, Double), ByVal nePoint As KeyValuePair(Of PointShape, Double), ByVal sePoint As KeyValuePair(Of PointShape, Double), ByVal swPoint As KeyValuePair(Of PointShape, Double), ByVal divides As Integer) As Dictionary(Of PointShape, Double)
        ' Step between filled points: with divides 4 it is 0.5 / 4 = 0.125. A divides of 0 makes
        ' Decimal.Divide throw DivideByZeroException.
        Dim ProbSpacing As Decimal = Decimal.Divide(0.5D, CDec(divides))
        Dim DivIndex As Integer = divides - 1
        Dim Looped As Boolean
        ' Declaring values(divides, divides) gives indexes 0 to divides in both dimensions, so
        ' with divides 4 the array is 5 by 5.
        Dim values(divides, divides) As Decimal
        Looped = False

        ' Corner values are converted to Decimal, the fill is done in Decimal arithmetic, and
        ' results are converted back to Double when added.
        values(0, 0) = New Decimal(nwPoint.Value)
        values(divides, 0) = New Decimal(nePoint.Value)
        values(divides, divides) = New Decimal(sePoint.Value)
        values(0, divides) = New Decimal(swPoint.Value)

        Dim lat As PointShape

        ' The step is the gap between the two corner values divided by divides; the absolute
        ' values give its size and the test below its sign, which for non-negative values equals
        ' (ne - nw) / divides. Example: nw 10, ne 30, divides 4 gives 5, so the top edge reads 10,
        ' 15, 20, 25, 30.
        Dim IncLat As Decimal = Decimal.Divide(Math.Abs(Math.Abs(values(0, 0)) - Math.Abs(values(divides, 0))), divides)

        If values(0, 0) > values(divides, 0) Then
            IncLat = Decimal.Negate(IncLat)
        End If

        For tempX As Integer = 1 To DivIndex
            values(tempX, 0) = Decimal.Add(values(tempX - 1, 0), IncLat)
        Next tempX

        ' The same for the bottom edge, running from the south-west corner to the south-east
        ' corner.
        IncLat = Decimal.Divide(Math.Abs(Math.Abs(values(0, divides)) - Math.Abs(values(divides, divides))), divides)

        If values(0, divides) > values(divides, divides) Then
            IncLat = Decimal.Negate(IncLat)
        End If

        For tempX As Integer = 1 To DivIndex
            values(tempX, divides) = Decimal.Add(values(tempX - 1, divides), IncLat)
        Next tempX

        ' Each column a is then filled from its top value values(a, 0) to its bottom value
        ' values(a, divides), which together with the edges makes the fill bilinear. Example:
        ' divides 2 with nw 10, ne 20, se 40, sw 30 gives a centre values(1, 1) of 25, halfway
        ' between 15 and 35.
        For tempY As Integer = 0 To divides
            IncLat = Decimal.Divide(Math.Abs(Math.Abs(values(tempY, 0)) - Math.Abs(values(tempY, divides))), CDec(divides))
            If values(tempY, 0) > values(tempY, divides) Then
                IncLat = Decimal.Negate(IncLat)
            End If
            For tempX As Integer = 1 To DivIndex
                values(tempY, tempX) = Decimal.Add(values(tempY, tempX - 1), IncLat)
            Next tempX
        Next

        For tempY As Integer = 0 To divides
            For tempX As Integer = 0 To divides
                ' The north-west corner is skipped because the caller has already put it in the
                ' dictionary.
                If (tempY = 0 AndAlso tempX = 0) Then
                    Continue For
                End If

                ' Filled values under 1 are never added, which keeps faint fringes out of the
                ' result.
                If (values(tempY, tempX) < 1) Then
                    Continue For
                End If

                ' X grows with the first index and Y falls with the second: with spacing 0.125,
                ' values(2, 1) goes to (X + 0.25, Y - 0.125), with 0 passed as the third
                ' coordinate.
                lat = New PointShape(nwPoint.Key.X + CDbl(Decimal.Multiply(tempY, ProbSpacing)), nwPoint.Key.Y - CDbl(Decimal.Multiply(tempX, ProbSpacing)), 0)
                windProjs.Add(lat, CDbl(values(tempY, tempX)))
            Next tempX
        Next tempY

        Return windProjs

    End Function

    ''' <summary>
    ''' Same fill as AddInterpolatedDataPoints with two extra conditions: the threshold is minimum
    ''' instead of 1, and with westOnly True a position whose X would exceed 0 is left out.
    ''' </summary>
    Private Shared Function AddInterpolatedDataPointsForReports(ByVal windProjs As Dictionary(Of PointShape, Double), ByVal nwPoint As KeyValuePair(Of PointShape, Double), ByVal nePoint As KeyValuePair(Of PointShape, Double), ByVal sePoint As KeyValuePair(Of PointShape, Double), ByVal swPoint As KeyValuePair(Of PointShape, Double), ByVal divides As Integer, ByVal minimum As Decimal, ByVal westOnly As Boolean) As Dictionary(Of PointShape, Double)
        Dim ProbSpacing As Decimal = Decimal.Divide(0.5D, CDec(divides))
        Dim DivIndex As Integer = divides - 1
        Dim Looped As Boolean
        Dim values(divides, divides) As Decimal
        Looped = False

        values(0, 0) = New Decimal(nwPoint.Value)
        values(divides, 0) = New Decimal(nePoint.Value)
        values(divides, divides) = New Decimal(sePoint.Value)
        values(0, divides) = New Decimal(swPoint.Value)

        Dim lat As PointShape

        Dim IncLat As Decimal = Decimal.Divide(Math.Abs(Math.Abs(values(0, 0)) - Math.Abs(values(divides, 0))), divides)

        If values(0, 0) > values(divides, 0) Then
            IncLat = Decimal.Negate(IncLat)
        End If

        For tempX As Integer = 1 To DivIndex
            values(tempX, 0) = Decimal.Add(values(tempX - 1, 0), IncLat)
        Next tempX

        IncLat = Decimal.Divide(Math.Abs(Math.Abs(values(0, divides)) - Math.Abs(values(divides, divides))), divides)

        If values(0, divides) > values(divides, divides) Then
            IncLat = Decimal.Negate(IncLat)
        End If

        For tempX As Integer = 1 To DivIndex
            values(tempX, divides) = Decimal.Add(values(tempX - 1, divides), IncLat)
        Next tempX

        For tempY As Integer = 0 To divides
            IncLat = Decimal.Divide(Math.Abs(Math.Abs(values(tempY, 0)) - Math.Abs(values(tempY, divides))), CDec(divides))
            If values(tempY, 0) > values(tempY, divides) Then
                IncLat = Decimal.Negate(IncLat)
            End If
            For tempX As Integer = 1 To DivIndex
                values(tempY, tempX) = Decimal.Add(values(tempY, tempX - 1), IncLat)
            Next tempX
        Next

        For tempY As Integer = 0 To divides
            For tempX As Integer = 0 To divides
                If (tempY = 0 AndAlso tempX = 0) Then
                    Continue For
                End If

                If (values(tempY, tempX) < minimum) Then
                    Continue For
                End If

                ' Example: a north-west corner at X -0.25 with spacing 0.125 and a of 3 gives X
                ' 0.125, above 0, so every point of that column is skipped when westOnly is True.
                If (westOnly AndAlso nwPoint.Key.X + CDbl(Decimal.Multiply(tempY, ProbSpacing)) > 0) Then
                    Continue For
                End If

                lat = New PointShape(nwPoint.Key.X + CDbl(Decimal.Multiply(tempY, ProbSpacing)), nwPoint.Key.Y - CDbl(Decimal.Multiply(tempX, ProbSpacing)), 0)
                windProjs.Add(lat, CDbl(values(tempY, tempX)))
            Next tempX
        Next tempY

        Return windProjs

    End Function

    ''' <summary>
    ''' Turns point keys into "X,Y" text keys built from each coordinate's ToString; two points with
    ''' the same text keep the larger value, so entries of 12 and 30 at "-80.5,25" leave 30.
    ''' </summary>
    Private Shared Function ChangePointDataToString(ByVal windProjs As Dictionary(Of PointShape, Double)) As Dictionary(Of String, Double)
        Dim query As New Dictionary(Of String, Double)

        For Each w As KeyValuePair(Of PointShape, Double) In windProjs
            If (query.ContainsKey(w.Key.X.ToString() & "," & w.Key.Y.ToString())) Then
                query(w.Key.X.ToString() & "," & w.Key.Y.ToString()) = Math.Max(query(w.Key.X.ToString() & "," & w.Key.Y.ToString()), w.Value)
            Else
                query.Add(w.Key.X.ToString() & "," & w.Key.Y.ToString(), w.Value)
            End If
        Next

        Return query
    End Function

    ''' <summary>
    ''' Reverse of ChangePointDataToString: each key is split at its comma and both halves are
    ''' parsed through CDec into the coordinates of a new PointShape.
    ''' </summary>
    Private Shared Function ChangeStringDataToPointShape(ByVal windProjs As Dictionary(Of String, Double)) As Dictionary(Of PointShape, Double)
        Dim query As New Dictionary(Of PointShape, Double)

        For Each w As KeyValuePair(Of String, Double) In windProjs
            Dim pointSplit() As String = w.Key.Split(",".ToCharArray())
            query.Add(New PointShape(Convert.ToDouble(CDec(pointSplit(0))), Convert.ToDouble(CDec(pointSplit(1)))), w.Value)
        Next

        Return query
    End Function

#End Region

#Region "General Storm Extensions Methods"

    ''' <summary>
    ''' Latest results of the alternate computations; each read of the matching property replaces
    ''' its field.
    ''' </summary>
    Private _alternateTrackLeftAdvisory As Advisory
    Private _alternateTrackRightAdvisory As Advisory
    Private _directHitAdvisory As Advisory

    ''' <summary>
    ''' Reading this property has side effects: it saves the regular selection once, recomputes the
    ''' direct-hit track toward the county in SelectedCounty, makes it the selection and rewrites
    ''' the shared forecast arrays. A second read computes again, starting from the selection the
    ''' first read left.
    ''' </summary>
    Public ReadOnly Property DirectHitAdvisory() As Advisory
        Get
            ' Only the first alternate read since the last restore saves a clone; later reads,
            ' even of another alternate, keep that first clone, so a restore returns to the
            ' advisory selected before any alternate was computed.
            If Not _regularAdvisorySaved Then
                _regularSelectedAdvisory = SelectedAdvisory.Clone()
                _regularAdvisorySaved = True
            End If
            ComputeAlternateDirectHit()
            Return _directHitAdvisory
        End Get
    End Property

    ''' <summary>
    ''' Each read clones the advisory selected at that moment, which after a Left read is the Left
    ''' track itself, and then computes afresh.
    ''' </summary>
    Public ReadOnly Property AlternateTrackLeftAdvisory() As Advisory
        Get
            If Not _regularAdvisorySaved Then
                _regularSelectedAdvisory = SelectedAdvisory.Clone()
                _regularAdvisorySaved = True
            End If
            ComputeAlteranteTrack(True)
            Return _alternateTrackLeftAdvisory
        End Get
    End Property

    Public ReadOnly Property AlternateTrackRightAdvisory() As Advisory
        Get
            If Not _regularAdvisorySaved Then
                _regularSelectedAdvisory = SelectedAdvisory.Clone()
                _regularAdvisorySaved = True
            End If
            ComputeAlteranteTrack(False)
            Return _alternateTrackRightAdvisory
        End Get
    End Property

    ''' <summary>
    ''' Utility function that compute alternate turns for the SelectedAdvisory
    ''' </summary>
    ''' <param name="left"></param>
    ''' <remarks></remarks>
    Private Sub ComputeAlteranteTrack(ByVal left As Boolean)
        ' Builds a left or right alternate: the selected advisory is cloned and reloaded, official
        ' forecasts 1 to 5 (1 to 7 when eight exist) take AvgErrorTrack entries 2 to 6 (2 to 8) on
        ' the chosen side, each moved forecast's wind radii are rebuilt from category and
        ' direction of travel, and the result becomes the selection after the shared arrays are
        ' refilled. index is the shared record number used for every Advisory1 write.
        Dim index As Short = CurrentStormThisRecord
        ' The shared AlternateTrackOn and AlternateTrack record which alternate is active;
        ' RestoreStandardAdvisoryAsSelection does not reset them.
        AlternateTrackOn = True
        ' The clone is reloaded and its missing wind ranges filled before any position is changed,
        ' so the original selection itself is never modified here.
        Dim altAdvisory As Advisory = SelectedAdvisory.Clone()
        altAdvisory.ReloadAdvisory()
        altAdvisory.ComputeMissingWindRanges()

        Dim CatRng34 As Short
        Dim CatRng50 As Short
        Dim CatRng64 As Short
        Dim tempForecast As StormForecast
        Dim previousForecast As StormForecast

        Dim idString As String

        If (left) Then
            AlternateTrack = AlternateTrackType.atErrorLeft
            idString = "_ALTleft"
            ' OfficialForecasts index k takes AvgErrorTrack(k + 1): index 1 gets entry 2, and so
            ' on up to index 5 with entry 6.
            altAdvisory.OfficialForecasts(1).LatLon.Lat = AvgErrorTrack(2).LatLeft
            altAdvisory.OfficialForecasts(1).LatLon.Lon = AvgErrorTrack(2).lonLeft
            altAdvisory.OfficialForecasts(2).LatLon.Lat = AvgErrorTrack(3).LatLeft
            altAdvisory.OfficialForecasts(2).LatLon.Lon = AvgErrorTrack(3).lonLeft
            altAdvisory.OfficialForecasts(3).LatLon.Lat = AvgErrorTrack(4).LatLeft
            altAdvisory.OfficialForecasts(3).LatLon.Lon = AvgErrorTrack(4).lonLeft
            altAdvisory.OfficialForecasts(4).LatLon.Lat = AvgErrorTrack(5).LatLeft
            altAdvisory.OfficialForecasts(4).LatLon.Lon = AvgErrorTrack(5).lonLeft
            altAdvisory.OfficialForecasts(5).LatLon.Lat = AvgErrorTrack(6).LatLeft
            altAdvisory.OfficialForecasts(5).LatLon.Lon = AvgErrorTrack(6).lonLeft
            ' Count > 7 means at least eight official forecasts, indexes 0 to 7; shorter
            ' advisories get only five moved positions.
            If altAdvisory.OfficialForecasts.Count > 7 Then
                altAdvisory.OfficialForecasts(6).LatLon.Lat = AvgErrorTrack(7).LatLeft
                altAdvisory.OfficialForecasts(6).LatLon.Lon = AvgErrorTrack(7).lonLeft
                altAdvisory.OfficialForecasts(7).LatLon.Lat = AvgErrorTrack(8).LatLeft
                altAdvisory.OfficialForecasts(7).LatLon.Lon = AvgErrorTrack(8).lonLeft
            End If

            ' Advisory1 gets all seven pairs, 12 to 120 hours, whatever the forecast count, from
            ' the same AvgErrorTrack entries.
            Advisory1(index).F12HrLat = AvgErrorTrack(2).LatLeft
            Advisory1(index).F12HrLon = AvgErrorTrack(2).lonLeft
            Advisory1(index).F24HrLat = AvgErrorTrack(3).LatLeft
            Advisory1(index).F24HrLon = AvgErrorTrack(3).lonLeft
            Advisory1(index).F36HrLat = AvgErrorTrack(4).LatLeft
            Advisory1(index).F36HrLon = AvgErrorTrack(4).lonLeft
            Advisory1(index).F48HrLat = AvgErrorTrack(5).LatLeft
            Advisory1(index).F48HrLon = AvgErrorTrack(5).lonLeft
            Advisory1(index).F72HrLat = AvgErrorTrack(6).LatLeft
            Advisory1(index).F72HrLon = AvgErrorTrack(6).lonLeft
            Advisory1(index).F96HrLat = AvgErrorTrack(7).LatLeft
            Advisory1(index).F96HrLon = AvgErrorTrack(7).lonLeft
            Advisory1(index).F120HrLat = AvgErrorTrack(8).LatLeft
            Advisory1(index).F120HrLon = AvgErrorTrack(8).lonLeft
        Else
            AlternateTrack = AlternateTrackType.atErrorRight
            idString = "_ALTright"
            altAdvisory.OfficialForecasts(1).LatLon.Lat = AvgErrorTrack(2).LatRight
            altAdvisory.OfficialForecasts(1).LatLon.Lon = AvgErrorTrack(2).lonRight
            altAdvisory.OfficialForecasts(2).LatLon.Lat = AvgErrorTrack(3).LatRight
            altAdvisory.OfficialForecasts(2).LatLon.Lon = AvgErrorTrack(3).lonRight
            altAdvisory.OfficialForecasts(3).LatLon.Lat = AvgErrorTrack(4).LatRight
            altAdvisory.OfficialForecasts(3).LatLon.Lon = AvgErrorTrack(4).lonRight
            altAdvisory.OfficialForecasts(4).LatLon.Lat = AvgErrorTrack(5).LatRight
            altAdvisory.OfficialForecasts(4).LatLon.Lon = AvgErrorTrack(5).lonRight
            altAdvisory.OfficialForecasts(5).LatLon.Lat = AvgErrorTrack(6).LatRight
            altAdvisory.OfficialForecasts(5).LatLon.Lon = AvgErrorTrack(6).lonRight
            If altAdvisory.OfficialForecasts.Count > 7 Then
                altAdvisory.OfficialForecasts(6).LatLon.Lat = AvgErrorTrack(7).LatRight
                altAdvisory.OfficialForecasts(6).LatLon.Lon = AvgErrorTrack(7).lonRight
                altAdvisory.OfficialForecasts(7).LatLon.Lat = AvgErrorTrack(8).LatRight
                altAdvisory.OfficialForecasts(7).LatLon.Lon = AvgErrorTrack(8).lonRight
            End If

            Advisory1(index).F12HrLat = AvgErrorTrack(2).LatRight
            Advisory1(index).F12HrLon = AvgErrorTrack(2).lonRight
            Advisory1(index).F24HrLat = AvgErrorTrack(3).LatRight
            Advisory1(index).F24HrLon = AvgErrorTrack(3).lonRight
            Advisory1(index).F36HrLat = AvgErrorTrack(4).LatRight
            Advisory1(index).F36HrLon = AvgErrorTrack(4).lonRight
            Advisory1(index).F48HrLat = AvgErrorTrack(5).LatRight
            Advisory1(index).F48HrLon = AvgErrorTrack(5).lonRight
            Advisory1(index).F72HrLat = AvgErrorTrack(6).LatRight
            Advisory1(index).F72HrLon = AvgErrorTrack(6).lonRight
            Advisory1(index).F96HrLat = AvgErrorTrack(7).LatRight
            Advisory1(index).F96HrLon = AvgErrorTrack(7).lonRight
            Advisory1(index).F120HrLat = AvgErrorTrack(8).LatRight
            Advisory1(index).F120HrLon = AvgErrorTrack(8).lonRight
        End If

        ' ReprocessAdvisory runs on the moved positions before the wind radii are rebuilt. The id
        ' then gains a suffix, so an AdvID of 12 gives "_12_ALTleft".
        altAdvisory.ReprocessAdvisory()
        altAdvisory.AdvisoryID = "_" & altAdvisory.AdvID & idString

        ' DirecFac has indexes 0 to 4; GetWindRanges writes 1 to 4, used below for north-east,
        ' south-east, south-west and north-west, and the array keeps the last factors between
        ' legs.
        Dim DirecFac(4) As Single

        For Each fp As StormForecast In altAdvisory.OfficialForecasts
            ' Each forecast with ForecastHour above 0 is sized from the leg between the previous
            ' forecast and itself; previousForecast is updated after the test, so an hour-0
            ' forecast only serves as a starting point.
            If CInt(fp.ForecastHour) > 0 Then
                GetWindRanges(previousForecast.LatLon.Lat, previousForecast.LatLon.Lon, fp.LatLon.Lat, fp.LatLon.Lon, DirecFac, NHCProduct.GetStormCategoryFromKnots(altAdvisory.MaxWindKts), CatRng34, CatRng50, CatRng64)

                tempForecast = fp

                ' Each radius is the category range times its quadrant factor, rounded by CInt.
                ' Example: category 3 at azimuth 45 gives factors 0.75, 1, 0.75 and 0.5, so the 34
                ' radii are 135, 180, 135 and 90. CInt rounds halves to even: 25 × 0.5 = 12.5
                ' gives 12, while 15 × 0.5 = 7.5 gives 8.
                tempForecast.WindForecast64Kt.NorthEast = CInt(CatRng64 * DirecFac(1))
                tempForecast.WindForecast64Kt.SouthEast = CInt(CatRng64 * DirecFac(2))
                tempForecast.WindForecast64Kt.SouthWest = CInt(CatRng64 * DirecFac(3))
                tempForecast.WindForecast64Kt.NorthWest = CInt(CatRng64 * DirecFac(4))

                tempForecast.WindForecast50Kt.NorthEast = CInt(CatRng50 * DirecFac(1))
                tempForecast.WindForecast50Kt.SouthEast = CInt(CatRng50 * DirecFac(2))
                tempForecast.WindForecast50Kt.SouthWest = CInt(CatRng50 * DirecFac(3))
                tempForecast.WindForecast50Kt.NorthWest = CInt(CatRng50 * DirecFac(4))

                tempForecast.WindForecast34Kt.NorthEast = CInt(CatRng34 * DirecFac(1))
                tempForecast.WindForecast34Kt.SouthEast = CInt(CatRng34 * DirecFac(2))
                tempForecast.WindForecast34Kt.SouthWest = CInt(CatRng34 * DirecFac(3))
                tempForecast.WindForecast34Kt.NorthWest = CInt(CatRng34 * DirecFac(4))

                tempForecast = Nothing
            End If
            previousForecast = fp
        Next

        ' GetWindLatLons runs on every entry of Forecasts after the radii change, before the
        ' compass values are copied out below.
        For Each w As StormForecast In altAdvisory.Forecasts
            w.GetWindLatLons()
        Next

        ' As in RestoreStandardAdvisoryAsSelection, ForecastedHours starts at index 1 and each
        ' Fcst array column j takes CompassPoint value j - 1.
        For i As Integer = 0 To altAdvisory.OfficialForecasts.Count - 1
            ForecastedHours(i + 1) = altAdvisory.OfficialForecasts(i).Hour
        Next

        For i As Integer = 0 To altAdvisory.Forecasts.Count - 1
            FcstLat(i) = altAdvisory.Forecasts(i).LatLon.Lat
            FcstLon(i) = altAdvisory.Forecasts(i).LatLon.Lon
            For j As Integer = 1 To 36

                Fcst34Kt(i, j) = Convert.ToInt16(altAdvisory.Forecasts(i).CompassPoint34k(j - 1))
                Fcst50Kt(i, j) = Convert.ToInt16(altAdvisory.Forecasts(i).CompassPoint50k(j - 1))
                Fcst64Kt(i, j) = Convert.ToInt16(altAdvisory.Forecasts(i).CompassPoint64k(j - 1))

            Next
        Next

        ' The result is cached in the field for its side and made the selection before the
        ' follow-up routines run.
        If left Then
            _alternateTrackLeftAdvisory = altAdvisory
            SelectedAdvisory = _alternateTrackLeftAdvisory
        Else
            _alternateTrackRightAdvisory = altAdvisory
            SelectedAdvisory = _alternateTrackRightAdvisory
        End If
        ' Same order as in RestoreStandardAdvisoryAsSelection, leaving ErrorEllipsePlus34 False at
        ' the end.
        ComputeStormSpeed()
        AkimaSplineTrack()
        AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
        DoAnalysisPlotAlternate()

        AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
        DoAnalysisPlotAlternate()

    End Sub

    ''' <summary>
    ''' Builds a track heading straight from the first forecast position toward the centre of the
    ''' selected county: one heading is computed, each official forecast leg keeps its original
    ''' speed and duration, and the positions are laid out along that heading. The clone holding
    ''' them then gets the same radius rebuild, array refill and selection as the left and right
    ''' tracks.
    ''' </summary>
    Private Sub ComputeAlternateDirectHit()
        Dim DistanceBetweenPoint As Single
        Dim DirectDist As Single
        Dim Latdif As Single
        Dim LatDif_Pass2 As Single
        Dim ATk34CatRng As Short
        Dim ATk50CatRng As Short
        Dim ATk64CatRng As Short
        Dim tempForecast As StormForecast
        Dim previousForecast As StormForecast
        Dim tempLatLon(8) As LatLon
        Dim LatRange As Single
        Dim CosAngle As Single
        Dim Angle As Single
        Dim CurrentDirection As Single
        Dim DF() As Single
        ReDim DF(36)
        Dim index As Short = CurrentStormThisRecord
        Dim NumPoints As Short
        Dim ThisForecastHour As Integer
        Dim HourlyDist As Short
        Dim LonRange As Single
        Dim LonRangeLimit As Short
        Dim DirectHit As Boolean
        Dim latSum As Single
        Dim lonSum As Single
        Dim countyLat As Single
        Dim countyLon As Single

        ' The county centre is the plain average of the first five edge coordinates of
        ' EdgeCoordsArray(SelectedCounty), indexes 0 to 4.
        For i As Short = 1 To 5
            latSum += EdgeCoordsArray(SelectedCounty).Lat(i - 1)
            lonSum += EdgeCoordsArray(SelectedCounty).Lon(i - 1)
        Next i

        countyLat = latSum / 5
        countyLon = lonSum / 5

        ' Both differences are measured from Forecasts(0), which is also the start of the new
        ' track.
        Latdif = countyLat - SelectedAdvisory.Forecasts(0).LatLon.Lat

        LonRange = countyLon - SelectedAdvisory.Forecasts(0).LatLon.Lon
        ' A zero longitude difference becomes 0.1 so the Atan division below never divides by
        ' zero.
        If LonRange = 0 Then LonRange = 0.1

        If LonRange < 0 Then LonRangeLimit = 270 Else LonRangeLimit = 90

        ' Heading in 10-degree sectors, using PI (3.1416). Atan gives -90 to 90 degrees, so a
        ' positive LonRange yields 0 to 180 and a negative one 180 to 360. Dividing by 10 and
        ' adding 18 (half a turn) then wrapping above 36 leaves CurrentDirection in 0 to 36, which
        ' keeps DF(CInt(CurrentDirection)) inside DF(0 To 36). Example: Latdif 0 with a positive
        ' LonRange gives 90, then 9, then 27.
        CurrentDirection = CSng(LonRangeLimit + (Math.Atan(Latdif / LonRange) * 180 / PI))
        CurrentDirection = CurrentDirection / 10
        CurrentDirection += 18
        If CurrentDirection > 36 Then
            CurrentDirection -= 36
        End If

        ' The county latitude is capped at the latitude of Forecasts(5) before it feeds the centre
        ' latitude below; the heading above already used the uncapped value.
        countyLat = Math.Min(countyLat, SelectedAdvisory.Forecasts(5).LatLon.Lat)

        Dim CenterLat As Single
        Dim LonValIncrement As Single
        Dim ThisLon As Single

        ' The midpoint latitude between the start and the county is passed to GetLonLatRatio, and
        ' the DF table below is built from LonToLatRatio as it stands after that call.
        CenterLat = (SelectedAdvisory.Forecasts(0).LatLon.Lat + countyLat) / 2
        GetLonLatRatio(CenterLat)

        ' DF scales the longitude step by heading sector: 1 at sectors 0, 18 and 36, rising
        ' linearly to 1 / LonToLatRatio at sectors 9 and 27. Example: a ratio of 0.8 gives an
        ' increment of 0.25 / 9, so DF(9) and DF(27) are 1.25 and DF(5) is about 1.139.
        LonValIncrement = ((1 / LonToLatRatio) - 1) / 9

        ' Sectors 0 and 36 are the same heading, 0 and 360 degrees, so both get 1, as does sector
        ' 18.
        DF(0) = 1
        DF(36) = 1
        DF(18) = 1

        ' Sectors 9 and 27, that is 90 and 270 degrees, are where the sine term of the longitude
        ' step is largest, so they get the full scaling.
        For i As Short = 1 To 9
            DF(i) = 1 + (i * LonValIncrement)
            DF(36 - i) = 1 + (i * LonValIncrement)
            DF(18 - i) = 1 + (i * LonValIncrement)
            DF(18 + i) = 1 + (i * LonValIncrement)
        Next

        ' tempLatLon(1) is the start; entries 2 to NumPoints are laid out leg by leg, each from
        ' the entry before it, and index 0 is not used.
        tempLatLon(1).Lat = SelectedAdvisory.Forecasts(0).LatLon.Lat
        tempLatLon(1).Lon = SelectedAdvisory.Forecasts(0).LatLon.Lon

        ' Without a five-day forecast only entries 2 to 6 are computed, and OfficialForecasts(6)
        ' and (7) do not exist.
        If Has5DayFcst Then
            NumPoints = 8
        Else
            NumPoints = 6
        End If

        For i As Short = 2 To NumPoints
            DirectHit = False
            ' Leg i runs from official forecast i - 2 to i - 1. The hour minus one indexes
            ' Forecasts, so the speed is read one entry before the official forecast hour, and
            ' ThisLon holds that StormSpeedKTS value.
            ThisForecastHour = SelectedAdvisory.OfficialForecasts(i - 1).Hour - 1
            ThisLon = SelectedAdvisory.Forecasts(ThisForecastHour).StormSpeedKTS
            ' HourlyDist is the leg length in hours and DistanceBetweenPoint is speed times hours:
            ' a speed of 10 over a 12-hour leg gives 120, which the division by 60 below turns
            ' into a 2-degree step.
            HourlyDist = SelectedAdvisory.OfficialForecasts(i - 1).Hour - SelectedAdvisory.OfficialForecasts(i - 2).Hour
            DistanceBetweenPoint = ThisLon * HourlyDist
            ' The loop runs at most twice: the first pass lays out the point and measures how far
            ' it actually went per hour, the distance is rescaled so the second pass's step
            ' matches the speed, and DirectHit then ends the loop after that second pass.
            Do
                ' CurrentDirection × 10 turns the sector back into degrees, and RADIANFACTOR converts
                ' degrees to radians. Longitude is reduced as the sine grows. Negative results are
                ' clamped to 0, as is latitude below.
                tempLatLon(i).Lon = CSng(tempLatLon(i - 1).Lon - (Math.Sin(CurrentDirection * 10 * RADIANFACTOR) * (DistanceBetweenPoint / 60)) * DF(CInt(CurrentDirection)))
                If tempLatLon(i).Lon < 0 Then tempLatLon(i).Lon = 0
                tempLatLon(i).Lat = CSng(tempLatLon(i - 1).Lat + (Math.Cos(CurrentDirection * 10 * RADIANFACTOR) * (DistanceBetweenPoint / 60)))
                If tempLatLon(i).Lat < 0 Then tempLatLon(i).Lat = 0

                If DirectHit Then Exit Do
                ' Measures the first-pass step: the longitude change is scaled by LonToLatRatio
                ' into latitude-sized units, and LatRange / cos(atan(LatDif_Pass2 / LatRange))
                ' equals the straight-line length, which times 60 and divided by the hours gives a
                ' per-hour rate.
                LatDif_Pass2 = Math.Abs(tempLatLon(i - 1).Lat - tempLatLon(i).Lat)
                LatRange = Math.Abs(tempLatLon(i - 1).Lon - tempLatLon(i).Lon) * LonToLatRatio
                ' A zero longitude change becomes 0.0001 so the Atan argument stays finite.
                If LatRange = 0 Then LatRange = 0.0001
                Angle = CSng(Math.Atan(LatDif_Pass2 / LatRange))
                CosAngle = CSng(Math.Cos(Angle))
                ' If the cosine is 0, DirectDist keeps the value it had from the previous leg.
                If CosAngle <> 0 Then
                    DirectDist = LatRange / CosAngle * 60
                End If
                DirectDist = DirectDist / HourlyDist
                ' A speed of 0 ends after the first pass, which left the point at the previous
                ' position because the distance was 0.
                If ThisLon = 0 Then Exit Do
                ' Example: if the first pass covered 12 per hour for a speed of 10, the distance
                ' is multiplied by 10 / 12 before the second pass.
                DistanceBetweenPoint = DistanceBetweenPoint * (ThisLon / DirectDist)
                DirectHit = True
            Loop
        Next i

        ' The clone is taken from the current selection, then reloaded and filled before the
        ' computed positions replace its official forecasts; its id carries the county, so AdvID
        ' 12 with SelectedCounty 3 gives "_12_ALTDirectHit 3".
        _directHitAdvisory = SelectedAdvisory.Clone()
        _directHitAdvisory.ReloadAdvisory()
        _directHitAdvisory.ComputeMissingWindRanges()
        _directHitAdvisory.AdvisoryID = "_" & _directHitAdvisory.AdvID & "_ALTDirectHit " & SelectedCounty

        ' tempLatLon(k + 1) goes to OfficialForecasts(k), the same one-step shift the left and
        ' right tracks use with AvgErrorTrack.
        _directHitAdvisory.OfficialForecasts(1).LatLon.Lat = tempLatLon(2).Lat
        _directHitAdvisory.OfficialForecasts(1).LatLon.Lon = tempLatLon(2).Lon
        _directHitAdvisory.OfficialForecasts(2).LatLon.Lat = tempLatLon(3).Lat
        _directHitAdvisory.OfficialForecasts(2).LatLon.Lon = tempLatLon(3).Lon
        _directHitAdvisory.OfficialForecasts(3).LatLon.Lat = tempLatLon(4).Lat
        _directHitAdvisory.OfficialForecasts(3).LatLon.Lon = tempLatLon(4).Lon
        _directHitAdvisory.OfficialForecasts(4).LatLon.Lat = tempLatLon(5).Lat
        _directHitAdvisory.OfficialForecasts(4).LatLon.Lon = tempLatLon(5).Lon
        _directHitAdvisory.OfficialForecasts(5).LatLon.Lat = tempLatLon(6).Lat
        _directHitAdvisory.OfficialForecasts(5).LatLon.Lon = tempLatLon(6).Lon
        If _directHitAdvisory.OfficialForecasts.Count > 7 Then
            _directHitAdvisory.OfficialForecasts(6).LatLon.Lat = tempLatLon(7).Lat
            _directHitAdvisory.OfficialForecasts(6).LatLon.Lon = tempLatLon(7).Lon
            _directHitAdvisory.OfficialForecasts(7).LatLon.Lat = tempLatLon(8).Lat
            _directHitAdvisory.OfficialForecasts(7).LatLon.Lon = tempLatLon(8).Lon
        End If

        ' All seven Advisory1 pairs are written; without a five-day forecast, entries 7 and 8 are
        ' not computed by the loop above.
        Advisory1(index).F12HrLat = tempLatLon(2).Lat
        Advisory1(index).F12HrLon = tempLatLon(2).Lon
        Advisory1(index).F24HrLat = tempLatLon(3).Lat
        Advisory1(index).F24HrLon = tempLatLon(3).Lon
        Advisory1(index).F36HrLat = tempLatLon(4).Lat
        Advisory1(index).F36HrLon = tempLatLon(4).Lon
        Advisory1(index).F48HrLat = tempLatLon(5).Lat
        Advisory1(index).F48HrLon = tempLatLon(5).Lon
        Advisory1(index).F72HrLat = tempLatLon(6).Lat
        Advisory1(index).F72HrLon = tempLatLon(6).Lon
        Advisory1(index).F96HrLat = tempLatLon(7).Lat
        Advisory1(index).F96HrLon = tempLatLon(7).Lon
        Advisory1(index).F120HrLat = tempLatLon(8).Lat
        Advisory1(index).F120HrLon = tempLatLon(8).Lon

        ' From here the rebuild matches ComputeAlteranteTrack: reprocess, resize radii leg by leg,
        ' refresh compass points, copy to the shared arrays, select, then run the follow-up
        ' routines.
        _directHitAdvisory.ReprocessAdvisory()

        Dim DirecFac(4) As Single

        For Each fp As StormForecast In _directHitAdvisory.OfficialForecasts
            If CInt(fp.ForecastHour) > 0 Then
                GetWindRanges(previousForecast.LatLon.Lat, previousForecast.LatLon.Lon, fp.LatLon.Lat, fp.LatLon.Lon, DirecFac, NHCProduct.GetStormCategoryFromKnots(_directHitAdvisory.MaxWindKts), ATk34CatRng, ATk50CatRng, ATk64CatRng)

                tempForecast = fp

                tempForecast.WindForecast64Kt.NorthEast = CInt(CDbl(ATk64CatRng * DirecFac(1)))
                tempForecast.WindForecast64Kt.SouthEast = CInt(ATk64CatRng * DirecFac(2))
                tempForecast.WindForecast64Kt.SouthWest = CInt(ATk64CatRng * DirecFac(3))
                tempForecast.WindForecast64Kt.NorthWest = CInt(ATk64CatRng * DirecFac(4))

                tempForecast.WindForecast50Kt.NorthEast = CInt(ATk50CatRng * DirecFac(1))
                tempForecast.WindForecast50Kt.SouthEast = CInt(ATk50CatRng * DirecFac(2))
                tempForecast.WindForecast50Kt.SouthWest = CInt(ATk50CatRng * DirecFac(3))
                tempForecast.WindForecast50Kt.NorthWest = CInt(ATk50CatRng * DirecFac(4))

                tempForecast.WindForecast34Kt.NorthEast = CInt(ATk34CatRng * DirecFac(1))
                tempForecast.WindForecast34Kt.SouthEast = CInt(ATk34CatRng * DirecFac(2))
                tempForecast.WindForecast34Kt.SouthWest = CInt(ATk34CatRng * DirecFac(3))
                tempForecast.WindForecast34Kt.NorthWest = CInt(ATk34CatRng * DirecFac(4))

                tempForecast = Nothing
            End If
            previousForecast = fp
        Next

        For Each w As StormForecast In _directHitAdvisory.Forecasts
            w.GetWindLatLons()
        Next

        For i As Integer = 0 To _directHitAdvisory.OfficialForecasts.Count - 1
            ForecastedHours(i + 1) = _directHitAdvisory.OfficialForecasts(i).Hour
        Next

        For i As Integer = 0 To _directHitAdvisory.Forecasts.Count - 1
            FcstLat(i) = _directHitAdvisory.Forecasts(i).LatLon.Lat
            FcstLon(i) = _directHitAdvisory.Forecasts(i).LatLon.Lon
            For j As Integer = 1 To 36

                Fcst34Kt(i, j) = Convert.ToInt16(_directHitAdvisory.Forecasts(i).CompassPoint34k(j - 1))
                Fcst50Kt(i, j) = Convert.ToInt16(_directHitAdvisory.Forecasts(i).CompassPoint50k(j - 1))
                Fcst64Kt(i, j) = Convert.ToInt16(_directHitAdvisory.Forecasts(i).CompassPoint64k(j - 1))

            Next
        Next

        ' The direct-hit advisory is selected only after every shared array has been filled from
        ' it.
        SelectedAdvisory = _directHitAdvisory
        ComputeStormSpeed()
        AkimaSplineTrack()
        AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
        DoAnalysisPlotAlternate()

        AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
        DoAnalysisPlotAlternate()

    End Sub

    ''' <summary>
    ''' Picks four quadrant factors from the azimuth of travel between two points and three range
    ''' values from the category. DirecFac is written in place: an array is a reference, so the
    ''' caller's array changes even though it is passed ByVal. An azimuth or category outside the
    ''' cases leaves the previous factors or ranges untouched.
    ''' </summary>
    Private Sub GetWindRanges(ByVal Lat1 As Single, ByVal Lon1 As Single, ByVal Lat2 As Single, ByVal Lon2 As Single, ByVal DirecFac() As Single, ByVal ThisCat As Short, ByRef CatRng34 As Short, ByRef CatRng50 As Short, ByRef CatRng64 As Short)
        Dim StormAzimuth As Short
        Dim Direction As String = ""

        ' StormAzimuth, filled by ComputeAzimuth for the leg from (Lat1, Lon1) to (Lat2, Lon2),
        ' picks the table below. The factor 1 goes to south-east for 0 to 90, south-west for 91 to
        ' 179, north-west for 180 to 240 and north-east for 241 to 359, with 0.5 on the opposite
        ' quadrant and 0.75 on the two beside it.
        ComputeAzimuth(Lat1, Lon1, Lat2, Lon2, StormAzimuth, Direction)

        Select Case StormAzimuth

            'The actual readings of the azimuth angles were at the center
            'of the 10 unit increments this program uses to build the wind
            'circles.  To better reflect the movement in each quadrant of
            'the circle, a slightly different approach was used for azimuths
            'between 0 and 359.  The three values were rounded off to 1, .5,
            'and .1 to reflect the fact that the area of most destruction is
            'is ahead of the eye in the forward quadrants (0-179) and to the
            'rear of the eye in the rearward quadrants (180-359).

            Case 0 To 90

                'these degree factors are used to adjust the wind
                'threshold values given in the advisory to reflect
                'the relative magnitude of the winds in the four
                'quadrants of the storm.

                DirecFac(1) = 0.75
                DirecFac(2) = 1
                DirecFac(3) = 0.75
                DirecFac(4) = 0.5

            Case 91 To 179

                DirecFac(1) = 0.5
                DirecFac(2) = 0.75
                DirecFac(3) = 1
                DirecFac(4) = 0.75

            Case 180 To 240

                DirecFac(1) = 0.75
                DirecFac(2) = 0.5
                DirecFac(3) = 0.75
                DirecFac(4) = 1

            Case 241 To 359

                DirecFac(1) = 1
                DirecFac(2) = 0.75
                DirecFac(3) = 0.5
                DirecFac(4) = 0.75

        End Select

        'Store the values for the longest wind threshold distances
        'in each quadrant.  The change in distances between each
        'wind threshold was used to create the threshold shapes.
        'These values were provided by NHC.

        Select Case ThisCat

            ' Category 0 has a 64 range of 0, so every 64 radius of a category-0 leg is 0; each
            ' step up widens all three ranges, up to 225, 120 and 50 at category 5.
            Case 0

                CatRng34 = 60
                CatRng50 = 30
                CatRng64 = 0

            Case 1

                CatRng34 = 100
                CatRng50 = 50
                CatRng64 = 15

            Case 2

                CatRng34 = 150
                CatRng50 = 75
                CatRng64 = 25

            Case 3

                CatRng34 = 180
                CatRng50 = 90
                CatRng64 = 30

            Case 4

                CatRng34 = 200
                CatRng50 = 100
                CatRng64 = 40

            Case 5

                CatRng34 = 225
                CatRng50 = 120
                CatRng64 = 50

        End Select

    End Sub

#End Region

#Region " IStormRenderHelper Implementation "

    ''' <summary>
    ''' Set only by the two constructors that take a render helper; the other constructors leave it
    ''' Nothing, and every forwarding method below then throws NullReferenceException.
    ''' </summary>
    Dim _renderHelper As IStormRenderHelper
    ''' <summary>
    ''' Set only by the constructor that also takes a storm file path.
    ''' </summary>
    Dim _stormList As StormCollection

    ''' <summary>
    ''' Friend access exposes the held helper to the rest of the assembly but not outside it.
    ''' </summary>
    Friend ReadOnly Property RenderHelper() As IStormRenderHelper
        Get
            Return _renderHelper
        End Get
    End Property

    Public ReadOnly Property StormList() As StormCollection
        Get
            Return _stormList
        End Get
    End Property

    Public Sub InitializeMap() Implements IStormRenderHelper.InitializeMap
        'Nothing to do because this was done already.
    End Sub

    ''' <summary>
    ''' Like every method in this region apart from InitializeMap, this forwards its call unchanged,
    ''' with the same arguments, to the held helper.
    ''' </summary>
    Public Sub HideAllAnnotateText() Implements IStormRenderHelper.HideAllAnnotateText
        _renderHelper.HideAllAnnotateText()
    End Sub

    Public Sub HideClosestAnnotation(ByVal theAnnos As AnnotationCollection) Implements IStormRenderHelper.HideClosestAnnotation
        _renderHelper.HideClosestAnnotation(theAnnos)
    End Sub

    Public Sub HideAllStormFeatures() Implements IStormRenderHelper.HideAllStormFeatures
        _renderHelper.HideAllStormFeatures()
    End Sub

    Public Sub HideAllStormFeatures(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.HideAllStormFeatures
        _renderHelper.HideAllStormFeatures(theAdvisory)
    End Sub

    Public Sub HideLegends(ByVal theAdvosory As Advisory) Implements IStormRenderHelper.HideLegends
        _renderHelper.HideLegends(theAdvosory)
    End Sub

    Public Sub HideStatesBoarder() Implements IStormRenderHelper.HideStatesBoarder
        _renderHelper.HideStatesBoarder()
    End Sub

    Public Sub HideStormInfoBox(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.HideStormInfoBox
        _renderHelper.HideStormInfoBox(theAdvisory)
    End Sub

    Public Sub ShowActualTrack(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowActualTrack
        _renderHelper.ShowActualTrack(theAdvisory)
    End Sub

    Public Sub ShowAdvisoryOverlays(ByVal theAdvisory As Advisory, ByVal howMany As Integer) Implements IStormRenderHelper.ShowAdvisoryOverlays
        _renderHelper.ShowAdvisoryOverlays(theAdvisory, howMany)
    End Sub

    Public Sub ShowAlternativeTrack(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowAlternativeTrack
        _renderHelper.ShowAlternativeTrack(theAdvisory)
    End Sub

    Public Sub ShowAnnotateText(ByVal theAnnos As AnnotationCollection) Implements IStormRenderHelper.ShowAnnotateText
        _renderHelper.ShowAnnotateText(theAnnos)
    End Sub

    Public Sub ShowCityNames() Implements IStormRenderHelper.ShowCityNames
        _renderHelper.ShowCityNames()
    End Sub

    Public Sub ShowCountryBoarders() Implements IStormRenderHelper.ShowCountryBoarders
        _renderHelper.ShowCountryBoarders()
    End Sub

    Public Sub ShowCountyBoarders() Implements IStormRenderHelper.ShowCountyBoarders
        _renderHelper.ShowCountyBoarders()
    End Sub

    Public Sub ShowDecisionArc(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowDecisionArc
        _renderHelper.ShowDecisionArc(theAdvisory)
    End Sub

    Public Sub ShowPreviousTrackLabels(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowPreviousTrackLabels
        _renderHelper.ShowPreviousTrackLabels(theAdvisory)
    End Sub

    Public Sub ShowErrorCone(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowErrorCone
        _renderHelper.ShowErrorCone(theAdvisory)
    End Sub

    Public Sub ShowErrorCone34k(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowErrorCone34k
        _renderHelper.ShowErrorCone34k(theAdvisory)
    End Sub

    Public Sub ShowFloods(ByVal theFloods As Floods, ByVal refresh As Boolean, ByVal archive As Boolean) Implements IStormRenderHelper.ShowFloods
        _renderHelper.ShowFloods(theFloods, refresh, archive)
    End Sub

    Public Sub ShowForecastInfoLabels(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowForecastInfoLabels
        _renderHelper.ShowForecastInfoLabels(theAdvisory)
    End Sub

    Public Sub ShowForecastTrack(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowForecastTrack
        _renderHelper.ShowForecastTrack(theAdvisory)
    End Sub

    Public Sub ShowInactiveTrack(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowInactiveTrack
        _renderHelper.ShowInactiveTrack(theAdvisory)
    End Sub

    Public Sub ShowLegends(ByVal theAdvisory As Advisory, ByVal activeStorm As Boolean) Implements IStormRenderHelper.ShowLegends
        _renderHelper.ShowLegends(theAdvisory, activeStorm)
    End Sub

    Public Sub ShowPreviousTrack(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowPreviousTrack
        _renderHelper.ShowPreviousTrack(theAdvisory)
    End Sub

    Public Sub ShowRain(ByVal theRain As Rain, ByVal current As Boolean, ByVal refresh As Boolean) Implements IStormRenderHelper.ShowRain
        _renderHelper.ShowRain(theRain, current, refresh)
    End Sub

    Public Sub ShowRangeMarks(ByVal rangeMarkCenter As RangeMark) Implements IStormRenderHelper.ShowRangeMarks
        _renderHelper.ShowRangeMarks(rangeMarkCenter)
    End Sub

    Public Sub ShowRiverGages(ByVal theGages As RiverGageCollection, ByVal refresh As Boolean, ByVal archive As Boolean) Implements IStormRenderHelper.ShowRiverGages
        _renderHelper.ShowRiverGages(theGages, refresh, archive)
    End Sub

    Public Sub ShowStatesBoarder() Implements IStormRenderHelper.ShowStatesBoarder
        _renderHelper.ShowStatesBoarder()
    End Sub

    Public Sub ShowStormCenter(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowStormCenter
        _renderHelper.ShowStormCenter(theAdvisory)
    End Sub

    Public Sub ShowStormInfoBox(ByVal theAdvisory As Advisory, ByVal mapSets As MapSettings) Implements IStormRenderHelper.ShowStormInfoBox
        _renderHelper.ShowStormInfoBox(theAdvisory, mapSets)
    End Sub

    Public Sub ShowStormLabel(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowStormLabel
        _renderHelper.ShowStormLabel(theAdvisory)
    End Sub

    Public Sub ShowTides(ByVal archive As Boolean) Implements IStormRenderHelper.ShowTides
        _renderHelper.ShowTides(archive)
    End Sub

    Public Sub ShowWarnings(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowWarnings
        _renderHelper.ShowWarnings(theAdvisory)
    End Sub

    Public Sub ShowWarningsFlags(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowWarningsFlags
        _renderHelper.ShowWarningsFlags(theAdvisory)
    End Sub

    Public Sub ShowWindProbabilityLocations(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowWindProbabilityLocations
        _renderHelper.ShowWindProbabilityLocations(theAdvisory)
    End Sub

    Public Sub ShowWindProjections(ByVal speed As NHCProduct.WindStrenghKts) Implements IStormRenderHelper.ShowWindProjections
        _renderHelper.ShowWindProjections(speed)
    End Sub

    Public Sub ShowWindProjections(ByVal speed As NHCProduct.WindStrenghKts, ByVal probsFile As String) Implements IStormRenderHelper.ShowWindProjections
        _renderHelper.ShowWindProjections(speed, probsFile)
    End Sub

    Public Sub ShowWindRings(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowWindRings
        _renderHelper.ShowWindRings(theAdvisory)
    End Sub

    Public Sub ShowWindSwath(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ShowWindSwath
        _renderHelper.ShowWindSwath(theAdvisory)
    End Sub

    Public Sub ShowWindTags(ByVal theAdvisory As Advisory, ByVal theTags As WindTagCollection) Implements IStormRenderHelper.ShowWindTags
        _renderHelper.ShowWindTags(theAdvisory, theTags)
    End Sub

    Public Sub MoveClosestTextToHere(ByVal theAnnos As AnnotationCollection) Implements IStormRenderHelper.MoveClosestTextToHere
        _renderHelper.MoveClosestTextToHere(theAnnos)
    End Sub

    ''' <summary>
    ''' Passes the given storm through, which need not be this one.
    ''' </summary>
    Public Sub MoveToNearestAdvisory(ByVal theStorm As Storm) Implements IStormRenderHelper.MoveToNearestAdvisory
        _renderHelper.MoveToNearestAdvisory(theStorm)

    End Sub

    Public Sub MoveToNearestHourlyForecast(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.MoveToNearestHourlyForecast
        _renderHelper.MoveToNearestHourlyForecast(theAdvisory)
    End Sub

    Public Sub MoveStormInfoBox(ByVal x As Integer, ByVal y As Integer) Implements IStormRenderHelper.MoveStormInfoBox
        _renderHelper.MoveStormInfoBox(x, y)
    End Sub

    Public Sub ReDrawBoarders() Implements IStormRenderHelper.ReDrawBoarders
        _renderHelper.ReDrawBoarders()
    End Sub

    Public Sub ReDrawGages(ByVal theFloods As Floods, ByVal refreshFloods As Boolean, ByVal theRain As Rain, ByVal currentRain As Boolean, ByVal refreshRain As Boolean, ByVal windSpeed As NHCProduct.WindStrenghKts, ByVal probsFile As String, ByVal activeMap As Boolean, ByVal theAdvisory As Advisory, ByVal windTags As WindTagCollection, ByVal _theRiverGages As RiverGageCollection, ByVal refreshRiverGages As Boolean) Implements IStormRenderHelper.ReDrawGages
        _renderHelper.ReDrawGages(theFloods, refreshFloods, theRain, currentRain, refreshRain, windSpeed, probsFile, activeMap, theAdvisory, windTags, _theRiverGages, refreshRiverGages)
    End Sub

    Public Sub ReDrawStormPolygons(ByVal theAdvisory As Advisory, ByVal windTags As WindTagCollection, ByVal rangeMarkSpot As RangeMark, ByVal windSpeed As NHCProduct.WindStrenghKts, ByVal probsFile As String) Implements IStormRenderHelper.ReDrawStormPolygons
        _renderHelper.ReDrawStormPolygons(theAdvisory, windTags, rangeMarkSpot, windSpeed, probsFile)
    End Sub

    Public Sub ReDrawStormTracks(ByVal theAdvisory As Advisory) Implements IStormRenderHelper.ReDrawStormTracks
        _renderHelper.ReDrawStormTracks(theAdvisory)
    End Sub

    Public Sub RemoveStormLayers(ByVal theStorm As Storm) Implements IStormRenderHelper.RemoveStormLayers
        _renderHelper.RemoveStormLayers(theStorm)
    End Sub

#End Region

#Region "Advisories Properties that the old MAIN.BAS had to kept track of"

    ''' <summary>
    ''' Plain per-storm switches: the setters only store the value and trigger no drawing, so any
    ''' re-render after a change is up to the caller.
    ''' </summary>
    Private _displayArchivedRiverGages As Boolean '
    Private _displayArchivedTides As Boolean '
    Private _displayArchivedWindProbs As Boolean '
    Private _displayErrorCone As Boolean '
    Private _displayErrorCone34k As Boolean '
    Private _displayFloods As Boolean '
    Private _displayForecastInfoLabels As Boolean '
    Private _displayRain As Boolean = False '
    Private _displayRiverGages As Boolean '
    Private _displayStormInfoBox As Boolean '
    Private _displayWatchesWarnings As Boolean '
    Private _displayWindProbabilities As Boolean '
    Private _displayWindRings As Boolean '
    Private _displayWindSwath As Boolean '
    Private _displayTides As Boolean '
    Public Property DisplayArchivedRiverGages() As Boolean
        Get
            Return _displayArchivedRiverGages
        End Get
        Set(ByVal value As Boolean)
            _displayArchivedRiverGages = value
        End Set
    End Property

    Public Property DisplayArchivedTides() As Boolean
        Get
            Return _displayArchivedTides
        End Get
        Set(ByVal value As Boolean)
            _displayArchivedTides = value
        End Set
    End Property

    Public Property DisplayArchivedWindProbs() As Boolean
        Get
            Return _displayArchivedWindProbs
        End Get
        Set(ByVal value As Boolean)
            _displayArchivedWindProbs = value
        End Set
    End Property

    Public Property DisplayErrorCone() As Boolean
        Get
            Return _displayErrorCone
        End Get
        Set(ByVal value As Boolean)
            _displayErrorCone = value
        End Set
    End Property

    Public Property DisplayErrorCone34k() As Boolean
        Get
            Return _displayErrorCone34k
        End Get
        Set(ByVal value As Boolean)
            _displayErrorCone34k = value
        End Set
    End Property

    Public Property DisplayFloods() As Boolean
        Get
            Return _displayFloods
        End Get
        Set(ByVal value As Boolean)
            _displayFloods = value
        End Set
    End Property

    Public Property DisplayForecastInfoLabels() As Boolean
        Get
            Return _displayForecastInfoLabels
        End Get
        Set(ByVal value As Boolean)
            _displayForecastInfoLabels = value
        End Set
    End Property

    Public Property DisplayRain() As Boolean
        Get
            Return _displayRain
        End Get
        Set(ByVal value As Boolean)
            _displayRain = value
        End Set
    End Property

    Public Property DisplayRiverGages() As Boolean
        Get
            Return _displayRiverGages
        End Get
        Set(ByVal value As Boolean)
            _displayRiverGages = value
        End Set
    End Property

    Public Property DisplayStormInfoBox() As Boolean
        Get
            Return _displayStormInfoBox
        End Get
        Set(ByVal value As Boolean)
            _displayStormInfoBox = value
        End Set
    End Property

    Public Property DisplayWatchesWarnings() As Boolean
        Get
            Return _displayWatchesWarnings
        End Get
        Set(ByVal value As Boolean)
            _displayWatchesWarnings = value
        End Set
    End Property

    Public Property DisplayWindProbabilities() As Boolean
        Get
            Return _displayWindProbabilities
        End Get
        Set(ByVal value As Boolean)
            _displayWindProbabilities = value
        End Set
    End Property

    Public Property DisplayWindRings() As Boolean
        Get
            Return _displayWindRings
        End Get
        Set(ByVal value As Boolean)
            _displayWindRings = value
        End Set
    End Property

    Public Property DisplayWindSwath() As Boolean
        Get
            Return _displayWindSwath
        End Get
        Set(ByVal value As Boolean)
            _displayWindSwath = value
        End Set
    End Property

    Public Property DisplayTides() As Boolean
        Get
            Return _displayTides
        End Get
        Set(ByVal value As Boolean)
            _displayTides = value
        End Set
    End Property

#End Region

End Class
