' Checks the primary website for a file of sizes and, when the download works, refreshes the
' active storm data, tree views and map. GetStatusCheck pauses MainTimer and suspends layout, and
' hides the active storms tab while the archive tab is selected. Every exit path restores all
' three. A failed download raises the failure counter ar and shows a timed alert, and for the
' first three failures it moves the next poll about a minute away. On success the counter resets,
' and the status files, active storms (through ReloadActiveStorms), tree views and map are
' reloaded.
Imports System.Windows.Forms
Imports mod_TextFunctions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Button
Imports System
Imports System.Drawing
Imports System.IO
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports MapSuiteCore
Imports DesktopEdition
Imports System.Data.OleDb
Imports System.Threading
Imports mod_WebAndFiles

Partial Public Class Ellaza
    Inherits HurrevacBaseForm
#Region "Class and member definitions"
    ''' <summary>
    ''' Counts download failures in a row; reset to zero after any successful download.
    ''' </summary>
    Private ar As Short
#End Region

    Private sub GetStatusCheck()
        Dim OldTimerState As Boolean = MainTimer.Enabled, GetURL As String, SaveIn As String, FSizeFil As String, OldFSizeFil As String, StatusURL As String = "empty"
        Dim ErrorMessage As String, StormIndex as integer, Retval as boolean

        lblStatusBar.Text = "Checking for data updates"
        Me.Refresh()

        MainTimer.Enabled = False

        ' Saved so the same tab can be selected again once the tree views have been rebuilt.
        StormIndex = activeAndArchiveTab.SelectedIndex
        If StormIndex = 1 Then ActiveStormsTab.TabVisible = False

        Me.SuspendLayout()

        FSizeFil = Folders.HurrevacAppDataDirectory & "\filesizes.txt"
        OldFSizeFil = Folders.HurrevacAppDataDirectory & "\oldfilesizes.txt"
        ' Keeps the previous sizes file before the download overwrites FSizeFil.
        If File.Exists(FSizeFil) Then FileCopy(FSizeFil, OldFSizeFil)
        SaveIn = Folders.HurrevacAppDataDirectory
        GetURL = PrimaryWebSiteURL & "/" & "filesizes.txt"
        StatusURL = mod_TextFunctions.FileStringFromPath(GetURL,"/")
        Try
            DownloadFile(GetURL, FSizeFil)
            HttpError = CheckDownloadedFileForHTTP(FSizeFil)
        Catch ex As Exception
            ErrorMessage = "There was an error connecting to the website " & vbCrLf & ex.Message & vbCrLf & FSizeFil & vbCrLf & GetURL
            ErrorMessage += vbCrLf & "If internet connection OK, check Connection Settings in Setup" & vbCrLf
            ' From the fourth failure in a row on, there is no retry note and the poll interval is
            ' left alone.
            ar += 1S
            If ar < 4 Then
                ErrorMessage += vbCrLf & "Will recheck in 1 minute"
            End If


            mod_TextFunctions.TimedAlert(ErrorMessage)
            If ar < 4 Then
                ' Leaves 60 seconds of the interval to run; for example, an interval of 300 sets
                ' elapsed to 240.
                PollTimerStats.ElapsedTimeInSeconds = PollTimerStats.PollIntervalInSeconds - 60
            End If
            TimeoutTimer.Enabled = True
            lblStatusBar.Text = " " & Format(Now, "hh:mm:ss tt") & " Error connecting "
            LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Error connecting ")
            ActiveStormsTab.TabVisible = True
            Me.ResumeLayout()
            MainTimer.Enabled = OldTimerState
            Exit Sub
        End Try

        ar = 0
        LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Downloaded " & StatusURL)
        ' Any text returned by CheckDownloadedFileForHTTP skips the whole reload, and only the tab
        ' and layout are restored.
        If HttpError = "" Then
            If InStr(StatusURL, ".zip") Then
                'download a compressed version of the file and evaluate it
                UnzipThisFile(FSizeFil, SaveIn, Retval)
                If Retval Then
                    'unzipping has failed or file is corrupted
                    lblStatusBar.Text = " " & Format(Now, "hh:mm:ss tt") & " Unzip " & StatusURL & " failed"
                    LogForm.LogListBox.Items.Add(" " & Format(Now, "hh:mm:ss tt") & " Unzip " & StatusURL & " failed")
                    ActiveStormsTab.TabVisible = True
                    Me.ResumeLayout()
                    MainTimer.Enabled = OldTimerState
                    Exit Sub
                End If
            End If

            ' Status files come first, then the storms are reloaded from them, then the legend,
            ' tree views and map are rebuilt.
            GetStatusFilesIfNeeded()
            ReloadActiveStorms()
            SelectLegendCheckboxItems()


            InitializeTreeViews(False)
            activeAndArchiveTab.SelectedIndex = StormIndex

            ' Exactly one storm collection is displayed to match the restored tab; any other index
            ' leaves both Display flags unchanged.
            If activeAndArchiveTab.SelectedIndex = 0 Then
                activeStorms.Display = True
                archiveStorms.Display = False
            End If
            If activeAndArchiveTab.SelectedIndex = 1 Then
                archiveStorms.Display = True
                activeStorms.Display = False
            End If
            ActiveStormsTab.TabVisible = True

            FinalizeMap(False)

            Me.ResumeLayout()
        Else
            ActiveStormsTab.TabVisible = True
            Me.ResumeLayout()
        End If
        MainTimer.Enabled = OldTimerState
    End Sub

    ''' <summary>
    ''' Reads the status file again, then each active storm from its file, on its latest advisory.
    ''' Update Now and the manual entry's Save call it.
    ''' </summary>
    Friend Sub ReloadActiveStorms()
        LoadStatusFile()
        For Each x As Storm In activeStorms
            ' Existing layers are removed before the storm is read again from its file.
            x.RemoveStormLayers(x)
            x.UpdateStormFromFile()
            ' The latest advisory is the last item, so each storm must have at least one advisory;
            ' an empty list gives index -1.
            x.SelectedAdvisory = x.Advisories.Item(x.Advisories.Count - 1)
        Next
    End Sub


End Class
