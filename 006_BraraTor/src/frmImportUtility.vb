' Runs a server import from an export folder chosen on this form, after checking the environment
' and an administrator login on the UI thread. The Import click handler validates, saves the
' folder into an XML settings file, then starts importThread, which calls
' ServerImportManager.Import and writes the log files. The worker reaches controls only through
' Invoke, and its Finally path fills the status log, closes both log connections and restores the
' UI. The shared applicationPath is set in the Load handler, and every later file path is built
' from it. The progress bar cycles in steps of ten, driven by label text changes and a timer.
Imports System.ComponentModel
Imports System.Security
Imports System.Threading
Imports System.Timers
Imports Microsoft.Win32
Imports BrowseFolderDialog
Imports WindowsUtilityLib
Imports WindowsUtilityLib.FolderExceptions
Imports WindowsUtilityLib.UtilityExceptions
Imports ImportBusinessLib
Imports ImportBusinessLib.ServerImportManager
Imports ImportBusinessLib.ImportInputChecker
Imports ImportBusinessLib.InputCheckerExceptions
Imports System.IO
Imports ExportBusinessLib
Imports System.Xml

Public Class frmImportUtility

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Constants "

    ''' <summary>
    ''' Appended straight onto applicationPath, so it carries its own leading backslash.
    ''' </summary>
    Private Const ENSIMPATHXMLRELATIVEPATH As String = "\XMLTemplates\MinonexPath.xml"

    Public Const MODULE_NAME As String = "Minonex Pro For Windows Migration-Import Utility"

#End Region

#Region " Variables "

    ''' <summary>
    ''' Shared and empty until the Load handler assigns it from Utility.GetToolPathForUI.
    ''' </summary>
    Public Shared applicationPath As String
    ''' <summary>
    ''' Set by SetFolderPath on the UI thread, then read by WriteToXMLFile, ImportData and
    ''' ResetUIAndObjects on importThread.
    ''' </summary>
    Private folderPath As String
    ''' <summary>
    ''' Kept as a field so ResetUIAndObjects can test IsAlive and call Abort on it.
    ''' </summary>
    Private importThread As Thread
    Public Shared ReadOnly DATABASERELATIVEPATH As String = "\Database\MigrationLog.mdb"
    'Progress Bar Related Variables
    Private iProgressPercent As Decimal

#End Region

#Region " Application Execution-Main "

    ''' <summary>
    ''' The STA thread model is needed by Windows Forms and by the folder browser dialog.
    ''' Application.Run blocks until this form closes.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmImportUtility)
    End Sub

#End Region

#Region " Common Events for UI actions "

    ''' <summary>
    ''' The form is disabled while the dialog is open so no other button can be pressed. An empty
    ''' result leaves the current folder text unchanged.
    ''' </summary>
    Private Sub cmdTempFolderSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTempFolderSelection.Click
        Try

            Dim objBrowse As New BrowseFolderDialog.BrowseFolder
            Dim importFolder As String
            Me.Enabled = False
            importFolder = objBrowse.BrowseForFolder(0, "")
            If Not (importFolder = "") Then
                txtImportFolder.Text = importFolder
            End If
            Me.Enabled = True
            Me.Focus()

            objBrowse = Nothing
        Catch ex As System.Exception
            MsgBox(ex.Message, vbCritical + vbOKOnly, MODULE_NAME)
        End Try
    End Sub

    ''' <summary>
    ''' Checks stop at the first failure and move focus to the field at fault. The password is not
    ''' checked here; an empty one goes on to IsApplianceAdminValid.
    ''' </summary>
    Private Function IsValidUserInput() As Boolean
        If Not (Len((txtImportFolder.Text)) > 0) Then
            MsgBox("Please select the Export folder to Import on Minonex Pro For Windows", vbCritical + vbOKOnly, MODULE_NAME)
            Me.cmdTempFolderSelection.Focus()
            Return False
        End If

        'This code checks whether the user has provided the login id 
        If Not (Len((txtUserId.Text)) > 0) Then
            MsgBox("Please provide the Login-Id of Appliance user.", vbCritical + vbOKOnly, MODULE_NAME)
            txtUserId.Focus()
            Return False
        End If

        Return True
    End Function

    'This method sets the temporary folder path for the export
    Private Function SetFolderPath()
        folderPath = Me.txtImportFolder.Text

        ' "D:\Backup" becomes "D:\Backup\Export36", while "D:\Backup\Export36" is kept as it is.
        ' On Windows both tests compare against the same backslash.
        If Not (folderPath.EndsWith("\Export36") OrElse folderPath.EndsWith(IO.Path.DirectorySeparatorChar & "Export36")) Then
            folderPath = folderPath & "\Export36"
        End If

    End Function

    Private Sub cmdImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        Try
            Dim strDBPath As String

            Try
                'Disable Buttons
                EnableDisableButtons(False)
                ' The import log is created before any check so that every Catch below can write
                ' to it, and ImportData later uses the same instance.
                strDBPath = applicationPath & DATABASERELATIVEPATH
                m_objImportLog = New ImportLogManager(strDBPath, lblProgressMessage)

                Dim objInpChk As New ImportInputChecker(ImportInputChecker.IMPORTUTILITYTYPE.UI)

                ' The environment and disk-space checks run before IsValidUserInput, and each
                ' reports failure by throwing one of the exceptions caught below.
                objInpChk.CheckIfEPW40VersionPresent()
                objInpChk.ValidateEPW40ImportSetUp()
                objInpChk.CheckIfSpaceAvailableForImport()

                ' folderPath must be set before the structure check and before WriteToXMLFile
                ' saves it.
                SetFolderPath()
                objInpChk.ValidateExportFolderSructure(folderPath)

                If (IsValidUserInput()) Then
                    If (ApplianceImportManager.IsApplianceAdminValid(txtUserId.Text, txtPwd.Text)) Then
                        ' The folder is saved only after the login passes, and
                        ' GetFolderPathFromXML reads it back on the next start.
                        Me.WriteToXMLFile()
                        ' The buttons stay disabled while the thread runs. As a background thread
                        ' it does not keep the process alive after the form closes.
                        importThread = New Thread(AddressOf ImportData)
                        importThread.IsBackground = True
                        importThread.Priority = ThreadPriority.Highest
                        importThread.Start()

                    Else
                        MsgBox("Invalid User ID and password.", vbCritical + vbOKOnly, MODULE_NAME)
                        Me.EnableDisableButtons(True)
                        txtUserId.Focus()
                    End If

                Else
                    EnableDisableButtons(True)
                End If

            Catch ex As ImportBusinessLib.InputCheckerExceptions.InvalidMinonexVersionException
                MsgBox(ex.Message, vbCritical + vbOKOnly, MODULE_NAME)
                m_objImportLog.AddToLog(3228, False, ex.StackTrace, Nothing, Nothing)
                EnableDisableButtons(True)
            Catch ex As ImportBusinessLib.InputCheckerExceptions.SetUpExceptions
                MsgBox(ex.Message, vbCritical + vbOKOnly, MODULE_NAME)
                m_objImportLog.AddToLog(3230, False, ex.StackTrace, Nothing, Nothing)
                EnableDisableButtons(True)
            Catch ex As WindowsUtilityLib.FolderExceptions.InvalidFolderException
                MsgBox(ex.Message, vbCritical + vbOKOnly, MODULE_NAME)
                m_objImportLog.AddToLog(3232, False, ex.StackTrace, Nothing, Nothing)
                EnableDisableButtons(True)
            Catch ex As WindowsUtilityLib.UtilityExceptions.InvalidDriveInfoException
                MsgBox(ex.Message, vbCritical + vbOKOnly, MODULE_NAME)
                m_objImportLog.AddToLog(3232, False, ex.StackTrace, Nothing, Nothing)
                EnableDisableButtons(True)
            Catch ex As Exception
                MsgBox(ex.Message, vbCritical + vbOKOnly, MODULE_NAME)
                MsgBox(ex.StackTrace, vbCritical + vbOKOnly, MODULE_NAME)
                EnableDisableButtons(True)
            End Try
        Finally
            'nothing reqd
        End Try
    End Sub

    ''' <summary>
    ''' When the settings file is absent nothing is written. Only the SourcePath node under the
    ''' document element is changed; the rest of the file is saved unchanged.
    ''' </summary>
    Private Sub WriteToXMLFile()
        Dim xmlPath As String
        Dim doc As New XmlDocument

        xmlPath = applicationPath & ENSIMPATHXMLRELATIVEPATH
        If FileManager.IsFilePresent(xmlPath) Then
            doc.Load(xmlPath)

            doc.DocumentElement.SelectSingleNode("ExportPath/SourcePath").InnerText = folderPath

            doc.Save(xmlPath)
            doc = Nothing
        End If
    End Sub

    ''' <summary>
    ''' When the settings file is absent the function reaches its end without a Return and yields
    ''' Nothing, so the Load handler shows an empty folder box.
    ''' </summary>
    Private Function GetFolderPathFromXML() As String
        Dim xmlPath As String
        Dim doc As New XmlDocument
        Dim xmlFolderPath As String

        xmlPath = applicationPath & ENSIMPATHXMLRELATIVEPATH
        If FileManager.IsFilePresent(xmlPath) Then
            doc.Load(xmlPath)

            xmlFolderPath = doc.DocumentElement.SelectSingleNode("ExportPath/SourcePath").InnerText
            doc = Nothing
            Return xmlFolderPath
        End If
    End Function


    ''' <summary>
    ''' Binds to the local account through the WinNT ADSI provider. Changing the password to the
    ''' same value succeeds only when the given password is correct. A COMException with the tested
    ''' code means a wrong password. Other COM errors leave the Catch without a Return, so the
    ''' function yields False. Any other exception is treated as an unknown user name.
    ''' </summary>
    Private Function ValidateApplianceUser() As Boolean
        Dim objAdmin As Object

        Try

            objAdmin = GetObject("WinNT://" & Environment.MachineName & "/" & txtUserId.Text & ",user")
            objAdmin.changepassword(txtPwd.Text, txtPwd.Text)
            objAdmin.setinfo()
            Return True

        Catch ex As System.Runtime.InteropServices.COMException
            If ex.ErrorCode = &H80070056 Then
                MsgBox("Incorrect Password !!", vbCritical + vbOKOnly, MODULE_NAME)
                txtPwd.Focus()
                Return False
            End If

        Catch ex As Exception
            MsgBox("Incorrect UserName !!", vbCritical + vbOKOnly, MODULE_NAME)
            txtUserId.Focus()
            Return False
        Finally
            objAdmin = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs on importThread, so the form's controls are used through Invoke. The Finally block
    ''' always shows the closing message and resets the UI, including after an error or an abort.
    ''' </summary>
    Private Sub ImportData()
        Dim Cur_Cursor As Cursor
        Dim strUserId, strPwd As String
        Dim strMessage As String = "Import completed. Please check the status in status log."

        Try
            ' The cursor and the text box values are read on the UI thread into locals, so the
            ' rest of the worker never reads controls directly.
            Me.Invoke(New MethodInvoker(Sub()
                                            Cur_Cursor = Cursor
                                            Cursor = Cursors.WaitCursor
                                            Me.EnableDisableButtons(False)
                                            strUserId = txtUserId.Text
                                            strPwd = txtPwd.Text
                                        End Sub))

            Dim strDBPath As String = applicationPath & DATABASERELATIVEPATH
            ' The status log is created here because ResetUIAndObjects, called from the Finally,
            ' fills and closes it.
            m_objStatusLog = New StatusLogManager(strDBPath, Nothing)

            m_objImportLog.FlushLog()
            m_objStatusLog.FlushLog()

            ' The mail user file is expected directly inside the Export36 folder.
            Dim objSIM As New ImportBusinessLib.ServerImportManager(folderPath, folderPath & "\MailUserFile.txt", strUserId, strPwd, applicationPath)
            objSIM.Import()

            'Generate Summary File
            If (FolderManager.IsFolderPresent(Utility.GetToolPathForUI() & "\Log History")) Then
                m_objImportLog.WriteToTextFile()
            Else
                Me.Invoke(New MethodInvoker(Sub() MsgBox("The folder path for Log history does not exists.", vbCritical + vbOKOnly, MODULE_NAME)))
            End If

        Catch ex As Threading.ThreadAbortException
            Me.Invoke(New MethodInvoker(Sub() cmdCancel.Text = "&Close"))

        Catch ex As Exception
            ' A failed import writes its stack trace to the import log and changes the closing
            ' message to the failure text.
            Me.Invoke(New MethodInvoker(Sub() cmdCancel.Text = "&Close"))
            m_objImportLog.AddToLog(4352, False, ex.StackTrace)
            strMessage = "Import failed. Please check the log files."

        Finally
            ' Invoke waits until the modal box is dismissed, so the UI is reset only after the
            ' user has read the message.
            Me.Invoke(New MethodInvoker(Sub() MsgBox(strMessage, vbInformation + vbOKOnly, MODULE_NAME)))
            ' Passing 100 fills the bar. Because this runs on importThread, where IsAlive is true,
            ' ResetUIAndObjects finishes by aborting the thread itself.
            ResetUIAndObjects(Cur_Cursor, strMessage, 100)

        End Try
    End Sub

    'To limit the Progress Percent between 0 to 100 only
    Private Sub SetProgressPercent(ByVal p_NewValue As Decimal)
        ' Values outside 0 to 100 are ignored, so the bar is never set outside that span. The
        ' Decimal is converted to an Integer when it is assigned to Value.
        If p_NewValue >= 0 And p_NewValue <= 100 Then
            objProgressBar.Value = p_NewValue
        End If
    End Sub

    'This function is to enable/disable buttons on the forms to accomodate back end logic.
    Private Function EnableDisableButtons(ByVal bEnabled As Boolean)
        ' Cancel is disabled too, so the form cannot be closed through it while an import runs.
        cmdImport.Enabled = bEnabled
        cmdImportLog.Enabled = bEnabled
        cmdStatusLog.Enabled = bEnabled
        cmdLogHistory.Enabled = bEnabled
        cmdCancel.Enabled = bEnabled
        txtUserId.Enabled = bEnabled
        txtPwd.Enabled = bEnabled
        cmdTempFolderSelection.Enabled = bEnabled
    End Function

    Private Function ResetUIAndObjects(ByVal prevCursor As Cursor, ByVal msg As String, ByVal progressPercent As Decimal)
        ' The status log is filled from the export folder before the connections close, which is
        ' why this comes before CloseConnection.
        Dim objStatusHelper As New ImportStatusHelper(Utility.GetToolPathForUI, folderPath)

        objStatusHelper.FillStatusLog(m_objStatusLog)


        m_objImportLog.CloseConnection()
        m_objStatusLog.CloseConnection()


        ' Called from importThread: the controls are changed on the form's thread.
        Me.Invoke(New MethodInvoker(Sub()
                                        Cursor = prevCursor
                                        lblProgressMessage.Text = msg
                                        Me.SetProgressPercent(progressPercent)
                                        Application.DoEvents()
                                        Me.EnableDisableButtons(True)
                                    End Sub))

        If (importThread.IsAlive = True) Then
            importThread.Abort()
        End If

    End Function

#End Region

#Region " Buttons events "

    ''' <summary>
    ''' Closing the form ends Application.Run; a running importThread is a background thread and
    ''' does not hold the process open.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The database path is built from the tool path directly rather than from applicationPath. The
    ''' viewer opens only when the log holds records.
    ''' </summary>
    Private Sub cmdImportLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim objImportLogManager As New ImportLogManager(Utility.GetToolPathForUI() & "\Database\MigrationLog.mdb", Nothing)
            If (objImportLogManager.IfRecordsPresentInLog = True) Then
                Dim objViewLogUI As Form = New frmImportLog(frmImportLog.TableName.ImportLog)
                objViewLogUI.ShowDialog()
            Else
                MsgBox("No data to display.", vbInformation + vbOKOnly, MODULE_NAME)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbCritical + vbOKOnly, MODULE_NAME)
        End Try
    End Sub

    ''' <summary>
    ''' Works like the import log viewer, but checks and shows the Status table instead.
    ''' </summary>
    Private Sub cmdStatusLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStatusLog.Click
        Try
            Dim objStatusLogManager As New StatusLogManager(Utility.GetToolPathForUI() & "\Database\MigrationLog.mdb", Nothing)

            If (objStatusLogManager.IfRecordsPresentInLog = True) Then
                Dim objViewStatusUI As Form = New frmImportLog(frmImportLog.TableName.Status)
                objViewStatusUI.ShowDialog()
            Else
                MsgBox("No data to display.", vbInformation + vbOKOnly, MODULE_NAME)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbCritical + vbOKOnly, MODULE_NAME)
        End Try
    End Sub

    ''' <summary>
    ''' A failed version check ends the process at once with End, before the instance check.
    ''' </summary>
    Private Sub frmImportUtility_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objEPW40Utility As WindowsUtilityLib.EPW40DataReader

        objEPW40Utility = New WindowsUtilityLib.EPW40DataReader

        If Not objEPW40Utility.IsMinonexProVersion4X() Then
            MsgBox("Minonex Pro 10.0.0 for Windows is not installed on this server. Import Aborted !", vbCritical + vbOKOnly, MODULE_NAME)
            Me.Close()
            End
        End If

        'This code  check for already existed other instance of application and avoids multiple execution.
        If (Utility.IsImportUtilityApplicationAlreadyRunning()) Then
            ' Application.Exit does not return from this handler, so the lines below still run and
            ' fill the folder box.
            MsgBox("Another instance of application is already running. Please switch to open instance.", vbCritical + vbOKOnly, MODULE_NAME)
            System.Windows.Forms.Application.Exit()
        End If

        Try
            applicationPath = Utility.GetToolPathForUI
            txtImportFolder.Text = GetFolderPathFromXML()
        Catch ex As Exception
            MsgBox(ex.Message, vbCritical + vbOKOnly, MODULE_NAME)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Leaving the password box moves focus to Import, so the next Enter or Space acts on that
    ''' button.
    ''' </summary>
    Private Sub txtPwd_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPwd.LostFocus
        cmdImport.Focus()
    End Sub

    ''' <summary>
    ''' The tool path is rebuilt from Utility.GetToolPathForUI on every use in this handler.
    ''' </summary>
    Private Sub cmdLogHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogHistory.Click
        ' Only .txt files count as log history. A missing Log History folder holds none.
        Dim files() As String = If(IO.Directory.Exists(Utility.GetToolPathForUI() & "\Log History"), IO.Directory.GetFiles(Utility.GetToolPathForUI() & "\Log History", "*.txt"), New String() {})
        If (files.Length = 0) Then
            MsgBox("No log file present at " & Utility.GetToolPathForUI() & "\Log History", vbInformation, MODULE_NAME)
        Else
            Dim objViewLogUI As Form = New frmLogHistory(Utility.GetToolPathForUI() & "\Log History")
            objViewLogUI.ShowDialog()
        End If
    End Sub

    Private Sub frmImportUtility_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Enter starts the same checks and import as a click on the Import button.
        If e.KeyCode = Keys.Enter Then
            cmdImport_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Every label change advances the bar one step. The batch file text starts the timer so the
    ''' bar keeps moving through a long step, and the completed text stops it.
    ''' </summary>
    Private Sub lblProgressMessage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblProgressMessage.TextChanged
        IncreaseProgressPercent()
        If (Me.lblProgressMessage.Text = LogManager.m_batchFileText) Then
            tmrProgress.Enabled = True
        End If


        If (Me.lblProgressMessage.Text = LogManager.m_batchFileCompletedText) Then
            tmrProgress.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' While enabled, each tick advances the bar one step in the same cycle as label changes.
    ''' </summary>
    Private Sub tmrProgress_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrProgress.Elapsed
        IncreaseProgressPercent()
    End Sub

    ''' <summary>
    ''' Starting from 0, calls give 10, 20 … 100; the next call resets 100 to 0 and then adds 10, so
    ''' the bar cycles through 10 to 100 and never shows 0. The bar value of 100 set by
    ''' ResetUIAndObjects does not change this counter.
    ''' </summary>
    Private Sub IncreaseProgressPercent()
        If iProgressPercent = 100 Then
            iProgressPercent = 0
        End If
        iProgressPercent = iProgressPercent + 10
        Me.SetProgressPercent(iProgressPercent)
        Application.DoEvents()
    End Sub

End Class
