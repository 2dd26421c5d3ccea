Partial Class TruncateUsernameMessage
    Inherits System.Windows.Forms.Form

    Friend WithEvents ButtonNotoAll As System.Windows.Forms.Button
    Friend WithEvents ButtonYestoAll As System.Windows.Forms.Button
    Friend WithEvents ButtonYes As System.Windows.Forms.Button
    Friend WithEvents ButtonNo As System.Windows.Forms.Button
    Friend WithEvents MessageLabel As System.Windows.Forms.Label

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TruncateUsernameMessage))
        Me.ButtonYes = New System.Windows.Forms.Button()
        Me.ButtonNo = New System.Windows.Forms.Button()
        Me.ButtonYestoAll = New System.Windows.Forms.Button()
        Me.ButtonNotoAll = New System.Windows.Forms.Button()
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ButtonYes
        '
        Me.ButtonYes.Location = New System.Drawing.Point(80, 120)
        Me.ButtonYes.Name = "ButtonYes"
        Me.ButtonYes.TabIndex = 0
        Me.ButtonYes.Text = "&Yes"
        '
        'ButtonNo
        '
        Me.ButtonNo.Location = New System.Drawing.Point(160, 120)
        Me.ButtonNo.Name = "ButtonNo"
        Me.ButtonNo.TabIndex = 1
        Me.ButtonNo.Text = "&No"
        '
        'ButtonYestoAll
        '
        Me.ButtonYestoAll.Location = New System.Drawing.Point(240, 120)
        Me.ButtonYestoAll.Name = "ButtonYestoAll"
        Me.ButtonYestoAll.TabIndex = 2
        Me.ButtonYestoAll.Text = "Yes to &All"
        '
        'ButtonNotoAll
        '
        Me.ButtonNotoAll.Location = New System.Drawing.Point(320, 120)
        Me.ButtonNotoAll.Name = "ButtonNotoAll"
        Me.ButtonNotoAll.TabIndex = 3
        Me.ButtonNotoAll.Text = "No to All"
        '
        'MessageLabel
        '
        Me.MessageLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MessageLabel.ForeColor = System.Drawing.Color.Blue
        Me.MessageLabel.Location = New System.Drawing.Point(40, 16)
        Me.MessageLabel.Name = "MessageLabel"
        Me.MessageLabel.Size = New System.Drawing.Size(424, 88)
        Me.MessageLabel.TabIndex = 4
        '
        'TruncateUsernameMessage
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(520, 181)
        Me.Controls.Add(Me.MessageLabel)
        Me.Controls.Add(Me.ButtonNotoAll)
        Me.Controls.Add(Me.ButtonYestoAll)
        Me.Controls.Add(Me.ButtonNo)
        Me.Controls.Add(Me.ButtonYes)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TruncateUsernameMessage"
        Me.Text = "User name truncation"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
