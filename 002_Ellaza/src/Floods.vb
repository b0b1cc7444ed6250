Option Explicit On

Imports System.IO
Partial Public Class Floods
#Region "Class Level Declarations"

    ''' <summary>
    ''' The Area of interest
    ''' </summary>
    ''' <remarks></remarks>
    Private _floodShapes As FloodShapeCollection
    ''' <summary>
    ''' The date this forecast is valid (if found)
    ''' </summary>
    ''' <remarks></remarks>
    Private _floodDate As Date
    ''' <summary>
    ''' Determines wether we should apss a flood file and store or refresh
    ''' </summary>
    ''' <remarks></remarks>
    Private _floodDataExists As Boolean
    ''' <summary>
    ''' The Flood File to process
    ''' </summary>
    ''' <remarks></remarks>
    Private _floodFile As String
#End Region

#Region "Public Enumerations and Contstants"

    ''' <summary>
    ''' Imminent is 3, not 2, so code mapping a stored FloodType onto these members must not assume
    ''' a 0..2 range.
    ''' </summary>
    Public Enum FloodTypes
        Possible = 0
        Likely = 1
        Imminent = 3
    End Enum

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' The flood shapes for this flood file
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FloodShapes() As FloodShapeCollection

        Get
            Return _floodShapes
        End Get
        Set(ByVal value As FloodShapeCollection)
            _floodShapes = value
        End Set
    End Property
    ''' <summary>
    ''' Flood Data Date from the file
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FloodDate() As Date
        Get
            ' DateTime.ToLocalTime treats an Unspecified-kind value as UTC, so _floodDate is
            ' shifted from UTC on every read.
            Return _floodDate.ToLocalTime
        End Get
    End Property
    ''' <summary>
    ''' Whether there is data or not (based on date)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FloodDataExists()
        Get
            Return _floodDataExists
        End Get
    End Property
    ''' <summary>
    ''' The Flood File to access and refresh
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FloodFile() As String
        Get
            Return _floodFile
        End Get
    End Property

#End Region

#Region "Public Procedures and Functions"
    ''' <summary>
    ''' Gets the file from the web and sets the data
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetFloodData()
        If Not File.Exists(Folders.FloodDirectory & "\LATEST.rfo") Then
            GetLatestFileVersion(PrimaryWebSiteURL & "/Flood/LATEST.rfo", Folders.FloodDirectory & "\LATEST.rfo")
        End If
        ' Checks again after the download attempt. With no local file there is nothing to parse,
        ' so the current data is left as it was.
        If Not File.Exists(Folders.FloodDirectory & "\LATEST.rfo") Then
            Exit Sub
        Else
            Dim t As Date = File.GetLastWriteTime(Folders.FloodDirectory & "\LATEST.rfo")
            ' The file is refetched once it is over an hour old. For example, a file written at
            ' 10:05 is reused at 11:04 and refetched at 11:06.
            If t.AddHours(1) < Now Then
                GetLatestFileVersion(PrimaryWebSiteURL & "/Flood/LATEST.rfo", Folders.FloodDirectory & "\LATEST.rfo")
            End If
            ' Parsing always reads the local copy, whether or not it was just refreshed.
            GetFloodData(Folders.FloodDirectory & "\LATEST.rfo")

        End If

    End Sub
    ''' <summary>
    ''' Reads a flood outlook (.rfo) file into FloodShapes, in the layout GetFloodOutlook reads: a
    ''' header line, the issue time, the polygon count and the total point count, then for each
    ''' polygon its point count, type code (0 possible, 1 likely, 2 imminent), date text and
    ''' lon/lat pairs. Longitudes are kept as west (negative), as the drawing code expects.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetFloodData(ByVal floodFile As String)
        Dim fileNum As Integer
        Dim issueTime As String = ""
        Dim floodDates As String = ""
        Dim numPolygons, totalPoints, numPoints, floodType As Short
        Dim lat, lon As Single

        _floodFile = floodFile
        If Not File.Exists(floodFile) Then Exit Sub
        Try
            _floodShapes = New FloodShapeCollection
            fileNum = FreeFile()
            FileOpen(fileNum, floodFile, OpenMode.Input)
            LineInput(fileNum)
            Input(fileNum, issueTime)
            Input(fileNum, numPolygons)
            If numPolygons > 0 Then Input(fileNum, totalPoints)
            For polygon As Short = 1 To numPolygons
                Input(fileNum, numPoints)
                Input(fileNum, floodType)
                Input(fileNum, floodDates)
                Dim shape As New FloodShape(floodType, floodDates)
                For pointNum As Short = 1 To numPoints
                    Input(fileNum, lon)
                    Input(fileNum, lat)
                    shape.Points.Add(New LatLonPoint(lat, -Math.Abs(lon)))
                Next pointNum
                _floodShapes.Add(shape)
            Next polygon
            ' The data counts as present when the issue time reads as a date.
            _floodDataExists = IsDate(issueTime)
            If _floodDataExists Then _floodDate = CDate(issueTime)
        Catch ex As Exception
            TimedAlert("There was an error generated in GetFloodData routine: " & ex.Message)
        Finally
            If fileNum > 0 Then FileClose(fileNum)
        End Try
    End Sub
    ''' <summary>
    ''' Refreshes the flood data by redownloading the file, then processes the new data
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshFloodData()
        ' Reloads from the FloodFile path rather than the LATEST.rfo path that GetFloodData uses.
        GetFloodOutlook(FloodFile)
    End Sub
#End Region

End Class
