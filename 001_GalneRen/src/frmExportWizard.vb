Imports ExportBusinessLib.ServerExportManager
Imports WindowsUtilityLib
Imports ExportBusinessLib

Partial Public Class frmExportWizard

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Member Variables"

    'Defines the format of data saved by Export Utility
    Public Shared sExportType As EXPORTTYPE

#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' The designer also makes this the CancelButton, so Escape ends the application too.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'Exit the application
        End
    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        Const bTrue As Boolean = True
        Dim objExportUtilityForm As Form

        'Defines the form that is to be displayed when this form is closed.
        'Depending upon what user has selected in the options, a new form is displayed
        Me.Hide()
        If (optExportSelectedSites.Checked = bTrue) Then

            ' The field is Shared, so the choice outlives this form and Load restores it on a
            ' later wizard in the same process.
            sExportType = EXPORTTYPE.SELECTED_SITES

            Dim objSelectionForm As Form = New frmSelection

            ' ShowDialog blocks until the selection form closes, so the rest of this handler waits
            ' for it; the Show call below returns at once.
            objSelectionForm.ShowDialog()
        Else
            sExportType = EXPORTTYPE.SERVER

            objExportUtilityForm = New frmExportUtility(Nothing)
            objExportUtilityForm.Show()
        End If
        'Close this wizard
        Me.Close()
    End Sub

    Private Sub frmExportWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Verify if an  instance of the application is already running
            If (WindowsUtilityLib.Utility.IsExportUtilityApplicationAlreadyRunning() = True) Then
                MsgBox("Another instance of application is already running. Please switch to open instance.", _
                MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, _
                "Minonex Pro for Windows Migration-Export Utility")
                Application.Exit()
                Exit Sub
            End If
            Dim objInputChecker As New ExportInputChecker(ExportInputChecker.EXPORTUTILITYTYPE.UI)
            'Validate the sitemover setup before enabling the the Export options selection.
            objInputChecker.CheckIfEPW36VersionPresent()
            objInputChecker.ValidateEPW36SetUpBeforeExport()

            'Read the Pre-Selected option values. 
            'Default this is to Export All. 
            'Return the value which were selected by the user in the previous run.
            If sExportType = ServerExportManager.EXPORTTYPE.SERVER Then
                optExportAll.Checked = True
            Else
                optExportSelectedSites.Checked = True
            End If

        Catch objexInvalidVersion As InputCheckerExceptions.InvalidMinonexVersionException
            MsgBox(objexInvalidVersion.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, _
            "Minonex Pro for Windows Migration-Export Utility")
            End
        Catch objexSetupException As InputCheckerExceptions.SetUpExceptions
            MsgBox(objexSetupException.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, _
            "Minonex Pro for Windows Migration-Export Utility")
            End
        Catch exGeneric As Exception
            ' Other errors are only reported, and the wizard stays open.
            MsgBox(exGeneric.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, _
                "Minonex Pro for Windows Migration-Export Utility")
        End Try
    End Sub
    Private Sub frmExportWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' KeyPreview is set on the form, so Enter reaches this handler even when a child control
        ' has focus, and it acts as Next.
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            cmdNext_Click(sender, e)
        End If
    End Sub
#End Region

End Class
