' This form is the last step of a multi-form exercise wizard. It shows the storm name and plots
' the wizard track. On save it builds advisory records in the shared AdvisoryTemp array from the
' wizard arrays ExerWizard4Fcsts and ExerWizard4Cats, then writes them to a .stm file in the
' folder of the track's basin. Save switches DefaultBasin to the track's basin before
' GetExerciseData runs, because storm status codes and longitude handling depend on it, and
' restores it after the write. The shared flags ExerciseWizardOn and MovingBetweenExerWizardForms
' tell FormClosing whether closing ends the wizard or only moves to another step.
Imports Ellaza.mapEngineCore

Public Class ExerciseForm5
#Region " Class Variables"
    ''' <summary>
    ''' Map drawing object shared across the wizard forms; declared WithEvents so this form can
    ''' handle events it raises.
    ''' </summary>
    Private WithEvents _mapMaster As mapDraw_ThinkGeoV6
#End Region
    ''' <summary>
    ''' Set by the form that opens this step and handed on to ExerciseForm4 when the user steps
    ''' back, so every wizard form works on the same map object.
    ''' </summary>
    Public Property mapConnector() As mapDraw_ThinkGeoV6

        Get
            Return _mapMaster
        End Get

        Set(ByVal mapMaster As mapDraw_ThinkGeoV6)
            _mapMaster = mapMaster
        End Set

    End Property

    ''' <summary>
    ''' On Yes, ExerciseWizardOn is cleared before Close, so FormClosing sees the wizard as finished
    ''' and hides it.
    ''' </summary>
    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Dim MsgBoxAnswer As MsgBoxResult
        Dim MsgBoxMessage As String = ""

        MsgBoxMessage = "Do you want to exit the Track Wizard?"

        MsgBoxAnswer = MsgBox(MsgBoxMessage, MsgBoxStyle.YesNo)

        ' The No branch is empty on purpose: the form stays open and the wizard state is
        ' unchanged.
        If MsgBoxAnswer = MsgBoxResult.No Then

        Else

            ExerciseWizardOn = False
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Raising MovingBetweenExerWizardForms before Close, with ExerciseWizardOn still true, makes
    ''' FormClosing skip hiding the wizard, so going back a step keeps it alive.
    ''' </summary>
    Private Sub PrevStepBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrevStepBtn.Click

        MovingBetweenExerWizardForms = True
        Me.Close()
        ' ExerciseForm4 is the default form instance; it receives the map connector before Show so
        ' its handlers see the same map.
        ExerciseForm4.mapConnector = mapConnector
        ExerciseForm4.Show()
        ExerciseForm4.TopMost = True
    End Sub

    ''' <summary>
    ''' The wizard is hidden unless both flags are true. Only a step change while the wizard is on
    ''' keeps it. Example: Save and Cancel clear ExerciseWizardOn, so closing after them always
    ''' hides the wizard.
    ''' </summary>
    Private Sub ExerciseForm5_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Not ExerciseWizardOn Or Not MovingBetweenExerWizardForms Then
            Ellaza.HideExerciseWizard()
        Else
        End If
    End Sub

    ''' <summary>
    ''' The main Ellaza window stops being topmost so this wizard form can appear above it.
    ''' </summary>
    Private Sub ExerciseForm5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Ellaza.TopMost = False
    End Sub

    ''' <summary>
    ''' Builds the file name from the storm name, the basin of the first advisory position and the
    ''' wizard year. It asks before writing, and ends the wizard whether or not the user confirms.
    ''' </summary>
    Private Sub SaveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBtn.Click

        Dim Basin5 As String = ""
        Dim BasinPath As String = ""
        Dim BasinNum As Short
        Dim FileName As String = ""
        Dim QuestionToAsk As String = ""
        Dim FilePathName As String = ""

        Dim Answer As MsgBoxResult
        Dim SaveBasin As Short
        Dim ExerciseYear As String = ""

        ' Trimmed and upper-cased, and kept in shared ExerciseStormName, which GetExerciseData
        ' later copies into the first advisory record.
        ExerciseStormName = UCase(Trim(StormNameText.Text))

        ' The basin, its folder and its number come from the initial position of advisory 1, so
        ' the whole track is filed under the basin where it starts.
        mod_Miscellaneous.GetFileBasin(ExerWizard4Fcsts(1, 0).Lat, ExerWizard4Fcsts(1, 0).Lon, Basin5, BasinPath, BasinNum)
        ' Str puts a leading space before non-negative numbers, which LTrim removes. For example,
        ' a stored value of 5 gives " 2005", then "2005".
        ExerciseYear = LTrim(Str(ExerWizard1IntParams(3) + 2000))
        ' Example: storm name "ALPHA" and year 2005 give "XA_2005.stm". An empty name gives
        ' "X_2005.stm".
        FileName = "X" & Strings.Left(ExerciseStormName, 1) & "_" & ExerciseYear & ".stm"
        FilePathName = BasinPath & "\" & FileName
        QuestionToAsk = "File will be saved in the Exercise folder under Archives Tab as " & UCase(FileName) & "." & "  Continue??"

        Answer = MsgBox(QuestionToAsk, MsgBoxStyle.YesNo)
        If Answer = MsgBoxResult.Yes Then
            SaveBasin = DefaultBasin 'just putting here and resetting in case they select multiple tracks in wizard- do not want to keep changing
            ' GetExerciseData reads DefaultBasin for its WestPac, SouthPac and CentPac checks, so
            ' it must hold the track's basin while records are built.
            DefaultBasin = BasinNum

            ' This will get & interpolate the Exercise Advisories, then write it to a file:
            GetExerciseData()
            ' The flag is raised only around the disk write and cleared right after, also when
            ' the write fails.
            WritingExerciseData = True
            Try
                ManualEntryForm.WriteCurrentDataToDisk(FilePathName)
            Finally
                ' DefaultBasin goes back to its saved value even if the write throws, so later
                ' code keeps the user's own basin choice.
                DefaultBasin = SaveBasin
                WritingExerciseData = False
            End Try
            ' Rebuilds the archive tree so the newly written file is listed.
            Ellaza.InitializeArchiveTreeView()

        End If

        ' Runs on both Yes and No, so the wizard ends either way. FormClosing then hides it
        ' because ExerciseWizardOn is false.
        ExerciseWizardOn = False
        Me.Close()

    End Sub

    ''' <summary>
    ''' VisibleChanged also fires when the form is hidden; only the transition to visible refreshes
    ''' state and the plot.
    ''' </summary>
    Private Sub ExerciseForm5_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub

        ' Marks step 5 as the active wizard panel in shared state.
        ExerciseWizardActivePanel = 5

        ' Restores the name from shared state, so a name typed earlier reappears when the form is
        ' shown again.
        StormNameText.Text = ExerciseStormName
        '  Plot the last storm point on final form:

        Me.Top = 50
        Me.Left = 20
        ' The flag is raised before PlotExerciseWizard runs.
        ExerciseWizardOn = True
        PlotExerciseWizard()
    End Sub


    ''' <summary>
    ''' Fills AdvisoryTemp(1 To lastadv) from the wizard arrays and sets CurrentStormTotalRecords.
    ''' Each regular advisory gets one record, plus one extra record when its intermediate flag is
    ''' set and it is not the last advisory. SaveBtn_Click depends on this before ManualEntryForm
    ''' writes the data.
    ''' </summary>
    Private Sub GetExerciseData()
        Dim S34kt1 As Short
        Dim S50kt1 As Short
        Dim S64kt1 As Short
        Dim initmomax As Short
        Dim Latit1 As Single
        Dim Longit1 As Single
        Dim Latit2 As Single
        Dim Longit2 As Single
        Dim DateAdv1 As Date
        Dim AdvNum As Short
        Dim AdvNum2 As Short
        Dim lastadv As Short
        Dim Daylight As Boolean
        Dim CalcZ As Short
        Dim MiscNum1 As Short
        Dim MiscNum2 As Short
        Dim totadvstochange As Short
        Dim IntCnts As Short
        Dim CondCnt As Short

        Dim TempVals(0 To 4) As Single

        Dim CatForm As Short ' for global variable need a short
        Dim I As Short
        Dim IntElem As Short
        Dim AdvOccNum() As Integer

        ' The last regular advisory is left out of the count, because the build loop never adds an
        ' extra record after it.
        totadvstochange = ExerciseNumRegAdvys - 1

        'NOTE: 6 HOUR INTERPOLATED ADVISORIES WILL BE CREATED ONLY WHERE THE
        'ADVISORY INTERVAL IS 12 HOURS OR MORE AND ONLY TO ALIGN WITH THE NUMBER 3 ADVISORY FROM THE NEXT 12 HOUR PERIOD

        For I = 1 To totadvstochange
            If ExerciseIntermediateWanted(I) Then
                IntCnts = IntCnts + 1
            End If
        Next I

        ' Example: 4 regular advisories with intermediate flags on 2 and 4. The count loop only
        ' checks 1 to 3, so IntCnts is 1 and lastadv is 5.
        lastadv = ExerciseNumRegAdvys + IntCnts


        ' AdvOccNum maps each output record number to its source advisory number; element 0 is
        ' unused.
        ReDim AdvOccNum(0 To lastadv)

        ' Continuing the example, AdvOccNum(1 To 5) becomes 1, 2, 2, 3, 4. Both records for
        ' advisory 2 read the same source row, so their times, track and radii come out alike.
        For I = 1 To ExerciseNumRegAdvys
            If Not ExerciseIntermediateWanted(I) Then
                IntElem = IntElem + 1
                AdvOccNum(IntElem) = I
            Else
                IntElem = IntElem + 1
                AdvOccNum(IntElem) = I
                If I < ExerciseNumRegAdvys Then
                    IntElem = IntElem + 1
                    AdvOccNum(IntElem) = I
                End If

            End If
        Next I

        ' Only record 1 receives the storm name in this routine.
        AdvisoryTemp(1).StormName = ExerciseStormName
        mod_TextFunctions.IsStandardOrDaylight(ExerciseBeginDate, Daylight)
        If Daylight Then
            ' ExerciseBeginDate holds the standard-time hour of the chosen time group, so in
            ' daylight time the offset is brought back to the standard one. For example, a
            ' daylight offset of -4 and a standard offset of -5 give -4 - 1 = -5.
            CalcZ = ZtoDaylightOffset - Math.Abs(ZtoDaylightOffset - ZtoStandardOffset)
        Else
            ' In standard time the standard offset is used unchanged.
            CalcZ = ZtoStandardOffset
        End If
        ' Subtracting the offset turns the begin time into Z time. For example, an offset of -5
        ' and a begin time of 12:00 give 17:00.
        DateAdv1 = DateAdd("h", -CalcZ, ExerciseBeginDate)
        For AdvNum = 1 To lastadv
            ' ReDim without Preserve gives each record fresh, fixed-size arrays, so nothing from
            ' an earlier save survives in them.
            ReDim AdvisoryTemp(AdvNum).Probability(63)
            ReDim AdvisoryTemp(AdvNum).WatchWarnType(10)
            ReDim AdvisoryTemp(AdvNum).FromLoc(10)
            ReDim AdvisoryTemp(AdvNum).ToLoc(10)
            ReDim AdvisoryTemp(AdvNum).Basin(10)
            ReDim AdvisoryTemp(AdvNum).EastOrWestLon(7)
            ReDim AdvisoryTemp(AdvNum).WindProb34kt(252)
            ReDim AdvisoryTemp(AdvNum).WindProb50kt(252)
            ReDim AdvisoryTemp(AdvNum).WindProb64kt(252)
            ReDim AdvisoryTemp(AdvNum).FcstPoint(7)

            ' Source advisory number used for every lookup in this record; for an extra record it
            ' equals the previous record's number.
            AdvNum2 = AdvOccNum(AdvNum)

            'Calculate Intial Max Wind
            CatForm = ExerWizard4Cats(AdvNum2, 0)

            ' Category 0 to 5 maps to a wind; any other category leaves initmomax at its previous
            ' value.
            GetMaxWind(CatForm, initmomax)
            AdvisoryTemp(AdvNum).InitMaxWind = initmomax
            ' Default status is 2 at 50 or below and 3 above. The two Pacific blocks then override
            ' it, and their checks run in order, so the last one that matches wins. Example:
            ' WestPac, category 1, 75 gives 6.
            If initmomax <= 50 Then
                AdvisoryTemp(AdvNum).StatusOfStorm = 2
            Else
                AdvisoryTemp(AdvNum).StatusOfStorm = 3
            End If
            If DefaultBasin = StormBasin.WestPac Then
                If AdvisoryTemp(AdvNum).InitMaxWind < 34 Then
                    AdvisoryTemp(AdvNum).StatusOfStorm = 4
                End If

                If AdvisoryTemp(AdvNum).InitMaxWind >= 34 Then
                    AdvisoryTemp(AdvNum).StatusOfStorm = 5
                End If

                If AdvisoryTemp(AdvNum).InitMaxWind >= 64 Then
                    AdvisoryTemp(AdvNum).StatusOfStorm = 6
                End If
            End If

            If DefaultBasin = StormBasin.SouthPac Then
                If AdvisoryTemp(AdvNum).InitMaxWind < 34 Then
                    AdvisoryTemp(AdvNum).StatusOfStorm = 7
                End If

                If AdvisoryTemp(AdvNum).InitMaxWind >= 34 Then
                    AdvisoryTemp(AdvNum).StatusOfStorm = 8
                End If

                If AdvisoryTemp(AdvNum).InitMaxWind >= 64 Then
                    AdvisoryTemp(AdvNum).StatusOfStorm = 9
                End If
            End If

            With AdvisoryTemp(AdvNum)
                ' The advisory time is the Z start plus 6 hours per source step. For example,
                ' advisory 3 is 12 hours after DateAdv1, and month, day and hour each come from
                ' that shifted time.
                .AdvyType = 1
                .AdvyNumber = AdvNum2
                .AdvyMonth = Month(DateAdd("h", 6 * (AdvNum2 - 1), DateAdv1))
                .AdvyDate = DateAdd("h", 6 * (AdvNum2 - 1), DateAdv1).Day
                .AdvyTimeZ = Hour(DateAdd("h", 6 * (AdvNum2 - 1), DateAdv1))

                ' A category outside 0 to 5 leaves AdvyPress unchanged.
                Select Case CatForm
                    Case 0
                        .AdvyPress = 1000
                    Case 1
                        .AdvyPress = 985
                    Case 2
                        .AdvyPress = 970
                    Case 3
                        .AdvyPress = 955
                    Case 4
                        .AdvyPress = 932
                    Case 5
                        .AdvyPress = 918
                End Select

                ' Each position is rounded to one decimal by formatting with the invariant culture
                ' and reading it back with Val, which always expects a period. Example: 25.46
                ' becomes "25.5", then 25.5. The rounded values are written back into the shared
                ' ExerWizard4Fcsts array.
                For MiscNum1 = 0 To 7
                    ExerWizard4Fcsts(AdvNum2, MiscNum1).Lat = Val(ExerWizard4Fcsts(AdvNum2, MiscNum1).Lat.ToString("##.#", System.Globalization.CultureInfo.InvariantCulture))
                    ExerWizard4Fcsts(AdvNum2, MiscNum1).Lon = Val(ExerWizard4Fcsts(AdvNum2, MiscNum1).Lon.ToString("###.#", System.Globalization.CultureInfo.InvariantCulture))
                Next

                .InitLat = ExerWizard4Fcsts(AdvNum2, 0).Lat
                .InitLon = ExerWizard4Fcsts(AdvNum2, 0).Lon
                .F12HrLat = ExerWizard4Fcsts(AdvNum2, 1).Lat
                .F12HrLon = ExerWizard4Fcsts(AdvNum2, 1).Lon
                .F24HrLat = ExerWizard4Fcsts(AdvNum2, 2).Lat
                .F24HrLon = ExerWizard4Fcsts(AdvNum2, 2).Lon
                .F36HrLat = ExerWizard4Fcsts(AdvNum2, 3).Lat
                .F36HrLon = ExerWizard4Fcsts(AdvNum2, 3).Lon
                .F48HrLat = ExerWizard4Fcsts(AdvNum2, 4).Lat
                .F48HrLon = ExerWizard4Fcsts(AdvNum2, 4).Lon
                .F72HrLat = ExerWizard4Fcsts(AdvNum2, 5).Lat
                .F72HrLon = ExerWizard4Fcsts(AdvNum2, 5).Lon
                .F96HrLat = ExerWizard4Fcsts(AdvNum2, 6).Lat
                .F96HrLon = ExerWizard4Fcsts(AdvNum2, 6).Lon
                .F120HrLat = ExerWizard4Fcsts(AdvNum2, 7).Lat
                .F120HrLon = ExerWizard4Fcsts(AdvNum2, 7).Lon

                ' Advisory Init Time Radii
                CatForm = ExerWizard4Cats(AdvNum2, 0)
                Latit1 = .InitLat
                Longit1 = .InitLon
                Latit2 = .F12HrLat
                Longit2 = .F12HrLon

                GetWindRanges(Latit1, Longit1, Latit2, Longit2, TempVals, CatForm, S34kt1, S50kt1, S64kt1)

                .Init64NE = TempVals(1) * S64kt1
                .Init64SE = TempVals(2) * S64kt1
                .Init64SW = TempVals(3) * S64kt1
                .Init64NW = TempVals(4) * S64kt1
                .Init50NE = TempVals(1) * S50kt1
                .Init50SE = TempVals(2) * S50kt1
                .Init50SW = TempVals(3) * S50kt1
                .Init50NW = TempVals(4) * S50kt1
                .Init34NE = TempVals(1) * S34kt1
                .Init34SE = TempVals(2) * S34kt1
                .Init34SW = TempVals(3) * S34kt1
                .Init34NW = TempVals(4) * S34kt1

                ' 12hr Forecast Max Wind & Wind Radii
                CatForm = ExerWizard4Cats(AdvNum2, 1)
                GetMaxWind(CatForm, initmomax)
                AdvisoryTemp(AdvNum).F12HrMaxWind = initmomax
                Latit1 = .F12HrLat
                Longit1 = .F12HrLon
                Latit2 = .F24HrLat
                Longit2 = .F24HrLon

                GetWindRanges(Latit1, Longit1, Latit2, Longit2, TempVals, CatForm, S34kt1, S50kt1, S64kt1)

                .F12Hr64NE = TempVals(1) * S64kt1
                .F12Hr64SE = TempVals(2) * S64kt1
                .F12Hr64SW = TempVals(3) * S64kt1
                .F12Hr64NW = TempVals(4) * S64kt1
                .F12Hr50NE = TempVals(1) * S50kt1
                .F12Hr50SE = TempVals(2) * S50kt1
                .F12Hr50SW = TempVals(3) * S50kt1
                .F12Hr50NW = TempVals(4) * S50kt1
                .F12Hr34NE = TempVals(1) * S34kt1
                .F12Hr34SE = TempVals(2) * S34kt1
                .F12Hr34SW = TempVals(3) * S34kt1
                .F12Hr34NW = TempVals(4) * S34kt1

                '24hr Forecast Max Wind & Wind Radii
                CatForm = ExerWizard4Cats(AdvNum2, 2)

                GetMaxWind(CatForm, initmomax)
                AdvisoryTemp(AdvNum).F24HrMaxWind = initmomax

                Latit1 = .F24HrLat
                Longit1 = .F24HrLon
                Latit2 = .F36HrLat
                Longit2 = .F36HrLon

                GetWindRanges(Latit1, Longit1, Latit2, Longit2, TempVals, CatForm, S34kt1, S50kt1, S64kt1)

                .F24Hr64NE = TempVals(1) * S64kt1
                .F24Hr64SE = TempVals(2) * S64kt1
                .F24Hr64SW = TempVals(3) * S64kt1
                .F24Hr64NW = TempVals(4) * S64kt1
                .F24Hr50NE = TempVals(1) * S50kt1
                .F24Hr50SE = TempVals(2) * S50kt1
                .F24Hr50SW = TempVals(3) * S50kt1
                .F24Hr50NW = TempVals(4) * S50kt1
                .F24Hr34NE = TempVals(1) * S34kt1
                .F24Hr34SE = TempVals(2) * S34kt1
                .F24Hr34SW = TempVals(3) * S34kt1
                .F24Hr34NW = TempVals(4) * S34kt1


                '36hr Forecast Max Wind & Wind Radii
                CatForm = ExerWizard4Cats(AdvNum2, 3)

                GetMaxWind(CatForm, initmomax)
                AdvisoryTemp(AdvNum).F36HrMaxWind = initmomax

                Latit1 = .F36HrLat
                Longit1 = .F36HrLon
                Latit2 = .F48HrLat
                Longit2 = .F48HrLon
                GetWindRanges(Latit1, Longit1, Latit2, Longit2, TempVals, CatForm, S34kt1, S50kt1, S64kt1)

                .F36Hr64NE = TempVals(1) * S64kt1
                .F36Hr64SE = TempVals(2) * S64kt1
                .F36Hr64SW = TempVals(3) * S64kt1
                .F36Hr64NW = TempVals(4) * S64kt1
                .F36Hr50NE = TempVals(1) * S50kt1
                .F36Hr50SE = TempVals(2) * S50kt1
                .F36Hr50SW = TempVals(3) * S50kt1
                .F36Hr50NW = TempVals(4) * S50kt1
                .F36Hr34NE = TempVals(1) * S34kt1
                .F36Hr34SE = TempVals(2) * S34kt1
                .F36Hr34SW = TempVals(3) * S34kt1
                .F36Hr34NW = TempVals(4) * S34kt1

                '48hr Forecast Max Wind & Wind Radii
                CatForm = ExerWizard4Cats(AdvNum2, 4)

                GetMaxWind(CatForm, initmomax)
                AdvisoryTemp(AdvNum).F48HrMaxWind = initmomax
                Latit1 = .F48HrLat
                Longit1 = .F48HrLon
                Latit2 = .F72HrLat
                Longit2 = .F72HrLon

                GetWindRanges(Latit1, Longit1, Latit2, Longit2, TempVals, CatForm, S34kt1, S50kt1, S64kt1)

                .F48Hr64NE = TempVals(1) * S64kt1
                .F48Hr64SE = TempVals(2) * S64kt1
                .F48Hr64SW = TempVals(3) * S64kt1
                .F48Hr64NW = TempVals(4) * S64kt1
                .F48Hr50NE = TempVals(1) * S50kt1
                .F48Hr50SE = TempVals(2) * S50kt1
                .F48Hr50SW = TempVals(3) * S50kt1
                .F48Hr50NW = TempVals(4) * S50kt1
                .F48Hr34NE = TempVals(1) * S34kt1
                .F48Hr34SE = TempVals(2) * S34kt1
                .F48Hr34SW = TempVals(3) * S34kt1
                .F48Hr34NW = TempVals(4) * S34kt1

                '72hr Forecast Max Wind & Wind Radii
                CatForm = ExerWizard4Cats(AdvNum2, 5)
                GetMaxWind(CatForm, initmomax)
                AdvisoryTemp(AdvNum).F72HrMaxWind = initmomax
                Latit1 = .F72HrLat
                Longit1 = .F72HrLon
                Latit2 = .F96HrLat
                Longit2 = .F96HrLon

                GetWindRanges(Latit1, Longit1, Latit2, Longit2, TempVals, CatForm, S34kt1, S50kt1, S64kt1)

                .F72Hr64NE = TempVals(1) * S64kt1
                .F72Hr64SE = TempVals(2) * S64kt1
                .F72Hr64SW = TempVals(3) * S64kt1
                .F72Hr64NW = TempVals(4) * S64kt1
                .F72Hr50NE = TempVals(1) * S50kt1
                .F72Hr50SE = TempVals(2) * S50kt1
                .F72Hr50SW = TempVals(3) * S50kt1
                .F72Hr50NW = TempVals(4) * S50kt1
                .F72Hr34NE = TempVals(1) * S34kt1
                .F72Hr34SE = TempVals(2) * S34kt1
                .F72Hr34SW = TempVals(3) * S34kt1
                .F72Hr34NW = TempVals(4) * S34kt1

                '96hr Forecast Max Wind & Wind Radii
                CatForm = ExerWizard4Cats(AdvNum2, 6)
                GetMaxWind(CatForm, initmomax)
                AdvisoryTemp(AdvNum).F96HrMaxWind = initmomax
                Latit1 = .F96HrLat
                Longit1 = .F96HrLon
                Latit2 = .F120HrLat
                Longit2 = .F120HrLon

                GetWindRanges(Latit1, Longit1, Latit2, Longit2, TempVals, CatForm, S34kt1, S50kt1, S64kt1)

                .F96Hr64NE = TempVals(1) * S64kt1
                .F96Hr64SE = TempVals(2) * S64kt1
                .F96Hr64SW = TempVals(3) * S64kt1
                .F96Hr64NW = TempVals(4) * S64kt1
                .F96Hr50NE = TempVals(1) * S50kt1
                .F96Hr50SE = TempVals(2) * S50kt1
                .F96Hr50SW = TempVals(3) * S50kt1
                .F96Hr50NW = TempVals(4) * S50kt1
                .F96Hr34NE = TempVals(1) * S34kt1
                .F96Hr34SE = TempVals(2) * S34kt1
                .F96Hr34SW = TempVals(3) * S34kt1
                .F96Hr34NW = TempVals(4) * S34kt1

                '120hr Forecast Max Wind & Wind Radii
                CatForm = ExerWizard4Cats(AdvNum2, 7)
                GetMaxWind(CatForm, initmomax)
                AdvisoryTemp(AdvNum).F120HrMaxWind = initmomax
                Latit1 = .F96HrLat
                Longit1 = .F96HrLon
                Latit2 = .F120HrLat
                Longit2 = .F120HrLon

                GetWindRanges(Latit1, Longit1, Latit2, Longit2, TempVals, CatForm, S34kt1, S50kt1, S64kt1)

                .F120Hr64NE = TempVals(1) * S64kt1
                .F120Hr64SE = TempVals(2) * S64kt1
                .F120Hr64SW = TempVals(3) * S64kt1
                .F120Hr64NW = TempVals(4) * S64kt1
                .F120Hr50NE = TempVals(1) * S50kt1
                .F120Hr50SE = TempVals(2) * S50kt1
                .F120Hr50SW = TempVals(3) * S50kt1
                .F120Hr50NW = TempVals(4) * S50kt1
                .F120Hr34NE = TempVals(1) * S34kt1
                .F120Hr34SE = TempVals(2) * S34kt1
                .F120Hr34SW = TempVals(3) * S34kt1
                .F120Hr34NW = TempVals(4) * S34kt1

                ' Probabilities and watch and warning slots are set to zero for each record.
                For CondCnt = 0 To 63
                    .Probability(CondCnt) = 0
                Next
                For MiscNum2 = 0 To 10
                    .WatchWarnType(MiscNum2) = 0
                    .FromLoc(MiscNum2) = 0
                    .ToLoc(MiscNum2) = 0
                    .Basin(MiscNum2) = 0
                Next

            End With ' Adv Temp
        Next AdvNum
        ' Tells the writer how many AdvisoryTemp records to use.
        CurrentStormTotalRecords = lastadv

        ' In the three Pacific basins, when the initial longitude exceeds 180, all eight
        ' longitudes become 360 minus the value and are flagged in EastOrWestLon. Example: 190
        ' becomes 170 with the flag set. The test looks only at InitLon, so the forecast points
        ' follow it.
        If DefaultBasin = StormBasin.WestPac Or DefaultBasin = StormBasin.SouthPac Or DefaultBasin = StormBasin.CentPac Then
            For AdvNum = 1 To lastadv
                With AdvisoryTemp(AdvNum)
                    If .InitLon > 180 Then
                        .InitLon = 360 - .InitLon
                        .EastOrWestLon(0) = True

                        .F12HrLon = 360 - .F12HrLon
                        .EastOrWestLon(1) = True

                        .F24HrLon = 360 - .F24HrLon
                        .EastOrWestLon(2) = True

                        .F36HrLon = 360 - .F36HrLon
                        .EastOrWestLon(3) = True

                        .F48HrLon = 360 - .F48HrLon
                        .EastOrWestLon(4) = True

                        .F72HrLon = 360 - .F72HrLon
                        .EastOrWestLon(5) = True

                        .F96HrLon = 360 - .F96HrLon
                        .EastOrWestLon(6) = True

                        .F120HrLon = 360 - .F120HrLon
                        .EastOrWestLon(7) = True
                    Else
                        .EastOrWestLon(0) = False
                        .EastOrWestLon(1) = False
                        .EastOrWestLon(2) = False
                        .EastOrWestLon(3) = False
                        .EastOrWestLon(4) = False
                        .EastOrWestLon(5) = False
                        .EastOrWestLon(6) = False
                        .EastOrWestLon(7) = False
                    End If

                End With
            Next AdvNum
        End If

    End Sub

    ''' <summary>
    ''' Maps category 0 to 5 to a max wind in knots. Any other value leaves MW as the caller passed
    ''' it.
    ''' </summary>
    Private Sub GetMaxWind(ByVal ThisCat As Short, ByRef MW As Short)

        Select Case ThisCat
            Case 0
                MW = 50
            Case 1
                MW = 75
            Case 2
                MW = 90
            Case 3
                MW = 105
            Case 4
                MW = 125
            Case 5
                MW = 140
        End Select

    End Sub

    ''' <summary>
    ''' Returns quadrant factors NE, SE, SW and NW in DirecFac(1 To 4) and the 34, 50 and 64 kt
    ''' radii for a category. DirecFac is passed ByVal, but arrays are references, so the writes
    ''' land in the caller's TempVals.
    ''' </summary>
    Private Sub GetWindRanges(ByVal Lat1 As Single, ByVal Lon1 As Single, ByVal Lat2 As Single, ByVal Lon2 As Single, _
                              ByVal DirecFac() As Single, ByVal ThisCat As Short, ByRef CatRng34 As Short, _
                              ByRef CatRng50 As Short, ByRef CatRng64 As Short)

        Dim Azimuth As Short
        Dim StrForm As String = ""

        ' Only the azimuth from the first point to the second is used; the text form is ignored.
        mod_StormComputations.ComputeAzimuth(Lat1, Lon1, Lat2, Lon2, Azimuth, StrForm)

        ' The quadrant clockwise from the heading gets 1.0 and the one opposite it gets 0.5. For
        ' heading 45, SE gets 1.0 and NW gets 0.5. An azimuth outside 0 to 359 leaves the factors
        ' from the previous call.
        Select Case Azimuth
            Case 0 To 90
                DirecFac(1) = 0.75
                DirecFac(2) = 1.0
                DirecFac(3) = 0.75
                DirecFac(4) = 0.5
            Case 91 To 179
                DirecFac(1) = 0.5
                DirecFac(2) = 0.75
                DirecFac(3) = 1.0
                DirecFac(4) = 0.75
            Case 180 To 240
                DirecFac(1) = 0.75
                DirecFac(2) = 0.5
                DirecFac(3) = 0.75
                DirecFac(4) = 1.0
            Case 241 To 359
                DirecFac(1) = 1.0
                DirecFac(2) = 0.75
                DirecFac(3) = 0.5
                DirecFac(4) = 0.75
        End Select

        ' Category 0 has a 64 kt radius of 0, so its 64 kt quadrant radii are all zero. A category
        ' outside 0 to 5 leaves the ByRef radii at the caller's earlier values.
        Select Case ThisCat
            Case 0
                CatRng34 = 60
                CatRng50 = 30
                CatRng64 = 0
            Case 1
                CatRng34 = 100
                CatRng50 = 50
                CatRng64 = 15
            Case 2
                CatRng34 = 150
                CatRng50 = 75
                CatRng64 = 25
            Case 3
                CatRng34 = 180
                CatRng50 = 90
                CatRng64 = 30
            Case 4
                CatRng34 = 200
                CatRng50 = 100
                CatRng64 = 40
            Case 5
                CatRng34 = 225
                CatRng50 = 120
                CatRng64 = 50
        End Select

    End Sub

End Class
