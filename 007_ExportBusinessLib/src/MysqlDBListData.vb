' Exports one domain's MySQL database list as a single-element string array, written by the base
' class's XML writer. The stored value is whatever was passed as SiteAdmin to the constructor.
Imports WindowsUtilityLib

Public Class MysqlDBListData
    Inherits ServiceInfoBase

    Private m_DomainName As String
    Private m_DBList As String

    Public Sub New(ByVal domainName As String, ByVal siteRootFolder As String, ByVal SiteAdmin As String)
        MyBase.New(domainName, "MysqlDBListData", siteRootFolder)

        m_DomainName = domainName
        m_DBList = SiteAdmin
    End Sub

    Private Function GetMysqlProperties() As String()
        Dim str(0) As String
        str(0) = m_DBList
        Return str
    End Function

    Public Function WriteMysqlServiceData() As Object
        Call WriteClassDataToXMLFile(GetMysqlProperties())
    End Function
End Class
