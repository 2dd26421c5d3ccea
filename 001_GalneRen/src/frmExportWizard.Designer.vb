Partial Public Class frmExportWizard
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents grpExportOptions As System.Windows.Forms.GroupBox
    Friend WithEvents lblExportScreenTitle As System.Windows.Forms.Label
    Friend WithEvents lblExportAll As System.Windows.Forms.Label
    Friend WithEvents optExportAll As System.Windows.Forms.RadioButton
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblExportSelectedSitesRemark As System.Windows.Forms.Label
    Friend WithEvents optExportSelectedSites As System.Windows.Forms.RadioButton
    Friend WithEvents grpWizardMessage As System.Windows.Forms.GroupBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmExportWizard))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblExportScreenTitle = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.grpWizardMessage = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.grpExportOptions = New System.Windows.Forms.GroupBox
        Me.lblExportSelectedSitesRemark = New System.Windows.Forms.Label
        Me.optExportSelectedSites = New System.Windows.Forms.RadioButton
        Me.lblExportAll = New System.Windows.Forms.Label
        Me.optExportAll = New System.Windows.Forms.RadioButton
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.grpWizardMessage.SuspendLayout()
        Me.grpExportOptions.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(648, 56)
        Me.Panel1.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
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
        Me.lblExportScreenTitle.TabIndex = 1
        Me.lblExportScreenTitle.Text = "Minonex Pro for Windows Migration Tool: Export Utility"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.grpWizardMessage)
        Me.Panel2.Controls.Add(Me.grpExportOptions)
        Me.Panel2.Location = New System.Drawing.Point(0, 64)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(648, 304)
        Me.Panel2.TabIndex = 1
        '
        'grpWizardMessage
        '
        Me.grpWizardMessage.Controls.Add(Me.Label1)
        Me.grpWizardMessage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpWizardMessage.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpWizardMessage.Location = New System.Drawing.Point(8, 8)
        Me.grpWizardMessage.Name = "grpWizardMessage"
        Me.grpWizardMessage.Size = New System.Drawing.Size(632, 104)
        Me.grpWizardMessage.TabIndex = 1
        Me.grpWizardMessage.TabStop = False
        Me.grpWizardMessage.Text = " Export Wizard "
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(32, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(584, 56)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Export wizard will take you through the steps for exporting information from Ensi" & _
            "m Pro for Windows 3.6.0 server."
        '
        'grpExportOptions
        '
        Me.grpExportOptions.Controls.Add(Me.lblExportSelectedSitesRemark)
        Me.grpExportOptions.Controls.Add(Me.optExportSelectedSites)
        Me.grpExportOptions.Controls.Add(Me.lblExportAll)
        Me.grpExportOptions.Controls.Add(Me.optExportAll)
        Me.grpExportOptions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpExportOptions.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpExportOptions.Location = New System.Drawing.Point(8, 128)
        Me.grpExportOptions.Name = "grpExportOptions"
        Me.grpExportOptions.Size = New System.Drawing.Size(632, 168)
        Me.grpExportOptions.TabIndex = 0
        Me.grpExportOptions.TabStop = False
        Me.grpExportOptions.Text = " Select Export Option:  "
        '
        'lblExportSelectedSitesRemark
        '
        Me.lblExportSelectedSitesRemark.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExportSelectedSitesRemark.ForeColor = System.Drawing.Color.Blue
        Me.lblExportSelectedSitesRemark.Location = New System.Drawing.Point(32, 128)
        Me.lblExportSelectedSitesRemark.Name = "lblExportSelectedSitesRemark"
        Me.lblExportSelectedSitesRemark.Size = New System.Drawing.Size(592, 24)
        Me.lblExportSelectedSitesRemark.TabIndex = 9
        Me.lblExportSelectedSitesRemark.Text = "Select this option to export information of the selected sites."
        '
        'optExportSelectedSites
        '
        Me.optExportSelectedSites.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExportSelectedSites.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optExportSelectedSites.Location = New System.Drawing.Point(16, 104)
        Me.optExportSelectedSites.Name = "optExportSelectedSites"
        Me.optExportSelectedSites.Size = New System.Drawing.Size(608, 24)
        Me.optExportSelectedSites.TabIndex = 1
        Me.optExportSelectedSites.TabStop = True
        Me.optExportSelectedSites.Text = "Export Selected Sites"
        '
        'lblExportAll
        '
        Me.lblExportAll.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExportAll.ForeColor = System.Drawing.Color.Blue
        Me.lblExportAll.Location = New System.Drawing.Point(32, 56)
        Me.lblExportAll.Name = "lblExportAll"
        Me.lblExportAll.Size = New System.Drawing.Size(592, 40)
        Me.lblExportAll.TabIndex = 1
        Me.lblExportAll.Text = "Select this option to export all ISP sites, Reseller information, Reseller Sites" & _
            " and Network Settings of the server."
        '
        'optExportAll
        '
        Me.optExportAll.Checked = True
        Me.optExportAll.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExportAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optExportAll.Location = New System.Drawing.Point(16, 32)
        Me.optExportAll.Name = "optExportAll"
        Me.optExportAll.Size = New System.Drawing.Size(608, 24)
        Me.optExportAll.TabIndex = 0
        Me.optExportAll.TabStop = True
        Me.optExportAll.Text = "Export All"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmdCancel)
        Me.Panel3.Controls.Add(Me.cmdNext)
        Me.Panel3.Location = New System.Drawing.Point(8, 376)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(640, 32)
        Me.Panel3.TabIndex = 0
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.LightGray
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.DarkBlue
        Me.cmdCancel.Location = New System.Drawing.Point(552, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 22)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Close"
        '
        'cmdNext
        '
        Me.cmdNext.BackColor = System.Drawing.Color.LightGray
        Me.cmdNext.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdNext.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNext.ForeColor = System.Drawing.Color.DarkBlue
        Me.cmdNext.Location = New System.Drawing.Point(464, 8)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(80, 22)
        Me.cmdNext.TabIndex = 0
        Me.cmdNext.Text = "&Next"
        '
        'frmExportWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(648, 423)
        ' The border style before ControlBox: Mono keeps the window size, not the client size,
        ' when the border style changes with ControlBox off.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmExportWizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Minonex Pro for Windows Migration Tool: Export Utility: Options"
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.grpWizardMessage.ResumeLayout(False)
        Me.grpExportOptions.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
