' Keeps a typed list of river gages. It first builds each gage from the keyword lines of every
' .rvr file in the rivers directory, then merges readings from a .riv data file into those gages
' by ID. The readings set each gage's flood condition, trend, observed-only flag and rain values.
' The archive constructor loads a given .riv file and keeps its path for RefreshRiverGageData.
' Otherwise, GetLatestRiverGageData fetches latest.riv when it is missing or more than an hour
' old, then loads it.
Imports System.Windows
Imports System.IO
Imports Ellaza.A_PublicSubs

Public Class RiverGageCollection
    Inherits System.Collections.CollectionBase
    ''' <summary>
    ''' Path given to the archive constructor; it stays empty when the default constructor is used,
    ''' and RefreshRiverGageData passes it on as is.
    ''' </summary>
    Private _archivedFile As String = String.Empty

    Private _gagesOn As Boolean
    Private _archivedData As Boolean = False

    Property GagesOn() As Boolean
        Get
            Return _gagesOn
        End Get
        Set(value As Boolean)
            _gagesOn = value
        End Set
    End Property

    ''' <summary>
    ''' Loads only the gage definitions; readings arrive later through GetLatestRiverGageData or
    ''' LoadRiverGageData.
    ''' </summary>
    Public Sub New()
        _archivedData = False
        Call LoadRiverGages()

    End Sub

    ''' <summary>
    ''' Definitions must be loaded before readings, because LoadRiverGageData matches each record to
    ''' an existing gage by ID; the path is stored even when the file does not exist.
    ''' </summary>
    Public Sub New(riverGageFile As String)
        _archivedData = True
        Call LoadRiverGages()
        If System.IO.File.Exists(riverGageFile) Then LoadRiverGageData(riverGageFile)
        _archivedFile = riverGageFile

    End Sub
    ReadOnly Property ArchivedData() As Boolean
        Get
            Return _archivedData
        End Get
    End Property
    ''' <summary>
    ''' The stored object is cast back to RiverGageData, so anything else put into List raises
    ''' InvalidCastException on read.
    ''' </summary>
    Default Property Item(index As Integer) As RiverGageData
        Get
            Return DirectCast(Me.List(index), RiverGageData)
        End Get
        Set(value As RiverGageData)
            Me.List(index) = value
        End Set
    End Property
    Public Function Add(value As RiverGageData) As Integer
        Return (Me.List.Add(value))
    End Function
    Public Function IndexOf(value As RiverGageData) As Integer
        Return (Me.List.IndexOf(value))
    End Function
    Public Sub Insert(index As Integer, value As RiverGageData)
        Me.List.Insert(index, value)
    End Sub
    Public Sub Remove(value As RiverGageData)
        Me.List.Remove(value)
    End Sub
    Public Function Contains(value As RiverGageData) As Boolean
        Return (Me.List.Contains(value))
    End Function

    ''' <summary>
    ''' Returns the first gage whose ID matches after trimming and lowercasing both sides, so " ab12
    ''' " finds "AB12"; returns Nothing when there is no match.
    ''' </summary>
    Function ContainsID(ID As String) As RiverGageData
        For Each Me_river In Me.List
            If DirectCast(Me_river, RiverGageData).GageID.Trim.ToLower = ID.Trim.ToLower Then Return DirectCast(Me_river, RiverGageData)
        Next
        Return Nothing
    End Function

    Public Sub Clear()
        Me.List.Clear()
    End Sub

    ''' <summary>
    ''' Each .rvr file starts with a number line and a state code line, followed by keyword lines; a
    ''' gage is added to the list when the next nwsid line starts a new one, the last one after all files.
    ''' </summary>
    Public Sub LoadRiverGages()
        Dim oneLine() As String
        Dim lineTrim As String, temp As String
        Dim latitude As Decimal, longitude As Decimal
        Dim river As RiverGageData = Nothing
        Dim numberImpact As Integer
        Dim State As String
        Try

            ' The river variable carries over between files, so the last gage of one file is only
            ' added when the next file's first nwsid line appears.
            For Each rfile In Directory.GetFiles(Folders.RiversDirectory)
                If rfile.EndsWith(".rvr") Then
                    Using Rstream = New StreamReader(rfile)

                        ' The text line is converted to Integer; a non-numeric first line throws
                        ' and ends loading through the Catch below.
                        numberImpact = Rstream.ReadLine
                        State = Rstream.ReadLine
                        While Not Rstream.EndOfStream
                            ' Splitting on a single space means repeated spaces give empty tokens,
                            ' so "loc  X" yields an empty oneLine(1).
                            oneLine = Rstream.ReadLine.Trim.Split(" ")
                            ' A keyword line before any nwsid line finds river as Nothing, throws,
                            ' and stops the load in the Catch.
                            Select Case oneLine(0).Trim.ToLower
                                Case "nwsid"
                                    If river IsNot Nothing Then
                                        Me.List.Add(river)
                                    End If
                                    river = New RiverGageData()
                                    river.StateID = State.Trim.ToUpper
                                    river.GageID = oneLine(1)
                                Case "loc"
                                    river.Location = oneLine(1)
                                Case "lats"
                                    ' 9999 marks latitude as not yet found: the first numeric
                                    ' token becomes latitude and the second becomes longitude, so
                                    ' "lats 38.5 90.2" gives (38.5, -90.2). If there is only one
                                    ' number, longitude keeps the value from the previous gage.
                                    latitude = 9999
                                    For Each temp In oneLine
                                        If IsNumeric(temp) Then
                                            If latitude = 9999 Then
                                                latitude = CDec(temp)
                                            Else
                                                longitude = CDec(temp)
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    river.GageLatLon = New LatLonPoint(Convert.ToSingle(latitude), Convert.ToSingle(-longitude))
                                Case "fs"
                                    If IsNumeric(oneLine(1)) Then river.FloodStage = CDec(oneLine(1))
                                Case "msl"
                                    river.MSL = CDec(oneLine(1))
                                Case "100yr"
                                    If oneLine.Length > 1 Then
                                        If IsNumeric(oneLine(1)) Then river.YR100 = CInt(oneLine(1))
                                    End If
                                Case "fcsts"
                                    ' Only the word "routine" sets Forecasts; any other word
                                    ' clears it.
                                    river.Forecasts = oneLine(1).Trim.ToLower = "routine"
                                ' The keyword must be followed by three tokens; a shorter line
                                ' throws an index error and ends the load.
                                Case "cats"
                                    If IsNumeric(oneLine(1)) Then river.FloodCategoryLightFeet = CInt(oneLine(1))
                                    If IsNumeric(oneLine(2)) Then river.FloodCategoryModerateFeet = CInt(oneLine(2))
                                    If IsNumeric(oneLine(3)) Then river.FloodCategoryMajorFeet = CInt(oneLine(3))
                                ' The count gives how many following raw lines belong to the list;
                                ' those lines are read directly and never checked as keywords.
                                Case "impacts"
                                    For j = 1 To CInt(oneLine(1))
                                        temp = Rstream.ReadLine
                                        river.Impacts.Add(temp)
                                    Next
                                Case "crests"
                                    For j = 1 To CInt(oneLine(1))
                                        temp = Rstream.ReadLine
                                        river.Crests.Add(temp)
                                    Next
                                Case "low"
                                    ' For this keyword the count is taken from the last token on
                                    ' the line, not from the second.
                                    For j = 1 To CInt(oneLine(oneLine.Length - 1))
                                        temp = Rstream.ReadLine
                                        river.LowWater.Add(temp)
                                    Next
                                Case "end"
                                    ' Skips the rest of the file, so EndOfStream ends the loop for
                                    ' this file.
                                    Rstream.ReadToEnd()
                            End Select
                        End While


                    End Using
                End If
            Next
            ' Adds the final gage, which no later nwsid line will push into the list.
            If river IsNot Nothing Then Me.List.Add(river)

        Catch ex As Exception
            ' Gages added before the error stay in the list, and files not yet read are skipped.
            MsgBox(State & " " & CStr(Me.List.Count) & " " & oneLine(0).Trim)
        End Try

    End Sub

    Public Sub GetLatestRiverGageData()
        ' If the file is missing it is downloaded once; if it is still missing, nothing is loaded.
        If Not System.IO.File.Exists(Folders.RiversDirectory & "\latest.riv") Then GetLatestFileVersion(PrimaryWebSiteURL & "/Rivers/LATEST.riv", Folders.RiversDirectory & "\latest.riv")
        If Not System.IO.File.Exists(Folders.RiversDirectory & "\latest.riv") Then Exit Sub
        Dim workingDate As Date = System.IO.File.GetLastWriteTime(Folders.RiversDirectory & "\latest.riv")
        ' A file written at 10:00 is fetched again at any time after 11:00.
        If workingDate.AddHours(1) < Now Then GetLatestFileVersion(PrimaryWebSiteURL & "/Rivers/LATEST.riv", Folders.RiversDirectory & "\latest.riv")

        LoadRiverGageData(Folders.RiversDirectory & "\latest.riv")

    End Sub

    ''' <summary>
    ''' Expects one header line, then 71 lines per gage: ID, time, 37 observed stages, forecast
    ''' offset, 21 forecast stages, rain offset, 4 observed rain values, rain offset and 4 forecast
    ''' rain values.
    ''' </summary>
    Public Sub LoadRiverGageData(riverGageFile As String)
        Dim temp As String, plotFSPointer As Decimal
        Dim river As RiverGageData, hrFromFloodOffset As Decimal

        ' Clears ValidData on every gage first, so a gage missing from this file is left marked
        ' invalid.
        For Each one In Me.List
            DirectCast(one, RiverGageData).ValidData = False
        Next
        If Not System.IO.File.Exists(riverGageFile) Then Exit Sub
        Using rfile As StreamReader = New StreamReader(riverGageFile)

            temp = rfile.ReadLine()
            While Not rfile.EndOfStream
                temp = rfile.ReadLine '--- nwsId
                ' Quotes are stripped before lookup; an unknown ID gets a new gage that is never
                ' added, so its record is read only to keep the reader aligned.
                river = ContainsID(temp.Replace("""", String.Empty))
                If river Is Nothing Then river = New RiverGageData
                river.OBSData.Clear() : river.ForecastData.Clear() : river.OBSRainData.Clear() : river.ForecastRainData.Clear()
                river.ObsDataLatestDTG = rfile.ReadLine() '--- is dtg
                river.ObsDataLatestDTG = river.ObsDataLatestDTG.Replace("""", String.Empty)
                Dim OBSData As Boolean = False
                Dim ForecastData As Boolean = False
                ' The nonzero test runs before the clamp, so a reading of -20 still counts as data
                ' but is stored as 0.
                For j = 0 To 36
                    temp = rfile.ReadLine
                    river.OBSData.Add(CDec(temp))
                    If (river.OBSData(j) <> 0) Then OBSData = True
                    If (river.OBSData(j) < -10) Then river.OBSData(j) = 0
                Next
                temp = rfile.ReadLine()
                river.ForecastDataOffsetHours = CInt(temp)
                For j = 0 To 20
                    temp = rfile.ReadLine
                    river.ForecastData.Add(CDec(temp))
                    If (river.ForecastData(j) <> 0) Then ForecastData = True
                Next
                river.OBSDataOnly = (OBSData = True And ForecastData = False)

                If (OBSData = True Or ForecastData = True) Then
                    river.ValidData = True
                End If
                ' The condition uses the highest of the current observation and all forecasts, so
                ' a river forecast to rise is rated by its forecast peak.
                Dim obsCurrent As Decimal = river.OBSData(0)

                For j = 0 To 20
                    If (river.ForecastData(j) > obsCurrent) Then
                        obsCurrent = river.ForecastData(j)
                    End If

                Next

                river.RiverState = RiverGages.RiverCondition.None
                ' The first true case wins. With FloodStage 20, moderate 25 and major 30: a peak
                ' of 14 gives Below5BelowFloodStage, 17 gives BelowFloodStage, 31 gives
                ' MajorFlood, 26 gives ModerateFlood and 22 gives MinorFlood. A category at or
                ' below flood stage falls through to MinorFlood.
                Select Case True
                    Case obsCurrent < (river.FloodStage - 5)
                        river.RiverState = RiverGages.RiverCondition.Below5BelowFloodStage
                    Case (obsCurrent >= (river.FloodStage - 5)) And (obsCurrent < river.FloodStage)
                        river.RiverState = RiverGages.RiverCondition.BelowFloodStage
                    Case obsCurrent >= river.FloodCategoryMajorFeet And river.FloodCategoryMajorFeet > river.FloodStage
                        river.RiverState = RiverGages.RiverCondition.MajorFlood
                    Case obsCurrent >= river.FloodCategoryModerateFeet And river.FloodCategoryModerateFeet > river.FloodStage
                        river.RiverState = RiverGages.RiverCondition.ModerateFlood
                    Case obsCurrent >= river.FloodStage
                        river.RiverState = RiverGages.RiverCondition.MinorFlood
                End Select

                ' The trend compares reading 0 with reading 6. For 12.5 against 12.1 the
                ' difference is 0.4, which is above 0.2, so RiverTrend is 1; a zero in either
                ' reading gives 0.
                plotFSPointer = 0.2D
                If (river.OBSData(0) = 0 Or river.OBSData(6) = 0) Then
                    river.RiverTrend = 0
                Else
                    hrFromFloodOffset = river.OBSData(0) - river.OBSData(6)
                    If hrFromFloodOffset > plotFSPointer Then river.RiverTrend = 1
                    If hrFromFloodOffset < (-plotFSPointer) Then river.RiverTrend = -1
                    If hrFromFloodOffset >= (-plotFSPointer) And hrFromFloodOffset <= plotFSPointer Then river.RiverTrend = 0
                End If
                temp = rfile.ReadLine()
                river.OBSRainOffsetHours = CInt(temp)
                For j = 0 To 3
                    temp = rfile.ReadLine
                    river.OBSRainData.Add(CDec(temp))
                    ' Rain values above 1 are capped at 1; the forecast loop below does the same.
                    If river.OBSRainData(j) > 1 Then
                        river.OBSRainData(j) = 1
                    End If
                Next

                temp = rfile.ReadLine()
                river.ForecastRainOffsetHours = CInt(temp)
                For j = 0 To 3
                    temp = rfile.ReadLine
                    river.ForecastRainData.Add(CDec(temp))
                    If river.ForecastRainData(j) > 1 Then
                        river.ForecastRainData(j) = 1
                    End If
                Next
            End While

        End Using


    End Sub

    ''' <summary>
    ''' Passes the path kept by the archive constructor, which is empty when the default constructor
    ''' was used.
    ''' </summary>
    Public Sub RefreshRiverGageData()
        GetRiverGageData(_archivedFile)
    End Sub
End Class
