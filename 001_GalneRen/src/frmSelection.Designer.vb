Partial Class frmSelection
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblExportScreenTitle As System.Windows.Forms.Label
    Friend WithEvents cmdPrevious As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSelectResellerRemarks As System.Windows.Forms.Label
    Friend WithEvents cmdGridNext As System.Windows.Forms.Button
    Friend WithEvents cmdSelectAllOnPage As System.Windows.Forms.Button
    Friend WithEvents cmdGridFirst As System.Windows.Forms.Button
    Friend WithEvents DomainName As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdGridLast As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents ttpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SrNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents SelectReseller As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdDeSelectAll As System.Windows.Forms.Button
    Friend WithEvents cmdSelectAll As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lvwSites As System.Windows.Forms.ListView
    Friend WithEvents SiteOwners As System.Windows.Forms.ColumnHeader
    Private components As System.ComponentModel.IContainer
    Friend WithEvents cmdGridPrev As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSelection))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdSelectAll = New System.Windows.Forms.Button
        Me.cmdDeSelectAll = New System.Windows.Forms.Button
        Me.cmdSelectAllOnPage = New System.Windows.Forms.Button
        Me.cmdGridLast = New System.Windows.Forms.Button
        Me.cmdGridFirst = New System.Windows.Forms.Button
        Me.lvwSites = New System.Windows.Forms.ListView
        Me.SelectReseller = New System.Windows.Forms.ColumnHeader
        Me.SiteOwners = New System.Windows.Forms.ColumnHeader
        Me.DomainName = New System.Windows.Forms.ColumnHeader
        Me.SrNo = New System.Windows.Forms.ColumnHeader
        Me.cmdGridNext = New System.Windows.Forms.Button
        Me.cmdGridPrev = New System.Windows.Forms.Button
        Me.lblSelectResellerRemarks = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cmdPrevious = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblExportScreenTitle = New System.Windows.Forms.Label
        Me.ttpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Location = New System.Drawing.Point(4, 63)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(648, 321)
        Me.Panel1.TabIndex = 13
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.cmdGridLast)
        Me.GroupBox1.Controls.Add(Me.cmdGridFirst)
        Me.GroupBox1.Controls.Add(Me.lvwSites)
        Me.GroupBox1.Controls.Add(Me.cmdGridNext)
        Me.GroupBox1.Controls.Add(Me.cmdGridPrev)
        Me.GroupBox1.Controls.Add(Me.lblSelectResellerRemarks)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.DarkBlue
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(632, 312)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Sites For Export"
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Location = New System.Drawing.Point(11, 26)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(21, 16)
        Me.Button3.TabIndex = 24
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Location = New System.Drawing.Point(244, 26)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(199, 16)
        Me.Button2.TabIndex = 23
        Me.Button2.Text = "Site Name"
        '
        'Button1
        '
        Me.Button1.AccessibleRole = System.Windows.Forms.AccessibleRole.ColumnHeader
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Location = New System.Drawing.Point(31, 26)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(213, 16)
        Me.Button1.TabIndex = 22
        Me.Button1.Text = "Site Owner"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdSelectAll)
        Me.GroupBox2.Controls.Add(Me.cmdDeSelectAll)
        Me.GroupBox2.Controls.Add(Me.cmdSelectAllOnPage)
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(479, 88)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(144, 134)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Selection"
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.BackColor = System.Drawing.Color.LightGray
        Me.cmdSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdSelectAll.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectAll.Location = New System.Drawing.Point(16, 24)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.Size = New System.Drawing.Size(120, 22)
        Me.cmdSelectAll.TabIndex = 0
        Me.cmdSelectAll.Text = "&Select All"
        '
        'cmdDeSelectAll
        '
        Me.cmdDeSelectAll.BackColor = System.Drawing.Color.LightGray
        Me.cmdDeSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdDeSelectAll.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeSelectAll.Location = New System.Drawing.Point(16, 56)
        Me.cmdDeSelectAll.Name = "cmdDeSelectAll"
        Me.cmdDeSelectAll.Size = New System.Drawing.Size(120, 22)
        Me.cmdDeSelectAll.TabIndex = 1
        Me.cmdDeSelectAll.Text = "&DeSelect All"
        '
        'cmdSelectAllOnPage
        '
        Me.cmdSelectAllOnPage.BackColor = System.Drawing.Color.LightGray
        Me.cmdSelectAllOnPage.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdSelectAllOnPage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectAllOnPage.Location = New System.Drawing.Point(16, 88)
        Me.cmdSelectAllOnPage.Name = "cmdSelectAllOnPage"
        Me.cmdSelectAllOnPage.Size = New System.Drawing.Size(120, 22)
        Me.cmdSelectAllOnPage.TabIndex = 2
        Me.cmdSelectAllOnPage.Text = "Select &All On A Page"
        Me.cmdSelectAllOnPage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdGridLast
        '
        Me.cmdGridLast.BackColor = System.Drawing.Color.LightGray
        Me.cmdGridLast.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdGridLast.Font = New System.Drawing.Font("Webdings", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdGridLast.Location = New System.Drawing.Point(580, 240)
        Me.cmdGridLast.Name = "cmdGridLast"
        Me.cmdGridLast.Size = New System.Drawing.Size(22, 22)
        Me.cmdGridLast.TabIndex = 3
        Me.cmdGridLast.Text = "8"
        Me.ttpToolTip.SetToolTip(Me.cmdGridLast, "Last Page")
        '
        'cmdGridFirst
        '
        Me.cmdGridFirst.BackColor = System.Drawing.Color.LightGray
        Me.cmdGridFirst.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdGridFirst.Font = New System.Drawing.Font("Webdings", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdGridFirst.Location = New System.Drawing.Point(496, 240)
        Me.cmdGridFirst.Name = "cmdGridFirst"
        Me.cmdGridFirst.Size = New System.Drawing.Size(22, 22)
        Me.cmdGridFirst.TabIndex = 0
        Me.cmdGridFirst.Tag = ""
        Me.cmdGridFirst.Text = "7"
        Me.ttpToolTip.SetToolTip(Me.cmdGridFirst, "First Page")
        '
        'lvwSites
        '
        Me.lvwSites.CheckBoxes = True
        Me.lvwSites.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.SelectReseller, Me.SiteOwners, Me.DomainName, Me.SrNo})
        Me.lvwSites.FullRowSelect = True
        Me.lvwSites.GridLines = True
        Me.lvwSites.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwSites.Location = New System.Drawing.Point(9, 24)
        Me.lvwSites.Name = "lvwSites"
        Me.lvwSites.Size = New System.Drawing.Size(453, 279)
        Me.lvwSites.TabIndex = 15
        Me.lvwSites.View = System.Windows.Forms.View.Details
        '
        'SelectReseller
        '
        Me.SelectReseller.Text = ""
        Me.SelectReseller.Width = 20
        '
        'SiteOwners
        '
        Me.SiteOwners.Text = "Site Owners"
        Me.SiteOwners.Width = 212
        '
        'DomainName
        '
        Me.DomainName.Text = "Site Name"
        Me.DomainName.Width = 200
        '
        'SrNo
        '
        Me.SrNo.Text = ""
        Me.SrNo.Width = 0
        '
        'cmdGridNext
        '
        Me.cmdGridNext.BackColor = System.Drawing.Color.LightGray
        Me.cmdGridNext.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdGridNext.Font = New System.Drawing.Font("Webdings", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdGridNext.Location = New System.Drawing.Point(552, 240)
        Me.cmdGridNext.Name = "cmdGridNext"
        Me.cmdGridNext.Size = New System.Drawing.Size(22, 22)
        Me.cmdGridNext.TabIndex = 2
        Me.cmdGridNext.Text = "4"
        Me.ttpToolTip.SetToolTip(Me.cmdGridNext, "Next Page")
        '
        'cmdGridPrev
        '
        Me.cmdGridPrev.BackColor = System.Drawing.Color.LightGray
        Me.cmdGridPrev.Enabled = False
        Me.cmdGridPrev.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdGridPrev.Font = New System.Drawing.Font("Webdings", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdGridPrev.Location = New System.Drawing.Point(524, 240)
        Me.cmdGridPrev.Name = "cmdGridPrev"
        Me.cmdGridPrev.Size = New System.Drawing.Size(22, 22)
        Me.cmdGridPrev.TabIndex = 1
        Me.cmdGridPrev.Text = "3"
        Me.ttpToolTip.SetToolTip(Me.cmdGridPrev, "Previous Page")
        '
        'lblSelectResellerRemarks
        '
        Me.lblSelectResellerRemarks.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectResellerRemarks.ForeColor = System.Drawing.Color.Blue
        Me.lblSelectResellerRemarks.Location = New System.Drawing.Point(479, 32)
        Me.lblSelectResellerRemarks.Name = "lblSelectResellerRemarks"
        Me.lblSelectResellerRemarks.Size = New System.Drawing.Size(144, 40)
        Me.lblSelectResellerRemarks.TabIndex = 10
        Me.lblSelectResellerRemarks.Text = "Please select the list of sites whose information is to be exported. "
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmdPrevious)
        Me.Panel3.Controls.Add(Me.cmdCancel)
        Me.Panel3.Controls.Add(Me.cmdNext)
        Me.Panel3.Location = New System.Drawing.Point(8, 392)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(648, 40)
        Me.Panel3.TabIndex = 0
        '
        'cmdPrevious
        '
        Me.cmdPrevious.BackColor = System.Drawing.Color.LightGray
        Me.cmdPrevious.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdPrevious.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrevious.ForeColor = System.Drawing.Color.DarkBlue
        Me.cmdPrevious.Location = New System.Drawing.Point(376, 8)
        Me.cmdPrevious.Name = "cmdPrevious"
        Me.cmdPrevious.Size = New System.Drawing.Size(80, 22)
        Me.cmdPrevious.TabIndex = 1
        Me.cmdPrevious.Text = "&Previous"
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
        Me.cmdCancel.TabIndex = 2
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
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(656, 56)
        Me.Panel2.TabIndex = 14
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
        Me.lblExportScreenTitle.Location = New System.Drawing.Point(108, 8)
        Me.lblExportScreenTitle.Name = "lblExportScreenTitle"
        Me.lblExportScreenTitle.Size = New System.Drawing.Size(416, 40)
        Me.lblExportScreenTitle.TabIndex = 12
        Me.lblExportScreenTitle.Text = "Minonex Pro for Windows Migration Tool: Export Utility"
        '
        'frmSelection
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(656, 437)
        ' The border style before ControlBox: Mono keeps the window size, not the client size,
        ' when the border style changes with ControlBox off.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmSelection"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Minonex Pro for Windows Migration Tool: Export Utility: Site Selection"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
