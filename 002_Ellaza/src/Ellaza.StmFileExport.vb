' Exports the currently loaded storm plot by copying its file to a location the user picks, and
' adds a helper that finds a tree node by its text. The export reads the current file path, shows
' the save dialog of GISFileForm, forces the chosen name to end in ".stm", then copies the file
' there.
#Region "Imports"

Imports System.IO
Imports Ellaza.modGIS
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Runtime.Serialization


#End Region 'Imports

Partial Public Class Ellaza
  Inherits HurrevacBaseForm

#Region "Export STM File"

  Private Sub ExportSTMFile()

    Dim fullPath As String
    Dim newFullPath As String
    Dim fileName As String
    Dim newFileName As String
    Dim fileExt As String
    Dim lastDotPosition As Int16
    Dim charPosition As Int16
    fullPath = ""
    fileName = ""
    newFullPath = ""
    fileExt = ""
    newFileName = ""

    Try
      fullPath = A_PublicSubs.CurrentFilePath
      fileName = FileStringFromPath(fullPath, "\")
      With GISFileForm.SaveFileDialog1
        .FileName = fileName
        .Title = "Export Displayed Storm Plot to (.stm) file.."
        .Filter = "Hurrevac StormPlot file (*.stm)|*.stm"
        .OverwritePrompt = True
        .FilterIndex = 1
        ' Nothing is copied unless the user confirms the dialog.
        If .ShowDialog() = DialogResult.OK Then
          'Must trim right to get rid of ButtonClickType extra spaces
          If .FileName <> "" Then
            fileExt = "stm"
            newFileName = .FileName
            newFileName = RTrim(newFileName)
            ' Mid is 1-based, so each dot found overwrites lastDotPosition and the last one wins;
            ' for "storm.txt" it ends at 6.
            For charPosition = 1 To Len(newFileName)
              If Mid(newFileName, charPosition, 1) = "." Then lastDotPosition = charPosition
            Next charPosition
            If lastDotPosition = 0 Then 'There was no current extension
              newFileName = newFileName & "." & fileExt
            Else
              ' Keeping the first lastDotPosition - 1 characters swaps the extension, so
              ' "storm.txt" becomes "storm.stm".
              newFileName = Strings.Left(newFileName, lastDotPosition - 1) & "." & fileExt
            End If
            newFullPath = newFileName
          Else 'Cancel was clicked, or no file selected
            newFullPath = ""
          End If
          'save with new filepath
          FileCopy(fullPath, newFullPath)
        End If
      End With
    Catch ex As Exception
      ' Any failure from the dialog or the copy is shown to the user instead of being thrown.
      MsgBox("The storm plot could not be exported." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Export Storm Plot")
    End Try
  End Sub

#End Region 'Export STM File

#Region "Helper Functions"

  ''' <summary>
  ''' Only the direct children of the tree are checked. A node matches if its text equals nodeText
  ''' after trimming and lowercasing both, so " Storms" matches "storms". The first match is
  ''' returned, or Nothing if there is none.
  ''' </summary>
  Private Function FindTopLevelNodeByText(ByVal nodeText As String, ByVal theTree As TreeViewAdv) As TreeNodeAdv
    For Each myNode As TreeNodeAdv In theTree.Nodes
      If myNode.Text.Trim.ToLower = nodeText.Trim.ToLower Then Return myNode
    Next
    Return Nothing
  End Function

#End Region 'Helper Functions

End Class
