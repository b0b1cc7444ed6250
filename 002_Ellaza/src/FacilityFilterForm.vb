''' <summary>
''' Edits the shared FacilityFilter. Each list's choice is stored as "/item/" entries joined
''' together, e.g. "/NY Queens//NY Bronx/". Nothing means no filter has been saved yet, so every
''' item in that list starts checked; a saved empty string means every item was left unchecked.
''' </summary>
Public Class FacilityFilterForm

    ''' <summary>
    ''' Stays True for the whole of the Load handler. Every ItemCheck and CheckedChanged handler
    ''' below tests it, so the checks set from the saved filter neither switch the radio buttons nor
    ''' cascade through the Select All boxes.
    ''' </summary>
    Dim LoadingForm As Boolean
    ''' <summary>
    ''' Set True only around code that changes a Select All or NYC box itself. Those boxes' handlers
    ''' then exit early, so changing one box's state does not also check or uncheck every item in
    ''' its list.
    ''' </summary>
    Dim UserIsChecking As Boolean

    ''' <summary>
    ''' Rebuilds the three lists from FacilityData on every load, restoring checks from
    ''' FacilityFilter, then restores the hazard boxes and the radio buttons. No filter value is
    ''' written here; only ApplyButton_Click saves.
    ''' </summary>
    Private Sub FacilityFilterForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim i As Short
        Dim JurisdictionsChecked As Short
        Dim JurisdictionsListed As Short
        Dim AddedJurisdictions As String = ""
        Dim Jurisdiction As String = ""
        Dim Owner As String = ""
        Dim Type As String = ""
        Dim TypeString As String = ""

        LoadingForm = True

        JurisdictionListBox.Items.Clear()
        OwnerListBox.Items.Clear()
        FacilityTypeListBox.Items.Clear()

        ' Sorting stays off while items are added, so the item just added is always at Items.Count
        ' - 1, the index that SetItemChecked uses below.
        JurisdictionListBox.Sorted = False
        OwnerListBox.Sorted = False
        FacilityTypeListBox.Sorted = False

        ' Exactly one radio button is set, following ListSelectedOnly.
        If Not FacilityFilter.ListSelectedOnly Then Me.UseAllButton.Checked = True
        If FacilityFilter.ListSelectedOnly Then Me.UseSelectedButton.Checked = True

        ' FacilityData is zero-based, so i runs from 1 and indexes with i - 1. Each item is the
        ' trimmed state and county joined by one space, so "NY " and " Queens" give "NY Queens".
        For i = 1 To TotalFacilities
            Jurisdiction = Trim(FacilityData(i - 1).StateAbbrev) & " " & Trim(FacilityData(i - 1).County)
            ' AddedJurisdictions collects "/name/" entries, so each jurisdiction is listed once
            ' however many facilities share it.
            If InStr(AddedJurisdictions, "/" & Jurisdiction & "/") > 0 Then GoTo JurisdictionAlreadyAdded
            AddedJurisdictions = AddedJurisdictions & "/" & Jurisdiction & "/"
            JurisdictionListBox.Items.Add(Jurisdiction)
            JurisdictionsListed = JurisdictionsListed + 1
            ' A filter never saved checks every jurisdiction.
            If InStr(FacilityFilter.SelectedJurisdiction, "/" & Jurisdiction & "/") > 0 Or FacilityFilter.SelectedJurisdiction Is Nothing Then
                ' Checks the item just added, using the index that holds only while sorting is
                ' off.
                Me.JurisdictionListBox.SetItemChecked(JurisdictionListBox.Items.Count - 1, True)
                JurisdictionsChecked = JurisdictionsChecked + 1
            End If
JurisdictionAlreadyAdded:
        Next i

        ' Select All starts checked only when no listed item was left unchecked. With no
        ' facilities, both counts are 0 and it starts checked.
        If JurisdictionsChecked = JurisdictionsListed Then
            Me.SelectAllJurisdictions.Checked = True
        Else
            Me.SelectAllJurisdictions.Checked = False
        End If

        Dim OwnersChecked As Short
        Dim OwnersListed As Short

        For i = 1 To TotalFacilities
            Owner = Trim(FacilityData(i - 1).OwnerUsageName)
            ' Owners are de-duplicated against the list box's own items, not against a separate
            ' string.
            If OwnerListBox.Items.Contains(Owner) Then GoTo OwnerAlreadyAdded
            OwnerListBox.Items.Add(Owner)
            OwnersListed = OwnersListed + 1
            ' HasEntry matches whole entries only. For owners, a saved "/A/B/" checks an owner
            ' named "A/B" but not one named "A".
            If HasEntry(FacilityFilter.SelectedOwner, Owner) Or FacilityFilter.SelectedOwner Is Nothing Then
                Me.OwnerListBox.SetItemChecked(OwnerListBox.Items.Count - 1, True)
                OwnersChecked = OwnersChecked + 1
            End If
OwnerAlreadyAdded:
        Next

        If OwnersChecked = OwnersListed Then
            Me.SelectAllOwners.Checked = True
        Else
            Me.SelectAllOwners.Checked = False
        End If

        Dim TypesChecked As Short
        Dim TypesListed As Short

        For i = 1 To TotalFacilities
            Type = Trim(FacilityData(i - 1).TypeAbbrev)
            ' Types are de-duplicated through TypeString in the same "/name/" form as
            ' jurisdictions.
            If InStr(TypeString, "/" & Type & "/") > 0 Then GoTo TypeAlreadyAdded
            TypeString = TypeString & "/" & Type & "/"
            FacilityTypeListBox.Items.Add(Type)
            TypesListed = TypesListed + 1
            If InStr(FacilityFilter.SelectedFacilityType, "/" & Type & "/") > 0 Or FacilityFilter.SelectedFacilityType Is Nothing Then
                Me.FacilityTypeListBox.SetItemChecked(FacilityTypeListBox.Items.Count - 1, True)
                TypesChecked = TypesChecked + 1
            End If
TypeAlreadyAdded:
        Next i

        If TypesChecked = TypesListed Then
            Me.SelectAllTypes.Checked = True
        Else
            Me.SelectAllTypes.Checked = False
        End If

        ' Sorting is turned back on only after every item has been added and checked.
        JurisdictionListBox.Sorted = True
        OwnerListBox.Sorted = True
        FacilityTypeListBox.Sorted = True

        ' The hazard is matched by substring. A value never saved checks both boxes, as before any
        ' filter is applied.
        If InStr(UCase(Trim(FacilityFilter.SelectedHazardType)), "FLOOD") > 0 Then
            Me.FloodAffectedCheckBox.Checked = True
        Else
            Me.FloodAffectedCheckBox.Checked = False
        End If

        If InStr(UCase(Trim(FacilityFilter.SelectedHazardType)), "WIND") > 0 Then
            Me.WindAffectedCheckBox.Checked = True
        Else
            Me.WindAffectedCheckBox.Checked = False
        End If

        ' Runs after the two substring tests, so a filter never saved overrides whatever they set.
        If FacilityFilter.SelectedHazardType Is Nothing Then
            Me.WindAffectedCheckBox.Checked = True
            Me.FloodAffectedCheckBox.Checked = True
        End If

        ' From here on, every check the user makes goes through the handlers below.
        LoadingForm = False

    End Sub

    ''' <summary>
    ''' Builds one "/item/" string per list and the hazard string, then writes all of them to
    ''' FacilityFilter together. The form then closes. If the user declines the prompt, nothing is
    ''' saved and the form stays open.
    ''' </summary>
    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click

        Dim i As Short
        Dim Value As String
        Dim Items As String = ""
        Dim ItemChecked As Boolean
        Dim NoItemIsChecked As Boolean

        Dim Jurisdiction As String = ""
        Dim Owner As String = ""
        Dim Unchecked As Boolean
        Dim Answer As MsgBoxResult

        ' NoItemIsChecked stays True only while no item in any of the three lists is checked, and
        ' only that case prompts below.
        NoItemIsChecked = True

        ' Only checked items are written. For example, checking "NY Bronx" and "NY Queens" gives
        ' "/NY Bronx//NY Queens/" in the sorted list order. A list with nothing checked saves "",
        ' which the Load handler reads as every item unchecked.
        For i = 1 To JurisdictionListBox.Items.Count
            ItemChecked = JurisdictionListBox.GetItemChecked(i - 1)
            If ItemChecked = True Then
                Items = Items + ("/" + JurisdictionListBox.Items(i - 1) + "/")
                NoItemIsChecked = False
            Else
                ' Unchecked becomes True if any item in any list, or either hazard box, is left
                ' unchecked.
                Unchecked = True
            End If
        Next i

        Jurisdiction = Items
        Items = ""

        For i = 1 To OwnerListBox.Items.Count
            ItemChecked = OwnerListBox.GetItemChecked(i - 1)
            If ItemChecked = True Then
                Items = Items + ("/" + OwnerListBox.Items(i - 1) + "/")
                NoItemIsChecked = False
            Else
                Unchecked = True
            End If
        Next i

        Owner = Items
        Items = ""

        For i = 1 To FacilityTypeListBox.Items.Count
            ItemChecked = FacilityTypeListBox.GetItemChecked(i - 1)
            If ItemChecked = True Then
                Items = Items + ("/" + FacilityTypeListBox.Items(i - 1) + "/")
                NoItemIsChecked = False
            Else
                Unchecked = True
            End If
        Next i

        ' The hazard boxes count toward Unchecked but not toward NoItemIsChecked.
        If Me.WindAffectedCheckBox.Checked = False Then
            Unchecked = True
        End If

        If Me.FloodAffectedCheckBox.Checked = False Then
            Unchecked = True
        End If

        ' When nothing at all is unchecked, "Use all" is forced on. Choosing "Use selected" with
        ' everything checked therefore still saves ListSelectedOnly as False.
        If Unchecked = False Then Me.UseAllButton.Checked = True

        ' The prompt appears only when all three lists are empty of checks, whatever the hazard
        ' boxes show.
        If NoItemIsChecked = True Then
            Value = "No items are checked...continue?"
            Answer = MsgBox(Value, MsgBoxStyle.YesNo)
            If Answer = MsgBoxResult.No Then Exit Sub
        End If

        ' Only reached after the prompt is passed or skipped, so a cancelled apply leaves every
        ' filter field unchanged.
        FacilityFilter.SelectedJurisdiction = Jurisdiction
        FacilityFilter.SelectedOwner = Owner
        ' Items still holds the facility-type string at this point. It is reused for the hazard
        ' string only after this line.
        FacilityFilter.SelectedFacilityType = Items
        Items = ""

        ' With both boxes checked, the hazard string is "/FLOOD//WIND/". With neither, it is "".
        ' The Load handler finds these words by substring.
        If Me.FloodAffectedCheckBox.Checked Then
            Items = Items & "/FLOOD/"
        End If

        If Me.WindAffectedCheckBox.Checked Then
            Items = Items & "/WIND/"
        End If

        FacilityFilter.SelectedHazardType = Items

        ' Follows the radio buttons as they stand after the forcing above.
        If UseAllButton.Checked Then FacilityFilter.ListSelectedOnly = False
        If UseSelectedButton.Checked Then FacilityFilter.ListSelectedOnly = True

        Me.Close()

    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' True when Name is a whole entry of a filter list, whose entries are each written as
    ''' "/name/". Names may hold a slash, so the list gets one more slash each side and
    ''' "//name//" is sought: "A" is not an entry of "/A/B/".
    ''' </summary>
    Friend Shared Function HasEntry(ByVal List As String, ByVal Name As String) As Boolean
        ' For example, List "/NY Queens//NY Bronx/" and Name "NY Bronx" give "//NY Queens//NY
        ' Bronx//", which contains "//NY Bronx//".
        Return InStr("/" & List & "/", "//" & Name & "//") > 0
    End Function

    ''' <summary>
    ''' ItemCheck fires before the new state is applied, so GetItemChecked returns the old state.
    ''' True means this item is being unchecked, and Select All is cleared without unchecking the
    ''' other items. Checking an item never re-checks Select All here.
    ''' </summary>
    Private Sub JurisdictionListBox_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles JurisdictionListBox.ItemCheck
        If Not LoadingForm Then
            Me.UseSelectedButton.Checked = True
            If Me.JurisdictionListBox.GetItemChecked(e.Index) Then
                UserIsChecking = True
                Me.SelectAllJurisdictions.Checked = False
                UserIsChecking = False
            End If
        End If
    End Sub

    Private Sub FacilityTypeListBox_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles FacilityTypeListBox.ItemCheck
        If Not LoadingForm Then
            Me.UseSelectedButton.Checked = True
            If Me.FacilityTypeListBox.GetItemChecked(e.Index) Then
                UserIsChecking = True
                Me.SelectAllTypes.Checked = False
                UserIsChecking = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any change to a hazard box by the user moves the radio buttons to "Use selected".
    ''' </summary>
    Private Sub FloodAffectedCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FloodAffectedCheckBox.CheckedChanged
        If Not LoadingForm Then
            Me.UseSelectedButton.Checked = True
        End If
    End Sub


    Private Sub OwnerListBox_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles OwnerListBox.ItemCheck
        If Not LoadingForm Then
            Me.UseSelectedButton.Checked = True
            If Me.OwnerListBox.GetItemChecked(e.Index) Then
                UserIsChecking = True
                Me.SelectAllOwners.Checked = False
                UserIsChecking = False
            End If
        End If
    End Sub

    Private Sub WindAffectedCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindAffectedCheckBox.CheckedChanged
        If Not LoadingForm Then
            Me.UseSelectedButton.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Each SetItemChecked below raises ItemCheck, which also selects "Use selected". Changing
    ''' SelectNYCMetro then raises its own handler, which repeats the same change on the NYC items.
    ''' </summary>
    Private Sub SelectAllJurisdictions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllJurisdictions.CheckedChanged

        If UserIsChecking Then Exit Sub

        If Not LoadingForm Then
            Dim i As Short
            If Me.SelectAllJurisdictions.Checked Then
                For i = 0 To JurisdictionListBox.Items.Count - 1
                    Me.JurisdictionListBox.SetItemChecked(i, True)
                Next i
                ' Keeps the NYC box in step, so Select All implies the NYC group is checked too.
                SelectNYCMetro.Checked = True
            Else
                For i = 0 To JurisdictionListBox.Items.Count - 1
                    Me.JurisdictionListBox.SetItemChecked(i, False)
                Next i
                SelectNYCMetro.Checked = False
            End If
        End If

    End Sub

    Private Sub SelectAllOwners_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllOwners.CheckedChanged
        If UserIsChecking Then Exit Sub
        If Not LoadingForm Then
            Dim i As Short
            If Me.SelectAllOwners.Checked Then
                For i = 0 To OwnerListBox.Items.Count - 1
                    Me.OwnerListBox.SetItemChecked(i, True)
                Next i
            Else
                For i = 0 To OwnerListBox.Items.Count - 1
                    Me.OwnerListBox.SetItemChecked(i, False)
                Next i
            End If
        End If
    End Sub

    Private Sub SelectAllTypes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllTypes.CheckedChanged

        If UserIsChecking Then Exit Sub

        If Not LoadingForm Then
            Dim i As Short
            If Me.SelectAllTypes.Checked Then
                For i = 0 To FacilityTypeListBox.Items.Count - 1
                    Me.FacilityTypeListBox.SetItemChecked(i, True)
                Next i
            Else
                For i = 0 To FacilityTypeListBox.Items.Count - 1
                    Me.FacilityTypeListBox.SetItemChecked(i, False)
                Next i
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets Select All from the items' current states: checked only when no jurisdiction is
    ''' unchecked, so an empty list counts as all checked. UserIsChecking keeps the item checks
    ''' unchanged while the box is set.
    ''' </summary>
    Sub DoCheckBox()

        Dim i As Short
        Dim Unchecked As Boolean

        For i = 0 To JurisdictionListBox.Items.Count - 1
            If Not Me.JurisdictionListBox.GetItemChecked(i) Then
                Unchecked = True
            End If
        Next

        If Unchecked Then
            UserIsChecking = True
            Me.SelectAllJurisdictions.Checked = False
            UserIsChecking = False
        Else
            UserIsChecking = True
            Me.SelectAllJurisdictions.Checked = True
            UserIsChecking = False
        End If

    End Sub
    ''' <summary>
    ''' Checks or unchecks the NYC jurisdictions as a group. Afterwards, Select All is turned on if
    ''' every jurisdiction is checked. If not, it is left alone, since unchecking items has already
    ''' cleared it through ItemCheck.
    ''' </summary>
    Private Sub SelectNYCMetro_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SelectNYCMetro.CheckedChanged

        If UserIsChecking Then Exit Sub

        If Not LoadingForm Then
            Dim i As Short
            If Me.SelectNYCMetro.Checked Then
                For i = 0 To JurisdictionListBox.Items.Count - 1
                    ' An item matches when its whole text occurs anywhere in this fixed string, so
                    ' "NY Bronx" matches, while "NY Kings" does not.
                    If (InStr("NY Manhattan NY Queens NY Bronx NY Staten Island NY Brooklyn", CStr(JurisdictionListBox.Items(i))) > 0) Then
                        Me.JurisdictionListBox.SetItemChecked(i, True)
                    End If
                Next i
            Else
                For i = 0 To JurisdictionListBox.Items.Count - 1
                    If (InStr("NY Manhattan NY Queens NY Bronx NY Staten Island NY Brooklyn", CStr(JurisdictionListBox.Items(i))) > 0) Then
                        Me.JurisdictionListBox.SetItemChecked(i, False)
                    End If
                Next i
            End If

            Dim iIndex As Short
            Dim isChecked As Boolean
            Dim ShouldUncheck As Boolean
            ' Stops at the first unchecked item. With no items, ShouldUncheck stays False.
            For iIndex = 1 To JurisdictionListBox.Items.Count
                isChecked = JurisdictionListBox.GetItemChecked(iIndex - 1)
                If Not isChecked Then
                    ShouldUncheck = True
                    Exit For
                End If
            Next

            ' UserIsChecking is False here, so Select All's own handler runs. It checks every
            ' item, all of which are already checked, and sets SelectNYCMetro to True.
            If Not ShouldUncheck Then
                SelectAllJurisdictions.Checked = True
            End If

        End If

    End Sub

End Class
