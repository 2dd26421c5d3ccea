' Runs a data export from the console, driven either by an XML file path or by an inline XML
' string. Main hooks a console control-event handler and stops if another instance is running. It
' then opens the shared export log, checks the two arguments and hands the value to an
' ExportCLIHelper, whose Export call does the work. Errors are printed and logged, and the Finally
' block writes the log to a text file and closes it. The module-level helper is shared with
' MyHandler so that an interrupted export can be cleared.
Imports ExportBusinessLib.ExportCLIHelper
Imports ExportBusinessLib.CLIExceptions
Imports WindowsUtilityLib.UtilityExceptions
Imports ExportBusinessLib.CancelHandler
Imports WindowsUtilityLib
Imports ExportBusinessLib

Module MinonexPro36ExportCLI

    ''' <summary>
    ''' Assigned only after Main accepts a valid switch, so it stays Nothing if an interrupt arrives
    ''' earlier, and MyHandler checks for that.
    ''' </summary>
    Private objExport36CLIHelper As ExportCLIHelper

    ''' <summary>
    ''' On a console control event, partial export data is cleared only if an export has begun, and
    ''' End then stops the process without returning to Main.
    ''' </summary>
    Public Sub MyHandler(ByVal consoleEvent As ConsoleEvent)
        If Not IsNothing(objExport36CLIHelper) Then
            objExport36CLIHelper.ClearExportedDataFromCLI()
            Console.WriteLine("Export aborted ")
        End If

        End
    End Sub

    Sub Main(ByVal args() As String)
        Dim objCancelHandler As CancelHandler
        Try
            objCancelHandler = New CancelHandler
            AddHandler objCancelHandler.ControlEvent, AddressOf MyHandler

            If Utility.IsExportUtilityApplicationAlreadyRunning Then
                Console.WriteLine("Another instance of application is already running. Please switch to open instance.")
                End
            End If
            ' The log is opened before the argument check so that the Finally block has a log to
            ' write and close even when the usage text is shown.
            ServerExportManager.m_objExportLog = New ExportLogManager(Utility.GetToolPathForCLI & "\Database\MigrationLog.mdb", Nothing) ' Instantiation of an object
            ' Exactly two arguments are required, the switch and its value, e.g. -f
            ' C:\exports\job.xml; a quoted path containing spaces still counts as one argument.
            If args.Length <> 2 Then
                ' i cant allow the user to input more than one parameter ex MinonexPro36ExportCLI.xml -f path "
                WriteCommandSyntaxToConsole()
                Exit Sub
            End If
            ServerExportManager.m_objExportLog.FlushLog() ' Clearing old logs if any
            ' ToUpper makes the switch case-insensitive, so -f and -F both select file mode.
            If args(0).ToUpper = "-F" Then
                objExport36CLIHelper = New ExportCLIHelper(args(1), PARAMETERTYPE.XMLFILE)
                objExport36CLIHelper.Export()
            ElseIf args(0).ToUpper = "-S" Then
                objExport36CLIHelper = New ExportCLIHelper(args(1), PARAMETERTYPE.XMLSTRING)
                objExport36CLIHelper.Export()
            Else
                WriteCommandSyntaxToConsole()
            End If
        Catch objInputCheckerExceptions As ExportBusinessLib.InputCheckerExceptions.InvalidMinonexVersionException
            Console.WriteLine(objInputCheckerExceptions.Message)
            ServerExportManager.m_objExportLog.AddToLog(4331, False, objInputCheckerExceptions.StackTrace, Nothing, Nothing)
        Catch objUtilityExceptions As InvalidDriveInfoException
            Console.WriteLine(objUtilityExceptions.Message)
            ServerExportManager.m_objExportLog.AddToLog(4331, False, objUtilityExceptions.StackTrace, Nothing, Nothing)
        Catch objInputCheckerExceptions As ExportBusinessLib.InputCheckerExceptions.SetUpExceptions
            Console.WriteLine(objInputCheckerExceptions.Message)
            ServerExportManager.m_objExportLog.AddToLog(4331, False, objInputCheckerExceptions.StackTrace, Nothing, Nothing)
        Catch objFolderException As WindowsUtilityLib.FolderExceptions.InvalidFolderException
            Console.WriteLine(objFolderException.Message)
            ServerExportManager.m_objExportLog.AddToLog(4331, False, objFolderException.StackTrace, Nothing, Nothing)
        Catch objCLIException As InvalidXMLStructureException
            Console.WriteLine(objCLIException.Message)
            ServerExportManager.m_objExportLog.AddToLog(4331, False, objCLIException.StackTrace, Nothing, Nothing)
        Catch objNoSitesException As NoSitesPresentForExportException
            Console.WriteLine(objNoSitesException.Message)
            ServerExportManager.m_objExportLog.AddToLog(4331, False, objNoSitesException.StackTrace, Nothing, Nothing)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ServerExportManager.m_objExportLog.AddToLog(4331, False, ex.StackTrace, Nothing, Nothing)
        Finally
            ServerExportManager.m_objExportLog.WriteToTextFile()
            ServerExportManager.m_objExportLog.CloseConnection()
        End Try
    End Sub

    Private Sub WriteCommandSyntaxToConsole()
        Console.WriteLine("Invalid CommandLine Parameters.")
        Console.WriteLine("The command syntax is > MinonexPro36ExportCLI -f ""fully qualified xml path for export"" ")
        Console.WriteLine(" or > MinonexPro36ExportCLI.exe -s ""xml string for import.""")
        ' Exit Sub changes nothing here because it is already the last statement.
        Exit Sub
    End Sub

End Module
