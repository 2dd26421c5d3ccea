Partial Class frmExportUtility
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

    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mailuser As System.Windows.Forms.Label
    Friend WithEvents txtMailuserFile As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblMandatoryFieldHint As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents txtTempFolder As System.Windows.Forms.TextBox
    Friend WithEvents cmdPrevious As System.Windows.Forms.Button
    Friend WithEvents lblTempFolder As System.Windows.Forms.Label
    Friend WithEvents lblTempFolderRemarks As System.Windows.Forms.Label
    Friend WithEvents cmdExportLog As System.Windows.Forms.Button
    Friend WithEvents cmdTempFolderSelection As System.Windows.Forms.Button
    Friend WithEvents cmdSelectTargetFolder As System.Windows.Forms.Button
    Friend WithEvents chkEnableTargetPathSelection As System.Windows.Forms.CheckBox
    Friend WithEvents lblTargetFolderRemarks As System.Windows.Forms.Label
    Friend WithEvents lblTargetFolder As System.Windows.Forms.Label
    Friend WithEvents lblExportScreenTitle As System.Windows.Forms.Label
    Friend WithEvents txtTargetFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblTempFolderMandatory As System.Windows.Forms.Label
    Friend WithEvents lblProgressMessage As System.Windows.Forms.Label
    Friend WithEvents grpFolderSelection As System.Windows.Forms.GroupBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents grpProgressInfo As System.Windows.Forms.GroupBox
    Friend WithEvents objProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblTargetFolderMandatory As System.Windows.Forms.Label
    Friend WithEvents cmdHistory As System.Windows.Forms.Button
    Friend WithEvents cmdExport As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmExportUtility))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblExportScreenTitle = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.grpFolderSelection = New System.Windows.Forms.GroupBox
        Me.lblTargetFolderMandatory = New System.Windows.Forms.Label
        Me.chkEnableTargetPathSelection = New System.Windows.Forms.CheckBox
        Me.lblTempFolderMandatory = New System.Windows.Forms.Label
        Me.txtTargetFolder = New System.Windows.Forms.TextBox
        Me.cmdSelectTargetFolder = New System.Windows.Forms.Button
        Me.lblTargetFolder = New System.Windows.Forms.Label
        Me.cmdTempFolderSelection = New System.Windows.Forms.Button
        Me.lblTempFolderRemarks = New System.Windows.Forms.Label
        Me.lblTempFolder = New System.Windows.Forms.Label
        Me.txtTempFolder = New System.Windows.Forms.TextBox
        Me.lblTargetFolderRemarks = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cmdHistory = New System.Windows.Forms.Button
        Me.cmdExportLog = New System.Windows.Forms.Button
        Me.cmdPrevious = New System.Windows.Forms.Button
        Me.lblMandatoryFieldHint = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdExport = New System.Windows.Forms.Button
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.grpProgressInfo = New System.Windows.Forms.GroupBox
        Me.lblProgressMessage = New System.Windows.Forms.Label
        Me.objProgressBar = New System.Windows.Forms.ProgressBar
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.txtMailuserFile = New System.Windows.Forms.TextBox
        Me.mailuser = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.grpFolderSelection.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.grpProgressInfo.SuspendLayout()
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
        Me.lblExportScreenTitle.Location = New System.Drawing.Point(112, 8)
        Me.lblExportScreenTitle.Name = "lblExportScreenTitle"
        Me.lblExportScreenTitle.Size = New System.Drawing.Size(416, 40)
        Me.lblExportScreenTitle.TabIndex = 0
        Me.lblExportScreenTitle.Text = "Minonex Pro for Windows Migration Tool: Export Utility"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.grpFolderSelection)
        Me.Panel2.Location = New System.Drawing.Point(0, 62)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(648, 322)
        Me.Panel2.TabIndex = 1
        '
        'grpFolderSelection
        '
        Me.grpFolderSelection.Controls.Add(Me.Label4)
        Me.grpFolderSelection.Controls.Add(Me.Button1)
        Me.grpFolderSelection.Controls.Add(Me.txtMailuserFile)
        Me.grpFolderSelection.Controls.Add(Me.mailuser)
        Me.grpFolderSelection.Controls.Add(Me.lblTargetFolderMandatory)
        Me.grpFolderSelection.Controls.Add(Me.chkEnableTargetPathSelection)
        Me.grpFolderSelection.Controls.Add(Me.lblTempFolderMandatory)
        Me.grpFolderSelection.Controls.Add(Me.txtTargetFolder)
        Me.grpFolderSelection.Controls.Add(Me.cmdSelectTargetFolder)
        Me.grpFolderSelection.Controls.Add(Me.lblTargetFolder)
        Me.grpFolderSelection.Controls.Add(Me.cmdTempFolderSelection)
        Me.grpFolderSelection.Controls.Add(Me.lblTempFolderRemarks)
        Me.grpFolderSelection.Controls.Add(Me.lblTempFolder)
        Me.grpFolderSelection.Controls.Add(Me.txtTempFolder)
        Me.grpFolderSelection.Controls.Add(Me.lblTargetFolderRemarks)
        Me.grpFolderSelection.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpFolderSelection.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpFolderSelection.Location = New System.Drawing.Point(8, 8)
        Me.grpFolderSelection.Name = "grpFolderSelection"
        Me.grpFolderSelection.Size = New System.Drawing.Size(632, 304)
        Me.grpFolderSelection.TabIndex = 8
        Me.grpFolderSelection.TabStop = False
        Me.grpFolderSelection.Text = "Select Folders"
        '
        'lblTargetFolderMandatory
        '
        Me.lblTargetFolderMandatory.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTargetFolderMandatory.ForeColor = System.Drawing.Color.Black
        Me.lblTargetFolderMandatory.Location = New System.Drawing.Point(592, 120)
        Me.lblTargetFolderMandatory.Name = "lblTargetFolderMandatory"
        Me.lblTargetFolderMandatory.Size = New System.Drawing.Size(16, 20)
        Me.lblTargetFolderMandatory.TabIndex = 12
        Me.lblTargetFolderMandatory.Text = "*"
        Me.lblTargetFolderMandatory.Visible = False
        '
        'chkEnableTargetPathSelection
        '
        Me.chkEnableTargetPathSelection.Location = New System.Drawing.Point(8, 120)
        Me.chkEnableTargetPathSelection.Name = "chkEnableTargetPathSelection"
        Me.chkEnableTargetPathSelection.Size = New System.Drawing.Size(16, 16)
        Me.chkEnableTargetPathSelection.TabIndex = 1
        '
        'lblTempFolderMandatory
        '
        Me.lblTempFolderMandatory.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempFolderMandatory.ForeColor = System.Drawing.Color.Black
        Me.lblTempFolderMandatory.Location = New System.Drawing.Point(592, 32)
        Me.lblTempFolderMandatory.Name = "lblTempFolderMandatory"
        Me.lblTempFolderMandatory.Size = New System.Drawing.Size(16, 20)
        Me.lblTempFolderMandatory.TabIndex = 9
        Me.lblTempFolderMandatory.Text = "*"
        '
        'txtTargetFolder
        '
        Me.txtTargetFolder.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtTargetFolder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTargetFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTargetFolder.Location = New System.Drawing.Point(136, 120)
        Me.txtTargetFolder.Name = "txtTargetFolder"
        Me.txtTargetFolder.ReadOnly = True
        Me.txtTargetFolder.Size = New System.Drawing.Size(432, 20)
        Me.txtTargetFolder.TabIndex = 8
        Me.txtTargetFolder.TabStop = False
        Me.txtTargetFolder.Text = ""
        '
        'cmdSelectTargetFolder
        '
        Me.cmdSelectTargetFolder.BackColor = System.Drawing.Color.LightGray
        Me.cmdSelectTargetFolder.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdSelectTargetFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectTargetFolder.Location = New System.Drawing.Point(568, 120)
        Me.cmdSelectTargetFolder.Name = "cmdSelectTargetFolder"
        Me.cmdSelectTargetFolder.Size = New System.Drawing.Size(24, 22)
        Me.cmdSelectTargetFolder.TabIndex = 2
        Me.cmdSelectTargetFolder.Text = "..."
        '
        'lblTargetFolder
        '
        Me.lblTargetFolder.ForeColor = System.Drawing.Color.Black
        Me.lblTargetFolder.Location = New System.Drawing.Point(24, 120)
        Me.lblTargetFolder.Name = "lblTargetFolder"
        Me.lblTargetFolder.Size = New System.Drawing.Size(96, 16)
        Me.lblTargetFolder.TabIndex = 5
        Me.lblTargetFolder.Text = "Target Folder:"
        '
        'cmdTempFolderSelection
        '
        Me.cmdTempFolderSelection.BackColor = System.Drawing.Color.LightGray
        Me.cmdTempFolderSelection.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdTempFolderSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTempFolderSelection.Location = New System.Drawing.Point(568, 32)
        Me.cmdTempFolderSelection.Name = "cmdTempFolderSelection"
        Me.cmdTempFolderSelection.Size = New System.Drawing.Size(24, 22)
        Me.cmdTempFolderSelection.TabIndex = 0
        Me.cmdTempFolderSelection.Text = "..."
        '
        'lblTempFolderRemarks
        '
        Me.lblTempFolderRemarks.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempFolderRemarks.ForeColor = System.Drawing.Color.Blue
        Me.lblTempFolderRemarks.Location = New System.Drawing.Point(24, 64)
        Me.lblTempFolderRemarks.Name = "lblTempFolderRemarks"
        Me.lblTempFolderRemarks.Size = New System.Drawing.Size(576, 48)
        Me.lblTempFolderRemarks.TabIndex = 2
        Me.lblTempFolderRemarks.Text = "Please specify the folder path which the export utility shall use to save the inf" & _
        "ormation extracted from Minonex Pro 3.6.0 server. Please ensure that there is enou" & _
        "gh space on the specified drive to hold the exported contents."
        '
        'lblTempFolder
        '
        Me.lblTempFolder.ForeColor = System.Drawing.Color.Black
        Me.lblTempFolder.Location = New System.Drawing.Point(24, 32)
        Me.lblTempFolder.Name = "lblTempFolder"
        Me.lblTempFolder.Size = New System.Drawing.Size(112, 16)
        Me.lblTempFolder.TabIndex = 1
        Me.lblTempFolder.Text = "Temporary Folder:"
        '
        'txtTempFolder
        '
        Me.txtTempFolder.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtTempFolder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTempFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTempFolder.Location = New System.Drawing.Point(136, 32)
        Me.txtTempFolder.Name = "txtTempFolder"
        Me.txtTempFolder.ReadOnly = True
        Me.txtTempFolder.Size = New System.Drawing.Size(432, 20)
        Me.txtTempFolder.TabIndex = 0
        Me.txtTempFolder.TabStop = False
        Me.txtTempFolder.Text = ""
        '
        'lblTargetFolderRemarks
        '
        Me.lblTargetFolderRemarks.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTargetFolderRemarks.ForeColor = System.Drawing.Color.Blue
        Me.lblTargetFolderRemarks.Location = New System.Drawing.Point(24, 152)
        Me.lblTargetFolderRemarks.Name = "lblTargetFolderRemarks"
        Me.lblTargetFolderRemarks.Size = New System.Drawing.Size(576, 48)
        Me.lblTargetFolderRemarks.TabIndex = 6
        Me.lblTargetFolderRemarks.Text = "Please specify the folder path which the export utility shall use to copy the inf" & _
        "ormation extracted from Minonex Pro 3.6.0 server. Please ensure that there is enou" & _
        "gh space on the specified drive to hold the exported contents."
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmdHistory)
        Me.Panel3.Controls.Add(Me.cmdExportLog)
        Me.Panel3.Controls.Add(Me.cmdPrevious)
        Me.Panel3.Controls.Add(Me.lblMandatoryFieldHint)
        Me.Panel3.Controls.Add(Me.cmdCancel)
        Me.Panel3.Controls.Add(Me.cmdExport)
        Me.Panel3.Location = New System.Drawing.Point(0, 464)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(648, 48)
        Me.Panel3.TabIndex = 0
        '
        'cmdHistory
        '
        Me.cmdHistory.BackColor = System.Drawing.Color.LightGray
        Me.cmdHistory.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdHistory.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdHistory.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdHistory.Location = New System.Drawing.Point(473, 14)
        Me.cmdHistory.Name = "cmdHistory"
        Me.cmdHistory.Size = New System.Drawing.Size(80, 22)
        Me.cmdHistory.TabIndex = 3
        Me.cmdHistory.Text = "Log &History"
        '
        'cmdExportLog
        '
        Me.cmdExportLog.BackColor = System.Drawing.Color.LightGray
        Me.cmdExportLog.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdExportLog.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExportLog.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdExportLog.Location = New System.Drawing.Point(390, 14)
        Me.cmdExportLog.Name = "cmdExportLog"
        Me.cmdExportLog.Size = New System.Drawing.Size(80, 22)
        Me.cmdExportLog.TabIndex = 2
        Me.cmdExportLog.Text = "Export &Log"
        '
        'cmdPrevious
        '
        Me.cmdPrevious.BackColor = System.Drawing.Color.LightGray
        Me.cmdPrevious.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdPrevious.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrevious.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdPrevious.Location = New System.Drawing.Point(224, 14)
        Me.cmdPrevious.Name = "cmdPrevious"
        Me.cmdPrevious.Size = New System.Drawing.Size(80, 22)
        Me.cmdPrevious.TabIndex = 1
        Me.cmdPrevious.Text = "&Previous"
        '
        'lblMandatoryFieldHint
        '
        Me.lblMandatoryFieldHint.BackColor = System.Drawing.Color.Gainsboro
        Me.lblMandatoryFieldHint.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMandatoryFieldHint.Location = New System.Drawing.Point(12, 14)
        Me.lblMandatoryFieldHint.Name = "lblMandatoryFieldHint"
        Me.lblMandatoryFieldHint.Size = New System.Drawing.Size(208, 20)
        Me.lblMandatoryFieldHint.TabIndex = 18
        Me.lblMandatoryFieldHint.Text = "* - This is a mandatory field."
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.LightGray
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdCancel.Location = New System.Drawing.Point(556, 14)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 22)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "&Close"
        '
        'cmdExport
        '
        Me.cmdExport.BackColor = System.Drawing.Color.LightGray
        Me.cmdExport.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdExport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExport.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.cmdExport.Location = New System.Drawing.Point(307, 14)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Size = New System.Drawing.Size(80, 22)
        Me.cmdExport.TabIndex = 0
        Me.cmdExport.Text = "&Export"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.grpProgressInfo)
        Me.Panel5.Location = New System.Drawing.Point(0, 392)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(648, 72)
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
        Me.grpProgressInfo.Size = New System.Drawing.Size(632, 64)
        Me.grpProgressInfo.TabIndex = 0
        Me.grpProgressInfo.TabStop = False
        Me.grpProgressInfo.Text = " Progress "
        '
        'lblProgressMessage
        '
        Me.lblProgressMessage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgressMessage.ForeColor = System.Drawing.Color.Blue
        Me.lblProgressMessage.Location = New System.Drawing.Point(200, 28)
        Me.lblProgressMessage.Name = "lblProgressMessage"
        Me.lblProgressMessage.Size = New System.Drawing.Size(424, 16)
        Me.lblProgressMessage.TabIndex = 1
        Me.lblProgressMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'objProgressBar
        '
        Me.objProgressBar.Location = New System.Drawing.Point(8, 28)
        Me.objProgressBar.Name = "objProgressBar"
        Me.objProgressBar.Size = New System.Drawing.Size(184, 16)
        Me.objProgressBar.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(24, 248)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(576, 32)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Please specify the file name containing mail user names and their passwords."
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.LightGray
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(568, 208)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(24, 22)
        Me.Button1.TabIndex = 23
        Me.Button1.Text = "..."
        '
        'txtMailuserFile
        '
        Me.txtMailuserFile.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtMailuserFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMailuserFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMailuserFile.Location = New System.Drawing.Point(136, 208)
        Me.txtMailuserFile.Name = "txtMailuserFile"
        Me.txtMailuserFile.ReadOnly = True
        Me.txtMailuserFile.Size = New System.Drawing.Size(432, 20)
        Me.txtMailuserFile.TabIndex = 22
        Me.txtMailuserFile.Text = ""
        '
        'mailuser
        '
        Me.mailuser.ForeColor = System.Drawing.Color.Black
        Me.mailuser.Location = New System.Drawing.Point(24, 208)
        Me.mailuser.Name = "mailuser"
        Me.mailuser.TabIndex = 24
        Me.mailuser.Text = "Mail User file"
        '
        'frmExportUtility
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(642, 519)
        ' The border style before ControlBox: Mono keeps the window size, not the client size,
        ' when the border style changes with ControlBox off.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel5)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmExportUtility"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Minonex Pro for Windows Migration Tool: Export Utility: Folder Selection & Export"
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.grpFolderSelection.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.grpProgressInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
