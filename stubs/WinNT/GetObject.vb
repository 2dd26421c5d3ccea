' Stand-in for the Windows account sign-in through VB's GetObject("WinNT://<machine>/<user>,user"):
' binding a WinNT moniker needs COM and the Windows account database. Compiled into
' ImportBusinessLib, where this GetObject wins over Microsoft.VisualBasic's. A WinNT user path is
' looked up in the accounts file named by the environment setting MINONEX_ACCOUNTS
' (<accounts><account name="..." password="..."/></accounts>): an unknown user fails as GetObject
' does ("Cannot create ActiveX component."), and the user object's ChangePassword refuses a wrong
' old password with the COM error of a wrong network password. Every other call goes on to
' Interaction.GetObject.
Imports System.Runtime.InteropServices
Imports System.Xml

Friend Module WinNTAccounts

    Friend Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If PathName Is Nothing OrElse Not PathName.StartsWith("WinNT://", StringComparison.OrdinalIgnoreCase) Then
            Return Interaction.GetObject(PathName, [Class])
        End If
        ' WinNT://<machine>/<user>,user
        Dim userName As String = PathName.Substring(PathName.LastIndexOf("/") + 1).Split(","c)(0)
        Dim accounts As New XmlDocument()
        accounts.Load(Environment.GetEnvironmentVariable("MINONEX_ACCOUNTS"))
        For Each account As XmlElement In accounts.SelectNodes("accounts/account")
            If String.Equals(account.GetAttribute("name"), userName, StringComparison.OrdinalIgnoreCase) Then
                Return New WinNTUser(accounts, account)
            End If
        Next
        Throw New Exception("Cannot create ActiveX component.")
    End Function

End Module

' A user of the accounts file: ChangePassword checks the old password, SetInfo saves the new one.
Friend Class WinNTUser
    Private ReadOnly m_accounts As XmlDocument
    Private ReadOnly m_account As XmlElement
    Private m_newPassword As String

    Friend Sub New(ByVal accounts As XmlDocument, ByVal account As XmlElement)
        m_accounts = accounts
        m_account = account
    End Sub

    Public Sub ChangePassword(ByVal oldPassword As String, ByVal newPassword As String)
        If oldPassword <> m_account.GetAttribute("password") Then
            Throw New COMException("The specified network password is not correct.", -2147024810)
        End If
        m_newPassword = newPassword
    End Sub

    Public Sub SetInfo()
        If m_newPassword Is Nothing Then Return
        m_account.SetAttribute("password", m_newPassword)
        m_accounts.Save(Environment.GetEnvironmentVariable("MINONEX_ACCOUNTS"))
    End Sub
End Class
