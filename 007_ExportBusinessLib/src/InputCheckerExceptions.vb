' Defines the exception types that the input checker and the export validation code throw. Each
' type keeps the message given to its constructor and returns it from Message, so callers can show
' the text directly.
Option Strict Off
Option Explicit On
Public Class InputCheckerExceptions

#Region " Input checker before export "
    Public Class SetUpExceptions
        Inherits Exception
        ''' <summary>
        ''' Holds the constructor's text; the base Exception is built without a message.
        ''' </summary>
        Private m_message As String
        Sub New(ByVal strMessage As String)
            m_message = strMessage
        End Sub
        ''' <summary>
        ''' Overridden so that Message returns the stored text rather than the base class's default
        ''' message.
        ''' </summary>
        Public Overrides ReadOnly Property Message() As String
            Get
                Return m_message
            End Get
        End Property
    End Class

#End Region

#Region " Mail User File Validator "

    Public Class InvalidMailUserFileException
        Inherits Exception
        Private m_message As String
        Sub New(ByVal strMessage As String)
            m_message = strMessage
        End Sub
        Public Overrides ReadOnly Property Message() As String
            Get
                Return m_message
            End Get
        End Property
    End Class

#End Region

#Region "EPW 36 Setup data checker "
    Public Class InvalidMinonexVersionException
        Inherits Exception
        Private m_message As String
        Sub New(ByVal strMessage As String)
            m_message = strMessage
        End Sub
        Public Overrides ReadOnly Property Message() As String
            Get
                Return m_message
            End Get
        End Property
    End Class
#End Region

End Class
