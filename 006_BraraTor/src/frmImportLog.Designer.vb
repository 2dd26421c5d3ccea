Partial Class frmImportLog
    Inherits System.Windows.Forms.Form

    Friend WithEvents lvwLog As System.Windows.Forms.ListView
    Friend WithEvents lblHead As System.Windows.Forms.Label
    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    'Do not modify the following code. The code is modified by Windows Form Designer 
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvwLog = New System.Windows.Forms.ListView
        Me.lblHead = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lvwLog
        '
        Me.lvwLog.Cursor = System.Windows.Forms.Cursors.Default
        Me.lvwLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwLog.FullRowSelect = True
        Me.lvwLog.GridLines = True
        Me.lvwLog.Location = New System.Drawing.Point(8, 40)
        Me.lvwLog.Name = "lvwLog"
        Me.lvwLog.Size = New System.Drawing.Size(632, 376)
        Me.lvwLog.TabIndex = 0
        Me.lvwLog.View = System.Windows.Forms.View.Details
        '
        'lblHead
        '
        Me.lblHead.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHead.Location = New System.Drawing.Point(8, 8)
        Me.lblHead.Name = "lblHead"
        Me.lblHead.Size = New System.Drawing.Size(440, 24)
        Me.lblHead.TabIndex = 9
        '
        'frmImportLog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(648, 423)
        Me.Controls.Add(Me.lblHead)
        Me.Controls.Add(Me.lvwLog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportLog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Log Details"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
