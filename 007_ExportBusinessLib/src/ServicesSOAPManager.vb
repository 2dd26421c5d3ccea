Imports System.IO
Imports System.Xml

''' <summary>
''' Writes the per-service XML for one domain into its own export folder. Each service is either
''' written out or dropped from the template, depending on the status table or, for mail, the
''' registry.
''' </summary>
Public Class ServicesSOAPManager

    ''' <summary>
    ''' Used as the folder name under the export root, as the registry key segment for mail, and
    ''' as the domain for most log entries.
    ''' </summary>
    Private m_DomainName As String
    ''' <summary>
    ''' Every enable check except mail reads this table through
    ''' ServiceInfoBase.IsServiceEnabled, so it must hold an entry for each ServiceType tested
    ''' below.
    ''' </summary>
    Private m_ServiceStatus As Hashtable
    ''' <summary>
    ''' Already includes the domain folder, so writers must not append the domain again.
    ''' </summary>
    Private m_SiteExportPath As String
    Private m_SiteAdmin As String

    '''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : New
    'Inputs   : domain name, site admin, hashtable for service status and path for the export location
    'Outputs  : None
    'Purpose  : Instantiate a ServicesSOAPManager Object
    ' Constructor
    ''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New(ByVal domainName As String, ByVal siteAdmin As String, ByVal serviceStatus As Hashtable, ByVal siteExportPath As String)
        ' All four values are stored once here and shared by every writer created afterwards;
        ' nothing reassigns them later.
        m_DomainName = domainName
        m_SiteAdmin = siteAdmin
        m_ServiceStatus = serviceStatus
        ' For a root of C:\Export and a domain of example.com this gives
        ' C:\Export\example.com. The root is expected without a trailing backslash, or the
        ' separator doubles.
        m_SiteExportPath = siteExportPath & "\" & domainName
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateWebHostingInfoXML()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : Call deifferent functions to create different
    '           xml files for the non service classes.
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub CreateWebHostingInfoXML()
        ' Add In Web Hostting Data
        ServerExportManager.m_objExportLog.AddToLog(2182, True, Nothing, m_DomainName, Nothing)

        ' The web hosting data is written for every site, before any service step. The steps
        ' after it run one by one in this order. An exception from any writer ends the
        ' sequence, so the later services and the closing log entry 2184 are skipped.
        Dim webHostingDataObj As New WebHostingData(m_DomainName, m_SiteExportPath)
        webHostingDataObj.WriteWebHostingData()
        ' Create DNS XML
        CreateDNSServiceData()
        ' Create WWW XML
        CreateWWWServiceData()
        ' Create ftp XML
        CreateFTPServiceData()

        ' Create PHP XML
        CreatePHPServiceData()

        'create front page xml
        CreateFrontPageServiceData()

        'create odbc xml
        CreateODBCServiceData()

        'Create file(s) manager Xml
        CreateFileManager()

        'Create perl data
        CreatePerlData()

        'Create mysql data
        CreateMySQLData()

        'Create Urchin Xml
        CreateUrchinData()

        'create mail data
        CreateMailData()

        ' Add In Web Hostting Data
        ServerExportManager.m_objExportLog.AddToLog(2184, True, Nothing, m_DomainName, Nothing)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateWWWServiceData()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : create www service xml
    '''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CreateWWWServiceData()

        ' Add In WWW Service
        ServerExportManager.m_objExportLog.AddToLog(2186, True, Nothing, m_DomainName, Nothing)

        ' Create WWW XML
        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.w3svc, m_ServiceStatus) Then
            ' When the service is enabled its data is written; otherwise its template section
            ' is removed. Either way, the template only keeps services that actually have
            ' data.
            Dim wwwServiceDataObj As New WWWServiceData(m_DomainName, m_SiteExportPath)
            wwwServiceDataObj.WriteWWWServiceData()
        Else
            ' The string becomes the className of ServiceInfoBase. Changing it changes which
            ' template entry is removed.
            RemoveServiceFromTemplate("WWWServiceData")
        End If

        ' Add In WWW Service
        ServerExportManager.m_objExportLog.AddToLog(2188, True, Nothing, m_DomainName, Nothing)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateFTPServiceData()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : create FTP service xml
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CreateFTPServiceData()

        ' Add In FTP Service
        ServerExportManager.m_objExportLog.AddToLog(2190, True, Nothing, m_DomainName, Nothing)

        ' Create FTP XML
        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.msftpsvc, m_ServiceStatus) Then
            Dim ftpServiceDataObj As New FTPServiceData(m_DomainName, m_SiteExportPath)
            ftpServiceDataObj.WriteFTPServiceData()
        Else
            RemoveServiceFromTemplate("FTPServiceData")
        End If
        ' Add In FTP Service
        ServerExportManager.m_objExportLog.AddToLog(2192, True, Nothing, m_DomainName, Nothing)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateDNSServiceData()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : create DNS service xml
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CreateDNSServiceData()

        ' Add In DNS Service
        ServerExportManager.m_objExportLog.AddToLog(2194, True, Nothing, m_DomainName, Nothing)

        ' DNS is gated by the winbind service type. CreateDNSXML makes the same check, so the
        ' zone list is written exactly when this service data is.
        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.winbind, m_ServiceStatus) Then
            Dim dnsSiteDataObj As New DNSSiteData(m_DomainName, m_SiteExportPath)
            dnsSiteDataObj.WriteDNSServiceData()
        Else
            RemoveServiceFromTemplate("DNSSiteData")
        End If

        ' Add In DNS Service
        ServerExportManager.m_objExportLog.AddToLog(2196, True, Nothing, m_DomainName, Nothing)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateFrontPageServiceData()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : create front page service xml
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CreateFrontPageServiceData()

        ' Add In Front Page Service
        ServerExportManager.m_objExportLog.AddToLog(2198, True, Nothing, m_DomainName, Nothing)

        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.frontpage, m_ServiceStatus) Then
            Dim frontPageDataObj As New FrontPageServiceData(m_DomainName, m_SiteExportPath)
            frontPageDataObj.WriteFrontPageServiceData()
        Else
            RemoveServiceFromTemplate("FrontPageServiceData")
        End If

        ' Add In Front Page Service
        ServerExportManager.m_objExportLog.AddToLog(2200, True, Nothing, m_DomainName, Nothing)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateODBCServiceData()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : create ODBC service data xml
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CreateODBCServiceData()

        ' Add In ODBC Service
        ServerExportManager.m_objExportLog.AddToLog(2202, True, Nothing, m_DomainName, Nothing)

        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.odbc, m_ServiceStatus) Then
            ' The argument order here is domain, admin, path. ODBCData below takes domain,
            ' path, admin. All three are strings, so swapping them still compiles but writes
            ' wrong values.
            Dim odbcDataObj As New ODBCServiceData(m_DomainName, m_SiteAdmin, m_SiteExportPath)
            odbcDataObj.WriteODBCServiceData()
        Else
            RemoveServiceFromTemplate("ODBCServiceData")
        End If

        ' Add In ODBC Service
        ServerExportManager.m_objExportLog.AddToLog(2204, True, Nothing, m_DomainName, Nothing)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateMySQLData()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : create mysql data xml
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CreateMySQLData()

        ' Add In MySQL Service
        ServerExportManager.m_objExportLog.AddToLog(2206, True, Nothing, m_DomainName, Nothing)

        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.mysql, m_ServiceStatus) Then
            ' Mysqldata takes the site admin first, unlike the other writers, which take the
            ' domain first.
            Dim mysqlDataObj As New Mysqldata(m_SiteAdmin, m_DomainName, m_SiteExportPath)
            mysqlDataObj.WriteMysqlServiceData()
        Else
            RemoveServiceFromTemplate("MySQLData")
        End If

        ' Add In MySQL Service
        ServerExportManager.m_objExportLog.AddToLog(2208, True, Nothing, m_DomainName, Nothing)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreatePerlData()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : create perl data xml
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CreatePerlData()

        ' Add In Perl Data Service
        ServerExportManager.m_objExportLog.AddToLog(2210, True, Nothing, m_DomainName, Nothing)

        ' Perl only ever has its section removed. Nothing is written for it here when it is
        ' enabled, so its template section stays unchanged.
        If Not ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.perl, m_ServiceStatus) Then
            RemoveServiceFromTemplate("PerlData")
        End If

        ' Add In Perl Data Service
        ServerExportManager.m_objExportLog.AddToLog(2212, True, Nothing, m_DomainName, Nothing)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateFileManager()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : create file manager data xml
    '''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CreateFileManager()

        ' Add In filemanager Data
        ServerExportManager.m_objExportLog.AddToLog(2214, True, Nothing, Nothing, Nothing)

        ' As with Perl, an enabled file manager leaves the template untouched. Its log entries
        ' carry no domain name.
        If Not ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.winfiles, m_ServiceStatus) Then
            RemoveServiceFromTemplate("FileManager")
        End If

        ' Add In filemanager Data
        ServerExportManager.m_objExportLog.AddToLog(2216, True, Nothing, Nothing, Nothing)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateUrchinData()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : create urchin data xml
    '''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CreateUrchinData()

        ' Add In Urchin Data
        ServerExportManager.m_objExportLog.AddToLog(4327, True, Nothing, Nothing, Nothing)

        ' Urchin follows the same remove-only rule and logs without a domain.
        If Not ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.urchin, m_ServiceStatus) Then
            RemoveServiceFromTemplate("Urchin")
        End If

        ' Add In Urchin Data
        ServerExportManager.m_objExportLog.AddToLog(4328, True, Nothing, Nothing, Nothing)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateMailData()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : create Mail data xml
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function CheckIfMailProvisionedForSite() As Boolean
        ' Mail status is read from the registry for this domain, not from the status table
        ' passed to the constructor.
        Dim regHelper As New WindowsUtilityLib.RegistryHelper(WindowsUtilityLib.RegistryHelper.BaseKeyReference.minonexBaseKeyRef)
        ServerExportManager.m_objExportLog.AddToLog(2836, True, Nothing, Nothing, Nothing)
        ' For example.com the key is
        ' SOFTWARE\Minonex\WEBppliance\domains\example.com\services\winmail with value name
        ' winmail. CBool needs a value that converts to Boolean, such as True/False or a
        ' number where nonzero means True. Anything else raises InvalidCastException and stops
        ' the export.
        Return CBool(regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\domains\" & m_DomainName & "\services\winmail", _
                                           "winmail"))
    End Function
    Private Sub CreateMailData()

        ' Add In Mail Data
        ServerExportManager.m_objExportLog.AddToLog(4341, True, Nothing, Nothing, Nothing)

        ' A provisioned mailbox only keeps its template section. No mail data is written in
        ' this method.
        If Not CheckIfMailProvisionedForSite() Then
            RemoveServiceFromTemplate("Mail")
        End If

        ' Add In mail Data
        ServerExportManager.m_objExportLog.AddToLog(4343, True, Nothing, Nothing, Nothing)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreatePHPServiceData()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : Create PHP xml
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CreatePHPServiceData()

        ' Add In PHP
        ServerExportManager.m_objExportLog.AddToLog(2218, True, _
                                                    Nothing, m_DomainName, Nothing)

        ' Same pattern as the other services: write when enabled, remove from the template
        ' when not.
        If (ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.php, m_ServiceStatus)) Then
            Dim phpDataObj As New PHPServiceData(m_DomainName, m_SiteExportPath)
            phpDataObj.WritePHPServiceData()
        Else
            RemoveServiceFromTemplate("PHPServiceData")
        End If

        ' Add In php
        ServerExportManager.m_objExportLog.AddToLog(2220, True, _
                                                    Nothing, m_DomainName, Nothing)
    End Sub

    ''' <summary>
    ''' A new ServiceInfoBase is built for each removal, and entries 2222 and 2224 bracket it.
    ''' If the removal throws, 2224 is not logged.
    ''' </summary>
    Private Sub RemoveServiceFromTemplate(ByVal className As String)
        ServerExportManager.m_objExportLog.AddToLog(2222, True, Nothing, m_DomainName, Nothing)
        Dim serviceTempObj As New ServiceInfoBase(m_DomainName, className, m_SiteExportPath)
        serviceTempObj.RemoveServiceXMLFromTemplate()
        ServerExportManager.m_objExportLog.AddToLog(2224, True, Nothing, m_DomainName, Nothing)
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateServiceXMLs()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : Create xml for different service 
    '''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub CreateServiceXMLs()

        ' These list files are written only for enabled services. A disabled service produces
        ' no file here and no template change; removal is handled in CreateWebHostingInfoXML.
        ServerExportManager.m_objExportLog.AddToLog(2226, True, Nothing, m_DomainName, Nothing)

        ' Create ODBCList XMl
        CreateODBCXMLFile()

        'Create Mysql database List file
        CreateMysqlDBListXMLFile()

        ' Create DNS List XML
        CreateDNSXML()

        ' Create FTP Log Setting XML
        CreateFTPLogSettingsXMLFile()

        ' Create FTP Virtual Directory List XMl
        CreateFTPVirtualDirectoryXMLFile()

        ' Create WWW Virtual Directory List XMl
        CreateWWWVirtualDirectoryXMLFile()

        ' Create WWW MIME Type List XML.
        CreateWWWMTListXMLFile()

        ' Create WWW Site Document List XML.
        CreateWWWSDListXMLFile()

        ' Create WWW Default Document List XML.
        CreateWWWDAListXMLFile()

        ' Create WWW Parent Document List XMl.
        CreateWWWPDListXMLFile()

        ' Create WWW Log Setting Information.
        CreateWWWLogSettingsFile()

        ServerExportManager.m_objExportLog.AddToLog(2228, True, Nothing, m_DomainName, Nothing)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateDNSXML()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : Create zonelist XML file
    '''''''''''''''''''''''''''''''''''''''''''''''
    Private Function CreateDNSXML()

        ' Dns List XML
        ServerExportManager.m_objExportLog.AddToLog(2230, True, Nothing, m_DomainName, Nothing)

        ' Uses the same winbind check as CreateDNSServiceData, so both DNS outputs appear
        ' together or not at all.
        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.winbind, m_ServiceStatus) Then
            Dim dnsListXmlObj As New ZoneListData(m_DomainName, m_SiteExportPath)
            dnsListXmlObj.WriteZoneListData()
        End If

        ' Dns List XML
        ServerExportManager.m_objExportLog.AddToLog(2232, True, Nothing, m_DomainName, Nothing)
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateODBCXMLFile()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : Create XML file for ODBC Data
    '''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CreateODBCXMLFile()

        ' Add In ODBC Data
        ServerExportManager.m_objExportLog.AddToLog(2234, True, Nothing, m_DomainName, Nothing)

        ' Gated by the same odbc check as CreateODBCServiceData, so the list and the service
        ' data stay in step.
        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.odbc, m_ServiceStatus) Then
            Dim odbcDataObj As New ODBCData(m_DomainName, m_SiteExportPath, m_SiteAdmin)
            odbcDataObj.WriteODBCData()
        End If

        ' Add In ODBC Data
        ServerExportManager.m_objExportLog.AddToLog(2236, True, Nothing, m_DomainName, Nothing)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateMysqlDBListXMLFile()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : Create XML file for mysql database mappning info
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CreateMysqlDBListXMLFile()
        ' This step writes no log entries, unlike the other list steps. A failure here is
        ' therefore logged only by whatever catches the exception.
        If (ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.mysql, m_ServiceStatus)) Then
            Dim mysqlDBListObj As New MysqlDBListData(m_DomainName, m_SiteExportPath, m_SiteAdmin)
            mysqlDBListObj.WriteMysqlServiceData()
        End If
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateFTPLogSettingsXMLFile()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : Create XML file for ftp log settings
    '''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CreateFTPLogSettingsXMLFile()

        ' Add In FTP Log Settings
        ServerExportManager.m_objExportLog.AddToLog(2238, True, Nothing, m_DomainName, Nothing)


        ' The FTP log settings and the FTP virtual directory list both depend on msftpsvc
        ' alone.
        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.msftpsvc, m_ServiceStatus) Then
            Dim ftpLogSettingObj As New FTPLogSettingsData(m_DomainName, m_SiteExportPath)
            ftpLogSettingObj.WriteFTPLogData()
        End If

        ' log FTP Log Settings
        ServerExportManager.m_objExportLog.AddToLog(2240, True, Nothing, m_DomainName, Nothing)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateFTPVirtualDirectoryXMLFile()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : Create XML file for the FTPVD data
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function CreateFTPVirtualDirectoryXMLFile()

        ' Add In VD
        ServerExportManager.m_objExportLog.AddToLog(2242, True, Nothing, m_DomainName, Nothing)

        ' Nothing is written when FTP is disabled, so no empty list file is left for it.
        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.msftpsvc, m_ServiceStatus) Then
            Dim ftpVdListXmlObj As New FTPVDListData(m_DomainName, m_SiteExportPath)
            ftpVdListXmlObj.WriteVDListData()
        End If

        ' Add In VD
        ServerExportManager.m_objExportLog.AddToLog(2244, True, Nothing, m_DomainName, Nothing)
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateWWWVirtualDirectoryXMLFile()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : Create XML file for the WWWVD data
    ''''''''''''''''''''''''''''''''''''''''''
    Private Function CreateWWWVirtualDirectoryXMLFile()

        ' Create WWW Virtual Directory List XML File 
        ServerExportManager.m_objExportLog.AddToLog(2246, True, Nothing, m_DomainName, Nothing)

        ' Written only when w3svc is enabled, matching CreateWWWServiceData.
        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.w3svc, m_ServiceStatus) Then
            Dim wwwVdListXmlObj As New WWWVDListData(m_DomainName, m_SiteExportPath)
            wwwVdListXmlObj.WriteVDListData()
        End If

        ' Create WWW Virtual Directory List XML File 
        ServerExportManager.m_objExportLog.AddToLog(2248, True, Nothing, m_DomainName, Nothing)

    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateWWWMTListXMLFile()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : Create empty to make backward compatibility
    ''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function CreateWWWMTListXMLFile()

        ' Creating Empty File for backward compatibility
        ServerExportManager.m_objExportLog.AddToLog(2250, True, Nothing, Nothing, Nothing)

        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.w3svc, m_ServiceStatus) Then
            ' Only an empty envelope is written, named by the third argument. The file exists
            ' so readers that expect it still find it; it carries no site data.
            Dim wwwMtEmptyFileSOAPObj As New EmptySOAPEnvolope(m_DomainName, m_SiteExportPath, "WWWMTListData")
            wwwMtEmptyFileSOAPObj.WriteEmptySOAPEnvolope()
        End If

        ' Creating Empty File for backward compatibility
        ServerExportManager.m_objExportLog.AddToLog(2252, True, Nothing, Nothing, Nothing)

    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateWWWSDListXMLFile()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : Create empty to make backward compatibility
    ''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function CreateWWWSDListXMLFile()

        ' Creating Empty File for backward compatibility
        ServerExportManager.m_objExportLog.AddToLog(2254, True, Nothing, Nothing, Nothing)

        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.w3svc, m_ServiceStatus) Then
            ' An empty envelope again; only the name differs from the other three.
            Dim wwwSdEmptyFileSOAPObj As New EmptySOAPEnvolope(m_DomainName, m_SiteExportPath, "WWWSDListData")
            wwwSdEmptyFileSOAPObj.WriteEmptySOAPEnvolope()
        End If
        ' Creating Empty File for backward compatibility
        ServerExportManager.m_objExportLog.AddToLog(2256, True, Nothing, Nothing, Nothing)

    End Function


    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateWWWDAListXMLFile()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : Create empty to make backward compatibility
    ''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function CreateWWWDAListXMLFile()

        ' Creating Empty File for backward compatibility
        ServerExportManager.m_objExportLog.AddToLog(2258, True, Nothing, Nothing, Nothing)

        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.w3svc, m_ServiceStatus) Then
            ' An empty envelope, written only when w3svc is enabled.
            Dim wwwDaEmptyFileSOAPObj As New EmptySOAPEnvolope(m_DomainName, m_SiteExportPath, "WWWDAListData")
            wwwDaEmptyFileSOAPObj.WriteEmptySOAPEnvolope()
        End If

        ' Creating  Empty File for backward compatibility
        ServerExportManager.m_objExportLog.AddToLog(2260, True, Nothing, Nothing, Nothing)

    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateWWWPDListXMLFile()
    'Inputs   : None
    'Outputs  : None
    'Purpose  : Create empty to make backward compatibility
    ''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function CreateWWWPDListXMLFile()

        ' Creating Empty File for backward compatibility
        ServerExportManager.m_objExportLog.AddToLog(2258, True, Nothing, Nothing, Nothing)

        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.w3svc, m_ServiceStatus) Then
            ' An empty envelope, written only when w3svc is enabled.
            Dim wwwPdEmptyFileSOAPObj As New EmptySOAPEnvolope(m_DomainName, m_SiteExportPath, "WWWPDListData")
            wwwPdEmptyFileSOAPObj.WriteEmptySOAPEnvolope()
        End If

        ' Creating  Empty File for backward compatibility
        ServerExportManager.m_objExportLog.AddToLog(2260, True, Nothing, Nothing, Nothing)
    End Function


    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Name     : CreateWWWLogSettingsFile
    'Inputs   : None
    'Outputs  : None
    'Purpose  : Create XML File for the WWW Log Setting
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function CreateWWWLogSettingsFile()
        ' Add In WWW Log Settings
        ServerExportManager.m_objExportLog.AddToLog(2262, True, Nothing, m_DomainName, Nothing)

        ' The last step of CreateServiceXMLs. An exception here skips only entry 2264 and the
        ' closing entry 2228.
        If ServiceInfoBase.IsServiceEnabled(SiteExportManager.ServiceType.w3svc, m_ServiceStatus) Then
            Dim wwwLogSetterObj As New WWWLogSettingsData(m_DomainName, m_SiteExportPath)
            wwwLogSetterObj.WriteWWWLogSettingData()
        End If

        ' Add In WWW Log Settings
        ServerExportManager.m_objExportLog.AddToLog(2264, True, Nothing, m_DomainName, Nothing)
    End Function
End Class
