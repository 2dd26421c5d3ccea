' Nested exception that RegistryHelper throws when a path cannot be opened; Message returns the
' constructor's text.
Option Strict On

Imports System

Public Class RegistryHelperExceptions
  Public Class RegistryKeyNotFound
    Inherits Exception
    Private m_message As String
    Public Sub New(ByVal strMessage As String)
      m_message = strMessage
    End Sub


    Public Overrides ReadOnly Property Message() As String
      Get
        Return m_message
      End Get
    End Property

  End Class
End Class
