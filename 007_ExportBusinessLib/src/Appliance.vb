' Exports one hosted site's files, and the server's ODBC data sources that belong to no site, into
' an export folder tree. DataManager reads the site's data folder from the registry and builds
' upper-cased lists of folders and files to leave out. CopySiteData then copies the general file
' system first and each service's folders after it. A service's folders go into that service's own
' folder, or back into fsdata when the service is not enabled in the given table.
' ApplianceODBCExportHelper picks out DSNs that belong to no site, by Access database path prefix
' or by SQL last user, and writes them as XML built from template nodes. The exclusion lists and
' errorFileList must be filled in the constructor before any copy runs.
Option Explicit On

Imports System.Xml
Imports MetabaseConstants
Imports WindowsUtilityLib
Imports System.Text

''' <summary>
''' Copies one site's data into targetPath\Services\WebHosting_2.0.0. Folders excluded from the
''' general copy are placed by the per-service copy methods, using the enabled-service table passed
''' in.
''' </summary>
Public Class DataManager
    Inherits ServiceInfoBase
    Private m_SourcePath As String
    Private m_TargetPath As String
    ''' <summary>
    ''' Table of services passed to IsServiceEnabled. Each service copy method picks its
    ''' destination, or skips its copy, based on it.
    ''' </summary>
    Private m_Services As Hashtable
    ''' <summary>
    ''' Upper-cased full folder paths under the source path that the general file-system copy leaves
    ''' out, because the service methods copy them separately. It is also passed to the wwwroot and
    ''' MySQL copies.
    ''' </summary>
    Private m_ExcludeFolderList As ArrayList = New ArrayList()
    ''' <summary>
    ''' Upper-cased full paths of .ldf and .mdf files under mysql and of the site's custom error
    ''' files. It is passed to every copy call so these files are never copied as ordinary data.
    ''' </summary>
    Private m_ExcludeFileList As ArrayList = New ArrayList()
    Private m_domainname As String
    ''' <summary>
    ''' This holds the paths of custom error files inside the site path, as IIS names them. The
    ''' constructor fills it, and CopyWWWServiceData reads it.
    ''' </summary>
    Private errorFileList As ArrayList = New ArrayList

    ''' <summary>
    ''' The order matters: m_SourcePath must be read before the two Populate calls, because both
    ''' build paths from it. Filling errorFileList here means CopyWWWServiceData can run later
    ''' without querying IIS again.
    ''' </summary>
    Public Sub New(ByVal domainName As String, ByVal targetPath As String, ByVal services As Hashtable)
        MyBase.New(domainName, "DataManager", targetPath)
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_Ctor_Start, True)
        Dim regHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.LocalMachine)
        ' Every source path in this class is built from dataFullPath, read from the site's
        ' registry key.
        Me.m_SourcePath = regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\domains\" & domainName, "dataFullPath")
        ' For example, a targetPath of E:\export gives E:\export\Services\WebHosting_2.0.0. Every
        ' fsdata and service folder is created below it.
        Me.m_TargetPath = targetPath & "\Services\WebHosting_2.0.0"
        m_Services = services
        m_domainname = domainName
        ' Later methods write m_sourcePath and m_targetPath, which are these same fields, since
        ' Visual Basic names are case-insensitive.
        PopulateExcludeFolderList(domainName)
        PopulateExcludeFileList(domainName)
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_Ctor_End, True)
    End Sub

    Private Sub PopulateExcludeFolderList(ByVal domainName As String)
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_PopulateExcludeFolderList, True, , domainName)
        ' Each entry is the source path upper-cased plus a fixed suffix. A source path of
        ' d:\sites\a gives D:\SITES\A\INETPUB\FTPROOT.
        m_ExcludeFolderList.Add(m_SourcePath.ToUpper & "\INETPUB\FTPROOT")
        m_ExcludeFolderList.Add(m_SourcePath.ToUpper & "\INETPUB\FTPROOT\ANONYMOUS")
        m_ExcludeFolderList.Add(m_SourcePath.ToUpper & "\INETPUB\FTPROOT\HOME")
        m_ExcludeFolderList.Add(m_SourcePath.ToUpper & "\INETPUB\FTPROOT\LOG")
        m_ExcludeFolderList.Add(m_SourcePath.ToUpper & "\INETPUB\FTPROOT\WWWROOT")
        m_ExcludeFolderList.Add(m_SourcePath.ToUpper & "\INETPUB\WWWROOT")
        m_ExcludeFolderList.Add(m_SourcePath.ToUpper & "\VAR\ANALOG4.03")
        m_ExcludeFolderList.Add(m_SourcePath.ToUpper & "\VAR\USAGE\FTP")
        m_ExcludeFolderList.Add(m_SourcePath.ToUpper & "\VAR\USAGE\WEB")
        m_ExcludeFolderList.Add(m_SourcePath.ToUpper & "\MYSQL")
        m_ExcludeFolderList.Add(m_SourcePath.ToUpper & "\MAIL")
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_PopulateExcludeFolderList_End, True, , domainName)
    End Sub

    Private Sub PopulateExcludeFileList(ByVal domainName As String)
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_PopulateExcludeFileList, True)
        AddUnWantedSQLFilesToExcludeFileList()
        AddCustomErrorFilesToExcludeFileList(domainName)
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_PopulateExcludeFileList_End, True)
    End Sub

    Private Sub AddUnWantedSQLFilesToExcludeFileList()
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_AddUnWantedSQLFilesToExcludeFileList, True)
        Dim i As Integer
        Dim ldfFileList As New ArrayList
        ' Collects .ldf files found under the site's mysql folder into the local list. The same
        ' search is repeated below for .mdf.
        FileManager.GetFileListOfGivenExtension("ldf", m_SourcePath & "\mysql", ldfFileList)
        Dim ldfFiles As Array = ldfFileList.ToArray
        For i = 0 To ldfFiles.Length - 1
            m_ExcludeFileList.Add(ldfFiles(i).ToString.ToUpper)
        Next
        Dim mdfFileList As New ArrayList
        FileManager.GetFileListOfGivenExtension("mdf", m_SourcePath & "\mysql", mdfFileList)
        Dim mdfFiles As Array = mdfFileList.ToArray
        For i = 0 To mdfFiles.Length - 1
            m_ExcludeFileList.Add(mdfFiles(i).ToString.ToUpper)
        Next
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_AddUnWantedSQLFilesToExcludeFileList_End, True)
    End Sub

    Private Sub AddCustomErrorFilesToExcludeFileList(ByVal domainName As String)
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_AddCustomErrorFilesToExcludeFileList, True)

        Dim iisHelperInstance As New IISHelper(Utility.GetServerName(), domainName)
        Dim customErrorListFromRegistry As ArrayList = iisHelperInstance.GetCustomErrorFileList
        ' The IIS list may be Nothing, and in that case no custom error files are excluded or
        ' copied.
        If Not IsNothing(customErrorListFromRegistry) Then
            For i As Integer = 0 To customErrorListFromRegistry.Count - 1
                ' StartsWith is case-sensitive here, so only error files whose path begins with
                ' the source path in exactly the same casing are taken. Error files outside the
                ' site are neither excluded nor copied.
                If customErrorListFromRegistry(i).ToString.StartsWith(m_SourcePath) Then
                    ' The exclude list holds the upper-cased form, while errorFileList keeps the
                    ' original casing because CopyWWWServiceData opens those paths directly.
                    m_ExcludeFileList.Add(customErrorListFromRegistry(i).ToString.ToUpper)
                    errorFileList.Add(customErrorListFromRegistry(i).ToString)
                End If
            Next
        End If
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_AddCustomErrorFilesToExcludeFileList_End, True)
    End Sub

    ''' <summary>
    ''' Declared as a Function but returns no value. The general copy runs first, so that the later
    ''' service copies can add back folders it left out, such as ftproot, mysql and mail, into
    ''' fsdata.
    ''' </summary>
    Public Function CopySiteData()
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_CopySiteData, True, , m_domainname)
        CopyFSData()
        CopyWWWServiceData()
        CopyFTPData()
        CopyMySQLData()
        CopyMailData()
        CopyUrchinData()
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_CopySiteData_End, True, , m_domainname)
    End Function

    Private Sub CopyFSData()
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_CopyFSData, True)
        FolderManager.CreateFolder("fsdata", m_targetPath)
        ' Copies the whole site tree into fsdata, except the folders and files in the two
        ' exclusion lists.
        FolderManager.CopyFilesAndFolders(m_sourcePath, m_targetPath & "\fsdata", m_ExcludeFolderList, m_ExcludeFileList)
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_CopyFSData_End, True)
    End Sub
    Private Sub CopyWWWServiceData()
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_CopyWWWServiceData, True, , m_domainname)

        ' When the web service is not enabled, neither wwwroot nor the custom error files are
        ' exported by this method.
        If IsServiceEnabled(SiteExportManager.ServiceType.w3svc, m_Services) Then
            Dim i As Integer
            Dim errorFileName, errorFileNameWithOutPath As String
            ' Creates w3svc_2.0.0\wwwroot\CustomErrorFiles, which is the flat destination for
            ' every custom error file collected in the constructor.
            FolderManager.CreateFolder("CustomErrorFiles", m_targetPath & "\w3svc_2.0.0\wwwroot")
            For i = 0 To errorFileList.Count - 1
                errorFileName = CType(errorFileList.Item(i), String)

                ' Takes the text after the last backslash. D:\sites\a\errors\404.htm gives
                ' 404.htm, and a path with no backslash gives the whole string, since -1 + 1 is 0.
                ' Two error files with the same name would target the same destination file.
                errorFileNameWithOutPath = errorFileName.Substring(errorFileName.LastIndexOf("\") + 1)
                FileManager.CopyFile(CType(errorFileList(i), String), m_targetPath & "\w3svc_2.0.0\wwwroot\CustomErrorFiles\" & errorFileNameWithOutPath)
            Next
            ' Uses the same exclusion lists, which include the custom error files just copied
            ' above.
            FolderManager.CopyFolder(m_sourcePath & "\InetPub\wwwroot", m_targetPath & "\w3svc_2.0.0", m_ExcludeFolderList, m_ExcludeFileList)
        End If
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_CopyWWWServiceData_End, True, , m_domainname)
    End Sub

    Private Sub CopyFTPData()
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_CopyFTPData, True, m_domainname)
        ' The FTP logging calls pass the domain name in the third argument, unlike the other
        ' methods, which leave it empty and pass it fourth.
        If IsServiceEnabled(SiteExportManager.ServiceType.msftpsvc, m_Services) Then
            FolderManager.CreateFolder("Public", m_targetPath & "\msftpsvc_2.0.0")
            ' Passes Nothing for the folder list, so the FTPROOT subfolder entries that kept
            ' ftproot out of fsdata do not filter this copy; only the file exclusions apply.
            FolderManager.CopyFolder(m_sourcePath & "\InetPub\ftproot", m_targetPath & "\msftpsvc_2.0.0", Nothing, m_ExcludeFileList)
        Else
            ' With FTP disabled, ftproot is still exported, but into the file-system data,
            ' because CopyFSData excluded it. Its subfolders go with it.
            FolderManager.CopyFolder(m_sourcePath & "\InetPub\ftproot", m_targetPath & "\fsdata\InetPub", Nothing, m_ExcludeFileList)
        End If
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_CopyFTPData_End, True, m_domainname)
    End Sub

    Private Sub CopyUrchinData()
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_CopyUrchinData, True)
        ' Urchin usage data is exported only when the service is enabled, and there is no fsdata
        ' fallback here.
        If IsServiceEnabled(SiteExportManager.ServiceType.urchin, m_Services) Then
            FolderManager.CreateFolder(m_domainname, m_targetPath & "\urchin_2.0.0")
            FolderManager.CopyAllFilesInFolder(m_sourcePath & "\var\usage\Urchin", m_targetPath & "\urchin_2.0.0\" & m_domainname, m_ExcludeFileList)
        End If
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_CopyUrchinData_End, True)
    End Sub
    Private Sub CopyMySQLData()
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_CopyMySQLData, True, , m_domainname)


        ' In both branches the .ldf and .mdf files collected in the constructor stay excluded
        ' through m_ExcludeFileList.
        If IsServiceEnabled(SiteExportManager.ServiceType.mysql, m_Services) Then
            FolderManager.CreateFolder("mysql_data", m_targetPath & "\mysql_1.5.0")
            FolderManager.CopyFilesAndFolders(m_sourcePath & "\mysql\", m_targetPath & "\mysql_1.5.0\mysql_data", m_ExcludeFolderList, m_ExcludeFileList)
        Else
            ' With MySQL disabled, the mysql folder is exported as ordinary file-system data under
            ' fsdata.
            FolderManager.CopyFolder(m_sourcePath & "\mysql", m_targetPath & "\fsdata", Nothing, m_ExcludeFileList)
        End If
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_CopyMySQLData_End, True, , m_domainname)
    End Sub

    Private Function CopyMailData()
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_CopyMailData, True, , m_domainname)
        ' Mail follows the same rule as MySQL: its own service folder when enabled, otherwise
        ' fsdata.
        If IsServiceEnabled(SiteExportManager.ServiceType.winmail, m_Services) Then
            FolderManager.CreateFolder("\mail_1.5.0", m_targetPath)
            FolderManager.CopyFilesAndFolders(m_sourcePath & "\mail", m_targetPath & "\mail_1.5.0", Nothing, m_ExcludeFileList)
        Else
            FolderManager.CopyFolder(m_sourcePath & "\mail", m_targetPath & "\fsdata", Nothing, m_ExcludeFileList)
        End If
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_CopyMailData_End, True, , m_domainname)
    End Function
End Class

''' <summary>
''' Writes the server's non-site ODBC DSNs to one XML file. Each DSN becomes a node built from the
''' template node for its type.
''' </summary>
Public Class ApplianceODBCExportHelper
    Private m_rootPathForExport As String
    Private m_ToolPath As String
    ''' <summary>
    ''' The output file name. The template read from the tool path's XMLTemplates folder has the
    ''' same name.
    ''' </summary>
    Private Const m_odbcFileName As String = "ApplianceODBCDsn.xml"
    ''' <summary>
    ''' The output goes to RootPathForExport &amp; "\Appliance\ODBC\ApplianceODBCDsn.xml".
    ''' XmlDocument.Save needs that folder to exist already.
    ''' </summary>
    Private Const m_odbcPath As String = "\Appliance\ODBC"
    ''' <summary>
    ''' The member names must match both the "SQL" and "ACCESS" strings stored by
    ''' GetListOfApplianceDSNs and the Type text in the template, because the comparisons use
    ''' Enum.ToString.
    ''' </summary>
    Private Enum DSNType
        SQL = 0
        ACCESS = 1
    End Enum

    Public Sub New(ByVal RootPathForExport As String, ByVal toolPath As String)
        ServerExportManager.m_objExportLog.AddToLog(2682, True)
        m_rootPathForExport = RootPathForExport
        m_ToolPath = toolPath
        ServerExportManager.m_objExportLog.AddToLog(2684, True)
    End Sub

    Public Sub ExportApplianceDSNs()
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_ExportDSNs, True)

        ' The keys are DSN names and the values are the type strings. Hashtable order is not
        ' defined, so DSN order in the output need not follow registry order.
        Dim ApplianceDSNs As Hashtable = GetListOfApplianceDSNs()
        Dim enumerator As IDictionaryEnumerator = ApplianceDSNs.GetEnumerator
        Dim template_Access As XmlNode
        Dim template_SQL As XmlNode

        Dim nodeString As System.Text.StringBuilder


        Dim applianceOdbcXMLDoc As XmlDocument
        applianceOdbcXMLDoc = New XmlDocument

        ' The template file is loaded once for each type, and each call keeps the first ODBC node
        ' whose Type matches.
        template_SQL = GetDSNTemplateNode(m_ToolPath & "\XMLTemplates\ApplianceODBCDsn.xml", ApplianceODBCExportHelper.DSNType.SQL)
        template_Access = GetDSNTemplateNode(m_ToolPath & "\XMLTemplates\ApplianceODBCDsn.xml", ApplianceODBCExportHelper.DSNType.ACCESS)

        nodeString = New StringBuilder("")

        ' Creates an empty root element. The DSN nodes are added as one XML string after the loop,
        ' instead of one node at a time.
        applianceOdbcXMLDoc.InnerXml = "<ApplianceData></ApplianceData>"

        ' This local DSNType hides the enum's name, which is why the Case labels below qualify the
        ' enum with the class name.
        Dim dsnName, DSNType As String
        While enumerator.MoveNext
            dsnName = CType(enumerator.Key, String)
            DSNType = CType(enumerator.Value, String)
            ' A value that is neither "ACCESS" nor "SQL" matches no Case and is left out of the
            ' file.
            Select Case DSNType
                Case ApplianceODBCExportHelper.DSNType.ACCESS.ToString
                    nodeString.Append(AppendAccessDSNToODBCXML(dsnName, template_Access).OuterXml)
                Case ApplianceODBCExportHelper.DSNType.SQL.ToString
                    nodeString.Append(AppendSQLDSNToODBCXML(dsnName, template_SQL).OuterXml)
            End Select
        End While
        ' Setting InnerXml parses all the collected OuterXml strings at once, so they replace any
        ' content under ApplianceData.
        applianceOdbcXMLDoc.DocumentElement.InnerXml = nodeString.ToString
        applianceOdbcXMLDoc.Save(m_rootPathForExport & m_odbcPath & "\" & m_odbcFileName)
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_ExportDSNs_End, True)
    End Sub

    Private Function AppendAccessDSNToODBCXML(ByVal accessDSNName As String, ByVal AccessTemplateXMLNode As XmlNode) As XmlNode
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_AppendAccessDSNTOODBCXML, True)
        ' Builds the DSN's registry path as the ODBC root, a backslash and the DSN name. The
        ' Access and SQL readers here both use the ODBC root from AccessDSNData.
        Dim accessDSNData As New AccessDSNData(AccessDSNData.ODBC_REGISTRY_ROOTPATH & "\" & accessDSNName, Nothing)
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_AppendAccessDSNTOODBCXML_End, True)
        Return accessDSNData.CreateAccessDSNNode(AccessTemplateXMLNode)
    End Function

    Private Function AppendSQLDSNToODBCXML(ByVal sqlDSNName As String, ByVal SQLTemplateXMLNode As XmlNode) As XmlNode
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_AppendSQLDSNTOODBCXML, True)
        Dim sqlServerDSNData As New SQLServerDSNData(AccessDSNData.ODBC_REGISTRY_ROOTPATH & "\" & sqlDSNName)
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_AppendSQLDSNTOODBCXML_End, True)
        Return sqlServerDSNData.CreateSQLDSNNode(SQLTemplateXMLNode)
    End Function

    ''' <summary>
    ''' Loads the template, scans the root's ODBC children and returns the first whose Type child
    ''' text equals the enum name, for example "SQL". When none matches, the function returns
    ''' Nothing and the end log entry is not written.
    ''' </summary>
    Private Function GetDSNTemplateNode(ByVal xmlFilePath As String, ByVal DSNType As DSNType) As XmlNode
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_GetSQLDSNTemplate, True)
        Dim templateXmlDoc As XmlDocument = New XmlDocument()
        templateXmlDoc.Load(xmlFilePath)
        Dim node As XmlNode
        Dim nodeList As XmlNodeList = templateXmlDoc.DocumentElement.SelectNodes("ODBC")
        For Each node In nodeList
            If node.Item("Type").InnerText = DSNType.ToString Then
                ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_GetSQLDSNTemplate_End, True)
                Return node
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns the list of Appliance SQL / Access DSNs
    ''' SQL DSN would be those DSNs whose username does not belongs to the any of the site admin.
    ''' Access DSN are those DSNs whose MDB Path does not belongs to any of the site's data partition.
    ''' </summary>
    Private Function GetListOfApplianceDSNs() As Hashtable
        ' Hashtable.Add throws when a key is already present, so a name that appears as both an
        ' Access and a SQL DSN stops this method.
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_GetListOfApplianceDSNs, True)
        Dim hashApplianceDSNs As Hashtable = New Hashtable
        Dim listOfAccessDSNFromRegistry() As String = AccessDSNData.GETAccessDSNNameList
        Dim listOfSQLDSN() As String = SQLServerDSNData.GETSQLDSNNameList
        ' One prefix per registered domain, used to decide whether an Access database file lies
        ' inside some site.
        Dim listOfDataDomainPathForAllSites() As String = GetListOfDataDomainPathForAllSites()
        Dim i As Integer
        Dim dsnPath As String
        'List Access DSNs which do not belong to any site
        For i = 0 To listOfAccessDSNFromRegistry.Length - 1
            dsnPath = AccessDSNData.ODBC_REGISTRY_ROOTPATH & listOfAccessDSNFromRegistry(i)
            ' Here the DSN path joins the ODBC root and the name with no separator added.
            If Not IsDBQPathBelongsToSite(AccessDSNData.GetDBQPath(dsnPath), listOfDataDomainPathForAllSites) Then
                hashApplianceDSNs.Add(listOfAccessDSNFromRegistry(i), "ACCESS")
            End If
        Next
        Dim listOfSiteAdmins As ArrayList = GetListOfSiteAdmins()
        'List Sql DSNs whose Last User is not one of the site admin
        For i = 0 To listOfSQLDSN.Length - 1
            ' An SQL DSN counts as a site DSN when its last user matches a site's user, compared
            ' without regard to case. With no site admins, every SQL DSN is listed.
            If Not IsSQLDSNASiteDSN(listOfSQLDSN(i), listOfSiteAdmins) Then
                hashApplianceDSNs.Add(listOfSQLDSN(i), "SQL")
            End If
        Next
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_GetListOfApplianceDSNs_End, True)
        Return hashApplianceDSNs
    End Function

    Private Function GetListOfDataDomainPathForAllSites() As String()
        Dim registryHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.LocalMachine)
        Dim domainNameList As String() = registryHelper.GetListOfSubKeyNames("SOFTWARE\Minonex\WEBppliance\domains")
        ' Sized from the subkey count. No domains gives New String(-1) {}, an empty array, and
        ' then no Access DSN is treated as belonging to a site.
        Dim listOfDataDomainPath As String() = New String(domainNameList.Length - 1) {}
        Dim i As Integer
        Dim domainName As String
        For i = 0 To domainNameList.Length - 1
            domainName = domainNameList(i)
            ' Reads dataShortPath, whereas DataManager builds its paths from dataFullPath.
            listOfDataDomainPath(i) = registryHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\domains\" + domainName, "dataShortPath")
        Next
        Return listOfDataDomainPath
    End Function

    ''' <summary>
    ''' A plain, case-sensitive prefix test. A DBQ path of D:\SITES\A\db\x.mdb belongs to a site
    ''' with prefix D:\SITES\A, and returns False if no prefix matches.
    ''' </summary>
    Private Function IsDBQPathBelongsToSite(ByVal DBQPath As String, ByVal ListOfDataDomainPath() As String) As Boolean
        Dim i As Integer
        For i = 0 To ListOfDataDomainPath.Length - 1
            If DBQPath.StartsWith(ListOfDataDomainPath(i)) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The DSN's last user is read again for each admin in the list. The list is passed ByRef but
    ''' is only read here.
    ''' </summary>
    Private Function IsSQLDSNASiteDSN(ByVal sqlDSNName As String, ByRef siteAdminList As ArrayList) As Boolean
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_IsApplianceSQLDSNASiteDSN, True)
        Dim i As Integer
        For i = 0 To siteAdminList.Count - 1
            Dim completeDSNPath As String = AccessDSNData.ODBC_REGISTRY_ROOTPATH & sqlDSNName
            ' Both sides are upper-cased, so "WebAdmin" and "WEBADMIN" count as the same user.
            If SQLServerDSNData.GetLastUser(completeDSNPath).ToUpper = siteAdminList(i).ToUpper Then
                ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_IsApplianceSQLDSNASiteDSN_End, True)
                Return True
            End If
        Next
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_IsApplianceSQLDSNASiteDSN_End, True)
        Return False
    End Function

    ''' <summary>
    ''' Collects the user value of every domain subkey in subkey order, one entry per domain,
    ''' duplicates included.
    ''' </summary>
    Private Function GetListOfSiteAdmins() As ArrayList
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_GetListOfSiteAdmins, True)
        Dim siteAdminList As New ArrayList
        Dim domainNameList() As String
        Dim userName As String
        Dim i As Integer
        Dim registry As New RegistryHelper(RegistryHelper.BaseKeyReference.LocalMachine)
        domainNameList = registry.GetListOfSubKeyNames("SOFTWARE\Minonex\WEBppliance\domains")
        For i = 0 To domainNameList.Length - 1
            userName = registry.GetKeyValue("SOFTWARE\Minonex\WEBppliance\domains\" & domainNameList(i), "user")
            siteAdminList.Add(userName)
        Next
        ServerExportManager.m_objExportLog.AddToLog(LogResourceIDConstants.Log_Export_Appliance_GetListOfSiteAdmins_End, True)
        Return siteAdminList
    End Function
End Class
