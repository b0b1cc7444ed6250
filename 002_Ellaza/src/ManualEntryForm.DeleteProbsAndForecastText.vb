' Works on the current storm's advisory records, which are held in shared arrays. It removes a
' chosen advisory after confirmation, estimates 34, 50 and 64 kt wind probabilities for each
' station near the forecast track, gates a step behind a permission check, and writes
' forecast-advisory text by filling a template for each type-1 advisory. Record counts and the
' Advisory1 and AdvisoryTemp arrays are shared with the rest of the form, so deletions and new
' probabilities are seen by later saves and output. The probability step reads 73 forecast points
' from FcstLat, FcstLon and PointForecast, and calls ComputeTimingAtLatLon for each station before
' reading PointForecast.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.IO


Partial Public Class ManualEntryForm
	Inherits HurrevacBaseForm

	''' <summary>
	''' Finds the typed advisory by both number and type, asks for confirmation, and then closes the
	''' gap in AdvisoryTemp. If nothing matches, it only explains why the advisory can't be removed.
	''' </summary>
	Private Sub DeleteAdvisoryFromFile()
		Dim i As Short
		Dim PrintThis As String = ""
		Dim YesNoResponse As MsgBoxResult

		Dim CaughtAdvy As Boolean
		Dim CaughtRec As Short
		Dim j As Short
		Dim msg As String = ""

		' Val keeps only the leading digits. The letter checks run in order, so a later letter
		' wins: "12B" gives number 12 and type 4, and text holding both A and C gives type 5.
		TestAdvyNum = Val(AdvisoryNumberCombo.Text)
		PrintThis = UCase(AdvisoryNumberCombo.Text)

		' so it gets a checking....
		TestAdvyType = 1
		If InStr(PrintThis, "A") Then TestAdvyType = 3 ' test advisory
		If InStr(PrintThis, "B") Then TestAdvyType = 4 ' Extra-tropical
		If InStr(PrintThis, "C") Then TestAdvyType = 5 ' watch/warning advisories

		CaughtAdvy = False

		' The first match ends the search through GoTo. CaughtRec is only meaningful when
		' CaughtAdvy is True.
		For i = 1 To A_PublicSubs.CurrentStormTotalRecords

			If TestAdvyNum = A_PublicSubs.AdvisoryTemp(i).AdvyNumber Then
				If TestAdvyType = A_PublicSubs.AdvisoryTemp(i).AdvyType Then
					' Found It
					CaughtAdvy = True
					CaughtRec = i
					GoTo FoundIt
				End If
			End If

		Next i
FoundIt:
		If CaughtAdvy Then
			msg = "REMOVE Advisory # " & AdvisoryNumberCombo.Text & " from the file " & FilenameLabel.Text
			msg = msg & " Are you sure ?"
			YesNoResponse = MsgBox(msg, MsgBoxStyle.YesNo)
			If YesNoResponse = MsgBoxResult.No Then Exit Sub

			' Each later record moves down one slot and overwrites the removed one. The last old
			' slot keeps its copy but falls outside the count once the count drops by one.
			For i = CaughtRec To CurrentStormTotalRecords - 1
				AdvisoryTemp(i) = AdvisoryTemp(i + 1)
			Next i
			CurrentStormTotalRecords -= 1

		Else
			' tell them its not here and cant be removed, since its not part of the file.
			msg = "Advisory #" & Str(TestAdvyNum) & " is not a permanent part of the file "
			msg = msg & FilenameLabel.Text & " until it is saved. "
			MsgBox(msg, MsgBoxStyle.OkOnly)
		End If

	End Sub

	''' <summary>
	''' For every wind-probability station, decides whether the track passes near it and then builds
	''' each threshold's percentage. The percentage comes from how early in the 0–72 point range the
	''' threshold wind arrives, raised by storm category and scaled by an area factor.
	''' </summary>
	Private Sub DoFauxWindProbs()
		Dim Loc52, loc64, i As Short
		Dim Loc34 As Short
		Dim Loc34Max, Loc50Max, Loc64Max As Short

		Dim WindProb34kt As Single
		Dim WindProb50kt, WindProb64kt As Single '*** in %prob**

		Dim Adjust As Short

		' used for determining of a station is "in-range" of a FauxWP
		Dim BestTrackIsClose(TotalWindProbabilityLocations) As Boolean

		Dim StationAreFactor(TotalWindProbabilityLocations) As Single
		Dim LatDiff, LonDiff As Single
		Dim WindLat, WindLon As Single
		Dim SearchDistance As Single
		Dim j, JL, K, temp As Short
		Dim LocError As Short
		Dim d3, d4, d5 As Integer


		' The test compares latitude and longitude differences separately, so the search area is a
		' 5-degree box rather than a circle.
		SearchDistance = 5  ' about 350 miles.

		Try
			For i = 1 To TotalWindProbabilityLocations

				j = i  ' just so the code is easier to read
				WindLat = WindProbLoc(j).Lat
				WindLon = WindProbLoc(j).Lon

				' do the cheap check to see if at least one forecast is close to the test site.
				For LocError = 0 To 72
					LatDiff = Abs(WindLat - FcstLat(LocError))
					LonDiff = Abs(WindLon - FcstLon(LocError))
					If LatDiff < SearchDistance Then
						If LonDiff < SearchDistance Then
							BestTrackIsClose(i) = True
						End If
					End If
				Next LocError

				If BestTrackIsClose(j) Then

					SelectedLocation.Lat = WindLat
					' The longitude is handed on with the opposite sign to the one used in the box
					' test.
					SelectedLocation.Lon = -WindLon
					ComputeTimingAtLatLon()

					' time to call on fake the wind probabilities
					Loc34 = -1
					Loc52 = -1
					loc64 = -1 ' arbitrary value
					Loc34Max = -1
					Loc50Max = -1
					Loc64Max = -1
					d3 = 10000
					d4 = 10000
					d5 = 10000


					' pseudocode...
					' Locate wasn't used on this forecast location and time, therefore, there must be another way to determine??
					'          '1. Find entry time and max winds for 34,50,64
					'      '2. determine maximum category affecting the location during that forecast

					For LocError = 0 To 72
						If PointForecast(LocError).WindSpeed > 33 Then
							Loc34 = LocError
							JL = Loc34
							Exit For
						Else
							If PointForecast(LocError).MilesTo34Kt < d3 Then
								d3 = PointForecast(LocError).MilesTo34Kt
								JL = LocError
							End If
						End If
					Next LocError
					If Loc34 = 0 Then JL = 0
					' When the wind is reached, the factor is 100. Otherwise it falls as the
					' radius distance grows relative to the centre distance, less 10 and floored
					' at 0. If MilesToCenter is 0, the factor keeps its earlier value.
					If Loc34 > -1 Then
						StationAreFactor(j) = 100
						JL = Loc34
					Else
						If PointForecast(JL).MilesToCenter > 0 Then
							StationAreFactor(j) = 100 - (PointForecast(JL).MilesTo34Kt / PointForecast(JL).MilesToCenter * 100) - 10
						End If
						If StationAreFactor(j) < 0 Then StationAreFactor(j) = 0
					End If
					' Example: JL=24 gives 10+48*1.19=67.12. Adjust=(99-67.12)/6 is stored as the
					' Short 5 and then multiplied by the StormCat value. A factor of 100 keeps the
					' result, and values above 99 are capped.
					WindProb34kt = 10 + ((72 - JL) * 1.19)
					Adjust = (99 - WindProb34kt) / 6
					Adjust = Adjust * StormCat(MaxWind(JL))
					WindProb34kt = WindProb34kt + Adjust
					If WindProb34kt > 99 Then WindProb34kt = 99
					Advisory1(CurrentStormThisRecord).WindProb34kt(j) = WindProb34kt * (StationAreFactor(j) / 100)
					If Advisory1(CurrentStormThisRecord).WindProb34kt(j) > 99 Then Advisory1(CurrentStormThisRecord).WindProb34kt(j) = 99
					AdvisoryTemp(CurrentStormThisRecord).WindProb34kt(j) = Advisory1(CurrentStormThisRecord).WindProb34kt(j)

					For LocError = 0 To 72
						If PointForecast(LocError).WindSpeed > 49 Then
							Loc52 = LocError
							K = Loc52
							Exit For
						Else
							If PointForecast(LocError).MilesTo50Kt < d4 Then
								d4 = PointForecast(LocError).MilesTo50Kt
								K = LocError
							End If
						End If
					Next LocError
					If Loc52 = 0 Then K = 0
					If Loc52 > -1 Then
						StationAreFactor(j) = 100
						K = Loc52
					Else
						If PointForecast(K).MilesToCenter > 0 Then
							StationAreFactor(j) = 100 - (PointForecast(K).MilesTo50Kt / PointForecast(K).MilesToCenter * 100) - 10
						End If
						If StationAreFactor(j) < 0 Then StationAreFactor(j) = 0
					End If
					' Squaring makes the value fall off faster: K=0 gives about 97.6 and K=36
					' gives about 31.9, before the category adjustment.
					WindProb50kt = 10 + ((72 - K) * 0.13) ^ 2
					Adjust = (99 - WindProb50kt) / 7
					Adjust = Adjust * StormCat(MaxWind(K))
					WindProb50kt = WindProb50kt + Adjust
					If WindProb50kt > 99 Then WindProb50kt = 99
					Advisory1(CurrentStormThisRecord).WindProb50kt(j) = WindProb50kt * (StationAreFactor(j) / 100)
					If Advisory1(CurrentStormThisRecord).WindProb50kt(j) > 99 Then Advisory1(CurrentStormThisRecord).WindProb50kt(j) = 99
					AdvisoryTemp(CurrentStormThisRecord).WindProb50kt(j) = Advisory1(CurrentStormThisRecord).WindProb50kt(j)

					For LocError = 0 To 72
						If PointForecast(LocError).WindSpeed > 63 Then
							loc64 = LocError
							temp = loc64
							Exit For
						Else
							If PointForecast(LocError).MilesTo64Kt < d5 Then
								d5 = PointForecast(LocError).MilesTo64Kt
								temp = LocError
							End If
						End If
					Next LocError
					If loc64 = 0 Then temp = 0
					If loc64 > -1 Then
						StationAreFactor(j) = 100
						temp = loc64
					Else
						If PointForecast(temp).MilesToCenter > 0 Then
							StationAreFactor(j) = 100 - (PointForecast(temp).MilesTo64Kt / PointForecast(temp).MilesToCenter * 100) - 10
						End If
						If StationAreFactor(j) < 0 Then StationAreFactor(j) = 0
					End If
					' Cubing makes the value fall off faster still: temp=40 gives 10+2^3=18, and
					' temp=0 gives 101.1, which the cap then holds at 99.
					WindProb64kt = 10 + ((72 - temp) * 0.0625) ^ 3
					Adjust = (99 - WindProb64kt) / 8
					Adjust = Adjust * StormCat(MaxWind(temp))
					WindProb64kt = WindProb64kt + Adjust
					If WindProb64kt > 99 Then WindProb64kt = 99
					Advisory1(CurrentStormThisRecord).WindProb64kt(j) = WindProb64kt * (StationAreFactor(j) / 100)
					If Advisory1(CurrentStormThisRecord).WindProb64kt(j) > 99 Then Advisory1(CurrentStormThisRecord).WindProb64kt(j) = 99
					AdvisoryTemp(CurrentStormThisRecord).WindProb64kt(j) = Advisory1(CurrentStormThisRecord).WindProb64kt(j)

				Else
					' revise, to zero
					Advisory1(CurrentStormThisRecord).WindProb64kt(j) = 0
					Advisory1(CurrentStormThisRecord).WindProb50kt(j) = 0
					Advisory1(CurrentStormThisRecord).WindProb34kt(j) = 0
					AdvisoryTemp(CurrentStormThisRecord).WindProb64kt(j) = 0
					AdvisoryTemp(CurrentStormThisRecord).WindProb50kt(j) = 0
					AdvisoryTemp(CurrentStormThisRecord).WindProb34kt(j) = 0
				End If

			Next i

		Catch ex As Exception

		End Try

	End Sub '*******************************
	''' <summary>
	''' OK becomes True only when PermissionString equals a fixed literal. After each OK from
	''' PermitForm it checks again, so it keeps asking until the string matches or the dialog closes
	''' with any other result.
	''' </summary>
	Private Sub GetPermission(ByRef OK As Boolean)

AskAgain:
		OK = False
		If PermissionString = "hurrevac330" Then OK = True : GoTo AllDone
		PermitForm.ShowDialog()
		If PermitForm.DialogResult = System.Windows.Forms.DialogResult.OK Then
			GoTo AskAgain
		Else
			OK = False
		End If
AllDone:
		Exit Sub

	End Sub
	''' <summary>
	''' Fills the FATemp.txt template once for each type-1 advisory and writes the results, one
	''' after another, into a single text file.
	''' </summary>
	Private Sub WriteFA()

		Dim Locator As Short
		Dim TextFileName As String = ""
		Dim CurrentLine As Short


		Dim tempStrArray(100) As String
		Dim tmpstr As String = ""
		Dim Nxt As Short

		Dim TemplateLine As Short
		Dim ThisRecord As Short

		Dim current As String = ""
		Dim newtext As String = ""
		Dim after As String = ""
		Dim Replacement As String = ""
		Dim IRow As Short
		Dim ICol As Short
		Dim Lett As String = ""

		Try

			TextFileName = Folders.HurrevacAppDataDirectory & "\" & "FATemp.txt"

			' Template lines are stored from index 1, so CurrentLine ends up as the line count.
			FileOpen(1, TextFileName, OpenMode.Input)
			While Not EOF(1)
				CurrentLine += 1
				tempStrArray(CurrentLine) = LineInput(1)
			End While

			FileClose()

			' The output file is named after the storm name of the first record.
			TextFileName = Folders.TextFileDirectory & "\" & UCase(RTrim(Advisory1(1).StormName)) & "_ FcstAdvy.txt"
			FileOpen(1, TextFileName, OpenMode.Output) ' open textfile to write to
			' Blank Advisory
			Nxt = 1
			' Print does not end the line, so this writes three two-space fields on a single line.
			Do While Nxt <= 3
				Print(1, "  ")
				Nxt = Nxt + 1
			Loop

			For ThisRecord = 1 To CurrentStormTotalRecords
				With Advisory1(ThisRecord)
					If .AdvyType = 1 Then '***********2 changes v 411102
						' The advisory number is padded to two digits and only the last two are
						' kept: 7 gives "XFA07" and 123 gives "XFA23".
						PrintLine(1, "XFA" & Strings.Right("00" & LTrim(Str(.AdvyNumber)), 2))

						ActiveStormYear = LTrim(Str(.AdvyYear))

						For TemplateLine = 1 To CurrentLine
							newtext = tempStrArray(TemplateLine)
							current = newtext
NextFA1:
							' Each "[" starts a four-character token such as "[06]". The token is
							' swapped for the text from GetReplacement, and the line is searched
							' again until no "[" remains.
							Locator = InStr(current, "[")
							If Locator > 0 Then
								Lett = Mid(current, Locator, 4)
								after = ""
								If Len(current) > Locator + 3 Then
									after = Strings.Right(current, Len(current) - (Locator + 3))
								End If
								GetReplacement(ThisRecord, Lett, Replacement)
								current = Strings.Left(current, Locator - 1) & Replacement & after
								GoTo NextFA1
							End If

							' A line that becomes "NONE" after replacement is left out. Each "|"
							' starts a new output line, and all output is upper-cased.
							If Not Trim(current) = "NONE" Then
NextFA2:
								' Lett is not reset between template lines, so a line without a
								' token is still judged by the last token found.
								If Lett = "[06]" Or Lett = "[07]" Or Lett = "[08]" Or Lett = "[09]" Then
									IRow += 1
								End If

								ICol = InStr(current, "|")
								If ICol > 0 Then
									tmpstr = Strings.Left(current, ICol - 1)
									PrintLine(1, UCase(tmpstr))
									current = Strings.Right(current, Len(current) - ICol)
									GoTo NextFA2
								Else
									PrintLine(1, UCase(current))
								End If
							End If
							' After a "[09]" line, a blank line follows when any "[06]"–"[09]"
							' segments were counted.
							If Lett = "[09]" Then
								If IRow > 0 Then
									PrintLine(1, "  ")
									IRow = 0
								End If
							End If

						Next TemplateLine
						' Each advisory ends with "NNNN" followed by six blank lines.
						PrintLine(1, "NNNN")
						Nxt = 1
						Do While Nxt <= 6
							PrintLine(1, " ")
							Nxt += 1
						Loop

					End If
				End With

			Next ThisRecord

			FileClose()

		Catch ex As Exception
			' FileClose with no argument closes every open file.
			FileClose()
			MsgBox("The forecast file " & TextFileName & " could not be written completely. " & ex.Message, MsgBoxStyle.OkOnly)
		End Try

	End Sub


End Class
