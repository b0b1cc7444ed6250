' Builds the per-user data folder layout at startup and sets which storm items in the context
' menus are enabled. DoUserAppDataSetup cuts the platform's current user and all-users application
' data roots back to their Ellaza segment, derives every subfolder path into the
' CurrentUserFolders and AllUserFolders holders, creates the current user folders, then passes
' each all-users and current user pair to CopyFolderContentsIfMissing. The order inside it
' matters: paths are assigned before any folder is created, and every folder is created before the
' first copy, so each copy has an existing destination. EnablePopUpMenuStormItems reads the
' display flags and selected storms of activeStorms and archiveStorms and sets the Enabled flag of
' four menu items from them.
Imports GemBox.Spreadsheet.SpreadsheetInfo
Imports GemBox.Spreadsheet
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic



Imports System.IO

Imports System.Data.OleDb



Partial Public Class Ellaza
    Inherits HurrevacBaseForm

#Region " Hurrevac Initialization and Customization Routines "

#Region " Program Initialization and Setup"

    ''' <summary>
    ''' Sets every current user and all-users folder path, creates the current user folders, then
    ''' fills each one from its all-users counterpart. Both sets of paths end at the Ellaza
    ''' segment, whatever the framework appends after it.
    ''' </summary>
    Private Sub DoUserAppDataSetup()

        'This routine sets up user and all user folder variables for use throughout the program.

        Dim sRoot As String = ""
        Dim sRootAllUsers As String = ""
        Dim sMyDocuments As String = ""
        Dim ivar As Short

        ' Any exception while building the paths is swallowed by the matching empty Catch, so the
        ' creation block below still runs with whatever paths had been assigned before the
        ' failure.
        Try

            'Vista, Win7
            'user:     	C:\Users\<username>\Appdata\Roaming\
            'all users:	C:\ProgramData\
            sRoot = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
            ' Neither root is used as returned, because the platform adds its own folders after
            ' the application segment; the next steps cut each one back so it ends at that
            ' segment.
            sRootAllUsers = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData

            'Making sure we account for Hrrvac being compiled in 32 and 64 bit versions
            'Ensuring we have Hurrevac versions of the directory
            ivar = InStr(Replace(sRoot, "/", "\"), "\Ellaza") + 6
            ' InStr gives the one-based start of "\Ellaza", and adding 6 points at its last
            ' character, so Left keeps the path up to and including that segment with no trailing
            ' slash. Example: a match at character 28 gives ivar 34, and characters 28 to 34 are
            ' the seven characters of "\Ellaza". Replace swaps one character for one, so a
            ' position found in the normalized copy also fits the original sRoot.
            CurrentUserFolders.HurrevacAppDataDirectory = Strings.Left(sRoot, ivar)
            'Now for all users directory, append Hurrevac
            ivar = InStr(Replace(sRootAllUsers, "/", "\"), "\Ellaza") + 6
            ' Same cut for the all-users root, so both holders end at the same segment under
            ' different bases and the subfolder names below can be paired one to one.
            AllUserFolders.HurrevacAppDataDirectory = Strings.Left(sRootAllUsers, ivar)

            ' Every derived path adds a backslash and a subfolder name to the root, which relies
            ' on the cut above leaving no trailing slash. This backup path is the same string as
            ' BackupDirectory set further down.
            CurrentUserFolders.HurrevacAppDataBackupDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\backup"
            ' Each regional folder sits under its parent STMFiles folder; the create and copy
            ' steps below also go parent first, then the regions in this order.
            CurrentUserFolders.STMFileDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\STMFiles"
            CurrentUserFolders.STMFileDirectoryATL = CurrentUserFolders.HurrevacAppDataDirectory & "\STMFiles\Atlantic"
            CurrentUserFolders.STMFileDirectoryEPC = CurrentUserFolders.HurrevacAppDataDirectory & "\STMFiles\EastPac"
            CurrentUserFolders.STMFileDirectoryCPC = CurrentUserFolders.HurrevacAppDataDirectory & "\STMFiles\CentPac"
            CurrentUserFolders.STMFileDirectoryWPC = CurrentUserFolders.HurrevacAppDataDirectory & "\STMFiles\WestPac"
            CurrentUserFolders.STMFileDirectorySPC = CurrentUserFolders.HurrevacAppDataDirectory & "\STMFiles\SouthPac"

            CurrentUserFolders.ExerciseSTMFileDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\ExerciseSTMFiles"
            CurrentUserFolders.ExerciseSTMFileDirectoryATL = CurrentUserFolders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\Atlantic"
            CurrentUserFolders.ExerciseSTMFileDirectoryEPC = CurrentUserFolders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\EastPac"
            CurrentUserFolders.ExerciseSTMFileDirectoryCPC = CurrentUserFolders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\CentPac"
            CurrentUserFolders.ExerciseSTMFileDirectoryWPC = CurrentUserFolders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\WestPac"
            CurrentUserFolders.ExerciseSTMFileDirectorySPC = CurrentUserFolders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\SouthPac"

            CurrentUserFolders.TextFileDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\AdvyText"
            CurrentUserFolders.TextFileDirectoryATL = CurrentUserFolders.HurrevacAppDataDirectory & "\AdvyText\Atlantic"
            CurrentUserFolders.TextFileDirectoryEPC = CurrentUserFolders.HurrevacAppDataDirectory & "\AdvyText\EastPac"
            CurrentUserFolders.TextFileDirectoryCPC = CurrentUserFolders.HurrevacAppDataDirectory & "\AdvyText\CentPac"
            CurrentUserFolders.TextFileDirectoryWPC = CurrentUserFolders.HurrevacAppDataDirectory & "\AdvyText\WestPac"
            CurrentUserFolders.TextFileDirectorySPC = CurrentUserFolders.HurrevacAppDataDirectory & "\AdvyText\SouthPac"

            ' The remaining data folders are single subfolders of the root with no regional split.
            CurrentUserFolders.RainDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\rain"
            CurrentUserFolders.FloodDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\flood"
            CurrentUserFolders.TidesDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\tides"
            CurrentUserFolders.RiversDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\rivers"
            CurrentUserFolders.WindProbabilitiesDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\WindProbs"
            CurrentUserFolders.GISFileDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\gis"
            CurrentUserFolders.ETISDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\etis"
            CurrentUserFolders.EvacDataDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\evacdata"
            CurrentUserFolders.MapsFileDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\maps"
            CurrentUserFolders.BackupDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\backup"
            CurrentUserFolders.LegendImagesDIrectory = CurrentUserFolders.HurrevacAppDataDirectory & "\LegendImages"


            ' The all-users set uses the same subfolder names as the current user set, so each
            ' copy call below pairs the same relative folder under the two roots.
            AllUserFolders.HurrevacAppDataBackupDirectory = AllUserFolders.HurrevacAppDataDirectory & "\backup"
            ' Built from the all-users root, like the regional STM subfolders that follow it.
            AllUserFolders.STMFileDirectory = AllUserFolders.HurrevacAppDataDirectory & "\STMFiles"
            AllUserFolders.STMFileDirectoryATL = AllUserFolders.HurrevacAppDataDirectory & "\STMFiles\Atlantic"
            AllUserFolders.STMFileDirectoryEPC = AllUserFolders.HurrevacAppDataDirectory & "\STMFiles\EastPac"
            AllUserFolders.STMFileDirectoryCPC = AllUserFolders.HurrevacAppDataDirectory & "\STMFiles\CentPac"
            AllUserFolders.STMFileDirectoryWPC = AllUserFolders.HurrevacAppDataDirectory & "\STMFiles\WestPac"
            AllUserFolders.STMFileDirectorySPC = AllUserFolders.HurrevacAppDataDirectory & "\STMFiles\SouthPac"

            ' This path is under the current user root, so its copy below has the same source and
            ' destination.
            AllUserFolders.ExerciseSTMFileDirectory = CurrentUserFolders.HurrevacAppDataDirectory & "\ExerciseSTMFiles"   'Changed to Current user
            ' The regional exercise folders go back to the all-users root, unlike their parent set
            ' just above, so these five do have a source apart from their destination.
            AllUserFolders.ExerciseSTMFileDirectoryATL = AllUserFolders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\Atlantic"
            AllUserFolders.ExerciseSTMFileDirectoryEPC = AllUserFolders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\EastPac"
            AllUserFolders.ExerciseSTMFileDirectoryCPC = AllUserFolders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\CentPac"
            AllUserFolders.ExerciseSTMFileDirectoryWPC = AllUserFolders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\WestPac"
            AllUserFolders.ExerciseSTMFileDirectorySPC = AllUserFolders.HurrevacAppDataDirectory & "\ExerciseSTMFiles\SouthPac"

            AllUserFolders.TextFileDirectory = AllUserFolders.HurrevacAppDataDirectory & "\AdvyText"
            AllUserFolders.TextFileDirectoryATL = AllUserFolders.HurrevacAppDataDirectory & "\AdvyText\Atlantic"
            AllUserFolders.TextFileDirectoryEPC = AllUserFolders.HurrevacAppDataDirectory & "\AdvyText\EastPac"
            AllUserFolders.TextFileDirectoryCPC = AllUserFolders.HurrevacAppDataDirectory & "\AdvyText\CentPac"
            AllUserFolders.TextFileDirectoryWPC = AllUserFolders.HurrevacAppDataDirectory & "\AdvyText\WestPac"
            AllUserFolders.TextFileDirectorySPC = AllUserFolders.HurrevacAppDataDirectory & "\AdvyText\SouthPac"

            AllUserFolders.RainDirectory = AllUserFolders.HurrevacAppDataDirectory & "\rain"
            AllUserFolders.FloodDirectory = AllUserFolders.HurrevacAppDataDirectory & "\flood"
            AllUserFolders.TidesDirectory = AllUserFolders.HurrevacAppDataDirectory & "\tides"
            AllUserFolders.RiversDirectory = AllUserFolders.HurrevacAppDataDirectory & "\rivers"
            AllUserFolders.GISFileDirectory = AllUserFolders.HurrevacAppDataDirectory & "\gis"
            AllUserFolders.ETISDirectory = AllUserFolders.HurrevacAppDataDirectory & "\etis"
            AllUserFolders.EvacDataDirectory = AllUserFolders.HurrevacAppDataDirectory & "\evacdata"
            AllUserFolders.MapsFileDirectory = AllUserFolders.HurrevacAppDataDirectory & "\maps"
            AllUserFolders.BackupDirectory = AllUserFolders.HurrevacAppDataDirectory & "\backup"
            AllUserFolders.LegendImagesDIrectory = AllUserFolders.HurrevacAppDataDirectory & "\LegendImages"
            ' WindProbabilitiesDirectory is assigned last in this set but is still paired with its
            ' current user counterpart in the copy list.
            AllUserFolders.WindProbabilitiesDirectory = AllUserFolders.HurrevacAppDataDirectory & "\WindProbs"

            'The Document Export folder should just be for a folder used by the user.  It should be
            'the User's _MyDocuments_, _desktop_ or _pictures_ folder.
            'Hurrevac should not place a folder within the User's USER Folder that needs to be hidden in the maintenance
            ' of menu items that allow the user to go to a file location and pick a file for uploading into Hurrevac.

            Try
                ' If reading the documents folder throws, the Catch below points both export
                ' folders at the advisory text folders instead.
                sMyDocuments = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                CurrentUserFolders.DocumentExportFolder = sMyDocuments
                ' The Hurrevac export folder is only given a path here; the creation block below
                ' does not create it.
                CurrentUserFolders.HurrevacDocumentExportFolder = sMyDocuments & "\Ellaza"

                ' The all-users export folders also point into the current user's documents
                ' folder, so both holders share one export location.
                AllUserFolders.DocumentExportFolder = sMyDocuments
                AllUserFolders.HurrevacDocumentExportFolder = sMyDocuments & "\Ellaza"
            Catch ex As Exception
                ' The fallback reads TextFileDirectory, so these assignments must stay after the
                ' AdvyText paths are set. In this case the Hurrevac export folder is the same
                ' folder with no "\Ellaza" added.
                sMyDocuments = CurrentUserFolders.TextFileDirectory
                CurrentUserFolders.DocumentExportFolder = sMyDocuments
                CurrentUserFolders.HurrevacDocumentExportFolder = sMyDocuments

                ' Unlike the current user branch, the all-users fallback takes its own AdvyText
                ' path from the all-users root.
                AllUserFolders.DocumentExportFolder = AllUserFolders.TextFileDirectory
                AllUserFolders.HurrevacDocumentExportFolder = AllUserFolders.TextFileDirectory
            End Try


        Catch ex As Exception
        End Try

        ' Creation and copying run in a separate Try; an exception on any folder stops every
        ' create and copy after it, and the Catch reports it in a message box.
        Try
            ' The root is created first. Directory.CreateDirectory also creates any missing parent
            ' folders and does nothing if the folder already exists.
            If Not Directory.Exists(CurrentUserFolders.HurrevacAppDataDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.HurrevacAppDataDirectory)
            End If
            ' HurrevacAppDataBackupDirectory and BackupDirectory hold the same path, so the later
            ' BackupDirectory check finds the folder already made here.
            If Not Directory.Exists(CurrentUserFolders.HurrevacAppDataBackupDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.HurrevacAppDataBackupDirectory)
            End If
            If Not Directory.Exists(CurrentUserFolders.STMFileDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.STMFileDirectory)
            End If
            If Not Directory.Exists(CurrentUserFolders.STMFileDirectoryATL) Then
                Directory.CreateDirectory(CurrentUserFolders.STMFileDirectoryATL)
            End If
            If Not Directory.Exists(CurrentUserFolders.STMFileDirectoryEPC) Then
                Directory.CreateDirectory(CurrentUserFolders.STMFileDirectoryEPC)
            End If
            If Not Directory.Exists(CurrentUserFolders.STMFileDirectoryCPC) Then
                Directory.CreateDirectory(CurrentUserFolders.STMFileDirectoryCPC)
            End If
            If Not Directory.Exists(CurrentUserFolders.STMFileDirectoryWPC) Then
                Directory.CreateDirectory(CurrentUserFolders.STMFileDirectoryWPC)
            End If
            If Not Directory.Exists(CurrentUserFolders.STMFileDirectorySPC) Then
                Directory.CreateDirectory(CurrentUserFolders.STMFileDirectorySPC)
            End If

            ' The top-level exercise folder and its regions are created under the current user
            ' root, the same as every other folder in this block.
            If Not Directory.Exists(CurrentUserFolders.ExerciseSTMFileDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.ExerciseSTMFileDirectory)
            End If
            If Not Directory.Exists(CurrentUserFolders.ExerciseSTMFileDirectoryATL) Then
                Directory.CreateDirectory(CurrentUserFolders.ExerciseSTMFileDirectoryATL)
            End If
            If Not Directory.Exists(CurrentUserFolders.ExerciseSTMFileDirectoryEPC) Then
                Directory.CreateDirectory(CurrentUserFolders.ExerciseSTMFileDirectoryEPC)
            End If
            If Not Directory.Exists(CurrentUserFolders.ExerciseSTMFileDirectoryCPC) Then
                Directory.CreateDirectory(CurrentUserFolders.ExerciseSTMFileDirectoryCPC)
            End If
            If Not Directory.Exists(CurrentUserFolders.ExerciseSTMFileDirectoryWPC) Then
                Directory.CreateDirectory(CurrentUserFolders.ExerciseSTMFileDirectoryWPC)
            End If
            If Not Directory.Exists(CurrentUserFolders.ExerciseSTMFileDirectorySPC) Then
                Directory.CreateDirectory(CurrentUserFolders.ExerciseSTMFileDirectorySPC)
            End If

            If Not Directory.Exists(CurrentUserFolders.TextFileDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.TextFileDirectory)
            End If
            If Not Directory.Exists(CurrentUserFolders.TextFileDirectoryATL) Then
                Directory.CreateDirectory(CurrentUserFolders.TextFileDirectoryATL)
            End If
            If Not Directory.Exists(CurrentUserFolders.TextFileDirectoryEPC) Then
                Directory.CreateDirectory(CurrentUserFolders.TextFileDirectoryEPC)
            End If
            If Not Directory.Exists(CurrentUserFolders.TextFileDirectoryCPC) Then
                Directory.CreateDirectory(CurrentUserFolders.TextFileDirectoryCPC)
            End If
            If Not Directory.Exists(CurrentUserFolders.TextFileDirectoryWPC) Then
                Directory.CreateDirectory(CurrentUserFolders.TextFileDirectoryWPC)
            End If
            If Not Directory.Exists(CurrentUserFolders.TextFileDirectorySPC) Then
                Directory.CreateDirectory(CurrentUserFolders.TextFileDirectorySPC)
            End If

            ' The flat data folders follow; WindProbabilitiesDirectory is created last here
            ' although it was assigned earlier for the current user.
            If Not Directory.Exists(CurrentUserFolders.RainDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.RainDirectory)
            End If
            If Not Directory.Exists(CurrentUserFolders.FloodDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.FloodDirectory)
            End If
            If Not Directory.Exists(CurrentUserFolders.TidesDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.TidesDirectory)
            End If
            If Not Directory.Exists(CurrentUserFolders.RiversDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.RiversDirectory)
            End If
            If Not Directory.Exists(CurrentUserFolders.GISFileDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.GISFileDirectory)
            End If
            If Not Directory.Exists(CurrentUserFolders.ETISDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.ETISDirectory)
            End If
            If Not Directory.Exists(CurrentUserFolders.EvacDataDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.EvacDataDirectory)
            End If
            If Not Directory.Exists(CurrentUserFolders.MapsFileDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.MapsFileDirectory)
            End If
            If Not Directory.Exists(CurrentUserFolders.BackupDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.BackupDirectory)
            End If
            If Not Directory.Exists(CurrentUserFolders.LegendImagesDIrectory) Then
                Directory.CreateDirectory(CurrentUserFolders.LegendImagesDIrectory)
            End If
            If Not Directory.Exists(CurrentUserFolders.WindProbabilitiesDirectory) Then
                Directory.CreateDirectory(CurrentUserFolders.WindProbabilitiesDirectory)
            End If


            ' Copies start only after every destination folder above exists. Each call passes the
            ' all-users folder first and the current user folder second, beginning with the two
            ' roots.
            CopyFolderContentsIfMissing(AllUserFolders.HurrevacAppDataDirectory, CurrentUserFolders.HurrevacAppDataDirectory)

            ' The all-users STM path is set from the all-users root, so its files are copied to the
            ' current user folder here.
            CopyFolderContentsIfMissing(AllUserFolders.STMFileDirectory, CurrentUserFolders.STMFileDirectory)
            CopyFolderContentsIfMissing(AllUserFolders.STMFileDirectoryATL, CurrentUserFolders.STMFileDirectoryATL)
            CopyFolderContentsIfMissing(AllUserFolders.STMFileDirectoryEPC, CurrentUserFolders.STMFileDirectoryEPC)
            CopyFolderContentsIfMissing(AllUserFolders.STMFileDirectoryCPC, CurrentUserFolders.STMFileDirectoryCPC)
            CopyFolderContentsIfMissing(AllUserFolders.STMFileDirectoryWPC, CurrentUserFolders.STMFileDirectoryWPC)
            CopyFolderContentsIfMissing(AllUserFolders.STMFileDirectorySPC, CurrentUserFolders.STMFileDirectorySPC)

            CopyFolderContentsIfMissing(AllUserFolders.ExerciseSTMFileDirectory, CurrentUserFolders.ExerciseSTMFileDirectory)
            ' The regional exercise sources come from the all-users root, so these five calls have
            ' a source apart from the destination.
            CopyFolderContentsIfMissing(AllUserFolders.ExerciseSTMFileDirectoryATL, CurrentUserFolders.ExerciseSTMFileDirectoryATL)
            CopyFolderContentsIfMissing(AllUserFolders.ExerciseSTMFileDirectoryEPC, CurrentUserFolders.ExerciseSTMFileDirectoryEPC)
            CopyFolderContentsIfMissing(AllUserFolders.ExerciseSTMFileDirectoryCPC, CurrentUserFolders.ExerciseSTMFileDirectoryCPC)
            CopyFolderContentsIfMissing(AllUserFolders.ExerciseSTMFileDirectoryWPC, CurrentUserFolders.ExerciseSTMFileDirectoryWPC)
            CopyFolderContentsIfMissing(AllUserFolders.ExerciseSTMFileDirectorySPC, CurrentUserFolders.ExerciseSTMFileDirectorySPC)

            CopyFolderContentsIfMissing(AllUserFolders.TextFileDirectory, CurrentUserFolders.TextFileDirectory)
            CopyFolderContentsIfMissing(AllUserFolders.TextFileDirectoryATL, CurrentUserFolders.TextFileDirectoryATL)
            CopyFolderContentsIfMissing(AllUserFolders.TextFileDirectoryEPC, CurrentUserFolders.TextFileDirectoryEPC)
            CopyFolderContentsIfMissing(AllUserFolders.TextFileDirectoryCPC, CurrentUserFolders.TextFileDirectoryCPC)
            CopyFolderContentsIfMissing(AllUserFolders.TextFileDirectoryWPC, CurrentUserFolders.TextFileDirectoryWPC)
            CopyFolderContentsIfMissing(AllUserFolders.TextFileDirectorySPC, CurrentUserFolders.TextFileDirectorySPC)

            ' Each flat data folder is paired with its all-users counterpart in the same order as
            ' the creates above.
            CopyFolderContentsIfMissing(AllUserFolders.RainDirectory, CurrentUserFolders.RainDirectory)
            CopyFolderContentsIfMissing(AllUserFolders.FloodDirectory, CurrentUserFolders.FloodDirectory)
            CopyFolderContentsIfMissing(AllUserFolders.TidesDirectory, CurrentUserFolders.TidesDirectory)
            CopyFolderContentsIfMissing(AllUserFolders.RiversDirectory, CurrentUserFolders.RiversDirectory)
            CopyFolderContentsIfMissing(AllUserFolders.GISFileDirectory, CurrentUserFolders.GISFileDirectory)
            CopyFolderContentsIfMissing(AllUserFolders.ETISDirectory, CurrentUserFolders.ETISDirectory)
            CopyFolderContentsIfMissing(AllUserFolders.EvacDataDirectory, CurrentUserFolders.EvacDataDirectory)
            CopyFolderContentsIfMissing(AllUserFolders.MapsFileDirectory, CurrentUserFolders.MapsFileDirectory)
            ' Only BackupDirectory is passed; HurrevacAppDataBackupDirectory names the same folder
            ' and gets no call of its own.
            CopyFolderContentsIfMissing(AllUserFolders.BackupDirectory, CurrentUserFolders.BackupDirectory)
            CopyFolderContentsIfMissing(AllUserFolders.LegendImagesDIrectory, CurrentUserFolders.LegendImagesDIrectory)
            CopyFolderContentsIfMissing(AllUserFolders.WindProbabilitiesDirectory, CurrentUserFolders.WindProbabilitiesDirectory)

        Catch ex As Exception
            ' The message box is the only report; the routine then returns normally, leaving
            ' whatever folders and copies were finished before the error.
            MsgBox("DoUserAppDataSetup: Error creating system folders and files: " & ex.Message())
        End Try

    End Sub

#End Region


#Region " Context Menu Item setups "

    ''' <summary>
    ''' Sets the Enabled flag of ZoomToSelectedStorm, SelectNearestAdvisory,
    ''' SelectForecastHourToolStripMenuItem and mnuMoveStormInfoBox from the Display flag and
    ''' selected storm of activeStorms and archiveStorms.
    ''' </summary>
    Private Sub EnablePopUpMenuStormItems()

        'Processing is from
        'Parts of toolstripzoomtostorm in Hurrevac.vb
        'toolstripSelectNearestAdvisory in hurrevac.vb
        'toolstripSelectForecastPeriod in hurrevac.vb

        'This routine should set the enabled status of each of the three different
        'storm related context menu items for both the main hotmap menu
        'and the storm info menu.

        'Reset all the options to disabled - then the various cases will enable them as appropriate.

        ZoomToSelectedStorm.Enabled = False
        ' All three storm items start disabled, so they stay disabled when neither collection
        ' displays.
        SelectNearestAdvisory.Enabled = False
        SelectForecastHourToolStripMenuItem.Enabled = False

        ' AndAlso keeps SelectedStorm() from being called unless HasSelectedStorm is true, and
        ' If(condition, True, False) yields the same Boolean as the condition itself.
        If activeStorms.Display = True Then
            ZoomToSelectedStorm.Enabled = If((activeStorms.HasSelectedStorm AndAlso activeStorms.SelectedStorm().Display), True, False)
            SelectNearestAdvisory.Enabled = If((activeStorms.HasSelectedStorm AndAlso activeStorms.SelectedStorm().Display), True, False)
            SelectForecastHourToolStripMenuItem.Enabled = If((activeStorms.HasSelectedStorm AndAlso activeStorms.SelectedStorm().Display), True, False)
        End If
        ' This block runs after the active one and overwrites its results, so when both
        ' collections display, the archive selection alone decides these three items. Example:
        ' active has a displayed selection, archive displays with none, and all three end
        ' disabled.
        If archiveStorms.Display = True Then
            ZoomToSelectedStorm.Enabled = If((archiveStorms.HasSelectedStorm AndAlso archiveStorms.SelectedStorm().Display), True, False)
            SelectNearestAdvisory.Enabled = If((archiveStorms.HasSelectedStorm AndAlso archiveStorms.SelectedStorm().Display), True, False)
            SelectForecastHourToolStripMenuItem.Enabled = If((archiveStorms.HasSelectedStorm AndAlso archiveStorms.SelectedStorm().Display), True, False)
        End If

        'Move not available if neither set to display
        If ((activeStorms.Display = True) OrElse (archiveStorms.Display = True)) = False Then
            ' Neither collection displays. The two Is Nothing branches must stay ahead of the two
            ' Display branches: once they fail, a displayed collection is known to have a
            ' selection, so SelectedStorm().Display is never read on Nothing.
            mnuMoveStormInfoBox.Enabled = False
        ElseIf (activeStorms.Display = True AndAlso
                         (activeStorms.SelectedStorm() Is Nothing) = True) Then
            mnuMoveStormInfoBox.Enabled = False
        ElseIf (archiveStorms.Display = True AndAlso
                         (archiveStorms.SelectedStorm() Is Nothing) = True) Then
            mnuMoveStormInfoBox.Enabled = False
        ElseIf (activeStorms.Display = True AndAlso
                         activeStorms.SelectedStorm().Display = False) Then
            mnuMoveStormInfoBox.Enabled = False
        ElseIf (archiveStorms.Display = True AndAlso
                         archiveStorms.SelectedStorm().Display = False) Then
            ' The archive selection exists but is not displayed; any displayed collection whose
            ' selection fails a check disables the item, whatever the other collection holds.
            mnuMoveStormInfoBox.Enabled = False
        Else
            ' Reached only when every displayed collection has a selected storm that is itself
            ' displayed. Example: both collections display, archive has a displayed selection and
            ' active's SelectedStorm() is Nothing; the three items above end enabled, but the
            ' active Is Nothing branch disables this one.
            mnuMoveStormInfoBox.Enabled = True
        End If

    End Sub

#End Region

#End Region

End Class
