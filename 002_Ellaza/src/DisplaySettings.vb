''' <summary>
''' Holds the on/off switches for each display layer, plus a selector for which forecast variant is
''' shown. Each property reads and writes its own backing field directly, so callers toggle layers
''' one at a time. Clone hands out an independent copy so a set of choices can be kept or changed
''' separately. TurnOffAllDisplays and ShowExerciseWizardOnly overwrite many flags at once. Neither
''' of those two methods touches ForecastType, so the chosen forecast variant survives either reset.
''' </summary>
Public Class DisplaySettings
    ''' <summary>
    ''' Names the four forecast variants a caller can choose between. Three are Alternate_ variants,
    ''' and Normal is the one the settings start with.
    ''' </summary>
    Public Enum Forecast_Types
        Alternate_DirectHit
        Alternate_Left
        Alternate_Right
        Normal
    End Enum
    ''' <summary>
    ''' The explicit Normal initializer matters. Normal is the fourth member, so its underlying
    ''' value is 3. Without the initializer the field would hold 0, which is Alternate_DirectHit,
    ''' and a new instance would start on an alternate forecast.
    ''' </summary>
    Private _forecastType As Forecast_Types = Forecast_Types.Normal
    ''' <summary>
    ''' Each Boolean field without an initializer starts as False, so a new instance shows none of
    ''' those layers until a setter turns them on.
    ''' </summary>
    Private _displayActualTrack As Boolean
    Private _displayAdvisoryOverlays As Boolean
    Private _displayAlternateTrack As Boolean
    Private _displayAnnotateText As Boolean
    Private _displayArchivedFloods As Boolean
    Private _displayArchivedRain As Boolean
    Private _displayArchivedRiverGages As Boolean
    Private _displayArchivedTides As Boolean
    Private _displayArchivedWindProbabilities As Boolean
    Private _displayCityNames As Boolean
    Private _displayDecisionArc As Boolean
    Private _displayErrorCone As Boolean
    Private _displayErrorCone34k As Boolean
    Private _displayExerciseWizard As Boolean
    Private _displayFloods As Boolean
    Private _displayForecastInfoLabels As Boolean
    Private _displayHourlyForecasts As Boolean
    Private _displayPastTracks As Boolean
    Private _displayRain As Boolean
    Private _displayRangeMarks As Boolean
    Private _displayRiverGages As Boolean
    Private _displayStormInfoBox As Boolean
    Private _displayTides As Boolean
    Private _displayWatchesWarnings As Boolean
    Private _displayWatchesWarningsFlags As Boolean
    ''' <summary>
    ''' This is the only flag that starts as True, so a new instance draws watch and warning lines
    ''' with no setter call. That holds even while DisplayWatchesWarnings itself is still False.
    ''' </summary>
    Private _displayWatchesWarningsLines As Boolean = True
    Private _displayWindProbabilities As Boolean
    Private _displayWindProbabilityLocations As Boolean
    Private _displayWindRings As Boolean
    ''' <summary>
    ''' The explicit False gives the same value the Boolean default would.
    ''' </summary>
    Private _displayWindRingBoardersOnly As Boolean = False
    Private _displayWindSwath As Boolean
    Private _displayWindTags As Boolean
    ''' <summary>
    ''' The setter stores any value with no range check, so an integer cast to Forecast_Types
    ''' outside the four members is kept as is.
    ''' </summary>
    Property ForecastType() As Forecast_Types
        Get
            Return _forecastType
        End Get
        Set(ByVal Value As Forecast_Types)
            _forecastType = Value
        End Set
    End Property
    ''' <summary>
    ''' This and the Display* properties that follow each map one to one onto a backing field.
    ''' Setting one flag never changes another here, and no rule between related flags is enforced
    ''' in this class.
    ''' </summary>
    Property DisplayActualTrack() As Boolean
        Get
            Return _displayActualTrack
        End Get
        Set(ByVal Value As Boolean)
            _displayActualTrack = Value
        End Set
    End Property
    Property DisplayAdvisoryOverlays() As Boolean
        Get
            Return _displayAdvisoryOverlays
        End Get
        Set(ByVal Value As Boolean)
            _displayAdvisoryOverlays = Value
        End Set
    End Property
    Property DisplayAlternateTrack() As Boolean
        Get
            Return _displayAlternateTrack
        End Get
        Set(ByVal Value As Boolean)
            _displayAlternateTrack = Value
        End Set
    End Property
    Property DisplayAnnotateText() As Boolean
        Get
            Return _displayAnnotateText
        End Get
        Set(ByVal Value As Boolean)
            _displayAnnotateText = Value
        End Set
    End Property
    Property DisplayArchivedFloods() As Boolean
        Get
            Return _displayArchivedFloods
        End Get
        Set(ByVal Value As Boolean)
            _displayArchivedFloods = Value
        End Set
    End Property
    Property DisplayArchivedRain() As Boolean
        Get
            Return _displayArchivedRain
        End Get
        Set(ByVal Value As Boolean)
            _displayArchivedRain = Value
        End Set
    End Property
    Property DisplayArchivedRiverGages() As Boolean
        Get
            Return _displayArchivedRiverGages
        End Get
        Set(ByVal Value As Boolean)
            _displayArchivedRiverGages = Value
        End Set
    End Property
    Property DisplayArchivedTides() As Boolean
        Get
            Return _displayArchivedTides
        End Get
        Set(ByVal Value As Boolean)
            _displayArchivedTides = Value
        End Set
    End Property
    Property DisplayArchivedWindProbabilities() As Boolean
        Get
            Return _displayArchivedWindProbabilities
        End Get
        Set(ByVal Value As Boolean)
            _displayArchivedWindProbabilities = Value
        End Set
    End Property
    Property DisplayCityNames() As Boolean
        Get
            Return _displayCityNames
        End Get
        Set(ByVal Value As Boolean)
            _displayCityNames = Value
        End Set
    End Property
    Property DisplayDecisionArc() As Boolean
        Get
            Return _displayDecisionArc
        End Get
        Set(ByVal Value As Boolean)
            _displayDecisionArc = Value
        End Set
    End Property
    Property DisplayErrorCone() As Boolean
        Get
            Return _displayErrorCone
        End Get
        Set(ByVal Value As Boolean)
            _displayErrorCone = Value
        End Set
    End Property
    Property DisplayErrorCone34k() As Boolean
        Get
            Return _displayErrorCone34k
        End Get
        Set(ByVal Value As Boolean)
            _displayErrorCone34k = Value
        End Set
    End Property
    Property DisplayExerciseWizard() As Boolean
        Get
            Return _displayExerciseWizard
        End Get
        Set(ByVal Value As Boolean)
            _displayExerciseWizard = Value
        End Set
    End Property
    Property DisplayFloods() As Boolean
        Get
            Return _displayFloods
        End Get
        Set(ByVal Value As Boolean)
            _displayFloods = Value
        End Set
    End Property
    Property DisplayForecastInfoLabels() As Boolean
        Get
            Return _displayForecastInfoLabels
        End Get
        Set(ByVal Value As Boolean)
            _displayForecastInfoLabels = Value
        End Set
    End Property
    Property DisplayHourlyForecasts() As Boolean
        Get
            Return _displayHourlyForecasts
        End Get
        Set(ByVal Value As Boolean)
            _displayHourlyForecasts = Value
        End Set
    End Property
    Property DisplayPastTracks() As Boolean
        Get
            Return _displayPastTracks
        End Get
        Set(ByVal Value As Boolean)
            _displayPastTracks = Value
        End Set
    End Property
    Property DisplayRain() As Boolean
        Get
            Return _displayRain
        End Get
        Set(ByVal Value As Boolean)
            _displayRain = Value
        End Set
    End Property
    Property DisplayRangeMarks() As Boolean
        Get
            Return _displayRangeMarks
        End Get
        Set(ByVal Value As Boolean)
            _displayRangeMarks = Value
        End Set
    End Property
    Property DisplayRiverGages() As Boolean
        Get
            Return _displayRiverGages
        End Get
        Set(ByVal Value As Boolean)
            _displayRiverGages = Value
        End Set
    End Property
    Property DisplayStormInfoBox() As Boolean
        Get
            Return _displayStormInfoBox
        End Get
        Set(ByVal Value As Boolean)
            _displayStormInfoBox = Value
        End Set
    End Property
    Property DisplayTides() As Boolean
        Get
            Return _displayTides
        End Get
        Set(ByVal Value As Boolean)
            _displayTides = Value
        End Set
    End Property
    ''' <summary>
    ''' This flag is stored separately from the Flags and Lines sub-settings below it. Turning it
    ''' off leaves DisplayWatchesWarningsFlags and DisplayWatchesWarningsLines at their current
    ''' values.
    ''' </summary>
    Property DisplayWatchesWarnings() As Boolean
        Get
            Return _displayWatchesWarnings
        End Get
        Set(ByVal Value As Boolean)
            _displayWatchesWarnings = Value
        End Set
    End Property
    Property DisplayWatchesWarningsFlags() As Boolean
        Get
            Return _displayWatchesWarningsFlags
        End Get
        Set(ByVal Value As Boolean)
            _displayWatchesWarningsFlags = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns True on a fresh instance because of the field initializer. It becomes False only
    ''' through this setter or one of the two bulk methods below.
    ''' </summary>
    Property DisplayWatchesWarningsLines() As Boolean
        Get
            Return _displayWatchesWarningsLines
        End Get
        Set(ByVal Value As Boolean)
            _displayWatchesWarningsLines = Value
        End Set
    End Property


    Property DisplayWindProbabilities() As Boolean
        Get
            Return _displayWindProbabilities
        End Get
        Set(ByVal Value As Boolean)
            _displayWindProbabilities = Value
        End Set
    End Property
    Property DisplayWindProbabilityLocations() As Boolean
        Get
            Return _displayWindProbabilityLocations
        End Get
        Set(ByVal Value As Boolean)
            _displayWindProbabilityLocations = Value
        End Set
    End Property
    
    Property DisplayWindRings() As Boolean
        Get
            Return _displayWindRings
        End Get
        Set(ByVal Value As Boolean)
            _displayWindRings = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept as its own flag apart from DisplayWindRings. Both can be True at the same time, and
    ''' this class does not link them.
    ''' </summary>
    Property DisplayWindRingBoardersOnly() As Boolean
        Get
            Return _displayWindRingBoardersOnly
        End Get
        Set(ByVal Value As Boolean)
            _displayWindRingBoardersOnly = Value
        End Set
    End Property
    Property DisplayWindSwath() As Boolean
        Get
            Return _displayWindSwath
        End Get
        Set(ByVal Value As Boolean)
            _displayWindSwath = Value
        End Set
    End Property
    Property DisplayWindTags() As Boolean
        Get
            Return _displayWindTags
        End Get
        Set(ByVal Value As Boolean)
            _displayWindTags = Value
        End Set
    End Property

    ''' <summary>
    ''' MemberwiseClone copies every field by value. Each field here is a Boolean or a
    ''' Forecast_Types value, so changing the copy never changes the original. For example, clone a
    ''' settings object that has DisplayRain True, then set the clone's DisplayRain to False, and
    ''' the original still reads True.
    ''' </summary>
    Function Clone() As DisplaySettings
        Return DirectCast(MemberwiseClone(), DisplaySettings)
    End Function
    ''' <summary>
    ''' Writes False into each Boolean display field directly, without going through the setters.
    ''' That includes _displayWatchesWarningsLines, so after this call the lines flag reads False
    ''' even though a new instance starts with it True. _forecastType is not assigned, so the
    ''' selected forecast variant is kept.
    ''' </summary>
    Sub TurnOffAllDisplays()
        _displayActualTrack = False
        _displayAdvisoryOverlays = False
        _displayAlternateTrack = False
        _displayAnnotateText = False
        _displayArchivedFloods = False
        _displayArchivedRain = False
        _displayArchivedRiverGages = False
        _displayArchivedTides = False
        _displayArchivedWindProbabilities = False
        _displayCityNames = False
        _displayDecisionArc = False
        _displayErrorCone = False
        _displayErrorCone34k = False
        _displayExerciseWizard = False
        _displayFloods = False
        _displayForecastInfoLabels = False
        _displayHourlyForecasts = False
        _displayPastTracks = False
        _displayRain = False
        _displayRangeMarks = False
        _displayRiverGages = False
        _displayStormInfoBox = False
        _displayTides = False
        _displayWatchesWarnings = False
        _displayWatchesWarningsFlags = False
        ' This clears the one flag whose starting value is True. After this call the object no
        ' longer matches a freshly constructed one.
        _displayWatchesWarningsLines = False
        _displayWindProbabilities = False
        _displayWindProbabilityLocations = False
        _displayWindRings = False
        _displayWindRingBoardersOnly = False
        _displayWindSwath = False
        _displayWindTags = False

    End Sub
    ''' <summary>
    ''' Turns on the exercise wizard flag and writes False to the display flags listed here, by
    ''' direct field writes. Callers get a view where the wizard is the only layer this method turns
    ''' on, whatever was enabled before. As in TurnOffAllDisplays, _forecastType is not assigned, so
    ''' the forecast variant stays as it was.
    ''' </summary>
    Sub ShowExerciseWizardOnly()
        _displayActualTrack = False
        _displayAdvisoryOverlays = False
        _displayAlternateTrack = False
        _displayAnnotateText = False
        _displayArchivedFloods = False
        _displayArchivedRain = False
        _displayArchivedRiverGages = False
        _displayArchivedTides = False
        _displayArchivedWindProbabilities = False
        _displayCityNames = False
        _displayDecisionArc = False
        _displayErrorCone = False
        _displayErrorCone34k = False
        ' This is the only assignment of True in the method, and it is what sets this preset apart
        ' from TurnOffAllDisplays.
        _displayExerciseWizard = True
        _displayFloods = False
        _displayForecastInfoLabels = False
        _displayHourlyForecasts = False
        _displayPastTracks = False
        _displayRain = False
        _displayRangeMarks = False
        _displayRiverGages = False
        _displayStormInfoBox = False
        _displayTides = False
        _displayWatchesWarnings = False
        _displayWatchesWarningsFlags = False
        ' Cleared here as well, even though its starting value is True, so the wizard view shows
        ' no watch or warning lines.
        _displayWatchesWarningsLines = False
        _displayWindProbabilities = False
        _displayWindProbabilityLocations = False
        _displayWindRings = False
        _displayWindSwath = False
        _displayWindTags = False

    End Sub
End Class
