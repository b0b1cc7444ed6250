' Draws storm watch and warning markers on the storm map and prepares legend captions, reading
' advisory data and settings from A_PublicSubs and writing some back. PlotWarnings drives the
' flow: it gathers the current storm's watch/warning entries, sets the four shared colours, calls
' PlotWarnLine, then resolves a type at each entry's start and end point for PlotTheFlag, and
' finally calls DoWarningsLabel. Flags reach the map through DrawFilledBox and DrawLine, which add
' keyed features to one in-memory layer per style on the overlay returned by MapLinesOverlay. A
' location is passed as a 1-based position among the WarnLoc entries of one basin, and a count
' over WarnLoc turns it into an index.
Imports ThinkGeo.MapSuite.Core
Imports ThinkGeo.MapSuite.DesktopEdition


Module mod_MapLinesBoxes

    ''' <summary>
    ''' Runs once per advisory record: gathers the storm's watch/warning entries into local arrays,
    ''' draws lines and flags from them, and decides whether the warnings legend is wanted. The
    ''' colours are set first because PlotWarnLine and PlotTheFlag both read them from A_PublicSubs
    ''' rather than taking them as arguments.
    ''' </summary>
    Sub PlotWarnings()
        'Following is actually just a "loop" to analyze all possible advisories to plot
        'inside of the loop, it will plot actual watch-warn-lines and the legend

        'first, get number of warn/watch sets to plot
        'then will plot lines
        'then will plot "flags" (cumulative setting)

        Dim CurrentStorm As Short
        Dim NumWarnToPlot As Short
        Dim StringPrint As String
        Dim WarnType As Short
        Dim x As Short, i As Short
        ' Declared with upper bound 10, so each array has 11 slots (0 to 10), matching the 0-to-10
        ' loop that fills them.
        Dim WarnTypeArray(10) As Short
        Dim FromLocArray(10) As Short
        Dim ToLocArray(10) As Short
        Dim BasinArray(10) As Short
        Dim AlreadyUsed(20) As Short
        Dim FromLoc As Short, a_Warnytype As Short, ToLoc As Short, Basin4Warn As Short

        'get number of warning items to plot for THIS storm and THIS advisory record
        CurrentStorm = A_PublicSubs.CurrentStormThisRecord
        'get first warning/watch to plot, plus fromloc,toloc,basin
        A_PublicSubs.HurWarnLineColor = Drawing.Color.FromArgb(100, 255, 0, 0)
        ' Like the hurricane-warning colour above, every flag colour has alpha 100 of 255, so
        ' boxes filled with it are partly transparent over the map.
        A_PublicSubs.HurWatchLineColor = Drawing.Color.FromArgb(100, 255, 160, 160)
        A_PublicSubs.TSWarnLineColor = Drawing.Color.FromArgb(100, 100, 100, 255)
        A_PublicSubs.TSWatchLineColor = Drawing.Color.FromArgb(100, 120, 180, 180)
        ' The tropical storm watch border reuses its fill colour; PlotWarnLine takes this border
        ' colour as the line colour for type 4.
        A_PublicSubs.TSWatchLineBorderColor = A_PublicSubs.TSWatchLineColor
        ' Assumed on here and switched off only when the advisory has no entries, so the legend
        ' step at the end sees the final state.
        A_PublicSubs.LabelsWanted.WarningsLegend = True

        ' Copies entries until the first slot whose type is 0 or less, so only a leading unbroken
        ' run counts. Example: types 1, 3, 0, 2 give NumWarnToPlot 2, and the type-2 entry after
        ' the gap is ignored.
        For i = 0 To 10
            If A_PublicSubs.Advisory1(CurrentStorm).WatchWarnType(i) > 0 Then
                WarnTypeArray(i) = A_PublicSubs.Advisory1(CurrentStorm).WatchWarnType(i)
                FromLocArray(i) = A_PublicSubs.Advisory1(CurrentStorm).FromLoc(i)
                ToLocArray(i) = A_PublicSubs.Advisory1(CurrentStorm).ToLoc(i)
                BasinArray(i) = A_PublicSubs.Advisory1(CurrentStorm).Basin(i)
                NumWarnToPlot = NumWarnToPlot + 1
            Else
                Exit For
            End If
        Next i
        If NumWarnToPlot = 0 Then
            'there are no warnings at all
            A_PublicSubs.LabelsWanted.WarningsLegend = False
        Else
            'DRAW ACTUAL WARNING LINES
            If A_PublicSubs.WarnLineOn = True Then
                ' PlotWarnLine re-reads the advisory from A_PublicSubs itself; it does not use the
                ' arrays built here.
                Call PlotWarnLine()
            End If

            'ACTUALLY BEGIN TO PLOT/DRAW KEY CUMULATIVE FLAGS
            'need to first find best (most urgent) warning/watch at that loc
            For i = 0 To NumWarnToPlot - 1
                ' The flag switch is tested on every pass; when it is off no flags are drawn, but
                ' the legend can still appear.
                If A_PublicSubs.WarnFlagsOn = True Then 'those checked ON
                    ' Resolves the start point of entry i: WarnType starts as the entry's own type
                    ' and can be replaced by the type of another entry in the same basin that
                    ' begins or ends at this location.
                    FromLoc = FromLocArray(i) 'beg warn/watch loc serial #
                    a_Warnytype = WarnTypeArray(i) 'warn/watch type for that loc/storm
                    Basin4Warn = BasinArray(i)
                    WarnType = a_Warnytype
                    ' Lower numbers are more urgent: going by the colours PlotTheFlag picks, 1 is
                    ' hurricane warning, 2 hurricane watch, 3 tropical storm warning and 4
                    ' tropical storm watch. Each match is tested against the entry's own type, and
                    ' a lower number replaces WarnType.
                    For x = 0 To NumWarnToPlot - 1
                        'need to test BOTH fromloc and toloc in searching
                        If FromLoc = FromLocArray(x) And Basin4Warn = BasinArray(x) Then
                            If a_Warnytype > 0 Then
                                If WarnTypeArray(x) < a_Warnytype Then  'lower # more urgent
                                    WarnType = WarnTypeArray(x) 'use most urgent
                                End If
                            End If
                        End If
                        ' A second test catches entries whose end point is this location, so a
                        ' point shared by the end of one span and the start of another takes its
                        ' type from both.
                        If FromLoc = ToLocArray(x) And Basin4Warn = BasinArray(x) Then
                            If a_Warnytype > 0 Then
                                If WarnTypeArray(x) < a_Warnytype Then  'lower # more urgent
                                    WarnType = WarnTypeArray(x) 'use most urgent
                                End If
                            End If
                        End If
                    Next x
                    ' Flag at the start point. If a later pass resolves the same point to the same
                    ' type, DrawArea finds the same box keys in the same style layer and adds
                    ' nothing new.
                    Call PlotTheFlag(WarnType, FromLoc, Basin4Warn)
                    ' The same resolution repeated for the end point of entry i, so every span
                    ' gets a flag at both ends.
                    FromLoc = ToLocArray(i) 'end warn/watch loc serial #
                    a_Warnytype = WarnTypeArray(i) 'warn/watch type for that loc/storm
                    Basin4Warn = BasinArray(i)
                    WarnType = a_Warnytype
                    For x = 0 To NumWarnToPlot - 1
                        'need to test BOTH fromloc and toloc in searching
                        If FromLoc = FromLocArray(x) And Basin4Warn = BasinArray(x) Then
                            If a_Warnytype > 0 Then
                                If WarnTypeArray(x) < a_Warnytype Then  'lower # more urgent
                                    WarnType = WarnTypeArray(x) 'use most urgent
                                End If
                            End If
                        End If
                        If FromLoc = ToLocArray(x) And Basin4Warn = BasinArray(x) Then
                            If a_Warnytype > 0 Then
                                If WarnTypeArray(x) < a_Warnytype Then  'lower # more urgent
                                    WarnType = WarnTypeArray(x) 'use most urgent
                                End If
                            End If
                        End If
                    Next x
                    Call PlotTheFlag(WarnType, FromLoc, Basin4Warn)

                End If
            Next i

        End If
        'FINALLY, do we need to print the legend for miscolaneous items on the map
        'Remember - all legend labels should have same type (but variable size)
        'Since they all have zero rotation, can use same loop structure
        If (A_PublicSubs.LabelsWanted.WarningsLegend) Then
            ' Runs whenever the legend is still wanted, including when flag drawing is switched
            ' off.
            Call DoWarningsLabel()
        End If
    End Sub

    ''' <summary>
    ''' For each gathered entry, in a fixed type order, finds the WarnLoc indexes of its start and
    ''' end points, the WarnLineLoc range between them, and the colours and pixel width for its
    ''' type. All input comes from A_PublicSubs, and one Try around the whole body means any
    ''' exception ends the routine without a message.
    ''' </summary>
    Sub PlotWarnLine()
        'this plots the watch warnlin -- NOT flags
        Dim LongWidth As Single ' current lonwidth of screen
        Dim LatWidth As Single ' current latwidth of screen
        Dim HalfDegree As Single
        Dim FromLoc As Short
        Dim ToLoc As Short
        Dim FromIndex As Short  'used to create a big loop
        Dim ToIndex As Short  'used to create a big loop
        Dim FromLocArray(10) As Short
        Dim ToLocArray(10) As Short
        Dim WarnTypeArray(10) As Short
        Dim BasinArray(10) As Short
        Dim CountWarn As Short 'just counts warning locations, STARTS AT ZERO
        Dim NumOfWarnings As Short
        Dim BasinLocCount As Short
        Dim ToBasinLocCount As Short
        Dim BeginLoc As Short 'counter to be used to loop thru locations
        Dim EndLoc As Short 'last loc in loop
        Dim LoopEndLoc As Short
        Dim LineWidth As Single ' final plotted line width in PIXELS
        Dim PixLineWidth As Single
        Dim ScaleFactor As Short
        Dim LineWeight As Short
        Dim LineStyle As Short
        Dim LineColor As Color
        Dim FillColor As Color
        Dim LineToUse As Short
        Dim IsDuplicate(10) As Boolean 'used to shorten array of cancelling wtchtypes
        Dim BasinBeginLine As Short
        Dim BasinEndLine As Short
        Dim ThisStormNumber As Short
        Dim WarnType As Short
        Dim i As Short
        Dim j As Short
        Dim x As Short
        Try 'catch of enture routine
            ' Advisory1 is indexed by the storm number of the current record, as in PlotWarnings.
            ThisStormNumber = A_PublicSubs.CurrentStormThisRecord
            ' The same packed-list gathering as in PlotWarnings: it stops at the first slot whose
            ' type is 0 or less.
            For CountWarn = 0 To 10
                If A_PublicSubs.Advisory1(ThisStormNumber).WatchWarnType(CountWarn) > 0 Then
                    WarnTypeArray(CountWarn) = A_PublicSubs.Advisory1(ThisStormNumber).WatchWarnType(CountWarn)
                    FromLocArray(CountWarn) = A_PublicSubs.Advisory1(ThisStormNumber).FromLoc(CountWarn)
                    ToLocArray(CountWarn) = A_PublicSubs.Advisory1(ThisStormNumber).ToLoc(CountWarn)
                    BasinArray(CountWarn) = A_PublicSubs.Advisory1(ThisStormNumber).Basin(CountWarn)
                    NumOfWarnings = NumOfWarnings + 1
                Else
                    Exit For
                End If
            Next CountWarn
            'following line definitely needed
            If NumOfWarnings = 0 Then
                Exit Sub
            End If
            'first scan thru warn-warch types array, and change those with cancels
            For CountWarn = 0 To 10
                If WarnTypeArray(CountWarn) = 2 Then
                    For i = 0 To 10
                        If i = CountWarn Then
                            'if both same loc, don't compare against self
                        ElseIf WarnTypeArray(i) = 3 Then
                            If FromLocArray(CountWarn) = FromLocArray(i) Then
                                If ToLocArray(CountWarn) = ToLocArray(i) Then
                                    IsDuplicate(CountWarn) = True 'make watch become false
                                End If
                            End If
                        End If
                    Next 'i
                End If
            Next 'countwarn
            'changes completed to master array
            'following loop is simply to make sure that lines/flags done in same order between lines/cumflags
            ' LOOP forces order lines/flags to be:Hwarn, Hwatc, Tswarn, TSwatc
            'also has effect of setting widths
            'approach is to use one key loop (incase the # of total locs change or basinlines change
            'inner loops are little ones reused
            'for each warn-watch type (these are the outer loops)
            For LineToUse = 1 To 4
                Select Case LineToUse
                    Case 1
                        ScaleFactor = 4 'For TS Watch
                    Case 2
                        ScaleFactor = 2 'For Hur Watch
                    Case 3
                        ScaleFactor = 3 'for TS warn
                    Case 4
                        ScaleFactor = 1 'for hur warn
                End Select
                For CountWarn = 0 To NumOfWarnings - 1
                    'only do a warnloc if "on" check is true AND warnline type matches LineCrit
                    'NOTE: Because of Boolean logic, test for whether "on" is done inside the loop
                    If A_PublicSubs.WarnLineOn = True And WarnTypeArray(CountWarn) = ScaleFactor Then
                        For x = 0 To NumOfWarnings - 1
                            If FromLoc = FromLocArray(x) Then
                                If ScaleFactor > 0 Then
                                    If WarnTypeArray(x) < ScaleFactor Then  'lower # more urgent
                                        WarnType = WarnTypeArray(x) 'use most urgent
                                    End If
                                End If
                            End If
                            If FromLoc = ToLocArray(x) Then
                                If ScaleFactor > 0 Then
                                    If WarnTypeArray(x) < ScaleFactor Then  'lower # more urgent
                                        WarnType = WarnTypeArray(x) 'use most urgent
                                    End If
                                End If
                            End If
                        Next x
                        ' FromLocArray holds a 1-based position counted only among WarnLoc entries
                        ' of the entry's basin. The count rises on entries in that basin, and the
                        ' loop stops where it equals the position. Example: WarnLoc basins A, B,
                        ' A, A with basin A and position 2 give FromIndex 3. If the position is
                        ' never reached, FromIndex keeps its value from the previous entry, which
                        ' is 0 on the first.
                        BasinLocCount = 0
                        ToBasinLocCount = 0
                        For i = 1 To A_PublicSubs.NumberOfWarnLocations
                            If BasinArray(CountWarn) = A_PublicSubs.WarnLoc(i).Basin Then BasinLocCount = BasinLocCount + 1
                            If BasinLocCount = FromLocArray(CountWarn) Then
                                FromIndex = i
                                Exit For
                            End If
                        Next i
                        ' The same count for the end point, restarted from zero.
                        BasinLocCount = 0
                        For i = 1 To A_PublicSubs.NumberOfWarnLocations
                            If BasinArray(CountWarn) = A_PublicSubs.WarnLoc(i).Basin Then BasinLocCount = BasinLocCount + 1
                            If BasinLocCount = ToLocArray(CountWarn) Then
                                ToIndex = i
                                Exit For
                            End If
                        Next i
                        ' BeginLine maps each warning location to its first point in WarnLineLoc,
                        ' so the span becomes a range of WarnLineLoc indexes.
                        BeginLoc = A_PublicSubs.WarnLoc(FromIndex).BeginLine
                        EndLoc = A_PublicSubs.WarnLoc(ToIndex).BeginLine
                        'now have begin and end locs, now get the final correct width
                        LongWidth = A_PublicSubs.LonWidth / 60.0F 'current screen longit. width in geo. degrees
                        HalfDegree = 0.25 ' one degree line width
                        If LongWidth < HalfDegree Then HalfDegree = LongWidth
                        'the following determines width and line type for box, warning
                        Select Case WarnTypeArray(CountWarn)
                            Case 1
                                LineColor = A_PublicSubs.HurWarnLineColor
                                FillColor = A_PublicSubs.HurWarnLineColor 'A_PublicSubs.HurBoxColor
                                LineWeight = 2
                                LineWidth = HalfDegree

                            Case 2
                                LineColor = A_PublicSubs.HurWatchLineColor
                                FillColor = A_PublicSubs.HurWatchLineColor '.HurBoxColor
                                LineWeight = 2
                                LineStyle = 4
                                LineWidth = HalfDegree

                            Case 3
                                LineColor = A_PublicSubs.TSWarnLineColor
                                FillColor = A_PublicSubs.TSWarnLineColor 'A_PublicSubs.TSWarnBoxColor
                                LineWeight = 1
                                LineWidth = HalfDegree

                            Case 4
                                LineColor = A_PublicSubs.TSWatchLineBorderColor
                                FillColor = A_PublicSubs.TSWatchLineColor '.TSWatchBoxColor
                                LineWeight = 1
                                LineStyle = 4
                                LineWidth = HalfDegree
                        End Select
                        'final setting for pixel_line_width
                        PixLineWidth = Math.Abs(CInt(LineWidth * A_PublicSubs.pix_per_unit_x))
                        If PixLineWidth < 1 Then PixLineWidth = 1
                        'Thisy works on the majority assumption that beglineloc is < endloc
                        If BeginLoc > EndLoc Then
                            BasinEndLine = BeginLoc
                            BeginLoc = EndLoc
                            EndLoc = BasinEndLine
                        End If
                        'For the flat ended lines to be wide enough, first make them wide enough
                        If A_PublicSubs.WarningsLineWidth = 0 Then A_PublicSubs.WarningsLineWidth = 2
                        ' Pixel width is the shared setting times the type's weight: with the
                        ' default 2, hurricane types get 4 and tropical storm types get 2.
                        PixLineWidth = (A_PublicSubs.WarningsLineWidth * LineWeight)
                        ' When the range starts on a Behavior 1 point, the scan walks forward
                        ' while each next point is also Behavior 1, and stops at EndLoc or at the
                        ' first point that differs.
                        If A_PublicSubs.WarnLineLoc(BeginLoc).Behavior = 1 Then
                            For i = BeginLoc To EndLoc - 1
                                If A_PublicSubs.WarnLineLoc(i + 1).Behavior = 1 Then
                                Else
                                    Exit For
                                End If
                            Next i
                        End If

                        If A_PublicSubs.WarnLineLoc(BeginLoc).Behavior = 1 Then
                            For i = BeginLoc To EndLoc - 1
                                If A_PublicSubs.WarnLineLoc(i + 1).Behavior = 1 Then
                                    If WarnTypeArray(CountWarn) = 4 Or WarnTypeArray(CountWarn) = 2 Then
                                    End If
                                Else
                                    Exit For
                                End If
                            Next i
                        End If


                        ' Behavior 2 points come in groups: a group starting at i covers NumLocs
                        ' points and ends at LoopEndLoc. The Do loop leaves as soon as a point
                        ' inside the group is not Behavior 2; otherwise it moves to the next group
                        ' when that group starts within EndLoc with Behavior 2. Example: i 5 and
                        ' NumLocs 4 give LoopEndLoc 8, points 6 to 8 are checked, and point 9
                        ' starts the next group.
                        If A_PublicSubs.WarnLineLoc(BeginLoc).Behavior = 2 Then
                            i = BeginLoc
                            Do
                                LoopEndLoc = i + A_PublicSubs.WarnLineLoc(i).NumLocs - 1
                                For j = i To LoopEndLoc - 1
                                    If A_PublicSubs.WarnLineLoc(j + 1).Behavior = 2 Then
                                    Else
                                        Exit Do
                                    End If
                                Next j
                                ' Keeps the look-ahead to point LoopEndLoc + 1 inside the entry's
                                ' range.
                                If LoopEndLoc + 1 <= EndLoc Then 'protects past end of arry
                                    If A_PublicSubs.WarnLineLoc(LoopEndLoc + 1).Behavior = 2 Then 'check start of neighboring loop
                                        i = LoopEndLoc + 1
                                    Else
                                        Exit Do
                                    End If
                                Else
                                    Exit Do
                                End If
                            Loop
                        End If ' If behavior of a_WarnLineLoc(BeginLoc) = 2
                    Else
                    End If

                Next CountWarn
            Next LineToUse

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Draws one flag at a warning location: a black vertical staff rising from the point, with
    ''' square pennants at its top on the left (lower X) side. Hurricane types 1 and 2 get two
    ''' pennants and tropical storm types 3 and 4 get one, each filled in the type's colour with a
    ''' smaller black square inside. PlotLoc is a 1-based position among the WarnLoc entries of the
    ''' given basin. A type outside 1 to 4 draws only the staff.
    ''' </summary>
    Sub PlotTheFlag(MinWarnTyp As Short, PlotLoc As Short, Basin As Short)
        Dim DegreeHeight As Single
        Dim LineLoc As Short ' LINE LOCATION, NOT TO BE CONFUSED WITH PLOT LOCATION
        Dim LineCount As Short
        Dim PlotIndex As Short
        Dim BoxLatBegin As Single
        Dim BoxLonBegin As Single
        Dim BoxLatEnd As Single
        Dim BoxLonEnd As Single
        Dim LineColor As Color
        Dim ULX As Single
        Dim ULY As Single
        Dim LRX As Single
        Dim LRY As Single
        Dim i As Short

        Dim kro As Single
        Dim DegFactor As Single
        Dim DegFactor2 As Single
        Dim DegFactor3 As Single
        Dim DegFactor4 As Single

        Dim AdjustedLongitude As Single

        ' Flag size in degrees is 1 while ScreenWidth is between 15 and 40, and outside that range
        ' it is scaled with ScreenWidth, so flags grow in a wider view and shrink in a narrower
        ' one. Example: ScreenWidth 60 gives 1.5 and ScreenWidth 6 gives 0.4.
        DegFactor = 1.0

        If A_PublicSubs.ScreenWidth < 15 Then DegFactor = A_PublicSubs.ScreenWidth / 15
        If A_PublicSubs.ScreenWidth > 40 Then DegFactor = A_PublicSubs.ScreenWidth / 40

        ' Derived sizes for DegFactor 1.5: pennant side DegFactor3 is 0.5, the inner square margin
        ' DegFactor2/2 is about 0.167, and the gap between pennants DegFactor4 is 0.1.
        DegFactor3 = (DegFactor / 3) 'distance to first side adjacent to location
        DegFactor2 = DegFactor3 / 1.5 'small distance
        DegFactor4 = DegFactor / 15 'distance between adjcent sides

        kro = 1.0

        ' Turns the basin position into a WarnLoc index, as PlotWarnLine does; if the position is
        ' never reached, PlotIndex stays 0 and WarnLoc(0) is used.
        LineCount = 0
        For i = 1 To A_PublicSubs.NumberOfWarnLocations
            If Basin = A_PublicSubs.WarnLoc(i).Basin Then LineCount = LineCount + 1
            If LineCount = PlotLoc Then
                PlotIndex = i
                Exit For
            End If
        Next i

        BoxLatBegin = A_PublicSubs.WarnLoc(PlotIndex).Lat
        BoxLonBegin = A_PublicSubs.WarnLoc(PlotIndex).Lon

        Select Case MinWarnTyp
            Case 1, 2
                If MinWarnTyp = 1 Then
                    LineColor = A_PublicSubs.HurWarnLineColor
                Else
                    LineColor = A_PublicSubs.HurWatchLineColor
                End If
                BoxLatEnd = BoxLatBegin + DegFactor
                ' Map X is the stored longitude negated, so a stored 80 is drawn at X -80.
                AdjustedLongitude = -BoxLonBegin
                ' Upper pennant: its right edge sits on the staff and its top at the staff top.
                ' With DegFactor 1.5 and the point at latitude 20, it spans Y 21.5 down to 21.0.
                ULX = AdjustedLongitude - DegFactor3
                ULY = BoxLatEnd
                LRX = AdjustedLongitude
                LRY = BoxLatEnd - DegFactor3
                Call DrawFilledBox(ULX, ULY, LRX, LRY, 1, Color.Black, LineColor)
                ' Inner black square, inset by DegFactor2/2 on every side; with the values above
                ' its side is 0.5 minus 0.333, about 0.167.
                ULX = AdjustedLongitude - DegFactor3 + DegFactor2 / 2
                ULY = BoxLatEnd - DegFactor2 / 2
                LRX = AdjustedLongitude - DegFactor2 / 2
                LRY = BoxLatEnd - DegFactor3 + DegFactor2 / 2
                Call DrawFilledBox(ULX, ULY, LRX, LRY, 1, Color.Black, Color.Black)
                ' The lower pennant sits DegFactor4 below the first, spanning Y 20.9 down to 20.4
                ' in the same example.
                ULX = AdjustedLongitude - DegFactor3
                ULY = BoxLatEnd - DegFactor3 - DegFactor4
                LRX = AdjustedLongitude
                LRY = BoxLatEnd - DegFactor3 * 2 - DegFactor4
                Call DrawFilledBox(ULX, ULY, LRX, LRY, 1, Color.Black, LineColor)
                ULX = AdjustedLongitude - DegFactor3 + DegFactor2 / 2
                ULY = BoxLatEnd - DegFactor3 - DegFactor4 - DegFactor2 / 2
                LRX = AdjustedLongitude - DegFactor2 / 2
                LRY = BoxLatEnd - DegFactor3 * 2 - DegFactor4 + DegFactor2 / 2
                Call DrawFilledBox(ULX, ULY, LRX, LRY, 1, Color.Black, Color.Black)
            Case 3, 4
                If MinWarnTyp = 3 Then
                    LineColor = A_PublicSubs.TSWarnLineColor
                Else
                    LineColor = A_PublicSubs.TSWatchLineColor
                End If
                ' Tropical storm flags use a staff shortened by one pennant side, for example 1.5
                ' - 0.5 = 1.0, so the single pennant spans Y 21.0 down to 20.5 for a point at
                ' latitude 20.
                DegFactor = DegFactor - (DegFactor3 / 1)
                BoxLatEnd = BoxLatBegin + DegFactor
                AdjustedLongitude = -BoxLonBegin
                ULX = AdjustedLongitude - DegFactor3
                ULY = BoxLatEnd
                LRX = AdjustedLongitude
                LRY = BoxLatEnd - DegFactor3
                Call DrawFilledBox(ULX, ULY, LRX, LRY, 1, Color.Black, LineColor)
                ULX = AdjustedLongitude - DegFactor3 + DegFactor2 / 2
                ULY = BoxLatEnd - DegFactor2 / 2
                LRX = AdjustedLongitude - DegFactor2 / 2
                LRY = BoxLatEnd - DegFactor3 + DegFactor2 / 2
                Call DrawFilledBox(ULX, ULY, LRX, LRY, 1, Color.Black, Color.Black)
        End Select
        ' Drawn after the Select, so it uses the possibly shortened DegFactor, and the staff ends
        ' at the top pennant edge for both flag kinds.
        Call DrawLine(-BoxLonBegin, BoxLatBegin, -BoxLonBegin, BoxLatBegin + DegFactor, 1, Color.Black)
    End Sub

    ''' <summary>
    ''' Prepares the warnings legend captions, one single-row table each, with anchors along the
    ''' bottom edge of the current map extent, then records the legend as displayed. The captions
    ''' follow the type order: hurricane warning, hurricane watch, tropical storm warning, tropical
    ''' storm watch.
    ''' </summary>
    Sub DoWarningsLabel()

        Dim dtbTransect As System.Data.DataTable
        Dim dtbColName As System.Data.DataColumn
        Dim dtbTransect_new2 As System.Data.DataTable
        Dim dtbColName_new2 As System.Data.DataColumn
        Dim dtbTransect_new3 As System.Data.DataTable
        Dim dtbColName_new3 As System.Data.DataColumn
        Dim dtbTransect_new4 As System.Data.DataTable
        Dim dtbColName_new4 As System.Data.DataColumn
        Dim dtbTransect_new5 As System.Data.DataTable
        Dim dtbColName_new5 As System.Data.DataColumn
        Dim X1 As Double
        Dim X2 As Double
        Dim X3 As Double
        Dim X4 As Double
        Dim X5 As Double

        Dim Lat1 As Double
        Dim Lat2 As Double
        Dim Lat3 As Double
        Dim Lat4 As Double
        Dim Lat5 As Double

        Dim RowToAdd As System.Data.DataRow

        Try

            If A_PublicSubs.LabelsWanted.WarningsLegend = True Then

                'IF LABEL IS TRUE BUT WAS NOT SET TO TRUE, CREATE IT
                Try
                    If A_PublicSubs.LabelsDisplayed.WarningsLegend = True Then
                        'ALL SET< NO ACTION
                    End If
                Catch ex As Exception
                End Try

                ' The first table holds a long spacer row of blanks between two dots, anchored at
                ' the lower-left corner.
                X1 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X
                Lat1 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y

                dtbTransect = New System.Data.DataTable()
                ' Each caption gets its own one-row table with a single string column named
                ' NaEllaza.
                dtbColName = New System.Data.DataColumn("NaEllaza")
                dtbColName.DataType = System.Type.GetType("System.String")
                dtbTransect.Columns.Add(dtbColName)
                RowToAdd = dtbTransect.NewRow()
                RowToAdd.Item("NaEllaza") = ".                                                                                                                                                                                                                                                                                                                                                                                      ."
                dtbTransect.Rows.Add(RowToAdd)

                ' Caption anchors sit at fixed fractions of the extent width: 1/12, 3.5/12, 6/12
                ' and 8.5/12. Example: an extent 24 degrees wide starting at X -100 puts them at
                ' -98, -93, -88 and -83.
                X2 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 1.0 / 12.0
                Lat2 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y

                dtbTransect_new2 = New System.Data.DataTable()
                dtbColName_new2 = New System.Data.DataColumn("NaEllaza")
                dtbColName_new2.DataType = System.Type.GetType("System.String")
                dtbTransect_new2.Columns.Add(dtbColName_new2)
                RowToAdd = dtbTransect_new2.NewRow()
                RowToAdd.Item("NaEllaza") = "Hurricane Warning"
                dtbTransect_new2.Rows.Add(RowToAdd)

                X3 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 3.5 / 12.0
                Lat3 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y

                dtbTransect_new3 = New System.Data.DataTable()
                dtbColName_new3 = New System.Data.DataColumn("NaEllaza")
                dtbColName_new3.DataType = System.Type.GetType("System.String")
                dtbTransect_new3.Columns.Add(dtbColName_new3)
                RowToAdd = dtbTransect_new3.NewRow()
                RowToAdd.Item("NaEllaza") = "Hurricane  Watch"
                dtbTransect_new3.Rows.Add(RowToAdd)

                X4 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 6.0 / 12.0
                Lat4 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y

                dtbTransect_new4 = New System.Data.DataTable()
                dtbColName_new4 = New System.Data.DataColumn("NaEllaza")
                dtbColName_new4.DataType = System.Type.GetType("System.String")
                dtbTransect_new4.Columns.Add(dtbColName_new4)
                RowToAdd = dtbTransect_new4.NewRow()
                RowToAdd.Item("NaEllaza") = "Trop.Storm Warning"
                dtbTransect_new4.Rows.Add(RowToAdd)

                X5 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 8.5 / 12.0
                Lat5 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y

                dtbTransect_new5 = New System.Data.DataTable()
                dtbColName_new5 = New System.Data.DataColumn("NaEllaza")
                dtbColName_new5.DataType = System.Type.GetType("System.String")
                dtbTransect_new5.Columns.Add(dtbColName_new5)
                RowToAdd = dtbTransect_new5.NewRow()
                RowToAdd.Item("NaEllaza") = "Trop. Storm Watch"
                dtbTransect_new5.Rows.Add(RowToAdd)


                ' Set only after every caption table is built, so an exception before this point
                ' leaves the previous value.
                A_PublicSubs.LabelsDisplayed.WarningsLegend = True
            Else 'THE LEGEND IS SET TO OFF SO CHECK STATUS OF IT
                If A_PublicSubs.LabelsDisplayed.WarningsLegend = True Then
                End If
            End If
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Places ThisText into a one-row table under column Name, then branches on FromRoutine, the
    ''' name of the calling routine. Of the listed cases, only Annotations changes shared state.
    ''' </summary>
    Sub TextLabelHere(LowerLeftLon As Double, LowerLeftLat As Double, ThisText As String, XOffset As Single, YOffset As Single, MaxThreshold As Double, MinThreshold As Double, TextColor As Color, HasMask As Boolean, MaskPen As Pen, TextFont As System.Drawing.Font, FromRoutine As String, FromNumber As Short)
        Dim dtbTransect6 As System.Data.DataTable
        Dim dtbColName6 As System.Data.DataColumn
        Dim RowToAdd6 As System.Data.DataRow

        Dim tfaText As String


        dtbTransect6 = New System.Data.DataTable()
        dtbColName6 = New System.Data.DataColumn("Name")
        dtbColName6.DataType = System.Type.GetType("System.String")

        dtbTransect6.Columns.Add(dtbColName6)

        RowToAdd6 = dtbTransect6.NewRow()

        tfaText = " "
        RowToAdd6.Item("Name") = ThisText

        dtbTransect6.Rows.Add(RowToAdd6)

        Select Case FromRoutine
            Case "QPF1"    ' this text is already black and legible

            Case "Probs"
            Case "StormInfo"
            Case "Annotations"

                ' Counts custom annotation labels: one more for each call made with FromRoutine
                ' set to Annotations.
                A_PublicSubs.NumberCustomAnnotationShapes = A_PublicSubs.NumberCustomAnnotationShapes + 1

            Case "WindTag"

            Case "StormInfoBanner"

            Case "NHCDisclaimer"
            Case "MEOWLegend"

            Case "HistoricScan"

            Case "DecArcLegend"

            Case "PastLabels"
            Case "YearlyPlot"
            Case "QPFLabel" 'this is the nc inset part of label, NOT qpf1
            Case Else

        End Select
    End Sub


    '####        Draw functions

    Sub DrawFilledBox(ByVal ULX As Single, ByVal ULY As Single, ByVal LRX As Single, ByVal LRY As Single, ByVal BorderWidth As Short, ByVal BorderColor As Color, ByVal FillColor As Color)
        'current arguments
        'ULX   or either Lon1, UpperLeftPoint.X 

        'NOTE - for BorderWidth, setting a border color AND width makes line black in Map Suite

        DrawArea(New RectangleShape(ULX, ULY, LRX, LRY), "BOX " & ULX & " " & ULY & " " & LRX & " " & LRY, BorderWidth, BorderColor, FillColor)
    End Sub

    ''' <summary>
    ''' Puts a filled shape on the map overlay of DrawLine, one layer for each fill and border.
    ''' </summary>
    Sub DrawArea(ByVal shape As BaseShape, ByVal key As String, ByVal BorderWidth As Short, ByVal BorderColor As Color, ByVal FillColor As Color)
        ' One layer per fill colour, border colour and border width: the style name joins their
        ' ARGB integers and the width, so boxes with the same look share one layer and one
        ' AreaStyle.
        Dim styleName As String = "Area" & FillColor.ToArgb() & "_" & BorderColor.ToArgb() & "_" & BorderWidth
        Dim linesOverlay As LayerOverlay = MapLinesOverlay()
        If Not linesOverlay.Layers.Contains(styleName) Then
            Dim areaLayer As New InMemoryFeatureLayer
            areaLayer.Name = styleName
            ' Zoom level 1's style applies through level 20, so the layer draws at every level of
            ' the default zoom set.
            areaLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            areaLayer.ZoomLevelSet.ZoomLevel01.DefaultAreaStyle = New AreaStyle(New GeoPen(GeoColor.FromArgb(BorderColor.A, BorderColor.R, BorderColor.G, BorderColor.B), BorderWidth), New GeoSolidBrush(GeoColor.FromArgb(FillColor.A, FillColor.R, FillColor.G, FillColor.B)))
            linesOverlay.Layers.Add(styleName, areaLayer)
        End If
        With CType(linesOverlay.Layers(styleName), InMemoryFeatureLayer).InternalFeatures
            ' Features are keyed, and a shape whose key is already in the layer is skipped, so
            ' drawing the same box again in the same style adds nothing. For boxes, DrawFilledBox
            ' builds the key from the four corner values.
            If Not .Contains(key) Then .Add(key, New Feature(shape))
        End With
    End Sub

    ''' <summary>
    ''' Adds a two-point line in the given colour and pixel width to the lines overlay, building it
    ''' from well-known text.
    ''' </summary>
    Sub DrawLine(ByVal Lon1 As Single, ByVal Lat1 As Single, ByVal Lon2 As Single, ByVal Lat2 As Single, ByVal LineWidth As Short, ByVal LineColor As Color)
        'for LINE drawing, drawing ability and fill are the same thing
        'current arguments
        'ULX   or either Lon1, UpperLeftPoint.X 

        ' A layer draws all its lines with one pen, so each colour and width gets its own layer. A
        ' line drawn again is kept once.
        Dim penName As String = "Pen" & LineColor.ToArgb() & "_" & LineWidth
        ' Formatted with the invariant culture, so the coordinates always use a period as decimal
        ' separator, as the well-known text parsed by LineShape requires. The same text also
        ' serves as the feature key.
        Dim lineText As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, "LINESTRING ({0} {1}, {2} {3})", Lon1, Lat1, Lon2, Lat2)
        Dim linesOverlay As LayerOverlay = MapLinesOverlay()
        If Not linesOverlay.Layers.Contains(penName) Then
            Dim lineLayer As New InMemoryFeatureLayer
            lineLayer.Name = penName
            lineLayer.ZoomLevelSet.ZoomLevel01.ApplyUntilZoomLevel = ApplyUntilZoomLevel.Level20
            ' Sets only the outer pen of the default line style; the layer's name records colour
            ' and width, so this pen matches every line added to the layer.
            lineLayer.ZoomLevelSet.ZoomLevel01.DefaultLineStyle.OuterPen = New GeoPen(GeoColor.FromArgb(LineColor.A, LineColor.R, LineColor.G, LineColor.B), LineWidth)
            linesOverlay.Layers.Add(penName, lineLayer)
        End If
        With CType(linesOverlay.Layers(penName), InMemoryFeatureLayer).InternalFeatures
            If Not .Contains(lineText) Then .Add(lineText, New Feature(New LineShape(lineText)))
        End With
    End Sub

    ''' <summary>
    ''' The map overlay these routines draw on. The map hides it with the other storm features on
    ''' each redraw, so the next drawing starts it empty, as on a cleared canvas.
    ''' </summary>
    Function MapLinesOverlay() As LayerOverlay
        ' Created and named on first use, so later calls find it by the same key.
        If Not Ellaza.StormMap.Overlays.Contains("_MapLines") Then
            Ellaza.StormMap.Overlays.Add("_MapLines", New LayerOverlay With {.Name = "_MapLines"})
        End If
        Dim linesOverlay As LayerOverlay = Ellaza.StormMap.Overlays("_MapLines")
        If Not linesOverlay.IsVisible Then linesOverlay.Layers.Clear()
        ' Set visible at once, so later calls in the same drawing pass keep adding to the layers
        ' instead of clearing them again.
        linesOverlay.IsVisible = True
        Return linesOverlay
    End Function

    ''' <summary>
    ''' Works out pixel-per-degree ratios for ThisMap, places ThisText into a one-row table, and
    ''' creates a bitmap, graphics surface and FillColor brush of the map's size, all released
    ''' before returning.
    ''' </summary>
    Sub DrawFilledTextBox(ByVal ThisMap As WinformsMap, ByVal LLX As Single, ByVal LLY As Single, ByVal BorderWidth As Short, ByVal BorderColor As Color, ByVal FillColor As Color, ByVal ThisText As String)
        Dim ToDegreeHeight As Single
        Dim ToDegreeWidth As Single
        Dim ToCurrentWidth As Single
        Dim ToCurrentHeight As Single
        Dim uXToUse As Single
        Dim uYToUse As Single
        Dim ImageX As Single
        Dim ImageY As Single
        Dim PixelsToLon As Single
        Dim PixelsToLat As Single
        Dim ULY As Single
        Dim ULX As Single
        Dim LRY As Single
        Dim LRX As Single

        ToCurrentHeight = ThisMap.Height
        ToDegreeHeight = ThisMap.CurrentExtent.UpperLeftPoint.Y - ThisMap.CurrentExtent.LowerLeftPoint.Y
        ToCurrentWidth = ThisMap.Width
        ToDegreeWidth = Math.Abs(ThisMap.CurrentExtent.UpperLeftPoint.X - ThisMap.CurrentExtent.UpperRightPoint.X)
        ' The ratios divide the control's pixel height and width by LatitudeHeight and
        ' LongitudeWidth from A_PublicSubs. A zero setting gives an infinite Single rather than an
        ' exception, because these are floating-point divisions.
        PixelsToLat = ToCurrentHeight / A_PublicSubs.LatitudeHeight
        PixelsToLon = ToCurrentWidth / A_PublicSubs.LongitudeWidth
        uXToUse = ULX / PixelsToLat

        Dim bmp As New Bitmap(ThisMap.Width, ThisMap.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        ULY = uYToUse / PixelsToLon

        Dim TextRectangleBrush As New SolidBrush(FillColor)

        Dim dtbTransect As System.Data.DataTable
        Dim dtbColName As System.Data.DataColumn
        Dim RowToAdd As System.Data.DataRow

        dtbTransect = New System.Data.DataTable()
        dtbColName = New System.Data.DataColumn("NaEllaza")
        dtbColName.DataType = System.Type.GetType("System.String")
        dtbTransect.Columns.Add(dtbColName)

        RowToAdd = dtbTransect.NewRow()

        RowToAdd.Item("NaEllaza") = ThisText
        dtbTransect.Rows.Add(RowToAdd)

        ' Releases the GDI+ brush, graphics and bitmap, disposing the graphics before the bitmap
        ' it draws on.
        TextRectangleBrush.Dispose()
        g.Dispose()
        bmp.Dispose()


    End Sub


    ''' <summary>
    ''' Builds one single-row table for each probability string, Prob34, Prob50 and Prob64, pairs
    ''' them with light blue, light yellow and pink brushes in that order, and picks a vertical
    ''' offset from ProbsBoxCount.
    ''' </summary>
    Sub DrawProbabilitiesBoxes(ByVal ThisMap As WinformsMap, ByVal LLX As Single, ByVal LLY As Single, ByVal BorderWidth As Short, ByVal BorderColor As Color, ByVal Prob34 As String, ByVal Prob50 As String, ByVal Prob64 As String)
        Dim ToCurrentHeight As Single
        Dim ToDegreeHeight As Single
        Dim ToCurrentWidth As Single
        Dim ToDegreeWidth As Single
        Dim PixelsToLon As Single
        Dim PixelsToLat As Single
        Dim LatPerPixel As Single
        Dim BoxYFromTop As Short
        Dim Startx As Single
        Dim ULX As Single, ULY As Single
        Dim LRY As Single
        Dim LRX As Single

        ToCurrentHeight = ThisMap.Height
        ToDegreeHeight = ThisMap.CurrentExtent.UpperLeftPoint.Y - ThisMap.CurrentExtent.LowerLeftPoint.Y
        ToCurrentWidth = ThisMap.Width
        ToDegreeWidth = Math.Abs(ThisMap.CurrentExtent.UpperLeftPoint.X - ThisMap.CurrentExtent.UpperRightPoint.X)
        ' Pixels per degree in each direction, from the control size and the current extent; an
        ' extent of zero height or width gives infinity, not an exception.
        PixelsToLat = ToCurrentHeight / ToDegreeHeight
        LatPerPixel = ToDegreeHeight / ToCurrentHeight
        PixelsToLon = ToCurrentWidth / ToDegreeWidth


        'look in to get degrees to top of map, stick in simulated ref point type box


        BoxYFromTop = 20
        ' BoxYFromTop is 20 by default, 30 when ProbsBoxCount is even, and 80 when it is a
        ' multiple of 3; the later test wins, so 6 gives 80. Other examples: 4 gives 30, 9 gives
        ' 80, 5 gives 20, and 0 gives 80.
        If A_PublicSubs.ProbsBoxCount / 2 = Int(A_PublicSubs.ProbsBoxCount / 2) Then
            BoxYFromTop = 30
        End If
        If A_PublicSubs.ProbsBoxCount / 3 = Int(A_PublicSubs.ProbsBoxCount / 3) Then
            BoxYFromTop = 80
        End If

        'A_PublicSubs.ProbsBoxCount is number of boxes per row
        ULY = ULX / PixelsToLat
        Dim bmp As New Bitmap(ThisMap.Width, ThisMap.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        LRY = LRX / PixelsToLon
        Dim TextRectangleBrush As New SolidBrush(Color.LightBlue)

        Dim dtbTransect As System.Data.DataTable
        Dim dtbColName As System.Data.DataColumn
        Dim RowToAdd As System.Data.DataRow

        dtbTransect = New System.Data.DataTable()
        dtbColName = New System.Data.DataColumn("NaEllaza")
        dtbColName.DataType = System.Type.GetType("System.String")
        dtbTransect.Columns.Add(dtbColName)

        RowToAdd = dtbTransect.NewRow()

        RowToAdd.Item("NaEllaza") = Prob34
        dtbTransect.Rows.Add(RowToAdd)


        ULY = ULX / PixelsToLat
        LRY = LRX / PixelsToLon
        TextRectangleBrush.Dispose()
        ' Each brush is disposed before the variable takes the next one, so only the last is left
        ' for the final Dispose.
        TextRectangleBrush = New SolidBrush(Color.LightYellow)

        dtbTransect = New System.Data.DataTable()
        dtbColName = New System.Data.DataColumn("NaEllaza")
        dtbColName.DataType = System.Type.GetType("System.String")
        dtbTransect.Columns.Add(dtbColName)

        RowToAdd = dtbTransect.NewRow()

        RowToAdd.Item("NaEllaza") = Prob50
        dtbTransect.Rows.Add(RowToAdd)


        ULY = ULX / PixelsToLat
        LRY = LRX / PixelsToLon
        TextRectangleBrush.Dispose()
        TextRectangleBrush = New SolidBrush(Color.Pink)

        dtbTransect = New System.Data.DataTable()
        dtbColName = New System.Data.DataColumn("NaEllaza")
        dtbColName.DataType = System.Type.GetType("System.String")
        dtbTransect.Columns.Add(dtbColName)

        RowToAdd = dtbTransect.NewRow()

        RowToAdd.Item("NaEllaza") = Prob64
        dtbTransect.Rows.Add(RowToAdd)

        TextRectangleBrush.Dispose()
        g.Dispose()
        bmp.Dispose()

    End Sub

    ''' <summary>
    ''' Ties the wind swath legend to whether the wind swath item is wanted. When wanted, it builds
    ''' the legend captions as single-row tables anchored on the bottom edge of the current extent
    ''' and records the legend as displayed; when not wanted, it clears the displayed flag.
    ''' </summary>
    Sub DoWindSwathLabel()

        Dim dtbTransect As System.Data.DataTable
        Dim dtbColName As System.Data.DataColumn
        Dim dtbTransect_new2 As System.Data.DataTable
        Dim dtbColName_new2 As System.Data.DataColumn
        Dim dtbTransect_new3 As System.Data.DataTable
        Dim dtbColName_new3 As System.Data.DataColumn
        Dim dtbTransect_new4 As System.Data.DataTable
        Dim dtbColName_new4 As System.Data.DataColumn
        Dim X1 As Double
        Dim X2 As Double
        Dim X3 As Double
        Dim X4 As Double

        Dim Lat1 As Double
        Dim Lat2 As Double
        Dim Lat3 As Double
        Dim Lat4 As Double

        Dim RowToAdd As System.Data.DataRow

        If A_PublicSubs.AnalyzedStorm_WantedItems.WindSwath = True Then
            A_PublicSubs.LabelsWanted.WindSwathLegend = True
        Else
            A_PublicSubs.LabelsWanted.WindSwathLegend = False
        End If

        Try ' IF WIND SLAB LABEL IS "ON"

            If A_PublicSubs.LabelsWanted.WindSwathLegend = True Then

                'IF LABEL IS TRUE BUT WAS NOT SET TO TRUE, CREATE IT
                Try
                    ' Cleared first, so LabelsDisplayed stays false if building the captions
                    ' fails; it is set true again only at the end.
                    If A_PublicSubs.LabelsDisplayed.WindSwathLegend = True Then
                        A_PublicSubs.LabelsDisplayed.WindSwathLegend = False
                    End If
                Catch ex As Exception
                End Try

                X1 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X
                Lat1 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y

                dtbTransect = New System.Data.DataTable()
                dtbColName = New System.Data.DataColumn("NaEllaza")
                dtbColName.DataType = System.Type.GetType("System.String")
                dtbTransect.Columns.Add(dtbColName)
                RowToAdd = dtbTransect.NewRow()
                RowToAdd.Item("NaEllaza") = ".                                                                                                                                                                                                                                                                                                                                                                                      ."
                dtbTransect.Rows.Add(RowToAdd)

                ' Anchors sit at 1.5/12, 5/12 and 8.5/12 of the extent width, for example 3, 10
                ' and 17 degrees in from the left edge of a 24-degree-wide extent.
                X2 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 1.5 / 12.0
                Lat2 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y

                dtbTransect_new2 = New System.Data.DataTable()
                dtbColName_new2 = New System.Data.DataColumn("NaEllaza")
                dtbColName_new2.DataType = System.Type.GetType("System.String")
                dtbTransect_new2.Columns.Add(dtbColName_new2)
                RowToAdd = dtbTransect_new2.NewRow()
                RowToAdd.Item("NaEllaza") = "Wind >=64knots(75mph)"
                dtbTransect_new2.Rows.Add(RowToAdd)

                X3 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 5.0 / 12.0
                Lat3 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y

                dtbTransect_new3 = New System.Data.DataTable()
                dtbColName_new3 = New System.Data.DataColumn("NaEllaza")
                dtbColName_new3.DataType = System.Type.GetType("System.String")
                dtbTransect_new3.Columns.Add(dtbColName_new3)
                RowToAdd = dtbTransect_new3.NewRow()
                RowToAdd.Item("NaEllaza") = "Wind >= 50kts (58mph)"
                dtbTransect_new3.Rows.Add(RowToAdd)

                X4 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.X + Ellaza.StormMap.CurrentExtent.Width * 8.5 / 12.0
                Lat4 = Ellaza.StormMap.CurrentExtent.LowerLeftPoint.Y

                dtbTransect_new4 = New System.Data.DataTable()
                dtbColName_new4 = New System.Data.DataColumn("NaEllaza")
                dtbColName_new4.DataType = System.Type.GetType("System.String")
                dtbTransect_new4.Columns.Add(dtbColName_new4)
                RowToAdd = dtbTransect_new4.NewRow()
                RowToAdd.Item("NaEllaza") = "Wind >=34kts (39mph)"
                dtbTransect_new4.Rows.Add(RowToAdd)

                A_PublicSubs.LabelsDisplayed.WindSwathLegend = True
            Else 'THE LEGEND IS SET TO OFF SO CHECK STATUS OF IT
                ' Legend not wanted: clears the displayed flag so LabelsDisplayed matches the
                ' wanted setting.
                If A_PublicSubs.LabelsDisplayed.WindSwathLegend = True Then
                    A_PublicSubs.LabelsDisplayed.WindSwathLegend = False
                End If
            End If
        Catch ex As Exception
        End Try


    End Sub

End Module
