' Runs a dialog that scans historical storm tracks for one basin and picks storms to plot on the
' main map. Load fills the pick lists and restores choices from shared globals and
' HistoricalScanSetupSettings. SetGlobalParams copies the controls back into those shared values,
' and scanning, drawing and closing each call it first. ComputeHistoricalScan filters decade track
' files and per-storm advisory files into HistoricScanHit and the results list.
' ComputeHistoricScanIndex turns the checked results into HistoricPlotIndex and HistoricPlotData
' for DrawHistoricScan. Results-list item i always pairs with HistoricScanHit(i + 1), and three
' flags mute handlers that programmatic control changes would otherwise set off.
Imports System.Math
Imports ThinkGeo.MapSuite.Core
Public Class HistoricalScanForm
    ''' <summary>
    ''' Set True once tracks have been drawn; Load resets it to False.
    ''' </summary>
    Private DisplayTracksBtnPressed As Boolean
    ''' <summary>
    ''' While True, the list and check-box handlers return early, so changing controls from code
    ''' does not cascade into other controls or the target area.
    ''' </summary>
    Private LoadingForm As Boolean
    ''' <summary>
    ''' Raised around the Mark All and Clear All loops so ResultsList_ItemCheck can tell bulk
    ''' changes from user clicks.
    ''' </summary>
    Private CheckingAll As Boolean
    ''' <summary>
    ''' Raised while a basin button rebuilds the year lists and moves the map, so DisplayTracks does
    ''' nothing during that switch.
    ''' </summary>
    Private _changingBasins As Boolean = False

    ''' <summary>
    ''' Draws the checked results. It pushes the form's choices to the globals, builds the plot
    ''' index and data from the checked items, then draws and places the target area. The order
    ''' matters: ComputeHistoricScanIndex reads the year range and basin that SetGlobalParams has
    ''' just stored.
    ''' </summary>
    Public Sub DisplayTracks()
        ' Returns without drawing while a basin change is still rebuilding lists and moving the
        ' map extent.
        If _changingBasins Then
            Exit Sub
        End If
        ' This must run first, because the index and drawing steps read DefaultBasin, the year
        ' range and the line style from the globals it sets.
        Call SetGlobalParams()

        ' Turns the historic scan legend on for the drawing that follows.
        LabelsWanted.HistoricScanLegend = True

        'Set the historical track index
        ComputeHistoricScanIndex()
        'Draw in the plots
        DrawHistoricScan(Not (HistoricScanPlotLinesOnly))
        'PlaceScanTargetArea
        PlaceScanTargetArea()
        ' Marks the historic plot as shown; FormClosing and a hidden-form SetGlobalParams turn it
        ' back off.
        HistoricPlotOn = True

        ' Brings the menu state in line with the plot that was just drawn.
        SetMenuValues()

        DisplayTracksBtnPressed = True

        Ellaza.WaitCursorOff()
        ' Leaves target-area placement active after drawing, so the box can still be moved for a
        ' new scan.
        SettingHistoricalScanLocation = True

    End Sub

    ''' <summary>
    ''' Initialises the dialog. It holds LoadingForm True while it fills and selects the lists, so
    ''' the SelectedIndexChanged handlers do not clear the All check boxes or move the target area.
    ''' It then restores the saved choices, turns on the panel and placement flags, and zooms the
    ''' map to the basin.
    ''' </summary>
    Private Sub HistoricalScanForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim tmp As String = ""
        Dim monthString As String = ""
        Dim i As Short
        Dim tmpS As String = ""
        Dim startDate As Date
        Dim curYear As Int16
        Dim tmpint As Int16
        Dim tmpint2 As Int16

        'Set window to upper left corner of form
        Top = 0 : Left = 0
        ' Drops the main window's TopMost setting so this dialog is not kept behind it.
        Ellaza.TopMost = False

        LabelsWanted.HistoricScanLegend = False
        SettingCoordinatesMeasurement = False

        startDate = Now
        curYear = Year(startDate)

        ' From here until LoadingForm is cleared, setting SelectedIndex on the lists only changes
        ' the selection; the handlers return at once.
        LoadingForm = True

        'Default Basin = 1 for Atlantic Basin and Default Basin = 2 for East Pacific Basin
        DefaultBasin = StormBasin.Atlantic
        ' The Atlantic button's CheckedChanged handler fills the year lists through
        ' GetYearsListThisBasin, and the year selections set below need those items to exist.
        AtlanticBasinButton.Checked = True
        EastPacBasinButton.Checked = False


        ' Three letters per month, so Mid at position i*3-2 yields month i: for i = 4 that is
        ' position 10, "APR".
        monthString = "JANFEBMARAPRMAYJUNJULAUGSEPOCTNOVDEC"

        ' Each entry gets a leading space; list index 0 is January, which SetGlobalParams turns
        ' into month 1 by adding one.
        For i = 1 To 12
            tmpS = " " & Mid(monthString, i * 3 - 2, 3)
            ScanMonthFromList.Items.Add(tmpS)
            ScanMonthToList.Items.Add(tmpS)
        Next i

        ' Index 0 is a blank entry that stands for "no box size" (All Areas). SetGlobalParams
        ' turns it into a width or height of 0.
        ScanWidthList.Items.Add(" ")
        ScanHeightList.Items.Add(" ")
        ' This adds 17 sizes from 60 to 1020 NM, so index n means n*60 NM. For example, i = 120
        ' gives " 120 NM ( 2 degs)", with Str supplying the leading spaces.
        i = 60
        Do While i <= 1020
            tmpS = Str(i) & " NM (" & Str(i / 60) & " degs)"
            ScanWidthList.Items.Add(tmpS)
            ScanHeightList.Items.Add(tmpS)
            i = i + 60
        Loop

        ' Index 5 is 300 NM (5 degrees), the default box size.
        ScanWidthList.SelectedIndex = 5
        ScanHeightList.SelectedIndex = 5

        ' Index 0 is the newest year in both lists. Month indexes 5 and 10 select JUN to NOV.
        ScanYearFromList.SelectedIndex = 0
        ScanYearToList.SelectedIndex = 0
        ScanMonthFromList.SelectedIndex = 5
        ScanMonthToList.SelectedIndex = 10


        ' Restores the saved box size as a list index. A width of 420 NM gives 420/60 = 7. The
        ' stored size must be a multiple of 60 between 60 and 1020 so that the index lands on a
        ' real item.
        If HistoricScanAreaWidth <> 0 Then
            tmpint2 = HistoricScanAreaWidth / 60
            ScanWidthList.SelectedIndex = tmpint2
        End If

        If HistoricScanAreaHeight <> 0 Then
            tmpint = HistoricScanAreaHeight / 60
            ScanHeightList.SelectedIndex = tmpint
        End If

        'scan boundaries
        ComputeHistoricScanPlacement()

        ' Nothing is listed yet, so there is nothing to display until a scan fills the results.
        DisplayTrackBtn.Enabled = False


        'Set the dialog options
        HistoricalScanSetupSettings.DisplayColorLines = HistoricPlotShowColors
        ' The saved dialog settings are seeded from the current globals, so the radio and check
        ' boxes below start out agreeing with them.
        HistoricalScanSetupSettings.DisplayLinesOnly = HistoricScanPlotLinesOnly
        HistoricalScanSetupSettings.Display6HrBoxes = Not (HistoricScanPlotLinesOnly)



        ' Setting these radio buttons raises their CheckedChanged handlers, which have no
        ' LoadingForm guard and write HistoricScanPlotLinesOnly again.
        If HistoricScanPlotLinesOnly Then
            LinesOnlyOption.Checked = True
        Else
            LinesWithBoxesOption.Checked = True
        End If


        ' The reached-category mode is set from the global here, then set again from the saved
        ' settings a few lines below.
        If HistoricScanCatInTargetArea Then
            InTargetAreaOption.Checked = True
        Else
            AnywhereOption.Checked = True
        End If


        ' With no saved size (0), the box falls back to the 300 NM default.
        If HistoricScanAreaHeight = 0 Then ScanHeightList.SelectedIndex = 5
        If HistoricScanAreaWidth = 0 Then ScanWidthList.SelectedIndex = 5

        'set the form values
        AllAreasCheck.Checked = HistoricalScanSetupSettings.TargetAllAreas
        ' These saved settings come last, so they take precedence over the options chosen from the
        ' globals above.
        AllYearsCheck.Checked = HistoricalScanSetupSettings.ScanAllYears
        AllMonthsCheck.Checked = HistoricalScanSetupSettings.ScanAllMonths
        StormCatTSCheck.Checked = HistoricalScanSetupSettings.ScanForTS
        StormCat1Check.Checked = HistoricalScanSetupSettings.ScanForCat1
        StormCat2Check.Checked = HistoricalScanSetupSettings.ScanForCat2
        StormCat3Check.Checked = HistoricalScanSetupSettings.ScanForCat3
        StormCat4Check.Checked = HistoricalScanSetupSettings.ScanForCat4
        StormCat5Check.Checked = HistoricalScanSetupSettings.ScanForCat5
        InTargetAreaOption.Checked = HistoricalScanSetupSettings.ReachedInTargetArea
        AnywhereOption.Checked = HistoricalScanSetupSettings.ReachedAnywhere
        LinesOnlyOption.Checked = HistoricalScanSetupSettings.DisplayLinesOnly
        LinesWithBoxesOption.Checked = HistoricalScanSetupSettings.Display6HrBoxes
        ColorsCheck.Checked = HistoricalScanSetupSettings.DisplayColorLines
        StormNameCheck.Checked = HistoricalScanSetupSettings.DisplayNameTags
        ' When All Areas is on, the reached-category test can only be "anywhere", and the blank
        ' size entries are selected to show that no box is used.
        If AllAreasCheck.Checked = True Then
            AnywhereOption.Checked = True
            InTargetAreaOption.Enabled = False
            ScanWidthList.SelectedIndex = 0
            ScanHeightList.SelectedIndex = 0
        End If

        ' From here on, control changes made by the user go through their handlers again.
        LoadingForm = False

        DisplayTracksBtnPressed = False
        HistoricScanPanelOn = True
        ' No results are selected yet, so the count of selected hits starts at zero.
        HistoricScanSelectedHits = 0
        HistoricPlotOn = True


        ' Turns on target-area placement so the user can position the scan box on the map.
        SettingHistoricalScanLocation = True

        ' Zooms to the default basin. RectangleShape takes upper-left x and y, then lower-right x
        ' and y, so the Atlantic view spans 105W to 30W and 10N to 45N.
        If DefaultBasin = StormBasin.Atlantic Then
            Dim atlanticExtent As New RectangleShape(-105, 45, -30, 10)
            Ellaza.StormMap.CurrentExtent = atlanticExtent
        Else
            'setting default extent to east pacific extent
            Dim EPacExtent As New RectangleShape(-140, 45, -100, 0)
            Ellaza.StormMap.CurrentExtent = EPacExtent
        End If


    End Sub
    ''' <summary>
    ''' Stores the current choices while the form is still visible, because SetGlobalParams saves
    ''' nothing once the form is hidden. It then clears the panel, placement and plot flags.
    ''' </summary>
    Private Sub HistoricalScanForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SetGlobalParams()
        HistoricScanPanelOn = False
        SettingHistoricalScanLocation = False
        HistoricPlotOn = False
    End Sub


    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unchecks every result. CheckingAll is raised so ItemCheck treats the loop as one bulk
    ''' change, and the Display button is disabled because nothing is left checked.
    ''' </summary>
    Private Sub ClearAllBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAllBtn.Click
        Dim i As Short
        CheckingAll = True
        For i = 0 To ResultsList.Items.Count - 1
            ResultsList.SetItemChecked(i, False)
        Next i
        DisplayTrackBtn.Enabled = False
        CheckingAll = False
        ScanSelectedLabel.Text = "Selected ->" & Str(ResultsList.CheckedItems.Count)
    End Sub

    Private Sub DisplayTrackBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayTrackBtn.Click
        DisplayTracks()
    End Sub

    ''' <summary>
    ''' Checks every result and enables Display. The label then shows the full count from
    ''' CheckedItems.
    ''' </summary>
    Private Sub MarkAllBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkAllBtn.Click
        Dim i As Short
        CheckingAll = True
        For i = 0 To ResultsList.Items.Count - 1
            ResultsList.SetItemChecked(i, True)
        Next i
        DisplayTrackBtn.Enabled = True
        CheckingAll = False
        ScanSelectedLabel.Text = "Selected ->" & Str(ResultsList.CheckedItems.Count)
    End Sub

    ''' <summary>
    ''' Runs a scan. A storm name overrides the area test, so a name search always treats the scan
    ''' as All Areas. Without a name, a target box must already be placed unless All Areas is
    ''' checked.
    ''' </summary>
    Private Sub ScanExecuteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanExecuteBtn.Click
        Dim stmpS As String

        ' The name is trimmed and upper-cased here because ComputeHistoricalScan compares it with
        ' trimmed, upper-cased storm names from the files.
        stmpS = Trim(StormNameText.Text)

        If stmpS.Length > 0 Then
            HistoricScanStormName = UCase(stmpS)
            HistoricScanAllAreas = True
        Else
            HistoricScanStormName = String.Empty
            HistoricScanAllAreas = AllAreasCheck.Checked
            If HistoricScanAllAreas = False Then
                ' Stops before any files are read when there is no box to test against.
                If HistoricScanAreaPlaced = False Then
                    MsgBox("Please position your target area on the storm map with a Click, or specify All Areas", , "Historic Scan")
                    Exit Sub
                End If

            End If
        End If

        ' Stores the years, months, categories and box size before the scan reads them.
        SetGlobalParams()
        ' The results list is cleared before the scan appends to it, which keeps item i paired
        ' with HistoricScanHit(i + 1).
        If LoadingScanItems = False Then
            ResultsList.Items.Clear()
        End If

        ' Fills HistoricScanHit, the results list and HistoricScanTotalHits.
        ComputeHistoricalScan()

        If HistoricScanTotalHits > 0 Then
            DisplayTrackBtn.Enabled = True
        End If

        ' "#,0" adds thousands separators, so 1234 shows as "1,234".
        ScanSelectedLabel.Text = "Selected: " & HistoricScanTotalHits.ToString("#,0")

        ' Ends target-area placement once a scan has been run.
        SettingHistoricalScanLocation = False


    End Sub

    ''' <summary>
    ''' Switches between an all-areas scan and a boxed scan. The list selections are changed inside
    ''' a LoadingForm bracket; without it, the width and height handlers would clear this check box
    ''' again and re-enter this handler.
    ''' </summary>
    Private Sub AllAreasCheck_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllAreasCheck.CheckStateChanged

        ' Load sets this check box while LoadingForm is True, and those changes must not move the
        ' box.
        If LoadingForm Then Exit Sub

        ' All Areas means no box, so only the "anywhere" category test makes sense. The blank size
        ' entries are selected and the box label is hidden.
        If AllAreasCheck.Checked Then

            HistoricScanAllAreas = True
            AnywhereOption.Checked = True
            InTargetAreaOption.Enabled = False

            LoadingForm = True
            ScanWidthList.SelectedIndex = 0
            ScanHeightList.SelectedIndex = 0
            Label3.Visible = False
            LoadingForm = False

            ' No box needs placing while all areas are scanned.
            SettingHistoricalScanLocation = False

        Else

            ' Going back to a boxed scan restores the 300 NM default size and turns placement back
            ' on.
            HistoricScanAllAreas = False

            InTargetAreaOption.Enabled = True

            LoadingForm = True
            ScanWidthList.SelectedIndex = 5
            ScanHeightList.SelectedIndex = 5
            LoadingForm = False
            Label3.Visible = True

            SettingHistoricalScanLocation = True

        End If
        ' The box's corners are recomputed from the new size, then the box is redrawn on the map.
        ComputeHistoricScanPlacement()
        PlaceScanTargetArea()

    End Sub

    ''' <summary>
    ''' Selects JAN through DEC. Months sit at indexes 0 to 11, so the last item is December.
    ''' </summary>
    Private Sub AllMonthsCheck_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllMonthsCheck.CheckStateChanged
        If AllMonthsCheck.Checked Then
            ScanMonthToList.SelectedIndex = ScanMonthToList.Items.Count - 1
            ScanMonthFromList.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' The year lists run from newest to oldest, so the oldest year (the last item) goes in From
    ''' and the newest (index 0) in To.
    ''' </summary>
    Private Sub AllYearsCheck_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllYearsCheck.CheckStateChanged
        If AllYearsCheck.Checked Then
            ScanYearFromList.SelectedIndex = ScanYearFromList.Items.Count - 1
            ScanYearToList.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' These two options act as a pair: checking one unchecks the other and sets the lines-only
    ''' global that DisplayTracks passes, negated, as the boxes flag to DrawHistoricScan.
    ''' </summary>
    Private Sub LinesOnlyOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinesOnlyOption.CheckedChanged
        If LinesOnlyOption.Checked Then
            HistoricScanPlotLinesOnly = True
            LinesWithBoxesOption.Checked = False
        End If
    End Sub

    Private Sub LinesWithBoxesOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinesWithBoxesOption.CheckedChanged
        If LinesWithBoxesOption.Checked Then
            HistoricScanPlotLinesOnly = False
            LinesOnlyOption.Checked = False
        End If
    End Sub

    Private Sub ResultsList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub


    ''' <summary>
    ''' Picking a box height means the scan is no longer all areas. All Areas is cleared inside a
    ''' LoadingForm bracket so its own handler returns early instead of resetting the sizes. The box
    ''' is then recomputed and redrawn.
    ''' </summary>
    Private Sub ScanHeightList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanHeightList.SelectedIndexChanged
        If LoadingForm Then
            Exit Sub
        End If

        LoadingForm = True
        AllAreasCheck.Checked = False
        HistoricScanAllAreas = False
        LoadingForm = False

        ComputeHistoricScanPlacement()
        PlaceScanTargetArea()
    End Sub


    ''' <summary>
    ''' This is the width twin of the height handler, with the same LoadingForm bracket and the same
    ''' reason for it.
    ''' </summary>
    Private Sub ScanWidthList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanWidthList.SelectedIndexChanged
        If LoadingForm Then
            Exit Sub
        End If
        LoadingForm = True
        AllAreasCheck.Checked = False
        HistoricScanAllAreas = False
        LoadingForm = False
        ComputeHistoricScanPlacement()
        PlaceScanTargetArea()
    End Sub

    ''' <summary>
    ''' Any year picked by hand means the scan is no longer "all years"; during Load these changes
    ''' are ignored.
    ''' </summary>
    Private Sub ScanYearFromList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanYearFromList.SelectedIndexChanged
        If LoadingForm Then
            Exit Sub
        End If
        AllYearsCheck.Checked = False
    End Sub

    Private Sub ScanYearToList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanYearToList.SelectedIndexChanged
        If LoadingForm Then
            Exit Sub
        End If
        AllYearsCheck.Checked = False
    End Sub

    ''' <summary>
    ''' Any month picked by hand clears All Months, just as the year lists clear All Years.
    ''' </summary>
    Private Sub ScanMonthFromList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanMonthFromList.SelectedIndexChanged
        If LoadingForm Then
            Exit Sub
        End If
        AllMonthsCheck.Checked = False
    End Sub

    Private Sub ScanMonthToList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanMonthToList.SelectedIndexChanged
        If LoadingForm Then
            Exit Sub
        End If
        AllMonthsCheck.Checked = False
    End Sub

    Private Sub ResultsList_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ResultsList.ItemCheck
        If CheckingAll Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' This handles MouseUp rather than ItemCheck. ItemCheck fires before the new check state is
    ''' applied, while by MouseUp CheckedItems.Count includes the click. The Display button is
    ''' enabled only while at least one result is checked.
    ''' </summary>
    Private Sub ResultsList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ResultsList.MouseUp
        Dim okToDisplay As Boolean

        If ResultsList.CheckedItems.Count > 0 Then okToDisplay = True
        If okToDisplay Then
            DisplayTrackBtn.Enabled = True
        Else
            DisplayTrackBtn.Enabled = False
        End If

        ScanSelectedLabel.Text = "Selected ->" & Str(ResultsList.CheckedItems.Count)

    End Sub

    ''' <summary>
    ''' Switching basin rebuilds the year lists and zooms the map to the Atlantic. _changingBasins
    ''' is held True across those steps so DisplayTracks cannot run in between.
    ''' </summary>
    Private Sub AtlanticBasinButton_CheckedChanged(sender As Object, e As EventArgs) Handles AtlanticBasinButton.CheckedChanged
        If AtlanticBasinButton.Checked Then
            _changingBasins = True
            DefaultBasin = StormBasin.Atlantic
            GetYearsListThisBasin()

            'Set the extent of the map for the change in the basins
            Dim atlanticExtent As New RectangleShape(-105, 45, -30, 10)
            Ellaza.StormMap.CurrentExtent = atlanticExtent
            _changingBasins = False
        End If
    End Sub

    ''' <summary>
    ''' This is the East Pacific twin of the Atlantic handler, with a view from 140W to 100W and 0
    ''' to 45N.
    ''' </summary>
    Private Sub EastPacBasinButton_CheckedChanged(sender As Object, e As EventArgs) Handles EastPacBasinButton.CheckedChanged
        If EastPacBasinButton.Checked Then
            _changingBasins = True
            DefaultBasin = StormBasin.EastPac
            GetYearsListThisBasin()

            'setting default extent to east pacific extent
            Dim EPacExtent As New RectangleShape(-140, 45, -100, 0)
            Ellaza.StormMap.CurrentExtent = EPacExtent
            _changingBasins = False
        End If
    End Sub

    ''' <summary>
    ''' Copies the dialog's choices into the shared globals the scan and drawing read, and into
    ''' HistoricalScanSetupSettings for the next time the form loads. When the form is hidden, it
    ''' only turns the plot off.
    ''' </summary>
    Private Sub SetGlobalParams()
        Dim tmpint1 As Short
        Dim tmpint2 As Short

        If Me.Visible Then
            ' The basin is the form's own; its storm reloads set the shared one to the reloaded storm's.
            DefaultBasin = IIf(EastPacBasinButton.Checked, StormBasin.EastPac, StormBasin.Atlantic)
            ' The year items are Str(year) text with a leading space, and Val reads the number
            ' from it.
            HistoricScanFirstYear = Val(ScanYearFromList.Items(ScanYearFromList.SelectedIndex))
            HistoricScanLastYear = Val(ScanYearToList.Items(ScanYearToList.SelectedIndex))
            ' List indexes start at 0, so adding one gives month numbers 1 to 12.
            HistoricScanFirstMonth = ScanMonthFromList.SelectedIndex + 1
            HistoricScanLastMonth = ScanMonthToList.SelectedIndex + 1

            ' The year and month ranges are ordered so From never exceeds To. Picking From 2005
            ' and To 1990 scans 1990 to 2005; months are swapped the same way.
            If HistoricScanFirstYear > HistoricScanLastYear Then
                tmpint1 = HistoricScanFirstYear
                HistoricScanFirstYear = HistoricScanLastYear
                HistoricScanLastYear = tmpint1
            End If

            If HistoricScanFirstMonth > HistoricScanLastMonth Then
                tmpint2 = HistoricScanFirstMonth
                HistoricScanFirstMonth = HistoricScanLastMonth
                HistoricScanLastMonth = tmpint2
            End If

            ' Slot 0 is TS and slots 1 to 5 are categories 1 to 5. ComputeHistoricalScan indexes
            ' this array with a storm's peak category.
            HistoricScanCats(0) = StormCatTSCheck.Checked
            HistoricScanCats(1) = StormCat1Check.Checked
            HistoricScanCats(2) = StormCat2Check.Checked
            HistoricScanCats(3) = StormCat3Check.Checked
            HistoricScanCats(4) = StormCat4Check.Checked
            HistoricScanCats(5) = StormCat5Check.Checked

            ' A list index becomes a box size in NM: index 5 gives 300, and the blank index 0
            ' gives 0.
            HistoricScanAreaWidth = ScanWidthList.SelectedIndex * 60
            HistoricScanAreaHeight = ScanHeightList.SelectedIndex * 60

            HistoricPlotShowNameBoxes = StormNameCheck.Checked
            HistoricPlotShowColors = ColorsCheck.Checked
            HistoricScanCatInTargetArea = InTargetAreaOption.Checked


            ' Val stops at the first non-numeric text, so " 300 NM ( 5 degs)" gives 300 and the
            ' blank entry gives 0.
            HistoricalScanSetupSettings.TargetAreaHeight = Val(Trim(ScanHeightList.Text))
            HistoricalScanSetupSettings.TargetAreaWidth = Val(Trim(ScanWidthList.Text))

            HistoricalScanSetupSettings.TargetAllAreas = AllAreasCheck.Checked
            HistoricalScanSetupSettings.ScanAllYears = AllYearsCheck.Checked
            HistoricalScanSetupSettings.ScanAllMonths = AllMonthsCheck.Checked
            HistoricalScanSetupSettings.ScanForTS = StormCatTSCheck.Checked
            HistoricalScanSetupSettings.ScanForCat1 = StormCat1Check.Checked
            HistoricalScanSetupSettings.ScanForCat2 = StormCat2Check.Checked
            HistoricalScanSetupSettings.ScanForCat3 = StormCat3Check.Checked
            HistoricalScanSetupSettings.ScanForCat4 = StormCat4Check.Checked
            HistoricalScanSetupSettings.ScanForCat5 = StormCat5Check.Checked
            HistoricalScanSetupSettings.ReachedInTargetArea = InTargetAreaOption.Checked
            HistoricalScanSetupSettings.ReachedAnywhere = AnywhereOption.Checked
            HistoricalScanSetupSettings.DisplayLinesOnly = LinesOnlyOption.Checked
            HistoricalScanSetupSettings.Display6HrBoxes = LinesWithBoxesOption.Checked
            HistoricalScanSetupSettings.DisplayColorLines = ColorsCheck.Checked
            HistoricalScanSetupSettings.DisplayNameTags = StormNameCheck.Checked
        Else
            ' Once the form is hidden, its controls are no longer the source of truth, so only the
            ' plot flag is cleared.
            HistoricPlotOn = False
        End If

    End Sub
    ''' <summary>
    ''' Refills both year lists for DefaultBasin with the newest year first. First come the years
    ''' after the basin's track data, from last year back to the data's end; then the track-data
    ''' years down to the first. The window title names the basin.
    ''' </summary>
    Private Sub GetYearsListThisBasin()
        Dim tmpS As String = ""
        Dim tmpY As Int16
        Dim tmpHeader As String = ""

        'Get the current year to list
        tmpY = Year(Now())

        ' A basin with no case here leaves both years at their previous values and sets an empty
        ' title.
        Select Case DefaultBasin
            Case StormBasin.Atlantic 'Atlantic basin
                'Set historic scan range years to the period of data available for the chosen basin
                HistoricScanBasinFirstYear = 1851
                HistoricScanBasinLastYear = 2008
                tmpHeader = "Historical Track Scan Setup - Atlantic Basin"


            Case StormBasin.EastPac 'East Pac basin
                'Set historic scan range years to the period of data available for the chosen basin
                HistoricScanBasinFirstYear = 1949
                HistoricScanBasinLastYear = 1998
                tmpHeader = "Historical Track Scan Setup - East Pacific Basin"

        End Select


        'Change the scan years 
        Me.Text = tmpHeader
        'Load Scan By Year list
        ScanYearFromList.Items.Clear()
        ' For the Atlantic, the first loop adds last year down to 2009, then the second adds 2008
        ' down to 1851, so index 0 is always the newest entry.
        ScanYearToList.Items.Clear()
        For i As Short = tmpY - 1 To HistoricScanBasinLastYear + 1 Step -1
            tmpS = Str(i)
            ScanYearFromList.Items.Add(tmpS)
            ScanYearToList.Items.Add(tmpS)
        Next

        ' A first year of 0 means the basin has no track-file years to list.
        If HistoricScanBasinFirstYear Then
            For i As Short = HistoricScanBasinLastYear To HistoricScanBasinFirstYear Step -1
                tmpS = Str(i)
                ScanYearFromList.Items.Add(tmpS)
                ScanYearToList.Items.Add(tmpS)
            Next
        End If

        ' This selection fires the year list handlers, which clear All Years unless LoadingForm is
        ' set.
        ScanYearFromList.SelectedIndex = 0
        ScanYearToList.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Builds the plot arrays for DisplayTracks. A first pass sizes HistoricPlotIndex by checked
    ''' hits and HistoricPlotData by points. A second pass gives each hit its start slot and point
    ''' count. Decade track files and advisory files then fill HistoricPlotData in that same order,
    ''' which holds because the scan lists track hits by decade before advisory hits.
    ''' </summary>
    Private Sub ComputeHistoricScanIndex()
        Dim year1 As Int16
        Dim tmpS As String = ""
        Dim tmpFile As String = ""
        Dim tmpFileName As String = ""
        Dim locLine As String = ""
        Dim tmpInt1 As Short
        Dim i As Short
        Dim scanDirectory As String
        Dim plotCount As Int16
        Dim totalPlotLines As Int16
        Dim curHit As Int16
        Dim curHitPlot As Int16
        Dim curPlot As Int16
        Dim stmFile As Int16
        Dim lastStmYear As Int16
        Dim curLine As Int16
        Dim locRecNum As Int16
        Dim curRecNum As Int16


        Try


            ' The storm loaded when this method starts is remembered, because loading advisory
            ' files replaces it. It is reloaded at the end, and also on error.
            tmpS = CurrentFilePath

            curHit = ResultsList.Items.Count
            plotCount = 0
            ' A track-file line carries four 6-hourly fixes, so a hit with 10 lines needs 40
            ' points. An advisory hit (BeginLine -1) needs one point per record.
            For i = 0 To ResultsList.Items.Count - 1
                If ResultsList.GetItemChecked(i) Then
                    curHitPlot = curHitPlot + 1
                    If HistoricScanHit(i + 1).BeginLine = -1 Then
                        plotCount = plotCount + HistoricScanHit(i + 1).Lines
                    Else
                        plotCount = plotCount + HistoricScanHit(i + 1).Lines * 4
                    End If
                End If
            Next i
            HistoricScanSelectedHits = curHitPlot
            totalPlotLines = plotCount
            ' Both arrays are used from index 1; slot 0 is left empty.
            ReDim HistoricPlotIndex(curHitPlot)
            ReDim HistoricPlotData(plotCount)
            curPlot = 1
            curRecNum = 1
            curHitPlot = 0
            For i = 0 To ResultsList.Items.Count - 1
                If ResultsList.GetItemChecked(i) Then
                    curHitPlot = curHitPlot + 1

                    ' Each plot entry copies the hit, then replaces Lines with its point count and
                    ' BeginLine with its first slot in HistoricPlotData. Two hits of 40 and 12
                    ' points start at slots 1 and 41.
                    HistoricPlotIndex(curHitPlot) = HistoricScanHit(i + 1)

                    If HistoricScanHit(i + 1).BeginLine = -1 Then
                        HistoricPlotIndex(curHitPlot).Lines = HistoricScanHit(i + 1).Lines
                    Else
                        HistoricPlotIndex(curHitPlot).Lines = HistoricScanHit(i + 1).Lines * 4
                    End If

                    HistoricPlotIndex(curHitPlot).BeginLine = curPlot

                    curPlot = curPlot + HistoricPlotIndex(curHitPlot).Lines

                End If
            Next i

            ' Any basin other than East Pacific reads the Atlantic folder and track file name.
            Select Case DefaultBasin
                Case StormBasin.Atlantic
                    scanDirectory = Folders.STMFileDirectoryATL
                    tmpFileName = "atl.trk"
                Case StormBasin.EastPac
                    scanDirectory = Folders.STMFileDirectoryEPC
                    tmpFileName = "epc.trk"
                Case Else
                    scanDirectory = Folders.STMFileDirectoryATL
                    tmpFileName = "atl.trk"
            End Select

            ' The years become decade numbers: 1995 gives 199 and opens "1990satl.trk". The last
            ' decade is capped at 201, the 2010s file.
            year1 = Int(HistoricScanFirstYear / 10)
            lastStmYear = Int(HistoricScanLastYear / 10)
            If lastStmYear > 201 Then lastStmYear = 201

            ' A basin first year of 0 means there are no track files, so only advisory hits are
            ' read.
            If HistoricScanBasinFirstYear <> 0 Then
                For stmFile = year1 To lastStmYear
                    tmpFile = scanDirectory & "\" & LTrim(Str(stmFile)) & "0s" & tmpFileName
                    ' File number 1 is shared with ComputeHistoricalScan and the Catch block,
                    ' which closes it if reading fails partway.
                    FileOpen(1, tmpFile, OpenMode.Input)
                    curLine = 0
                    ' Hits are visited in list order, and curLine only moves forward. The checked
                    ' track hits of one decade must therefore appear in ascending BeginLine order,
                    ' as the scan adds them.
                    For i = 1 To curHit
                        If ResultsList.GetItemChecked(i - 1) Then
                            If Not HistoricScanHit(i).BeginLine = -1 Then
                                ' Integer division maps the storm year to its decade file: 1995 \
                                ' 10 = 199.
                                If HistoricScanHit(i).StormYear \ 10 = stmFile Then
                                    ' Lines are skipped until BeginLine - 1 have been read, so the
                                    ' next read is the hit's first data line.
                                    Do Until curLine = HistoricScanHit(i).BeginLine - 1
                                        locLine = LineInput(1)
                                        curLine = curLine + 1
                                    Loop
                                    For locRecNum = 1 To HistoricScanHit(i).Lines
                                        locLine = LineInput(1)
                                        curLine = curLine + 1
                                        locLine = UCase(Trim(locLine))

                                        ' Fix k of a line starts 17 characters after fix k-1. For
                                        ' k = 1, latitude is columns 30 to 32, longitude 33 to 36
                                        ' and wind 38 to 40. Latitude and longitude are stored in
                                        ' tenths.
                                        For tmpInt1 = 0 To 3
                                            HistoricPlotData(curRecNum).Lat = Val(Mid(locLine, 13 + 17 * tmpInt1, 3)) / 10
                                            HistoricPlotData(curRecNum).Lon = Val(Mid(locLine, 16 + 17 * tmpInt1, 4)) / 10
                                            HistoricPlotData(curRecNum).WindSpeed = Val(Mid(locLine, 21 + 17 * tmpInt1, 3))
                                            ' All four fixes take the line's own date field
                                            ' (columns 7 to 11).
                                            HistoricPlotData(curRecNum).MonthDate = Mid(locLine, 7, 5)
                                            ' Fix k is k*6 hours, zero-padded: 0, 1, 2 and 3 give
                                            ' "00", "06", "12" and "18".
                                            HistoricPlotData(curRecNum).TimeZ = Microsoft.VisualBasic.Right("00" & LTrim(Str(tmpInt1 * 6)), 2)

                                            curRecNum = curRecNum + 1
                                        Next tmpInt1
                                    Next locRecNum
                                End If
                            End If
                        End If
                    Next i

                    ' One decade file is closed before the next is opened under the same file
                    ' number.
                    FileClose(1)
                Next stmFile
            End If

            'Add in ATCF files
            For i = 0 To ResultsList.Items.Count - 1
                If ResultsList.GetItemChecked(i) Then
                    ' Advisory hits are appended after all track-file points, which matches the
                    ' slots assigned above only because the scan listed them after every track
                    ' hit.
                    If HistoricScanHit(i + 1).BeginLine = -1 Then

                        'Check atcf folders 
                        tmpFile = (scanDirectory & "\" & RTrim(HistoricScanHit(i + 1).RefFile) & ".stm")
                        ' GetAdvisoryData loads the storm into Advisory1 and
                        ' CurrentStormTotalRecords, which the copy loop reads one record per
                        ' point.
                        GetAdvisoryData(tmpFile)
                        For locRecNum = 1 To CurrentStormTotalRecords

                            HistoricPlotData(curRecNum).Lat = Advisory1(locRecNum).InitLat
                            HistoricPlotData(curRecNum).Lon = Advisory1(locRecNum).InitLon
                            HistoricPlotData(curRecNum).WindSpeed = Advisory1(locRecNum).InitMaxWind
                            HistoricPlotData(curRecNum).MonthDate = Microsoft.VisualBasic.Right("0" & LTrim(Str(Advisory1(locRecNum).AdvyMonth)), 2) & "/" & Microsoft.VisualBasic.Right("0" & LTrim(Str(Advisory1(locRecNum).AdvyDate)), 2)
                            HistoricPlotData(curRecNum).TimeZ = Microsoft.VisualBasic.Right("00" & LTrim(Str(Advisory1(locRecNum).AdvyTimeZ)), 2)
                            curRecNum = curRecNum + 1

                        Next locRecNum
                    End If
                End If
            Next i
            ' The storm that was current before the index was built is reloaded.
            GetAdvisoryData(tmpS)

        Catch ex As Exception
            ' On any failure, the open file is closed and the index is reduced to zero hits so
            ' drawing shows nothing. The earlier storm is reloaded, and a second failure there is
            ' ignored.
            FileClose(1)
            HistoricScanSelectedHits = 0
            ReDim HistoricPlotIndex(0)
            MsgBox("An error was encountered while building the historical track index" & CRLF(2) & "Error: " & ex.Message, MsgBoxStyle.Exclamation, "Error Computing Historical Scan")
            Try
                GetAdvisoryData(tmpS)
            Catch
            End Try
        End Try


        Ellaza.WaitCursorOff()


    End Sub

    ''' <summary>
    ''' Scans the basin's data for storms that match the dialog. Each decade track file is read
    ''' header by header; every storm in the year range is tested for month, peak category and the
    ''' target box, or matched by name alone. Advisory files for years after the track data are
    ''' tested the same way. Matches fill HistoricScanHit from index 1 and are listed, all checked.
    ''' </summary>
    Private Sub ComputeHistoricalScan()
        Dim stmFile As Int16
        Dim tmpFile As String = ""
        Dim tmpS As String = ""
        Dim curScanFile As String
        Dim filespec As String = ""
        Dim filePath As String = ""
        Dim fName As String = ""
        Dim fileFound As Boolean
        Dim locLine As String
        Dim locCat As Int16
        Dim monthOK As Boolean
        Dim skipStorm As Boolean
        Dim curScanArray As Int16
        Dim locMonth As Int16
        Dim i As Int16
        Dim recNum As Int16
        Dim tmpInt1 As Int16
        Dim locCat1 As Int16
        Dim curLat As Single
        Dim curLon As Single
        Dim targetAreaOK As Boolean
        Dim catOK As Boolean
        Dim maxCat As Int16
        Dim maxCatInArea As Int16
        Dim loopCount As Int16
        Dim startDate As Date
        Dim lon1(4) As Single
        Dim lat1(4) As Single
        Dim ErrorMessage As String = ""
        Dim stormNameVisited As Boolean
        Dim tmpStr As String = ""
        Dim tempStr As String = ""
        Dim locStormName As String = ""
        Dim locStormDate As String = ""
        Dim locStormYear As Int16
        Dim lastyr As Int16
        Dim tmpAdvyList As Int16
        Dim tmpHitCount As Int16
        Dim tmpCurLine As Int16
        Dim limitExceeded As Boolean
        Dim goingToHitBasin As Boolean
        Dim localLonSouthWest As Single
        Dim localLonNorthEast As Single
        Dim localLatSouthWest As Single
        Dim localLatNorthEast As Single
        Dim yearNum As Int16
        Dim scanHitCount As Int16
        ' A scan stops adding hits once it holds this many; the user is told to narrow the search.
        Dim maxScanHits As Integer = 300


        Try

            ' The storm that is loaded now is remembered so it can be restored after each year of
            ' advisory files.
            tmpFile = CurrentFilePath
            ' The box's corner longitudes are negated before the tests. A box with upper-left
            ' (-80, 30) and lower-right (-70, 20) tests latitude strictly between 20 and 30 and
            ' longitude strictly between 70 and 80.
            localLonNorthEast = -HistoricScanUprLeftPoint.Lon
            localLatNorthEast = HistoricScanUprLeftPoint.Lat

            localLonSouthWest = -HistoricScanLwrRightPoint.Lon
            localLatSouthWest = HistoricScanLwrRightPoint.Lat

            Select Case DefaultBasin
                Case StormBasin.Atlantic
                    curScanFile = Folders.STMFileDirectoryATL
                    filespec = "atl.trk"
                Case StormBasin.EastPac
                    curScanFile = Folders.STMFileDirectoryEPC
                    filespec = "epc.trk"
                Case Else
                    curScanFile = Folders.STMFileDirectoryATL
                    filespec = "atl.trk"
            End Select

            ' Scanning covers whole decades: years 1995 to 2003 open the 1990s and 2000s files,
            ' and the year test then drops the storms outside the range.
            stmFile = Int(HistoricScanFirstYear / 10)
            lastyr = Int(HistoricScanLastYear / 10)
            If lastyr > 201 Then lastyr = 201

            If HistoricScanBasinFirstYear <> 0 Then

                For stmFile = stmFile To lastyr

                    filePath = curScanFile & "\" & LTrim(Str(stmFile)) & "0s" & filespec

                    FileOpen(1, filePath, OpenMode.Input)
                    ' Counts the lines read so far in this file. A hit's BeginLine is stored in
                    ' this count so ComputeHistoricScanIndex can skip the same number of lines.
                    curScanArray = 0
                    Do

                        'Read first line(s)
                        locLine = LineInput(1)
                        ' A line reading END marks the end of the storm list in a decade file.
                        tmpStr = UCase(Trim(locLine))
                        If tmpStr = "END" Then Exit Do
                        curScanArray = curScanArray + 1
                        tmpCurLine = curScanArray

                        ' The header gives the year (columns 13 to 16), the number of data lines
                        ' (20 and 21), the name (36 to 45) and the start date (7 to 11).
                        locStormYear = Val(Mid(locLine, 13, 4))
                        tmpHitCount = Val(Mid(locLine, 20, 2))
                        locStormName = Mid(locLine, 36, 10)
                        locStormDate = Mid(locLine, 7, 5)

                        ' The per-storm flags are reset for each header. The area flag starts True
                        ' for an all-areas scan, and the peak categories start at -1, which means
                        ' no fix has been seen.
                        fileFound = False
                        catOK = False
                        monthOK = False
                        skipStorm = False
                        stormNameVisited = False
                        targetAreaOK = HistoricScanAllAreas
                        maxCat = -1
                        maxCatInArea = -1

                        'First check if year is OK for this storm
                        If locStormYear >= HistoricScanFirstYear And locStormYear <= HistoricScanLastYear Then
                            ' fileFound records whether the storm's year falls within the range.
                            fileFound = True
                        Else
                            ' A storm outside the year range is still read line by line, because
                            ' its data lines must be consumed to reach the next header.
                            skipStorm = True
                        End If

                        'Loop through the record for each update for this storm.  See if the type and time are OK for placement in the table
                        For recNum = 1 To tmpHitCount

                            locLine = LineInput(1)
                            curScanArray = curScanArray + 1

                            ' Only in-range storms are parsed. The month test is reassigned on
                            ' every data line, so the storm's last data line decides monthOK.
                            If skipStorm = False Then
                                locMonth = Val(Mid(locLine, 7, 2))
                                monthOK = locMonth >= HistoricScanFirstMonth And locMonth <= HistoricScanLastMonth
                                For tmpInt1 = 0 To 3
                                    ' The three-digit field at column 21 + 17k is the wind speed.
                                    ' StormCat turns it into the category index used by
                                    ' HistoricScanCats.
                                    locCat = Val(Mid(locLine, 21 + 17 * tmpInt1, 3))    'Computer storm category
                                    locCat1 = StormCat(locCat)

                                    ' maxCat is the storm's peak category over every fix, whether
                                    ' or not the fix lies inside the box.
                                    If locCat1 > maxCat Then maxCat = locCat1

                                    lat1(tmpInt1) = Val(Mid(locLine, 13 + 17 * tmpInt1, 3)) / 10
                                    lon1(tmpInt1) = Val(Mid(locLine, 16 + 17 * tmpInt1, 4)) / 10
                                    ' A fix strictly inside the box sets the area flag and raises
                                    ' the peak category reached inside the box. Points on an edge
                                    ' do not count.
                                    If (lat1(tmpInt1) < localLatNorthEast) And (lat1(tmpInt1) > localLatSouthWest) And (lon1(tmpInt1) < localLonNorthEast) And (lon1(tmpInt1) > localLonSouthWest) Then
                                        targetAreaOK = True
                                        If locCat1 > maxCatInArea Then maxCatInArea = locCat1
                                    End If
                                Next
                            End If
                        Next recNum


                        ' Each storm ends with one comment line after its data lines. It is
                        ' counted so later BeginLine values stay aligned.
                        curScanArray = curScanArray + 1
                        'Skip over the "comment" line.
                        tmpS = LineInput(1)


                        ' Only the peak category is tested: a storm that peaks at Cat 3 matches
                        ' only if the Cat 3 box is checked. "In target area" mode uses the peak
                        ' inside the box, and "anywhere" mode uses the overall peak.
                        If maxCat > -1 Then
                            If HistoricScanCatInTargetArea = False Then
                                If HistoricScanCats(maxCat) Then
                                    catOK = True
                                End If
                            End If
                        End If
                        If maxCatInArea > -1 Then
                            If HistoricScanCatInTargetArea Then
                                If HistoricScanCats(maxCatInArea) Then
                                    catOK = True
                                End If
                            End If
                        End If

                        ' A name search records any storm whose trimmed name matches, whatever its
                        ' year, month, area or category, within the decade files opened.
                        If HistoricScanStormName.Trim.Length > 0 Then
                            If Trim(UCase(locStormName)) = HistoricScanStormName Then
                                stormNameVisited = True
                                goingToHitBasin = True
                                scanHitCount = scanHitCount + 1
                                ' Lines is the count of data lines here; ComputeHistoricScanIndex
                                ' multiplies it by four fixes.
                                HistoricScanHit(scanHitCount).Lines = tmpHitCount
                                HistoricScanHit(scanHitCount).BeginLine = tmpCurLine + 1
                                HistoricScanHit(scanHitCount).StormName = locStormName
                                HistoricScanHit(scanHitCount).StormYear = locStormYear
                                HistoricScanHit(scanHitCount).StartDate = locStormDate
                                HistoricScanHit(scanHitCount).MaxCat = maxCat
                            End If


                        Else

                            'check storm for match of storm name, monthly match, cat match, year match
                            If targetAreaOK And catOK And monthOK And fileFound Then
                                goingToHitBasin = True
                                ' At the limit, the scan stops reading this file. FileClose runs
                                ' after the loop, and the flag also skips the remaining decades
                                ' and all advisory files.
                                If scanHitCount = maxScanHits Then
                                    tmpS = "The maximum of " & Str(maxScanHits) & " storm hits has been reached." & vbCr
                                    tmpS = tmpS & "Please narrow your search"
                                    MsgBox(tmpS)
                                    limitExceeded = True
                                    Exit Do
                                End If
                                scanHitCount = scanHitCount + 1
                                HistoricScanHit(scanHitCount).Lines = tmpHitCount
                                HistoricScanHit(scanHitCount).BeginLine = tmpCurLine + 1
                                HistoricScanHit(scanHitCount).StormName = locStormName
                                HistoricScanHit(scanHitCount).StormYear = locStormYear
                                HistoricScanHit(scanHitCount).StartDate = locStormDate
                                HistoricScanHit(scanHitCount).MaxCat = maxCat
                            End If
                        End If

                    Loop
                    FileClose(1)
                    If limitExceeded Then Exit For
                Next
            End If

            ' Advisory files cover the years after the basin's track data up to the current year,
            ' limited to the selected range.
            If Not limitExceeded Then
                'Add in ATCF files
                startDate = Now()
                tmpAdvyList = Year(startDate)

                For stmFile = HistoricScanBasinLastYear + 1 To tmpAdvyList

                    If stmFile < HistoricScanFirstYear Then Continue For
                    If stmFile > HistoricScanLastYear Then Continue For

                    yearNum = stmFile

                    ' Advisory files are matched by a name ending in the year, such as
                    ' "*2012.stm". West Pacific files use a "T??_" pattern instead.
                    filespec = "*" & LTrim(Str(yearNum)) & ".stm"

                    If DefaultBasin = StormBasin.WestPac Then filespec = "T??_" & LTrim(Str(yearNum)) & ".stm"

                    filePath = curScanFile & "\" & filespec

                    ' Dir with a pattern returns the first match; Dir() with no argument returns
                    ' the next. An empty string ends the list.
                    fName = Dir(filePath, FileAttribute.Normal)

                    Do While Not fName = ""

                        ErrorMessage = curScanFile & "\" & fName
                        tmpCurLine = tmpCurLine + 1

                        ' Loading each file replaces the current storm; its first record supplies
                        ' the year, name and start date.
                        GetAdvisoryData(ErrorMessage)
                        locStormYear = Advisory1(1).AdvyYear
                        locStormName = Advisory1(1).StormName
                        locStormDate = Microsoft.VisualBasic.Right("0" & LTrim(Str(Advisory1(1).AdvyMonth)), 2) & "/" & Microsoft.VisualBasic.Right("0" & LTrim(Str(Advisory1(1).AdvyDate)), 2)

                        fileFound = True
                        catOK = False
                        monthOK = False
                        skipStorm = False
                        stormNameVisited = False

                        ' Both branches reset the peak categories to -1; only the starting area
                        ' flag depends on whether all areas are scanned.
                        If HistoricScanAllAreas Then
                            targetAreaOK = True
                            maxCat = -1
                            maxCatInArea = -1
                        Else
                            targetAreaOK = False
                            maxCat = -1
                            maxCatInArea = -1
                        End If

                        ' Unlike the track files, any record in the month range sets monthOK here,
                        ' and every record is tested against the box.
                        For loopCount = 1 To CurrentStormTotalRecords
                            locMonth = Advisory1(loopCount).AdvyMonth

                            If locMonth >= HistoricScanFirstMonth And locMonth <= HistoricScanLastMonth Then
                                monthOK = True
                            End If
                            curLat = Advisory1(loopCount).InitLat
                            curLon = Advisory1(loopCount).InitLon
                            locCat = Advisory1(loopCount).InitMaxWind
                            locCat1 = StormCat(locCat)
                            If locCat1 > maxCat Then maxCat = locCat1


                            ' Records use the same strict box test as the track-file fixes.
                            If curLat < localLatNorthEast Then
                                If curLat > localLatSouthWest Then
                                    If curLon < localLonNorthEast Then
                                        If curLon > localLonSouthWest Then
                                            targetAreaOK = True
                                            If locCat1 > maxCatInArea Then maxCatInArea = locCat1
                                        End If
                                    End If
                                End If
                            End If
                        Next loopCount

                        ' Categories are tested on the peak, in the same way as for track-file
                        ' storms.
                        If maxCat > -1 Then
                            If HistoricScanCatInTargetArea = False Then
                                If HistoricScanCats(maxCat) Then
                                    catOK = True
                                End If
                            End If
                        End If
                        If maxCatInArea > -1 Then
                            If HistoricScanCatInTargetArea Then
                                If HistoricScanCats(maxCatInArea) Then catOK = True
                            End If
                        End If

                        If Not (HistoricScanStormName = "") Then
                            If Trim(UCase(locStormName)) = HistoricScanStormName Then
                                stormNameVisited = True
                                goingToHitBasin = True
                                scanHitCount = scanHitCount + 1
                                HistoricScanHit(scanHitCount).BeginLine = -1
                                HistoricScanHit(scanHitCount).Lines = CurrentStormTotalRecords
                                HistoricScanHit(scanHitCount).StormName = locStormName
                                HistoricScanHit(scanHitCount).StormYear = locStormYear
                                HistoricScanHit(scanHitCount).StartDate = locStormDate
                                HistoricScanHit(scanHitCount).MaxCat = maxCat
                                ' BeginLine -1 marks an advisory hit. RefFile keeps the file name
                                ' up to the first dot, so "AL012012.stm" gives "AL012012", and
                                ' ComputeHistoricScanIndex adds ".stm" to reopen it.
                                HistoricScanHit(scanHitCount).RefFile = Microsoft.VisualBasic.Left(fName, InStr(fName, ".") - 1)
                            End If
                        Else
                            If targetAreaOK And catOK And monthOK And fileFound Then
                                goingToHitBasin = True
                                ' At the limit, the hit is not added; the flag stops the year loop
                                ' once this year's files have been listed.
                                If scanHitCount = maxScanHits Then
                                    tmpS = "The maximum of " & Str(maxScanHits) & " storm hits has been reached. " & vbCr
                                    tmpS = tmpS & "Please narrow your search!"
                                    MsgBox(tmpS)
                                    limitExceeded = True
                                Else
                                    scanHitCount = scanHitCount + 1
                                    HistoricScanHit(scanHitCount).BeginLine = -1
                                    HistoricScanHit(scanHitCount).Lines = CurrentStormTotalRecords
                                    HistoricScanHit(scanHitCount).StormName = locStormName
                                    HistoricScanHit(scanHitCount).StormYear = locStormYear
                                    HistoricScanHit(scanHitCount).StartDate = locStormDate
                                    HistoricScanHit(scanHitCount).MaxCat = maxCat
                                    HistoricScanHit(scanHitCount).RefFile = Microsoft.VisualBasic.Left(fName, InStr(fName, ".") - 1)
                                End If
                            End If
                        End If
                        ' Dir() continues the listing begun by the patterned Dir call above.
                        fName = Dir()
                    Loop
                    ' The storm loaded before the scan is restored after each year's files.
                    GetAdvisoryData(tmpFile)
                    If limitExceeded Then Exit For
                Next
            End If

            ' LoadingScanItems is raised while the list is filled; ScanExecuteBtn only clears the
            ' list when this flag is False.
            LoadingScanItems = True

            For i = 1 To scanHitCount
                ' Items read as " 2005 08/23 NAME (cat 3)". Item i-1 matches HistoricScanHit(i),
                ' which ComputeHistoricScanIndex relies on.
                tempStr = Str(HistoricScanHit(i).StormYear) & " " & HistoricScanHit(i).StartDate
                tmpS = tempStr & " " & RTrim(HistoricScanHit(i).StormName) & " (cat " & Str(HistoricScanHit(i).MaxCat) & ")"
                ResultsList.Items.Add(tmpS)
            Next


            'Mark everything 
            For i = 0 To ResultsList.Items.Count - 1
                ' Every hit starts checked, so Display plots them all unless the user unchecks
                ' some.
                ResultsList.SetItemChecked(i, True)
            Next
            LoadingScanItems = False

            ' ScanExecuteBtn enables the Display button only when this total is above zero.
            HistoricScanTotalHits = scanHitCount

            ScanResultsLabel.Text = Str(scanHitCount)


        Catch ex As Exception
            ' On failure, the shared file number is closed and the error shown. Any hits found
            ' before the failure are not listed.
            FileClose(1)
            MsgBox("An error was encountered while computing the historical scan" & CRLF(2) & "Error: " & ex.Message, MsgBoxStyle.Exclamation, "Error Computing Historical Scan")
        End Try

        ' The wait cursor is turned off on both the normal and the error path.
        Ellaza.WaitCursorOff()

    End Sub

End Class
