''' <summary>
''' Lets the user pick one displayed storm, rainfall or flood layer and writes it out as a shapefile
''' set, MIF/MID pair or GEN text file. Load lists the layers that the current display flags allow.
''' Picking a list entry runs ContinueGIS, which maps the entry text to a numeric GISExportFieldType
''' and a default file stem, asks for a path and calls WriteGISFile. WriteGISFile gathers the
''' coordinates for that type and passes them one ring, polygon or track at a time to WriteGISToFile
''' or to the point and line writers here. Those writers keep static counters between calls, so
''' successive calls add records to one file set, and a call with the closing flag fills in the
''' headers and resets the counters.
''' </summary>
Public Class GISFileForm
    ''' <summary>
    ''' Trimmed storm name from the first advisory record. It prefixes both the list labels and the
    ''' default export names, so Load sets it before ContinueGIS reads it.
    ''' </summary>
    Dim StmFileName As String
    ''' <summary>
    ''' Setting GISExportFieldType to 0 leaves no layer pending when the form closes.
    ''' </summary>
    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        GISExportFieldType = 0
        Close()
    End Sub
    ''' <summary>
    ''' Rebuilds the list from scratch on every load. ContinueGIS later matches each label by
    ''' substring. Rewording an entry, or adding one whose text holds another entry's key phrase,
    ''' changes which layer gets exported.
    ''' </summary>
    Private Sub GISFileForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim TextPrefix As String = ""
        Dim Storm_WindType As String = ""
        Dim WindMPH As Short
        Dim FwdMPH As Short

        ' Record 1 of Advisory1 supplies the name. A blank storm name yields labels that begin
        ' with " - ".
        StmFileName = Trim(Advisory1(1).StormName)
        GISFieldList.Items.Clear()
        ' Storm layers are listed only when a storm is displayed; the rainfall and flood entries
        ' at the end are added either way.
        If Not DisplayWithoutStorm Then
            TextPrefix = StmFileName & " - Forecasted storm track from displayed advisory (points & lines)"
            GISFieldList.Items.Add(TextPrefix)
            TextPrefix = StmFileName & " - Past storm track previous to displayed advisory (points & lines)"
            GISFieldList.Items.Add(TextPrefix)
            ' The wind-range entry needs MaxWind above 33 at the shown FcstHour. WriteGISFile then
            ' reads the edge rings for that same hour, so FcstHour must not change between listing
            ' and export.
            If MaxWind(FcstHour) > 33 Then
                TextPrefix = StmFileName & " - Wind ranges from hr " & LTrim(Str(FcstHour)) & " of current advisory (polygons)"
                GISFieldList.Items.Add(TextPrefix)
            End If
            ' The entry depends on the wanted-items flag, while WriteGISFile recomputes the swath
            ' itself when this entry is chosen.
            If AnalyzedStorm_WantedItems.WindSwath = True Then
                TextPrefix = StmFileName & " - Wind swath from current advisory (polygons)"
                GISFieldList.Items.Add(TextPrefix)
            End If
            If OtherDisplayedItems.MEOWs = True Then
                ' Both MEOW speeds are scaled by 1.1508 and rounded into Short for the label, so a
                ' wind of 100 shows as 115 and a forward speed of 10 shows as 12. ContinueGIS
                ' repeats the same arithmetic to build the file name.
                WindMPH = CurrentMEOWWindSpeed * 1.1508
                FwdMPH = CurrentMEOWFwdSpeed * 1.1508
                ' An area outside these three cases leaves Storm_WindType empty, so the label
                ' begins with " MEOW". ContinueGIS matches on "MEOW" in either case.
                Select Case CurrentMEOWArea
                    Case AreaOfMEOW.Northeast
                        Storm_WindType = "NorthEast"
                    Case AreaOfMEOW.Southeast
                        Storm_WindType = "SouthEast"
                    Case AreaOfMEOW.Gulf
                        Storm_WindType = "Gulf"
                End Select

                TextPrefix = Storm_WindType & " MEOW - " & WindMPH & " mph max wind, " & FwdMPH & " mph fwd speed (polygons)"
                GISFieldList.Items.Add(TextPrefix)
            End If
            ' Only one error-swath entry is offered, and the plus-winds flag takes precedence over
            ' the plain one. Both labels contain "error swath", which ContinueGIS maps to the
            ' single type 6.
            If AnalyzedStorm_WantedItems.ErrorSwathPlus34 = True Then
                TextPrefix = StmFileName & " - Average error swath plus winds from current advisory (polygons)"
                GISFieldList.Items.Add(TextPrefix)
            ElseIf AnalyzedStorm_WantedItems.ErrorSwath = True Then
                TextPrefix = StmFileName & " - Average error swath from current advisory (polygon)"
                GISFieldList.Items.Add(TextPrefix)
            End If
            ' The plain ellipse and the ellipse-plus-winds entries can both appear. Both labels
            ' contain "ellipse" and export through the same type 10 path.
            If AnalyzedStorm_WantedItems.ErrorEllipse = True Then
                TextPrefix = StmFileName & " - Average error ellipse from hour " & LTrim(Str(FcstHour)) & " of current advisory (polygon)"
                GISFieldList.Items.Add(TextPrefix)
            End If
            If AnalyzedStorm_WantedItems.ErrorEllipsePlus34 = True Then
                TextPrefix = StmFileName & " - Average error ellipse plus winds from hour " & LTrim(Str(FcstHour)) & " of current advisory (polygons)"
                GISFieldList.Items.Add(TextPrefix)
            End If
        End If
        ' QPFDayChosen is shared state. It is copied here from the active or archive selection,
        ' and ContinueGIS reads it again for the file name and WriteGISFile reads it to pick
        ' polygons. Load must therefore run before an export.
        QPFDayChosen = If(PlotIsForActives, ActiveQPFDayChosen, ArcQPFDayChosen)
        ' A day of 0 means no rainfall day is chosen, so no rainfall entry is listed.
        If QPFDayChosen > 0 Then
            TextPrefix = "HPC rainfall forecast - Day " & LTrim(Str(QPFDayChosen)) & " (polygons)"
            GISFieldList.Items.Add(TextPrefix)
        End If
        ' The flood entry exports every outlook polygon; there is no per-day choice as there is
        ' for rainfall.
        If FloodOutlookOn = True Then
            TextPrefix = "NWS river flood outlook (polygons)"
            GISFieldList.Items.Add(TextPrefix)
        End If
    End Sub


    ''' <summary>
    ''' Runs the same export path that a list selection triggers.
    ''' </summary>
    Private Sub ContinueButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ContinueGIS()
    End Sub
    ''' <summary>
    ''' Maps the selected label to an export type and a default file stem, then shows the save
    ''' dialog and writes the file. The tests run in a fixed order, the first substring hit wins,
    ''' and each hit jumps to DoSaveFile. A label that holds two keys therefore goes to the earlier
    ''' test.
    ''' </summary>
    Private Sub ContinueGIS()
        Dim TextPrefix As String = ""
        Dim ExportFilename As String = ""
        Dim GISFileName As String
        Dim FcstDir As String
        Dim length As Short
        Dim MidIndex As Short
        Dim SlashIndex As Short
        Dim RightOne As String
        Dim I As Short
        Dim WindMPH As Short
        Dim FwdMPH As Short
        Dim Msg As String = ""
        Dim FileExt As String = ""

        ' The wind-range stem ends with the forecast hour: Str(24) gives " 24", and LTrim turns
        ' the stem into the storm name plus "_windhr24".
        If InStr(GISFieldList.SelectedItem, "Wind ranges") Then
            TextPrefix = StmFileName & "_windhr" & LTrim(Str(FcstHour))
            GISExportFieldType = 4
            GoTo DoSaveFile
        End If
        If InStr(GISFieldList.SelectedItem, "error swath") Then
            TextPrefix = StmFileName & "_error"
            GISExportFieldType = 6
            GoTo DoSaveFile
        End If
        If InStr(GISFieldList.SelectedItem, "HPC") Then
            ' The rain stem carries only the day number, so day 2 gives "rainday2" whatever storm
            ' is shown.
            TextPrefix = "rainday" & LTrim(Str(QPFDayChosen))
            GISExportFieldType = 8
            GoTo DoSaveFile
        End If
        If InStr(GISFieldList.SelectedItem, "NWS") Then
            TextPrefix = "flood"
            GISExportFieldType = 9
            GoTo DoSaveFile
        End If
        ' This test follows the "Wind ranges" test, and the MEOW labels contain "wind" only in
        ' lower case.
        If InStr(GISFieldList.SelectedItem, "Wind swath") Then
            TextPrefix = StmFileName & "_windswath"
            GISExportFieldType = 5
            GoTo DoSaveFile
        End If

        ' The MEOW stem joins the two mph values with no separator: 115 and 12 give "mew11512".
        If InStr(GISFieldList.SelectedItem, "MEOW") Then
            WindMPH = CurrentMEOWWindSpeed * 1.1508
            FwdMPH = CurrentMEOWFwdSpeed * 1.1508
            TextPrefix = "mew" & LTrim(Str(WindMPH)) & LTrim(Str(FwdMPH))
            GISExportFieldType = 7
            GoTo DoSaveFile
        End If
        If InStr(GISFieldList.SelectedItem, "ellipse") Then
            ' Ellipse files reuse the "_error" stem with the hour appended, so hour 36 gives
            ' "_error36". This keeps them apart from the swath's plain "_error".
            TextPrefix = StmFileName & "_error" & LTrim(Str(FcstHour))
            GISExportFieldType = 10
            GoTo DoSaveFile
        End If
        ' The two track tests come last. The past-track label does not contain "Forecasted storm
        ' track", so the two tests never overlap.
        If InStr(GISFieldList.SelectedItem, "Forecasted storm track") Then
            TextPrefix = StmFileName & "_FcstPlot"
            GISExportFieldType = 1
            GoTo DoSaveFile
        End If
        If InStr(GISFieldList.SelectedItem, "Past storm track previous") Then
            TextPrefix = StmFileName & "_PastPlot"
            GISExportFieldType = 2
            GoTo DoSaveFile
        End If
        ' Reached only when no test matched, for example when there is no selected item. The type
        ' is reset so nothing is left pending.
        GISExportFieldType = 0
        Msg = "No field chosen for export.  Please try again."
        MsgBox(Msg)
        Exit Sub

DoSaveFile:

        ' The dialog opens in the folder saved in Folders.GISFileDirectory, which is updated after
        ' each write below.
        FcstDir = Folders.GISFileDirectory

        GISFileName = ""
        ExportFilename = ""
        Try

        Catch ex As Exception

        End Try


        Try
            With SaveFileDialog1
                .InitialDirectory = FcstDir
                .FileName = TextPrefix
                .Title = "Export Field(s) to GIS format.."
                ' Filter order sets FilterIndex: 1 is shapefile, 2 is MIF and 3 is GEN. The
                ' writers branch on the last four characters of the file name, so the extension in
                ' the final name decides the output format.
                .Filter = "ArcGIS shapefile format (*.shp)|*.shp|MapInfo data interchange format (*.mif)|*.mif|ArcInfo GEN format (*.gen)|*.gen"
                .OverwritePrompt = True
                .FilterIndex = 1
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If SaveFileDialog1.FileName <> "" Then
                        ' GetExtension returns the extension with its leading dot. Lower-casing it
                        ' means ".SHP" becomes ".shp", which is the form the writers compare
                        ' against.
                        FileExt = System.IO.Path.GetExtension(SaveFileDialog1.FileName).ToLower()
                        GISFileName = SaveFileDialog1.FileName
                        GISFileName = RTrim(GISFileName)
                        length = Len(GISFileName)
                        ' Each later dot overwrites MidIndex, so the loop keeps the position of
                        ' the last dot in the path. Everything from that dot on is replaced by
                        ' FileExt.
                        For I = 1 To length
                            RightOne = Mid(GISFileName, I, 1)
                            If RightOne = "." Then MidIndex = I
                        Next I
                        If MidIndex = 0 Then
                            GISFileName = GISFileName & "." & FileExt
                        Else
                            ' For "C:\gis\storm.SHP" the last dot is at position 13, so the first
                            ' 12 characters "C:\gis\storm" are joined with ".shp".
                            GISFileName = Microsoft.VisualBasic.Left(GISFileName, MidIndex - 1) & FileExt
                        End If
                        ' GISFileToWrite is the shared hand-off to WriteGISFile and the writers.
                        ' An empty value makes WriteGISFile return at once.
                        GISFileToWrite = GISFileName
                    Else
                        GISFileToWrite = ""
                    End If
                    ' WriteGISFile runs even when the name was blank; its own empty-name test
                    ' makes that call do nothing.
                    Call WriteGISFile()
                    ' Scans back from the end for the last backslash and saves the folder part as
                    ' the default for later exports. For "C:\gis\storm.shp" the backslash at
                    ' position 7 gives SlashIndex 6 and the folder "C:\gis". SlashIndex is tested
                    ' on every pass, so the first backslash found from the right decides.
                    For I = Len(SaveFileDialog1.FileName) To 1 Step -1
                        If Mid(SaveFileDialog1.FileName, I, 1) = "\" Then SlashIndex = I - 1
                        If SlashIndex > 1 Then
                            DefaultGISDirectory = Microsoft.VisualBasic.Left(SaveFileDialog1.FileName, SlashIndex)
                            Folders.GISFileDirectory = DefaultGISDirectory
                            GoTo DoneSavingFile
                        End If
                    Next I
                End If

DoneSavingFile:
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub GISFieldList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GISFieldList.MouseClick

    End Sub

    ''' <summary>
    ''' Any change of selection starts the export at once, with no separate confirm step. Cancelling
    ''' the dialog writes nothing and leaves the selection unchanged.
    ''' </summary>
    Private Sub GISFieldList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GISFieldList.SelectedIndexChanged
        Call ContinueGIS()
    End Sub
    ''' <summary>
    ''' Gathers coordinates for the current GISExportFieldType from the shared forecast, rainfall,
    ''' flood and MEOW arrays and writes them as one file set. Within each case the first write
    ''' starts the file and one later write passes a true closing flag. That closing write fills in
    ''' the headers and resets the writer's counters.
    ''' </summary>
    Private Sub WriteGISFile()
        Dim I As Short
        Dim N As Short
        Dim K As Short
        Dim J As Short
        Dim Hr As Short
        Dim Amount As Short
        Dim TextAttribute As String = ""
        Dim PolyChoice As String = ""
        Dim AppendedContent As Boolean
        Dim FirstOne As Boolean
        Dim WindPolyPoints As Short
        Dim pnts() As LatLon
        Dim TimeAMPM As String = ""
        Dim Reg As System.Drawing.Region
        Dim GISMEOWWriteLines As Boolean
        Dim GISMEOWWriteTag As String = ""
        Dim MEOWHour As Short
        Dim tmpDir As Short
        Dim tmpMEOW() As LatLon
        Dim CurrentStmDate As String = ""
        Dim PointAttributes() As GISAttributeArray
        Dim pnts2() As LatLon
        Dim NumPoints As Short

        ' Cancelled or blank saves stop here, before any shared region or swath is recomputed.
        If Trim(GISFileToWrite) = "" Then
            Exit Sub
        End If
        Select Case GISExportFieldType
            Case 4
                ' The 36 edge points for each threshold are copied from the 1-based WindEdge
                ' columns into 0-based pnts. The array has 37 slots, but only 36 are passed.
                ReDim pnts(36)
                For N = 0 To 35
                    pnts(N).Lat = WindEdge34Kt(FcstHour, N + 1).Lat
                    pnts(N).Lon = WindEdge34Kt(FcstHour, N + 1).Lon
                Next N
                ' Nested thresholds decide which ring closes the file. Below 50, only the first
                ' ring is written and it closes the file. From 50 to 63 the second ring is added
                ' and closes it. At 64 or more a third ring follows. A MaxWind of 55 therefore
                ' writes rings tagged 39 and 58, and the 58 ring closes the file.
                If MaxWind(FcstHour) < 50 Then
                    Call WriteGISToFile(pnts, 36, "39", False, True)
                Else
                    Call WriteGISToFile(pnts, 36, "39", False, False)
                    For N = 0 To 35
                        pnts(N).Lat = WindEdge50Kt(FcstHour, N + 1).Lat
                        pnts(N).Lon = WindEdge50Kt(FcstHour, N + 1).Lon
                    Next N
                    If MaxWind(FcstHour) < 64 Then
                        Call WriteGISToFile(pnts, 36, "58", False, True)
                    Else
                        Call WriteGISToFile(pnts, 36, "58", False, False)
                        For N = 0 To 35
                            pnts(N).Lat = WindEdge64Kt(FcstHour, N + 1).Lat
                            pnts(N).Lon = WindEdge64Kt(FcstHour, N + 1).Lon
                        Next N
                        Call WriteGISToFile(pnts, 36, "74", True, True)
                    End If
                End If

            Case 6

                ' DoAvgErrorPlus34Kt is a shared switch read by CreateAvgErrRegion. It is off for
                ' the plain region, set only around the plus-winds build and cleared again, so
                ' later builds elsewhere find it off.
                DoAvgErrorPlus34Kt = False
                CreateAvgErrRegion()
                ' The boundary trace is seeded at the hour-0 forecast position with the longitude
                ' negated. The outline is then read back from BoundaryArray, NumPoints entries
                ' long, with the longitude sign negated again.
                Dim X0 As Single = FcstLat(0)
                Dim Y0 As Single = -FcstLon(0)
                Reg = AverageErrorRegion
                GetBoundaryPoints(X0, Y0, Reg, NumPoints)
                ReDim pnts(NumPoints)
                For N = 0 To NumPoints - 1
                    pnts(N).Lat = BoundaryArray(N).Lat
                    pnts(N).Lon = -BoundaryArray(N).Lon
                Next N
                Call WriteGISToFile(pnts, NumPoints, "72", True, False)
                ' The plus-winds outline is added only when that item is on in the displayed
                ' flags. These are not the wanted flags that Load used to build the list.
                If AnalyzedStorm_DisplayedItems.ErrorSwathPlus34 = True Then
                    DoAvgErrorPlus34Kt = True
                    CreateAvgErrRegion()
                    DoAvgErrorPlus34Kt = False
                    X0 = FcstLat(0)
                    Y0 = -FcstLon(0)
                    Reg = AverageErrorPlus34KtRegion
                    GetBoundaryPoints(X0, Y0, Reg, NumPoints)
                    ReDim pnts(NumPoints)
                    For N = 0 To NumPoints - 1
                        pnts(N).Lat = BoundaryArray(N).Lat
                        pnts(N).Lon = -BoundaryArray(N).Lon
                    Next N
                    Call WriteGISToFile(pnts, NumPoints, "0", False, False)
                End If
                ' The extended region is seeded at the hour-72 position. It is always written last
                ' with the closing flag and tag "120", so a type 6 export holds two or three
                ' polygons.
                DoAvgErrorPlus34Kt = False
                Call CreateAvgErrEXTRegion()
                X0 = FcstLat(72)
                Y0 = -FcstLon(72)
                Reg = AverageErrorEXTRegion
                GetBoundaryPoints(X0, Y0, Reg, NumPoints)
                ReDim pnts(NumPoints)
                For N = 0 To NumPoints - 1
                    pnts(N).Lat = BoundaryArray(N).Lat
                    pnts(N).Lon = -BoundaryArray(N).Lon
                Next N
                Call WriteGISToFile(pnts, NumPoints, "120", True, True)

            Case 10
                ' CreateAvgErrRegion runs with the plus-winds switch off before AvgErrPlot is
                ' read.
                DoAvgErrorPlus34Kt = False
                CreateAvgErrRegion()
                ' AvgErrPlot ends at hour 72, so past it the 72-hour ellipse comes first.
                EllipseHr = Math.Min(FcstHour, 72)
                ' AvgErrPlot holds 36 points per hour in one flat array, so an hour's ellipse
                ' starts at hour × 36. Hour 48 reads entries 1728 to 1763.
                ReDim pnts(36)
                For N = 0 To 35
                    pnts(N).Lat = AvgErrPlot(EllipseHr * 36 + N).Lat
                    pnts(N).Lon = AvgErrPlot(EllipseHr * 36 + N).Lon
                Next N
                ' Past hour 72 the extended ellipse below finishes the file.
                Call WriteGISToFile(pnts, 36, "72", True, FcstHour <= 72)
                DoAvgErrorPlus34Kt = False
                ' The extended build runs even at hour 72 or earlier, where none of its output is
                ' written.
                Call CreateAvgErrEXTRegion()
                ' For hour 96, EllipseHr becomes 24, and entries 864 to 899 of AvgErrPlotEXT form
                ' the closing ellipse, which follows the hour-72 ellipse already written.
                If FcstHour > 72 Then
                    EllipseHr = FcstHour - 72
                    For N = 0 To 35
                        pnts(N).Lat = AvgErrPlotEXT(EllipseHr * 36 + N).Lat
                        pnts(N).Lon = AvgErrPlotEXT(EllipseHr * 36 + N).Lon
                    Next N
                    Call WriteGISToFile(pnts, 36, "120", False, True)
                    ' The map draws its ellipse at EllipseHr, so it goes back to the shown hour.
                    EllipseHr = FcstHour
                End If

            Case 8
                'HPC rain days
                For I = 0 To QPFPolygons - 1
                    ' Later matches overwrite J, so it ends as the index of the last polygon for
                    ' the chosen day. That polygon is the one given the closing flag.
                    If QPFDayNumber(I) = QPFDayChosen Then J = I
                Next I

                ' If no polygon belongs to the chosen day, every pass skips and nothing is
                ' written.
                For I = 0 To QPFPolygons - 1
                    If I > 0 Then
                        N = N + QPFPolyNumItems(I - 1)
                        AppendedContent = True
                    Else
                        N = 0
                        AppendedContent = False
                    End If
                    If QPFDayNumber(I) <> QPFDayChosen Then
                        GoTo SkipOneQPFPolygon
                    End If
                    Amount = QPFPolyNumItems(I)
                    ReDim pnts(Amount - 1)
                    For K = 0 To QPFPolyNumItems(I) - 1
                        pnts(K).Lat = QPFPolygonPoints(N + K).Lat
                        pnts(K).Lon = QPFPolygonPoints(N + K).Lon
                    Next K
                    ' FirstOne is never cleared. Because J is the last match, only the final
                    ' written polygon sees it true.
                    If I = J Then FirstOne = True
                    ' The tag is the rain amount × 100 as text, so 1.25 gives "125".
                    TextAttribute = LTrim(Str(Val(QPFPolyRainAmount(I) * 100)))
                    Call WriteGISToFile(pnts, Amount, TextAttribute, AppendedContent, FirstOne)
SkipOneQPFPolygon:
                Next I

            Case 9
                'NWS flood outlooks
                For I = 1 To NumOutlookPolygons
                    ' Flood data is 1-based. N starts at 1 for the first polygon and grows by each
                    ' earlier polygon's point count, so counts 10 and 6 put polygon 3 at entry 17.
                    If I > 1 Then
                        N = N + NumPointsInOutlookPolygon(I - 1)
                        AppendedContent = True
                    Else
                        N = 1
                        AppendedContent = False
                    End If
                    WindPolyPoints = NumPointsInOutlookPolygon(I)
                    ReDim pnts(WindPolyPoints - 1)
                    For J = 0 To WindPolyPoints - 1
                        pnts(J).Lat = FloodOutlookData(N + J).Lat
                        pnts(J).Lon = FloodOutlookData(N + J).Lon
                    Next J
                    ' The last polygon carries the closing flag. With no polygons the loop never
                    ' runs and nothing is written.
                    If I = NumOutlookPolygons Then FirstOne = True
                    ' Each polygon's outlook type number, as text, becomes its tag.
                    PolyChoice = LTrim(Str(FloodOutlookType(I)))
                    Call WriteGISToFile(pnts, WindPolyPoints, PolyChoice, AppendedContent, FirstOne)
                Next I

            Case 5
                ' The swath counts and GISWindSwath arrays are read only after
                ' ComputeForecastWindSwath has run.
                Call ComputeForecastWindSwath()
                Dim WindMax As Short = 0

                ' WindMax is the peak of MaxWind over hours 0 to 72, and it picks the band that
                ' closes the file. At 50 or less the 34-knot polygons close it. From 51 to 64 the
                ' 50-knot polygons close it. Above 64 the 64-knot polygons do.
                For K = 0 To 72
                    If MaxWind(K) > WindMax Then WindMax = MaxWind(K)
                Next K
                ' Bands are written in the order 34, 50, 64. Every polygon within a band gets the
                ' same closing flag, so with WindMax 60 the 34-knot polygons stay open and each
                ' 50-knot polygon is passed as closing.
                For I = 1 To 3
                    Select Case I
                        Case 1
                            WindPolyPoints = Num34KtPolygonsDone
                        Case 2
                            WindPolyPoints = Num50KtPolygonsDone
                        Case 3
                            WindPolyPoints = Num64KtPolygonsDone
                    End Select

                    For J = 1 To WindPolyPoints
                        Select Case I
                            Case 1
                                ' Each swath polygon J has its own point count. pnts gets one
                                ' spare slot, and longitudes are negated back as in the
                                ' error-swath case.
                                NumPoints = GISWindSwath34KtPoints(J)
                                ReDim pnts(NumPoints)
                                For N = 0 To NumPoints - 1
                                    pnts(N).Lat = GISWindSwath34Kt(J, N).Lat
                                    pnts(N).Lon = -GISWindSwath34Kt(J, N).Lon
                                Next N
                                If WindMax > 50 Then
                                    Call WriteGISToFile(pnts, NumPoints, "39", False, False)
                                Else
                                    Call WriteGISToFile(pnts, NumPoints, "39", False, True)
                                End If

                            Case 2
                                NumPoints = GISWindSwath50KtPoints(J)
                                ReDim pnts(NumPoints)
                                For N = 0 To NumPoints - 1
                                    pnts(N).Lat = GISWindSwath50Kt(J, N).Lat
                                    pnts(N).Lon = -GISWindSwath50Kt(J, N).Lon
                                Next N
                                If WindMax > 64 Then
                                    Call WriteGISToFile(pnts, NumPoints, "58", True, False)
                                Else
                                    Call WriteGISToFile(pnts, NumPoints, "58", True, True)
                                End If
                            Case 3
                                NumPoints = GISWindSwath64KtPoints(J)
                                ReDim pnts(NumPoints)
                                For N = 0 To NumPoints - 1
                                    pnts(N).Lat = GISWindSwath64Kt(J, N).Lat
                                    pnts(N).Lon = -GISWindSwath64Kt(J, N).Lon
                                Next N

                                Call WriteGISToFile(pnts, NumPoints, "74", True, True)

                        End Select
                    Next J
                Next I

            Case 7
                ' For each category 1 to 6, the points of the current area's MEOW that match both
                ' chosen speeds and that category are gathered into MEOWGIS in table order.
                Select Case CurrentMEOWArea
                    Case AreaOfMEOW.Northeast
                        ' MEOWGIS is sized to the area's largest group because one category's
                        ' points are gathered into it before being copied to an exact-size array.
                        ReDim MEOWGIS(MaxNEMEOWGroupItems)
                        For MEOWHour = 1 To 6
                            tmpDir = 0
                            For J = 0 To TotalNEMEOWItems - 1
                                If NEMEOWArray(J).MEOWWindSpeed = CurrentMEOWWindSpeed Then
                                    If NEMEOWArray(J).MEOWFwdSpeed = CurrentMEOWFwdSpeed Then
                                        If NEMEOWArray(J).MEOWCat = MEOWHour Then
                                            MEOWGIS(tmpDir).Lon = NEMEOWArray(J).Lon
                                            MEOWGIS(tmpDir).Lat = NEMEOWArray(J).Lat
                                            tmpDir += 1
                                        End If

                                    End If
                                End If
                            Next J
                            ' Categories with no matching points are skipped. Category 1 starts a
                            ' new file with append off and closing off. Later categories append
                            ' and close, unless the wind speed exceeds that category's threshold.
                            ' With CurrentMEOWWindSpeed 100, categories 2 and 3 stay open (100
                            ' exceeds 79 and 94), and category 4 closes because 100 is not above
                            ' 109.
                            If tmpDir > 0 Then
                                GISMEOWWriteLines = True
                                AppendedContent = True
                                Select Case MEOWHour
                                    Case 1
                                        GISMEOWWriteTag = "39"
                                        GISMEOWWriteLines = False
                                        AppendedContent = False
                                    Case 2
                                        GISMEOWWriteTag = "58"
                                        If CurrentMEOWWindSpeed > 79 Then GISMEOWWriteLines = False
                                    Case 3
                                        GISMEOWWriteTag = "74"
                                        If CurrentMEOWWindSpeed > 94 Then GISMEOWWriteLines = False
                                    Case 4
                                        GISMEOWWriteTag = "92"
                                        If CurrentMEOWWindSpeed > 109 Then GISMEOWWriteLines = False
                                    Case 5
                                        GISMEOWWriteTag = "109"
                                        If CurrentMEOWWindSpeed > 124 Then GISMEOWWriteLines = False
                                    Case 6
                                        GISMEOWWriteTag = "127"
                                End Select
                                ' tmpMEOW keeps one spare slot. Only tmpDir points are passed,
                                ' with the category's tag text 39 through 127.
                                ReDim tmpMEOW(tmpDir)
                                For K = 0 To tmpDir - 1
                                    tmpMEOW(K).Lat = MEOWGIS(K).Lat
                                    tmpMEOW(K).Lon = MEOWGIS(K).Lon
                                Next K
                                Call WriteGISToFile(tmpMEOW, tmpDir, GISMEOWWriteTag, AppendedContent, GISMEOWWriteLines)
                            End If
                        Next MEOWHour

                    ' Same gathering and tagging as the Northeast branch, using the Southeast
                    ' table and its size limit.
                    Case AreaOfMEOW.Southeast
                        ReDim MEOWGIS(MaxSEMEOWGroupItems)
                        For MEOWHour = 1 To 6
                            tmpDir = 0
                            For J = 0 To TotalSEMEOWItems - 1
                                If SEMEOWArray(J).MEOWWindSpeed = CurrentMEOWWindSpeed Then
                                    If SEMEOWArray(J).MEOWFwdSpeed = CurrentMEOWFwdSpeed Then
                                        If SEMEOWArray(J).MEOWCat = MEOWHour Then
                                            MEOWGIS(tmpDir).Lon = SEMEOWArray(J).Lon
                                            MEOWGIS(tmpDir).Lat = SEMEOWArray(J).Lat
                                            tmpDir += 1
                                        End If

                                    End If
                                End If
                            Next J
                            If tmpDir > 0 Then
                                GISMEOWWriteLines = True
                                AppendedContent = True
                                Select Case MEOWHour
                                    Case 1
                                        GISMEOWWriteTag = "39"
                                        GISMEOWWriteLines = False
                                        AppendedContent = False
                                    Case 2
                                        GISMEOWWriteTag = "58"
                                        If CurrentMEOWWindSpeed > 79 Then GISMEOWWriteLines = False
                                    Case 3
                                        GISMEOWWriteTag = "74"
                                        If CurrentMEOWWindSpeed > 94 Then GISMEOWWriteLines = False
                                    Case 4
                                        GISMEOWWriteTag = "92"
                                        If CurrentMEOWWindSpeed > 109 Then GISMEOWWriteLines = False
                                    Case 5
                                        GISMEOWWriteTag = "109"
                                        If CurrentMEOWWindSpeed > 124 Then GISMEOWWriteLines = False
                                    Case 6
                                        GISMEOWWriteTag = "127"
                                End Select
                                ReDim tmpMEOW(tmpDir)
                                For K = 0 To tmpDir - 1
                                    tmpMEOW(K).Lat = MEOWGIS(K).Lat
                                    tmpMEOW(K).Lon = MEOWGIS(K).Lon
                                Next K
                                Call WriteGISToFile(tmpMEOW, tmpDir, GISMEOWWriteTag, AppendedContent, GISMEOWWriteLines)
                            End If
                        Next MEOWHour
                    ' Same gathering and tagging again, using the Gulf table and its size limit.
                    Case AreaOfMEOW.Gulf
                        ReDim MEOWGIS(MaxGulfMEOWGroupItems)
                        For MEOWHour = 1 To 6
                            tmpDir = 0
                            For J = 0 To TotalGulfMEOWItems - 1
                                If GulfMEOWArray(J).MEOWWindSpeed = CurrentMEOWWindSpeed Then
                                    If GulfMEOWArray(J).MEOWFwdSpeed = CurrentMEOWFwdSpeed Then
                                        If GulfMEOWArray(J).MEOWCat = MEOWHour Then
                                            MEOWGIS(tmpDir).Lon = GulfMEOWArray(J).Lon
                                            MEOWGIS(tmpDir).Lat = GulfMEOWArray(J).Lat
                                            tmpDir += 1
                                        End If

                                    End If
                                End If
                            Next J
                            If tmpDir > 0 Then
                                GISMEOWWriteLines = True
                                AppendedContent = True
                                Select Case MEOWHour
                                    Case 1
                                        GISMEOWWriteTag = "39"
                                        GISMEOWWriteLines = False
                                        AppendedContent = False
                                    Case 2
                                        GISMEOWWriteTag = "58"
                                        If CurrentMEOWWindSpeed > 79 Then GISMEOWWriteLines = False
                                    Case 3
                                        GISMEOWWriteTag = "74"
                                        If CurrentMEOWWindSpeed > 94 Then GISMEOWWriteLines = False
                                    Case 4
                                        GISMEOWWriteTag = "92"
                                        If CurrentMEOWWindSpeed > 109 Then GISMEOWWriteLines = False
                                    Case 5
                                        GISMEOWWriteTag = "109"
                                        If CurrentMEOWWindSpeed > 124 Then GISMEOWWriteLines = False
                                    Case 6
                                        GISMEOWWriteTag = "127"
                                End Select
                                ReDim tmpMEOW(tmpDir)
                                For K = 0 To tmpDir - 1
                                    tmpMEOW(K).Lat = MEOWGIS(K).Lat
                                    tmpMEOW(K).Lon = MEOWGIS(K).Lon
                                Next K
                                Call WriteGISToFile(tmpMEOW, tmpDir, GISMEOWWriteTag, AppendedContent, GISMEOWWriteLines)
                            End If
                        Next MEOWHour
                End Select

            Case 1, 2
                'Track
                If GISExportFieldType = 2 Then
                    ' Past positions are taken from 1-based Advisory1 records 1 to
                    ' CurrentStormThisRecord and stored 0-based in pnts2, with one spare slot.
                    ReDim pnts2(CurrentStormThisRecord)
                    ReDim PointAttributes(CurrentStormThisRecord)
                    ' PastPositDTG must be filled for every record before the loop reads it.
                    Call ComputePastPositHours()
                    For I = 0 To CurrentStormThisRecord - 1
                        pnts2(I).Lat = Advisory1(I + 1).InitLat
                        pnts2(I).Lon = Advisory1(I + 1).InitLon
                        CurrentStmDate = Trim(PastPositDTG(I + 1))
                        ' A date-only string gains a midnight time so that the text before the
                        ' first colon always exists. The label is that text plus the AM/PM suffix:
                        ' a time of 3:00:00 PM ends the label in "3 PM", right-justified to 22
                        ' characters.
                        If InStr(CurrentStmDate, ":") = 0 Then CurrentStmDate = CurrentStmDate & " 12:00:00 AM"
                        TimeAMPM = Microsoft.VisualBasic.Right(CurrentStmDate, 2)
                        PointAttributes(I).Text = RSet(Microsoft.VisualBasic.Left(CurrentStmDate, InStr(CurrentStmDate, ":") - 1) & " " & TimeAMPM, 22)
                        ' The wind attribute is InitMaxWind × 1.15, rounded when the writers
                        ' convert it with CInt.
                        PointAttributes(I).Num = Advisory1(I + 1).InitMaxWind * 1.15
                    Next I
                    NumPoints = CurrentStormThisRecord
                    ' Both past writes pass the closing flag. The line writer's close clears
                    ' GISFileToWrite and GISExportFieldType, so the forecast writes that follow
                    ' find an empty file name and write nothing.
                    If GISExportFieldType = 2 Then
                        Call WriteGISPointsToFile(pnts2, NumPoints, PointAttributes, False, True)
                        Call WriteGISLinesToFile(pnts2, NumPoints, "0", False, True)
                    Else
                        Call WriteGISPointsToFile(pnts2, NumPoints, PointAttributes, False, False)
                        Call WriteGISLinesToFile(pnts2, NumPoints, "0", False, False)
                    End If

                End If
                ' Six or eight forecast points are planned. The count is cut at the first
                ' ForecastedHours entry whose MaxWind is 0: a zero at the fifth entry leaves 4
                ' points. A zero at the first entry still keeps 1, so the arrays below can be
                ' sized.
                If Has5DayFcst = True Then
                    NumPoints = 8
                Else
                    NumPoints = 6
                End If
                For Hr = 1 To NumPoints
                    If MaxWind(ForecastedHours(Hr)) = 0 Then
                        NumPoints = Hr - 1
                        If NumPoints = 0 Then NumPoints = 1
                        Exit For
                    End If
                Next Hr
                ReDim pnts2(NumPoints - 1)
                ReDim PointAttributes(NumPoints - 1)
                For Hr = 0 To NumPoints - 1

                    pnts2(Hr).Lat = FcstLat(ForecastedHours(Hr + 1))
                    pnts2(Hr).Lon = FcstLon(ForecastedHours(Hr + 1))

                    ' Forecast labels are built the same way as past labels, from FcstHourDateTime
                    ' at each listed hour.
                    CurrentStmDate = Trim(FcstHourDateTime(ForecastedHours(Hr + 1)))
                    If InStr(CurrentStmDate, ":") = 0 Then CurrentStmDate = CurrentStmDate & " 12:00:00 AM"
                    TimeAMPM = Microsoft.VisualBasic.Right(CurrentStmDate, 2)
                    PointAttributes(Hr).Text = RSet(Microsoft.VisualBasic.Left(CurrentStmDate, InStr(CurrentStmDate, ":") - 1) & " " & TimeAMPM, 22)
                    PointAttributes(Hr).Num = MaxWind(ForecastedHours(Hr + 1)) * 1.15
                Next Hr

                ' Points are written before lines because only the line writer's closing call
                ' clears the shared file name. The same positions are then written as one track
                ' tagged "120".
                Call WriteGISPointsToFile(pnts2, NumPoints, PointAttributes, False, True)

                Call WriteGISLinesToFile(pnts2, NumPoints, "120", False, True)


        End Select
    End Sub
    ''' <summary>
    ''' Writes one polyline record per call, adding to a file set named after GISFileToWrite with
    ''' "_l" before the extension. Static state carries the record number, byte positions and
    ''' combined extent between calls, so one file's calls must run in sequence and end with
    ''' GISFinished true. The passed GISAppend is overridden: the first call after a reset always
    ''' starts fresh, and every later call appends.
    ''' </summary>
    Private Sub WriteGISLinesToFile(ByVal PointsArray() As LatLon, ByVal PointsInArray As Integer, ByVal Tag As String, ByVal GISAppend As Boolean, ByVal GISFinished As Boolean)
        'GISFinished means that this update is the last one in the file
        'Number of calls since the file was started
        Static K As Integer
        'Number of records, incremented at end of routine
        Static RecordNumber As Long
        'Write (record) position within GIS file for each record
        Static ContentPosn As Long
        'Record lengths, added up as we go along
        Static VariableLengthRecBytes As Long
        'Write position within the index file
        Static Idx_ContentPosn As Long
        'Write position within the dbf file
        Static TextIndex As Long
        'Combined extent of all records written
        Static GISWestExtremity As Extent
        Dim ExportFilename As String = ""
        Dim RecMode As String = ""
        Dim IdxMode As String = ""
        Dim DesignString1 As String = ""
        Dim Shape As String = ""
        Dim FirstID As String = ""
        Dim TextAttribute As String = ""
        Dim TextualHour As String = ""
        Dim FieldType As String = ""
        Dim X_Origin As Short
        Dim I As Short
        Dim PointPosn As Long
        Dim XValue As Double
        Dim YValue As Double
        Dim XSingle As Single
        Dim X_Dist As Integer
        Dim Version As Integer
        Dim ShapeExtent As Extent
        Dim DBFRecords As Integer
        Dim M_Dist As Integer
        Dim M_Origin As Integer
        Dim IdxOffset As Integer
        Dim FileCode As Integer
        Dim IdxLength As Integer
        Dim ShapeVersion As Integer
        Dim Yr As Short
        Dim Mth As Short
        Dim Day As Short
        Dim RecLength As Integer
        Dim FieldLength As Integer
        Dim HeaderOffset As Integer
        Dim FieldSize As Integer
        Dim Units As Byte
        Dim ID_Length As Byte
        Dim CurrentDate As Date = Now()

        Try
            K = K + 1
            ' FilePut positions are 1-based. Position 101 lies just past the 100-byte headers of
            ' the main and index files. Position 66 is the first dbf record after a 65-byte
            ' header.
            If K = 1 Then
                GISAppend = False
                ContentPosn = 101
                RecordNumber = 1
                VariableLengthRecBytes = 0
                Idx_ContentPosn = 101
                TextIndex = 66
            Else
                GISAppend = True
            End If
            If GISFileToWrite <> "" Then
                ExportFilename = GISFileToWrite
                ' The last four characters are taken as the extension, so "C:\gis\storm.shp"
                ' yields "C:\gis\storm_l.shp" and its siblings "_l.shx", "_l.dbf", "_l.mid" and
                ' "_l.prj".
                X_Origin = Len(ExportFilename) - 4
                ExportFilename = Microsoft.VisualBasic.Left(GISFileToWrite, X_Origin) & "_l" & Microsoft.VisualBasic.Right(GISFileToWrite, 4)
                RecMode = Microsoft.VisualBasic.Left(GISFileToWrite, X_Origin) & "_l.shx"
                IdxMode = Microsoft.VisualBasic.Left(GISFileToWrite, X_Origin) & "_l.dbf"
                DesignString1 = Microsoft.VisualBasic.Left(GISFileToWrite, X_Origin) & "_l.mid"
                Shape = Microsoft.VisualBasic.Left(GISFileToWrite, X_Origin) & "_l.prj"
                Select Case Microsoft.VisualBasic.Right(ExportFilename, 4)
                    Case ".shp"
                        ' Earlier files with these names are deleted only on the first call,
                        ' because later calls write into the same files at computed positions.
                        If K = 1 Then
                            FirstID = Dir(ExportFilename, vbNormal)
                            If FirstID <> "" Then Kill(ExportFilename)
                            FirstID = Dir(RecMode, vbNormal)
                            If FirstID <> "" Then Kill(RecMode)
                            FirstID = Dir(IdxMode, vbNormal)
                            If FirstID <> "" Then Kill(IdxMode)
                        End If
                        ' File numbers 1, 2 and 3 are the main, index and dbf files. All three are
                        ' reopened in binary mode on each call and closed together further down.
                        FileOpen(1, ExportFilename, OpenMode.Binary)
                        FileOpen(2, RecMode, OpenMode.Binary)
                        FileOpen(3, IdxMode, OpenMode.Binary)
                        ' Point coordinates start 56 bytes into the record. Before them come 8
                        ' bytes of record header, then the shape type, the bounding box, the part
                        ' count, the point count and one part start index. Each point takes 16
                        ' bytes, x then y.
                        For I = 0 To PointsInArray - 1
                            PointPosn = ContentPosn + 56 + (16 * I)
                            XValue = PointsArray(I).Lon
                            ' Longitudes above 180 are wrapped by subtracting 360, then negated
                            ' and rounded to two decimals. A longitude of 80 is written as -80.00,
                            ' and 190 is written as 170.00.
                            If XValue > 180 Then XValue = XValue - 360
                            XValue = CDbl(Format(-XValue, "###.00"))
                            YValue = CDbl(Format(PointsArray(I).Lat, "##.00"))
                            FilePut(1, XValue, PointPosn)
                            FilePut(1, YValue, PointPosn + 8)
                        Next I
                        FilePut(1, Swap_32(CInt(RecordNumber)), ContentPosn)
                        ' Content length counts 16-bit words: 24 for the fixed fields plus 8 per
                        ' point. A 36-point ring gives 312 words, or 624 bytes.
                        X_Dist = 24 + (PointsInArray * 8)
                        FilePut(1, Swap_32(X_Dist), ContentPosn + 4)
                        Version = 3
                        FilePut(1, Version, ContentPosn + 8)
                        ' The record's box comes from GetExtent over indexes 0 to PointsInArray -
                        ' 1. It then gets the same wrap, sign flip and rounding as the points.
                        ShapeExtent = GetExtent(PointsArray, PointsInArray - 1)
                        XValue = ShapeExtent.Left
                        If XValue > 180 Then XValue = XValue - 360
                        XValue = CDbl(Format(-XValue, "###.00"))
                        FilePut(1, XValue, ContentPosn + 12)
                        YValue = CDbl(Format(ShapeExtent.Bottom, "##.00"))
                        FilePut(1, YValue, ContentPosn + 20)
                        XValue = ShapeExtent.Right
                        If XValue > 180 Then XValue = XValue - 360
                        XValue = CDbl(Format(-XValue, "###.00"))
                        FilePut(1, XValue, ContentPosn + 28)
                        YValue = CDbl(Format(ShapeExtent.Top, "##.00"))
                        FilePut(1, YValue, ContentPosn + 36)
                        ' DBFRecords goes into the part-count field, so every record holds a
                        ' single part that starts at point 0 and spans all points.
                        DBFRecords = 1
                        FilePut(1, DBFRecords, ContentPosn + 44)
                        M_Dist = PointsInArray
                        'put number of points in file
                        FilePut(1, M_Dist, ContentPosn + 48)
                        M_Origin = 0
                        'put origin in file
                        FilePut(1, M_Origin, ContentPosn + 52)
                        ' The index stores each record's offset in 16-bit words from the start of
                        ' the file. The first record, at position 101, gives (101 - 1) / 2 = 50.
                        IdxOffset = CInt((ContentPosn - 1) / 2)
                        FilePut(2, Swap_32(IdxOffset), Idx_ContentPosn)
                        FilePut(2, Swap_32(X_Dist), Idx_ContentPosn + 4)
                        ' Each dbf record is the tag, right-justified to 12 characters at
                        ' TextIndex.
                        TextAttribute = RSet(Trim(Tag), 12)
                        FilePut(3, TextAttribute, TextIndex)
                        ' The next record begins right after the last point, 8 header bytes plus
                        ' the content bytes further on: 632 bytes for a 36-point ring.
                        ' VariableLengthRecBytes sums words, 4 per header plus the content.
                        ContentPosn = PointPosn + 16
                        RecordNumber = RecordNumber + 1
                        VariableLengthRecBytes = VariableLengthRecBytes + (X_Dist + 4)
                        If K = 1 Then
                            GISWestExtremity.Left = ShapeExtent.Left
                            GISWestExtremity.Bottom = ShapeExtent.Bottom
                            GISWestExtremity.Right = ShapeExtent.Right
                            GISWestExtremity.Top = ShapeExtent.Top
                        Else
                            ' The combined extent keeps the larger Left and Top and the smaller
                            ' Bottom and Right of the values seen, all taken before the sign flip.
                            If ShapeExtent.Left > GISWestExtremity.Left Then GISWestExtremity.Left = ShapeExtent.Left
                            If ShapeExtent.Bottom < GISWestExtremity.Bottom Then GISWestExtremity.Bottom = ShapeExtent.Bottom
                            If ShapeExtent.Right < GISWestExtremity.Right Then GISWestExtremity.Right = ShapeExtent.Right
                            If ShapeExtent.Top > GISWestExtremity.Top Then GISWestExtremity.Top = ShapeExtent.Top
                        End If
                        Idx_ContentPosn = Idx_ContentPosn + 8
                        TextIndex = TextIndex + 12

                        ' The closing call fills both 100-byte headers. It writes file code 9994
                        ' at position 1, the total length in words at 25 (all records plus 50 for
                        ' the header), version 1000, the shape type and the combined box. The
                        ' index length is 4 words per record plus 50.
                        If GISFinished = True Then
                            FileCode = 9994
                            FilePut(1, Swap_32(FileCode), 1)
                            FilePut(2, Swap_32(FileCode), 1)
                            VariableLengthRecBytes = VariableLengthRecBytes + 50
                            FilePut(1, Swap_32(CInt(VariableLengthRecBytes)), 25)
                            IdxLength = ((RecordNumber - 1) * 4) + 50
                            FilePut(2, Swap_32(IdxLength), 25)
                            ShapeVersion = 1000  ' shape record version number
                            FilePut(1, ShapeVersion, 29)
                            FilePut(2, ShapeVersion, 29)
                            FilePut(1, Version, 33)
                            FilePut(2, Version, 33)
                            XValue = GISWestExtremity.Left
                            If XValue > 180 Then XValue = XValue - 360
                            XValue = CDbl(Format(-XValue, "###.00"))
                            FilePut(1, XValue, 37)
                            FilePut(2, XValue, 37)
                            YValue = CDbl(Format(GISWestExtremity.Bottom, "##.00"))
                            FilePut(1, YValue, 45)
                            FilePut(2, YValue, 45)
                            XValue = GISWestExtremity.Right
                            If XValue > 180 Then XValue = XValue - 360
                            XValue = CDbl(Format(-XValue, "###.00"))
                            FilePut(1, XValue, 53)
                            FilePut(2, XValue, 53)
                            YValue = CDbl(Format(GISWestExtremity.Top, "##.00"))
                            FilePut(1, YValue, 61)
                            FilePut(2, YValue, 61)
                            ShapeVersion = 3
                            ' The dbf header is built from overlapping puts. Each put writes its
                            ' whole integer type, and the next put overwrites the upper bytes of
                            ' the one before. Only the low bytes of year, month and day survive,
                            ' and the record count at 5 keeps 4 bytes before the put at 9 covers
                            ' the rest.
                            FilePut(3, ShapeVersion, 1)
                            'fwrite 3 integers, yy,mm,dd   at 2,3,4
                            Yr = Val(Format(CurrentDate, "yyyy")) - 1900
                            FilePut(3, Yr, 2)
                            Mth = Val(Format(CurrentDate, "MM"))
                            FilePut(3, Mth, 3)
                            Day = Val(Format(CurrentDate, "dd"))
                            FilePut(3, Day, 4)
                            ' RecordNumber has already been advanced past the last record, so the
                            ' count is RecordNumber - 1.
                            FilePut(3, RecordNumber - 1, 5)

                            ' Sixty-five bytes is the dbf header size: 32 bytes of header, one
                            ' 32-byte field descriptor and a terminator byte. Records therefore
                            ' start at position 66, where TextIndex began.
                            RecLength = 65
                            FilePut(3, RecLength, &H9)

                            'fput 1 integer at 11 and 12
                            'last field length (12)
                            FieldLength = 12
                            FilePut(3, FieldLength, &HB)

                            ' at 1e is the starting offset for "field descriptor array" (decimal 30)
                            HeaderOffset = 87
                            FilePut(3, HeaderOffset, &H1E)

                            'at 21 is the start of the name of field #1 (decimal 33)
                            TextualHour = "ID"   'ID name
                            FilePut(3, TextualHour, &H21)

                            'at x2c is the character # (N) of the alphanumeric string = decimal 44
                            FieldType = "N"  'create N entry
                            FilePut(3, FieldType, &H2C)

                            ' at x31 is the length of the first field (decimal 49)-11 bytes long
                            FieldSize = 11
                            FilePut(3, FieldSize, &H31)

                            ' at 41 always place 0D (decimal 65)
                            Units = 13
                            FilePut(3, Units, &H41)

                            ' at x42 put the header length byte (decimal 66), build of 0-13 bytes
                            'long for the shape record
                            ID_Length = 26
                            ' This byte lands just past the last 12-byte record: with 3 records it
                            ' goes at 66 + 36 = 102.
                            FilePut(3, ID_Length, &H42 + ((RecordNumber - 1) * 12))

                        End If
                        ' FileClose with no argument closes every file number opened with
                        ' FileOpen.
                        FileClose()
                        ' A projection file chosen by DefaultBasin is copied next to the shapefile
                        ' on every call.
                        Select Case DefaultBasin
                            Case 0, StormBasin.Atlantic
                                ExportFilename = Folders.HurrevacAppDataDirectory & "\NHC.prj"
                            Case StormBasin.EastPac
                                ExportFilename = Folders.HurrevacAppDataDirectory & "\NHC.prj"
                            Case StormBasin.CentPac
                                ExportFilename = Folders.HurrevacAppDataDirectory & "\CPHC.prj"
                            Case StormBasin.WestPac
                                ExportFilename = Folders.HurrevacAppDataDirectory & "\JTWC.prj"
                            Case StormBasin.SouthPac
                                ExportFilename = Folders.HurrevacAppDataDirectory & "\JTWC.prj"
                        End Select
                        FileCopy(ExportFilename, Shape)
                    Case ".mif"
                        ' The MIF header is written only on a fresh start. Each call then adds one
                        ' "Pline" with its points to the .mif and one tag line to the .mid, so the
                        ' nth .mid row describes the nth polyline.
                        If GISAppend = True Then
                            FileOpen(1, ExportFilename, OpenMode.Append)
                            FileOpen(2, DesignString1, OpenMode.Append)

                        Else
                            FileOpen(1, ExportFilename, OpenMode.Output)
                            FileOpen(2, DesignString1, OpenMode.Output)

                            PrintLine(1, "version 700")
                            PrintLine(1, "Charset ""WindowsLatin1""")
                            PrintLine(1, "Delimiter "",""")
                            PrintLine(1, "CoordSys Earth Projection 1, 0")

                            PrintLine(1, "Columns 1")
                            PrintLine(1, "  " & "Id Decimal(11, 0)")

                            PrintLine(1, "Data")

                        End If


                        PrintLine(1, "Pline " & PointsInArray)
                        For I = 0 To PointsInArray - 1
                            XSingle = PointsArray(I).Lon
                            If XSingle > 180 Then XSingle = XSingle - 360
                            ' MIF coordinates get the same wrap, sign flip and two-decimal format
                            ' as the shapefile, written as text "x y".
                            PrintLine(1, Format(-XSingle, "###.00") & " " & Format(PointsArray(I).Lat, "##.00"))

                        Next I
                        PrintLine(2, Tag)
                        FileClose()
                    Case ".gen"
                        If GISAppend = True Then
                            FileOpen(1, ExportFilename, OpenMode.Append)
                        Else
                            FileOpen(1, ExportFilename, OpenMode.Output)
                        End If
                        ' A GEN record is the tag line, one "x,y" line per point and an "END". The
                        ' closing call adds a second "END" to finish the file.
                        PrintLine(1, Tag)
                        For I = 0 To PointsInArray - 1
                            XSingle = PointsArray(I).Lon
                            If XSingle > 180 Then XSingle = XSingle - 360
                            PrintLine(1, Format(-XSingle, "###.00") & "," & Format(PointsArray(I).Lat, "##.00"))
                        Next I

                        PrintLine(1, "END")
                        If GISFinished = True Then
                            PrintLine(1, "END")
                            FileClose()

                        Else
                            FileClose()
                        End If



                End Select

            End If

            ' Only this writer clears the shared file name and export type on closing, which ends
            ' the export for any writer call made afterwards.
            If GISFinished = True Then
                GISExportFieldType = 0
                GISFileToWrite = ""
                K = 0
            End If

        Catch ex As Exception
            ' An exception closes all open file numbers and ends the export, as a finished one does.
            FileClose()
            GISExportFieldType = 0
            GISFileToWrite = ""
            K = 0
            TimedAlert("There was an error generated in WriteGISLinesToFile: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Writes each point of the array as a separate point record, adding to a "_p" file set. It
    ''' uses the same static-state scheme as the line writer, and each dbf record holds a
    ''' 22-character date text and a 4-character wind value. On closing it resets only its own
    ''' counter and leaves GISFileToWrite set, so a line write can follow for the same base name.
    ''' </summary>
    Private Sub WriteGISPointsToFile(ByVal PointsArray() As LatLon, ByVal PointsInArray As Integer, ByVal AttributeArray() As GISAttributeArray, ByVal GISAppend As Boolean, ByVal GISFinished As Boolean)
        'GISFinished means that this update is the last one in the file
        'Number of calls since the file was started
        Static Counting As Integer
        'Number of records, incremented at end of routine
        Static RecordNumber As Long
        'Write (record) position within GIS file for each record
        Static ContentPosn As Long
        'Record lengths, added up as we go along
        Static VariableLengthRecBytes As Long
        'Write position within the index file
        Static Idx_ContentPosn As Long
        'Write position within the dbf file
        Static TextIndex As Long
        'Combined extent of all records written
        Static GISWestExtremity As Extent
        Dim ExportFilename As String = ""
        Dim RecMode As String = ""
        Dim IdxMode As String = ""
        Dim DesignString1 As String = ""
        Dim Shape As String = ""
        Dim FirstID As String = ""
        Dim TextAttribute As String = ""
        Dim TempText As String = ""
        Dim TextualHour As String = ""
        Dim FieldType As String = ""
        Dim X_Origin As Short
        Dim I As Short
        Dim PointPosn As Long
        Dim XValue As Double
        Dim YValue As Double
        Dim XSingle As Single
        Dim X_Dist As Integer
        Dim Version As Integer
        Dim ShapeExtent As Extent
        Dim IdxOffset As Integer
        Dim FileCode As Integer
        Dim IdxLength As Integer
        Dim ShapeVersion As Integer
        Dim Yr As Short
        Dim Mth As Short
        Dim Day As Short
        Dim RecLength As Integer
        Dim FieldLength As Integer
        Dim HeaderOffset As Integer
        Dim FieldSize As Integer
        Dim Units As Byte
        Dim ID_Length As Byte
        Dim CurrentDate As Date = Now()
        Try
            Counting = Counting + 1
            If Counting = 1 Then
                GISAppend = False
                ContentPosn = 101
                RecordNumber = 1
                VariableLengthRecBytes = 0
                Idx_ContentPosn = 101
                ' The dbf here has two field descriptors, so its header is 97 bytes and the first
                ' record sits at position 98.
                TextIndex = 98

            Else
                GISAppend = True
            End If
            If GISFileToWrite <> "" Then
                ExportFilename = GISFileToWrite
                X_Origin = Len(ExportFilename) - 4
                ' Sibling names are built as in the line writer, but with "_p" before each
                ' extension.
                ExportFilename = Microsoft.VisualBasic.Left(GISFileToWrite, X_Origin) & "_p" & Microsoft.VisualBasic.Right(GISFileToWrite, 4)
                RecMode = Microsoft.VisualBasic.Left(GISFileToWrite, X_Origin) & "_p.shx"
                IdxMode = Microsoft.VisualBasic.Left(GISFileToWrite, X_Origin) & "_p.dbf"
                DesignString1 = Microsoft.VisualBasic.Left(GISFileToWrite, X_Origin) & "_p.mid"
                Shape = Microsoft.VisualBasic.Left(GISFileToWrite, X_Origin) & "_p.prj"
                Select Case Microsoft.VisualBasic.Right(ExportFilename, 4)
                    Case ".shp"
                        If Counting = 1 Then
                            FirstID = Dir(ExportFilename, vbNormal)
                            If FirstID <> "" Then Kill(ExportFilename)
                            FirstID = Dir(RecMode, vbNormal)
                            If FirstID <> "" Then Kill(RecMode)
                            FirstID = Dir(IdxMode, vbNormal)
                            If FirstID <> "" Then Kill(IdxMode)
                        End If

                        FileOpen(1, ExportFilename, OpenMode.Binary)
                        FileOpen(2, RecMode, OpenMode.Binary)
                        FileOpen(3, IdxMode, OpenMode.Binary)
                        ' Every point is a 28-byte record: 8 header bytes, shape type 1, then x
                        ' and y as doubles, for a content length of 10 words. The first three
                        ' points start at positions 101, 129 and 157.
                        For I = 0 To PointsInArray - 1
                            FilePut(1, Swap_32(CInt(RecordNumber)), ContentPosn)
                            X_Dist = 10
                            FilePut(1, Swap_32(X_Dist), ContentPosn + 4)
                            Version = 1
                            FilePut(1, Version, ContentPosn + 8)
                            PointPosn = ContentPosn + 12
                            XValue = PointsArray(I).Lon
                            If XValue > 180 Then XValue = XValue - 360
                            XValue = CDbl(Format(-XValue, "###.00"))
                            YValue = CDbl(Format(PointsArray(I).Lat, "##.00"))

                            FilePut(1, XValue, PointPosn)
                            FilePut(1, YValue, PointPosn + 8)
                            IdxOffset = CInt((ContentPosn - 1) / 2)
                            FilePut(2, Swap_32(IdxOffset), Idx_ContentPosn)
                            FilePut(2, Swap_32(X_Dist), Idx_ContentPosn + 4)
                            ' The date text is right-justified to 22 characters. The wind, rounded
                            ' to an integer, follows 22 bytes on as 4 right-justified characters,
                            ' so 115 becomes " 115". Each record is 26 bytes.
                            TextAttribute = RSet(Trim(AttributeArray(I).Text), 22)
                            FilePut(3, TextAttribute, TextIndex)

                            TempText = RSet(CInt(AttributeArray(I).Num), 4)
                            FilePut(3, TempText, TextIndex + 22, False)
                            ContentPosn = PointPosn + 16
                            RecordNumber = RecordNumber + 1
                            'record header length
                            Idx_ContentPosn = Idx_ContentPosn + 8
                            'record length in the dbf file
                            TextIndex = TextIndex + 26
                        Next I


                        ' A single extent covers the whole batch and is computed after the loop.
                        ShapeExtent = GetExtent(PointsArray, PointsInArray - 1)
                        If Counting = 1 Then

                            GISWestExtremity.Left = ShapeExtent.Left
                            GISWestExtremity.Bottom = ShapeExtent.Bottom
                            GISWestExtremity.Right = ShapeExtent.Right
                            GISWestExtremity.Top = ShapeExtent.Top
                        Else
                            If ShapeExtent.Left > GISWestExtremity.Left Then GISWestExtremity.Left = ShapeExtent.Left
                            If ShapeExtent.Bottom < GISWestExtremity.Bottom Then GISWestExtremity.Bottom = ShapeExtent.Bottom
                            If ShapeExtent.Right < GISWestExtremity.Right Then GISWestExtremity.Right = ShapeExtent.Right
                            If ShapeExtent.Top > GISWestExtremity.Top Then GISWestExtremity.Top = ShapeExtent.Top
                        End If
                        ' Lengths are summed in words, 14 per point: 4 for the header and 10 for
                        ' the content.
                        VariableLengthRecBytes = VariableLengthRecBytes + (14 * PointsInArray)
                        If GISFinished = True Then
                            FileCode = 9994

                            FilePut(1, Swap_32(FileCode), 1)
                            FilePut(2, Swap_32(FileCode), 1)
                            VariableLengthRecBytes = VariableLengthRecBytes + 50
                            FilePut(1, Swap_32(CInt(VariableLengthRecBytes)), 25)
                            IdxLength = ((RecordNumber - 1) * 4) + 50
                            FilePut(2, Swap_32(IdxLength), 25)
                            ShapeVersion = 1000  ' shape record version number
                            FilePut(1, ShapeVersion, 29)
                            FilePut(2, ShapeVersion, 29)
                            FilePut(1, Version, 33)
                            FilePut(2, Version, 33)
                            XValue = GISWestExtremity.Left
                            If XValue > 180 Then XValue = XValue - 360
                            XValue = CDbl(Format(-XValue, "###.00"))
                            FilePut(1, XValue, 37)
                            FilePut(2, XValue, 37)
                            YValue = CDbl(Format(GISWestExtremity.Bottom, "##.00"))
                            FilePut(1, YValue, 45)
                            FilePut(2, YValue, 45)
                            XValue = GISWestExtremity.Right
                            If XValue > 180 Then XValue = XValue - 360
                            XValue = CDbl(Format(-XValue, "###.00"))
                            FilePut(1, XValue, 53)
                            FilePut(2, XValue, 53)
                            YValue = CDbl(Format(GISWestExtremity.Top, "##.00"))
                            FilePut(1, YValue, 61)
                            FilePut(2, YValue, 61)
                            ShapeVersion = 3
                            FilePut(3, ShapeVersion, 1)
                            'fwrite 3 integers, yy,mm,dd   at 2,3,4
                            Yr = Val(Format(CurrentDate, "yyyy")) - 1900
                            FilePut(3, Yr, 2)
                            Mth = Val(Format(CurrentDate, "MM"))
                            FilePut(3, Mth, 3)
                            Day = Val(Format(CurrentDate, "dd"))
                            FilePut(3, Day, 4)
                            FilePut(3, RecordNumber - 1, 5)

                            ' Ninety-seven bytes is the 32-byte header plus two 32-byte
                            ' descriptors plus the terminator.
                            RecLength = 97
                            FilePut(3, RecLength, &H9)

                            'fput 1 integer at 11 and 12
                            FieldLength = 26
                            FilePut(3, FieldLength, &HB)

                            ' at 1e is the starting offset for "field descriptor array" (decimal 30)
                            HeaderOffset = 87
                            FilePut(3, HeaderOffset, &H1E)

                            'at 21 is the start of the name of field #1 (decimal 33)

                            TextualHour = "Date"   'date name
                            FilePut(3, TextualHour, &H21)

                            'at x2c is the character # (C) of the alphanumeric string = decimal 44
                            FieldType = "C"  'create C entry
                            FilePut(3, FieldType, &H2C)

                            ' at x31 is the length of the first field (decimal 49)-22 bytes long
                            FieldSize = 22
                            FilePut(3, FieldSize, &H31)

                            'now do the second attribute field...
                            TextualHour = "MPHWind"  'wind name
                            FilePut(3, TextualHour, &H41)

                            'at x4c is the type of the second field = decimal 76
                            FieldType = "N"  'N entry
                            FilePut(3, FieldType, &H4C)

                            ' at x51 is the length of the second field (decimal 81)-4 bytes long
                            FieldSize = 4
                            FilePut(3, FieldSize, &H51)

                            ' at 0x61 always place 0D (decimal 97)
                            Units = 13
                            FilePut(3, Units, &H61)

                            ' at x62 put the header length byte (decimal 98), build of 0-26 bytes
                            'long for the first point being written, accumulate by 26 each time added
                            ID_Length = 26
                            ' This byte lands just past the last 26-byte record: with 8 points it
                            ' goes at 98 + 208 = 306.
                            FilePut(3, ID_Length, &H62 + ((RecordNumber - 1) * 26))
                        End If
                        FileClose()
                        Select Case DefaultBasin
                            Case 0, StormBasin.Atlantic
                                ExportFilename = Folders.HurrevacAppDataDirectory & "\NHC.prj"
                            Case StormBasin.EastPac
                                ExportFilename = Folders.HurrevacAppDataDirectory & "\NHC.prj"
                            Case StormBasin.CentPac
                                ExportFilename = Folders.HurrevacAppDataDirectory & "\CPHC.prj"
                            Case StormBasin.WestPac
                                ExportFilename = Folders.HurrevacAppDataDirectory & "\JTWC.prj"
                            Case StormBasin.SouthPac
                                ExportFilename = Folders.HurrevacAppDataDirectory & "\JTWC.prj"
                        End Select
                        FileCopy(ExportFilename, Shape)

                    Case ".mif"
                        ' The .mif gets one "Point" object per point, with a matching "wind,date"
                        ' row in the .mid, in the same column order as the header.
                        If GISAppend = True Then
                            FileOpen(1, ExportFilename, OpenMode.Append)
                            FileOpen(2, DesignString1, OpenMode.Append)

                        Else
                            FileOpen(1, ExportFilename, OpenMode.Output)
                            FileOpen(2, DesignString1, OpenMode.Output)

                            PrintLine(1, "version 700")
                            PrintLine(1, "Charset ""WindowsLatin1""")
                            PrintLine(1, "Delimiter "",""")
                            PrintLine(1, "CoordSys Earth Projection 1, 0")

                            PrintLine(1, "Columns 2")
                            PrintLine(1, "  " & "MphWind Decimal(11, 0)")
                            PrintLine(1, "  " & "Date char(16)")

                            PrintLine(1, "Data")

                        End If


                        For I = 0 To PointsInArray - 1
                            XSingle = PointsArray(I).Lon
                            If XSingle > 180 Then XSingle = XSingle - 360
                            PrintLine(1, "Point " & Format(-XSingle, "###.00") & " " & Format(PointsArray(I).Lat, "##.00"))
                            PrintLine(2, CStr(CInt(AttributeArray(I).Num)) & "," & AttributeArray(I).Text)

                        Next I
                        FileClose()
                    Case ".gen"
                        If GISAppend = True Then
                            FileOpen(1, ExportFilename, OpenMode.Append)
                        Else
                            FileOpen(1, ExportFilename, OpenMode.Output)
                        End If
                        For I = 0 To PointsInArray - 1
                            XSingle = PointsArray(I).Lon
                            If XSingle > 180 Then XSingle = XSingle - 360

                            ' A GEN point line is "id, x,y", where the id is the rounded wind
                            ' value.
                            PrintLine(1, CStr(CInt(AttributeArray(I).Num)) & ", " & Format(-XSingle, "###.00") & _
                                      "," & Format(PointsArray(I).Lat, "##.00"))

                        Next I


                        If GISFinished = True Then
                            PrintLine(1, "END")
                            FileClose()

                        Else
                            FileClose()
                        End If

                End Select
            End If


            ' Closing resets only the call counter, so the next call starts again at the beginning
            ' of the files.
            If GISFinished = True Then Counting = 0
        Catch ex As Exception
            ' On failure every file closes and the counter resets, while GISFileToWrite and
            ' GISExportFieldType keep their values.
            FileClose()
            Counting = 0
            TimedAlert("There was an error generated in WriteGISPointsToFile: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Converts each advisory record's date and hour into a local time in PastPositDTG, indexed 1
    ''' to CurrentStormTotalRecords to match Advisory1.
    ''' </summary>
    Private Sub ComputePastPositHours()
        Dim PositDTGString As String = ""
        Dim PosDate As Date
        Dim Hr As Short
        Dim IsDaylight As Boolean
        Dim HourDiffToZule As Short
        Dim ZOffset As Short
        Dim TempDTGString As String = ""
        ' Any parse failure ends the loop silently, and later entries keep whatever they held
        ' before.
        Try
            For Hr = 1 To CurrentStormTotalRecords
                ' The string is "month/day/yy", built with Str, which puts a leading space before
                ' each positive number. The two-digit year always comes from record 1, not record
                ' Hr.
                PositDTGString = Str(Advisory1(Hr).AdvyMonth) & "/"
                PositDTGString = PositDTGString & Str(Advisory1(Hr).AdvyDate) & "/"
                TempDTGString = Str(Advisory1(1).AdvyYear)
                PositDTGString = PositDTGString & Microsoft.VisualBasic.Right(TempDTGString, 2)
                'PositDTG is initial date passed. Hurrevac passes all past positions
                'and past windfields, with PositDTG(0) being the initial starting date of the forecast.
                'all other positions are previously recorded.
                PosDate = Date.Parse(PositDTGString, System.Globalization.CultureInfo.InvariantCulture)
                HourDiffToZule = Advisory1(Hr).AdvyTimeZ
                ' FcstHourDateTimeZ(0) is used as scratch. It holds each record's date plus
                ' AdvyTimeZ hours in turn, so after the loop it keeps the last record's value.
                FcstHourDateTimeZ(0) = DateAdd("h", HourDiffToZule, PosDate)
                Call IsStandardOrDaylight(FcstHourDateTimeZ(0), IsDaylight)
                ' The offset to local time depends on whether that moment falls in daylight time.
                ' With an offset of -4, for example, 15:00 becomes 11:00.
                If IsDaylight = True Then
                    ZOffset = ZtoDaylightOffset
                Else
                    ZOffset = ZtoStandardOffset
                End If
                PastPositDTG(Hr) = DateAdd("h", ZOffset, FcstHourDateTimeZ(0))

            Next Hr
        Catch ex As Exception
        End Try

    End Sub
End Class
