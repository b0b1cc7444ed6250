' Loads hurricane text products from the local application-data cache into the form's rich text
' boxes, and reads a year's archive index into the shared storm and advisory arrays. Cache file
' names are built from a shortened storm name plus a zero-padded advisory number, under an
' AdvyText\<basin>\<year> folder. When a file is missing, empty or holds an HTML page,
' LoadArchiveAdvisoryText calls GetAdvisoryTextFromWeb, after first setting the Local/Remote
' Retrieve file specs. The methods share the form's AdvisoryTextFile, RetrieveTextButton and radio
' buttons, and every method opens VB file number 1.
Option Explicit On

#Region "Imports"
Imports System.IO

#End Region

Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    ''' <summary>
    ''' Looks for the current SelectedStorm's advisory in this year's cache folder and loads it as
    ''' plain text. Any error is swallowed, so a failed load leaves the box as it was.
    ''' </summary>
    Public Sub LoadAdvisoryText()
        Dim Basin As String
        Dim MarkertextpathPUBandMAR As String
        Dim BinnedtextpathPUBandMAR As String
        Dim FoundFile As String
        Dim MarkerFilePath As String

        Dim AdvNum As String = " "
        Dim Year As String = " "

        Basin = ""

        Dim Advnextstring As String = ""
        ' The key is the storm name padded to at least five characters, cut to five and trimmed,
        ' followed by the trimmed advisory number. For example, "KATRINA" with advisory "12" gives
        ' "KATRI12", and "AL" with "3" gives "AL3".
        Advnextstring = Trim(Strings.Left(SelectedStorm.StormName + "     ", 5)) + Trim(SelectedStorm.AdvisoryNumber)

        ' Any other basin value leaves Basin as "", so the paths below collapse to
        ' AdvyText\\<year>.
        Select Case SelectedStorm.BasinID
            Case StormBasin.Atlantic
                Basin = "Atlantic"
            Case StormBasin.EastPac
                Basin = "EastPac"
            Case StormBasin.CentPac
                Basin = "CentPac"
            Case StormBasin.WestPac
                Basin = "WestPac"
            Case StormBasin.SouthPac
                Basin = "SouthPac"
        End Select

        Try
            Dim AdvTransposed, AdvNotTransposed As String

            ' ThisYearString, not the storm's own year, picks the folder, so only current-year
            ' advisories can be found here.
            BinnedtextpathPUBandMAR = Folders.HurrevacAppDataDirectory + "\AdvyText\" + Basin + "\" + ThisYearString + "\" + Advnextstring + ".pub"
            MarkertextpathPUBandMAR = Folders.HurrevacAppDataDirectory + "\AdvyText\" + Basin + "\" + ThisYearString + "\" + Advnextstring + ".mar"

            ' Dir returns "" when no file matches. This makes these two checks existence tests
            ' that do not throw.
            AdvTransposed = Dir(BinnedtextpathPUBandMAR, vbNormal)
            If AdvTransposed <> "" Then
                AdvisoryTextBox.LoadFile(BinnedtextpathPUBandMAR, RichTextBoxStreamType.PlainText)
                AdvisoryTextFile = BinnedtextpathPUBandMAR
                AdvisoryTextTab.Text = "Advisory"
            End If

            ' The .mar check runs after the .pub one without an Else. When both files exist, the
            ' Forecast/Advisory text replaces the Public Advisory in the box and in
            ' AdvisoryTextFile.
            AdvNotTransposed = Dir(MarkertextpathPUBandMAR, vbNormal)
            If AdvNotTransposed <> "" Then
                AdvisoryTextBox.LoadFile(MarkertextpathPUBandMAR, RichTextBoxStreamType.PlainText)
                AdvisoryTextFile = MarkertextpathPUBandMAR
                AdvisoryTextTab.Text = "Advisory"
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the Public Advisory ("pub") or Forecast/Advisory ("mar") text for the storm selected
    ''' in the active or archive list. It loads a cached copy when a usable one exists and otherwise
    ''' starts a web download. WestPac and SouthPac have no Public Advisory, so they always use the
    ''' .mar file whatever Filtype is.
    ''' </summary>
    Public Sub LoadArchiveAdvisoryText(ByVal Filtype As String)
        Dim Basin As NHCProduct.StormBasins
        Dim Year As Integer
        Dim AdvNum As String
        Dim BasinStr As String = ""
        Dim MarkerFilePath As String

        Dim Transposed_Advnextstring As String = ""
        Dim NOT_Transposed_Advnextstring As String = ""
        Dim RdrList As String
        Dim RdrName As String
        Dim FoundAdvIsTransposed As String
        Dim FoundFile, NonTransposedFile, Tstr As String
        Dim AdvFileNamePub As String
        Dim AdvFileNameMarNotTransposed As String
        AdvFileNamePub = ""
        AdvFileNameMarNotTransposed = ""
        RdrName = String.Empty

        Dim ANonT As Boolean
        Dim FoundPub As Boolean
        Dim HTMLFound As Boolean
        Dim ActiveOrArchiveIndex As Integer

        ' Nothing is done at all unless both storm lists exist; index 1 has an empty branch.
        If activeStorms IsNot Nothing AndAlso archiveStorms IsNot Nothing Then
            ActiveOrArchiveIndex = 0
        Else
            ActiveOrArchiveIndex = 1
        End If

        Select Case ActiveOrArchiveIndex
            Case 1

            Case 0

                ' The active list is read first and the archive list second. If both are
                ' displayed, the archive selection overwrites AdvNum, RdrName, Basin and Year. A
                ' displayed list with no selection shows a prompt and stops.
                If activeStorms.Display Then
                    If Not (activeStorms.HasSelectedStorm) Then
                        AdvisoryTextBox.Text = vbCrLf + vbCrLf + " Select (click on) a storm name from the pane on the left " + vbCrLf + " to display Advisory text (if available)"
                        Exit Sub
                    End If

                    ' ALT advisories are looked up by AdvID instead of their advisory number.
                    If activeStorms.SelectedStorm.SelectedAdvisory.IsALTAdvisory Then
                        AdvNum = activeStorms.SelectedStorm.SelectedAdvisory.AdvID
                    Else
                        AdvNum = activeStorms.SelectedStorm.SelectedAdvisory.AdvisoryNumber
                    End If
                    RdrName = activeStorms.SelectedStorm.Name
                    Basin = activeStorms.SelectedStorm.BasinID
                    Year = activeStorms.SelectedStorm.Year
                End If

                If archiveStorms.Display Then
                    If Not (archiveStorms.HasSelectedStorm) Then
                        AdvisoryTextBox.Text = vbCrLf + vbCrLf + " Select (click on) a storm name from the pane on the left " + vbCrLf + " to display Advisory text (if available)"
                        Exit Sub
                    End If
                    If archiveStorms.SelectedStorm.SelectedAdvisory.IsALTAdvisory Then
                        AdvNum = archiveStorms.SelectedStorm.SelectedAdvisory.AdvID
                    Else
                        AdvNum = archiveStorms.SelectedStorm.SelectedAdvisory.AdvisoryNumber
                    End If
                    RdrName = archiveStorms.SelectedStorm.Name
                    Basin = archiveStorms.SelectedStorm.BasinID
                    Year = archiveStorms.SelectedStorm.Year
                End If

                ' An empty RdrName means neither list is displayed, so there is no storm to look
                ' up.
                If RdrName.Trim.Length = 0 Then Exit Sub
                ' Format the Advisory Number properly to get the timely text file
                If InStr(AdvNum, "A", CompareMethod.Binary) > 0 Or InStr(AdvNum, "B", CompareMethod.Binary) > 0 Or InStr(AdvNum, "C", CompareMethod.Binary) > 0 Then
                    ' Intermediate advisories carry an uppercase A, B or C suffix. The .pub name
                    ' keeps the suffix, padded to three characters, and the .mar name drops it and
                    ' pads to two. For "5A" that gives "05A" and "05"; for "12A" it gives "12A"
                    ' and "12".
                    NonTransposedFile = Strings.Right("0" + AdvNum, 3)
                    Tstr = Strings.Left(AdvNum, Len(AdvNum) - 1)
                    FoundAdvIsTransposed = Strings.Right("0" + Tstr, 2)
                Else
                    ' Plain numbers get the same two-digit form for both files. For example, "7"
                    ' becomes "07".
                    NonTransposedFile = Strings.Right("0" + AdvNum, 2)
                    FoundAdvIsTransposed = Strings.Right("0" + AdvNum, 2)
                End If

                ' The two variables swap roles here. After these lines FoundFile names the .pub
                ' file, with the suffixed number, and NonTransposedFile names the .mar file, with
                ' the unsuffixed number. A name ending in four digits, such as "ABCDE1234", loses
                ' them and keeps the rest whole. Any other name is cut to five characters, as in
                ' LoadAdvisoryText.
                If RdrName.Trim.Trim.Length > 4 AndAlso IsNumeric(RdrName.Substring(RdrName.Trim.Length - 4, 4)) Then
                    ' the strom name ends with the year, so remove it
                    FoundFile = RdrName.Substring(0, RdrName.Trim.Length - 4) + NonTransposedFile
                    NonTransposedFile = RdrName.Substring(0, RdrName.Trim.Length - 4) + FoundAdvIsTransposed
                Else
                    FoundFile = Trim(Strings.Left(RdrName + "     ", 5)) + NonTransposedFile
                    NonTransposedFile = Trim(Strings.Left(RdrName + "     ", 5)) + FoundAdvIsTransposed
                End If

                ' The button is turned off up front. It is turned back on below only when a
                ' downloaded file proves to be an HTML page.
                RetrieveTextButton.Enabled = False

                ' The local paths use SelectedStorm.Year as a string, so it is trimmed first. The
                ' remote paths and the cache paths use the integer Year taken from the selected
                ' list.
                SelectedStorm.Year = SelectedStorm.Year.Trim
                Select Case Basin
                    Case StormBasin.Atlantic
                        BasinStr = "Atlantic"
                        ' These four specs are set before any call to GetAdvisoryTextFromWeb
                        ' below. Local ones are folder paths with backslashes; remote ones are
                        ' basin/year/name with forward slashes.
                        LocalRetrieveMARFilSpec = Folders.TextFileDirectoryATL + "\" + SelectedStorm.Year + "\" + NonTransposedFile + ".mar"
                        LocalRetrievePUBFilSpec = Folders.TextFileDirectoryATL + "\" + SelectedStorm.Year + "\" + FoundFile + ".pub"
                        RemoteRetrieveMARFilSpec = "Atlantic/" + Year.ToString + "/" + NonTransposedFile + ".mar"
                        RemoteRetrievePUBFilSpec = "Atlantic/" + Year.ToString + "/" + FoundFile + ".pub"
                    Case StormBasin.EastPac
                        BasinStr = "EastPac"
                        LocalRetrieveMARFilSpec = Folders.TextFileDirectoryEPC + "\" + SelectedStorm.Year + "\" + NonTransposedFile + ".mar"
                        LocalRetrievePUBFilSpec = Folders.TextFileDirectoryEPC + "\" + SelectedStorm.Year + "\" + FoundFile + ".pub"
                        RemoteRetrieveMARFilSpec = "EastPac/" + Year.ToString + "/" + NonTransposedFile + ".mar"
                        RemoteRetrievePUBFilSpec = "EastPac/" + Year.ToString + "/" + FoundFile + ".pub"
                    Case StormBasin.CentPac
                        BasinStr = "CentPac"
                        LocalRetrieveMARFilSpec = Folders.TextFileDirectoryCPC + "\" + SelectedStorm.Year + "\" + NonTransposedFile + ".mar"
                        LocalRetrievePUBFilSpec = Folders.TextFileDirectoryCPC + "\" + SelectedStorm.Year + "\" + FoundFile + ".pub"

                        RemoteRetrieveMARFilSpec = "CentPac/" + Year.ToString + "/" + NonTransposedFile + ".mar"
                        RemoteRetrievePUBFilSpec = "CentPac/" + Year.ToString + "/" + FoundFile + ".pub"
                    Case StormBasin.WestPac
                        BasinStr = "WestPac"
                        LocalRetrieveMARFilSpec = Folders.TextFileDirectoryWPC + "\" + SelectedStorm.Year + "\" + NonTransposedFile + ".mar"
                        ' WestPac and SouthPac get empty .pub specs because only a .mar product is
                        ' used for them.
                        LocalRetrievePUBFilSpec = ""
                        RemoteRetrieveMARFilSpec = "WestPac/" + Year.ToString + "/" + NonTransposedFile + ".mar"
                        RemoteRetrievePUBFilSpec = ""
                    Case StormBasin.SouthPac
                        BasinStr = "SouthPac"
                        LocalRetrieveMARFilSpec = Folders.TextFileDirectorySPC + "\" + SelectedStorm.Year + "\" + NonTransposedFile + ".mar"
                        LocalRetrievePUBFilSpec = ""
                        RemoteRetrieveMARFilSpec = "SouthPac/" + Year.ToString + "/" + NonTransposedFile + ".mar"
                        RemoteRetrievePUBFilSpec = ""
                End Select

                Try
                    ' These cache paths are the ones actually tested and loaded. They follow the
                    ' same AdvyText\<basin>\<year> layout as LoadAdvisoryText.
                    AdvFileNamePub = Folders.HurrevacAppDataDirectory + "\AdvyText\" + BasinStr + "\" + Year.ToString + "\" + FoundFile + ".pub"
                    AdvFileNameMarNotTransposed = Folders.HurrevacAppDataDirectory + "\AdvyText\" + BasinStr + "\" + Year.ToString + "\" + NonTransposedFile + ".mar"

                    Transposed_Advnextstring = ""
                    NOT_Transposed_Advnextstring = ""
                    ' A Filtype other than "pub" or "mar" loads nothing for these three basins,
                    ' apart from the work already done above.
                    Select Case Basin
                        Case StormBasin.Atlantic, StormBasin.EastPac, StormBasin.CentPac
                            If Filtype = "pub" Then
                                Transposed_Advnextstring = Dir(AdvFileNamePub, vbNormal)
                                ' AndAlso makes sure FileInfo.Length is read only after Dir has
                                ' found the file. A zero-length .pub counts as missing and leads
                                ' to a download.
                                If Transposed_Advnextstring <> "" AndAlso New System.IO.FileInfo(AdvFileNamePub).Length > 0 Then
                                    AdvisoryTextBox.LoadFile(AdvFileNamePub, RichTextBoxStreamType.PlainText)
                                    AdvisoryTextFile = AdvFileNamePub
                                    AdvisoryTextTab.Text = "Advisory"
                                    FoundPub = True
                                    ' Look for the <!DOCTYPE as first line in file
                                    FileOpen(1, AdvFileNamePub, OpenMode.Input)
                                    ' A failed server fetch can leave an HTML error page saved
                                    ' under the advisory's name. A DOCTYPE on the first line marks
                                    ' it.
                                    NOT_Transposed_Advnextstring = LineInput(1)
                                    FileClose()
                                    If (InStr(NOT_Transposed_Advnextstring, "DOCTYPE", CompareMethod.Binary) > 0) Then
                                        HTMLFound = True
                                    End If
                                End If

                                ' An HTML .pub still counts as found, so no new download starts.
                                ' Only the message below is shown, and the button is enabled so
                                ' the user can retry.
                                If FoundPub Then
                                    RetrieveTextButton.Enabled = False
                                Else
                                    ' if not found, start new Public Advisory text retreive Thread
                                    GetAdvisoryTextFromWeb(Filtype)
                                End If

                                ' The message replaces the HTML just loaded, and AdvisoryTextFile
                                ' is cleared so the page is not treated as the current advisory
                                ' file.
                                If HTMLFound Then
                                    AdvisoryTextBox.Text = vbCrLf + vbCrLf + "     The Public Advisory Text for " + SelectedStorm.StormName + " Advisory " + SelectedStorm.AdvisoryNumber + vbCrLf + _
                                                         "     was not found on the Hurrevac Server. If this is a current storm" + vbCrLf + _
                                                         "     you can try again later with Get Text or Update buttons"
                                    RetrieveTextButton.Enabled = True
                                    AdvisoryTextFile = ""
                                End If
                                ' Both product buttons stay usable for these basins, and the one
                                ' matching the loaded product is checked.
                                rdoForecast.Enabled = True
                                rdoPubAdv.Enabled = True
                                rdoPubAdv.Checked = True
                            End If

                            If Filtype = "mar" Then
                                If File.Exists(AdvFileNameMarNotTransposed) Then
                                    Dim fi As System.IO.FileInfo
                                    fi = New System.IO.FileInfo(AdvFileNameMarNotTransposed)
                                    ' A zero-length .mar counts as missing and starts a download,
                                    ' as a zero-length .pub does in the branch above.
                                    If fi.Length > 0 Then
                                        ' File.Exists and the length test have already run, so
                                        ' this Dir check repeats the existence test before
                                        ' loading.
                                        NOT_Transposed_Advnextstring = Dir(AdvFileNameMarNotTransposed, vbNormal)
                                        If NOT_Transposed_Advnextstring <> "" Then
                                            AdvisoryTextBox.LoadFile(AdvFileNameMarNotTransposed, RichTextBoxStreamType.PlainText)
                                            AdvisoryTextFile = AdvFileNameMarNotTransposed
                                            AdvisoryTextTab.Text = "Advisory"
                                            ANonT = True
                                            ' Look for the <!DOCTYPE as first line in file
                                            FileOpen(1, AdvFileNameMarNotTransposed, OpenMode.Input)
                                            NOT_Transposed_Advnextstring = LineInput(1)
                                            FileClose()
                                            If (InStr(NOT_Transposed_Advnextstring, "DOCTYPE", CompareMethod.Binary) > 0) Then
                                                HTMLFound = True
                                                ' Unlike the .pub branch, an HTML .mar is treated as
                                                ' not found. This starts a new download and also
                                                ' shows the message below. AdvisoryTextFile keeps
                                                ' the HTML path in this branch.
                                                ANonT = False
                                            End If
                                        End If
                                    End If
                                End If

                                If ANonT Then
                                    RetrieveTextButton.Enabled = False
                                Else
                                    ' if not found, start new Forecast/Advisory text retreive Thread
                                    GetAdvisoryTextFromWeb(Filtype)
                                End If

                                If HTMLFound Then
                                    AdvisoryTextBox.Text = vbCrLf + vbCrLf + "     The Forecast/Advisory Text for " + SelectedStorm.StormName + " Advisory " + SelectedStorm.AdvisoryNumber + vbCrLf + _
                                                         "     was not found on the Hurrevac Server. If this is a current storm" + vbCrLf + _
                                                         "     you can try again later with Get Text or Update buttons"
                                    RetrieveTextButton.Enabled = True
                                End If
                                rdoForecast.Enabled = True
                                rdoPubAdv.Enabled = True
                                rdoForecast.Checked = True
                            End If
                        Case StormBasin.WestPac, StormBasin.SouthPac
                            ' MARs frm WestPac are in the NonTransposed Name format only
                            NOT_Transposed_Advnextstring = Dir(AdvFileNameMarNotTransposed, vbNormal)
                            ' There is no length or DOCTYPE test here, so any existing file with
                            ' this name, even an empty one, is loaded as it is.
                            If NOT_Transposed_Advnextstring <> "" Then
                                AdvisoryTextBox.LoadFile(AdvFileNameMarNotTransposed, RichTextBoxStreamType.PlainText)
                                AdvisoryTextFile = AdvFileNameMarNotTransposed
                                AdvisoryTextTab.Text = "Advisory"
                                ANonT = True
                            End If

                            ' The download asks for "mar" explicitly, whatever Filtype the caller
                            ' passed.
                            If Not (ANonT) Then
                                GetAdvisoryTextFromWeb("mar")
                            Else
                                RetrieveTextButton.Enabled = False
                            End If

                            ' The Public Advisory button is greyed out and turned black because
                            ' these basins have no .pub product. The Forecast button is shown in
                            ' blue and selected.
                            rdoForecast.ForeColor = Color.Blue
                            rdoForecast.Enabled = True
                            rdoPubAdv.ForeColor = Color.Black
                            rdoPubAdv.Enabled = False

                            rdoForecast.Checked = True
                    End Select
                Catch ex As Exception
                    ' FileClose with no argument closes every open VB file number. This frees file
                    ' 1 if LoadFile or LineInput threw after FileOpen.
                    FileClose()
                End Try
        End Select

    End Sub

    ''' <summary>
    ''' Reads an archive index file into ArchiveStormStats and ArchiveAdvisoryStats, using 1-based
    ''' storm and advisory indexes, and counts storms per basin. It then records which file was
    ''' loaded and which year it covers. Any read error is shown in a timed alert instead of being
    ''' raised.
    ''' </summary>
    Public Sub LoadThisYearArchiveFile(ByVal ThisFilSpec As String)

        Dim AttributeTextPosition, CheckingInd As Short
        Dim LoopNum, BarInd As Integer
        Dim LastArchiveFile As String
        Dim StormNum, AdvNum As Integer
        Dim NextStorm As String = ""
        Dim NextName As String = ""
        Dim FSpecC As Short = 0
        Dim NextDateTime As String = ""
        Dim StmTestVal As Short
        Dim RetMsg As String = ""
        Dim BinFilF As Boolean

        Dim NextAdv, NextLat, NextLon As String

        ' The main timer is paused while the shared arrays are rewritten and restored to its
        ' earlier state at the end. The catch swallows errors, so the restore runs in either case.
        Dim MainTimerStatus As Boolean = MainTimer.Enabled
        MainTimer.Enabled = False

        LastArchiveFile = ""
        StormNum = 0
        AdvNum = 0
        NextStorm = ""
        NextDateTime = ""

        ' The counts are reset before reading, so they reflect only the file being loaded.
        NumberArchiveATLStorms = 0
        NumberArchiveEPCStorms = 0
        NumberArchiveCPCStorms = 0
        NumberArchiveWPCStorms = 0
        NumberArchiveSPCStorms = 0

        Try

            ' Input reads one comma- or quote-delimited field per call. The file must hold exactly
            ' this order: storm count, then for each storm its basin code, name and advisory
            ' count, each followed by five fields per advisory.
            FileOpen(1, ThisFilSpec, OpenMode.Input, OpenAccess.Default)
            Input(1, NumberArchiveStorms)

            For BarInd = 1 To NumberArchiveStorms
                ' Read One Storm's RAdvisory Index tree
                ArchiveStormStats(BarInd).AdvisoryHighlightDisplayed = False
                ' Input fills each field in place. Reading past the arrays' bounds throws, and the
                ' error is reported through the catch.
                Input(1, ArchiveStormStats(BarInd).Basin)

                ' An unknown basin code is counted nowhere and leaves that storm's BasinID
                ' unchanged.
                Select Case ArchiveStormStats(BarInd).Basin
                    Case "ATL"
                        NumberArchiveATLStorms = CShort(NumberArchiveATLStorms + 1)
                        ArchiveStormStats(BarInd).BasinID = StormBasin.Atlantic
                    Case "EPC"
                        NumberArchiveEPCStorms = CShort(NumberArchiveEPCStorms + 1)
                        ArchiveStormStats(BarInd).BasinID = StormBasin.EastPac
                    Case "CPC"
                        NumberArchiveCPCStorms = CShort(NumberArchiveCPCStorms + 1)
                        ArchiveStormStats(BarInd).BasinID = StormBasin.CentPac
                    Case "WPC"
                        NumberArchiveWPCStorms = CShort(NumberArchiveWPCStorms + 1)
                        ArchiveStormStats(BarInd).BasinID = StormBasin.WestPac
                    Case "SPC"
                        NumberArchiveSPCStorms = CShort(NumberArchiveSPCStorms + 1)
                        ArchiveStormStats(BarInd).BasinID = StormBasin.SouthPac
                End Select

                Input(1, ArchiveStormStats(BarInd).StormName)
                Input(1, ArchiveStormStats(BarInd).NumberOfAdvisories)

                ' Each advisory record has five fields in a fixed order: number, maximum wind,
                ' date-time, latitude and longitude.
                For AdvNum = 1 To ArchiveStormStats(BarInd).NumberOfAdvisories
                    Input(1, ArchiveAdvisoryStats(BarInd, AdvNum).AdvisoryNumber)
                    Input(1, ArchiveAdvisoryStats(BarInd, AdvNum).MaxWindKts)
                    Input(1, ArchiveAdvisoryStats(BarInd, AdvNum).DateTimeZ)
                    Input(1, ArchiveAdvisoryStats(BarInd, AdvNum).PastPoints.Lat)
                    Input(1, ArchiveAdvisoryStats(BarInd, AdvNum).PastPoints.Lon)
                Next

                ArchiveStormStats(BarInd).StormSelected = False
            Next

            ' Any remaining records come in threes: a 1-based storm index, a name and a file name.
            ' Only the file name is kept, in STMFileName of the storm at that index.
            While Not EOF(1)

                Input(1, StmTestVal)
                Input(1, NextName)
                Input(1, RetMsg)

                ArchiveStormStats(StmTestVal).STMFileName = RetMsg
            End While

            FileClose(1)
            ' This is set only after the whole file has been read without error.
            PreviousArchiveYearFileLoaded = ThisFilSpec

            ' The loop leaves CheckingInd at the last "." in the path.
            For LoopNum = 1 To Len(ThisFilSpec)
                If Mid(ThisFilSpec, LoopNum, 1) = "." Then
                    CheckingInd = CShort(LoopNum)
                End If
            Next

            ' The year is the four characters just before the last dot. For "arch1234.dat" the dot
            ' is at position 9, so Mid(…, 5, 4) gives "1234". With no dot, CheckingInd stays 0 and
            ' the previous year is kept.
            If CheckingInd > 4 Then
                YearOfThisArchiveFile = Mid(ThisFilSpec, CheckingInd - 4, 4)
            End If

        Catch ex As Exception
            ' FileClose() closes file 1 even if the error came midway through the records.
            RetMsg = " An error has occurred in loading " + ThisFilSpec + ".  Error: " + ex.Message
            FileClose()
            TimedAlert(RetMsg)

        End Try

        MainTimer.Enabled = MainTimerStatus

    End Sub

    ''' <summary>
    ''' Builds the Tropical Outlook display by copying OUTLOOK.txt to OutlookDisc.txt and appending
    ''' the rain discussion to the copy, then loads the result.
    ''' </summary>
    Public Sub LoadTropicalOutlookText()
        Dim OutlookFile As String
        Dim TextPath As String
        Dim StormBasinFolder As String

        Dim OutlookDisc As String

        Dim QPFDiscussionFile As String
        Dim FoundFile As String
        Dim FoundDisFile As String
        Dim Advnextstring As String = ""

        ' The outlook comes from the AdvyText folder and the rain discussion from a separate rain
        ' folder.
        TextPath = Folders.HurrevacAppDataDirectory + "\AdvyText\"
        StormBasinFolder = Folders.HurrevacAppDataDirectory + "\rain\"

        Try
            OutlookFile = TextPath + "OUTLOOK.txt"
            QPFDiscussionFile = StormBasinFolder + "qpfdisc.txt"
            OutlookDisc = TextPath + "OutlookDisc.txt"

            ' Both files must exist for the box to be loaded. With only OUTLOOK.txt, the copy is
            ' made but the box keeps whatever it already showed.
            FoundFile = Dir(OutlookFile, vbNormal)
            FoundDisFile = Dir(QPFDiscussionFile, vbNormal)

            If FoundFile <> "" Then
                ' FileCopy overwrites any OutlookDisc.txt left from an earlier run, so lines are
                ' never appended twice.
                FileCopy(OutlookFile, OutlookDisc)

                If FoundDisFile <> "" Then
                    ' File 1 is in Append mode, so each line of qpfdisc.txt read from file 2 is
                    ' added after the outlook text.
                    FileOpen(1, OutlookDisc, OpenMode.Append)
                    FileOpen(2, QPFDiscussionFile, OpenMode.Input)
                    While Not EOF(2)
                        Advnextstring = LineInput(2)
                        PrintLine(1, Advnextstring)
                    End While
                    ' Both files must be closed before LoadFile. This flushes the appended lines
                    ' into OutlookDisc.txt and frees it for reading.
                    FileClose()

                    TropOutlookTextBox.LoadFile(OutlookDisc, RichTextBoxStreamType.PlainText)
                    ' TropOutlookFile records the original OUTLOOK.txt path, not the combined file
                    ' that is shown.
                    TropOutlookFile = OutlookFile
                End If

            End If

        Catch ex As Exception
            FileClose()
        End Try

        ' Be sure that something is in the box:
        If TropOutlookTextBox.Text.Trim.Length = 0 Then
            ' This fallback also covers the case where a file existed but the box was left blank.
            TropOutlookTextBox.Text = CRLF(1) + "The Tropical Outlook file was not downloaded." + CRLF(1) + _
                "Either it was not found on the stormdata.example Website, or there was a problem in downloading." + CRLF(1) + _
                "Please ensure that your computer is connected to the internet."
        End If

    End Sub

End Class
