' Copies saved configuration files and an archive track file from a backup folder into the
' application data folder, and centers the storm map on a storm. TransferPreviousConfig copies the
' files, and any failure is silently ignored. TreeHasNode finds a tree node by its text. The
' name-based ZoomMapToStorm looks the storm up and passes it to the Storm overload, which centers
' the map and then finalizes it.
Imports System.IO
Imports ThinkGeo.MapSuite.Core
Imports HurrevacWebServices.HurrevacWebServices
Partial Public Class Ellaza
    Inherits HurrevacBaseForm

    Private Sub TransferPreviousConfig()

        ' 2 cases. IF user just installed Hurrevac, there might be data in archives or configs in the
        ' C:\Users\<username>\AppData\Local\Hurrevac Backup folder that need to be transfered
        Dim sourceFile As String = ""
        Dim destinationFile As String = ""
        Dim fileName As String = ""

        ' New Configuration Files
        Dim configExtension As String = Folders.HurrevacAppDataBackupDirectory + "\*.cfg"
        Try
            ' Dir with a pattern starts a file enumeration, and each later argument-free Dir()
            ' returns the next match, or "" when none are left. The loop depends on this shared
            ' state, so no other Dir call may run inside it.
            fileName = Dir(configExtension, FileAttribute.Normal)
            If fileName = "" Then Exit Try
            Do While (fileName <> "")
                sourceFile = Folders.HurrevacAppDataBackupDirectory + "\" + fileName
                destinationFile = Folders.HurrevacAppDataDirectory + "\" + fileName
                ' If a copy throws, the empty Catch ends the whole loop, so any remaining .cfg
                ' files are not copied.
                FileCopy(sourceFile, destinationFile)
                fileName = Dir()
            Loop


        Catch ex As Exception
        End Try


        ' Archive Track Information
        Try
            sourceFile = Folders.HurrevacAppDataBackupDirectory + "\archive9999.txt"
            destinationFile = Folders.HurrevacAppDataDirectory + "\archive9999.txt"
            ' Given a full path, Dir returns the bare file name if the file exists and ""
            ' otherwise, so it serves here as an existence check.
            fileName = Dir(sourceFile, FileAttribute.Normal)
            If fileName <> "" Then
                ' If the file exists in the backup folder, then copy the file to the new folder
                FileCopy(sourceFile, destinationFile)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first search: a node's children are searched before its own text is compared, so a
    ''' matching descendant wins over a matching ancestor. Both sides are trimmed and lowercased,
    ''' and Nothing is returned when no node matches.
    ''' </summary>
    Private Function TreeHasNode(ByVal nodeText As String, ByVal theTreeNodes As Syncfusion.Windows.Forms.Tools.TreeNodeAdvCollection) As Syncfusion.Windows.Forms.Tools.TreeNodeAdv

        For Each theNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv In theTreeNodes
            If theNode.HasChildren Then
                Dim foundNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv = TreeHasNode(nodeText, theNode.Nodes)
                If Not foundNode Is Nothing Then
                    Return foundNode
                End If
            End If

            If theNode.Text.Trim.ToLower = nodeText.Trim.ToLower Then
                Return theNode
            End If
        Next
        Return Nothing
    End Function

    Private Sub ZoomMapToStorm(ByVal stormName As String, ByVal storms As StormCollection)

        ' A name that is not in the collection leaves the map unchanged.
        If storms.Contains(stormName) Then
            ZoomMapToStorm(storms(stormName))
        Else
        End If

    End Sub

    Private Sub ZoomMapToStorm(ByVal theStorm As Storm)
        If activeStorms.Display AndAlso activeStorms.HasSelectedStorm Then
            ' The condition checks the active collection's selection state, not theStorm itself.
            ' The stored longitude is negated to form the x coordinate, while latitude is used as
            ' is.
            Dim theShape As New PointShape(-theStorm.SelectedAdvisory.CurrentLocation.Lon, theStorm.SelectedAdvisory.CurrentLocation.Lat)
            Me.StormMap.CenterAt(theShape)
        End If
        If archiveStorms.Display AndAlso archiveStorms.HasSelectedStorm Then
            Dim theShape2 As New PointShape(-theStorm.SelectedAdvisory.CurrentLocation.Lon, theStorm.SelectedAdvisory.CurrentLocation.Lat)
            Me.StormMap.CenterAt(theShape2)
        End If
        ' Runs even when neither block centered the map.
        FinalizeMap(True)
    End Sub   ' ZoomMapToStorm(ByVal theStorm As Storm)

End Class
