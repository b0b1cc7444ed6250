''' <summary>
''' Keep track of the mode of which map will be performing the next mouse move.
''' </summary>
''' <remarks></remarks>
Public Enum MapMoveMode
    ''' <summary>
    ''' As the first member (0), this is the default for an unset field.
    ''' </summary>
    TrackZoomIn
    Pan

End Enum
