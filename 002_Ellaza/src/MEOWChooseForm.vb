''' <summary>
''' Presents a choice list of storm scenario titles held in A_PublicSubs, preselects the entry whose
''' key matches a coast area, wind bucket and motion bucket derived from the current forecast, and
''' on confirmation parses the chosen key back into area, wind speed and forward speed stored in
''' A_PublicSubs. Load fills the list and picks the item. The OK button and the Enter key both read
''' the key at SelectedIndex + 1, because the title and key arrays are 1-based while the list is
''' 0-based. Cancel and Escape close with a Cancel result and change nothing.
''' </summary>
Public Class MEOWChooseForm
    ''' <summary>
    ''' 1-based index into MEOWTitle and MEOWKey of the entry to preselect. Zero means no match was
    ''' found, and Load sets it back to zero once the selection is made.
    ''' </summary>
    Dim CurrentMEOWItem As Int16

    Private Sub MEOWChooseForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim MEOWFcstArea As Int16
        Dim MEOWAreaStr As String = ""
        Dim MEOWCurrentMeowStr As String = ""
        Dim MEOWWindStr As String = ""
        Dim MEOWMotionStr As String = ""
        Dim TempMEOW As String = ""
        Dim ListIndex As Int16
        Dim cr As Int16
        Dim WindMinusMotion As Int16
        Dim WindMotion As Int16
        Dim MEOWWindStep As Int16
        Dim MEOWMotionStep As Int16

        MEOWSelectList.Items.Clear()
        ' Titles are added in order 1 to NumMEOWTitles, so list index i always holds title and key
        ' i + 1.
        For cr = 1 To A_PublicSubs.NumMEOWTitles
            TempMEOW = RTrim(A_PublicSubs.MEOWTitle(cr))
            MEOWSelectList.Items.Add(TempMEOW)
        Next

        If CurrentMEOWItem = 0 Then
            'Get Coast Area
            MEOWFcstArea = 2  '(SEUS Neasl or East of these longitudes)
            ' Area defaults to 2 (SEUS). Longitude 81 or more with latitude under 32 gives 3
            ' (GULF). The latitude test below runs afterwards and overrides both, so lon 85, lat
            ' 35 ends as 1.
            If A_PublicSubs.FcstLon(0) >= 81 And A_PublicSubs.FcstLat(0) < 32 Then
                MEOWFcstArea = 3
            End If

            'If surge area North of 34.0 N latitude, then use NEUS Surge areas  (2/29/08)
            If A_PublicSubs.FcstLat(0) >= 34 Then
                MEOWFcstArea = 1
            End If

            WindMinusMotion = A_PublicSubs.MaxForecastWindThisAdvisory
            WindMotion = A_PublicSubs.FwdSpeedNext36Hrs

            ' Each bucket is taken once the value reaches its nominal value minus the step. The
            ' tests run in ascending order, so the last one that passes wins. Example for SEUS:
            ' wind 100 passes 80 and 100 but not 120, giving "105". Motion 14 passes 10 but not
            ' 15, giving "12".
            MEOWWindStep = 5
            MEOWMotionStep = 2
            Select Case MEOWFcstArea
                Case 2, 3 'SEUS SEE Policy File 2/18/08
                    If MEOWFcstArea = 3 Then MEOWAreaStr = "GULF"
                    If MEOWFcstArea = 2 Then MEOWAreaStr = "SEUS"
                    If WindMinusMotion < (85 - MEOWWindStep) Then MEOWWindStr = "065"
                    If WindMinusMotion >= (85 - MEOWWindStep) Then MEOWWindStr = "085"
                    If WindMinusMotion >= (105 - MEOWWindStep) Then MEOWWindStr = "105"
                    If WindMinusMotion >= (125 - MEOWWindStep) Then MEOWWindStr = "125"

                    If WindMotion < (12 - MEOWMotionStep) Then MEOWMotionStr = "08"
                    If WindMotion >= (12 - MEOWMotionStep) Then MEOWMotionStr = "12"
                    If WindMotion >= (17 - MEOWMotionStep) Then MEOWMotionStr = "17"
                    If WindMotion >= (22 - MEOWMotionStep) Then MEOWMotionStr = "22"
                ' The same scheme applies with the northeast bucket values. Wind 78 passes 75 but
                ' not 90, giving "080". Motion 27 passes 18 but not 28, giving "20".
                Case 1 'NEUS
                    MEOWAreaStr = "NEUS"
                    If WindMinusMotion < (80 - MEOWWindStep) Then MEOWWindStr = "065"
                    If WindMinusMotion >= (80 - MEOWWindStep) Then MEOWWindStr = "080"
                    If WindMinusMotion >= (95 - MEOWWindStep) Then MEOWWindStr = "095"
                    If WindMinusMotion >= (110 - MEOWWindStep) Then MEOWWindStr = "110"

                    If WindMotion < (20 - MEOWMotionStep) Then MEOWMotionStr = "10"
                    If WindMotion >= (20 - MEOWMotionStep) Then MEOWMotionStr = "20"
                    If WindMotion >= (30 - MEOWMotionStep) Then MEOWMotionStr = "30"
                    If WindMotion >= (40 - MEOWMotionStep) Then MEOWMotionStr = "40"
                    If WindMotion >= (50 - MEOWMotionStep) Then MEOWMotionStr = "50"
            End Select
            'Lookup this MEOW
            MEOWCurrentMeowStr = MEOWAreaStr + MEOWWindStr + MEOWMotionStr

            ' Keys are a 4-letter area, 3-digit wind and 2-digit motion, for example "SEUS10512".
            ' If no key matches, CurrentMEOWItem stays 0 and the first list item is selected.
            For ListIndex = 1 To A_PublicSubs.NumMEOWTitles   ' This is the Title Items
                If A_PublicSubs.MEOWKey(ListIndex) = MEOWCurrentMeowStr Then
                    CurrentMEOWItem = ListIndex
                    Exit For
                End If
            Next
        End If

        ' Scroll to make current item the middle of the Displayed group
        ListIndex = CurrentMEOWItem - 7
        ' Scrolls so the selection sits about seven rows below the top. Item 20 puts list index 13
        ' at the top with index 19 selected, and small item numbers clamp to the top of the list.
        If ListIndex < 0 Then ListIndex = 0
        MEOWSelectList.TopIndex = ListIndex

        ' Select item in list with given name
        MEOWSelectList.SelectedIndex = Math.Max(CurrentMEOWItem - 1, 0)
        CurrentMEOWItem = 0
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        ' Leaves the stored area and speeds in A_PublicSubs as they were.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Dim ThisMEOWKey As String = ""
        Dim CurrentMEOWStr As String = ""
        ' Characters 5 to 7 give the wind and 8 to 9 give the forward speed, so "NEUS08020" yields
        ' 80 and 20. An area prefix that matches no case leaves CurrentMEOWArea unchanged.
        ThisMEOWKey = A_PublicSubs.MEOWKey(MEOWSelectList.SelectedIndex + 1)
        A_PublicSubs.CurrentMEOWWindSpeed = CShort(Val(Mid(ThisMEOWKey, 5, 3)))
        A_PublicSubs.CurrentMEOWFwdSpeed = CShort(Val(Mid(ThisMEOWKey, 8, 2)))
        Select Case Strings.Left(ThisMEOWKey, 4)
            Case "GULF"
                A_PublicSubs.CurrentMEOWArea = AreaOfMEOW.Gulf
            Case "SEUS"
                A_PublicSubs.CurrentMEOWArea = AreaOfMEOW.Southeast
            Case "NEUS"
                A_PublicSubs.CurrentMEOWArea = AreaOfMEOW.Northeast
            Case Else
        End Select

        CurrentMEOWStr = " " + Strings.Left(ThisMEOWKey, 4)
        CurrentMEOWStr = CurrentMEOWStr + " Wind " + Str(CInt(A_PublicSubs.CurrentMEOWWindSpeed * 1.1508)) + "mph"
        CurrentMEOWStr = CurrentMEOWStr + " Motion" + Str(CInt(A_PublicSubs.CurrentMEOWFwdSpeed * 1.1508)) + "mph"

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub MEOWSelectList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MEOWSelectList.KeyDown
        Dim ThisMEOWKey As String = ""
        Dim CurrentMEOWStr As String = ""
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter repeats the OK button's parsing, so any change to the key layout must be
                ' made in both places.
                ThisMEOWKey = A_PublicSubs.MEOWKey(MEOWSelectList.SelectedIndex + 1)
                A_PublicSubs.CurrentMEOWWindSpeed = CShort(Val(Mid(ThisMEOWKey, 5, 3)))
                A_PublicSubs.CurrentMEOWFwdSpeed = CShort(Val(Mid(ThisMEOWKey, 8, 2)))
                Select Case Strings.Left(ThisMEOWKey, 4)
                    Case "GULF"
                        A_PublicSubs.CurrentMEOWArea = AreaOfMEOW.Gulf
                    Case "SEUS"
                        A_PublicSubs.CurrentMEOWArea = AreaOfMEOW.Southeast
                    Case "NEUS"
                        A_PublicSubs.CurrentMEOWArea = AreaOfMEOW.Northeast
                    Case Else
                End Select

                CurrentMEOWStr = " " + Strings.Left(ThisMEOWKey, 4)
                CurrentMEOWStr = CurrentMEOWStr + " Wind " + Str(CInt(A_PublicSubs.CurrentMEOWWindSpeed * 1.1508)) + "mph"
                CurrentMEOWStr = CurrentMEOWStr + " Motion" + Str(CInt(A_PublicSubs.CurrentMEOWFwdSpeed * 1.1508)) + "mph"
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            ' Escape gives the same result as the Cancel button.
            Case Keys.Escape
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Me.Close()
            Case Else
        End Select
    End Sub
End Class
