''' <summary>
''' Holds four quadrant wind radii as integers, reports whether any has been filled in, and can
''' widen a partly filled set so that no quadrant is left at zero.
''' </summary>
Public Class WindRange
    Private _southWest As Integer
    Private _southEast As Integer
    Private _northWest As Integer
    Private _northEast As Integer

    Public Property SouthWest() As Integer
        Get
            SouthWest = _southWest
        End Get
        Set(ByVal value As Integer)
            _southWest = value
        End Set
    End Property

    Public Property SouthEast() As Integer
        Get
            SouthEast = _southEast
        End Get
        Set(ByVal value As Integer)
            _southEast = value
        End Set
    End Property

    Public Property NorthWest() As Integer
        Get
            NorthWest = _northWest
        End Get
        Set(ByVal value As Integer)
            _northWest = value
        End Set
    End Property

    Public Property NorthEast() As Integer
        Get
            NorthEast = _northEast
        End Get
        Set(ByVal value As Integer)
            _northEast = value
        End Set
    End Property

    Public ReadOnly Property WindRangesComputed() As Boolean
        Get
            ' True if any quadrant is nonzero, negatives included, so a freshly created WindRange
            ' reads False.
            Return ((Me.NorthEast <> 0) OrElse (Me.NorthWest <> 0) OrElse (Me.SouthEast <> 0) OrElse (Me.SouthWest <> 0))
        End Get
    End Property

    ''' <summary>
    ''' Acts only when at least one quadrant is positive: with NorthEast 20 and the rest 0,
    ''' NorthWest, SouthEast and SouthWest become 8 and NorthEast stays 20; an all-zero or
    ''' all-negative set is left unchanged.
    ''' </summary>
    Public Sub SetBumpOutRange()
        'bump up 17mph storm radius to 34mph storm radius distances
        If Me.SouthWest > 0 OrElse Me.SouthEast > 0 OrElse Me.NorthWest > 0 OrElse Me.NorthEast > 0 Then
            If Me.NorthWest = 0 Then Me.NorthWest = 8
            If Me.NorthEast = 0 Then Me.NorthEast = 8
            If Me.SouthEast = 0 Then Me.SouthEast = 8
            If Me.SouthWest = 0 Then Me.SouthWest = 8
        End If
    End Sub
End Class
