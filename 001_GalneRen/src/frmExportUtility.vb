' A Windows Forms step of an export wizard: it gathers a temporary folder, an optional target
' folder and an optional mail-user file, then runs the export on a background thread.
' cmdExport_Click validates the inputs, stores the folder paths in an XML template and starts
' Export36Data. That thread sends every control change back to the form's thread through Invoke.
' Cancel stops the thread with KillThread. Progress is shown by bumping the bar each time the
' shared log changes the progress label's text. The chosen target folder is kept in a Shared
' field, so it survives when the form is closed and reopened.
Imports System.Threading
Imports System.Xml
Imports System.IO
Imports ExportBusinessLib

Public Class frmExportUtility

    ''' <summary>
    ''' Appended to the tool path to locate the XML file that holds the last used ExportPath source
    ''' and destination folders.
    ''' </summary>
    Const xmlTemplateRelativePath As String = "\XMLTemplates\MinonexPath.xml"
    Private Enum PathFor
        Source
        Destination
    End Enum
    ''' <summary>
    ''' Progress percentage driven only by label text changes; it wraps from 100 back to 10.
    ''' </summary>
    Private iProgressPercent As Decimal
    ''' <summary>
    ''' Set only by cmdExport_Click; it stays Nothing until the first export starts.
    ''' </summary>
    Dim exportThread As Thread

    ''' <summary>
    ''' Pass site data for a selected-sites export; for a server export it stays Nothing and is
    ''' never read.
    ''' </summary>
    Public Sub New(Optional ByVal arrSelectedsites As ExportBusinessLib.ServerExportManager.SiteOwnerData() = Nothing)
        MyBase.New()

        ' Capture arguments.
        m_arrSelectedSiteData = arrSelectedsites

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Shared, so the target path chosen in one instance is restored by frmExportUtility_Load in
    ''' the next.
    ''' </summary>
    Private Shared sTargerFolderPath As String
    Private m_arrSelectedSiteData() As ExportBusinessLib.ServerExportManager.SiteOwnerData
    Private m_ExportType As ExportBusinessLib.ServerExportManager.EXPORTTYPE
    Private m_TempFolderName As String
    Private m_TargetFolderName As String
    Dim m_applicationPath As String
    ''' <summary>
    ''' The form is disabled while the folder browser is open, so it cannot be used until a choice
    ''' is made. An empty result, such as a cancelled dialog, leaves the current text unchanged.
    ''' </summary>
    Private Sub cmdTempFolderSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTempFolderSelection.Click
        Dim destinationFolder As New BrowseFolderDialog.BrowseFolder
        Dim strFolderName As String
        Me.Enabled = False
        strFolderName = destinationFolder.BrowseForFolder(0, "")
        If strFolderName <> "" Then
            txtTempFolder.Text = strFolderName
        End If
        Me.Enabled = True
        Me.Focus()
        destinationFolder = Nothing
    End Sub

    Private Sub cmdSelectTargetFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectTargetFolder.Click
        Dim TargetFolder As New BrowseFolderDialog.BrowseFolder
        Dim strFolderName As String
        Me.Enabled = False
        strFolderName = TargetFolder.BrowseForFolder(0, "")
        If strFolderName <> "" Then
            ' The trailing slash is removed so that later path concatenation, such as the Export36
            ' subfolder, does not double it.
            txtTargetFolder.Text = WindowsUtilityLib.FolderManager.RemoveSlashAtFolderPathEnd(strFolderName)
        End If
        Me.Enabled = True
        Me.Focus()
        TargetFolder = Nothing
    End Sub

    ''' <summary>
    ''' Toggles every control that could start or change an export. cmdCancel is left out so that it
    ''' can abort or close at any time.
    ''' </summary>
    Private Sub EnableDisableButtons(ByVal bEnabled As Boolean)
        cmdPrevious.Enabled = bEnabled
        cmdExport.Enabled = bEnabled
        cmdExportLog.Enabled = bEnabled
        cmdSelectTargetFolder.Enabled = bEnabled
        cmdTempFolderSelection.Enabled = bEnabled
        cmdHistory.Enabled = bEnabled
        chkEnableTargetPathSelection.Enabled = bEnabled
    End Sub

    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click
        Dim objExportLog As WindowsUtilityLib.LogManager = Nothing
        Try
            ' Opened here so that validation failures can be logged and written out before any
            ' thread exists.
            objExportLog = New WindowsUtilityLib.ExportLogManager(WindowsUtilityLib.Utility.GetToolPathForUI() & "\Database\MigrationLog.mdb", Nothing)
            ServerExportManager.m_objExportLog = objExportLog
            ' Progress messages from the shared log go to this label. Its TextChanged handler
            ' turns each message into a progress step.
            ServerExportManager.m_objExportLog.SetProgressLabel = Me.lblProgressMessage
            ServerExportManager.m_objExportLog.FlushLog()
            ' Must run before ValidateFoldersPathInputsForExport, which reads the trimmed folder
            ' fields it fills.
            SetInputVariables()
            Dim objInputChecker As New ExportBusinessLib.ExportInputChecker(ExportBusinessLib.ExportInputChecker.EXPORTUTILITYTYPE.UI)
            Call objInputChecker.CheckIfEPW36VersionPresent()
            Call objInputChecker.ValidateEPW36SetUpBeforeExport()
            Call objInputChecker.ValidateFoldersPathInputsForExport(m_TempFolderName, m_TargetFolderName)


            Dim arrInvalidUsers As String() = Nothing
            Dim ErrorMsg As String = ""
            ' The mail-user file is optional and is checked only when a path was entered. A server
            ' export validates it with no site list; a selected-sites export validates it against
            ' the chosen sites.
            If txtMailuserFile.Text IsNot Nothing AndAlso txtMailuserFile.Text.Length > 0 Then
                Dim bInvalidMailUserfile As Boolean = False
                If frmExportWizard.sExportType = ServerExportManager.EXPORTTYPE.SERVER Then
                    bInvalidMailUserfile = objInputChecker.ValidateMailUserFile(txtMailuserFile.Text, arrInvalidUsers, Nothing)
                Else
                    bInvalidMailUserfile = objInputChecker.ValidateMailUserFile(txtMailuserFile.Text, arrInvalidUsers, m_arrSelectedSiteData)
                End If
                ' Each invalid entry is logged separately, then the throw falls through to the
                ' general Exception handler, which shows the message and writes the log file.
                If bInvalidMailUserfile = True Then
                    For Each ErrorMsg In arrInvalidUsers
                        Call ServerExportManager.m_objExportLog.AddToLog(4345, False, Nothing, ErrorMsg, Nothing)
                    Next
                    Throw New ExportBusinessLib.InputCheckerExceptions.InvalidMailUserFileException("Invalid Mail User File.")
                End If
            End If

            ' Saves the current folder paths before the thread starts, so the next session
            ' preloads them.
            Call WriteToXMLFile()

            exportThread = New Thread(AddressOf Export36Data)
            exportThread.IsBackground = True
            exportThread.Priority = ThreadPriority.AboveNormal
            exportThread.Start()
        Catch ex As ExportBusinessLib.InputCheckerExceptions.InvalidMinonexVersionException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")
            ServerExportManager.m_objExportLog.WriteToTextFile()
        Catch ex As ExportBusinessLib.InputCheckerExceptions.SetUpExceptions
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")
            ServerExportManager.m_objExportLog.WriteToTextFile()
        Catch ex As WindowsUtilityLib.FolderExceptions.InvalidFolderException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")
            ServerExportManager.m_objExportLog.WriteToTextFile()
        Catch ex As WindowsUtilityLib.UtilityExceptions.InvalidDriveInfoException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")
            ServerExportManager.m_objExportLog.WriteToTextFile()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")
            ServerExportManager.m_objExportLog.WriteToTextFile()
        Finally
            ' Runs after Start, so this log instance is closed whether validation failed or
            ' the thread was launched. The thread opens a log of its own, which may already be
            ' the shared one: the shared log is cleared only while it is still this one.
            objExportLog.CloseConnection()
            Interlocked.CompareExchange(ServerExportManager.m_objExportLog, Nothing, objExportLog)
        End Try

    End Sub
    ''' <summary>
    ''' Normalises the folder text boxes into the fields that validation and Export36Data read.
    ''' Trailing slashes are stripped.
    ''' </summary>
    Private Function SetInputVariables()
        m_TempFolderName = WindowsUtilityLib.FolderManager.RemoveSlashAtFolderPathEnd(txtTempFolder.Text)
        m_TargetFolderName = WindowsUtilityLib.FolderManager.RemoveSlashAtFolderPathEnd(txtTargetFolder.Text)
        m_ExportType = frmExportWizard.sExportType
    End Function

    ''' <summary>
    ''' Rewrites SourcePath, and DestinationPath when a target is set, in every ExportPath node. An
    ''' empty target leaves the old DestinationPath in place, so re-ticking the target checkbox
    ''' later restores it. Returns False only for a missing directory or file; other exceptions
    ''' reach the caller.
    ''' </summary>
    Private Function WriteToXMLFile() As Boolean
        Dim doc As New XmlDocument
        Dim nodeList As XmlNodeList
        Dim node As XmlNode
        Try
            If WindowsUtilityLib.FileManager.IsFilePresent(WindowsUtilityLib.Utility.GetToolPathForUI() & xmlTemplateRelativePath) Then
                ' With no resolver, the document loads without fetching external DTDs or entities.
                doc.XmlResolver = Nothing
                doc.Load(WindowsUtilityLib.Utility.GetToolPathForUI() & xmlTemplateRelativePath)
                nodeList = doc.DocumentElement.SelectNodes("ExportPath")
                For Each node In nodeList
                    node.Item("SourcePath").InnerText = txtTempFolder.Text
                    If txtTargetFolder.Text <> "" Then
                        node.Item("DestinationPath").InnerText = txtTargetFolder.Text
                    End If
                Next
            End If
            doc.Save(WindowsUtilityLib.Utility.GetToolPathForUI & xmlTemplateRelativePath)
            Return True
        Catch ex As System.IO.DirectoryNotFoundException
            MsgBox("The XML directory could not found.", MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")
            Return False
        Catch ex As System.IO.FileNotFoundException
            MsgBox("The XML file not found.", MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")
            Return False
        Finally
            doc = Nothing
            nodeList = Nothing
            node = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads one path from the template's ExportPath nodes. With several nodes, the last one wins.
    ''' If the file is absent, xmlpath is never assigned and Nothing is returned.
    ''' </summary>
    Private Function GetFolderPathFromXML(ByVal p_PathFor As PathFor) As String
        Dim doc As New XmlDocument
        Dim xmlpath As String
        Try
            If WindowsUtilityLib.FileManager.IsFilePresent(WindowsUtilityLib.Utility.GetToolPathForUI & xmlTemplateRelativePath) Then
                doc.XmlResolver = Nothing
                doc.Load(WindowsUtilityLib.Utility.GetToolPathForUI & xmlTemplateRelativePath)
                Dim node As XmlNode
                Dim nodelist As XmlNodeList
                nodelist = doc.DocumentElement.SelectNodes("ExportPath")
                For Each node In nodelist
                    If p_PathFor = PathFor.Source Then
                        xmlpath = node.Item("SourcePath").InnerText
                    Else
                        xmlpath = node.Item("DestinationPath").InnerText
                    End If
                Next
            End If
            Return xmlpath
        Catch ex As System.IO.DirectoryNotFoundException
            MsgBox("The XML directory not found.", MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")
            Return ""
        Catch ex As System.IO.FileNotFoundException
            MsgBox("The XML file not found.", MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")
            Return ""
        Finally
            doc = Nothing
            ' Clearing xmlpath here does not change the result, because the Return value was
            ' already evaluated.
            xmlpath = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Body of the export thread. It builds a ServerExportManager for the current export type, asks
    ''' before overwriting existing Export36 folders, checks reseller data, then runs Export. Every
    ''' exit path, including Exit Sub, goes through Finally, which writes the log file and makes
    ''' Export Log the default button.
    ''' </summary>
    Private Sub Export36Data()

        Dim oCursor As Cursor
        Dim strMailUserFile As String
        Try
            ' This runs on the export thread: the form's controls are used on the form's thread.
            Me.Invoke(New MethodInvoker(Sub()
                                            oCursor = Me.Cursor
                                            EnableDisableButtons(False)
                                            Me.Cursor = Cursors.WaitCursor
                                            ' Set cursor back to Default for Close button only
                                            cmdCancel.Cursor = Cursors.Default
                                            strMailUserFile = txtMailuserFile.Text
                                        End Sub))
            ' Replaces the log opened by cmdExport_Click. That is why cmdExport_Click clears the
            ' shared field only while it still holds its own instance.
            ServerExportManager.m_objExportLog = New WindowsUtilityLib.ExportLogManager(WindowsUtilityLib.Utility.GetToolPathForUI() & "\Database\MigrationLog.mdb", Me.lblProgressMessage)
            Dim objExport36Data As ExportBusinessLib.ServerExportManager
            If frmExportWizard.sExportType = ServerExportManager.EXPORTTYPE.SERVER Then
                objExport36Data = New ExportBusinessLib.ServerExportManager(strMailUserFile, ExportBusinessLib.ServerExportManager.EXPORTTYPE.SERVER, m_TempFolderName, m_applicationPath, m_TargetFolderName, Nothing)
            Else
                objExport36Data = New ExportBusinessLib.ServerExportManager(strMailUserFile, ExportBusinessLib.ServerExportManager.EXPORTTYPE.SELECTED_SITES, m_TempFolderName, m_applicationPath, m_TargetFolderName, m_arrSelectedSiteData)
            End If

            ' Each existing folder adds one line. If both exist, the prompt has two lines followed
            ' by the overwrite question. If neither exists, the builder stays empty and no prompt
            ' is shown.
            Dim strbFolderExists As New System.Text.StringBuilder("")
            strbFolderExists.Append(IIf(objExport36Data.IsExport36FolderPresentInTempFolder = True, "Export36 folder is already present in the Temporary Folder." & vbNewLine, ""))
            strbFolderExists.Append(IIf(objExport36Data.IsExport36FolderPresentInTargetFolder = True, "Export36 folder is already present in the Target Folder." & vbNewLine, ""))
            If strbFolderExists.ToString <> "" Then
                strbFolderExists.Append("Do you want to overwrite?")
                If CType(Me.Invoke(New Func(Of MsgBoxResult)(Function() MsgBox(strbFolderExists.ToString, MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "Minonex Pro for Windows Migration-Export Utility"))), MsgBoxResult) = MsgBoxResult.No Then
                    ResetUIAndObjects(oCursor)
                    ' Called from the export thread itself, this does nothing; Exit Sub ends
                    ' the thread after Finally.
                    KillThread()

                    Me.Invoke(New MethodInvoker(AddressOf cmdExport.Focus))
                    Exit Sub
                Else
                    ' Choosing Yes removes the existing Export36 folders before the export writes
                    ' new ones.
                    objExport36Data.DeleteExport36Folder()
                End If
            End If
            Dim sMessage As String
            ' A non-Nothing message means the reseller check failed. The export stops, and the UI
            ' is restored first.
            sMessage = objExport36Data.CheckIfResellerInformationFilledInExcel
            If Not IsNothing(sMessage) Then
                Me.Invoke(New MethodInvoker(Sub() MsgBox(sMessage, MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")))
                ResetUIAndObjects(oCursor)
                KillThread()
                Exit Sub
            End If
            ' Switches cmdCancel into abort mode. cmdCancel_Click tells abort from close by this
            ' exact text.
            Me.Invoke(New MethodInvoker(Sub() cmdCancel.Text = "&Cancel"))
            objExport36Data.Export()

            Call ServerExportManager.m_objExportLog.AddToLog(2602, True, Nothing, Nothing, Nothing)

            ' Passing 100 fills the bar after the label change, because SetProgressPercent runs
            ' after the TextChanged step.
            ResetUIAndObjects(oCursor, "Export completed. Please check the status in the Log File.", 100)

            Me.Invoke(New MethodInvoker(Sub() MsgBox("Export completed. Please check the status in the Log File.", MsgBoxStyle.Information, "Minonex Pro for Windows Migration-Export Utility")))

            KillThread()
        Catch ex As System.Threading.ThreadAbortException
            ResetUIAndObjects(oCursor)
        Catch ex As Exception
            Me.Invoke(New MethodInvoker(Sub() MsgBox("Export failed. Please check the log files.", MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")))
            ResetUIAndObjects(oCursor, "Export failed. Please check the log files.")
            KillThread()
        Finally
            ServerExportManager.m_objExportLog.WriteToTextFile()
            Me.Invoke(New MethodInvoker(Sub()
                                            cmdExportLog.NotifyDefault(True)
                                            cmdExport.NotifyDefault(False)
                                            cmdExportLog.Focus()
                                        End Sub))
        End Try

    End Sub

    ''' <summary>
    ''' Restores the idle UI after an export ends, fails or is cancelled. The label is set first,
    ''' and its TextChanged bumps the bar. Then progressValue overrides that: 0 by default, 100 on
    ''' success. Returns Nothing, or the marshalled call's result.
    ''' </summary>
    Private Function ResetUIAndObjects(ByVal prevCursor As Cursor, Optional ByVal msg As String = Nothing, Optional ByVal progressValue As Integer = 0)
        ' The export thread calls this too: the controls are changed on the form's thread.
        If Me.InvokeRequired Then Return Me.Invoke(New Func(Of Cursor, String, Integer, Object)(AddressOf ResetUIAndObjects), prevCursor, msg, progressValue)
        cmdHistory.Enabled = True
        cmdCancel.Text = "&Close"
        Me.Cursor = prevCursor
        cmdCancel.Cursor = Cursors.Default 'allows Close button to use a default click cursor
        lblProgressMessage.Text = msg
        SetProgressPercent(progressValue)
        System.Windows.Forms.Application.DoEvents()
        EnableDisableButtons(True)
    End Function

    Private Sub SetProgressMessage(ByVal p_NewMessage As String)
        lblProgressMessage.Text = p_NewMessage
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Values outside 0 to 100 are ignored, so the bar keeps its previous value.
    ''' </summary>
    Private Sub SetProgressPercent(ByVal p_NewValue As Integer)
        If (p_NewValue >= 0 And p_NewValue <= 100) Then
            objProgressBar.Value = p_NewValue
        End If
    End Sub

    ''' <summary>
    ''' Opens the previous step modally and closes this form only after that dialog returns. A
    ''' server export goes back to the wizard; a selected-sites export goes back to the site
    ''' selection.
    ''' </summary>
    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        Me.Hide()
        If frmExportWizard.sExportType = ServerExportManager.EXPORTTYPE.SERVER Then
            Dim objfrmExportUtilityWizard As New frmExportWizard()
            objfrmExportUtilityWizard.ShowDialog()
        Else
            Dim objfrmSelection As New frmSelection()
            objfrmSelection.ShowDialog()
        End If
        Me.Close()
    End Sub

    Private Sub cmdExportLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExportLog.Click
        ' Avoids opening an empty log viewer.
        If Not IfRecordsPresentInLog() Then
            Exit Sub
        End If
        Dim objExportLog As New frmExportLog(frmExportLog.TableName.ExportLog)
        objExportLog.ShowDialog()
    End Sub

    ''' <summary>
    ''' The target folder controls start disabled. Setting Checked afterwards raises CheckedChanged
    ''' when it changes the state, and that handler reloads or clears the target text.
    ''' </summary>
    Private Sub frmExportUtility_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_applicationPath = WindowsUtilityLib.Utility.GetToolPathForUI()
        txtTargetFolder.Enabled = False
        cmdSelectTargetFolder.Enabled = False
        objProgressBar.Value = 0
        txtTempFolder.Text = GetFolderPathFromXML(PathFor.Source)
        txtTargetFolder.Text = sTargerFolderPath
        If sTargerFolderPath = "" Then
            chkEnableTargetPathSelection.Checked = False
        Else
            chkEnableTargetPathSelection.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Ticking the box loads the saved destination from XML and makes the target mandatory.
    ''' Unticking it clears the target. Either way, the Shared field is updated so the next instance
    ''' restores the choice.
    ''' </summary>
    Private Sub chkEnableTargetPathSelection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableTargetPathSelection.CheckedChanged
        Const CHECKED_VALUE As Boolean = True
        If chkEnableTargetPathSelection.Checked = CHECKED_VALUE Then
            txtTargetFolder.Text = GetFolderPathFromXML(PathFor.Destination)
            txtTargetFolder.Enabled = True
            cmdSelectTargetFolder.Enabled = True
            lblTargetFolderMandatory.Visible = True
        Else
            txtTargetFolder.Text = ""
            txtTargetFolder.Enabled = False
            cmdSelectTargetFolder.Enabled = False
            lblTargetFolderMandatory.Visible = False
        End If
        sTargerFolderPath = txtTargetFolder.Text
    End Sub

    ''' <summary>
    ''' Each new progress message advances the bar by 10. For example, after 100 the value resets to
    ''' 0 and becomes 10, so the bar cycles rather than tracking real completion.
    ''' </summary>
    Private Sub lblProgressMessage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblProgressMessage.TextChanged

        If iProgressPercent = 100 Then iProgressPercent = 0
        iProgressPercent = iProgressPercent + 10
        SetProgressPercent(Convert.ToInt32(iProgressPercent))
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Lists the .txt files in the Log History folder under the tool path. If there are none, it
    ''' shows a message instead of the history window.
    ''' </summary>
    Private Sub cmdHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHistory.Click
        Dim applicationPath As String = WindowsUtilityLib.Utility.GetToolPathForUI
        Dim logPath As String()
        ' A missing Log History folder holds no log file either.
        logPath = If(Directory.Exists(applicationPath & "\Log History"), Directory.GetFiles(applicationPath & "\Log History", "*.txt"), New String() {})
        If logPath.Length = 0 Then
            MsgBox("No log file present at " & applicationPath & "\Log History", MsgBoxStyle.Information, "Minonex Pro for Windows Migration-Export Utility")
            Exit Sub
        End If
        Dim objfrmLogHistory As New frmLogHistory(applicationPath & "\Log History")
        objfrmLogHistory.ShowDialog()
    End Sub

    ''' <summary>
    ''' During an export, the button confirms with the user, aborts the thread, deletes the Export36
    ''' folder under the current temp folder text, and restores the UI. Otherwise it ends the
    ''' application.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            If cmdCancel.Text = "&Cancel" Then
                If MsgBox("Are you sure to cancel the Export process?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Minonex Pro for Windows Migration-Export Utility") = MsgBoxResult.No Then
                    Exit Sub
                End If
                Me.cmdCancel.Text = "&Close"
                ' Waits five seconds before aborting, so the thread still runs during that delay.
                KillThread()
                Call WindowsUtilityLib.FolderManager.DeleteFolder(Me.txtTempFolder.Text & "\Export36")
                ResetUIAndObjects(cmdCancel.Cursor, "Export process aborted")
                MsgBox("Export process aborted", MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")
            Else
                End
            End If
        Catch ex As System.Threading.ThreadAbortException
        End Try
    End Sub

    ''' <summary>
    ''' Aborts the export thread when called from another thread. From the export thread itself, it
    ''' returns without action. It is reached from Cancel only after the thread has set cmdCancel to
    ''' Cancel mode, so exportThread is already assigned.
    ''' </summary>
    Private Function KillThread()
        Try
            ' The export thread ends by itself when it calls this on its way out.
            If exportThread.IsAlive AndAlso exportThread IsNot Thread.CurrentThread Then
                Thread.Sleep(5000)
                exportThread.Abort()
            End If
        Catch ex As System.Threading.ThreadAbortException
        End Try
    End Function

    Private Sub frmExportUtility_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter AndAlso cmdExport.Enabled Then
            ' KeyPreview is on, so Enter in any control starts the export, unless the Export
            ' button is disabled while an export runs.
            cmdExport_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Opens the migration log database and reports whether its first table has any rows. It shows
    ''' a message when the table is empty.
    ''' </summary>
    Private Function IfRecordsPresentInLog() As Boolean
        Dim objExportLog As New WindowsUtilityLib.ExportLogManager(m_applicationPath & "\Database\MigrationLog.mdb", Nothing)
        If objExportLog.GetLog.Tables(0).Rows.Count = 0 Then
            MsgBox("No data to display.", MsgBoxStyle.Information, "Minonex Pro for Windows Migration-Export Utility")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Lets the user pick the optional mail-user file. A cancelled dialog leaves the existing path
    ''' unchanged.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            With OpenFileDialog1
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    txtMailuserFile.Text = .FileName
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")
        End Try
    End Sub
End Class
