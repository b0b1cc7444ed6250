''' <summary>
''' Holds one wind probability forecast location with its 34, 50 and 64 knot probabilities, plus a
''' typed Advisory list that can fetch an advisory by its number.
''' </summary>
Public Class ProbabilityForecast
    Public Property Name() As String
    Public Property LatLon() As New LatLonPoint
    Public Property Basin() As NHCProduct.StormBasins
    Public Property Probability34K() As Integer
    Public Property Probability50K() As Integer
    Public Property Probability64K() As Integer
    Public Property locationNumber() As Integer
    ''' <summary>
    ''' Shallow copy: value fields are duplicated, but LatLon still refers to the same LatLonPoint
    ''' as the original.
    ''' </summary>
    Public Function Clone() As Object
        Return MemberwiseClone()
    End Function

End Class

Public Class AdvisoryCollection
    Inherits CollectionBase

    Default Public Property Item(ByVal index As Integer) As Advisory
        Get
            Return CType(List.Item(index), Advisory)
        End Get
        Set(ByVal Value As Advisory)
            List.Item(index) = Value
        End Set
    End Property
    Public ReadOnly Property AdvisoryByNumber(ByVal advisoryNumber As String) As Advisory
        Get
            For Each currentAdvisory As Advisory In Me.List
                ' The comparison ignores case and surrounding spaces, so " 12A" matches "12a". The
                ' first match wins, Nothing means no match, and a Nothing argument or stored
                ' number throws on Trim.
                If currentAdvisory.AdvisoryNumber.Trim.ToLower = advisoryNumber.Trim.ToLower Then
                    Return currentAdvisory
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Function Add(ByVal value As Advisory) As Integer
        Return (List.Add(value))
    End Function

    Public Function IndexOf(ByVal value As Advisory) As Integer
        Return (List.IndexOf(value))
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As Advisory)
        List.Insert(index, value)
    End Sub

    Public Sub Remove(ByVal value As Advisory)
        List.Remove(value)
    End Sub

    Public Function Contains(ByVal value As Advisory) As Boolean
        Return (List.Contains(value))
    End Function

    ''' <summary>
    ''' This shadows rather than overrides Clear, so only calls made through an AdvisoryCollection
    ''' reference run this version.
    ''' </summary>
    Public Shadows Sub Clear()
        List.Clear()
    End Sub
End Class
