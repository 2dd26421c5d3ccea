' Stand-in for running the import's command files (.bat) through VB's Shell: the command
' interpreter and the appliance's command-line tools they call (ImportObj.exe, AddObj.exe,
' updateobj.exe, cscript, net stop) are Windows hosts, and VB's Shell cannot start a .bat here.
' Compiled into ImportBusinessLib, where this Shell wins over Microsoft.VisualBasic's: for a .bat
' file, named with or without quotes, it prints each command that it would hand to the command
' interpreter and returns; everything else goes on to Interaction.Shell.
Imports System.IO

Friend Module CommandShell

    Friend Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus, Optional ByVal Wait As Boolean = False, Optional ByVal Timeout As Integer = -1) As Integer
        Dim batchFile As String = PathName.Trim(""""c)
        If Not batchFile.EndsWith(".bat", StringComparison.OrdinalIgnoreCase) Then
            Return Interaction.Shell(PathName, Style, Wait, Timeout)
        End If
        If Not File.Exists(batchFile) Then Throw New FileNotFoundException("File not found", batchFile)
        Console.WriteLine(batchFile & ":")
        For Each command As String In File.ReadAllLines(batchFile)
            If command.Trim() <> "" Then Console.WriteLine("  " & command)
        Next
        Return 0
    End Function

End Module
