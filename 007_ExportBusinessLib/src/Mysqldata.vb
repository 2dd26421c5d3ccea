' Writes four fixed MySQL entries for a domain to XML through the base class. They are the current
' and total database counts, the database list taken from the SiteAdmin argument, and an empty
' tools value.
Imports WindowsUtilityLib

Public Class Mysqldata
    Inherits ServiceInfoBase

    Private m_DomainName As String
    Private m_DBcount As String
    Private m_CurrentDBcount As String
    Private m_DBList As String

    Public Sub New(ByVal SiteAdmin As String, ByVal domainName As String, ByVal siteRootFolder As String)
        MyBase.New(domainName, "MySQLData", siteRootFolder)

        m_DomainName = domainName
        ' The Integer 1 is converted to the string "1" because these fields are Strings, so both
        ' counts are always exported as "1".
        m_DBcount = 1
        m_CurrentDBcount = 1
        m_DBList = SiteAdmin
    End Sub

    Private Function GetMysqlProperties() As DictionaryEntry()
        Dim str(3) As DictionaryEntry
        str(0) = New DictionaryEntry("CurrentDatabaseCount", m_CurrentDBcount)
        str(1) = New DictionaryEntry("DatabaseList", m_DBList)
        str(2) = New DictionaryEntry("TotalDatabaseCount", m_DBcount)
        str(3) = New DictionaryEntry("DatabaseTools", "")
        Return str
    End Function

    Public Function WriteMysqlServiceData() As Object

        Call WriteClassDataToXMLFile(GetMysqlProperties())

    End Function
End Class
