' Fills risk-profile result slots for two criteria: a state-level pre-landfall verdict and the
' storm category at a county's closest approach. Both routines read shared module arrays and
' counters and compute a number. They pass that number to RiskProfile.GetAmountCategory or
' GetAmountCategoryState, depending on whether RPLocalOrState is "Local". They then write text
' into LocalResultAmount or StateResultAmount at the current RPGroup and RPCriteria, so callers
' set those selectors first. Errors never propagate to the caller.
Partial Module RiskProfile2

#Region "State"

    Public Sub StatePreLandfallDeclaration()
        Try

            Dim found As Boolean
            Dim InErrConeCount As Int16 = 0
            Dim i As Int16
            Dim AmtText As String = ""
            Dim AmtFl As Int16
            ' Prerequisite passes run first, skipped when their Done flags are already set.
            If Not StateInErrorConeHoursDone Then StateInErrorConeHours()
            If Not CountiesInWatchOrWarnDone Then CountiesInWatchOrWarn()

            'criteria 1: Storm has effect on NC eventually (based on watch/warning predictions)[State]
            For i = 1 To RPCCounties
                ' Counts counties 1 to RPCCounties whose error-cone value is under 121; Yes needs
                ' at least 3.
                If RPCCountyInErrorCone(i) < 121 Then InErrConeCount += 1
            Next
            If InErrConeCount > 2 Then
                If StormCat(Advisory1(CurrentStormThisRecord).InitMaxWind) > 2 Then
                    AmtText = "Yes..3 or more in error cone and Cat is" & Str(StormCat(Advisory1(CurrentStormThisRecord).InitMaxWind))
                    ' Example: 4 counted counties and StormCat 3 give Yes with amount 7, equal to
                    ' the smallest Likely count.
                    AmtFl = 7
                    found = True
                End If
            End If

            If Not found Then
                ' Warned counts 3 to 6 give Maybe and 7 or more give Likely; Str adds a leading
                ' space, so 5 reads "Maybe.. 5 Counties".
                If RPCountiesWithHurWarns > 2 And RPCountiesWithHurWarns < 7 Then
                    AmtFl = RPCountiesWithHurWarns
                    AmtText = "Maybe.." & Str(AmtFl) & " Counties with hurricane warning"
                    found = True
                End If
                If RPCountiesWithHurWarns > 6 Then
                    AmtFl = RPCountiesWithHurWarns
                    AmtText = "Likely.." & Str(AmtFl) & " Counties with hurricane warning"
                    found = True
                End If

            End If
            ' This runs only when found is not set, so an earlier error-cone "Yes" is kept with
            ' fewer than 3 warned counties.
            If Not found And RPCountiesWithHurWarns < 3 Then
                AmtFl = RPCountiesWithHurWarns
                AmtText = "Not likely.." & Str(AmtFl) & " Counties with hurricane warning"
                found = True
            End If
            If Not found Then
                AmtFl = 0
                AmtText = "Not likely.."
                found = True
                'criteria 1: Storm has effect on NC eventually (based on watch/warning) [State]

            End If
            ' AmtText is written after the category call, so it is this sub's last write to the
            ' slot.
            If RPLocalOrState = "Local" Then
                RiskProfile.GetAmountCategory(AmtFl)
                LocalResultAmount(RPGroup, RPCriteria) = AmtText
            Else
                RiskProfile.GetAmountCategoryState(AmtFl)
                StateResultAmount(RPGroup, RPCriteria) = AmtText

            End If
        Catch ex As Exception
            Dim ErrMsg As String

            ' Any exception shows this message and is not rethrown.
            ErrMsg = "error in StateLandfallDeclaration"

            MsgBox(ErrMsg)
        End Try

    End Sub

#End Region

#Region "County Hazard" '20080225

    Public Sub CategoryOfStormAtClosestApproach(ByVal Param As String)

        Try

            Dim edgeCoordsIndex As Int16
            Dim lat, lon As Single
            Dim tau As Int16
            Dim anIndex As Int16
            Dim ClosestApproachTime As Date
            Dim NewS As String = ""


            Dim countyName As String = ""
            Dim Abrev As String = ""


            ' Param is either RPCOUNTY, ignoring case and outer spaces, for the current county, or
            ' an abbreviation, one separator and a name: "NC-Wake" gives "NC" and "Wake". With
            ' fewer than 3 characters, Right throws and the outer empty Catch ends the sub
            ' silently.
            If Trim(UCase(Param)) = "RPCOUNTY" Then
                countyName = RPCounty
                Abrev = RPCountyStateAbbrev
            Else
                countyName = Trim(Right(Param, Len(Param) - 3))
                Abrev = Left(Param, 2)
            End If


            edgeCoordsIndex = -1
            ' Both abbreviation and name must match, ignoring case; with no match the index stays
            ' -1 and the sub exits writing nothing.
            For X As Int16 = 1 To RPCCounties
                If UCase(Abrev) = UCase(RPCCountyStateAbbrev(X)) Then
                    If UCase(RPCCountyName(X)) = UCase(countyName) Then
                        edgeCoordsIndex = RPCCountyEdgeCoordsIndex(X)
                        Exit For
                    End If
                End If
            Next

            If edgeCoordsIndex = -1 Then Exit Sub


            ' Averages edge points 0 to 4 into one reference point.
            For X As Int16 = 0 To 4
                lat += EdgeCoordsArray(edgeCoordsIndex).Lat(X)
                lon += EdgeCoordsArray(edgeCoordsIndex).Lon(X)
            Next

            lat = lat / 5
            lon = lon / 5
            ''computing closest approach
            ComputeClosestApchPoint(lat, lon, tau, anIndex, NewS, ClosestApproachTime)

            ' A negative index is clamped to 0, selecting the first MaxWind entry.
            If anIndex < 0 Then anIndex = 0
            Try
                Dim test As Single = StormCat(MaxWind(anIndex))

                Dim stormtype As String = " hurricane"
                ' StormCat above 2 gives major hurricane, 0 gives tropical storm, and other values
                ' keep hurricane; the slot text is then wrapped as " Cat " & slot & type.
                If test > 2 Then stormtype = " major hurricane"
                If test = 0 Then stormtype = " tropical storm"


                If RPLocalOrState = "Local" Then
                    RiskProfile.GetAmountCategory(test)
                    LocalResultAmount(RPGroup, RPCriteria) = " Cat " & LocalResultAmount(RPGroup, RPCriteria) & stormtype
                Else
                    RiskProfile.GetAmountCategoryState(test)
                    StateResultAmount(RPGroup, RPCriteria) = " Cat " & StateResultAmount(RPGroup, RPCriteria) & stormtype
                End If
                CurrentCatOfStormDone = True

            Catch ex As Exception
                Dim ErrMsg As String
                ErrMsg = "error in risk profile routine CategoryOfStormAtClosestApproach"
                MsgBox(ErrMsg)
            End Try

        Catch
        End Try
    End Sub

#End Region

End Module
