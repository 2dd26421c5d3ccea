Imports WindowsUtilityLib
Imports WindowsUtilityLib.Utility

''' <summary>
''' Runs the checks that must pass before an import: the installed product version, free space on
''' the site data drive, the format of a mail user file, the export folder layout, and the utility's
''' own installation files. The constructor sets the shared tool path from the utility type, and the
''' setup checks build every file and folder path from that shared value, so a checker must be
''' constructed before ValidateEPW40ImportSetUp is called. Each check signals failure only by
''' throwing, mostly exceptions nested in InputCheckerExceptions or FolderExceptions, and returns
''' normally when the input is acceptable.
''' </summary>
Public Class ImportInputChecker
    ''' <summary>
    ''' Kept per instance, so it can differ from the type that last set the shared tool path;
    ''' CheckIfSetupDLLPresent reads it to decide whether the UI-only DLL is required.
    ''' </summary>
    Private m_Importtype As IMPORTUTILITYTYPE
    ''' <summary>
    ''' This field is Shared, so each new checker overwrites it for all instances and for the
    ''' ToolPath property. The type of the last checker constructed wins.
    ''' </summary>
    Private Shared m_ToolPath As String

    ''' <summary>
    ''' Returns Nothing until the first checker has been constructed, since a Shared String field
    ''' starts out as Nothing.
    ''' </summary>
    Public Shared ReadOnly Property ToolPath() As String
        Get
            Return m_ToolPath
        End Get
    End Property

    ''' <summary>
    ''' Any type other than CLI, which here means UI, takes the UI tool path.
    ''' </summary>
    Sub New(ByVal importUtilityType As IMPORTUTILITYTYPE)
        m_Importtype = importUtilityType

        If m_Importtype = IMPORTUTILITYTYPE.CLI Then
            m_ToolPath = Utility.GetToolPathForCLI
        Else
            m_ToolPath = Utility.GetToolPathForUI
        End If
    End Sub

    Public Enum IMPORTUTILITYTYPE
        UI
        CLI
    End Enum

    ''' <summary>
    ''' Throws InvalidMinonexVersionException when EPW40DataReader does not report the required
    ''' version as installed.
    ''' </summary>
    Overloads Sub CheckIfEPW40VersionPresent()
        ' A new reader is created for each check, so no reader state is kept on the checker
        ' between calls.
        Dim objEPW40Helper As New EPW40DataReader
        If Not objEPW40Helper.IsMinonexProVersion4X() Then
            Throw New InputCheckerExceptions.InvalidMinonexVersionException("Minonex Pro 10.2.0 for Windows is not installed on this server.")
        End If
    End Sub

    Overloads Sub CheckIfSpaceAvailableForImport()
        Dim objEPW40Helper As New EPW40DataReader
        Dim EPWDataPath As String = objEPW40Helper.GetEPW40SiteDataPath
        ' Free space is checked on the drive that holds the EPW40 site data.
        Utility.CheckIfSpaceAvailableOnDrive(EPWDataPath)
    End Sub

    Public Function ValidateMailUserFile(ByVal FilePath As String)
        Dim strLine As String
        Dim LineNumber As Integer = 1


        Try
            Dim lines As String() = FileManager.GetLinesInFile(FilePath)
            For Each strLine In lines
                strLine = strLine.Trim()

                If strLine.IndexOf(vbTab) <> -1 Then
                    Throw New Exception("Tabs not allowed. Error at line : " & LineNumber)
                End If

                Dim delimStr As Char() = {" "c}
                ' A blank line splits into one empty word, so it fails with "Invalid username."
                ' and gets no line number.
                Dim words As String() = strLine.Split(delimStr)

                If words.Length >= 1 Then
                    If words(0).IndexOf("@") = -1 Then
                        Throw New Exception("Invalid username.")
                    End If
                Else
                    Throw New Exception("Invalid line at line : " & LineNumber)
                End If
                ' The counter starts at 1 and goes up only after a line passes, so a reported
                ' number is the failing line's 1-based position in the file.
                LineNumber = LineNumber + 1
            Next
        Catch ex As Exception
            ' Any failure, including one raised while reading the file, is rewrapped with only its
            ' message, so callers see a single exception type but lose the original type and stack
            ' trace.
            Throw New InputCheckerExceptions.InvalidMailUserFileException(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The second log entry is written only when all three folder checks pass; if any check throws,
    ''' only the first entry is logged.
    ''' </summary>
    Overloads Sub ValidateExportFolderSructure(ByVal exportFolderPath As String)
        ServerImportManager.m_objImportLog.AddToLog(3232, True)

        ' The export folder itself is checked first, so a missing root is reported as "Invalid
        ' Export Folder Structure" rather than as a missing subfolder.
        CheckIfExport36FolderPresent(exportFolderPath)
        CheckIfImportLogFolderPresent(exportFolderPath)
        CheckIfCommandFolderPresent(exportFolderPath)

        ServerImportManager.m_objImportLog.AddToLog(3242, True)
    End Sub

    Private Sub CheckIfImportLogFolderPresent(ByVal exportFolderPath As String)
        ' The subfolder name is appended with a backslash, so "C:\Exp" is checked as
        ' "C:\Exp\ImportLog".
        If Not FolderManager.IsFolderPresent(exportFolderPath + "\ImportLog") Then
            Throw New FolderExceptions.InvalidFolderException("'Import Log' Folder is not present in Export Folder Structure.")
        End If
    End Sub

    Private Sub CheckIfCommandFolderPresent(ByVal exportFolderPath As String)
        If Not FolderManager.IsFolderPresent(exportFolderPath + "\Command") Then
            Throw New FolderExceptions.InvalidFolderException("'Command' Folder is not present in Export Folder Structure.")
        End If
    End Sub

    Private Sub CheckIfExport36FolderPresent(ByVal exportFolderPath As String)
        If Not FolderManager.IsFolderPresent(exportFolderPath) Then
            Throw New FolderExceptions.InvalidFolderException("Invalid Export Folder Structure.")
        End If
    End Sub

    ''' <summary>
    ''' The database and DLL checks throw SetUpExceptions. The Log History folder and the data
    ''' source registry entry are created when missing instead of failing.
    ''' </summary>
    Overloads Sub ValidateEPW40ImportSetUp()
        ' The database is checked first, so a missing database is reported before any missing DLL.
        ' The Log History folder is created before the DLL check runs, so it stays created even
        ' when that check then fails.
        CheckIfSetupDataBasePresent()
        CheckIfSetupLogHistoryFolderPresent()
        CheckIfSetupDLLPresent()
        AccessDSNData.CreateDataSourceRegistryIfNotPresent()
    End Sub

    Private Sub CheckIfSetupLogHistoryFolderPresent()
        ' The folder is created under the shared tool path, which is the path chosen by the most
        ' recently constructed checker.
        If Not FolderManager.IsFolderPresent(m_ToolPath + "\Log History") Then
            FolderManager.CreateFolder("Log History", m_ToolPath)
        End If
    End Sub

    Private Sub CheckIfSetupDataBasePresent()
        If Not FileManager.IsFilePresent(m_ToolPath + "\Database\MigrationLog.mdb") Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Import Utility setup has some missing files.Please reinstall the utility.")
        End If
    End Sub

    Private Sub CheckIfSetupDLLPresent()
        ' BrowseFolderDialog.dll is required only by the UI tool. The DLLs checked after it are
        ' required for both types.
        If m_Importtype = IMPORTUTILITYTYPE.UI Then
            If Not FileManager.IsFilePresent(m_ToolPath + "\bin\BrowseFolderDialog.dll") Then
                Throw New InputCheckerExceptions.SetUpExceptions("Minonex Import Utility setup has some missing files.Please reinstall the utility.")
            End If
        End If

        ' Each DLL is checked in turn and the first missing one throws; all of them share one
        ' message, so it does not say which file is absent.
        If Not FileManager.IsFilePresent(m_ToolPath + "\bin\ImportBusinessLib.dll") Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Import Utility setup has some missing files.Please reinstall the utility.")
        End If

        If Not FileManager.IsFilePresent(m_ToolPath + "\bin\Interop.CERTOBJLib.dll") Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Import Utility setup has some missing files.Please reinstall the utility.")
        End If

        If Not FileManager.IsFilePresent(m_ToolPath + "\bin\Interop.Scripting.dll") Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Import Utility setup has some missing files.Please reinstall the utility.")
        End If

        If Not FileManager.IsFilePresent(m_ToolPath + "\bin\WindowsUtilityLib.dll") Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Import Utility setup has some missing files.Please reinstall the utility.")
        End If

        If Not FileManager.IsFilePresent(m_ToolPath + "\bin\ExportBusinessLib.dll") Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Import Utility setup has some missing files.Please reinstall the utility.")
        End If
    End Sub
End Class

Public Class InputCheckerExceptions
    ''' <summary>
    ''' The text is kept in its own field and returned by the overridden Message, because the base
    ''' Exception constructor is called without it.
    ''' </summary>
    Public Class SetUpExceptions : Inherits Exception
        Private m_message As String
        Public Sub New(ByVal strMessage As String)
            m_message = strMessage
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                Return m_message
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Stores its text the same way as SetUpExceptions and is thrown only by the version check.
    ''' </summary>
    Public Class InvalidMinonexVersionException : Inherits Exception
        Private m_message As String
        Public Sub New(ByVal strMessage As String)
            m_message = strMessage
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                Return m_message
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds the message from whichever line rule or file read failed in ValidateMailUserFile.
    ''' </summary>
    Public Class InvalidMailUserFileException : Inherits Exception
        Private m_message As String
        Public Sub New(ByVal strMessage As String)
            m_message = strMessage
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                Return m_message
            End Get
        End Property
    End Class
End Class
