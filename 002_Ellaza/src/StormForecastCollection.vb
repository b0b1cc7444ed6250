''' <summary>
''' Ordered list of StormForecast entries mixing official and interpolated forecasts. The official
''' ones are picked out by filtering on Interpolated. The ForecastNHour properties read them by
''' position, so they assume the official forecasts were added as 0, 12, 24, 36, 48, 72, 96 and 120
''' hours. Each filter builds a new collection on every call.
''' </summary>
Public Class StormForecastCollection
	Inherits ObjectModel.Collection(Of Global.Ellaza.StormForecast)
	
	Default Public Overloads Property Item(ByVal index As Integer) As StormForecast
		Get
			Return Items(index)
		End Get
		Set(ByVal Value As StormForecast)
			Items(index) = Value
		End Set
	End Property
	
	Public Overloads Sub Add(ByVal value As StormForecast)
		MyBase.Add(value)
	End Sub
	Public Overloads Function IndexOf(ByVal value As StormForecast) As Integer
		Return MyBase.IndexOf(value)
	End Function
	''' <summary>
	''' This replaces rather than inserts: the item at index is removed first, so Count stays the
	''' same, and index must already exist or RemoveAt throws.
	''' </summary>
	Public Overloads Sub Insert(ByVal index As Integer, ByVal value As StormForecast)
		Me.RemoveAt(index)
		MyBase.Insert(index, value)
	End Sub
	Public Overloads Sub Remove(ByVal value As StormForecast)
		MyBase.Remove(value)
	End Sub
	Public Overloads Function Contains(ByVal value As StormForecast) As Boolean
		Return MyBase.Contains(value)
	End Function
	
	Public ReadOnly Property OfficialForecasts() As StormForecastCollection
		Get
               Dim recentForecasts = From aForecast As StormForecast In Me Where Not aForecast.Interpolated
               Dim theCollection As New StormForecastCollection
               For Each currentForecast In recentForecasts
                   theCollection.Add(currentForecast)
               Next
			Return theCollection
		End Get
	End Property
	
	Public ReadOnly Property InterpretedForecasts() As StormForecastCollection
		Get
               Dim recentForecasts = From aForecast As StormForecast In Me Where aForecast.Interpolated
               Dim theCollection As New StormForecastCollection
               For Each currentForecast In recentForecasts
                   theCollection.Add(currentForecast)
               Next
               Return theCollection
		End Get
	End Property
	
	Public ReadOnly Property Forecast0Hour() As StormForecast
		Get
			' Each of these properties builds OfficialForecasts twice per call, and a missing
			' position returns Nothing instead of throwing.
			If OfficialForecasts.Count > 0 Then
				Return OfficialForecasts(0)
			End If
			Return Nothing
		End Get
	End Property
	
	Public ReadOnly Property Forecast12Hour() As StormForecast
		Get
			If OfficialForecasts.Count > 1 Then
				Return OfficialForecasts(1)
			Else
				Return Nothing
			End If
		End Get
	End Property
	
	Public ReadOnly Property Forecast24Hour() As StormForecast
		Get
			If OfficialForecasts.Count > 2 Then
				Return OfficialForecasts(2)
			Else
				Return Nothing
			End If
		End Get
	End Property
	
	Public ReadOnly Property Forecast36Hour() As StormForecast
		Get
			If OfficialForecasts.Count > 3 Then
				Return OfficialForecasts(3)
			Else
				Return Nothing
			End If
		End Get
	End Property
	
	Public ReadOnly Property Forecast48Hour() As StormForecast
		Get
			If OfficialForecasts.Count > 4 Then
				Return OfficialForecasts(4)
			Else
				Return Nothing
			End If
		End Get
	End Property
	
	Public ReadOnly Property Forecast72Hour() As StormForecast
		Get
			If OfficialForecasts.Count > 5 Then
				Return OfficialForecasts(5)
			Else
				Return Nothing
			End If
		End Get
	End Property
	
	Public ReadOnly Property Forecast96Hour() As StormForecast
		Get
			If OfficialForecasts.Count > 6 Then
				Return OfficialForecasts(6)
			Else
				Return Nothing
			End If
		End Get
	End Property
	
	Public ReadOnly Property Forecast120Hour() As StormForecast
		Get
			If OfficialForecasts.Count > 7 Then
				Return OfficialForecasts(7)
			Else
				Return Nothing
			End If
		End Get
	End Property
       Public ReadOnly Property InteroplativeForecasts1to11() As StormForecastCollection
           Get
               ' Needs at least two official forecasts. And does not short-circuit, so
               ' Forecast0Hour and Forecast12Hour are read for every element: this throws
               ' NullReferenceException when either is Nothing and the list is not empty, and it
               ' rebuilds the official list each time. With hours 0 and 12, it keeps interpolated
               ' hours 1 through 11.
               Dim recentForecasts = From aForecast As StormForecast In Me Where aForecast.Interpolated = True And aForecast.Hour > Forecast0Hour.Hour And aForecast.Hour < Forecast12Hour.Hour
               Dim theCollection As New StormForecastCollection
               For Each currentForecast In recentForecasts
                   theCollection.Add(currentForecast)
               Next
               Return theCollection
           End Get
       End Property
   End Class
