' Reads a quantitative precipitation forecast (.qpf) file into rain shapes, each with an amount, a
' forecast day and an outline of lat/lon points. GetQPFData chooses the file: a dialog when
' ChooseQPFFile is set, otherwise the stored path after GetLatestRainData refreshes the download.
' It then parses the file line by line, sets RainDate_Day1 from its DTG line, zeroes per-county
' daily amounts and passes the same path to mod_Miscellaneous.GetQPFData. Callers read the results
' through RainShapes, either whole or filtered by day.
Imports System.IO

Public Class Rain
    Private _rainFile As String = DefaultQPFDir & "\LATEST.qpf"
    Private _archiveFound As Boolean = False
    Private _currentDay As NHCProduct.RainDay
    Private _rainDate As Date
    Private _rainShapes As RainShapeCollection
    Public ReadOnly Property ArchiveRainFileFound As Boolean
        Get
            Return _archiveFound
        End Get
    End Property
    Public Property CurrentDisplayDay As NHCProduct.RainDay
        Get
            Return _currentDay
        End Get
        Set(value As NHCProduct.RainDay)
            _currentDay = value
        End Set
    End Property
    Public ReadOnly Property RainDataExists() As Boolean
        Get
            Return RainShapes IsNot Nothing AndAlso RainShapes.Count > 0
        End Get
    End Property
    Public Property RainDate_Day1 As Date
        Get
            Return _rainDate
        End Get
        Set(value As Date)
            _rainDate = value
        End Set
    End Property
    Public ReadOnly Property RainDate_Day2() As Date
        Get
            Return RainDate_Day1.AddDays(1)
        End Get
    End Property
    Public ReadOnly Property RainDate_Day3() As Date
        Get
            Return RainDate_Day1.AddDays(2)
        End Get
    End Property
    Public ReadOnly Property RainFile As String
        Get
            Return _rainFile
        End Get
    End Property
    Public Property RainShapes() As RainShapeCollection
        Get
            Return _rainShapes
        End Get
        Set(value As RainShapeCollection)
            _rainShapes = value
        End Set
    End Property
    ''' <summary>
    ''' Gives an empty collection rather than Nothing before any file is read, so callers can loop
    ''' over the result without a null check.
    ''' </summary>
    Public ReadOnly Property RainShapes(theDay As NHCProduct.RainDay) As RainShapeCollection
        Get
            If Me.RainShapes Is Nothing Then
                Return New RainShapeCollection
            End If
            Return Me.RainShapes.RainShapesDay(theDay)
        End Get
    End Property
    ''' <summary>
    ''' EndsWith is case-sensitive here, so a name like "STORM.QPF" keeps the default path and
    ''' leaves ArchiveRainFileFound False.
    ''' </summary>
    Public Sub New(ByVal rainFile As String)
        If System.IO.File.Exists(rainFile) AndAlso rainFile.EndsWith(".qpf") Then
            _rainFile = rainFile
            _archiveFound = True
        End If
    End Sub
    Public Sub New()
    End Sub
    Public Sub GetQPFData()
        Dim TestStr As String = ""
        Dim readStr As String = ""
        Dim QPFTime, QPFDate As String
        Dim QPFDTG() As String
        Dim lineNum As Integer = 0
        Try
            TestStr = _rainFile
            If ChooseQPFFile Then
                With Ellaza.OpenFileDialog1
                    .InitialDirectory = DefaultQPFDir
                    .Title = "Open Quantitative Precip Forecast (QPF) file"
                    .Filter = "Hurrevac QPF files(*.qpf)|*.qpf|All Files(*.*)|*.*"
                    .ShowDialog()
                    TestStr = .FileName
                End With
            Else
                GetLatestRainData()
            End If

            ' An empty dialog result or a missing download fails this check, and the method
            ' returns with the earlier shapes untouched.
            If Not File.Exists(TestStr) Then
                Exit Sub
            End If
            _rainFile = TestStr
            QPFOldDataUsed = InStr(UCase(TestStr), "LATEST") > 0

            RainShapes = New RainShapeCollection
            FileOpen(1, TestStr, OpenMode.Input)

            Do Until EOF(1)
                readStr = LineInput(1)
                If InStr(readStr, "DTG") Then
                    ' The line is split on single spaces: token 0 is kept as the issued DTG, token
                    ' 1 as the date and token 2 as the hour count added to that date below.
                    QPFDTG = readStr.Split(" ")

                    If QPFDTG.Length >= 3 Then
                        QPFIssuedDTG = QPFDTG(0)
                        QPFDate = QPFDTG(1)
                        QPFTime = QPFDTG(2)
                    End If
                ElseIf InStr(readStr, " QP VT ") Then
                    'This is the beginning of a new rainfall section
                    lineNum += 1
                Else
                    Dim x As Integer
                    ' A line containing "." starts a new shape whose amount is token 1 and whose
                    ' points begin at token 2; any other line continues the last shape from token
                    ' 6. Empty tokens from repeated spaces are skipped.
                    Dim colPos = 6
                    Dim splitString = readStr.Split(" ")
                    If splitString.Length > 3 Then
                        If (readStr.Contains(".")) Then
                            RainShapes.Add(New RainShape(splitString(1), lineNum))
                            colPos = 2
                        End If

                        For x = colPos To splitString.Length - 1
                            If splitString(x).Trim().Length > 0 Then
                                'Lat is 0.0 --> 9.9
                                'Lon is 60.0 --> 95.9
                                Dim lat As Single = CInt(splitString(x).Substring(0, 3)) / 10
                                ' A token such as "255805" gives lat 25.5 and lon 80.5; a lon
                                ' below 40 gains 100, so "123055" gives lon 105.5.
                                Dim lon As Single = CInt(splitString(x).Substring(3, 3)) / 10
                                If lon < 40 Then lon += 100
                                ' Points go to the most recently added shape, so a coordinate line
                                ' that comes before any amount line indexes -1 and ends in the
                                ' Catch.
                                RainShapes.Item(RainShapes.Count - 1).Points.Add(New LatLonPoint(lat, lon))
                            End If
                        Next
                    End If
                End If

            Loop
            FileClose(1)
            Dim dtg As Date
            ' With DateTimeStyles.None the parsed date has an unspecified kind, which ToLocalTime
            ' treats as UTC; a time of "12" gives noon UTC, which is then shifted to local time.
            ' If parsing fails, RainDate_Day1 keeps its value.
            If (QPFDate <> vbNullString AndAlso QPFTime <> vbNullString AndAlso Date.TryParse(QPFDate, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, dtg)) Then
                dtg = dtg.AddHours(CInt(QPFTime))
                RainDate_Day1 = dtg.ToLocalTime()
            End If

            Dim i As Integer
            ' Slots 0 to 3 are cleared for each of the first NumCountiesWithWindsComputed counties
            ' before the file goes to the module routine.
            For i = 0 To NumCountiesWithWindsComputed - 1
                Dim t As Int16
                For t = 0 To 3
                    EdgeCoordsArray(i).QPFAmountDay(t) = 0
                Next t
            Next i
            Call mod_Miscellaneous.GetQPFData(TestStr)
        Catch ex As Exception
            FileClose(1)
            TimedAlert("There was an error generated in GetQPFData routine: " & ex.Message)
        End Try

    End Sub

    Public Sub RefreshRainData()
        GetQPFData()
    End Sub
    ''' <summary>
    ''' The file is downloaded when missing, or when its last write is over an hour ago. For
    ''' example, a file written at 09:00 is fetched again at 10:01.
    ''' </summary>
    Public Sub GetLatestRainData()
        Dim fileCreatedDate As Date
        If Not File.Exists(Folders.RainDirectory & "\LATEST.qpf") Then
            GetLatestFileVersion(PrimaryWebSiteURL & "/Rain/LATEST.qpf", Folders.RainDirectory & "\LATEST.qpf")
        End If
        If Not File.Exists(Folders.RainDirectory & "\LATEST.qpf") Then
            Exit Sub
        End If
        fileCreatedDate = File.GetLastWriteTime(Folders.RainDirectory & "\LATEST.qpf")
        If fileCreatedDate.AddHours(1) < Now Then
            GetLatestFileVersion(PrimaryWebSiteURL & "/Rain/LATEST.qpf", Folders.RainDirectory & "\LATEST.qpf")
        End If
    End Sub
End Class
