Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module RiskProfile2

#Region "riskprofilecounty routines"
    ''' <summary>
    ''' Sets StateResult and StateResultAmount for the current RPGroup and RPCriteria from
    ''' RPMaxAdjustedCat and the next-36-hour forward speed. It first makes sure EvacZoneUpOneCat
    ''' has run for its own entry.
    ''' </summary>
    Public Sub StateMEOWInlandExtentOf64KtVA()
        'this routine is for states where windfield extent is an issue
        'the reason this has to be a special routine instead of a miscellaneous risk profile
        'entry is more for several reasons:  
        'first is that the evaczoneuponecat routine is also called and it needs to know the riskprofile group and
        'riskprofile criteria
        'second is that storing a max amount of content text for a positive result does not appear to be able
        'to adequately store the varying results needed for the output text.
        'third the format is difficult to support
        Try
            Dim LastRPGroup As Short
            Dim LastRPCriteria As Short
            ' Every EVACZONEUPONECAT entry is visited, but the call is skipped once
            ' EvacZoneUpOneCatDone is True.
            For i As Short = 1 To NumberLocalGroups
                For j As Short = 1 To NumLocalCriteria(i)
                    If UCase(LocalCriteriaRoutine(i, j)) = "EVACZONEUPONECAT" Then
                        ' Save the caller's group and criteria and point them at the
                        ' EVACZONEUPONECAT entry while that routine runs, then restore them.
                        ' StateResult below is written to the caller's entry, not to the one found
                        ' here.
                        LastRPGroup = RPGroup
                        LastRPCriteria = RPCriteria
                        RPGroup = i
                        RPCriteria = j
                        If EvacZoneUpOneCatDone = False Then
                            RiskProfile.EvacZoneUpOneCat()
                        End If
                        RPGroup = LastRPGroup
                        RPCriteria = LastRPCriteria
                    End If

                Next
            Next
            Dim criteria_Renamed As String = " Coastal counties only"
            Dim criteria2 As String = " 1 to 5 inland counties"
            Dim criteria3 As String = " Greater than 5 inland counties"
            Dim k As Short = 2
            Dim h As Short
            h = FwdSpeedNext36Hrs

            ' A lower StateResult means a wider inland extent: 1 for more than 5 inland counties,
            ' 2 for 1 to 5, and 3 for coastal only. For example, category 2 at a speed of 25 gives
            ' 2, and at 31 it gives 1. At exactly 30 or 20 the lower bracket applies, since the
            ' tests are strict. Categories outside 0 to 5 set nothing, yet the done flag is still
            ' set.
            Select Case RPMaxAdjustedCat
                Case 0, 1
                    StateResult(RPGroup, RPCriteria) = 3
                    StateResultAmount(RPGroup, RPCriteria) = criteria_Renamed
                Case 2
                    If h > 30 Then
                        StateResult(RPGroup, RPCriteria) = 1
                        StateResultAmount(RPGroup, RPCriteria) = criteria3
                    Else
                        If h > 20 Then
                            StateResult(RPGroup, RPCriteria) = 2
                            StateResultAmount(RPGroup, RPCriteria) = criteria2
                        Else
                            StateResult(RPGroup, RPCriteria) = 3
                            StateResultAmount(RPGroup, RPCriteria) = criteria_Renamed
                        End If
                    End If

                Case 3
                    If h > 10 Then
                        StateResult(RPGroup, RPCriteria) = 1
                        StateResultAmount(RPGroup, RPCriteria) = criteria3
                    Else
                        StateResult(RPGroup, RPCriteria) = 2
                        StateResultAmount(RPGroup, RPCriteria) = criteria2
                    End If

                Case 4, 5
                    StateResult(RPGroup, RPCriteria) = 1
                    StateResultAmount(RPGroup, RPCriteria) = criteria3
            End Select
            StateMEOWInlandExtentOf64KtVADone = True
        Catch ex As Exception
            Dim ls_message As String
            ls_message = "error in risk profile routine StateInlandExtentMEOWVA"
            MsgBox(ls_message)
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Fills the risk profile page from either the floating report form or the given tab page. The
    ''' first two characters of RPStateFile pick the logo, while RiskStateAbbrev drives the county
    ''' list and matching. Each control is looked up by name among direct children only. If one is
    ''' missing, its variable stays Nothing and its first use below throws. The Catch then
    ''' shows a message and ends the routine with the later steps undone.
    ''' </summary>
    Public Sub LoadRPStateSpecificItems(ByVal RPStateFile As String, ByVal ThisTabPage As Object)
        Dim i As Short
        Dim iTotal As Short
        Dim listreference As System.Windows.Forms.ListBox = Nothing
        Dim iEvacCounty As Short
        Dim RPRiskArea As System.Windows.Forms.Button = Nothing
        Dim riskstormbutton As System.Windows.Forms.Button = Nothing
        Dim RPEvacCharacteristics As System.Windows.Forms.Button = Nothing
        Dim RPOtherConsiderations As System.Windows.Forms.Button = Nothing
        Dim RPOneWays As System.Windows.Forms.Button = Nothing
        Dim TextArray(5) As String
        Dim j As Short
        Dim iFirstHyphen As Short
        Dim LogoImage As System.Windows.Forms.PictureBox

        Dim ReferenceCombo As System.Windows.Forms.ComboBox = Nothing
        ' Uppercased so a lowercase file prefix still matches the logo cases below.
        Dim RPstate As String = UCase(VB.Left(RPStateFile, 2))
        Try
            RPRiskArea = Nothing
            riskstormbutton = Nothing
            RPEvacCharacteristics = Nothing
            RPOtherConsiderations = Nothing
            RPOneWays = Nothing

            If CurrentReportLocation = ReportLocation.Floating Then
                'floating form
                For Each ctrl As System.Windows.Forms.Control In FloatingReportForm.Controls
                    If ctrl.Name = "riskprofileemlogobox" Then
                        LogoImage = ctrl
                        ' Only VA, FL and NY set a logo; any other state leaves the picture box as
                        ' it was.
                        Select Case RPstate
                            Case "VA"
                                LogoImage.BorderStyle = BorderStyle.None
                                LogoImage.Image = Ellaza.RPImagesList.Images(1)
                            Case "FL"

                                LogoImage.BorderStyle = BorderStyle.None
                                LogoImage.Image = Ellaza.RPImagesList.Images(2)
                            Case "NY"
                                LogoImage.BorderStyle = BorderStyle.None
                                LogoImage.Image = Ellaza.RPImagesList.Images(3)
                        End Select
                        Exit For
                    End If
                Next
                For Each ctrl As System.Windows.Forms.Control In FloatingReportForm.Controls
                    If ctrl.Name = "riskprofileboxcountylist" Then
                        listreference = ctrl
                        Exit For
                    End If
                Next
                For Each ctrl As System.Windows.Forms.Control In FloatingReportForm.Controls
                    If ctrl.Name = "riskprofilebottombuttonreferenceslist" Then
                        ReferenceCombo = ctrl
                        Exit For
                    End If
                Next
                For Each ctrl As System.Windows.Forms.Control In FloatingReportForm.Controls
                    If ctrl.Name = "riskprofilebuttonriskareadefinition" Then
                        RPRiskArea = ctrl
                        TextArray(1) = StateGroupTitle(1)
                        Exit For
                    End If
                Next
                For Each ctrl As System.Windows.Forms.Control In FloatingReportForm.Controls
                    If ctrl.Name = "riskprofilebuttonstormintensity" Then
                        riskstormbutton = ctrl
                        TextArray(2) = StateGroupTitle(2)
                        Exit For
                    End If
                Next
                For Each ctrl As System.Windows.Forms.Control In FloatingReportForm.Controls
                    If ctrl.Name = "riskprofilebuttonevaccharacteristics" Then
                        RPEvacCharacteristics = ctrl
                        TextArray(3) = StateGroupTitle(3)
                        Exit For
                    End If
                Next
                For Each ctrl As System.Windows.Forms.Control In FloatingReportForm.Controls
                    If ctrl.Name = "riskprofilebuttonotherconsiderations" Then
                        RPOtherConsiderations = ctrl
                        TextArray(4) = StateGroupTitle(4)
                        Exit For
                    End If
                Next
                For Each ctrl As System.Windows.Forms.Control In FloatingReportForm.Controls
                    If ctrl.Name = "riskprofilebuttononewayconcerns" Then
                        RPOneWays = ctrl
                        TextArray(5) = StateGroupTitle(5)
                        Exit For
                    End If
                Next
            Else

                'map form
                'tabbed forms
                For Each ctrl As System.Windows.Forms.Control In ThisTabPage.controls
                    If ctrl.Name = "riskprofileemlogobox" Then
                        LogoImage = ctrl
                        Select Case RPstate
                            Case "VA"
                                LogoImage.BorderStyle = BorderStyle.None
                                LogoImage.Image = Ellaza.RPImagesList.Images(1)
                            Case "FL"

                                LogoImage.BorderStyle = BorderStyle.None
                                LogoImage.Image = Ellaza.RPImagesList.Images(2)
                            Case "NY"

                                LogoImage.BorderStyle = BorderStyle.None
                                LogoImage.Image = Ellaza.RPImagesList.Images(3)

                        End Select
                        Exit For
                    End If

                Next
                For Each ctrl As System.Windows.Forms.Control In ThisTabPage.controls
                    If ctrl.Name = "riskprofileboxcountylist" Then
                        listreference = ctrl
                        Exit For
                    End If

                Next
                For Each ctrl As System.Windows.Forms.Control In ThisTabPage.controls
                    If ctrl.Name = "riskprofilebottombuttonreferenceslist" Then
                        ReferenceCombo = ctrl
                        Exit For
                    End If

                Next
             
                For Each ctrl As System.Windows.Forms.Control In ThisTabPage.Controls
                    If ctrl.Name = "riskprofilebuttonriskareadefinition" Then
                        RPRiskArea = ctrl
                        TextArray(1) = StateGroupTitle(1)
                        Exit For
                    End If
                Next
                For Each ctrl As System.Windows.Forms.Control In ThisTabPage.Controls
                    If ctrl.Name = "riskprofilebuttonstormintensity" Then
                        riskstormbutton = ctrl
                        TextArray(2) = StateGroupTitle(2)
                        Exit For
                    End If
                Next
                For Each ctrl As System.Windows.Forms.Control In ThisTabPage.Controls
                    If ctrl.Name = "riskprofilebuttonevaccharacteristics" Then
                        RPEvacCharacteristics = ctrl
                        TextArray(3) = StateGroupTitle(3)
                        Exit For
                    End If
                Next
                For Each ctrl As System.Windows.Forms.Control In ThisTabPage.Controls
                    If ctrl.Name = "riskprofilebuttonotherconsiderations" Then
                        RPOtherConsiderations = ctrl
                        TextArray(4) = StateGroupTitle(4)
                        Exit For
                    End If
                Next
                For Each ctrl As System.Windows.Forms.Control In ThisTabPage.Controls
                    If ctrl.Name = "riskprofilebuttononewayconcerns" Then
                        RPOneWays = ctrl
                        TextArray(5) = StateGroupTitle(5)
                        Exit For
                    End If
                Next
            End If

            'loads the risk profile start and end indexes for the evacscenarios array
            'just so if in future we may want to consider more than one evacscenario state file
            'on to the windmph and cpahours array, do preliminary set up
            ReDim RPCEvacScenarioIndex(MaxRPCounties)
            ReDim CountyMaxWindMPH(MaxRPCounties)
            ReDim CountyCPAWindHours(MaxRPCounties)
            ReDim CountyMaxClearanceHrs(MaxRPCounties)
            ThisText = " " & UCase(RiskStateAbbrev) & " State Profile"

            listreference.Items.Clear()
            ' This test is case-sensitive, unlike the UCase tests elsewhere. NY keeps
            ' WatchWarnCounties order; other states are sorted, so SelectedIndex below refers to
            ' the sorted position.
            Select Case RiskStateAbbrev
                Case "NY"
                    listreference.Sorted = False
                Case Else
                    listreference.Sorted = True

            End Select

            ' In an unsorted list this header sits at index 0. iTotal counts only counties, not
            ' this line.
            listreference.Items.Add(ThisText)

            For i = 1 To WatchWarnCounties
                'add all counties to the list with state abbreviation first so that the
                'list gets sorted by state first then by county
                ThisText = UCase(WatchWarnCountyStateAbbrev(i)) & " " & WatchWarnCountyName(i)
                listreference.Items.Add(ThisText)
                iTotal = iTotal + 1
            Next i

            'put up reference items list combo in bottom of form
            ReferenceCombo.Items.Clear()
            ReferenceCombo.Sorted = True


            For i = 1 To NumberOfStateReferencesLoaded
                ThisText = RiskProfileStateReferences(i).VisibleName
                ReferenceCombo.Items.Add(ThisText)
            Next i
            ' With no references loaded the combo is empty, so no item is selected.
            If ReferenceCombo.Items.Count > 0 Then
                ReferenceCombo.SelectedIndex = 0
            End If


            'once the entire risk profile counties array is populated, go to the riskprofilecountiesarray
            'make additional changes to the array with additional edgecoords
            'at this point the edgecoordsarry has the coastal counties, now as counties with watches and warnings
            'come into play, we can add other counties to the array to compute
            'such as other counties in the state
            ' we don't want to add all counties to the array, because that could be several hundred
            For i = 0 To NumCountiesWithWindsComputed - 1
                ' The first two characters of CountyFIPS are compared with the state abbreviation.
                ' RTrim applies only to the array name, not to RPCCountyName.
                ' RPCCountyEdgeCoordsIndex is not reset here, so unmatched counties keep earlier
                ' values, and when several entries match one county the last one wins.
                If UCase(RiskStateAbbrev) = UCase(VB.Left(EdgeCoordsArray(i).CountyFIPS, 2)) Then
                    'we have a county in the state, now see if it's already been entered in the risk profile
                    'counties list
                    'if not, add it, otherwise continue
                    For j = 1 To RPCCounties
                        If UCase(RPCCountyStateAbbrev(j)) = UCase(VB.Left(EdgeCoordsArray(i).CountyFIPS, 2)) Then
                            If UCase(RPCCountyName(j)) = UCase(RTrim(EdgeCoordsArray(i).CountyName)) Then
                                RPCCountyEdgeCoordsIndex(j) = i
                                Exit For
                            End If
                        End If
                    Next j
                End If
            Next i


            'code here to load up evacscenario array and find evac zone matches
            'there is just 1 evacscenario state array per risk profile state
            'just so if in future we may want to consider more than one evacscenario state file
            For i = 0 To TotalEvacScenarios - 1
                For j = 1 To RPCCounties
                    If UCase(RPCCountyStateAbbrev(j)) = UCase(EvacScenario(i).StateAbbrev) Then
                        If UCase(RPCCountyName(j)) = UCase(RTrim(EvacScenario(i).CountyName)) Then
                            RPCEvacScenarioIndex(j) = i
                            ' Every match is counted, so a county matched by two scenarios counts
                            ' twice while its index keeps the later one.
                            iEvacCounty = iEvacCounty + 1
                            Exit For
                        End If
                    End If
                Next

            Next

            ' iEvacCounty is the upper bound, giving iEvacCounty + 1 elements; 3 matches give
            ' indexes 0 to 3.
            ReDim RPCountyStats(iEvacCounty)

            'set the risk profile list index

            If RiskProfileDefaultItem <= iTotal Then
                listreference.SelectedIndex = RiskProfileDefaultItem
            Else
                listreference.SelectedIndex = 0
            End If

            For i = 1 To 5

                ' InStr is 1-based and only the first hyphen counts; the space after it stays. For
                ' example, "Risk - Area" has the hyphen at 6 of 11, so Right keeps the last 5
                ' characters, " Area".
                iFirstHyphen = InStr(TextArray(i), "-")

                If iFirstHyphen > 0 Then
                    'there is a "-" that exists in the text
                    'if so, remove everything up to and including the hyphen for the menu item
                    'so for example this text:
                    'Hurricane Tracking (Wind Speed/Forecast Track) - 2010 Hurrevac User's Guide
                    'will become:
                    '2010 Hurrevac User's Guide

                    TextArray(i) = Microsoft.VisualBasic.Right(TextArray(i), Len(TextArray(i)) - iFirstHyphen)

                End If

            Next
            RPRiskArea.Text = TextArray(1)
            riskstormbutton.Text = TextArray(2)
            RPEvacCharacteristics.Text = TextArray(3)
            RPOtherConsiderations.Text = TextArray(4)
            RPOneWays.Text = TextArray(5)
            riskstormbutton.Visible = NumberStateGroups > 1
            RPEvacCharacteristics.Visible = NumberStateGroups > 2
            RPOtherConsiderations.Visible = NumberStateGroups > 3
            RPOneWays.Visible = NumberStateGroups > 4


        Catch ex As Exception
            Dim ls_message As String
            ls_message = "error in risk profile routine LoadRPStateSpecificItems"
            MsgBox(ls_message)
        End Try

    End Sub


End Module
