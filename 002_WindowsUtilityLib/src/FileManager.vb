' Static helpers over System.IO for whole-file work on a path the caller supplies. Each method
' opens and closes its own stream or handle, so calls share no state and can run in any order. The
' two GetFileListOfGivenExtension overloads work together: the array-returning one lists the top
' folder and hands each subfolder to the ArrayList overload, which recurses depth-first into that
' same list.
Imports System.IO
Public Class FileManager

    Public Shared Sub AppendToFile(ByVal data As String, ByVal filePath As String)
        Dim objStreamWriter As StreamWriter
        Try
            ' Append set to True creates the file when it is missing and otherwise writes after
            ' its current end; if this constructor throws, the writer stays Nothing and the
            ' Finally skips Close.
            objStreamWriter = New StreamWriter(filePath, True)
            objStreamWriter.WriteLine(data)
        Finally
            If objStreamWriter IsNot Nothing Then objStreamWriter.Close()
            objStreamWriter = Nothing
        End Try
    End Sub

    Public Shared Function IsFilePresent(ByVal filePath As String) As Boolean
        Return File.Exists(filePath)
    End Function

    Public Shared Sub CreateFile(ByVal filePath As String)
        Dim objFileStream As FileStream
        ' File.Create truncates an existing file to zero length, and closing at once releases the
        ' handle so the file can be deleted straight after, as the folder write check does.
        objFileStream = File.Create(filePath)
        objFileStream.Close()
    End Sub

    Public Shared Sub CopyFile(ByVal sourcePath As String, ByVal destinationPath As String)
        ' Overwrite is True, so an existing destination is replaced instead of raising an error.
        File.Copy(sourcePath, destinationPath, True)
    End Sub

    Public Shared Function GetLinesInFile(ByVal filePath As String) As String()
        Dim myStreamReader As StreamReader
        Dim strArray() As String
        Dim i As Integer
        Try
            myStreamReader = New StreamReader(filePath)
            ' The array grows one slot per read, and the loop stops after the read that returns
            ' Nothing at end of file. For lines a and b the slots become a, b, Nothing with i = 3,
            ' and the ReDim to i - 2 = 1 keeps only a and b; an empty file ends with a zero-length
            ' array.
            Do
                ReDim Preserve strArray(i)
                strArray(i) = myStreamReader.ReadLine()
                i += 1
            Loop Until strArray(i - 1) Is Nothing
            ReDim Preserve strArray(i - 2)
            ' Return captures the array before the Finally runs, so setting strArray to Nothing
            ' there does not affect the caller's result.
            Return strArray
        Finally
            If myStreamReader IsNot Nothing Then myStreamReader.Close()
            myStreamReader = Nothing
            strArray = Nothing
            i = 0
        End Try
    End Function

    Public Shared Sub DeleteFile(ByVal filePath As String)
        ' Deletes only when the path exists, so a missing file is ignored without error.
        If IsFilePresent(filePath) Then File.Delete(filePath)
    End Sub

    Public Shared Function GetFileListOfGivenExtension(ByVal extension As String, ByVal folderPath As String) As System.Array
        ' Each call starts a list of its own; the subfolders add theirs to it.
        Dim arr_fileList As New ArrayList

        'Get the files in an array from a FileInfo object.
        Dim subFolder As DirectoryInfo
        Dim subFolders() As DirectoryInfo
        Dim fileInfo As FileInfo
        Dim files() As FileInfo
        Dim objDirectoryInfo As DirectoryInfo
        Try
            ' The search pattern is *. plus the extension, so callers pass the extension without
            ' its dot; for example txt gives *.txt.
            objDirectoryInfo = New DirectoryInfo(folderPath)
            subFolders = objDirectoryInfo.GetDirectories
            'return all the files present with given extension in the current folder.
            files = objDirectoryInfo.GetFiles("*." + extension)
            'add all the file names to arraylist.
            For Each fileInfo In files
                arr_fileList.Add(fileInfo.FullName)
            Next fileInfo

            'for each sub folder get recursively all the files with same extension.
            For Each subFolder In subFolders
                ' Subfolders are searched after this folder's own files, so the result lists this
                ' folder first and then each subtree depth-first. The overload below fills
                ' arr_fileList in place.
                GetFileListOfGivenExtension(extension, folderPath & "\" & subFolder.Name, arr_fileList)
            Next subFolder
            Return arr_fileList.ToArray
        Finally
            objDirectoryInfo = Nothing
            subFolder = Nothing
            fileInfo = Nothing
            subFolders = Nothing
            files = Nothing
        End Try
    End Function

    Public Shared Sub GetFileListOfGivenExtension(ByVal extension As String, ByVal folderPath As String, ByVal fileList As ArrayList)
        Dim folder As New DirectoryInfo(folderPath)
        ' Recurses through FullName into every subfolder and appends full paths to the list the
        ' caller owns.
        For Each fileInfo As FileInfo In folder.GetFiles("*." + extension)
            fileList.Add(fileInfo.FullName)
        Next
        For Each subFolder As DirectoryInfo In folder.GetDirectories
            GetFileListOfGivenExtension(extension, subFolder.FullName, fileList)
        Next
    End Sub

End Class
