' Builds warning text for manual entry from one advisory. Each of its watch/warning slots that
' matches the requested type has its from and to location indexes resolved against the warning
' location list, filtered by basin. The resulting FROM/TO phrase goes into the shared WarnLine
' array, and the line count is returned by reference.
Option Strict Off
Option Explicit On

Imports MapsuiteCore
Imports DesktopEdition
Imports System.Math
Imports SYstem.Convert

Partial Public Class ManualEntryForm
    Inherits HurrevacBaseForm
#Region "Methods"
    Private Sub GetWarnings(ByVal advis As Short, ByVal WarnType As Short, ByRef newitems As Short)

        'Purpose:   Gather warning info, and fill global warnline
        Dim fromloc As Short
        Dim toloc As Short
        Dim basin As Short
        Dim i As Short
        Dim cnt As Short
        Dim fromloctxt As String = ""
        Dim toloctxt As String = ""
        Dim w As Short
        newitems = 0
        With Advisory1(advis)
            ' Slots 0 through 10 are scanned, so up to eleven lines can be written, and WarnLine
            ' is filled from index 1.
            For w = 0 To 10
                If .WatchWarnType(w) = WarnType Then
                    fromloc = .FromLoc(w)
                    toloc = .ToLoc(w)
                    basin = .Basin(w)
                    cnt = 0
                    'Don't have to know location, but need to go through
                    'list to find out what town the abbreviated loc is going to.
                    For i = 1 To NumberOfWarnLocations
                        If basin = WarnLoc(i).Basin Then
                            cnt = cnt + 1
                        End If
                        If cnt = fromloc Then
                            fromloctxt = RTrim$(WarnLoc(i).Name)
                            Exit For
                        End If
                    Next i
                    ' The count restarts so the to index is resolved on its own, not continued
                    ' from the from scan.
                    cnt = 0
                    For i = 1 To NumberOfWarnLocations
                        If basin = WarnLoc(i).Basin Then
                            cnt = cnt + 1
                        End If
                        If cnt = toloc Then
                            toloctxt = RTrim$(WarnLoc(i).Name)
                            Exit For
                        End If
                    Next i
                    'put in warnline structure
                    newitems = newitems + 1
                    WarnLine(newitems) = "FROM " & UCase$(LTrim$(RTrim$(fromloctxt))) & " TO " & UCase$(LTrim$(RTrim$(toloctxt)))
                End If
            Next w
        End With
    End Sub
#End Region
End Class
