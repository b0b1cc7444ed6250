''' <summary>
''' Interface to handle show hides in different views. example: Two Maps show different things on storm track, even the active storm.
''' </summary>
''' <remarks></remarks>
Public Interface IStormRenderHelper

    ''' <summary>
    ''' Takes no arguments, so whatever map setup needs comes from state the caller does not pass.
    ''' </summary>
    Sub InitializeMap()

    Sub HideAllAnnotateText()
    ''' <summary>
    ''' Overloaded: this form takes no advisory, while the next names the Advisory whose features
    ''' are affected.
    ''' </summary>
    Sub HideAllStormFeatures()
    Sub HideAllStormFeatures(ByVal theAdvisory As Advisory)
    Sub HideClosestAnnotation(ByVal theAnnos As AnnotationCollection)
    Sub HideLegends(ByVal theAdvosory As Advisory)
    Sub HideStatesBoarder()
    Sub HideStormInfoBox(ByVal theAdvisory As Advisory)
    Sub MoveClosestTextToHere(ByVal theAnnos As AnnotationCollection)
    ''' <summary>
    ''' Takes integer x and y as the target position for the info box.
    ''' </summary>
    Sub MoveStormInfoBox(ByVal x As Integer, ByVal y As Integer)
    Sub MoveToNearestAdvisory(ByVal theStorm As Storm)
    Sub MoveToNearestHourlyForecast(ByVal theAdvisory As Advisory)
    Sub ReDrawBoarders()
    ''' <summary>
    ''' Takes every gage source in one call, each with its own refresh flag, plus wind speed,
    ''' probabilities file, active-map flag, advisory and wind tags, so one call covers floods, rain
    ''' and river gages.
    ''' </summary>
    Sub ReDrawGages(ByVal theFloods As Floods, ByVal refreshFloods As Boolean, ByVal theRain As Rain, ByVal currentRain As Boolean, ByVal refreshRain As Boolean, ByVal windSpeed As NHCProduct.WindStrenghKts, ByVal probsFile As String, ByVal activeMap As Boolean, ByVal theAdvisory As Advisory, ByVal windTags As WindTagCollection, ByVal _theRiverGages As RiverGageCollection, ByVal refreshRiverGages As Boolean)
    ''' <summary>
    ''' Shares windSpeed, probsFile and windTags with ReDrawGages, so callers can pass the same
    ''' values to both.
    ''' </summary>
    Sub ReDrawStormPolygons(ByVal theAdvisory As Advisory, ByVal windTags As WindTagCollection, ByVal rangeMarkSpot As RangeMark, ByVal windSpeed As NHCProduct.WindStrenghKts, ByVal probsFile As String)
    Sub ReDrawStormTracks(ByVal theAdvisory As Advisory)
    Sub RemoveStormLayers(ByVal theStorm As Storm)
    Sub ShowActualTrack(ByVal theAdvisory As Advisory)
    Sub ShowAdvisoryOverlays(ByVal theAdvisory As Advisory, ByVal howMany As Integer)
    Sub ShowAlternativeTrack(ByVal theAdvisory As Advisory)
    Sub ShowAnnotateText(ByVal theAnnos As AnnotationCollection)
    Sub ShowCityNames()
    Sub ShowCountyBoarders()
    Sub ShowCountryBoarders()
    Sub ShowDecisionArc(ByVal theAdvisory As Advisory)
    Sub ShowErrorCone(ByVal theAdvisory As Advisory)
    Sub ShowErrorCone34k(ByVal theAdvisory As Advisory)
    ''' <summary>
    ''' ShowFloods and ShowRiverGages share the same refresh and archive flag pair; ShowRain uses
    ''' current and refresh instead.
    ''' </summary>
    Sub ShowFloods(ByVal theFloods As Floods, ByVal refresh As Boolean, ByVal archive As Boolean)
    Sub ShowForecastInfoLabels(ByVal theAdvisory As Advisory)
    Sub ShowForecastTrack(ByVal theAdvisory As Advisory)
    Sub ShowInactiveTrack(ByVal theAdvisory As Advisory)
    Sub ShowLegends(ByVal theAdvosory As Advisory, ByVal activeStorm As Boolean)
    Sub ShowPreviousTrack(ByVal theAdvisory As Advisory)
    Sub ShowPreviousTrackLabels(ByVal theAdvisory As Advisory)
    Sub ShowRain(ByVal theRain As Rain, ByVal current As Boolean, ByVal refresh As Boolean)
    Sub ShowRangeMarks(ByVal rangeMarkCenter As RangeMark)
    Sub ShowRiverGages(ByVal theGages As RiverGageCollection, ByVal refresh As Boolean, ByVal archive As Boolean)
    Sub ShowStatesBoarder()
    Sub ShowStormCenter(ByVal theAdvisory As Advisory)
    ''' <summary>
    ''' Unlike the other show members, this also receives MapSettings alongside the advisory.
    ''' </summary>
    Sub ShowStormInfoBox(ByVal theAdvisory As Advisory, ByVal mapSets As MapSettings)
    Sub ShowStormLabel(ByVal theAdvisory As Advisory)
    Sub ShowTides(ByVal archive As Boolean)
    Sub ShowWarnings(ByVal theAdvisory As Advisory)
    Sub ShowWarningsFlags(ByVal theAdvisory As Advisory)
    Sub ShowWindProbabilityLocations(ByVal theAdvisory As Advisory)
    ''' <summary>
    ''' Overloaded: the second form adds a probsFile path string to the wind speed.
    ''' </summary>
    Sub ShowWindProjections(ByVal speed As NHCProduct.WindStrenghKts)
    Sub ShowWindProjections(ByVal speed As NHCProduct.WindStrenghKts, ByVal probsFile As String)
    Sub ShowWindRings(ByVal theAdvisory As Advisory)
    Sub ShowWindSwath(ByVal theAdvisory As Advisory)
    Sub ShowWindTags(ByVal theAdvisory As Advisory, ByVal theTags As WindTagCollection)

End Interface
