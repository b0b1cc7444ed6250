Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition

''' <summary>
''' Back and forward history of map extents, plus default display settings. Index 0 of each list
''' is the top: the back list holds the current extent at 0, and the forward list holds the next
''' extent to return to at 0.
''' </summary>
Public Class MapStack
    Private _mapShapesBack As ArrayList = New ArrayList() 'the stack to hold previus zoom levels
    Private _mapShapesForward As ArrayList = New ArrayList() 'the stack to hold previous zoom levels
    Private _mapExtentBack As ArrayList = New ArrayList() 'the extent associated with the backward stack
    Private _mapExtentForward As ArrayList = New ArrayList() 'the extent associated with the fwd stack
    Private _analyzedStormBack As ArrayList = New ArrayList() 'the analyzed storm to go with the backwards stack
    Private _analyzedStormForward As ArrayList = New ArrayList() 'the analyzed storm to go with the forward stack
    Private _defaultExtent As RectangleShape 'this variable holds the map's default extent
    Private _defaultRecord As Integer = -1 'a value of -1 indicates no storm selection
    Private _defaultMapItems As Object 'the current default map items e.g. news,roads, radar, etc
    Private _advisoryLabels As Boolean 'default state of the current map item
    Private _altTrack As Boolean 'default state 
    Private _decisionTimeAlerts As Boolean 'default state
    Private _ellipseHour As String 'default state
    Private _forecastHour As Integer 'default state
    Private _NHCDisclamier As Boolean 'default state
    Private _rangeMarks As Boolean 'default state
    Private _warnFlags As Boolean 'default state
    Private _warningsWanted As Boolean 'default state
    Private _warnLine As Boolean 'default state
    Private _windDisplayType As Integer 'default state
    Private _windProbs As Boolean 'default state
    Private _windProbLegend As Boolean 'default state

    Public Property AdvisoryLabels() As Boolean
        Get
            Return _advisoryLabels
        End Get
        Set(ByVal value As Boolean)
            _advisoryLabels = value
        End Set
    End Property

    Public Property AlternateTrack() As Boolean
        Get
            Return _altTrack
        End Get
        Set(ByVal value As Boolean)
            _altTrack = value
        End Set
    End Property

    Public Property DecisionTimeAlerts() As Boolean
        Get
            Return _decisionTimeAlerts
        End Get
        Set(ByVal value As Boolean)
            _decisionTimeAlerts = value
        End Set
    End Property

    Public Property DefaultExtent() As RectangleShape
        Get
            Return _defaultExtent
        End Get
        Set(ByVal value As RectangleShape)
            _defaultExtent = value
        End Set
    End Property

    Public Property DefaultMapItems() As Object
        Get
            Return _defaultMapItems
        End Get
        Set(ByVal value As Object)
            _defaultMapItems = value
        End Set
    End Property

    Public Property DefaultRecord() As Integer
        Get
            Return _defaultRecord
        End Get
        Set(ByVal value As Integer)
            _defaultRecord = value
        End Set
    End Property


    Public Property EllispeHour() As String
        Get
            Return _ellipseHour
        End Get
        Set(ByVal value As String)
            _ellipseHour = value
        End Set
    End Property

    Public Property ForecastHour() As Integer
        Get
            Return _forecastHour
        End Get
        Set(ByVal value As Integer)
            _forecastHour = value
        End Set
    End Property

    Public ReadOnly Property HasExtent() As Boolean
        Get
            If _mapExtentBack Is Nothing OrElse _mapExtentBack.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property HasExtentForward() As Boolean
        Get
            Return _mapExtentForward.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Same condition as PreviousMapExtent, so this is true exactly when stepping back will
    ''' return an extent.
    ''' </summary>
    Public ReadOnly Property HasExtentHistory() As Boolean
        Get
            Return _mapExtentBack.Count > 1
        End Get
    End Property

    Public ReadOnly Property HasForward() As Boolean
        Get
            Return _mapShapesForward.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Counts the layer list, which only the LayerOverlay overload of AddMapState fills. It can
    ''' differ from HasExtentHistory after the extent-only overloads.
    ''' </summary>
    Public ReadOnly Property HasHistory() As Boolean
        Get
            Return _mapShapesBack.Count > 1
        End Get
    End Property

    ''' <summary>
    ''' Throws on an empty back list, so check HasExtent first.
    ''' </summary>
    Public ReadOnly Property MapExtent() As RectangleShape
        Get
            Return CType(_mapExtentBack(0), RectangleShape)
        End Get
    End Property

    Public Property NHCDisclaimer() As Boolean
        Get
            Return _NHCDisclamier
        End Get
        Set(ByVal value As Boolean)
            _NHCDisclamier = value
        End Set
    End Property

    Public Property RangeMarks() As Boolean
        Get
            Return _rangeMarks
        End Get
        Set(ByVal value As Boolean)
            _rangeMarks = value
        End Set
    End Property

    Public Property WarnFlags() As Boolean
        Get
            Return _warnFlags
        End Get
        Set(ByVal value As Boolean)
            _warnFlags = value
        End Set
    End Property

    Public Property WarningsWanted() As Boolean
        Get
            Return _warningsWanted
        End Get
        Set(ByVal value As Boolean)
            _warningsWanted = value
        End Set
    End Property

    Public Property WarnLine() As Boolean
        Get
            Return _warnLine
        End Get
        Set(ByVal value As Boolean)
            _warnLine = value
        End Set
    End Property

    Public Property WindDisplayType() As Integer
        Get
            Return _windDisplayType
        End Get
        Set(ByVal value As Integer)
            _windDisplayType = value
        End Set
    End Property

    Public Property WindProbabilities() As Boolean
        Get
            Return _windProbs
        End Get
        Set(ByVal value As Boolean)
            _windProbs = value
        End Set
    End Property

    Public Property WindProbLegend() As Boolean
        Get
            Return _windProbLegend
        End Get
        Set(ByVal value As Boolean)
            _windProbLegend = value
        End Set
    End Property


#Region "Private Members"

    ''' <summary>
    ''' Reading this property changes state: it moves the top forward extent onto the back list
    ''' and returns it. A second read, or a debugger watch, steps forward again. Returns Nothing
    ''' when there is no forward entry.
    ''' </summary>
    Public ReadOnly Property NextMapExtent() As RectangleShape
        Get
            If Me._mapExtentForward.Count > 0 Then
                _mapExtentBack.Insert(0, _mapExtentForward(0))
                _mapExtentForward.RemoveAt(0)
                Return CType(_mapExtentBack(0), RectangleShape)
            Else
                Return Nothing
            End If

        End Get
    End Property

    ''' <summary>
    ''' Pops the current map extent from the Back array and pushes it onto the Forward array.
    ''' Returns the previous extent.  
    ''' </summary>

    Public ReadOnly Property PreviousMapExtent() As RectangleShape
        Get
            ' Requires two entries so the current extent always stays on the back list.
            ' Example: with back [C, B, A] and forward empty, this returns B and leaves back
            ' [B, A], forward [C]. Like NextMapExtent, each read moves the history.
            If _mapExtentBack.Count > 1 Then
                _mapExtentForward.Insert(0, _mapExtentBack(0))
                _mapExtentBack.RemoveAt(0)
                Return CType(_mapExtentBack(0), RectangleShape)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Sub AddMapState(ByVal mapExtent As RectangleShape)
        'we check the current extent first since the advisory extent is stored only once in the beginning
        If _mapExtentBack.Count > 0 AndAlso RectanglesAreTheSame(mapExtent, CType(_mapExtentBack(0), RectangleShape)) Then
            'the map extent is the same, do not add to the stack again
            Return
        End If


        ' An extent equal to the next forward entry is also ignored. These extent-only
        ' overloads never clear the forward list, so it is kept either way.
        If _mapExtentForward.Count > 0 AndAlso RectanglesAreTheSame(mapExtent, CType(_mapExtentForward(0), RectangleShape)) Then
            'the map extent is the same, do not add to the stack again
            Return
        End If


        _mapExtentBack.Insert(0, mapExtent)

    End Sub

    ''' <summary>
    ''' Only the extent is recorded; the overlays argument is not read.
    ''' </summary>
    Public Sub AddMapState(ByVal overlays As GeoCollection(Of Overlay), ByVal mapExtent As RectangleShape)
        'we check the current extent first since the advisory extent is stored only once in the beginning
        If _mapExtentBack.Count > 0 AndAlso RectanglesAreTheSame(mapExtent, CType(_mapExtentBack(0), RectangleShape)) Then
            'the map extent is the same, do not add to the stack again
            Return
        End If

        If _mapExtentForward.Count > 0 AndAlso RectanglesAreTheSame(mapExtent, CType(_mapExtentForward(0), RectangleShape)) Then
            'the map extent is the same, do not add to the stack again
            Return
        End If


        _mapExtentBack.Insert(0, mapExtent)

    End Sub

    Public Sub AddMapState(ByVal mapShapes As LayerOverlay, ByVal mapExtent As RectangleShape)
        'when the scale is very small, do not add the extent
        'this is to avoid scale such as .0000000001, that is causing errors

        If mapExtent.Width <= 0 Then Return


        'we check the current extent first since the advisory extent is stored only once in the beginning
        If _mapExtentBack.Count > 0 AndAlso RectanglesAreTheSame(mapExtent, CType(_mapExtentBack(0), RectangleShape)) Then
            'the map extent is the same, do not add to the stack again
            Return
        End If

        ' Copies the layer references into a new overlay so this entry keeps its own layer
        ' collection if the caller's overlay changes later. The layer objects themselves are
        ' the same ones.
        Dim AddLayer As New LayerOverlay()


        For Each oLayer As ThinkGeo.MapSuite.Core.Layer In mapShapes.Layers
            AddLayer.Layers.Add(oLayer)
        Next oLayer


        ' Layers, extent and storm items are pushed together so index 0 of each back list
        ' describes the same state.
        _mapShapesBack.Insert(0, AddLayer)
        _mapExtentBack.Insert(0, mapExtent)
        _analyzedStormBack.Insert(0, A_PublicSubs.AnalyzedStorm_WantedItems)
        ' A newly recorded state discards everything ahead of it, so stepping forward never
        ' returns a state from an abandoned branch.
        _mapShapesForward.Clear()
        _mapExtentForward.Clear()
        _analyzedStormForward.Clear()
    End Sub


    ''' <summary>
    ''' Clears the stacks
    ''' </summary>
    Public Sub ClearHistory()
        ' Only the history lists are reset. DefaultExtent, DefaultRecord and the display
        ' defaults keep their values.
        Me._mapShapesBack = New ArrayList()
        Me._mapShapesForward = New ArrayList()
        _mapExtentBack = New ArrayList()
        _mapExtentForward = New ArrayList()
        _analyzedStormForward = New ArrayList()
        _analyzedStormBack = New ArrayList()
    End Sub

    Public Function GetLastMapState() As GeoCollection(Of Overlay)
        Return Nothing
    End Function


    Public Function GetNextMapState() As GeoCollection(Of Overlay)
        Return Nothing
    End Function


    ''' <summary>
    ''' Compare two RectangleShape object to tell if they are the same 
    ''' </summary>
    Private Function RectanglesAreTheSame(ByVal rec1 As RectangleShape, ByVal rec2 As RectangleShape) As Boolean
        ' Exact floating-point comparison of both corners. An extent that differs by any
        ' amount in any coordinate counts as new.
        If rec1.UpperLeftPoint.X = rec2.UpperLeftPoint.X AndAlso rec1.UpperLeftPoint.Y = rec2.UpperLeftPoint.Y AndAlso rec1.LowerRightPoint.X = rec2.LowerRightPoint.X AndAlso rec1.LowerRightPoint.Y = rec2.LowerRightPoint.Y Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region
End Class
