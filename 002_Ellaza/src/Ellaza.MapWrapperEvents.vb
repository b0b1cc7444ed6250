Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

  Private WithEvents ReportsListBox As System.Windows.Forms.ListBox

#Region "ThinkGeoMap"

#Region "Create Custom Marker"
  Private Sub TestProducts()

    ' Rebuild mode regenerates the index even if one already exists.
    ShapeFileFeatureSource.BuildIndexFile("C:\Users\jdoe\AppData\Roaming\Ellaza\countrieswoUS.shp", BuildIndexMode.Rebuild)
    ShapeFileFeatureSource.BuildIndexFile("C:\Users\jdoe\AppData\Roaming\Ellaza\countrieswoUS2.shp", BuildIndexMode.Rebuild)

  End Sub

  ''' <summary>
  ''' Every extent change reruns the after-draw routine, so overlays follow each pan and zoom.
  ''' </summary>
  Private Sub _mapMaster_MapExtentChanged() Handles _mapMaster.MapExtentChanged

    StormMap_AfterMapDraw()

  End Sub

  ''' <summary>
  ''' The map wrapper asks for a display refresh after it rebuilds an overlay by itself (the
  ''' exercise wizard's storm); FinalizeMap here would run that rebuild again.
  ''' </summary>
  Private Sub _mapMaster_RefreshMap() Handles _mapMaster.RefreshMap

    StormMap.Refresh()

  End Sub


#End Region


#End Region

  ''' <summary>
  ''' Runs when the map raises DisplayAdvisory; it does nothing unless the active or archived storm
  ''' display is on.
  ''' </summary>
  Private Sub MoveToNearestAdvisory(ByVal advisory As Advisory) Handles _mapMaster.DisplayAdvisory

    If activeStorms.Display Then


      ' Features are hidden while the previous advisory is still selected, so its plotted items
      ' are cleared before the new advisory takes over.
      activeStorms.SelectedStorm.HideAllStormFeatures()
      activeStorms.SelectedStorm.SelectedAdvisory = advisory
      ' Read back from SelectedAdvisory after assigning it, so the record position always matches
      ' the advisory just selected.
      CurrentStormThisRecord = activeStorms.SelectedStorm.SelectedAdvisory.AdvisoryCountPosition
      PlotIsForActives = True 'also for the plot of the menu's Nearest Advisory that raised this event
      ' The analysis is plotted twice, first with ErrorEllipsePlus34 on and then off, so the flag
      ' is left False for any later plot.
      AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
      mod_MapRoutines.DoAnalysisPlot()
      AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
      mod_MapRoutines.DoAnalysisPlot()
      ZoomMapToStorm(activeStorms.SelectedStorm)

    End If

    ' This is not an Else, so if both active and archived storms are displayed, both branches run
    ' for the same advisory.
    If archiveStorms.Display Then
      CurrentStormThisRecord = advisory.AdvisoryCountPosition
      archiveStorms.SelectedStorm.HideAllStormFeatures()
      archiveStorms.SelectedStorm.SelectedAdvisory = advisory
      CurrentStormThisRecord = archiveStorms.SelectedStorm.SelectedAdvisory.AdvisoryCountPosition
      ' Same two-pass plot as the active branch; the flag ends up False here too.
      AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True
      mod_MapRoutines.DoAnalysisPlot()
      AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = False
      mod_MapRoutines.DoAnalysisPlot()
      ZoomMapToStorm(archiveStorms.SelectedStorm)
    End If


  End Sub

  ''' <summary>
  ''' Runs when the map raises DisplayForecastHour (the map menu's nearest forecast hour); as for
  ''' DisplayAdvisory, each displayed list's selected storm moves to that hour.
  ''' </summary>
  Private Sub MoveToNearestForecastHour(ByVal theHour As Integer) Handles _mapMaster.DisplayForecastHour

    If activeStorms.Display AndAlso activeStorms.HasSelectedStorm Then activeStorms.SelectedStorm.SelectedAdvisory.SelectHour(theHour)
    If archiveStorms.Display AndAlso archiveStorms.HasSelectedStorm Then archiveStorms.SelectedStorm.SelectedAdvisory.SelectHour(theHour)
    FinalizeMap(True)

  End Sub

End Class
