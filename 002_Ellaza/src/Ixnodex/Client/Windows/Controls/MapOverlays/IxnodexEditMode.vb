' Off/On flag for edit mode; On is bracketed as a VB keyword.
Namespace Ixnodex.Client.Windows.Controls.MapOverlays
Friend Enum IxnodexEditMode
    Off
    [On]
End Enum
End Namespace
