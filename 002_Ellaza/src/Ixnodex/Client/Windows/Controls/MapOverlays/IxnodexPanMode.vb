' Off/On flag for pan mode; On is bracketed as a VB keyword.
Namespace Ixnodex.Client.Windows.Controls.MapOverlays
Friend Enum IxnodexPanMode
    Off
    [On]
End Enum
End Namespace
