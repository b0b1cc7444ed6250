''' <summary>
''' Contains a collection of the locations that will be processed during the probability analysis
''' </summary>
''' <remarks></remarks>
Public Class StormCollection
    Inherits CollectionBase

#Region " Members "

    Private _display As Boolean = False
    Private _currentWindProbs As NHCProduct.WindStrenghKts
    Private _windProbabilitiesLocationMasterList As New ProbabilityForecastCollection(A_PublicSubs.Folders.HurrevacAppDataDirectory & "\windprob.cfg")
#End Region


    ''' <summary>
    ''' Index access goes straight to the underlying list, so an index outside 0 to Count-1 throws
    ''' there; the setter overwrites the slot without the duplicate check that Add performs.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As Storm
        Get
            Return CType(List(index), Storm)
        End Get
        Set(ByVal value As Storm)
            List(index) = value
        End Set
    End Property

    ''' <summary>
    ''' The match ignores case. Only the stored path is trimmed, so an argument with leading or
    ''' trailing spaces finds nothing and Nothing is returned. Contains(path) and SelectStorm(path)
    ''' compare the same way.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal stormFilePath As String) As Storm
        Get
            For Each s As Storm In List
                If s.StormFileFullPath.Trim.ToLower = stormFilePath.ToLower Then Return s
            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property HasSelectedStorm() As Boolean
        Get
            If Me.List Is Nothing Then Return False
            ' This is true when at least one storm has Selected set.
            Return (Me.SelectedStorm Is Nothing = False)
        End Get
    End Property

    ''' <summary>
    ''' A storm counts as a duplicate when its trimmed, case-insensitive name and its year match a
    ''' stored storm. A duplicate is not added and -1 is returned. When value or its Name is Nothing
    ''' the check is skipped and the value is appended.
    ''' </summary>
    Public Function Add(ByVal value As Storm) As Integer
        'make sure it is not already in here

        For Each s As Storm In List
            'check if null or empty name code makes it past the Add Input Dialog
            If value IsNot Nothing AndAlso value.Name IsNot Nothing Then
                If s.Name.Trim.ToLower = value.Name.Trim.ToLower AndAlso s.Year = value.Year Then Return -1
            End If
        Next

        Return (List.Add(value))
    End Function

    ''' <summary>
    ''' The old entry is removed and the new one is appended, so the replacement moves to the end
    ''' and its index changes. With no match this behaves like Add without the duplicate check.
    ''' </summary>
    Public Function Replace(ByVal value As Storm) As Integer
        'used because in Observed we allow the user to replace a storm that is already in the collection

        For Each s As Storm In List
            If s.Name.Trim.ToLower = value.Name.Trim.ToLower AndAlso s.Year = value.Year Then
                List.Remove(s)
                ' Leaving the loop right after removing stops the For Each from continuing over a
                ' list that has just changed.
                Exit For
            End If
        Next

        Return (List.Add(value))
    End Function

    Public Function IndexOf(ByVal value As Storm) As Integer
        Return (List.IndexOf(value))
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As Storm)
        List.Insert(index, value)
    End Sub

    Public Sub Remove(ByVal value As Storm)
        List.Remove(value)
        GC.Collect()
    End Sub

    ''' <summary>
    ''' This removes only the first storm whose name and year match, using the same comparison as
    ''' Add. A blank or whitespace name removes nothing.
    ''' </summary>
    Public Sub Remove(ByVal stormName As String, ByVal year As Integer)
        If String.IsNullOrWhiteSpace(stormName) OrElse Not IsNumeric(year) Then Exit Sub

        For Each s As Storm In List
            If s.Name.Trim.ToLower = stormName.Trim.ToLower AndAlso s.Year = year Then
                List.Remove(s)
                Exit For
            End If
        Next
    End Sub

    Public Function Contains(ByVal value As Storm) As Boolean
        Return (List.Contains(value))
    End Function

    ''' <summary>
    ''' When nothing matches, the function ends without a Return and yields the Boolean default,
    ''' False.
    ''' </summary>
    Public Function Contains(ByVal stormName As String, ByVal year As Integer) As Boolean
        For Each s As Storm In List
            If s.Name.Trim.ToLower = stormName.Trim.ToLower AndAlso s.Year = year Then
                Return True
            End If
        Next
    End Function

    Public Function Contains(ByVal stormFilePath As String) As Boolean
        For Each s As Storm In List
            If s.StormFileFullPath.Trim.ToLower = stormFilePath.ToLower Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' This returns the first selected storm in list order, or Nothing when no storm is selected.
    ''' </summary>
    Public Function SelectedStorm() As Storm
        For Each s As Storm In List
            If s.Selected Then Return s
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' All storms are cleared before one is marked, so selecting through these methods leaves at
    ''' most one storm selected. A storm the collection does not hold leaves the current selection
    ''' unchanged.
    ''' </summary>
    Public Sub SelectStorm(ByVal theStorm As Storm)
        If Contains(theStorm) Then
            UnselectAllStorms()
            theStorm.Selected = True
        End If
    End Sub

    Public Sub SelectStorm(ByVal stormFilePath As String)
        For Each s As Storm In List
            If s.StormFileFullPath.Trim.ToLower = stormFilePath.ToLower Then
                UnselectAllStorms()
                s.Selected = True
                Exit Sub
            End If
        Next
    End Sub

    Public Sub UnselectAllStorms()
        For Each s As Storm In List
            s.Selected = False
        Next
    End Sub

    Public Property Display() As Boolean
        Get
            Return _display
        End Get
        Set(ByVal value As Boolean)
            _display = value
        End Set
    End Property

    Public Sub HideAllStorms()
        For Each s As Storm In List
            s.HideAllStormFeatures()
            s.HideLegends(Nothing)
        Next
    End Sub

    Public Property CurrentWindProbabilitiesSelected() As NHCProduct.WindStrenghKts
        Get
            Return _currentWindProbs
        End Get
        Set(ByVal value As NHCProduct.WindStrenghKts)
            _currentWindProbs = value
        End Set
    End Property

    Public ReadOnly Property WindProbabilitiesLocationMasterList() As ProbabilityForecastCollection
        Get
            Return _windProbabilitiesLocationMasterList
        End Get
    End Property

End Class

Public Class TideGages


End Class
