Partial Class frmImportUtility
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdImportLog As System.Windows.Forms.Button
    Friend WithEvents tmrProgress As System.Timers.Timer
    Friend WithEvents cmdLogHistory As System.Windows.Forms.Button
    Friend WithEvents cmdStatusLog As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPwd As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtUserId As System.Windows.Forms.TextBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblTempFolder As System.Windows.Forms.Label
    Friend WithEvents lblTempFolderRemarks As System.Windows.Forms.Label
    Friend WithEvents txtImportFolder As System.Windows.Forms.TextBox
    Friend WithEvents cmdTempFolderSelection As System.Windows.Forms.Button
    Friend WithEvents lblTempFolderMandatory As System.Windows.Forms.Label
    Friend WithEvents cmdImport As System.Windows.Forms.Button
    Friend WithEvents lblMandatoryFieldHint As System.Windows.Forms.Label
    Friend WithEvents grpFolderSelection As System.Windows.Forms.GroupBox
    Friend WithEvents lblExportScreenTitle As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents grpProgressInfo As System.Windows.Forms.GroupBox
    Friend WithEvents objProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgressMessage As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmImportUtility))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblExportScreenTitle = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.grpFolderSelection = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPwd = New System.Windows.Forms.TextBox
        Me.txtUserId = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblTempFolderMandatory = New System.Windows.Forms.Label
        Me.cmdTempFolderSelection = New System.Windows.Forms.Button
        Me.lblTempFolderRemarks = New System.Windows.Forms.Label
        Me.lblTempFolder = New System.Windows.Forms.Label
        Me.txtImportFolder = New System.Windows.Forms.TextBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cmdImportLog = New System.Windows.Forms.Button
        Me.cmdLogHistory = New System.Windows.Forms.Button
        Me.cmdStatusLog = New System.Windows.Forms.Button
        Me.lblMandatoryFieldHint = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdImport = New System.Windows.Forms.Button
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.grpProgressInfo = New System.Windows.Forms.GroupBox
        Me.lblProgressMessage = New System.Windows.Forms.Label
        Me.objProgressBar = New System.Windows.Forms.ProgressBar
        Me.tmrProgress = New System.Timers.Timer
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.grpFolderSelection.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.grpProgressInfo.SuspendLayout()
        CType(Me.tmrProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(648, 56)
        Me.Panel1.TabIndex = 1
        '
        'Panel4
        '
        Me.Panel4.BackgroundImage = CType(resources.GetObject("Panel4.BackgroundImage"), System.Drawing.Image)
        Me.Panel4.Controls.Add(Me.lblExportScreenTitle)
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(632, 56)
        Me.Panel4.TabIndex = 0
        '
        'lblExportScreenTitle
        '
        Me.lblExportScreenTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblExportScreenTitle.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExportScreenTitle.ForeColor = System.Drawing.Color.Crimson
        Me.lblExportScreenTitle.Location = New System.Drawing.Point(104, 8)
        Me.lblExportScreenTitle.Name = "lblExportScreenTitle"
        Me.lblExportScreenTitle.Size = New System.Drawing.Size(416, 40)
        Me.lblExportScreenTitle.TabIndex = 0
        Me.lblExportScreenTitle.Text = "Minonex Pro for Windows Migration Tool: Import Utility"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.grpFolderSelection)
        Me.Panel2.Location = New System.Drawing.Point(0, 62)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(648, 226)
        Me.Panel2.TabIndex = 15
        '
        'grpFolderSelection
        '
        Me.grpFolderSelection.Controls.Add(Me.Label5)
        Me.grpFolderSelection.Controls.Add(Me.Label1)
        Me.grpFolderSelection.Controls.Add(Me.txtPwd)
        Me.grpFolderSelection.Controls.Add(Me.txtUserId)
        Me.grpFolderSelection.Controls.Add(Me.Label3)
        Me.grpFolderSelection.Controls.Add(Me.Label2)
        Me.grpFolderSelection.Controls.Add(Me.lblTempFolderMandatory)
        Me.grpFolderSelection.Controls.Add(Me.cmdTempFolderSelection)
        Me.grpFolderSelection.Controls.Add(Me.lblTempFolderRemarks)
        Me.grpFolderSelection.Controls.Add(Me.lblTempFolder)
        Me.grpFolderSelection.Controls.Add(Me.txtImportFolder)
        Me.grpFolderSelection.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpFolderSelection.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpFolderSelection.Location = New System.Drawing.Point(8, 8)
        Me.grpFolderSelection.Name = "grpFolderSelection"
        Me.grpFolderSelection.Size = New System.Drawing.Size(632, 208)
        Me.grpFolderSelection.TabIndex = 8
        Me.grpFolderSelection.TabStop = False
        Me.grpFolderSelection.Text = "Select Folder For Import"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(304, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(296, 56)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Please specify the appliance user credentials on Minonex Pro Server. "
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(272, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 20)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "*"
        '
        'txtPwd
        '
        Me.txtPwd.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtPwd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPwd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPwd.Location = New System.Drawing.Point(120, 168)
        Me.txtPwd.Name = "txtPwd"
        Me.txtPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwd.Size = New System.Drawing.Size(152, 20)
        Me.txtPwd.TabIndex = 2
        Me.txtPwd.Text = ""
        '
        'txtUserId
        '
        Me.txtUserId.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtUserId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUserId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserId.Location = New System.Drawing.Point(120, 128)
        Me.txtUserId.Name = "txtUserId"
        Me.txtUserId.Size = New System.Drawing.Size(152, 20)
        Me.txtUserId.TabIndex = 1
        Me.txtUserId.Text = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(16, 168)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 17)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Password:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(16, 128)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Appliance User:"
        '
        'lblTempFolderMandatory
        '
        Me.lblTempFolderMandatory.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempFolderMandatory.ForeColor = System.Drawing.Color.Black
        Me.lblTempFolderMandatory.Location = New System.Drawing.Point(576, 32)
        Me.lblTempFolderMandatory.Name = "lblTempFolderMandatory"
        Me.lblTempFolderMandatory.Size = New System.Drawing.Size(16, 20)
        Me.lblTempFolderMandatory.TabIndex = 9
        Me.lblTempFolderMandatory.Text = "*"
        '
        'cmdTempFolderSelection
        '
        Me.cmdTempFolderSelection.BackColor = System.Drawing.Color.LightGray
        Me.cmdTempFolderSelection.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdTempFolderSelection.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTempFolderSelection.Location = New System.Drawing.Point(552, 32)
        Me.cmdTempFolderSelection.Name = "cmdTempFolderSelection"
        Me.cmdTempFolderSelection.Size = New System.Drawing.Size(24, 22)
        Me.cmdTempFolderSelection.TabIndex = 0
        Me.cmdTempFolderSelection.Text = "..."
        '
        'lblTempFolderRemarks
        '
        Me.lblTempFolderRemarks.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempFolderRemarks.ForeColor = System.Drawing.Color.Blue
        Me.lblTempFolderRemarks.Location = New System.Drawing.Point(16, 64)
        Me.lblTempFolderRemarks.Name = "lblTempFolderRemarks"
        Me.lblTempFolderRemarks.Size = New System.Drawing.Size(576, 48)
        Me.lblTempFolderRemarks.TabIndex = 2
        Me.lblTempFolderRemarks.Text = "Please specify the folder path which the import utility shall use to import the i" & _
        "nformation on Minonex Pro server. This folder should contain the information expor" & _
        "ted using the Export utility. "
        '
        'lblTempFolder
        '
        Me.lblTempFolder.AutoSize = True
        Me.lblTempFolder.ForeColor = System.Drawing.Color.Black
        Me.lblTempFolder.Location = New System.Drawing.Point(16, 32)
        Me.lblTempFolder.Name = "lblTempFolder"
        Me.lblTempFolder.Size = New System.Drawing.Size(87, 17)
        Me.lblTempFolder.TabIndex = 1
        Me.lblTempFolder.Text = "Import Folder:"
        '
        'txtImportFolder
        '
        Me.txtImportFolder.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtImportFolder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtImportFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtImportFolder.Location = New System.Drawing.Point(120, 32)
        Me.txtImportFolder.Name = "txtImportFolder"
        Me.txtImportFolder.ReadOnly = True
        Me.txtImportFolder.Size = New System.Drawing.Size(432, 20)
        Me.txtImportFolder.TabIndex = 0
        Me.txtImportFolder.TabStop = False
        Me.txtImportFolder.Text = ""
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmdImportLog)
        Me.Panel3.Controls.Add(Me.cmdLogHistory)
        Me.Panel3.Controls.Add(Me.cmdStatusLog)
        Me.Panel3.Controls.Add(Me.lblMandatoryFieldHint)
        Me.Panel3.Controls.Add(Me.cmdCancel)
        Me.Panel3.Controls.Add(Me.cmdImport)
        Me.Panel3.Location = New System.Drawing.Point(0, 368)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(648, 48)
        Me.Panel3.TabIndex = 0
        '
        'cmdImportLog
        '
        Me.cmdImportLog.BackColor = System.Drawing.Color.LightGray
        Me.cmdImportLog.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdImportLog.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdImportLog.ForeColor = System.Drawing.Color.DarkBlue
        Me.cmdImportLog.Location = New System.Drawing.Point(176, 14)
        Me.cmdImportLog.Name = "cmdImportLog"
        Me.cmdImportLog.Size = New System.Drawing.Size(80, 20)
        Me.cmdImportLog.TabIndex = 13
        Me.cmdImportLog.Text = "Import &Log"
        Me.cmdImportLog.Visible = False
        '
        'cmdLogHistory
        '
        Me.cmdLogHistory.BackColor = System.Drawing.Color.LightGray
        Me.cmdLogHistory.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdLogHistory.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLogHistory.ForeColor = System.Drawing.Color.DarkBlue
        Me.cmdLogHistory.Location = New System.Drawing.Point(468, 16)
        Me.cmdLogHistory.Name = "cmdLogHistory"
        Me.cmdLogHistory.Size = New System.Drawing.Size(80, 22)
        Me.cmdLogHistory.TabIndex = 3
        Me.cmdLogHistory.Text = "Log &History"
        '
        'cmdStatusLog
        '
        Me.cmdStatusLog.BackColor = System.Drawing.Color.LightGray
        Me.cmdStatusLog.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdStatusLog.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStatusLog.ForeColor = System.Drawing.Color.DarkBlue
        Me.cmdStatusLog.Location = New System.Drawing.Point(378, 16)
        Me.cmdStatusLog.Name = "cmdStatusLog"
        Me.cmdStatusLog.Size = New System.Drawing.Size(80, 22)
        Me.cmdStatusLog.TabIndex = 2
        Me.cmdStatusLog.Text = "&Status Log"
        '
        'lblMandatoryFieldHint
        '
        Me.lblMandatoryFieldHint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMandatoryFieldHint.Location = New System.Drawing.Point(8, 16)
        Me.lblMandatoryFieldHint.Name = "lblMandatoryFieldHint"
        Me.lblMandatoryFieldHint.Size = New System.Drawing.Size(184, 20)
        Me.lblMandatoryFieldHint.TabIndex = 12
        Me.lblMandatoryFieldHint.Text = "* - This is a mandatory field."
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.LightGray
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.DarkBlue
        Me.cmdCancel.Location = New System.Drawing.Point(558, 16)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 22)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "&Close"
        '
        'cmdImport
        '
        Me.cmdImport.BackColor = System.Drawing.Color.LightGray
        Me.cmdImport.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdImport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdImport.ForeColor = System.Drawing.Color.DarkBlue
        Me.cmdImport.Location = New System.Drawing.Point(288, 16)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(80, 22)
        Me.cmdImport.TabIndex = 0
        Me.cmdImport.Text = "&Import"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.grpProgressInfo)
        Me.Panel5.Location = New System.Drawing.Point(0, 296)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(648, 64)
        Me.Panel5.TabIndex = 17
        '
        'grpProgressInfo
        '
        Me.grpProgressInfo.Controls.Add(Me.lblProgressMessage)
        Me.grpProgressInfo.Controls.Add(Me.objProgressBar)
        Me.grpProgressInfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpProgressInfo.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpProgressInfo.Location = New System.Drawing.Point(8, 0)
        Me.grpProgressInfo.Name = "grpProgressInfo"
        Me.grpProgressInfo.Size = New System.Drawing.Size(632, 56)
        Me.grpProgressInfo.TabIndex = 0
        Me.grpProgressInfo.TabStop = False
        Me.grpProgressInfo.Text = "Progress"
        '
        'lblProgressMessage
        '
        Me.lblProgressMessage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgressMessage.ForeColor = System.Drawing.Color.Blue
        Me.lblProgressMessage.Location = New System.Drawing.Point(192, 24)
        Me.lblProgressMessage.Name = "lblProgressMessage"
        Me.lblProgressMessage.Size = New System.Drawing.Size(432, 24)
        Me.lblProgressMessage.TabIndex = 1
        Me.lblProgressMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'objProgressBar
        '
        Me.objProgressBar.Location = New System.Drawing.Point(8, 24)
        Me.objProgressBar.Name = "objProgressBar"
        Me.objProgressBar.Size = New System.Drawing.Size(176, 16)
        Me.objProgressBar.TabIndex = 0
        '
        'tmrProgress
        '
        Me.tmrProgress.Interval = 1000
        Me.tmrProgress.SynchronizingObject = Me
        '
        'frmImportUtility
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(648, 423)
        ' The border style before ControlBox: Mono keeps the window size, not the client size,
        ' when the border style changes with ControlBox off.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel5)
        Me.MaximizeBox = False
        Me.Name = "frmImportUtility"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Minonex Pro for Windows Migration Tool : Import Utility"
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.grpFolderSelection.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.grpProgressInfo.ResumeLayout(False)
        CType(Me.tmrProgress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
