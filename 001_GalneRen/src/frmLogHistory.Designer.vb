Option Strict On
Option Explicit On 

Partial Class frmLogHistory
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SrNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents LogFileName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents lvwLogFiles As System.Windows.Forms.ListView
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvwLogFiles = New System.Windows.Forms.ListView
        Me.SrNo = New System.Windows.Forms.ColumnHeader
        Me.LogFileName = New System.Windows.Forms.ColumnHeader
        Me.lblHeading = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lvwLogFiles
        '
        Me.lvwLogFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.SrNo, Me.LogFileName})
        Me.lvwLogFiles.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwLogFiles.FullRowSelect = True
        Me.lvwLogFiles.GridLines = True
        Me.lvwLogFiles.Location = New System.Drawing.Point(9, 64)
        Me.lvwLogFiles.Name = "lvwLogFiles"
        Me.lvwLogFiles.Size = New System.Drawing.Size(527, 376)
        Me.lvwLogFiles.TabIndex = 0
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
        Me.LogFileName.Width = 474
        '
        'lblHeading
        '
        Me.lblHeading.AutoSize = True
        Me.lblHeading.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblHeading.Location = New System.Drawing.Point(9, 8)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(280, 19)
        Me.lblHeading.TabIndex = 1
        Me.lblHeading.Text = "Note :- Click on Log File Name to open it."
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(472, 23)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "File naming convention is ExportLog_YYYYMMDD_HHMM.txt"
        '
        'frmLogHistory
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(546, 447)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblHeading)
        Me.Controls.Add(Me.lvwLogFiles)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogHistory"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Log History"
        Me.ResumeLayout(False)

    End Sub

End Class
