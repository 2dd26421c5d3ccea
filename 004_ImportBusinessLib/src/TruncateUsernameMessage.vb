''' <summary>
''' Modal prompt for one over-long user name. The caller reads UserInput after ShowDialog returns,
''' so the value must be set before the form is disposed.
''' </summary>
Public Class TruncateUsernameMessage
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' UserInput holds one of these. Yes and No mean ask again for the next user, and Yes and
    ''' YesToAll mean truncate.
    ''' </summary>
    Public Enum BTNCLICK
        Yes
        No
        YesToAll
        NoToAll
    End Enum

    Public UserInput As Integer

    Private Sub TruncateUsernameMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Closing the window without pressing a button leaves Yes.
        UserInput = BTNCLICK.Yes


    End Sub

    Public Sub UpdateMsgLabelwithUname(ByVal Username As String)
        Me.MessageLabel.Text = "The username " & Username & " exceeds the length limits. Do you want to truncate it and migrate the user name? Press:" & Chr(13) & Chr(10)
        Me.MessageLabel.Text &= "[Yes] to truncate this user" & Chr(13) & Chr(10) & "[No] to skip this user from migrating." & Chr(13) & Chr(10) & "[Yes to All] to truncate all such user and do not show this message again." & Chr(13) & Chr(10)
        Me.MessageLabel.Text &= "[No to All] to skip this and all such users from migrating."
    End Sub
    Private Sub ButtonYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonYes.Click
        UserInput = BTNCLICK.Yes
        ' Close ends ShowDialog. Under Mono only Close, not Dispose, enables again the forms that
        ' ShowDialog disabled. UserInput is a plain field, read after ShowDialog returns.
        Me.Close()
    End Sub
    Private Sub ButtonNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNo.Click
        UserInput = BTNCLICK.No
        Me.Close()
    End Sub
    Private Sub ButtonYestoAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonYestoAll.Click
        UserInput = BTNCLICK.YesToAll
        Me.Close()
    End Sub
    Private Sub ButtonNotoAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNotoAll.Click
        UserInput = BTNCLICK.NoToAll
        Me.Close()
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            cp.ClassStyle = &H208
            Return cp
        End Get
    End Property

End Class
