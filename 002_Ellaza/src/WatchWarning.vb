''' <summary>
''' Records one watch or warning: its type, a basin and a from/to pair of location numbers, along
''' with the two enums that define the allowed types and basins.
''' </summary>
Public Class WatchWarning
    Private _type As WatchWarningType
    ''' <summary>
    ''' FromLocation and ToLocation are plain integers set independently; nothing here checks what
    ''' they refer to or that From is not greater than To.
    ''' </summary>
    Private _fromLocation As Integer
    Private _toLocation As Integer
    Private _watchWarningBasin As WatchWarningBasinTypes

    ''' <summary>
    ''' Both enums number their members from zero, so a fresh WatchWarning has Type None and Basin
    ''' USA until they are set.
    ''' </summary>
    Public Enum WatchWarningType
        None 'these are "new" types, terminology may differ from actual national hurricane center watch definitions
        HurricaneWarning
        HurricaneWatch
        TropicalStormWarning
        TropicalStormWatch
    End Enum

    Public Enum WatchWarningBasinTypes
        USA
        Caribbean_Bahamas
        Central_America_East
        South_America
        Central_America_West
        Hawaii
    End Enum

    Public Property Type() As WatchWarningType
        Get
            Type = _type
        End Get
        Set(ByVal value As WatchWarningType)
            _type = value
        End Set
    End Property

    Public Property FromLocation() As Integer
        Get
            FromLocation = _fromLocation
        End Get
        Set(ByVal value As Integer)
            _fromLocation = value
        End Set
    End Property

    Public Property ToLocation() As Integer
        Get
            ToLocation = _toLocation
        End Get
        Set(ByVal value As Integer)
            _toLocation = value
        End Set
    End Property

    Public Property Basin() As WatchWarningBasinTypes
        Get
            Basin = _watchWarningBasin
        End Get
        Set(ByVal value As WatchWarningBasinTypes)
            _watchWarningBasin = value
        End Set
    End Property

End Class
