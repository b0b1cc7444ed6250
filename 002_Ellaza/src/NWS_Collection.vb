''' <summary>
''' Typed lists of NHCProduct objects and of wind probability forecast locations.
''' NWSProductCollection wraps CollectionBase and adds a check for whether any product file belongs
''' to a storm. ProbabilityForecastCollection starts empty, or is filled at construction from a
''' locations text file: LoadLocations reads a count for each basin and hands each location line to
''' AddNewLocation, which numbers the location within its basin and converts its longitude. Find
''' then looks a location up by that basin and number pair and returns a copy.
''' </summary>
Public Class NWSProductCollection
    Inherits CollectionBase

    Default Public Property Item(ByVal index As Integer) As NHCProduct
        Get
            Return CType(List.Item(index), NHCProduct)
        End Get
        Set(ByVal Value As NHCProduct)
            List.Item(index) = Value
        End Set
    End Property   'Item

    Public Function Add(ByVal value As NHCProduct) As Integer
        Return (List.Add(value))
    End Function    'Add

    Public Function IndexOf(ByVal value As NHCProduct) As Integer
        Return (List.IndexOf(value))
    End Function    'IndexOf

    Public Sub Insert(ByVal index As Integer, ByVal value As NHCProduct)
        List.Insert(index, value)
    End Sub    'Insert

    Public Sub Remove(ByVal value As NHCProduct)
        List.Remove(value)
    End Sub    'Remove

    Public Function Contains(ByVal value As NHCProduct) As Boolean
        Return (List.Contains(value))
    End Function    'Contains
    ''' <summary>
    ''' A product belongs to a storm when its file name starts with the storm name's first five
    ''' letters, as the advisory text files are named (e.g. "Alber" and the advisory number).
    ''' </summary>
    Public Function Contains(ByVal stormName As String) As Boolean
        For Each p As NHCProduct In List
            ' Strings.Left returns the whole name when it is shorter than five letters. A blank
            ' name gives an empty prefix, which every file name starts with, so any non-empty list
            ' returns True. A Nothing name or file name throws on Trim.
            If p.FileName.Trim.ToLower.StartsWith(Strings.Left(stormName.Trim.ToLower, 5)) Then
                Return True
            End If
        Next
        Return False
    End Function


End Class  'NWSProductCollection

Public Class ProbabilityForecastCollection
    Inherits CollectionBase

    Default Public Property Item(ByVal index As Integer) As ProbabilityForecast
        Get
            Return CType(List.Item(index), ProbabilityForecast)
        End Get
        Set(ByVal Value As ProbabilityForecast)
            List.Item(index) = Value
        End Set
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return List.Count
        End Get
    End Property
    Public Function Add(ByVal value As ProbabilityForecast) As Integer
        Return (List.Add(value))
    End Function    'Add

    Public Function IndexOf(ByVal value As ProbabilityForecast) As Integer
        Return (List.IndexOf(value))
    End Function    'IndexOf

    Public Sub Insert(ByVal index As Integer, ByVal value As ProbabilityForecast)
        List.Insert(index, value)
    End Sub    'Insert

    Public Sub Remove(ByVal value As ProbabilityForecast)
        List.Remove(value)
    End Sub    'Remove

    Public Function Contains(ByVal value As ProbabilityForecast) As Boolean
        Return (List.Contains(value))
    End Function    'Contains
    ''' <summary>
    ''' Matches on both basin and location number, because numbering restarts at 1 in each basin.
    ''' The first match comes back as a shallow clone: changing its probability fields leaves the
    ''' stored entry alone, but its LatLon is the stored object. Returns Nothing when no location
    ''' matches.
    ''' </summary>
    Public Function Find(ByVal basinID As Integer, ByVal locationID As Integer) As ProbabilityForecast
        For Each theForecast As ProbabilityForecast In Me.List
            If theForecast.Basin = basinID AndAlso theForecast.locationNumber = locationID Then
                Return DirectCast(theForecast.Clone, ProbabilityForecast)
            End If
        Next
        Return Nothing
    End Function

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal locationsFile As String)
        MyBase.New()
        If IO.File.Exists(locationsFile) Then
            LoadLocations(locationsFile)
        End If
    End Sub
    Private Sub LoadLocations(ByVal locationsFile As String)
        If Not IO.File.Exists(locationsFile) Then
            Exit Sub
        End If
        Dim totalCounter As Integer
        Dim atlNCount As Integer
        Dim epcNCount As Integer
        Dim cpcNCount As Integer
        Dim otherCount As Integer
        Dim locationLine As String
        Dim locationArray As String()
        Dim locationStream As IO.StreamReader
        Dim loopCount As Integer

        locationStream = New IO.StreamReader(locationsFile)

        ' Expected layout: one skipped line, then four basin blocks in turn (Atlantic, EastPac,
        ' CentPac, None). Each block is a header whose second comma field is that basin's count,
        ' followed by exactly that many location lines, so block order alone decides each
        ' location's basin.
        Try
            locationStream.ReadLine() 'Skip Int line
            locationLine = locationStream.ReadLine() 'Read North Atlantic Locations Count
            locationArray = locationLine.Split(",")
            ' The count text converts implicitly to Integer, so a header without a comma or with a
            ' non-numeric count throws into the Catch.
            atlNCount = locationArray(1)
            'north Atlantic first
            For loopCount = 1 To atlNCount
                totalCounter += 1
                locationLine = locationStream.ReadLine() 'Read Location info
                ' loopCount restarts at 1 for each basin and becomes the location's number, which
                ' Find pairs with the basin.
                AddNewLocation(locationLine, loopCount, NHCProduct.StormBasins.Atlantic)
            Next
            'E Pacific second
            locationLine = locationStream.ReadLine()
            locationArray = locationLine.Split(",")
            epcNCount = locationArray(1)
            For loopCount = 1 To epcNCount
                totalCounter += 1
                locationLine = locationStream.ReadLine()
                AddNewLocation(locationLine, loopCount, NHCProduct.StormBasins.EastPac)
            Next

            'Central Pac
            locationLine = locationStream.ReadLine()
            locationArray = locationLine.Split(",")
            cpcNCount = locationArray(1)
            For loopCount = 1 To cpcNCount
                totalCounter += 1
                locationLine = locationStream.ReadLine()
                AddNewLocation(locationLine, loopCount, NHCProduct.StormBasins.CentPac)
            Next

            'Other
            locationLine = locationStream.ReadLine()
            locationArray = locationLine.Split(",")
            otherCount = locationArray(1)
            For loopCount = 1 To otherCount
                totalCounter += 1
                locationLine = locationStream.ReadLine()
                AddNewLocation(locationLine, loopCount, NHCProduct.StormBasins.None)
            Next
        Catch ex As Exception
            ' Any read or parse failure shows a message box and stops loading, including a file
            ' that ends early, since ReadLine then returns Nothing. Locations already added stay,
            ' so the list can be partial.
            MsgBox("There was an error loading the list of wind probability locations.  Please contact support for help with this issue." & A_PublicSubs.CRLF(2) & "Error: " & ex.Message)
        Finally
            If locationStream IsNot Nothing Then locationStream.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Parses one "Name,Lat,Lon" line. Extra fields are ignored, and fewer than three throw
    ''' IndexOutOfRangeException, which reaches the caller's Catch.
    ''' </summary>
    Private Sub AddNewLocation(ByVal theLine As String, ByVal basinCount As Integer, ByVal basin As NHCProduct.StormBasins)
        Dim theLocation As New ProbabilityForecast
        Dim locationArray As String() = theLine.Split(",")
        theLocation.Name = locationArray(0).ToString.Trim
        theLocation.LatLon.Lat = CDec(locationArray(1))
        theLocation.LatLon.Lon = CDec(locationArray(2))
        theLocation.Basin = basin
        theLocation.locationNumber = basinCount
        ' Stores longitude as degrees west from 0 to 360: a western -80.5 becomes 80.5, and an
        ' eastern 170 becomes 190. Zero maps to 360.
        If theLocation.LatLon.Lon < 0 Then
            theLocation.LatLon.Lon = -(theLocation.LatLon.Lon)
        Else
            theLocation.LatLon.Lon = 360 - theLocation.LatLon.Lon
        End If
        Me.List.Add(theLocation)
    End Sub

End Class
