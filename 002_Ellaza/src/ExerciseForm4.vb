''' <summary>
''' Drives the fourth page of the exercise track wizard, where each advisory gets seven forecast
''' lead positions and categories built from the positions and categories entered on page 3. When
''' the page is shown, ExerciseForm4_VisibleChanged builds a track for every advisory flagged as
''' new, projecting points along a bearing from the advisory's position. It stores them in shared
''' arrays as both a working copy and a reset copy. FillExerciseForm4Boxes copies one advisory's
''' working points into the text boxes, category lists and movement labels; the navigation and reset
''' handlers call it and then redraw through the map connector, while the adjustment buttons only
''' set a code and redraw. The map object is handed from page to page through mapConnector, and the
''' shared ExerciseWizardOn and MovingBetweenExerWizardForms flags decide whether closing this page
''' hides the whole wizard.
''' </summary>
Public Class ExerciseForm4

    ''' <summary>
    ''' Rounded hourly speed of advisory 1's leg to advisory 2, written only when advisory 1 is
    ''' rebuilt in VisibleChanged.
    ''' </summary>
    Private FirstSpeed As Single
    ''' <summary>
    ''' Declared WithEvents so _mapMaster_MapLocationClicked follows whichever map object is
    ''' assigned through mapConnector.
    ''' </summary>
    Private WithEvents _mapMaster As mapDraw_ThinkGeoV6

    Public Property mapConnector() As mapDraw_ThinkGeoV6
        Get
            Return _mapMaster
        End Get
        Set(ByVal value As mapDraw_ThinkGeoV6)
            _mapMaster = value
        End Set
    End Property

    Private Sub NextStepBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextStepBtn.Click
        ' The flag is set before Close so ExerciseForm4_FormClosing does not hide the wizard, and
        ' page 5 receives the same map object.
        MovingBetweenExerWizardForms = True
        Me.Close()
        ExerciseForm5.mapConnector = mapConnector
        ExerciseForm5.Show()
        ExerciseForm5.TopMost = True
    End Sub

    Private Sub PrevStepBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrevStepBtn.Click
        ' Same hand-off as NextStepBtn_Click, back to page 3.
        MovingBetweenExerWizardForms = True
        Me.Close()
        ExerciseForm3.mapConnector = mapConnector
        ExerciseForm3.Show()
        ExerciseForm3.TopMost = True
    End Sub

    Private Sub ExerciseForm4_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The wizard stays up only when it is on and a page change is under way; any other close,
        ' including one after CancelBtn clears ExerciseWizardOn, hides it.
        If ExerciseWizardOn = False Or MovingBetweenExerWizardForms = False Then
            Ellaza.HideExerciseWizard()
        End If
    End Sub

    Private Sub ExerciseForm4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Ellaza.TopMost = False
    End Sub

    'Reset track
    Private Sub ResetBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetBtn.Click
        ' Restores the seven lead points of the current advisory from the copy taken when its
        ' track was built; categories and the starting point in column 0 are left as they are.
        Dim tempadvy, i As Short

        For i = 1 To 7
            ExerWizard4Fcsts(ExerciseThisAdvisory, i).Lat = ResetWizard4Fcsts(ExerciseThisAdvisory, i).Lat
            ExerWizard4Fcsts(ExerciseThisAdvisory, i).Lon = ResetWizard4Fcsts(ExerciseThisAdvisory, i).Lon
        Next i
        tempadvy = ExerciseThisAdvisory
        FillExerciseForm4Boxes(tempadvy)
        mapConnector.DrawWizardStorm(4)

    End Sub

    Private Sub BendLeftBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BendLeftBtn.Click
        ' Each adjustment button only records its code (1 stretch, 2 contract, 3 bend left, 4 bend
        ' right, 5 rotate left, 6 rotate right), calls GetExerciseWizardPoint with two locals that
        ' are not read again here, and redraws page 4.
        ExerFcstAdjustType = 3
        Dim ClickLon, ClickLat As Single
        GetExerciseWizardPoint(ClickLon, ClickLat)

        mapConnector.DrawWizardStorm(4)
    End Sub

    Private Sub BendRightBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BendRightBtn.Click
        ExerFcstAdjustType = 4
        Dim ClickLon, ClickLat As Single
        GetExerciseWizardPoint(ClickLon, ClickLat)
        mapConnector.DrawWizardStorm(4)

    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Dim answr As MsgBoxResult
        Dim MsgText As String = ""
        MsgText = "Do you want to exit the Track Wizard?"

        answr = MsgBox(MsgText, MsgBoxStyle.YesNo)
        If answr = MsgBoxResult.No Then
            Exit Sub
        End If

        ' Cleared before Close so ExerciseForm4_FormClosing treats this as leaving the wizard
        ' rather than a page change.
        ExerciseWizardOn = False
        Me.Close()

    End Sub

    Private Sub ContractBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContractBtn.Click
        ExerFcstAdjustType = 2
        Dim ClickLon, ClickLat As Single
        GetExerciseWizardPoint(ClickLon, ClickLat)
        mapConnector.DrawWizardStorm(4)

    End Sub

    Private Sub StretchBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StretchBtn.Click
        ExerFcstAdjustType = 1
        Dim ClickLon, ClickLat As Single
        GetExerciseWizardPoint(ClickLon, ClickLat)
        mapConnector.DrawWizardStorm(4)

    End Sub

    Private Sub RotateLeftBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RotateLeftBtn.Click
        ExerFcstAdjustType = 5
        Dim ClickLon, ClickLat As Single
        GetExerciseWizardPoint(ClickLon, ClickLat)
        mapConnector.DrawWizardStorm(4)


    End Sub

    Private Sub RotateRightBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RotateRightBtn.Click
        ExerFcstAdjustType = 6
        Dim ClickLon, ClickLat As Single
        GetExerciseWizardPoint(ClickLon, ClickLat)
        mapConnector.DrawWizardStorm(4)

    End Sub

    Private Sub NextAdvyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextAdvyBtn.Click
        Dim TimeZ As String = ""
        Dim DateText As String = ""
        Dim tempadvy As Short

        ' Clamped at the last regular advisory with a beep; the label and boxes are refreshed even
        ' at the limit.
        ExerciseThisAdvisory = ExerciseThisAdvisory + 1
        If ExerciseThisAdvisory > ExerciseNumRegAdvys Then
            ExerciseThisAdvisory = ExerciseNumRegAdvys
            Beep()
        End If
        ' Advisories are 6 hours apart and the time group cycles through four entries from
        ' ExerciseDTGStartIndex; with start index 2 and advisory 3 the date is begin date plus 12
        ' hours and the group is ExerciseTimeGrp((2 + 3 - 1) Mod 4), that is ExerciseTimeGrp(0).
        DateText = "   " & Format(DateAdd("h", 6 * (ExerciseThisAdvisory - 1), ExerciseBeginDate), "MM/dd/yy") & "  " & ExerciseTimeGrp(((ExerciseDTGStartIndex + ExerciseThisAdvisory) - 1) Mod 4)
        AdvisoryLabel.Text = "Advisory #" & Str(ExerciseThisAdvisory) & " of" & Str(ExerciseNumRegAdvys) & " " & DateText
        tempadvy = ExerciseThisAdvisory

        FillExerciseForm4Boxes(tempadvy)
        mapConnector.DrawWizardStorm(4)

    End Sub

    Private Sub PrevAdvyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrevAdvyBtn.Click
        Dim TimeZ As String = ""
        Dim DateText As String = ""
        Dim tempadvy As Short

        ' Mirror of NextAdvyBtn_Click, clamped at advisory 1.
        ExerciseThisAdvisory = ExerciseThisAdvisory - 1
        If ExerciseThisAdvisory < 1 Then
            ExerciseThisAdvisory = 1
            Beep()
        End If
        DateText = "   " & Format(DateAdd("h", 6 * (ExerciseThisAdvisory - 1), ExerciseBeginDate), "MM/dd/yy") & "  " & ExerciseTimeGrp(((ExerciseDTGStartIndex + ExerciseThisAdvisory) - 1) Mod 4)
        AdvisoryLabel.Text = "Advisory #" & Str(ExerciseThisAdvisory) & " of" & Str(ExerciseNumRegAdvys) & " " & DateText
        tempadvy = ExerciseThisAdvisory

        FillExerciseForm4Boxes(tempadvy)
        mapConnector.DrawWizardStorm(4)

    End Sub

    Private Sub ExerciseForm4_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged

        Dim bearng As Short
        Dim dist As Short
        Dim dist2 As Short
        Dim psn As Short
        Dim distb As String = ""
        Dim distLat As Single
        Dim distLon As Single
        Dim IntersectLat As Single
        Dim IntersectLon As Single
        Dim PrevLat As Single
        Dim PrevLon As Single
        Dim MsgText As String = ""
        Dim TimeZ As String = ""
        Dim DateText As String = ""
        Dim adv, j As Short

        ' VisibleChanged also fires on hiding; everything below runs only when the page is shown.
        If Me.Visible = False Then Exit Sub
        TimeZ = ""
        DateText = ""
        MsgText = ""

        Me.Top = 50
        Me.Left = 20

        ExerciseWizardActivePanel = 4
        ' Each showing restarts on advisory 1.
        ExerciseThisAdvisory = 1

        ' The outer loop adds the values 0 to 5 five times to each of the seven lists on every
        ' showing; since FillExerciseForm4Boxes sets SelectedIndex straight from a category,
        ' category n selects an item reading n.
        For psn = 0 To 4
            For j = 0 To 5
                CatList0.Items.Add(Str(j))
                CatList1.Items.Add(Str(j))
                CatList2.Items.Add(Str(j))
                CatList3.Items.Add(Str(j))
                CatList4.Items.Add(Str(j))
                CatList5.Items.Add(Str(j))
                CatList6.Items.Add(Str(j))
            Next
        Next

        ' The shared arrays are sized once, on the first showing, with column 0 for the advisory's
        ' own position and columns 1 to 7 for the leads; later showings keep their contents.
        If ExerciseForm4FirstTimeThru = True Then
            ReDim ExerWizard4Fcsts(ExerciseNumRegAdvys, 7)
            ReDim ExerWizard4Cats(ExerciseNumRegAdvys, 7)
            ReDim ResetWizard4Fcsts(ExerciseNumRegAdvys, 7)
            ExerciseForm4FirstTimeThru = False
            ReDim ExerInitSpeed(ExerciseNumRegAdvys)
        End If
        Dim eN As Integer = ExerciseNumRegAdvys
        Dim AzMinusInterval As Short
        Dim psn1 As Short
        Dim tHR As Short
        Dim tHR0 As Short
        Dim iX As Single
        Dim iY As Single
        Dim ExtLat As Single
        Dim ExtLon As Single
        For psn = 1 To eN
            ' The column-0 category is copied from page 3 for every advisory, even those whose
            ' track is not rebuilt.
            ExerWizard4Cats(psn, 0) = ExerWizard3Cats(psn)
            ' Only advisories flagged new get a track; clearing the flag lets a later showing keep
            ' the existing points.
            If ExerciseFcstsNew(psn) Then
                ExerciseFcstsNew(psn) = False
                If psn < ExerciseNumRegAdvys Then
                    ' Longitudes are made negative in the page-3 arrays themselves, for this
                    ' advisory and the next, before any use.
                    If ExerWizard3Lons(psn) > 0 Then ExerWizard3Lons(psn) *= -1
                    Dim Lat1 As Single = ExerWizard3Lats(psn)
                    Dim Lon1 As Single = ExerWizard3Lons(psn)
                    ExerWizard4Fcsts(psn, 0).Lat = Lat1
                    ExerWizard4Fcsts(psn, 0).Lon = Lon1
                    If ExerWizard3Lons(psn + 1) > 0 Then ExerWizard3Lons(psn + 1) *= -1
                    Dim Lat2 As Single = ExerWizard3Lats(psn + 1)
                    Dim Lon2 As Single = ExerWizard3Lons(psn + 1)

                    ' Starting heading is the bearing to the next advisory minus 10 degrees,
                    ' wrapped to 0 to 359; a bearing of 5 gives -5 + 360 = 355.
                    ComputeAzimuth(Lat1, Lon1, Lat2, Lon2, bearng, distb)
                    AzMinusInterval = bearng - 10
                    If AzMinusInterval < 0 Then AzMinusInterval += 360

                    ' Distance to the next advisory, 6 hours later, gives an hourly speed rounded
                    ' by CInt; a distance of 75 gives 12.5, which rounds to 12.
                    ComputeDistance(ExerWizard3Lons(psn), ExerWizard3Lats(psn), ExerWizard3Lons(psn + 1), ExerWizard3Lats(psn + 1), dist, dist2)
                    distLat = CInt(dist / 6)
                    If psn = 1 Then FirstSpeed = distLat
                    ExerInitSpeed(psn) = distLat
                    Dim HrlySpeedStr As String = "009021033045069093117"
                    psn1 = psn
                    ' Lead j looks ahead 2, 4, 6, 8, 12, 16 or 20 advisories, which at 6 hours
                    ' each is 12 to 120 hours.
                    For j = 1 To 7
                        Dim HrsBtwn As Single = 12
                        Select Case j
                            Case 1
                                tHR0 = psn + 2
                            Case 2
                                tHR0 = psn + 4
                            Case 3
                                tHR0 = psn + 6
                            Case 4
                                tHR0 = psn + 8
                            Case 5
                                tHR0 = psn + 12
                            Case 6
                                tHR0 = psn + 16
                            Case 7
                                tHR0 = psn + 20
                        End Select
                        tHR = tHR0
                        ' Beyond the last advisory the target is clamped to it and an offset
                        ' repeats the last advisory-to-advisory step once per missing advisory;
                        ' with 10 advisories, psn 5 and lead 7, tHR0 is 25 and the step is
                        ' repeated 15 times.
                        If tHR0 > ExerciseNumRegAdvys Then
                            tHR = ExerciseNumRegAdvys
                            iX = ExerWizard3Lons(tHR) - ExerWizard3Lons(tHR - 1)
                            iY = ExerWizard3Lats(tHR) - ExerWizard3Lats(tHR - 1)
                            ExtLat = iY * (tHR0 - ExerciseNumRegAdvys)
                            ExtLon = iX * (tHR0 - ExerciseNumRegAdvys)
                        Else
                            ExtLon = 0
                            ExtLat = 0
                        End If
                        ' Speed is recomputed over the hours to the clamped target; with psn 9 of
                        ' 10 and lead 1, tHR is 10 and HrsBtwn is 6.
                        HrsBtwn = (tHR - psn1) * 6 'distance is miles - we will keep it that way
                        If HrsBtwn > 0 Then
                            ComputeDistance(ExerWizard3Lons(psn1), ExerWizard3Lats(psn1), ExerWizard3Lons(tHR), ExerWizard3Lats(tHR), dist, dist2)
                            distLat = CInt(dist / HrsBtwn)
                        End If
                        ' With no offset the heading is re-aimed at the target minus 10 degrees;
                        ' with one, the bearing is taken toward the previous lead point shifted by
                        ' the offset. A zero last step also gives a zero offset and takes the
                        ' first branch.
                        If ExtLat = 0 And ExtLon = 0 Then
                            ComputeAzimuth(ExerWizard3Lats(psn1), ExerWizard3Lons(psn1), ExerWizard3Lats(tHR) + ExtLat, ExerWizard3Lons(tHR) + ExtLon, bearng, distb)
                            AzMinusInterval = bearng - 10
                            If AzMinusInterval < 0 Then AzMinusInterval += 360
                        Else
                            ComputeAzimuth(ExerWizard3Lats(psn1), ExerWizard3Lons(psn1), PrevLat + ExtLat, PrevLon + ExtLon, bearng, distb)
                        End If

                        ' Mid reads the j-th three-digit group, so j = 2 reads characters 4 to 6,
                        ' giving 21; the seven values 9, 21, 33, 45, 69, 93, 117 each equal the
                        ' lead's hours less 3.
                        Dim rate As Short = Val(Mid(HrlySpeedStr, (j * 3) - 2, 3))
                        ' For speed 12 and j = 2 the range passed on is 21 × 12 / 60 = 4.2.
                        distLon = rate * distLat / 60

                        ' Every lead is projected from the advisory's own position, not chained
                        ' from the previous lead.
                        ComputeAzRanLatLon(AzMinusInterval, distLon, Lat1, Lon1, IntersectLat, IntersectLon)

                        ' Formatting to one decimal in the invariant culture and reading back with
                        ' Val rounds to tenths with a dot separator, so 25.347 becomes 25.3.
                        IntersectLat = Val(IntersectLat.ToString("##.#", System.Globalization.CultureInfo.InvariantCulture))
                        IntersectLon = Val(IntersectLon.ToString("###.#", System.Globalization.CultureInfo.InvariantCulture))
                        ExerWizard4Fcsts(psn, j).Lat = IntersectLat
                        ExerWizard4Fcsts(psn, j).Lon = IntersectLon

                        ' Used by the offset branch of the next lead's bearing.
                        PrevLat = IntersectLat
                        PrevLon = IntersectLon
                        ' This copy is what ResetBtn_Click restores.
                        ResetWizard4Fcsts(psn, j).Lat = IntersectLat
                        ResetWizard4Fcsts(psn, j).Lon = IntersectLon
                        ' Each lead takes the page-3 category of its clamped target advisory.
                        ExerWizard4Cats(psn, j) = ExerWizard3Cats(tHR)
                    Next j
                Else
                    ' The last advisory has no next position, so it reuses AzMinusInterval and
                    ' distLat as left by the last advisory processed earlier in this loop, or zero
                    ' if none was, and every lead copies the column-0 category.
                    psn1 = ExerciseNumRegAdvys
                    Dim Lat1 As Single = ExerWizard3Lats(psn1)
                    Dim Lon1 As Single = ExerWizard3Lons(psn1)
                    ExerWizard4Fcsts(psn1, 0).Lat = Lat1
                    ExerWizard4Fcsts(psn1, 0).Lon = Lon1

                    Dim HrlySpeedStr As String = "009021033045069093117"
                    For j = 1 To 7
                        Dim rate As Short = Val(Mid(HrlySpeedStr, (j * 3) - 2, 3))
                        distLon = rate * distLat / 60

                        ComputeAzRanLatLon(AzMinusInterval, distLon, Lat1, Lon1, IntersectLat, IntersectLon)

                        IntersectLat = Val(IntersectLat.ToString("##.#", System.Globalization.CultureInfo.InvariantCulture))
                        IntersectLon = Val(IntersectLon.ToString("###.#", System.Globalization.CultureInfo.InvariantCulture))
                        ExerWizard4Fcsts(psn1, j).Lat = IntersectLat
                        ExerWizard4Fcsts(psn1, j).Lon = IntersectLon
                        ResetWizard4Fcsts(psn1, j).Lat = IntersectLat
                        ResetWizard4Fcsts(psn1, j).Lon = IntersectLon
                        ExerWizard4Cats(psn1, j) = ExerWizard4Cats(psn1, 0)
                    Next j
                End If
                ' The last advisory has no leg of its own, so its starting speed copies the
                ' previous advisory's.
                If psn = ExerciseNumRegAdvys Then ExerInitSpeed(psn) = ExerInitSpeed(psn - 1)

            End If
        Next

        ' The page always opens on advisory 1, so the label uses the begin date and time group 0
        ' directly.
        adv = 1
        FillExerciseForm4Boxes(adv)

        DateText = "   " & Format(ExerciseBeginDate, "MM/dd/yy") & "  " & ExerciseTimeGrp(0)
        AdvisoryLabel.Text = "Advisory #" & Str(ExerciseThisAdvisory) & " of" & Str(ExerciseNumRegAdvys) & " " & DateText
        ExerciseWizardOn = True
        mapConnector.DrawWizardStorm(4)
        ' Cleared after showing, so a later close hides the wizard unless a navigation button sets
        ' the flag again.
        MovingBetweenExerWizardForms = False
    End Sub
    ''' <summary>
    ''' Rows 1 to 7 show leads 1 to 7 of ExerAdvy; each row's movement figure uses the distance from
    ''' the preceding point, with row 1 measured from column 0. The divisors 9, 12, 12, 12, 24, 24,
    ''' 24 equal the gaps between consecutive rate values used when the track was built.
    ''' </summary>
    Sub FillExerciseForm4Boxes(ByVal ExerAdvy As Short)

        Dim dist As Short
        Dim dist2 As Short
        Dim psn As Short
        Dim ExerFcst As Short
        Dim HrlySpeedStr As String = "09121212242424"
        Dim ExerAdvyX As Short
        ExerAdvyX = ExerAdvy
        psn = 1
        ' Str puts a leading space before non-negative values and uses a dot, so a latitude shows
        ' as " 25.3" and a western longitude as "-80.3".
        LatText0.Text = Str(ExerWizard4Fcsts(ExerAdvyX, psn).Lat)
        LonText0.Text = Str(ExerWizard4Fcsts(ExerAdvyX, psn).Lon)
        ' The category must be a valid index into the list, which holds at least 30 items once the
        ' page has been shown.
        CatList0.SelectedIndex = ExerWizard4Cats(ExerAdvyX, psn)

        ComputeDistance(ExerWizard4Fcsts(ExerAdvyX, psn - 1).Lon, ExerWizard4Fcsts(ExerAdvyX, psn - 1).Lat, ExerWizard4Fcsts(ExerAdvyX, psn).Lon, ExerWizard4Fcsts(ExerAdvyX, psn).Lat, dist, dist2)

        ExerFcst = Val(Mid(HrlySpeedStr, (psn * 2) - 1, 2))
        Dim distrate As Single = CInt(dist / ExerFcst)
        ' The distance over the divisor is rounded by CInt, scaled by 1.1502 and rounded again; a
        ' distance of 180 on row 2 gives 180 / 12 = 15, then 17.25, shown as "(17)".
        MovementLabel0.Text = "(" & Trim(Str(CInt(distrate * 1.1502))) & ")"

        ' Rows 2 to 7 repeat the same steps with the next psn and the matching controls.
        psn = 2
        LatText1.Text = Str(ExerWizard4Fcsts(ExerAdvyX, psn).Lat)
        LonText1.Text = Str(ExerWizard4Fcsts(ExerAdvyX, psn).Lon)
        CatList1.SelectedIndex = ExerWizard4Cats(ExerAdvyX, psn)

        ComputeDistance(ExerWizard4Fcsts(ExerAdvyX, psn - 1).Lon, ExerWizard4Fcsts(ExerAdvyX, psn - 1).Lat, ExerWizard4Fcsts(ExerAdvyX, psn).Lon, ExerWizard4Fcsts(ExerAdvyX, psn).Lat, dist, dist2)

        ExerFcst = Val(Mid(HrlySpeedStr, (psn * 2) - 1, 2))
        distrate = CInt(dist / ExerFcst)
        MovementLabel1.Text = "(" & Trim(Str(CInt(distrate * 1.1502))) & ")"
        psn = 3
        LatText2.Text = Str(ExerWizard4Fcsts(ExerAdvyX, psn).Lat)
        LonText2.Text = Str(ExerWizard4Fcsts(ExerAdvyX, psn).Lon)
        CatList2.SelectedIndex = ExerWizard4Cats(ExerAdvyX, psn)

        ComputeDistance(ExerWizard4Fcsts(ExerAdvyX, psn - 1).Lon, ExerWizard4Fcsts(ExerAdvyX, psn - 1).Lat, ExerWizard4Fcsts(ExerAdvyX, psn).Lon, ExerWizard4Fcsts(ExerAdvyX, psn).Lat, dist, dist2)

        ExerFcst = Val(Mid(HrlySpeedStr, (psn * 2) - 1, 2))
        distrate = CInt(dist / ExerFcst)
        MovementLabel2.Text = "(" & Trim(Str(CInt(distrate * 1.1502))) & ")"

        psn = 4
        LatText3.Text = Str(ExerWizard4Fcsts(ExerAdvyX, psn).Lat)
        LonText3.Text = Str(ExerWizard4Fcsts(ExerAdvyX, psn).Lon)
        CatList3.SelectedIndex = ExerWizard4Cats(ExerAdvyX, psn)

        ComputeDistance(ExerWizard4Fcsts(ExerAdvyX, psn - 1).Lon, ExerWizard4Fcsts(ExerAdvyX, psn - 1).Lat, ExerWizard4Fcsts(ExerAdvyX, psn).Lon, ExerWizard4Fcsts(ExerAdvyX, psn).Lat, dist, dist2)

        ExerFcst = Val(Mid(HrlySpeedStr, (psn * 2) - 1, 2))
        distrate = CInt(dist / ExerFcst)
        MovementLabel3.Text = "(" & Trim(Str(CInt(distrate * 1.1502))) & ")"
        psn = 5
        LatText4.Text = Str(ExerWizard4Fcsts(ExerAdvyX, psn).Lat)
        LonText4.Text = Str(ExerWizard4Fcsts(ExerAdvyX, psn).Lon)
        CatList4.SelectedIndex = ExerWizard4Cats(ExerAdvyX, psn)

        ComputeDistance(ExerWizard4Fcsts(ExerAdvyX, psn - 1).Lon, ExerWizard4Fcsts(ExerAdvyX, psn - 1).Lat, ExerWizard4Fcsts(ExerAdvyX, psn).Lon, ExerWizard4Fcsts(ExerAdvyX, psn).Lat, dist, dist2)

        ExerFcst = Val(Mid(HrlySpeedStr, (psn * 2) - 1, 2))
        distrate = CInt(dist / ExerFcst)
        MovementLabel4.Text = "(" & Trim(Str(CInt(distrate * 1.1502))) & ")"

        psn = 6
        LatText5.Text = Str(ExerWizard4Fcsts(ExerAdvyX, psn).Lat)
        LonText5.Text = Str(ExerWizard4Fcsts(ExerAdvyX, psn).Lon)
        CatList5.SelectedIndex = ExerWizard4Cats(ExerAdvyX, psn)

        ComputeDistance(ExerWizard4Fcsts(ExerAdvyX, psn - 1).Lon, ExerWizard4Fcsts(ExerAdvyX, psn - 1).Lat, ExerWizard4Fcsts(ExerAdvyX, psn).Lon, ExerWizard4Fcsts(ExerAdvyX, psn).Lat, dist, dist2)

        ExerFcst = Val(Mid(HrlySpeedStr, (psn * 2) - 1, 2))
        distrate = CInt(dist / ExerFcst)
        MovementLabel5.Text = "(" & Trim(Str(CInt(distrate * 1.1502))) & ")"

        psn = 7
        LatText6.Text = Str(ExerWizard4Fcsts(ExerAdvyX, psn).Lat)
        LonText6.Text = Str(ExerWizard4Fcsts(ExerAdvyX, psn).Lon)
        CatList6.SelectedIndex = ExerWizard4Cats(ExerAdvyX, psn)

        ComputeDistance(ExerWizard4Fcsts(ExerAdvyX, psn - 1).Lon, ExerWizard4Fcsts(ExerAdvyX, psn - 1).Lat, ExerWizard4Fcsts(ExerAdvyX, psn).Lon, ExerWizard4Fcsts(ExerAdvyX, psn).Lat, dist, dist2)

        ExerFcst = Val(Mid(HrlySpeedStr, (psn * 2) - 1, 2))
        distrate = CInt(dist / ExerFcst)
        MovementLabel6.Text = "(" & Trim(Str(CInt(distrate * 1.1502))) & ")"

    End Sub

    Private Sub _mapMaster_MapLocationClicked(ByVal whereClicked As LatLonPoint) Handles _mapMaster.MapLocationClicked
        ' Only the visible page redraws on a map click; the clicked position is not used here.
        If Me.Visible = False Then Exit Sub
        mapConnector.DrawWizardStorm(4)

    End Sub

End Class
