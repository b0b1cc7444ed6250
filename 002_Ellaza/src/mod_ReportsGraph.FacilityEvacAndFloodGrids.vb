' Fills report grids and exports them. One routine walks the evacuation scenarios tied to
' facilities, applies the optional facility list filter, and writes one row per kept scenario with
' formatted times for mobilizing, completing evacuation, closing, hazard arrival and eye arrival.
' Another walks counties that have a flood outlook category and writes the category, date and
' jurisdiction. Both loaders write row 0 into a row the grid already holds and add rows only from
' the second kept item on. They then sort, and when AnalysisSortType is still 0 they choose a
' default order and store it back. The export writes the column titles and every row of a grid to
' a comma-delimited file, appending facility details found by name.
Imports Ellaza.A_PublicSubs

Partial Module mod_ReportsGraph

    ''' <summary>
    ''' Reads the shared EvacScenario, FacilityData, EdgeCoordsArray and forecast time tables, sets
    ''' ActiveReportTitle and may set AnalysisSortType. Any exception goes to TimedAlert, and the
    ''' grid keeps whatever was filled before the failure.
    ''' </summary>
    Private Sub LoadFacEvacEffectsIntoGrid(ByVal ThisGrid As System.Windows.Forms.DataGridView)
        Dim Row As Short
        Dim Col As Short
        Dim LineText As String = ""
        Dim Facility As Short
        ' Declared Object but only ever holds strings built from facility fields for the filter
        ' lookups below.
        Dim FacType As Object = ""
        Dim Dir As System.ComponentModel.ListSortDirection
        Dim Column As System.Windows.Forms.DataGridViewColumn
        Try

            ' Starts at -1 so the first kept scenario lands on row 0; after the loop Row + 1 is
            ' the count of filled rows.
            Row = -1
            Dim Scenario As Short
            Dim ResponseType As Short
            Dim OccupancyType As Short
            Dim StormStageCategory As Short
            Dim CurrHourDateSuffix As Short
            Dim CurrHourSuffixHour As Short
            Dim CurrHourSuffixDay As Short
            Dim CurrHourSuffixClock As Short
            Dim CloseDayHour As Short
            For Scenario = 0 To TotalEvacScenarios - 1
                ' In local-area mode, scenarios whose edge-coordinate county is not a default
                ' county produce no row.
                If EvacEffectsLocalAreas AndAlso EdgeCoordsArray(EvacScenario(Scenario).EdgeCoordsNumber).DefaultCounty = False Then
                    Continue For
                End If
                ' Only scenarios tied to a facility produce rows, and FacilityNumber indexes
                ' FacilityData for every later lookup in this pass.
                If EvacScenario(Scenario).Facility = False Then
                    Continue For
                Else
                    Facility = EvacScenario(Scenario).FacilityNumber
                    ' Each selected list is a slash-delimited string, and a value passes only if
                    ' "/value/" occurs in it. The slashes force a whole-entry match, so owner "A"
                    ' does not pass on "/AB/". Owner names may hold a slash, so the owner is
                    ' sought as FacilityFilterForm.HasEntry seeks it.
                    If FacilityFilter.ListSelectedOnly Then
                        ' The jurisdiction key is the trimmed state abbreviation, one space and
                        ' the trimmed county, so "/ST County/" must appear in
                        ' SelectedJurisdiction.
                        FacType = Trim$(FacilityData(Facility).StateAbbrev) + " " + Trim$(FacilityData(Facility).County)
                        If InStr(FacilityFilter.SelectedJurisdiction, "/" + FacType + "/") <= 0 Then
                            Continue For
                        End If
                        FacType = Trim$(FacilityData(Facility).OwnerUsageName)
                        If Not FacilityFilterForm.HasEntry(FacilityFilter.SelectedOwner, FacType) Then
                            Continue For
                        End If
                        FacType = Trim$(FacilityData(Facility).TypeAbbrev)
                        If InStr(FacilityFilter.SelectedFacilityType, "/" + FacType + "/") <= 0 Then
                            Continue For
                        End If
                        ' The hazard type is upper-cased before the lookup, so it is sought in
                        ' SelectedHazardType in its upper-case form.
                        FacType = UCase$(Trim$(FacilityData(Facility).HazardType))
                        If InStr(FacilityFilter.SelectedHazardType, "/" + FacType + "/") <= 0 Then
                            Continue For
                        End If
                    End If
                    ' Row 0 is written into a row the grid must already hold. Each later row is
                    ' added with one empty cell, and PutFacEvacOnGrid then fills its columns.
                    Row = Row + 1
                    If Row > 0 Then
                        ThisGrid.Rows.Add(New Object() {""})
                    End If

                    ' Response, Occupancy and SSCat are 1-based, and subtracting 1 gives array
                    ' indexes. Zero or negative values clamp to index 0, e.g. SSCat 3 gives index
                    ' 2 and SSCat 0 gives index 0.
                    ResponseType = EvacScenario(Scenario).Response - 1
                    If ResponseType < 0 Then ResponseType = 0
                    OccupancyType = EvacScenario(Scenario).Occupancy - 1
                    If OccupancyType < 0 Then OccupancyType = 0
                    StormStageCategory = EvacScenario(Scenario).SSCat - 1
                    If StormStageCategory < 0 Then StormStageCategory = 0


                    Col = 0 ' Evac Zone
                    LineText = " " & EvacScenario(Scenario).CountyName
                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)

                    Col = 1 ' Type 
                    LineText = EvacScenario(Scenario).ScenarioAbbrev
                    ' LCase$ makes the test case-insensitive, so "Flood" and "FLOOD" also show as
                    ' Surge.
                    If LCase$(LineText) = "flood" Then LineText = "Surge"
                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)


                    ' Col - 2 maps columns 2 to 10 onto cases 0 to 8: mobilize, complete
                    ' evacuation, close, hazards arrive, eye, jurisdiction, owner, type and zone
                    ' name.
                    For Col = 2 To 10 ' Dates and times
                        Select Case Col - 2
                            Case 0
                                ' Start Mobilization Day / Time
                                CurrHourSuffixHour = FacilityData(Facility).MobilizeHr
                                ' The figure in parentheses is the mobilization lead time for this
                                ' storm category, plus BufferHrs when UseEvacBuffer is set. It
                                ' does not move the date shown, which comes from MobilizeHr alone.
                                CloseDayHour = FacilityData(Facility).MobilizeTime(StormStageCategory)
                                If UseEvacBuffer Then
                                    CloseDayHour = CloseDayHour + EvacScenario(Scenario).BufferHrs
                                End If

                                ' Hour codes 1 to 72 index FcstHourDateTime. Codes 0 down to -71
                                ' index PrevHoursDateTime by absolute value, 73 means out of
                                ' range, and any other value leaves the cell unwritten. E.g. month
                                ' 9, day 3, hour 14 with figure 12 gives " 09/03 14", then the
                                ' first character of FcstHourSuffix(1), then " ( 12)", because
                                ' Str$ puts a space before a positive number.
                                If CurrHourSuffixHour > 0 And CurrHourSuffixHour < 73 Then
                                    CurrHourSuffixDay = Month(FcstHourDateTime(CurrHourSuffixHour))
                                    CurrHourDateSuffix = DateAndTime.Day(FcstHourDateTime(CurrHourSuffixHour))
                                    CurrHourSuffixClock = Hour(FcstHourDateTime(CurrHourSuffixHour))
                                    ' Right$("00" & ...) pads month, day and clock hour to two
                                    ' digits, and LTrim$ drops the sign space that Str$ adds.
                                    LineText = " " & Right$("00" & LTrim$(Str$(CurrHourSuffixDay)), 2) & "/" & Right$("00" & LTrim$(Str$(CurrHourDateSuffix)), 2)
                                    LineText = RTrim$(LineText) & " " & Right$("00" & LTrim$(Str$(CurrHourSuffixClock)), 2) & Left$(FcstHourSuffix(1), 1) & " (" & Str$(CloseDayHour) & ")"
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)

                                ElseIf CurrHourSuffixHour < 1 And CurrHourSuffixHour > -72 Then
                                    CurrHourSuffixDay = Month(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    CurrHourDateSuffix = DateAndTime.Day(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    CurrHourSuffixClock = Hour(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    LineText = " " & Right$("00" & LTrim$(Str$(CurrHourSuffixDay)), 2) & "/" & Right$("00" & LTrim$(Str$(CurrHourDateSuffix)), 2)
                                    ' The first character of PrevHoursSuffix(1) marks these cells
                                    ' as past times, in place of the forecast suffix.
                                    LineText = RTrim$(LineText) & " " & Right$("00" & LTrim$(Str$(CurrHourSuffixClock)), 2) & Left$(PrevHoursSuffix(1), 1) & " (" & Str$(CloseDayHour) & ")"
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)

                                ElseIf CurrHourSuffixHour = 73 Then
                                    ' Code 73 gets fixed wording instead of a date, and nothing is
                                    ' shown in parentheses.
                                    LineText = "not computed.."
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)
                                End If
                            Case 1
                                ' Complete Evacuation Day / Time
                                CurrHourSuffixHour = FacilityData(Facility).EvacuationHr
                                If CurrHourSuffixHour > 0 And CurrHourSuffixHour < 73 Then
                                    CurrHourSuffixDay = Month(FcstHourDateTime(CurrHourSuffixHour))
                                    CurrHourDateSuffix = DateAndTime.Day(FcstHourDateTime(CurrHourSuffixHour))
                                    CurrHourSuffixClock = Hour(FcstHourDateTime(CurrHourSuffixHour))
                                    LineText = " " & Right$("00" & LTrim$(Str$(CurrHourSuffixDay)), 2) & "/" & Right$("00" & LTrim$(Str$(CurrHourDateSuffix)), 2)
                                    ' The figure here is EvacTime, indexed by the clamped
                                    ' response, occupancy and storm-category indexes.
                                    LineText = RTrim$(LineText) & " " & Right$("00" & LTrim$(Str$(CurrHourSuffixClock)), 2) & Left$(FcstHourSuffix(1), 1) & " (" & Str$(FacilityData(Facility).EvacTime(ResponseType, OccupancyType, StormStageCategory)) & ")"
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)

                                ElseIf CurrHourSuffixHour < 1 And CurrHourSuffixHour > -72 Then
                                    CurrHourSuffixDay = Month(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    CurrHourDateSuffix = DateAndTime.Day(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    CurrHourSuffixClock = Hour(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    LineText = " " & Right$("00" & LTrim$(Str$(CurrHourSuffixDay)), 2) & "/" & Right$("00" & LTrim$(Str$(CurrHourDateSuffix)), 2)
                                    LineText = RTrim$(LineText) & " " & Right$("00" & LTrim$(Str$(CurrHourSuffixClock)), 2) & Left$(PrevHoursSuffix(1), 1) & " (" & Str$(FacilityData(Facility).EvacTime(ResponseType, OccupancyType, StormStageCategory)) & ")"
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)

                                ElseIf CurrHourSuffixHour = 73 Then
                                    ' For an out-of-range completion, AffectedType 1 gets the
                                    ' 34-knot wording and any other value gets the eye wording.
                                    ' The same split picks WindHr or FloodHr in the hazard column.
                                    If FacilityData(EvacScenario(Scenario).FacilityNumber).AffectedType = 1 Then
                                        LineText = "..until >34Kt is"
                                    Else
                                        LineText = "..until eye is"
                                    End If
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)
                                End If
                            Case 2
                                ' Close Facility Day / Time
                                CurrHourSuffixHour = FacilityData(Facility).CloseHr
                                If CurrHourSuffixHour > 0 And CurrHourSuffixHour < 73 Then
                                    CurrHourSuffixDay = Month(FcstHourDateTime(CurrHourSuffixHour))
                                    CurrHourDateSuffix = DateAndTime.Day(FcstHourDateTime(CurrHourSuffixHour))
                                    CurrHourSuffixClock = Hour(FcstHourDateTime(CurrHourSuffixHour))
                                    LineText = " " & Right$("00" & LTrim$(Str$(CurrHourSuffixDay)), 2) & "/" & Right$("00" & LTrim$(Str$(CurrHourDateSuffix)), 2)
                                    ' The close figure comes from CloseTime for the storm category
                                    ' only, unlike the completion figure.
                                    LineText = RTrim$(LineText) & " " & Right$("00" & LTrim$(Str$(CurrHourSuffixClock)), 2) & Left$(FcstHourSuffix(1), 1) & " (" & Str$(FacilityData(Facility).CloseTime(StormStageCategory)) & ")"
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)

                                ElseIf CurrHourSuffixHour < 1 And CurrHourSuffixHour > -72 Then
                                    CurrHourSuffixDay = Month(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    CurrHourDateSuffix = DateAndTime.Day(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    CurrHourSuffixClock = Hour(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    LineText = " " & Right$("00" & LTrim$(Str$(CurrHourSuffixDay)), 2) & "/" & Right$("00" & LTrim$(Str$(CurrHourDateSuffix)), 2)
                                    LineText = RTrim$(LineText) & " " & Right$("00" & LTrim$(Str$(CurrHourSuffixClock)), 2) & Left$(PrevHoursSuffix(1), 1) & " (" & Str$(FacilityData(Facility).CloseTime(StormStageCategory)) & ")"
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)

                                ElseIf CurrHourSuffixHour = 73 Then
                                    LineText = "..less than..."
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)
                                End If
                            Case 3
                                ' PreLandfall Hazards Reach Facility
                                If FacilityIncluded Then
                                    If FacilityData(EvacScenario(Scenario).FacilityNumber).AffectedType = 1 Then
                                        CurrHourSuffixHour = FacilityData(EvacScenario(Scenario).FacilityNumber).WindHr
                                    Else
                                        CurrHourSuffixHour = FacilityData(EvacScenario(Scenario).FacilityNumber).FloodHr
                                    End If
                                Else ' County
                                    CurrHourSuffixHour = EvacScenario(Scenario).ArriveHr34Kt
                                End If

                                If CurrHourSuffixHour > 0 And CurrHourSuffixHour < 73 Then
                                    CurrHourSuffixDay = Month(FcstHourDateTime(CurrHourSuffixHour))
                                    CurrHourDateSuffix = DateAndTime.Day(FcstHourDateTime(CurrHourSuffixHour))
                                    CurrHourSuffixClock = Hour(FcstHourDateTime(CurrHourSuffixHour))
                                    LineText = " " & Right$("00" & LTrim$(Str$(CurrHourSuffixDay)), 2) & "/" & Right$("00" & LTrim$(Str$(CurrHourDateSuffix)), 2)
                                    LineText = RTrim$(LineText) & " " & Right$("00" & LTrim$(Str$(CurrHourSuffixClock)), 2) & Left$(FcstHourSuffix(1), 1) & " (" & Str$(FacilityData(Facility).PreLandfallHazards(StormStageCategory)) & ")"
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)

                                ElseIf CurrHourSuffixHour < 1 And CurrHourSuffixHour > -72 Then
                                    CurrHourSuffixDay = Month(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    CurrHourDateSuffix = DateAndTime.Day(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    CurrHourSuffixClock = Hour(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    LineText = " " & Right$("00" & LTrim$(Str$(CurrHourSuffixDay)), 2) & "/" & Right$("00" & LTrim$(Str$(CurrHourDateSuffix)), 2)
                                    LineText = RTrim$(LineText) & " " & Right$("00" & LTrim$(Str$(CurrHourSuffixClock)), 2) & Left$(PrevHoursSuffix(1), 1) & " (" & Str$(FacilityData(Facility).PreLandfallHazards(StormStageCategory)) & ")"
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)

                                ElseIf CurrHourSuffixHour = 73 Then
                                    LineText = "..72 hrs away"
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)
                                End If
                            Case 4
                                ' Eye of Storm at Facility
                                CurrHourSuffixHour = FacilityData(Facility).ArriveHrEye
                                If CurrHourSuffixHour > 0 And CurrHourSuffixHour < 73 Then
                                    CurrHourSuffixDay = Month(FcstHourDateTime(CurrHourSuffixHour))
                                    CurrHourDateSuffix = DateAndTime.Day(FcstHourDateTime(CurrHourSuffixHour))
                                    CurrHourSuffixClock = Hour(FcstHourDateTime(CurrHourSuffixHour))
                                    LineText = " " & Right$("00" & LTrim$(Str$(CurrHourSuffixDay)), 2) & "/" & Right$("00" & LTrim$(Str$(CurrHourDateSuffix)), 2)
                                    ' The eye column shows only the date and time, with no figure
                                    ' in parentheses.
                                    LineText = RTrim$(LineText) & " " & Right$("00" & LTrim$(Str$(CurrHourSuffixClock)), 2) & Left$(FcstHourSuffix(1), 1)
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)

                                ElseIf CurrHourSuffixHour < 1 And CurrHourSuffixHour > -72 Then
                                    CurrHourSuffixDay = Month(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    CurrHourDateSuffix = DateAndTime.Day(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    CurrHourSuffixClock = Hour(PrevHoursDateTime(Math.Abs(CurrHourSuffixHour)))
                                    LineText = " " & Right$("00" & LTrim$(Str$(CurrHourSuffixDay)), 2) & "/" & Right$("00" & LTrim$(Str$(CurrHourDateSuffix)), 2)
                                    LineText = RTrim$(LineText) & " " & Right$("00" & LTrim$(Str$(CurrHourSuffixClock)), 2) & Left$(PrevHoursSuffix(1), 1)
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)

                                ElseIf CurrHourSuffixHour = 73 Then
                                    LineText = ">72 hrs "
                                    PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)
                                End If
                            Case 5
                                ' Columns 7 to 10 are plain text taken straight from the facility
                                ' and scenario records, with no hour decoding.
                                LineText = FacilityData(Facility).StateAbbrev
                                LineText = LineText + " " + FacilityData(Facility).County
                                PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)
                            Case 6
                                ' The grid shows Owner, while the list filter above tests
                                ' OwnerUsageName.
                                LineText = FacilityData(Facility).Owner
                                PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)
                            Case 7
                                LineText = FacilityData(Facility).TypeAbbrev
                                PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)
                            Case 8 ' print the evacuation zone name
                                ' Repeats the zone name from column 0, with the same leading
                                ' space.
                                LineText = " " + EvacScenario(Scenario).CountyName
                                PutFacEvacOnGrid(ThisGrid, Row, Col, LineText)

                        End Select
                    Next Col
                End If
            Next Scenario

            ' With no kept scenarios the grid is emptied, including the row that was already
            ' present. Otherwise only the first row's selection is cleared.
            If Row < 0 Then
                ThisGrid.Rows.Clear()
            Else
                ThisGrid.Rows(0).Selected = False
            End If

            ' Str$ adds a leading space, so three rows give CurrentReportName & " ( 3 Items)".
            ActiveReportTitle = CurrentReportName & " (" & Str$(Row + 1) & " Items)"
            Column = New System.Windows.Forms.DataGridViewColumn
            ' On a first load with no sort chosen, AnalysisSortType becomes 5 and the grid is
            ' sorted ascending on column 4, the close-facility column. Cells hold text, so the
            ' order follows the "MM/DD HH" strings.
            If AnalysisSortType = 0 Then
                AnalysisSortType = 5
                Column = ThisGrid.Columns(4)
                Dir = System.ComponentModel.ListSortDirection.Ascending
                ThisGrid.Sort(Column, Dir)
            End If

            ' Re-sorts on the grid's current sort column and direction, so an order the user
            ' picked carries over to the newly loaded rows.
            Column = ThisGrid.SortedColumn
            If ThisGrid.SortOrder = Windows.Forms.SortOrder.Ascending Then
                Dir = System.ComponentModel.ListSortDirection.Ascending
            Else
                Dir = System.ComponentModel.ListSortDirection.Descending
            End If
            ThisGrid.Sort(Column, Dir)
        Catch ex As Exception
            TimedAlert("There was an error generated in LoadFacEvacEffectsIntoGrid: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves a facility timing grid to a comma-delimited file that the user names: a line of
    ''' column titles, then one line per grid row. Each row gets the full name, owner usage name
    ''' and hazard type of its facility, found by the abbreviated name in the first column.
    ''' </summary>
    Public Sub WriteFacilitiesToFile(ByVal FacilityGrid As System.Windows.Forms.DataGridView, ByVal Facilities() As FacilityRecord)
        ' The dialog runs before the Try, so a cancel exits without opening any file.
        Dim SFD As New System.Windows.Forms.SaveFileDialog
        Dim LineItems As New List(Of Object)
        Dim FileNumber As Integer
        Dim FacilityName As String

        ' Suggests a file name in the export folder; the user may pick any name or type through
        ' the second filter.
        SFD.Filter = "Comma delimited (*.csv)|*.csv|All Files (*.*)|*.*"
        SFD.FileName = "Facility Timing Details.csv"
        SFD.InitialDirectory = Folders.DocumentExportFolder
        If SFD.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        Try
            ' FreeFile returns 1 or more, so the Finally check closes the file only when a number
            ' was obtained. If FreeFile itself fails, FileNumber stays 0.
            FileNumber = FreeFile()
            FileOpen(FileNumber, SFD.FileName, OpenMode.Output)
            ' Titles come from each column's Name, not its header text, followed by the three
            ' added titles.
            For Each Column As System.Windows.Forms.DataGridViewColumn In FacilityGrid.Columns
                LineItems.Add(Column.Name)
            Next
            LineItems.Add("Facility Name")
            LineItems.Add("Owner Usage")
            LineItems.Add("Hazard Type")
            ' WriteLine on a file number writes the items separated by commas, puts strings in
            ' quotes and ends the line.
            WriteLine(FileNumber, LineItems.ToArray)
            For Each Row As System.Windows.Forms.DataGridViewRow In FacilityGrid.Rows
                ' Skips the grid's placeholder row for new entries.
                If Row.IsNewRow Then Continue For
                LineItems.Clear()
                For Each Cell As System.Windows.Forms.DataGridViewCell In Row.Cells
                    ' Appending "" turns a Nothing cell value into an empty string before it is
                    ' trimmed.
                    LineItems.Add(Trim(CStr(Cell.Value & "")))
                Next
                FacilityName = Trim(CStr(Row.Cells(0).Value & ""))
                ' A linear search takes the first facility whose abbreviated name equals column 0
                ' exactly. If none matches, the line holds only the grid cells and has three fewer
                ' fields than the title line.
                For Each Facility As FacilityRecord In Facilities
                    If Facility.AbbrevFacilityName = FacilityName Then
                        LineItems.Add(Facility.FullFacilityName)
                        LineItems.Add(Facility.OwnerUsageName)
                        LineItems.Add(Facility.HazardType)
                        Exit For
                    End If
                Next
                WriteLine(FileNumber, LineItems.ToArray)
            Next
        Catch ex As Exception
            TimedAlert("There was an error generated in WriteFacilitiesToFile routine: " & ex.Message)
        Finally
            ' Closes the file whether the loop finishes or fails.
            If FileNumber > 0 Then FileClose(FileNumber)
        End Try
    End Sub


    ''' <summary>
    ''' Reads EdgeCoordsArray only up to NumCountiesWithWindsComputed. There is no error handler
    ''' here, so exceptions pass to the caller.
    ''' </summary>
    Private Sub LoadFloodIntoGrid(ByVal ThisGrid As System.Windows.Forms.DataGridView)
        Dim Row As Short
        Dim Col As Short
        Dim CurrHourInt As Long
        Dim county As Short
        Dim LineText As String = ""
        Dim Dir As System.ComponentModel.ListSortDirection
        Dim Column As System.Windows.Forms.DataGridViewColumn
        Dim curr0hr As Short

        ' Subroutine to search the EdgeCoords table and write Flood details to the report Grid.
        Row = -1
        For county = 0 To NumCountiesWithWindsComputed - 1
            Dim CountyOk As Boolean = False
            ' Counties with outlook category 0 or below get no row.
            If EdgeCoordsArray(county).FloodOutlookCat > 0 Then
                CountyOk = True
            End If

            If CountyOk Then
                ' In local-area mode only default counties are listed.
                If FloodLocalAreas Then
                    If EdgeCoordsArray(county).DefaultCounty = False Then Continue For
                End If
                Row = Row + 1 ' keeps track of how many rows were filled in
                ' Same row-0 rule as the facility grid: the first row must already exist, and
                ' later rows are added empty.
                If Row > 0 Then ThisGrid.Rows.Add(New Object() {""})
                Col = 0
                ' Pass 1 writes the category text and pass 2 writes the outlook date. curr0hr, set
                ' in pass 1, is reused in pass 2 and in the county-name call.
                For CurrHourInt = 1 To 2 ' category column, then date column
                    Select Case CurrHourInt
                        Case 1 'first column is category (it's even easier than doing it by text)
                            Select Case EdgeCoordsArray(county).FloodOutlookCat
                                Case 1
                                    LineText = "Significant Flooding Possible"
                                Case 2
                                    LineText = "Significant Flooding Likely"
                                Case 3
                                    LineText = "Significant Flooding Imminent or Occurring"
                            End Select
                            curr0hr = EdgeCoordsArray(county).FloodOutlookCat
                            ' PutFloodOnGrid receives the row, the numeric category and
                            ' CurrHourInt as the column selector.
                            PutFloodOnGrid(ThisGrid, Row, curr0hr, CurrHourInt, LineText)
                        Case 2 'second column is the date (easiest to not use text)
                            LineText = EdgeCoordsArray(county).FloodOutlookDate
                            PutFloodOnGrid(ThisGrid, Row, curr0hr, CurrHourInt, LineText)
                    End Select
                Next CurrHourInt

                ' CurrHourInt 0 selects the county-name column, filled with the state
                ' abbreviation, a space and the county name.
                CurrHourInt = 0
                LineText = State(EdgeCoordsArray(county).StateNumber).Abbrev
                LineText = LineText & " " & EdgeCoordsArray(county).CountyName
                PutFloodOnGrid(ThisGrid, Row, curr0hr, CurrHourInt, LineText)
            End If
        Next county


        ' Column 1 is the fallback sort column, and an unset AnalysisSortType becomes 6.
        Column = New System.Windows.Forms.DataGridViewColumn
        Column = ThisGrid.Columns(1)
        If AnalysisSortType = 0 Then AnalysisSortType = 6

        ' Only types 3 and 6 are handled. Any other value keeps column 1 and Dir's default,
        ' Ascending, which is the enum's zero value.
        Select Case AnalysisSortType
            Case 3  ' Alphabetical by County (Evacuation Zone) name
                Column = ThisGrid.Columns(0) ' (CountyNameColNum)
                Dir = System.ComponentModel.ListSortDirection.Ascending
            Case 6  ' Flood outlook category
                Column = ThisGrid.Columns(1)
                Dir = System.ComponentModel.ListSortDirection.Ascending
        End Select
        ThisGrid.Sort(Column, Dir)
    End Sub

End Module
