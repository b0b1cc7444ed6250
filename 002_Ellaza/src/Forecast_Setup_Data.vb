Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO

''' <summary>
''' Holds one county's ID, its name, its boundary points as "lat lon" strings, and a padded bounding
''' box used for quick point tests.
''' </summary>
Public Class CountyCoordinates

    Private _ID As String = String.Empty
    Private _name As String = String.Empty
    ''' <summary>
    ''' Each entry is one point written as latitude, a space, then longitude. GetExtreems parses
    ''' this format.
    ''' </summary>
    Private _coordinates As List(Of String)
    ''' <summary>
    ''' The starting values make the first point always widen the box. North starts at -90 and south
    ''' at 90. East starts at 180, and west starts at 0 because the comparison is on longitude
    ''' magnitude.
    ''' </summary>
    Private _N As Decimal = -90
    Private _S As Decimal = 90
    Private _E As Decimal = 180
    Private _W As Decimal = 0
    Private _defaultCounty As Boolean

    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first two characters of ID, or an empty string if ID is shorter than that.
    ''' </summary>
    Public ReadOnly Property StateAbbreviation() As String
        Get
            If Me.ID.Length >= 2 Then
                Return Me.ID.Substring(0, 2)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public Property Coordinates() As List(Of String)
        Get
            Return _coordinates
        End Get
        Set(ByVal value As List(Of String))
            ' The setter recalculates the box, but adding to the list with Coordinates.Add does
            ' not, so callers that add points must call GetExtreems themselves.
            _coordinates = value
            GetExtreems()
        End Set
    End Property

    Public ReadOnly Property North_Point() As Decimal
        Get
            Return _N
        End Get
    End Property

    Public ReadOnly Property South_Point() As Decimal
        Get
            Return _S
        End Get
    End Property

    Public ReadOnly Property East_Point() As Decimal
        Get
            Return _E
        End Get
    End Property

    Public ReadOnly Property West_Point() As Decimal
        Get
            Return _W
        End Get
    End Property

    Public Property DefaultCounty() As Boolean
        Get
            Return _defaultCounty
        End Get
        Set(ByVal value As Boolean)
            _defaultCounty = value
        End Set
    End Property

    ''' <summary>
    ''' Widens the box by 0.5 around each point. West and east are chosen by the magnitude of the
    ''' longitude, so the code expects negative, western longitudes. Example: for points (30, -80)
    ''' and (30.7, -81), north ends at 31.2, south at 29.5, west at -81.5 and east at -79.5. The box
    ''' is never reset, so calling this again only widens it further.
    ''' </summary>
    Public Sub GetExtreems()
        For Each pair As String In Coordinates
            Dim ll() As String = pair.Split(CChar(" "))
            If ll.Length >= 2 Then
                Dim lat As Decimal = CDec(ll(0))
                Dim lon As Decimal = CDec(ll(1))
                If lat > _N Then _N = lat + 0.5
                If lat < _S Then _S = lat - 0.5
                If Math.Abs(lon) <= 180 Then
                    'This is done to not assign Alaskan coordinates to be equal to Maine's in random points
                    If Math.Abs(lon) > Math.Abs(_W) Then _W = lon - 0.5
                    If Math.Abs(lon) < Math.Abs(_E) Then _E = lon + 0.5
                Else
                    'Alaska Ignored - A little offset shall not hurt in any event.
                End If
            End If
        Next pair
    End Sub

    ''' <summary>
    ''' Tests the point against the padded box only, not the boundary shape itself. With the example
    ''' box above, the point (30, -80) is inside.
    ''' </summary>
    Public Function IsPointWithinCountyExtreems(ByVal lat As Decimal, ByVal lon As Decimal) As Boolean
        If lat > North_Point OrElse lat < South_Point Then
            Return False
        ElseIf lon < West_Point OrElse lon > East_Point Then
            Return False
        End If
        Return True
    End Function

    Public Sub New()
        _coordinates = New List(Of String)
    End Sub

End Class

Public Class CountyCoordinatesCollection
    Inherits System.Collections.CollectionBase

    Public Sub New()
        LoadCountyCoordinates()
    End Sub

    ''' <summary>
    ''' Passing True gives an empty collection without reading the file. DefaultCounties builds its
    ''' result this way.
    ''' </summary>
    Public Sub New(ByVal empty As Boolean)
        If Not empty Then LoadCountyCoordinates()
    End Sub

    Default Public Property Item(ByVal index As Integer) As CountyCoordinates
        Get
            Return DirectCast(List(index), CountyCoordinates)
        End Get
        Set(ByVal value As CountyCoordinates)
            List(index) = value
        End Set
    End Property

    Public Function Add(ByVal value As CountyCoordinates) As Integer
        Return List.Add(value)
    End Function

    Public Function IndexOf(ByVal value As CountyCoordinates) As Integer
        Return List.IndexOf(value)
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As CountyCoordinates)
        List.Insert(index, value)
    End Sub

    Public Sub Remove(ByVal value As CountyCoordinates)
        List.Remove(value)
    End Sub

    Public Function Contains(ByVal value As CountyCoordinates) As Boolean
        Return List.Contains(value)
    End Function

    Public Sub Clear()
        List.Clear()
    End Sub

    ''' <summary>
    ''' Reads one county per line, such as X,Y,"29.5 -82.3,29.6 -82.4". Splitting on the quote gives
    ''' the ID and name from the first part and the point list from the second. Lines with fewer
    ''' fields give a county with an empty ID or no points. Any exception shows a message box and
    ''' stops the load, skipping SetDefaultCounties.
    ''' </summary>
    Public Sub LoadCountyCoordinates()
        If File.Exists(Folders.HurrevacAppDataDirectory + "\CountyCoords.cfg") Then
            Try
                Using sr As New StreamReader(Folders.HurrevacAppDataDirectory + "\CountyCoords.cfg")
                    While Not sr.EndOfStream
                        Dim IDName As String
                        Dim LLxBL As String()
                        Dim p As String
                        Dim LLBSplit As String()
                        Dim countyIDName As String()

                        Dim cc As New CountyCoordinates()
                        p = sr.ReadLine()
                        LLBSplit = p.Split(CChar(""""))
                        IDName = LLBSplit(0)
                        countyIDName = IDName.Split(CChar(","))
                        If countyIDName.Length >= 2 Then
                            cc.ID = countyIDName(0)
                            cc.Name = countyIDName(1)
                        End If

                        If LLBSplit.Length >= 2 Then
                            LLBSplit(1).Replace("""", String.Empty)
                            LLxBL = LLBSplit(1).Split(CChar(","))
                            For Each pr As String In LLxBL
                                cc.Coordinates.Add(pr)
                            Next
                        End If

                        Me.List.Add(cc)
                        ' Required because the points were added with List.Add, which doesn't
                        ' trigger the Coordinates setter.
                        cc.GetExtreems()
                    End While
                End Using
                SetDefaultCounties()
            Catch ex As Exception
                MsgBox("The county coordinates file (countycoors.cfg) could not be found.  County coordinates were not loaded." + CRLF(2) + "Error: " + ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless the shared setup settings and their SelectedCounties exist. Each
    ''' selected index is mapped through EdgeCoordsArray to a county ID, and the matching county is
    ''' flagged as a default.
    ''' </summary>
    Private Sub SetDefaultCounties()
        If CurrentSetupSettings Is Nothing OrElse CurrentSetupSettings.SelectedCounties Is Nothing Then Exit Sub
        Dim countyFIPS As String = Nothing
        For Each id As Integer In CurrentSetupSettings.SelectedCounties
            countyFIPS = EdgeCoordsArray(id).CountyFIPS
            If Me.GetCountyByFIPS(countyFIPS) IsNot Nothing Then Me.GetCountyByFIPS(countyFIPS).DefaultCounty = True
        Next
    End Sub

    ''' <summary>
    ''' Needs an exact text match with a stored point, so the spacing and number formatting must be
    ''' the same as in the file.
    ''' </summary>
    Public Function FindCountyByPoints(ByVal latLonString As String) As CountyCoordinates
        For Each cc As CountyCoordinates In Me.List
            If cc.Coordinates.Contains(latLonString) Then Return cc
        Next
        Return Nothing
    End Function

    Public Function GetCountyPoints(ByVal countyFIPS As String) As CountyCoordinates
        For Each cc As CountyCoordinates In Me.List
            ' The comparison ignores case and surrounding spaces on both IDs, and the first match
            ' wins. GetCountyByFIPS uses the same lookup.
            If cc.ID.Trim.ToLower = countyFIPS.Trim.ToLower Then Return cc
        Next
        Return Nothing
    End Function

    Public Function GetCountyByFIPS(ByVal countyFIPS As String) As CountyCoordinates
        For Each cc As CountyCoordinates In Me.List
            If cc.ID.Trim.ToLower = countyFIPS.Trim.ToLower Then Return cc
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a new collection each time it is read, holding the same CountyCoordinates objects as
    ''' this one, not copies.
    ''' </summary>
    Public ReadOnly Property DefaultCounties() As CountyCoordinatesCollection
        Get
            Dim defaults As New CountyCoordinatesCollection(True)
            For Each cc As CountyCoordinates In Me.List
                If cc.DefaultCounty Then defaults.Add(cc)
            Next
            Return defaults
        End Get
    End Property

End Class
