Partial Class frmLogHistory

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
    Friend WithEvents lvwLogFiles As System.Windows.Forms.ListView
    Friend WithEvents LogFileName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents SrNo As System.Windows.Forms.ColumnHeader
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblHeading = New System.Windows.Forms.Label
        Me.lvwLogFiles = New System.Windows.Forms.ListView
        Me.SrNo = New System.Windows.Forms.ColumnHeader
        Me.LogFileName = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'lblHeading
        '
        Me.lblHeading.AutoSize = True
        Me.lblHeading.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblHeading.Location = New System.Drawing.Point(8, 8)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(218, 18)
        Me.lblHeading.TabIndex = 3
        Me.lblHeading.Text = "Click on the File Name to Open it."
        '
        'lvwLogFiles
        '
        Me.lvwLogFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.SrNo, Me.LogFileName})
        Me.lvwLogFiles.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwLogFiles.FullRowSelect = True
        Me.lvwLogFiles.GridLines = True
        Me.lvwLogFiles.Location = New System.Drawing.Point(9, 32)
        Me.lvwLogFiles.Name = "lvwLogFiles"
        Me.lvwLogFiles.Size = New System.Drawing.Size(519, 408)
        Me.lvwLogFiles.TabIndex = 2
        Me.lvwLogFiles.View = System.Windows.Forms.View.Details
        '
        'SrNo
        '
        Me.SrNo.Text = "Sr.No."
        Me.SrNo.Width = 48
        '
        'LogFileName
        '
        Me.LogFileName.Text = "Log File Name"
        Me.LogFileName.Width = 465
        '
        'frmLogHistory
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(536, 445)
        Me.Controls.Add(Me.lblHeading)
        Me.Controls.Add(Me.lvwLogFiles)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogHistory"
        Me.Text = "Log History"
        Me.ResumeLayout(False)

    End Sub

End Class
