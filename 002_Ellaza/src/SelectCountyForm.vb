Option Strict Off
Public Class SelectCountyForm
  ''' <summary>
  ''' Set to True while Load fills the lists, so the two KeyDown handlers ignore keys until both
  ''' lists are built.
  ''' </summary>
  Private LoadingNow As Boolean

  Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
    ' A value of -1 is the marker for "no county chosen" that the other exit paths also use.
    SelectedCounty = -1
    Me.DialogResult = DialogResult.Cancel
    Me.Close()
  End Sub

  Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
    Call SelectCounty()
  End Sub

  Private Sub SelectCountyForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim StateNum, County As Short
    Dim CountyFIPS As Short
    Dim StateEntryLabel As String
    Dim CountyEntryLabel As String
    Dim SelectedState As Short

    StateEntryLabel = ""
    CountyEntryLabel = ""
    LoadingNow = True
    ' The current choice is saved before the dialog can change SelectedCounty.
    PreviousSelectedCounty = SelectedCounty
    StateList.Items.Clear()
    'load states
    For StateNum = 1 To NumStatesWithWindsComputed
      ' Each state entry ends with its number, which is later read back from the last three
      ' characters. For example, Str$(7) gives " 7", so the tail is "  7" and Val returns 7.
      StateEntryLabel = State(StateNum).Name + Space(30) + Str$(StateNum)
      StateList.Items.Add(StateEntryLabel)
    Next StateNum
    If FacilityIncluded Then
      CountyLabel.Text = "County or Facility"
    End If
    ' The remembered state index is applied only if it is in range. Setting SelectedIndex raises
    ' SelectedIndexChanged, which runs LoadCounties before the county list below is rebuilt.
    If DefaultSingleLocStateItem <= StateList.Items.Count - 1 Then StateList.SelectedIndex = DefaultSingleLocStateItem
    SelectedState = CShort(Val(Microsoft.VisualBasic.Right(CStr(StateList.SelectedItem), 3)))
    CountyList.Items.Clear()
    For County = 0 To NumCountiesWithWindsComputed - 1
      If EdgeCoordsArray(County).StateNumber = SelectedState Then
        'add only counties for selected state
        'NOTE: the 3 rightmost characters in county fips code = actual county number
        CountyFIPS = CShort(Val(Microsoft.VisualBasic.Right$(RTrim(EdgeCoordsArray(County).CountyFIPS), 3)))
        CountyEntryLabel = EdgeCoordsArray(County).CountyName
        ' For states 10 and 8 with facilities on, entries below 500 get a " County" suffix. The
        ' selection code strips this suffix again.
        If FacilityIncluded And (SelectedState = 10 Or SelectedState = 8) Then   'add "county" to county names
          If CountyFIPS < 500 Then CountyEntryLabel = RTrim(CountyEntryLabel) + " County"
        End If
        ' With facilities on, every entry for the state is listed. Otherwise only entries below
        ' 500 are listed.
        If FacilityIncluded Then
          CountyList.Items.Add(CountyEntryLabel)
        Else
          If CountyFIPS < 500 Then CountyList.Items.Add(CountyEntryLabel)
        End If
      End If
    Next County
    ' The remembered county index is applied to the freshly built list.
    If DefaultSingleLocCountyItem <= CountyList.Items.Count - 1 Then CountyList.SelectedIndex = DefaultSingleLocCountyItem
    LoadingNow = False
  End Sub
  ''' <summary>
  ''' The county list is rebuilt on every click and every selection change, so it always matches the
  ''' chosen state.
  ''' </summary>
  Private Sub StateList_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StateList.Click, StateList.SelectedIndexChanged
    Call LoadCounties()
  End Sub

  Private Sub StateList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles StateList.KeyDown
    If LoadingNow Then Exit Sub

    Select Case e.KeyCode
      Case Keys.Escape         'cancel - Esc
        ' Escape closes the form without setting DialogResult, unlike the Cancel button.
        SelectedCounty = -1
        Me.Close()
      Case Else

    End Select

  End Sub
  Private Sub CountyList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CountyList.DoubleClick
    Call SelectCounty()
  End Sub

  Private Sub CountyList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CountyList.KeyDown
    Dim County As String = ""
    Dim I, cI As Short

    If LoadingNow Then Exit Sub
    ' Any key resets the choice, so only Enter leaves a county selected.
    SelectedCounty = -1
    Select Case e.KeyCode
      Case Keys.Enter         'select county - Enter
        I = CShort(CountyList.SelectedIndex)
        ' A six-character "County" suffix is removed, then RTrim drops the space. For example,
        ' "Kent County" becomes "Kent".
        If Microsoft.VisualBasic.Right(CStr(CountyList.SelectedItem), 6) = "County" Then
          County = RTrim(Microsoft.VisualBasic.Left(CStr(CountyList.SelectedItem), Len(CStr(CountyList.SelectedItem)) - 6))
        Else
          County = RTrim(CStr(CountyList.SelectedItem))
        End If
        For cI = 0 To NumCountiesWithWindsComputed - 1
          If EdgeCoordsArray(cI).StateNumber = CShort(Val(Microsoft.VisualBasic.Right(CStr(StateList.SelectedItem), 3))) Then
            ' The loop does not stop at a match, so if names repeat within a state the last record
            ' wins.
            If County = RTrim(EdgeCoordsArray(cI).CountyName) Then SelectedCounty = cI
          End If
        Next cI
        ' The Enter path does not store the default indexes or set DialogResult, unlike
        ' SelectCounty.
        Me.Close()
      Case Keys.Escape          'cancel - Esc
        Me.Close()
      Case Else

    End Select

  End Sub
  ''' <summary>
  ''' Applies the same state filter and 500 rule as Load, for the state now selected.
  ''' </summary>
  Private Sub LoadCounties()
    Dim CountyEntryLabel As String
    Dim CountyFIPS, County, SelectState As Short

    CountyEntryLabel = ""
    SelectState = CShort(Val(Microsoft.VisualBasic.Right(CStr(StateList.SelectedItem), 3)))
    CountyList.Items.Clear()
    For County = 0 To NumCountiesWithWindsComputed - 1
      If EdgeCoordsArray(County).StateNumber = SelectState Then
        'add only counties for selected state
        'NOTE: the 3 rightmost characters in county fips code = actual county number
        CountyFIPS = CShort(Val(Microsoft.VisualBasic.Right$(RTrim(EdgeCoordsArray(County).CountyFIPS), 3)))
        CountyEntryLabel = EdgeCoordsArray(County).CountyName
        If FacilityIncluded And (SelectState = 10 Or SelectState = 8) Then   'add "county" to county names
          If CountyFIPS < 500 Then CountyEntryLabel = RTrim(CountyEntryLabel) + " County"
        End If
        If FacilityIncluded Then
          CountyList.Items.Add(CountyEntryLabel)
        Else
          If CountyFIPS < 500 Then CountyList.Items.Add(CountyEntryLabel)
        End If
      End If
    Next County
  End Sub

  ''' <summary>
  ''' Shared by the OK button and double-click. It maps the chosen entry back to its index in
  ''' EdgeCoordsArray.
  ''' </summary>
  Private Sub SelectCounty()
    Dim County As String = ""
    Dim cI As Short
    Dim I As Short
    Dim StateVal As Short

    I = CShort(CountyList.SelectedIndex)
    ' With no county selected, the form stays open.
    If I < 0 Then Exit Sub
    ' These indexes are stored so the next Load reselects the same state and county.
    DefaultSingleLocCountyItem = I
    DefaultSingleLocStateItem = CShort(StateList.SelectedIndex)
    SelectedCounty = -1
    ' Items(I) is an Object. Option Strict Off lets it be used as a string here.
    If Microsoft.VisualBasic.Right(CountyList.Items(I), 6) = "County" Then
      County = RTrim(Microsoft.VisualBasic.Left(CountyList.Items(I), Len(CountyList.Items(I)) - 6))
    Else
      County = RTrim(CountyList.Items(I))
    End If
    StateVal = CShort(Val(Microsoft.VisualBasic.Right(StateList.Items(StateList.SelectedIndex), 3)))
    For cI = 0 To NumCountiesWithWindsComputed - 1
      If EdgeCoordsArray(cI).StateNumber = StateVal Then
        ' SelectedCounty stays -1 if no name matches.
        If County = RTrim(EdgeCoordsArray(cI).CountyName) Then SelectedCounty = cI
      End If
    Next cI
    ' The OK result is recorded in MsgBoxResponse as well as in the form's DialogResult.
    MsgBoxResponse = DialogResult.OK
    Me.DialogResult = DialogResult.OK
    Me.Close()
  End Sub
End Class
