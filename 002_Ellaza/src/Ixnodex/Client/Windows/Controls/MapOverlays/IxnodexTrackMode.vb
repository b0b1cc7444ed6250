' Off/On flag for track mode; On is bracketed as a VB keyword.
Namespace Ixnodex.Client.Windows.Controls.MapOverlays
Friend Enum IxnodexTrackMode
    Off
    [On]
End Enum
End Namespace
