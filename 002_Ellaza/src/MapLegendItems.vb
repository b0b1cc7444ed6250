''' <summary>
''' Holds on/off switches for the map legend sections. Every switch starts on except NHCDisclaimer,
''' and SetAllLegendItems turns them all on or off together.
''' </summary>
Public Class MapLegendItems
       Public Property FloodOutlook() As Boolean = True
       Public Property NHCDisclaimer() As Boolean = False
       Public Property Rain() As Boolean = True
       Public Property StormFeatures() As Boolean = True
       Public Property StormInfo() As Boolean = True
       Public Property WatchesAndWarnings() As Boolean = True
       Public Property WindDecay() As Boolean = True
       Public Property WindProbabilities() As Boolean = True
       Public Property WindSpeeds() As Boolean = True
       Public Property RiverGages() As Boolean = True

       Public Sub SetAllLegendItems(ByVal enabled As Boolean)
           Me.FloodOutlook = enabled
           Me.NHCDisclaimer = enabled
           Me.Rain = enabled
           Me.RiverGages = enabled
           Me.StormFeatures = enabled
           Me.StormInfo = enabled
           Me.WatchesAndWarnings = enabled
           Me.WindDecay = enabled
           Me.WindProbabilities = enabled
           ' WindSpeeds copies WatchesAndWarnings, which was just set, so it also ends up equal to
           ' enabled.
           Me.WindSpeeds = Me.WatchesAndWarnings
       End Sub
   End Class
