' Off/On flag for zoom mode; On is bracketed as a VB keyword.
Namespace Ixnodex.Client.Windows.Controls.MapOverlays
Friend Enum IxnodexZoomMode
    Off
    [On]
End Enum
End Namespace
