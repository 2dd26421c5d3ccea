''' <summary>
''' Groups three exception types for the export command-line path, each storing the text given to
''' its constructor and returning it from an overridden Message while the base Exception gets no
''' message. ExportCLIHelper throws InvalidXMLStructureException when the input XML fails to load or
''' has the wrong shape, NoSitesPresentForExportException when a selected-sites export matches no
''' known site, and ExitProcessException when the user declines to overwrite, which Export catches
''' and prints.
''' </summary>
Public Class CLIExceptions
    Public Class InvalidXMLStructureException
        Inherits Exception

        Private m_message As String

        Public Sub New(ByVal strMessage As String)
            MyBase.New()
            m_message = strMessage
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                Return m_message
            End Get
        End Property

    End Class

    Public Class NoSitesPresentForExportException
        Inherits Exception

        Private m_message As String

        Public Sub New(ByVal strMessage As String)
            MyBase.New()
            m_message = strMessage
        End Sub


        Public Overrides ReadOnly Property Message() As String
            Get
                Return m_message
            End Get
        End Property

    End Class


    Public Class ExitProcessException
        Inherits Exception

        Private m_message As String

        Public Sub New(ByVal strMessage As String)
            MyBase.New()
            m_message = strMessage
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                Return m_message
            End Get
        End Property

    End Class

End Class
