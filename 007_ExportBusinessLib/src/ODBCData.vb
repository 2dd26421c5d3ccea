' Gathers a domain's ODBC data sources and writes their details to XML. The constructor fills two
' arrays: SQL Server DSNs whose last user equals the site admin, and Access DSNs whose DBQ path
' lies under the domain's dataShortPath value read from HKEY_LOCAL_MACHINE. GetODBCData turns each
' kept DSN into its data, SQL first and then Access, in one ArrayList, and WriteODBCData passes
' that list to WriteClassDataToXMLFile. The two shared GetActual functions apply the same filters
' but return only DSN names.
Imports WindowsUtilityLib

Public Class ODBCData
    Inherits ServiceInfoBase

    Private m_ObjSQLDSNList() As SQLServerDSNData
    Private m_ObjAccessDSNList() As AccessDSNData
    Private m_DomainName As String

    Public Sub New(ByVal domainName As String, ByVal siteRootFolder As String, ByVal siteAdmin As String)
        MyBase.New(domainName, "ODBCData", siteRootFolder)
        ServerExportManager.m_objExportLog.AddToLog(2540, True, Nothing, domainName, Nothing)
        ' Set before the Initialise calls, because their log entries and each AccessDSNData
        ' constructor read m_DomainName.
        m_DomainName = domainName

        Call InitialiseSQLDSNList(siteAdmin)
        Call InitialiseAccessDSNList(domainName)
        ServerExportManager.m_objExportLog.AddToLog(2542, True, Nothing, domainName, Nothing)
    End Sub

    Private Sub InitialiseSQLDSNList(ByVal siteAdmin As String)
        ServerExportManager.m_objExportLog.AddToLog(2544, True, Nothing, m_DomainName, Nothing)

        Dim uLoop, oLoop As Integer
        Dim tempDSNList() As String
        tempDSNList = SQLServerDSNData.GETSQLDSNNameList()
        ' Sized for the case where every DSN matches. uLoop counts matches and packs them at the
        ' front, then ReDim Preserve trims the unused tail. Example: 5 DSNs with matches at
        ' indexes 1 and 3 fill slots 0 and 1, and the array is cut to length 2. With no matches
        ' uLoop stays 0, and ReDim to -1 leaves an empty array, not Nothing.
        ReDim m_ObjSQLDSNList(tempDSNList.Length - 1)

        Dim dsnPath As String
        For oLoop = 0 To tempDSNList.Length - 1
            ' SQL Server DSN paths are built from the same registry root constant that
            ' AccessDSNData exposes.
            dsnPath = (AccessDSNData.ODBC_REGISTRY_ROOTPATH & tempDSNList(oLoop))
            If (SQLServerDSNData.GetLastUser(dsnPath) = siteAdmin) Then
                m_ObjSQLDSNList(uLoop) = New SQLServerDSNData(dsnPath)
                uLoop += 1
            End If
        Next
        ReDim Preserve m_ObjSQLDSNList(uLoop - 1)
        ServerExportManager.m_objExportLog.AddToLog(2546, True, Nothing, m_DomainName, Nothing)
    End Sub

    ''' <summary>
    ''' Uses the same filter as InitialiseSQLDSNList but returns names instead of SQLServerDSNData
    ''' objects. ODBCServiceData calls it to count and list DSNs.
    ''' </summary>
    Public Shared Function GetActualSQLDSNList(ByVal siteAdmin As String) As String()
        ServerExportManager.m_objExportLog.AddToLog(2548, True, Nothing, Nothing, Nothing)
        Dim uLoop, oLoop As Integer
        Dim strDSNList() As String
        Dim tempDSNList() As String
        tempDSNList = SQLServerDSNData.GETSQLDSNNameList()
        ReDim strDSNList(tempDSNList.Length - 1)

        Dim dsnPath As String
        For oLoop = 0 To tempDSNList.Length - 1
            dsnPath = (AccessDSNData.ODBC_REGISTRY_ROOTPATH & tempDSNList(oLoop))
            If (SQLServerDSNData.GetLastUser(dsnPath) = siteAdmin) Then
                strDSNList(uLoop) = tempDSNList(oLoop)
                uLoop += 1
            End If
        Next
        ReDim Preserve strDSNList(uLoop - 1)
        ServerExportManager.m_objExportLog.AddToLog(2550, True, Nothing, Nothing, Nothing)
        Return strDSNList
    End Function

    Public Shared Function GetActualAccessDSNList(ByVal domainName As String) As String()
        ServerExportManager.m_objExportLog.AddToLog(2552, True, Nothing, domainName, Nothing)
        Dim regHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        Dim uLoop, oLoop As Integer
        Dim strDSNList() As String
        Dim tempDSNList() As String
        tempDSNList = AccessDSNData.GETAccessDSNNameList()
        ReDim strDSNList(tempDSNList.Length - 1)

        Dim dsnPath As String
        For oLoop = 0 To tempDSNList.Length - 1
            dsnPath = (AccessDSNData.ODBC_REGISTRY_ROOTPATH & tempDSNList(oLoop))
            ' The match is a case-sensitive prefix test of the DBQ file path against the domain's
            ' dataShortPath registry value, which is read again for each DSN.
            If AccessDSNData.GetDBQPath(dsnPath).StartsWith(regHelper.GetKeyValue("Software\Minonex\WEBppliance\domains\" & domainName, "dataShortPath")) = True Then
                strDSNList(uLoop) = tempDSNList(oLoop)
                uLoop += 1
            End If
        Next
        ReDim Preserve strDSNList(uLoop - 1)
        ServerExportManager.m_objExportLog.AddToLog(2554, True, Nothing, domainName, Nothing)
        Return strDSNList
    End Function

    ''' <summary>
    ''' Must stay in step with GetActualAccessDSNList. ODBCServiceData counts DSNs through that
    ''' function, while this array supplies the exported details.
    ''' </summary>
    Private Sub InitialiseAccessDSNList(ByVal domainName As String)
        ServerExportManager.m_objExportLog.AddToLog(2556, True, Nothing, m_DomainName, Nothing)
        Dim regHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        Dim uLoop, oLoop As Integer
        Dim tempDSNList() As String
        tempDSNList = AccessDSNData.GETAccessDSNNameList()
        ReDim m_ObjAccessDSNList(tempDSNList.Length - 1)

        Dim dsnPath As String
        For oLoop = 0 To tempDSNList.Length - 1
            dsnPath = (AccessDSNData.ODBC_REGISTRY_ROOTPATH & tempDSNList(oLoop))
            If AccessDSNData.GetDBQPath(dsnPath).StartsWith(regHelper.GetKeyValue("Software\Minonex\WEBppliance\domains\" & domainName, "dataShortPath")) = True Then
                m_ObjAccessDSNList(uLoop) = New AccessDSNData(dsnPath, m_DomainName)
                uLoop += 1
            End If
        Next
        ReDim Preserve m_ObjAccessDSNList(uLoop - 1)
        ServerExportManager.m_objExportLog.AddToLog(2558, True, Nothing, m_DomainName, Nothing)
    End Sub

    ''' <summary>
    ''' SQL entries are added before Access entries in a single list. Each element is whatever the
    ''' DSN object's Get...Data method returns.
    ''' </summary>
    Private Function GetODBCData() As ArrayList
        ServerExportManager.m_objExportLog.AddToLog(2560, True, Nothing, m_DomainName, Nothing)
        Dim arrayReturnedValues As New ArrayList()
        Dim iloopCount As Integer
        For iloopCount = 0 To m_ObjSQLDSNList.Length - 1
            arrayReturnedValues.Add(m_ObjSQLDSNList(iloopCount).GetSQLDSNData())
        Next
        For iloopCount = 0 To m_ObjAccessDSNList.Length - 1
            arrayReturnedValues.Add(m_ObjAccessDSNList(iloopCount).GetAccessDSNData())
        Next
        ServerExportManager.m_objExportLog.AddToLog(2562, True, Nothing, m_DomainName, Nothing)
        Return arrayReturnedValues
    End Function

    Public Function WriteODBCData() As Object

        ServerExportManager.m_objExportLog.AddToLog(2564, True, Nothing, m_DomainName, Nothing)
        Call WriteClassDataToXMLFile(GetODBCData)
        ServerExportManager.m_objExportLog.AddToLog(2566, True, Nothing, m_DomainName, Nothing)
    End Function
End Class 'ODBCData
