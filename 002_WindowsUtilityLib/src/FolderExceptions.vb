''' <summary>
''' Holds InvalidFolderException, whose Message returns exactly the text given to its constructor;
''' the folder write-access check raises it.
''' </summary>
Public Class FolderExceptions
    Public Class InvalidFolderException
        Inherits Exception
        Private m_message As String
        Public Sub New(ByVal strMessage As String)
            Me.m_message = strMessage
        End Sub
        Public Overrides ReadOnly Property Message() As String
            Get
                Return Me.m_message
            End Get
        End Property
    End Class
End Class
