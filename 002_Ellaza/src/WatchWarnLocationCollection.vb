Public Class WatchWarnLocationCollection
    Inherits CollectionBase
    Private _watchWarningPoints As LatLonPointCollection
    Public ReadOnly Property WatchWarningPoints() As LatLonPointCollection
        Get
            Return _watchWarningPoints
        End Get
    End Property
    ''' <summary>
    ''' Item is not the default property. Indexing the collection directly, as coll(x), goes to
    ''' BasinLocations and treats x as a basin. Use Item explicitly for positional access.
    ''' </summary>
    Public Property Item(ByVal index As Integer) As WatchWarnLocation
        Get
            Return CType(List.Item(index), WatchWarnLocation)
        End Get
        Set(ByVal Value As WatchWarnLocation)
            List.Item(index) = Value
        End Set
    End Property    'Item
    ''' <summary>
    ''' Builds a new collection on every call through the parameterless constructor. Its
    ''' WatchWarningPoints is therefore Nothing, and the reach methods cannot be used on it.
    ''' </summary>
    Default Public ReadOnly Property BasinLocations(ByVal basin As WatchWarning.WatchWarningBasinTypes) As WatchWarnLocationCollection
        Get
            Dim theColl As New WatchWarnLocationCollection
            For Each theLocation As WatchWarnLocation In Me.List
                If theLocation.Basin = basin Then
                    theColl.Add(theLocation)
                End If
            Next
            Return theColl
        End Get
    End Property

    Public Function Add(ByVal value As WatchWarnLocation) As Integer
        Return (List.Add(value))
    End Function    'Add

    Public Function IndexOf(ByVal value As WatchWarnLocation) As Integer
        Return (List.IndexOf(value))
    End Function    'IndexOf

    Public Sub Insert(ByVal index As Integer, ByVal value As WatchWarnLocation)
        List.Insert(index, value)
    End Sub    'Insert

    Public Sub Remove(ByVal value As WatchWarnLocation)
        List.Remove(value)
    End Sub    'Remove

    Public Function Contains(ByVal value As WatchWarnLocation) As Boolean
        Return (List.Contains(value))
    End Function    'Contains

    ''' <summary>
    ''' The point list must exist before ExtractLocations runs, because loading appends every
    ''' coastline point to it. File errors propagate to the caller.
    ''' </summary>
    Public Sub New(ByVal locationsFile As String)
        _watchWarningPoints = New LatLonPointCollection
        ExtractLocations(locationsFile)
    End Sub

    ''' <summary>
    ''' Leaves the point list Nothing.
    ''' </summary>
    Public Sub New()
    End Sub


    ''' <summary>
    ''' fromPoint and toPoint are 1-based positions counted only among locations in the given
    ''' basin. The reach runs from the first point of one location to the first point of the
    ''' other, inclusive. For example, with BeginIndex 5 and 20 it returns points 5 through 20.
    ''' When both positions are the same, the reach is a single point.
    ''' </summary>
    Public Function WatchWarningsReach(ByVal fromPoint As Integer, ByVal toPoint As Integer, ByVal basin As WatchWarning.WatchWarningBasinTypes) As LatLonPointCollection
        Dim counter As Integer
        Dim beginIndex As Integer = -1
        Dim finishIndex As Integer = -1
        Dim currentPoint As Integer
        Dim theReach As New LatLonPointCollection


        For Each theWWLoc As WatchWarnLocation In Me.List
            If theWWLoc.Basin = basin Then
                counter += 1
                If counter = fromPoint Then
                    beginIndex = theWWLoc.BeginIndex
                End If
                If counter = toPoint Then
                    finishIndex = theWWLoc.BeginIndex
                End If
                ' A found index is always at least 1 because slot 0 is a placeholder, so a
                ' value above 0 means the location was found.
                If beginIndex > 0 AndAlso finishIndex > 0 Then Exit For
            End If
        Next
        ' The two ends can be given in either order; swapping keeps the loop walking upward.
        If finishIndex < beginIndex Then
            currentPoint = beginIndex
            beginIndex = finishIndex
            finishIndex = currentPoint
        End If


        currentPoint = beginIndex
        Do Until currentPoint > finishIndex
            theReach.Add(_watchWarningPoints.Item(currentPoint))
            currentPoint += 1
        Loop
        Return theReach
    End Function
    ''' <summary>
    ''' Returns the whole run of points belonging to one location. For example, BeginIndex 12
    ''' with PointsCount 5 gives points 12 through 16.
    ''' </summary>
    Public Function WatchWarningsIslandReach(ByVal islandPoint As Integer, ByVal basin As WatchWarning.WatchWarningBasinTypes) As LatLonPointCollection
        Dim counter As Integer
        Dim beginIndex As Integer = -1
        Dim pointsCount As Integer = -1
        Dim currentPoint As Integer
        Dim theReach As New LatLonPointCollection


        For Each theWWLoc As WatchWarnLocation In Me.List
            If theWWLoc.Basin = basin Then
                counter += 1
                If counter = islandPoint Then
                    beginIndex = theWWLoc.BeginIndex
                    pointsCount = theWWLoc.PointsCount
                End If
                If beginIndex > 0 Then Exit For
            End If
        Next

        currentPoint = beginIndex
        Do Until currentPoint > beginIndex + pointsCount - 1
            theReach.Add(_watchWarningPoints.Item(currentPoint))
            currentPoint += 1
        Loop
        Return theReach
    End Function

    ''' <summary>
    ''' File layout: a count line; that many lines "a,b,name"; one line that is read and
    ''' ignored; then blocks of "name,basin,behavior,n" each followed by n lines of "lat,lon".
    ''' </summary>
    Private Sub ExtractLocations(ByVal locationsFile As String)
        If locationsFile Is Nothing OrElse locationsFile.Trim.Length = 0 Then Throw New IO.FileNotFoundException("File name is blank")
        If Not IO.File.Exists(locationsFile) Then
            Throw New IO.FileNotFoundException("Watch/Warnings Locations file not found", locationsFile)
        End If

        Dim locationCounter As Integer
        Dim seriesCounter As Integer
        Dim pointString As String
        Dim pointCount As Integer
        Dim pointsArray As String()
        Dim locationArray As String()
        Dim currentLatLon As LatLonPoint
        Dim newWWLocation As WatchWarnLocation
        Dim locationStream As IO.StreamReader

        seriesCounter = 1               'number of the unique point in the series for the series of points
        locationStream = New IO.StreamReader(locationsFile)
        Try
            locationCounter = locationStream.ReadLine        'number of locations in the file
            For locationIndex As Integer = 1 To locationCounter     'read all locations in the file one by one
                pointString = locationStream.ReadLine()     'this line contains data on one location
                locationArray = pointString.Split(",")      'separate data by comma sign
                ' A line without exactly three fields still uses up one of the counted lines
                ' but adds no location.
                If locationArray.Length = 3 Then            'there should be 3 pieces of data in every location string
                    newWWLocation = New WatchWarnLocation   'create new WatchWarnLocation object
                    newWWLocation.Name = locationArray(2)   'assign name to the location
                    Me.List.Add(newWWLocation)              'add the new location object to the collection
                End If
            Next
            pointString = locationStream.ReadLine()     'this line contains the number of the points in the series
            '-----It's the time to start reading position data for the locations-----
            _watchWarningPoints.Add(New LatLonPoint)    'this is to making the point index start with 1, leaving index 0 empty
            While Not locationStream.EndOfStream                'read all the location position data
                pointString = locationStream.ReadLine()         'read the line, which contains the data on the next location
                locationArray = pointString.Split(",")          'the data separated by comma signs; the first item is location name, 
                'second is location sub-basin, the third - Watch/Warn behavior, fourth is
                'data on the number of points in series for now
                newWWLocation = FindWWLocation(locationArray(0))    'locate the already created location object by name
                newWWLocation.Basin = locationArray(1)              'assign loc. sub-basin
                newWWLocation.Behavior = locationArray(2)           'assign loc. Watch/Warn behavior
                ' Points are numbered in file order across all blocks. For example, a first
                ' block of 4 points gets BeginIndex 1, and the next block starts at 5.
                newWWLocation.BeginIndex = seriesCounter            'assign the very first point in the series to be the location's beginning index
                newWWLocation.PointsCount = locationArray(3)        'assign the number of points in series
                pointCount = locationArray(3)                       'number of points is being read here
                For pointIndex As Integer = 1 To pointCount         'reading, the location's position data
                    pointString = locationStream.ReadLine()         'read the line with the next point's data
                    pointsArray = pointString.Split(",")            'the data being separated by comma signs
                    currentLatLon = New LatLonPoint                 'new lat/lon object that will hold the data made to be created here
                    currentLatLon.Lat = pointsArray(0)              'assign latitude
                    currentLatLon.Lon = pointsArray(1)              'assign longitude
                    currentLatLon.Behavior = newWWLocation.Behavior         'assign loc. Watch/Warn behavior
                    _watchWarningPoints.Add(currentLatLon)          'add new point object to the overall list of points(LatLonPointCollection)
                    seriesCounter += 1                              'increment the unique point counter
                Next pointIndex
            End While
        Finally
            If locationStream IsNot Nothing Then
                locationStream.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Comparison ignores case and surrounding spaces.
    ''' </summary>
    Private Function FindWWLocation(ByVal locationName As String) As WatchWarnLocation
        For Each currentLocation As WatchWarnLocation In List
            If locationName.Trim.ToLower = currentLocation.Name.Trim.ToLower Then
                Return currentLocation
            End If
        Next
        'If we're here it means the location is not in the list and a new one is created
        Dim newLocation As New WatchWarnLocation
        newLocation.Name = locationName
        Return newLocation
    End Function


End Class
