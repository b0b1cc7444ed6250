' Rebuilds the user's settings file so that it holds every setting the current
' settingsImportExport type serializes, then loads the result into CurrentSetupSettings. When
' UserSettings.xml exists, a newly constructed settings object is serialized to tempSettings.xml
' as a template of default values. Each top-level element of the user's file then replaces, or is
' added to, the matching element of that template. The merged document is written back over
' UserSettings.xml and deserialized. Failures go to the event log, and a failure during the merge
' leaves the defaults in CurrentSetupSettings.
Imports System.Xml

Public Class SettingsFileConverter
    Public Shared Sub ConvertSettingsFile()
        ' Holds only the field-initializer defaults. It is both the template serialized to
        ' tempSettings.xml and the fallback assigned if the merge fails.
        Dim currentSettings As New settingsImportExport

        'See if the new settings file exists
        Dim newSettingsExists As Boolean = IO.File.Exists(CurrentUserFolders.HurrevacAppDataDirectory + "\UserSettings.xml")

        'Load current settings into a file
        If newSettingsExists = False Then
            'If the new settings file does NOT exist, then we don't have to make one.
            'just load the settings file.
            CurrentSetupSettings = xmlFiles.LoadSettingsFile(CurrentUserFolders.HurrevacAppDataDirectory + settingsImportExport.UserSettingsFileName, New settingsImportExport)
        Else
            ' The serialized defaults give one element per saved property, so a property missing
            ' from the user's file keeps its default value after the merge.
            xmlFiles.SaveSettingsFile(CurrentUserFolders.HurrevacAppDataDirectory & "\tempSettings.xml", currentSettings)
            Dim newDoc As New XmlDataDocument
            newDoc.XmlResolver = Nothing
            Dim fsReadNewXmlFile As System.IO.FileStream = Nothing
            Dim fsReadOldXmlFile As System.IO.FileStream = Nothing
            Dim xmlDoc As New XmlDataDocument
            xmlDoc.XmlResolver = Nothing
            Try
            fsReadNewXmlFile = New System.IO.FileStream(CurrentUserFolders.HurrevacAppDataDirectory & "\UserSettings.xml", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            newDoc.Load(fsReadNewXmlFile)
            Dim newNodes As XmlNodeList
            ' "*" returns every element in document order, nested ones included. Nested elements
            ' are skipped below because they travel with their top-level parent.
            newNodes = newDoc.GetElementsByTagName("*")

            fsReadOldXmlFile = New System.IO.FileStream(CurrentUserFolders.HurrevacAppDataDirectory & "\tempSettings.xml", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim flagFound As Boolean = False
            xmlDoc.Load(fsReadOldXmlFile)
            Dim oldNodeList As XmlNodeList
            oldNodeList = xmlDoc.GetElementsByTagName("*")

            For Each newNode As XmlNode In newNodes
                ' The root element itself is never copied.
                If newNode.Name.Trim.ToLower <> "settingsimportexport" Then

                    flagFound = False
                    For Each oldNode As XmlNode In oldNodeList
                        If oldNode.Name.Trim.ToLower = newNode.Name.Trim.ToLower Then
                            ' Only direct children of the root are moved, and ImportNode with deep
                            ' set to True brings their children along. Names are compared trimmed
                            ' and lower-cased, so "DownLoadScheduleTime" matches
                            ' "downloadscheduletime".
                            If newNode.ParentNode.Name.Trim.ToLower = "settingsimportexport" Then
                                ' Example: a user value of 30 for DownLoadScheduleTime removes the
                                ' template's element holding the default 10 and appends the
                                ' imported element holding 30, so replaced settings end up after
                                ' the untouched defaults. Exit For stops walking the live node
                                ' list right after it changes.
                                xmlDoc.DocumentElement.RemoveChild(oldNode)

                                Dim tempNode As XmlNode = xmlDoc.ImportNode(newNode, True)
                                xmlDoc.DocumentElement.AppendChild(tempNode)
                                flagFound = True
                                Exit For
                            End If

                        End If
                    Next

                    ' A top-level element with no counterpart in the template is kept by appending
                    ' a copy of it.
                    If Not flagFound Then
                        If newNode.ParentNode.Name.Trim.ToLower = "settingsimportexport" Then
                            Dim tempNode As XmlNode = xmlDoc.ImportNode(newNode, True)
                            xmlDoc.DocumentElement.AppendChild(tempNode)
                        End If
                    End If
                End If
            Next
            Catch ex As Exception
                ' A file that cannot be read or merged is logged, and the defaults are used.
                WriteToEventLog("ConvertSettingsFile: " & ex.Message, "Hurrevac", EventLogEntryType.Error, "Application")
                CurrentSetupSettings = currentSettings
                Exit Sub
            Finally
                ' The streams are closed here, even on the Exit Sub path, so that xmlDoc.Save can
                ' overwrite tempSettings.xml below.
                If fsReadNewXmlFile IsNot Nothing Then fsReadNewXmlFile.Close()
                If fsReadOldXmlFile IsNot Nothing Then fsReadOldXmlFile.Close()
            End Try

            Try
                xmlDoc.Save(CurrentUserFolders.HurrevacAppDataDirectory & "\tempSettings.xml")
                ' If a step after this delete throws, the catch only logs the error, and
                ' CurrentSetupSettings keeps whatever value it already had.
                If IO.File.Exists(CurrentUserFolders.HurrevacAppDataDirectory & "\UserSettings.xml") Then IO.File.Delete(CurrentUserFolders.HurrevacAppDataDirectory & "\UserSettings.xml")

                IO.File.Copy(CurrentUserFolders.HurrevacAppDataDirectory & "\tempSettings.xml", CurrentUserFolders.HurrevacAppDataDirectory & "\UserSettings.xml")
                IO.File.Delete(CurrentUserFolders.HurrevacAppDataDirectory & "\tempSettings.xml")

                ' UserSettingsFileName already begins with a backslash, so this is the same path
                ' that was just written.
                CurrentSetupSettings = xmlFiles.LoadSettingsFile(CurrentUserFolders.HurrevacAppDataDirectory & settingsImportExport.UserSettingsFileName, New settingsImportExport)
            Catch ex As Exception
                WriteToEventLog("ConvertSettingsFile: " & ex.Message, "Hurrevac", EventLogEntryType.Error, "Application")
            End Try
        End If
    End Sub
End Class
