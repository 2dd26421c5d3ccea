' Produces a domain's ODBC summary: DSN counts and a combined name list, written to XML as seven
' key/value pairs. The constructor loads previously stored totals through
' GetPropertyValueCollectionForClass, then asks ODBCData's shared functions for the DSNs that
' currently belong to the site admin and domain. It builds the list string and raises each total
' to at least the current count. WriteODBCServiceData then passes the pairs from
' GetODBCServiceData to the base writer.
Imports WindowsUtilityLib

Public Class ODBCServiceData
    Inherits ServiceInfoBase

    Private m_TotalAccessDSNCount As Integer
    Private m_DSNList As String
    Private m_CurrentSQLDSNCount As Integer
    Private m_TotalSQLDSNCount As Integer
    Private m_CurrentAccessDSNCount As Integer
    Private m_DomainName As String

#Region "Properties"
    Public Property TotalAccessDSNCount() As Integer
        Get
            Return (m_TotalAccessDSNCount)
        End Get
        Set(ByVal Value As Integer)
            m_TotalAccessDSNCount = Value
        End Set
    End Property

    Public Property DSNList() As String
        Get
            Return (m_DSNList)
        End Get
        Set(ByVal Value As String)
            m_DSNList = Value
        End Set
    End Property

    Public Property CurrentSQLDSNCount() As Integer
        Get
            Return (m_CurrentSQLDSNCount)
        End Get
        Set(ByVal Value As Integer)
            m_CurrentSQLDSNCount = Value
        End Set
    End Property

    Public Property TotalSQLDSNCount() As Integer
        Get
            Return (m_TotalSQLDSNCount)
        End Get
        Set(ByVal Value As Integer)
            m_TotalSQLDSNCount = Value
        End Set
    End Property

    Public Property CurrentAccessDSNCount() As Integer
        Get
            Return (m_CurrentAccessDSNCount)
        End Get
        Set(ByVal Value As Integer)
            m_CurrentAccessDSNCount = Value
        End Set
    End Property

    Private m_TotalMyODBCDSNCount As String
    Private m_CurrentMyODBCDSNCount As String
#End Region

    Public Sub New(ByVal domainName As String, ByVal siteAdmin As String, ByVal siteNewFolder As String)
        MyBase.New(domainName, "ODBCServiceData", siteNewFolder)
        ServerExportManager.m_objExportLog.AddToLog(2386, True, Nothing, domainName, Nothing)

        ' Totals start from the values held for this class. The checks below can only raise them,
        ' so a stored total larger than current usage is exported unchanged.
        Dim hashTempData As Hashtable = GetPropertyValueCollectionForClass()
        m_TotalAccessDSNCount = hashTempData("TotalAccessDSNCount")
        m_TotalSQLDSNCount = hashTempData("TotalSQLDSNCount")

        ' The Integer 0 becomes the string "0" in these String fields. No MyODBC DSNs are looked
        ' up, so both counts are exported as "0".
        m_TotalMyODBCDSNCount = 0
        m_CurrentMyODBCDSNCount = 0

        Dim actualSqlDSNList() As String
        Dim actualAccessDSNList() As String

        actualSqlDSNList = ODBCData.GetActualSQLDSNList(siteAdmin)
        actualAccessDSNList = ODBCData.GetActualAccessDSNList(domainName)

        ' Assigned before InitialiseDSNList because its log entries use m_DomainName. The two
        ' GetActual calls above take the domain as an argument instead.
        m_DomainName = domainName
        Call InitialiseDSNList(actualSqlDSNList, actualAccessDSNList)

        ' A Nothing list counts as zero. The shared ODBCData functions return an array even when
        ' nothing matches, and an empty array also gives 0 through Length.
        If IsNothing(actualSqlDSNList) Then
            m_CurrentSQLDSNCount = 0
        Else
            m_CurrentSQLDSNCount = actualSqlDSNList.Length
        End If

        ' Example: a stored TotalSQLDSNCount of 2 with 3 matching DSNs gives a total of 3, while a
        ' stored 5 with 3 matching keeps 5.
        If m_TotalSQLDSNCount < m_CurrentSQLDSNCount Then
            m_TotalSQLDSNCount = m_CurrentSQLDSNCount
        End If

        If (IsNothing(actualAccessDSNList)) Then
            m_CurrentAccessDSNCount = 0
        Else
            m_CurrentAccessDSNCount = actualAccessDSNList.Length
        End If

        If m_TotalAccessDSNCount < m_CurrentAccessDSNCount Then
            m_TotalAccessDSNCount = m_CurrentAccessDSNCount
        End If

        ServerExportManager.m_objExportLog.AddToLog(2388, True, Nothing, domainName, Nothing)
    End Sub

    ''' <summary>
    ''' Builds m_DSNList as name:kind pairs joined by commas, with SQL names first. Example: SQL [a,
    ''' b] and Access [c] append "a:sql,b:sql,c:access,", and dropping the last character gives
    ''' "a:sql,b:sql,c:access". With no names the list is the empty string.
    ''' </summary>
    Private Sub InitialiseDSNList(ByVal p_SQLDSNNamesList() As String, ByVal p_AccessDSNNamesList() As String)
        ServerExportManager.m_objExportLog.AddToLog(2390, True, Nothing, m_DomainName, Nothing)
        Dim str As New System.Text.StringBuilder("")
        Dim iLoop As Integer

        If Not (IsNothing(p_SQLDSNNamesList)) Then
            For iLoop = 0 To p_SQLDSNNamesList.Length - 1
                str.Append(p_SQLDSNNamesList(iLoop) & ":sql,")
            Next
        End If

        If Not (IsNothing(p_AccessDSNNamesList)) Then
            For iLoop = 0 To p_AccessDSNNamesList.Length - 1
                str.Append(p_AccessDSNNamesList(iLoop) & ":access,")
            Next
        End If

        ' The non-empty check protects Substring, which would receive a length of -1 for an empty
        ' builder.
        If (str.ToString <> "") Then
            m_DSNList = str.ToString.Substring(0, str.ToString.Length - 1)
        Else
            m_DSNList = ""
        End If

        ServerExportManager.m_objExportLog.AddToLog(2392, True, Nothing, m_DomainName, Nothing)
    End Sub

    ''' <summary>
    ''' Keys are fixed strings in a fixed order. The counts are written as Integers, except the two
    ''' MyODBC counts, which are Strings.
    ''' </summary>
    Private Function GetODBCServiceData() As DictionaryEntry()
        ServerExportManager.m_objExportLog.AddToLog(2394, True, Nothing, m_DomainName, Nothing)

        Dim arrayReturnedValues(6) As DictionaryEntry

        arrayReturnedValues(0) = New DictionaryEntry("TotalAccessDSNCount", m_TotalAccessDSNCount)
        arrayReturnedValues(1) = New DictionaryEntry("DSNList", m_DSNList)
        arrayReturnedValues(2) = New DictionaryEntry("CurrentSQLDSNCount", m_CurrentSQLDSNCount)
        arrayReturnedValues(3) = New DictionaryEntry("TotalSQLDSNCount", m_TotalSQLDSNCount)
        arrayReturnedValues(4) = New DictionaryEntry("CurrentAccessDSNCount", m_CurrentAccessDSNCount)
        arrayReturnedValues(5) = New DictionaryEntry("TotalMyODBCDSNCount", m_TotalMyODBCDSNCount)
        arrayReturnedValues(6) = New DictionaryEntry("CurrentMyODBCDSNCount", m_CurrentMyODBCDSNCount)
        ServerExportManager.m_objExportLog.AddToLog(2396, True, Nothing, m_DomainName, Nothing)
        Return (arrayReturnedValues)
    End Function

    Public Function WriteODBCServiceData() As Object

        ServerExportManager.m_objExportLog.AddToLog(2398, True, Nothing, m_DomainName, Nothing)

        Call WriteClassDataToXMLFile(GetODBCServiceData)

        ServerExportManager.m_objExportLog.AddToLog(2400, True, Nothing, m_DomainName, Nothing)
    End Function
End Class 'ODBCServiceData
