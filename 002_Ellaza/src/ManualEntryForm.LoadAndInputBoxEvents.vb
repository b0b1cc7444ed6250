' Lets the user view and hand-edit the selected storm's advisories in a working copy,
' AdvisoryTemp, rather than in Advisory1. On load it copies the advisories and, for Pacific
' basins, turns longitudes above 180 into a 0–180 value with a side flag. It then fills the
' advisory, year, month, day and hour combos from the current record, selects the matching entries
' and fills the input boxes. While the form is open, Up and Down arrows move focus between input
' boxes by TabIndex steps that differ per group box, and each focused non-combo box is painted
' yellow.
Partial Public Class ManualEntryForm
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' The form cannot work without a storm file, so an empty CurrentFilePath shows a message and
    ''' closes the form before any state is touched.
    ''' </summary>
    Private Sub ManualEntryForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim i As Short, CurrentIdx As Short, NextIdx As Short, LastIdx As Short
        Dim MonthIdx As Integer, DateIdx As Integer, LastDay As Short
        Dim CurrentYear As Integer, CurrentMonthStr As String
        Dim CurrentTimeStr As String, CurrentTime As Short, CurrentTimeHour As String
        Dim CurrentText As String = "", NextText As String, prevTime As Short
        ' This flag stays True until after every SelectedIndex below has been assigned, so code
        ' that reads it can tell setup changes from user changes.
        LoadingComboBoxItems = True

        If CurrentFilePath = "" Then
            CurrentText = "Please select a current or archive storm"
            MsgBox(CurrentText)
            Me.Close()
            Exit Sub
        End If


        AddControlHandlers()

        ' Keeps the file and record the form was opened on, apart from the Current values that may
        ' change while editing.
        OriginalFilePath = CurrentFilePath
        OriginalFileRecord = CurrentStormThisRecord

        DontDoAgain = True
        ManualDataEntryEdited = False
        BoxesFilled = False

        TempDefaultBasin = DefaultBasin

        'Copy current advisories to temp file (just in case someone does damage to "current" file)
        For i = 0 To 150
            AdvisoryTemp(i) = Advisory1(i)
            ReDim Preserve AdvisoryTemp(i).Probability(63)
            ReDim Preserve AdvisoryTemp(i).WatchWarnType(10)
            ReDim Preserve AdvisoryTemp(i).FromLoc(10)
            ReDim Preserve AdvisoryTemp(i).ToLoc(10)
            ReDim Preserve AdvisoryTemp(i).Basin(10)
            ReDim Preserve AdvisoryTemp(i).EastOrWestLon(7)
            ReDim Preserve AdvisoryTemp(i).WindProb34kt(252)
            ReDim Preserve AdvisoryTemp(i).WindProb50kt(252)
            ReDim Preserve AdvisoryTemp(i).WindProb64kt(252)
            ReDim Preserve AdvisoryTemp(i).FcstPoint(7)
            'Deal with east or west longitudes in temp file
            If (DefaultBasin = StormBasin.WestPac) Or (DefaultBasin = StormBasin.SouthPac) Or (DefaultBasin = StormBasin.CentPac) Then
                EWInitBtn.Enabled = True
                EW12Btn.Enabled = True
                EW24Btn.Enabled = True
                EW36Btn.Enabled = True
                EW48Btn.Enabled = True
                EW72Btn.Enabled = True
                EW96Btn.Enabled = True
                EW120Btn.Enabled = True
                ' Only slots 1 to CurrentStormTotalRecords are converted; slot 0 and the unused
                ' slots keep their copied longitudes.
                If i > 0 And i <= CurrentStormTotalRecords Then
                    If AdvisoryTemp(i).InitLon > 180 Then
                        AdvisoryTemp(i).InitLon = 360 - AdvisoryTemp(i).InitLon
                        AdvisoryTemp(i).EastOrWestLon(0) = True
                    Else
                        AdvisoryTemp(i).EastOrWestLon(0) = False
                    End If
                    If AdvisoryTemp(i).F12HrLon > 180 Then
                        AdvisoryTemp(i).F12HrLon = 360 - AdvisoryTemp(i).F12HrLon
                        AdvisoryTemp(i).EastOrWestLon(1) = True
                    Else
                        AdvisoryTemp(i).EastOrWestLon(1) = False
                    End If
                    If AdvisoryTemp(i).F24HrLon > 180 Then
                        AdvisoryTemp(i).F24HrLon = 360 - AdvisoryTemp(i).F24HrLon
                        AdvisoryTemp(i).EastOrWestLon(2) = True
                    Else
                        AdvisoryTemp(i).EastOrWestLon(2) = False
                    End If
                    If AdvisoryTemp(i).F36HrLon > 180 Then
                        AdvisoryTemp(i).F36HrLon = 360 - AdvisoryTemp(i).F36HrLon
                        AdvisoryTemp(i).EastOrWestLon(3) = True
                    Else
                        AdvisoryTemp(i).EastOrWestLon(3) = False
                    End If
                    If AdvisoryTemp(i).F48HrLon > 180 Then
                        AdvisoryTemp(i).F48HrLon = 360 - AdvisoryTemp(i).F48HrLon
                        AdvisoryTemp(i).EastOrWestLon(4) = True
                    Else
                        AdvisoryTemp(i).EastOrWestLon(4) = False
                    End If
                    If AdvisoryTemp(i).F72HrLon > 180 Then
                        AdvisoryTemp(i).F72HrLon = 360 - AdvisoryTemp(i).F72HrLon
                        AdvisoryTemp(i).EastOrWestLon(5) = True
                    Else
                        AdvisoryTemp(i).EastOrWestLon(5) = False
                    End If
                    If AdvisoryTemp(i).F96HrLon > 180 Then
                        AdvisoryTemp(i).F96HrLon = 360 - AdvisoryTemp(i).F96HrLon
                        AdvisoryTemp(i).EastOrWestLon(6) = True
                    Else
                        AdvisoryTemp(i).EastOrWestLon(6) = False
                    End If
                    If AdvisoryTemp(i).F120HrLon > 180 Then
                        AdvisoryTemp(i).F120HrLon = 360 - AdvisoryTemp(i).F120HrLon
                        AdvisoryTemp(i).EastOrWestLon(7) = True
                    Else
                        AdvisoryTemp(i).EastOrWestLon(7) = False
                    End If
                End If
            Else
                EWInitBtn.Enabled = False
                EW12Btn.Enabled = False
                EW24Btn.Enabled = False
                EW36Btn.Enabled = False
                EW48Btn.Enabled = False
                EW72Btn.Enabled = False
                EW96Btn.Enabled = False
                EW120Btn.Enabled = False
            End If
        Next i

        CurrentSTMFileWithoutPath = FileStringFromPath(CurrentFilePath, "\")
        FilenameLabel.Text = CurrentSTMFileWithoutPath

        If DefaultBasin = StormBasin.SouthPac Then
            WestPacLabel.Visible = True
        Else : WestPacLabel.Visible = False
        End If

        SetMasks()

        StormNameLabel.Text = AdvisoryTemp(CurrentStormThisRecord).StormName

        'Set up selected advisory number combo box
        CurrentIdx = 0
        CurrentText = ""
        NextText = ""
        AdvisoryNumberCombo.Items.Clear()
        ' Lists the advisories newest first, so record r ends up at combo index
        ' CurrentStormTotalRecords minus r. With 10 records and record 7 current, LastIdx is 3.
        For i = CurrentStormTotalRecords To 1 Step -1
            ' Str puts a leading space before a positive number, and AdvyType 3, 4 or 5 adds an A,
            ' B or C suffix, so advisory 12 of type 4 shows as " 12B".
            CurrentText = Str(AdvisoryTemp(i).AdvyNumber)
            Select Case AdvisoryTemp(i).AdvyType
                Case 3
                    NextText = "A"
                Case 4
                    NextText = "B"
                Case 5
                    NextText = "C"
                Case Else
                    NextText = ""
            End Select
            CurrentText &= NextText
            AdvisoryNumberCombo.Items.Add(CurrentText)
            If i = CurrentStormThisRecord Then LastIdx = CurrentIdx
            CurrentIdx = CurrentIdx + 1
        Next i

        'Sets up Year box
        CurrentMonthStr = Mid(FilenameLabel.Text, InStr(FilenameLabel.Text, "_") + 1, 4)
        NextText = ""
        CurrentYear = CInt(Val(CurrentMonthStr))
        CurrentIdx = 0
        ' Years are listed in descending order, so the index is 2099 minus the year: 2005 gives
        ' index 94.
        For i = 2099 To 1886 Step -1
            AdvyYearCombo.Items.Add(Str(i))
            If i = CurrentYear Then
                NextIdx = CurrentIdx
                EditYear = i
            End If
            CurrentIdx = CurrentIdx + 1
        Next i

        'Sets up Month box
        CurrentIdx = 0
        Dim LastM As Short
        ' Months are listed December first, so the index is 12 minus the month. LastDay takes the
        ' length of the advisory's month and sets how many day entries are listed below.
        For i = 12 To 1 Step -1
            Select Case i
                Case 1
                    NextText = "JAN"
                    LastM = 31
                Case 2
                    NextText = "FEB"
                    ' The CurrentYear > 0 test keeps Date.IsLeapYear, which throws for years below
                    ' 1, from being called with the zero produced by a file name that cannot be
                    ' parsed.
                    If CurrentYear > 0 AndAlso Date.IsLeapYear(CurrentYear) Then LastM = 29 Else LastM = 28
                Case 3
                    NextText = "MAR"
                    LastM = 31
                Case 4
                    NextText = "APR"
                    LastM = 30
                Case 5
                    NextText = "MAY"
                    LastM = 31
                Case 6
                    NextText = "JUN"
                    LastM = 30
                Case 7
                    NextText = "JUL"
                    LastM = 31
                Case 8
                    NextText = "AUG"
                    LastM = 31
                Case 9
                    NextText = "SEP"
                    LastM = 30
                Case 10
                    NextText = "OCT"
                    LastM = 31
                Case 11
                    NextText = "NOV"
                    LastM = 30
                Case 12
                    NextText = "DEC"
                    LastM = 31
            End Select
            AdvyMonthCombo.Items.Add(NextText)
            If i = AdvisoryTemp(CurrentStormThisRecord).AdvyMonth Then
                MonthIdx = CurrentIdx
                EditMonth = i
                LastDay = LastM
            End If
            CurrentIdx = CurrentIdx + 1
        Next i

        'sets up date box
        CurrentIdx = 0
        ' Days are listed in descending order, so for a 30-day month day 15 sits at index 30 − 15
        ' = 15.
        For i = LastDay To 1 Step -1

            AdvyDateCombo.Items.Add(Str(i))
            If i = AdvisoryTemp(CurrentStormThisRecord).AdvyDate Then
                DateIdx = CurrentIdx
                EditDate = i
            End If

            CurrentIdx = CurrentIdx + 1
        Next i

        'sets up Z time box
        Call ComputeNext24Hours(CurrentYear, EditMonth, EditDate, 0)
        CurrentTimeStr = ""
        CurrentTimeHour = ""
        CurrentTimeStr = ""
        CurrentIdx = 0
        For i = 23 To 0 Step -1
            ' LTrim drops the leading space from Str, and "0" plus Right 2 pads to two digits, so
            ' hour 5 starts as "0500 Z  or.. (" before the converted hour and its suffix are
            ' added.
            CurrentTimeStr = Strings.Right("0" & LTrim(Str(i)), 2) & "00 Z  or.. ("
            CurrentTime = Hour(Next24HrsDateTime(i))
            CurrentTimeHour = Strings.Right("0" & LTrim(Str(CurrentTime)), 2)
            CurrentTimeHour &= Next24HrsDateTimeSuffix(i) & ")"
            CurrentTimeStr &= CurrentTimeHour
            AdvyTimeCombo.Items.Add(CurrentTimeStr)
            ' Hours run from 23 down to 0, so an advisory at 18Z is found at index 5.
            If i = AdvisoryTemp(CurrentStormThisRecord).AdvyTimeZ Then
                prevTime = CurrentIdx
                EditTime = i
            End If
            CurrentIdx = CurrentIdx + 1
        Next i
        ' These selections are made while LoadingComboBoxItems and DontDoAgain are both still
        ' True. DontDoAgain is cleared only after all of them are set.
        AdvyTimeCombo.SelectedIndex = prevTime
        AdvisoryNumberCombo.SelectedIndex = LastIdx
        previousAdvNumber = AdvisoryTemp(CurrentStormThisRecord).AdvyNumber
        AdvyYearCombo.SelectedIndex = NextIdx
        AdvyMonthCombo.SelectedIndex = MonthIdx
        AdvyDateCombo.SelectedIndex = DateIdx
        DontDoAgain = False
        ' Starts a one-second timer whose handler is attached elsewhere.
        ManualDataEntryTimer.Interval = 1000
        ManualDataEntryTimer.Enabled = True
        LoadingComboBoxItems = False

        ' Called after LoadingComboBoxItems is cleared, so the boxes are filled outside the setup
        ' phase.
        UpdateInputBoxes()

        InitLat.Focus()
        Me.Top = 0
        Me.Left = 0
        ' Cleared last so that none of the setup above counts as an edit.
        dataIsDirty = False
    End Sub

    ''' <summary>
    ''' Moves focus to another input box by TabIndex, so the tab order inside each group box must
    ''' follow the steps set here. The name decides the group, and a later match overrides an
    ''' earlier one.
    ''' </summary>
    Private Sub InputBoxes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim CurrentBox As Control, CurrentIndex As Short, GroupMax As Short, GroupStep As Short
        Dim InputBox As MaskedTextBox, BoxName As String
        CurrentBox = sender
        CurrentIndex = CurrentBox.TabIndex
        InputBox = Nothing
        BoxName = LCase(CurrentBox.Name)

        ' Lat, lon and pressure boxes step by 2 up to 18, max-wind boxes by 1 up to 8, and each
        ' wind-radius group by 4 up to 24. For example, a 34-kt box at TabIndex 22 pressing Down
        ' reaches 26, which is above 24, so focus does not move.
        If InStr(BoxName, "lat") > 0 Or InStr(BoxName, "lon") > 0 Or InStr(BoxName, "press") > 0 Then
            CurrentContainer = GroupBox1
            GroupStep = 2
            GroupMax = 18
        End If
        If InStr(BoxName, "maxwind") > 0 Then
            CurrentContainer = GroupBox2
            GroupStep = 1
            GroupMax = 8
        End If
        If InStr(BoxName, "34ktrange") > 0 Then
            CurrentContainer = GroupBox3
            GroupStep = 4
            GroupMax = 24
        End If
        If InStr(BoxName, "50ktrange") > 0 Then
            CurrentContainer = GroupBox4
            GroupStep = 4
            GroupMax = 24
        End If
        If InStr(BoxName, "64ktrange") > 0 Then
            CurrentContainer = GroupBox5
            GroupStep = 4
            GroupMax = 24
        End If

        If e.KeyCode = Keys.Down Then
            CurrentIndex = CurrentIndex + GroupStep
            If CurrentIndex > GroupMax Then Exit Sub
            ' In GroupBox1, any index past 16 sends focus to CurrentPress instead of a TabIndex
            ' lookup.
            If CurrentContainer.Name = "GroupBox1" Then
                If CurrentIndex > 16 Then
                    CurrentIndex = 17
                    CurrentPress.Focus()
                    Exit Sub
                End If
            End If

        ElseIf e.KeyCode = Keys.Up Then
            CurrentIndex = CurrentIndex - GroupStep
            If CurrentIndex < 1 Then Exit Sub
            If CurrentContainer.Name = "GroupBox1" Then
                If CurrentIndex < 1 Then
                    CurrentIndex = 1
                    Exit Sub
                End If
            End If
        End If

        ' Keys other than Up and Down leave CurrentIndex unchanged, so the sender's own box is
        ' found and refocused. Any key press that reaches this point therefore marks the data
        ' dirty. GetInputBox is expected to set InputBox for the index.
        Call GetInputBox(CurrentIndex, InputBox)
        If InputBox.Name = Nothing Then Exit Sub

        dataIsDirty = True

        InputBox.Focus()
    End Sub

    ''' <summary>
    ''' Late-bound member access is used, so this works for any control. Names containing "combo"
    ''' keep their colours, and other controls get yellow with black text when focused.
    ''' </summary>
    Private Sub InputBoxes_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim bName As String
        bName = LCase(sender.name)
        If InStr(bName, "combo") = 0 Then
            sender.backcolor = System.Drawing.Color.Yellow
            sender.forecolor = System.Drawing.Color.Black
        End If
    End Sub

End Class
