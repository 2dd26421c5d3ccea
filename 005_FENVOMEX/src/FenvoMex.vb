' Runs a command-line import. It refuses to start when another instance is running, then sets up
' the shared import log on the static ServerImportManager field. It reads a flag and a value and
' hands the value to ImportCLIHelper as either an XML file path or an XML string. Failures are
' caught in Main and printed, and most known exception types also get a log entry with a numeric
' code.
Imports WindowsUtilityLib

Module FenvoMex
    Public Const MODULE_NAME As String = "Minonex Pro For Windows Migration-Import Utility"

    ''' <summary>
    ''' Starts the MINONEX pro for windows CLI-Import.
    ''' </summary>
    ''' <param name="args">The argument. The args[0] needs to be either -f or -s. -f denotes file and -s denotes string.
    ''' The args[1] needs to contain the file-path or the string depending on the on args[0].</param>
    Sub Main(ByVal args As String())
        Try
            'Checking to see if any other instance of utility is running
            If (Utility.IsExportUtilityApplicationAlreadyRunning()) Then
                ' This is a plain Exception, so it reaches the final catch and is printed with its
                ' stack trace, not logged.
                Throw New System.Exception("Another instance of application is already running. Please switch to open instance.")
            End If
            ' The log is created before the argument check because the catch handlers below write
            ' to this shared field.
            ImportBusinessLib.ServerImportManager.m_objImportLog = New ImportLogManager(Utility.GetToolPathForCLI() & "\Database\MigrationLog.mdb", Nothing)
            ImportBusinessLib.ServerImportManager.m_objImportLog.FlushLog()

            ' Any argument count other than two, including none, prints the syntax and ends
            ' without importing.
            If args.Length <> 2 Then
                WriteCommandSyntaxToConsole()
                Exit Sub
            End If

            Dim objCLI As ImportBusinessLib.ImportCLIHelper
            ' Upper-casing makes the flag case-insensitive, so "-f" and "-F" both select file
            ' mode.
            If args(0).ToUpper() = "-F" Then
                objCLI = New ImportBusinessLib.ImportCLIHelper(args(1), ImportBusinessLib.ImportCLIHelper.PARAMETERTYPE.XMLFILE)
                objCLI.Import()
            ElseIf args(0).ToUpper() = "-S" Then
                objCLI = New ImportBusinessLib.ImportCLIHelper(args(1), ImportBusinessLib.ImportCLIHelper.PARAMETERTYPE.XMLSTRING)
                objCLI.Import()
            Else
                ' Any other flag, such as "-x", falls back to the usage text.
                WriteCommandSyntaxToConsole()
                Exit Sub
            End If

        Catch setupEx As ImportBusinessLib.InputCheckerExceptions.SetUpExceptions
            Console.WriteLine(setupEx.Message)
            ImportBusinessLib.ServerImportManager.m_objImportLog.AddToLog(3230, False, setupEx.StackTrace, Nothing, Nothing)
        Catch invalidMinonexVerEx As ImportBusinessLib.InputCheckerExceptions.InvalidMinonexVersionException
            Console.WriteLine(invalidMinonexVerEx.Message)
            ImportBusinessLib.ServerImportManager.m_objImportLog.AddToLog(3228, False, invalidMinonexVerEx.StackTrace, Nothing, Nothing)
        Catch invalidApplianceEx As ImportBusinessLib.CLIExceptions.InvalidApplianceAdminDetails
            ' Unlike the neighbouring handlers, this exception is only printed, not added to the
            ' log.
            Console.WriteLine(invalidApplianceEx.Message)
        Catch invalidDriveEx As WindowsUtilityLib.UtilityExceptions.InvalidDriveInfoException
            Console.WriteLine(invalidDriveEx.Message)
            ImportBusinessLib.ServerImportManager.m_objImportLog.AddToLog(3232, False, invalidDriveEx.StackTrace, Nothing, Nothing)
        Catch invalidXML As ImportBusinessLib.CLIExceptions.InvalidXMLStructureException
            Console.WriteLine(invalidXML.Message)
            ImportBusinessLib.ServerImportManager.m_objImportLog.AddToLog(4329, False, invalidXML.StackTrace, Nothing, Nothing)
        Catch invalidFolderEx As WindowsUtilityLib.FolderExceptions.InvalidFolderException
            Console.WriteLine(invalidFolderEx.Message)
            ImportBusinessLib.ServerImportManager.m_objImportLog.AddToLog(3232, False, invalidFolderEx.StackTrace, Nothing, Nothing)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Console.WriteLine(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Both the wrong-count path and the unknown-flag path use this; the doubled quotes print
    ''' literal quotation marks.
    ''' </summary>
    Private Sub WriteCommandSyntaxToConsole()
        System.Console.WriteLine("Invalid CommandLine Parameters.")
        System.Console.WriteLine("The command syntax is > FenvoMex.exe -f ""fully qualified xml path for import"" ")
        System.Console.WriteLine(" or > FenvoMex.exe -s ""xml string for import.""")
    End Sub

End Module
