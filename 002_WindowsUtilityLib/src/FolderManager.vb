' Recursive folder operations on top of System.IO: creating, copying with optional exclusions,
' deleting, listing, and probing write access. CopyFolder creates the source's name under the
' target and then hands off to CopyFilesAndFolders. That method copies the current level's files
' through CopyAllFilesInFolder, then creates each non-excluded subfolder and recurses into it.
' DeleteFolder likewise empties files through DeleteAllFilesInFolder and FileManager before it
' removes directories. The exclusion lists pass unchanged through the whole recursion and are
' compared against upper-cased full paths.
Imports System.IO
Public Class FolderManager

    Public Shared Function CreateFolder(ByVal folderName As String, ByVal path As String) As Boolean
        Dim objDirectoryInfo As DirectoryInfo
        Try
            ' The folder name is joined to the path with a backslash. DirectoryInfo.Create also
            ' builds any missing parent folders and leaves an existing folder as it is, and the
            ' function returns True whenever no exception is raised.
            objDirectoryInfo = New DirectoryInfo(path & "\" & folderName)
            objDirectoryInfo.Create()
            Return True
        Finally
            objDirectoryInfo = Nothing
        End Try
    End Function

    Public Shared Function CopyFolder(ByVal sourceFolder As String, ByVal targetFolder As String, Optional ByVal excludeFolderList As ArrayList = Nothing, Optional ByVal excludeFileList As ArrayList = Nothing)
        Dim objDirectoryInfo As DirectoryInfo
        Try
            objDirectoryInfo = New DirectoryInfo(sourceFolder)
            ' Creates a folder named after the source's last segment inside the target, then
            ' points targetFolder at it. For example, source C:\a\src and target C:\out copy into
            ' C:\out\src.
            CreateFolder(objDirectoryInfo.Name, targetFolder & "\")
            targetFolder = targetFolder & "\" & objDirectoryInfo.Name
            CopyFilesAndFolders(sourceFolder, targetFolder, excludeFolderList, excludeFileList)
        Finally
            objDirectoryInfo = Nothing
        End Try
    End Function

    ''' <summary>
    ''' copies all files in given folder path to target folder path
    ''' </summary>
    ''' <param name="sourceFolder">path of folder to be copied.</param>
    ''' <param name="targetFolder">target path where folder needs to be copied.</param>
    ''' <remarks></remarks>
    Public Shared Sub CopyAllFilesInFolder(ByVal sourceFolder As String, ByVal targetFolder As String, Optional ByVal excludeFileList As ArrayList = Nothing)
        Dim objDirectoryInfo As DirectoryInfo
        Try
            objDirectoryInfo = New DirectoryInfo(sourceFolder)
            'to filter file name withing a folder path.
            Dim fileInfo As FileInfo
            For Each fileInfo In objDirectoryInfo.GetFiles
                ' The candidate is the upper-cased full path, so an exclusion entry matches only
                ' when it is written as a full path in upper case, for example C:\SRC\README.TXT.
                If (Not IsFileExistsInExcludeFileList(fileInfo.FullName.ToUpper, excludeFileList)) Then
                    ' CopyTo runs without overwrite, so a file of the same name already in the
                    ' target raises an IOException; the target folder must already exist.
                    fileInfo.CopyTo(targetFolder & "\" & fileInfo.Name)
                End If
            Next
        Finally
            objDirectoryInfo = Nothing
        End Try
    End Sub

    Public Shared Sub CopyFilesAndFolders(ByVal sourceFolder As String, ByVal targetFolder As String, Optional ByVal excludeFolderList As ArrayList = Nothing, Optional ByVal excludeFileList As ArrayList = Nothing)
        Dim Dir As DirectoryInfo
        Dim dirInfoArray() As DirectoryInfo
        Dim objDirectory As DirectoryInfo
        Try
            'Get the directories in an array from a DirectoryInfo object
            objDirectory = New DirectoryInfo(sourceFolder)
            dirInfoArray = objDirectory.GetDirectories

            'First copy all files at root level.
            CopyAllFilesInFolder(sourceFolder, targetFolder, excludeFileList)

            ' An excluded folder is never created or entered, so its whole subtree is skipped.
            ' Each kept subfolder is created in the target before the recursive call copies into
            ' it, which CopyAllFilesInFolder needs.
            For Each Dir In dirInfoArray
                If (Not IsFolderExistsInExcludeFolderList(Dir.FullName.ToUpper, excludeFolderList)) Then
                    CreateFolder(Dir.Name, targetFolder & "\")
                    CopyFilesAndFolders(Dir.FullName, targetFolder & "\" & Dir.Name, excludeFolderList, excludeFileList)
                End If
            Next
        Finally
            objDirectory = Nothing
            Dir = Nothing
            dirInfoArray = Nothing
        End Try
    End Sub

    Private Shared Function IsFileExistsInExcludeFileList(ByVal filePath As String, ByVal excludeFileList As ArrayList) As Boolean
        ' A missing list means nothing is excluded.
        If IsNothing(excludeFileList) Then Return False
        ' String equality, so matching is exact and case-sensitive. Entries are built with "\", the
        ' file system's paths use the platform's separator.
        If (Array.Exists(excludeFileList.ToArray(), Function(entry) CStr(entry).Replace("\"c, Path.DirectorySeparatorChar) = filePath)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Shared Function IsFolderExistsInExcludeFolderList(ByVal folderPath As String, ByVal excludeFolderList As ArrayList) As Boolean
        If IsNothing(excludeFolderList) Then Return False
        ' Same rule as the file check: each entry is matched whole against the upper-cased full
        ' folder path.
        If (Array.Exists(excludeFolderList.ToArray(), Function(entry) CStr(entry).Replace("\"c, Path.DirectorySeparatorChar) = folderPath)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function IsFolderPresent(ByVal folderPath As String) As Boolean
        Dim objDirectory As DirectoryInfo
        Try
            objDirectory = New DirectoryInfo(folderPath)
            Return objDirectory.Exists
        Finally
            objDirectory = Nothing
        End Try
    End Function

    Public Shared Function DeleteFolder(ByVal folderPath As String) As Boolean
        Dim subFolder As DirectoryInfo
        Dim subFolders() As DirectoryInfo
        Dim myDir As DirectoryInfo
        'Verify if the directory exists.
        Try
            ' A folder that does not exist is left alone, and no exception is raised.
            If (IsFolderPresent(folderPath)) Then
                myDir = New DirectoryInfo(folderPath)
                'first delete all files in folderpath.
                DeleteAllFilesInFolder(folderPath)
                'then delete the sub directory.
                subFolders = myDir.GetDirectories
                DeleteAllFilesInFolder(folderPath)
                ' Each subfolder is emptied recursively, bottom-up, before the final Delete with
                ' recursive set to True removes this folder and whatever remains below it.
                For Each subFolder In subFolders
                    DeleteFolder(subFolder.FullName)
                Next subFolder
                myDir.Delete(True)
            End If
        Finally
            myDir = Nothing
            subFolders = Nothing
            subFolder = Nothing
        End Try
    End Function

    Public Shared Function DeleteAllFilesInFolder(ByVal folderPath As String)
        ' if IO is Imported Namespace you can assign variable with its type
        Dim myDir As DirectoryInfo
        Dim files() As FileInfo
        Dim file As FileInfo

        Try
            myDir = New DirectoryInfo(folderPath)

            'For Delete
            files = myDir.GetFiles()
            For Each file In files
                ' Only files directly in the folder are removed; subfolders and their contents are
                ' untouched.
                FileManager.DeleteFile(file.FullName)
            Next file
        Finally
            myDir = Nothing
            files = Nothing
            file = Nothing
        End Try
    End Function

    Public Shared Function GetListOfSubDirectoryNames(ByVal folderPath As String) As String()
        Dim myDir As DirectoryInfo
        Dim subFolders() As DirectoryInfo
        Dim subFolder As DirectoryInfo
        Try
            myDir = New DirectoryInfo(folderPath)
            subFolders = myDir.GetDirectories()
            ' The array is sized from the subfolder count, so a folder with none gives Length - 1
            ' = -1 and an empty array. Entries are bare names, not full paths.
            Dim arr_listOfSubDirectoryNames(subFolders.Length - 1) As String
            Dim i As Integer
            For Each subFolder In subFolders
                arr_listOfSubDirectoryNames(i) = subFolder.Name
                i += 1
            Next subFolder
            Return arr_listOfSubDirectoryNames
        Finally
            myDir = Nothing
            subFolders = Nothing
            subFolder = Nothing
        End Try
    End Function

    ''' <summary>
    ''' removes the slash if it is present at the end of the folderpathname.
    ''' </summary>
    ''' <param name="folderPathName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RemoveSlashAtFolderPathEnd(ByVal folderPathName As String) As String
        'if path contains slash at end then remove.
        If folderPathName.EndsWith("\") Then
            ' Only one trailing backslash is removed: C:\a\\ becomes C:\a\, and a path ending in a
            ' forward slash, or an empty string, is returned unchanged.
            folderPathName = folderPathName.Substring(0, folderPathName.Length - 1)
        End If
        Return folderPathName
    End Function

    Public Shared Function CheckIfFolderIsReadOnly(ByVal folderPath As String) As Boolean
        'check if user has write permission on specified path
        Try
            ' Probes write access by creating and then deleting a file. Its name is the current
            ' year, month and day, an underscore, then hour, minute and second, joined without
            ' padding and ending in .txt.
            Dim filePath As String = folderPath & "\" & Year(Now) & Month(Now) & Day(Now) & "_" & Hour(TimeOfDay) & Minute(TimeOfDay) & Second(TimeOfDay) & ".txt"
            FileManager.CreateFile(filePath)
            FileManager.DeleteFile(filePath)
        Catch e As Exception
            Throw New WindowsUtilityLib.FolderExceptions.InvalidFolderException("User does not have access right to folder " & folderPath & ". Export aborted.")
        End Try
    End Function


End Class
