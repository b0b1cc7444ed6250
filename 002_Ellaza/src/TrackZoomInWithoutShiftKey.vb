Imports ThinkGeo.MapSuite.DesktopEdition

Namespace TrackZoomInWithoutShiftKey

    ''' <summary>
    ''' The map's extent overlay. In TrackZoomIn mode a left drag draws the box the map zooms into,
    ''' with no Shift key needed; in Pan mode a left drag pans the map.
    ''' </summary>
    Public Class ModeInteractiveOverlay
        Inherits ExtentInteractiveOverlay

        Public Property MapMode As MapMoveMode

        Protected Overrides Function MouseDownCore(ByVal interactionArguments As InteractionArguments) As InteractiveResult
            interactionArguments.ShiftKeyDown = (MapMode = MapMoveMode.TrackZoomIn)
            Return MyBase.MouseDownCore(interactionArguments)
        End Function

    End Class

End Namespace
