' Serves as the base for a downloadable storm product: it holds the shared storm constants and
' enumerations, the product's remote and local locations, and the text read from the local copy.
' DownloadProduct asks a DataFileUpdater whether a newer remote version exists and, if so,
' downloads it. It then reads the local file, so ProductText and PreviousText move along by one on
' each successful read. Failures set ErrorMessage and return False rather than throwing.
#Region "Imports"

#End Region

Public MustInherit Class NHCProduct

#Region "Constants"

  Public Const FORECAST_HOURS As Integer = 120
  Public Const COMPASS_POINTS As Integer = 35
  Public Const WIND_PROBABILITIES_COUNT As Integer = 20
  Public Const LOAD_ALL_HOURS As Integer = -1

  Public Shared ReadOnly WIND_PROBABILITES_DISTANCE As Decimal = 0.5D
  Public Shared ReadOnly MINIMUM_WIND_SPEED As Decimal = 0.1D

  Public Shared ReadOnly MINIMUM_PLOTTED_WIND_SPEED As Decimal = 5D
  Public Shared ReadOnly MINIMUM_PLOTTED_WIND_SPEED_CALC As Decimal = 0.1D

  ''' <summary>
  ''' The two factors are near reciprocals (1.150779 × 0.868976 ≈ 1.0000); for example, 100 kt ×
  ''' 1.150779 ≈ 115.08 mph.
  ''' </summary>
  Public Const KTPH_TO_MPH As Single = 1.150779
  Public Const MPH_TO_KTPH As Single = 0.868976

#End Region

#Region "Enumerations"

  Public Enum ForecastTimes As Integer
    Hour_0 = 0
    Hour_12 = 12
    Hour_24 = 24
    Hour_36 = 36
    Hour_48 = 48
    Hour_72 = 72
    Hour_96 = 96
    Hour_120 = 120
  End Enum


  Public Enum RainDay As Integer
    Day_1 = 1
    Day_2 = 2
    Day_3 = 3
  End Enum


  Public Enum StormTypes
    TropicalDepression
    TropicalStorm
    Hurricane
    MajorHurricane
    Typhoon
    Cyclone
  End Enum


  Public Enum StormBasins
    None
    Atlantic
    EastPac
    CentPac
    WestPac
    SouthPac
  End Enum

  ''' <summary>
  ''' These are wind thresholds in knots; GetStormCategoryFromKnots uses the Hurricane value, 64, as
  ''' the lower edge of Category 1.
  ''' </summary>
  Public Enum WindStrenghKts As Integer
    TropicalStorm = 34
    StrongTropicalStorm = 50
    Hurricane = 64
  End Enum

  Public Enum SS_Category As Integer
    Tropical_Storm = 0
    Category_1 = 1
    Category_2 = 2
    Category_3 = 3
    Category_4 = 4
    Category_5 = 5
  End Enum

  Public Enum AlternateStormTypes
    None
    SubtropicalDepression
    SubtropicalStorm
    PostTropicalCyclone
    RemnantsOf
  End Enum


  Public Enum NWSProductTypes
    PublicAdvisory
    ForcastAdvisory
    Discussion
    WindProbabilities
    WindSpeedProbability_Image
    FiftyKnotWindSpeedProbability_Image
    TropicalStromWindSpeedProbability_Image
    MaximumWindSpeedProbability_Image
    Warnings_Cone_Image
    Warnings_SurfaceWind_Image
    Mariners123Rule_Image
    WindHistory_Image
  End Enum


#End Region

#Region "Properties"

  Dim _updater As DataFileUpdater
  Dim _fileLocation As String
  Dim _fileName As String
  Dim _localFileLocation As String
  Dim _fileText As String
  Dim _previousText As String
  Dim _errorMessage As String
  Dim _productType As NWSProductTypes

  Public Property FileLocation() As String
    Get
      Return _fileLocation
    End Get
    Set(ByVal value As String)
      _fileLocation = value
    End Set
  End Property

  Public Property FileName() As String
    Get
      Return _fileName
    End Get
    Set(ByVal value As String)
      _fileName = value
    End Set
  End Property

  Public Property LocalFileLocation() As String
    Get
      Return _localFileLocation
    End Get
    Set(ByVal value As String)
      _localFileLocation = value
    End Set
  End Property

  ''' <summary>
  ''' Joins with a literal backslash rather than Path.Combine, so "C:\data" and "x.txt" give
  ''' "C:\data\x.txt".
  ''' </summary>
  Public ReadOnly Property FullLocalPath() As String
    Get
      Return LocalFileLocation + "\" + FileName
    End Get
  End Property

  Public ReadOnly Property ProductText() As String
    Get
      Return _fileText
    End Get
  End Property

  Public ReadOnly Property PreviousText() As String
    Get
      Return _previousText
    End Get
  End Property

  Public Property ErrorMessage() As String
    Get
      Return _errorMessage
    End Get
    Set(ByVal value As String)
      _errorMessage = value
    End Set
  End Property

  Public Property ProductType() As NWSProductTypes
    Get
      Return _productType
    End Get
    Set(value As NWSProductTypes)
      _productType = value
    End Set
  End Property

#End Region

#Region "Methods"

  Public Sub New()

  End Sub

  ''' <summary>
  ''' A Nothing settings object leaves _updater unset; UpdateAvailable then builds a default
  ''' DataFileUpdater on first use.
  ''' </summary>
  Public Sub New(ByVal settings As DataDownloadUpdateSettings)

    If Not settings Is Nothing Then
      Me._updater = New DataFileUpdater(settings)
    End If

  End Sub


  ''' <summary>
  ''' The result comes entirely from the updater comparing the remote FileLocation and FileName
  ''' against what it already has.
  ''' </summary>
  Public Function UpdateAvailable() As Boolean

    If Me._updater Is Nothing Then
      Me._updater = New DataFileUpdater
    End If
    Return Me._updater.CheckForNewFileVersion(Me.FileLocation, Me.FileName)

  End Function

  Public Function DownloadProduct() As Boolean

    Return DownloadCurrentNWSProduct()

  End Function


  ''' <summary>
  ''' Select Case True returns the first case whose test is true; for example, 90 kt fails the first
  ''' two tests and matches 83–95, giving Category_2. Speeds of 137 or more give Category_5, and any
  ''' value below 64, including negatives, gives Tropical_Storm.
  ''' </summary>
  Public Shared Function GetStormCategoryFromKnots(ByVal windSpeedKts As Integer) As SS_Category

    Select Case True
      Case windSpeedKts < WindStrenghKts.Hurricane
        Return SS_Category.Tropical_Storm
      Case windSpeedKts >= WindStrenghKts.Hurricane And windSpeedKts < 83
        Return SS_Category.Category_1
      Case windSpeedKts >= 83 And windSpeedKts < 96
        Return SS_Category.Category_2
      Case windSpeedKts >= 96 And windSpeedKts < 113
        Return SS_Category.Category_3
      Case windSpeedKts >= 113 And windSpeedKts < 137
        Return SS_Category.Category_4
      Case Else
        Return SS_Category.Category_5
    End Select

  End Function

  ''' <summary>
  ''' The local file is read even when no update was downloaded, so an unchanged copy is reloaded
  ''' and the current text still moves into PreviousText.
  ''' </summary>
  Private Function DownloadCurrentNWSProduct() As Boolean

    If Me.UpdateAvailable Then
      Me._updater.DownloadFileLatestVersion(Me.FileLocation, Me.FileName)
    End If

    Dim prvText As String = String.Empty

    If System.IO.File.Exists(Me.FullLocalPath) Then

      Try
        ' The old PreviousText is kept so the catch block can restore it. _fileText is only
        ' assigned after ReadAllText succeeds, so a failed read leaves both texts as they were.
        prvText = Me.PreviousText
        Me._previousText = Me.ProductText
        Me._fileText = System.IO.File.ReadAllText(Me.FullLocalPath)

      Catch e As Exception
        Me._previousText = prvText
        Me.ErrorMessage = e.Message
        Return False

      End Try


    Else

      ' A missing local file leaves ProductText and PreviousText untouched.
      Me.ErrorMessage = "The file " & Me.FullLocalPath & " was not found."
      Return False

    End If

    Return True

  End Function


#End Region

End Class
