''' <summary>
''' Stores where a storm info box is placed: a location choice from the enum, an X and Y pair, and a
''' flag that marks a user-selected location. Assigning the location through its property keeps the
''' flag in step with it, while the coordinate properties only store and return their values.
''' </summary>
Public Class MapSettings
    ''' <summary>
    ''' The first eight members name the map's corners and edge midpoints in clockwise order from
    ''' UpperLeft, and the last four name other placement modes; with no explicit values they number
    ''' 0 to 11.
    ''' </summary>
    Public Enum InfoBoxLocation
        UpperLeft
        UpperMiddle
        UpperRight
        MiddleRight
        LowerRight
        LowerMiddle
        LowerLeft
        MiddleLeft
        CustomLocation
        NearStorm
        BannerAtTop
        UserSelected
    End Enum

    ''' <summary>
    ''' The coordinates are stored as given, with no range or sign check.
    ''' </summary>
    Private _X As Integer
    Private _Y As Integer
    Private _userSelectedLocation As Boolean
    ''' <summary>
    ''' Until a location is assigned this field holds UpperLeft, the enum's zero value, and the flag
    ''' stays False, so the two already agree.
    ''' </summary>
    Private _stormInfoBoxLocation As InfoBoxLocation
    Public Property StormInfoBox_X As Integer
        Set(ByVal value As Integer)
            _X = value
        End Set
        Get
            Return _X
        End Get
    End Property
    Public Property StormInfoBox_Y As Integer
        Set(ByVal value As Integer)
            _Y = value
        End Set
        Get
            Return _Y
        End Get
    End Property
    Public Property UserSelectedLocation As Boolean
        Get
            Return _userSelectedLocation
        End Get
        Set(ByVal value As Boolean)
            _userSelectedLocation = value
        End Set
    End Property
    Public Property StormInfoBoxLocation As InfoBoxLocation
        Set(ByVal value As InfoBoxLocation)
            _stormInfoBoxLocation = value
            ' Choosing UserSelected sets UserSelectedLocation, and any other value clears it.
            ' Setting UserSelectedLocation directly leaves the location unchanged, and the next
            ' location assignment overwrites it.
            UserSelectedLocation = (value = InfoBoxLocation.UserSelected)
        End Set
        Get
            Return _stormInfoBoxLocation
        End Get
    End Property

End Class
