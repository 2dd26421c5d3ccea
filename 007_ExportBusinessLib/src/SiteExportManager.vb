' Exports one hosted site from this server into an on-disk export structure. The constructor reads
' the site's enabled services and administrator data from the local machine registry, derives a
' login suffix, and fixes the path of a per-site migration XML. ExportSite then runs the steps in
' a fixed order: build folders, write the migration and site info XMLs, fetch service settings
' over SOAP, copy site data, export the SSL certificate, and append the admin password line to a
' shared file. A random admin password made while the site info XML is built is held in a field
' until that last step. On any failure the site folder is deleted and the error is logged but not
' rethrown.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Collections
Imports System.Xml
Imports Microsoft.Win32
Imports WindowsUtilityLib
Imports ExportBusinessLib.ServerExportManager

''' <summary>
'''   Manages the overall Site Export Process
''' </summary>
''' <remarks>All site migration specific code goes here</remarks>
Public Class SiteExportManager

#Region "Member Viewables"
    ''' <summary>
    ''' Returns the domain name passed to the constructor, which every registry path and folder name
    ''' for the site is built from.
    ''' </summary>
    Public ReadOnly Property SiteName() As String
        Get
            Return m_domainName
        End Get
    End Property

    Public ReadOnly Property Services() As Hashtable
        Get
            Return m_Services
        End Get
    End Property

    ''' <summary>
    ''' This is the root folder the export was given, such as D:\Export36\Sites, not the site's own
    ''' folder beneath it.
    ''' </summary>
    Public ReadOnly Property BaseFolderPath() As String
        Get
            Return m_OwnerRootFolderName
        End Get
    End Property
#End Region

#Region "Member Variables"

    ''' <summary>
    ''' Cut length for the combined admin@domain string in CreateLoginSuffixFromDomain; it is
    ''' applied only when that string is longer than 20 characters.
    ''' </summary>
    Private Const LOGIN_LENGTH As Integer = 19
    Private Const DNSDATAPATH As String = "\Export36\DNS Data\"
    Private Const ServiceskeyPath As String = "SOFTWARE\Minonex\WEBppliance\domains\@domainname\services"
    Private Const w3svckeyPath As String = "SOFTWARE\Minonex\WEBppliance\domains\@domainname\services\w3svc"
    Private Const ftpsvckeyPath As String = "SOFTWARE\Minonex\WEBppliance\domains\@domainname\services\msftpsvc"
    Private Const winmailkeyPath As String = "SOFTWARE\Minonex\WEBppliance\domains\@domainname\services\winmail"
    Private Shared siteAdminKeyPath As String = "SOFTWARE\Minonex\WEBppliance\domains\@domainname"

    Private m_domainName As String
    Private m_OwnerRootFolderName As String
    ''' <summary>
    ''' Service name to registry value map built once by PopulateServiceList; it decides which
    ''' service folders are created and is handed to the SOAP and data helpers.
    ''' </summary>
    Private m_Services As Hashtable
    ''' <summary>
    ''' Written into both ShortName and ADPath of the site info XML.
    ''' </summary>
    Private m_LoginSuffix As String
    ''' <summary>
    ''' Lies beside the Sites folder rather than inside it, so deleting the site folder on failure
    ''' leaves this file in place.
    ''' </summary>
    Private m_SiteMigrationXMLPath As String
    ''' <summary>
    ''' Holds the plain admin password from the time CreateSiteInfoXML runs until
    ''' WritePasswordToFile writes it out; it is empty before that.
    ''' </summary>
    Private m_AdminUserPassword As String

#Region "ENUMS"
    Public Enum USERROLE
        APPLIANCE = 0
        RESELLLER = 1
        SITEADMIN = 2
    End Enum
    ''' <summary>
    ''' Values passed with m_Services to ServiceInfoBase.IsServiceEnabled to decide which service
    ''' folders get created; mssqlodbc and winanalog have no folder in CreateSiteFolderStructure.
    ''' </summary>
    Public Enum ServiceType
        w3svc = 0
        msftpsvc = 1
        frontpage = 2
        mssqlodbc = 3
        mysql = 4
        odbc = 5
        perl = 6
        php = 7
        urchin = 8
        winanalog = 9
        winfiles = 10
        winmail = 11
        winbind = 12
    End Enum
#End Region

#End Region

#Region "public methods"
    ''' <summary>
    ''' Reads the "user" value of the domain's key, the same value GetSiteAdminName reads, though
    ''' this one builds the path from the placeholder template.
    ''' </summary>
    Public Shared Function GetSiteAdminUser(ByVal domainName As String) As String
        Dim keypath As String
        Dim objRegHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.LocalMachine)
        keypath = ServiceInfoBase.ReplaceDomainName(siteAdminKeyPath, domainName)
        Return objRegHelper.GetKeyValue(keypath, "user")
    End Function
    ''' <summary>
    '''   constructor for SiteExportManager
    ''' </summary>
    Public Sub New(ByVal siteName As String, ByVal siteLoginSuffix As String, ByVal rootFolderForExport As String, ByVal siteOwnerName As String)

        m_objExportLog.AddToLog(2038, True, Nothing, Nothing, Nothing)

        ' The domain and root folder must be set before the suffix is derived, because
        ' GetSiteAdmin reads the registry through a ServiceInfoBase built from both.
        m_domainName = siteName
        m_OwnerRootFolderName = rootFolderForExport
        m_Services = PopulateServiceList(siteName)
        m_LoginSuffix = siteLoginSuffix
        ' In VB a Nothing string also equals "", so a missing suffix falls through to the derived
        ' one as well.
        If m_LoginSuffix = "" Then
            m_LoginSuffix = CreateLoginSuffixFromDomain()
        End If
        RemoveTrailingDotCharInLoginSuffix()
        ' Takes everything before the last \Sites, so a root of D:\Export36\Sites with domain
        ' example.com gives D:\Export36\Site Migration XMLs\example.com.xml; a root without \Sites
        ' makes Substring throw on the index of -1.
        m_SiteMigrationXMLPath = m_OwnerRootFolderName.Substring(0, m_OwnerRootFolderName.LastIndexOf("\Sites")) & "\Site Migration XMLs\" & m_domainName & ".xml"

        m_objExportLog.AddToLog(2048, True, Nothing, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Builds admin@domain, cuts it to 19 characters only when it exceeds 20, then keeps what
    ''' follows the @.
    ''' </summary>
    Private Function CreateLoginSuffixFromDomain() As String

        m_objExportLog.AddToLog(2818, True, Nothing, Nothing, Nothing)

        Dim loginSuffix As String
        loginSuffix = GetSiteAdmin() & "@" & m_domainName
        If loginSuffix.Length > 20 Then
            loginSuffix = loginSuffix.Substring(0, LOGIN_LENGTH)
        End If

        m_objExportLog.AddToLog(2820, True, Nothing, Nothing, Nothing)
        ' If an admin name of 19 or more characters pushes the @ out of the cut string, IndexOf
        ' returns -1 and the whole cut string is returned.
        Return loginSuffix.Substring(loginSuffix.IndexOf("@") + 1)
    End Function

    'BUG#4339
    Private Sub RemoveTrailingDotCharInLoginSuffix()

        ' Only one trailing dot is removed, so a cut that ends as longdomain. becomes longdomain.
        If m_LoginSuffix.EndsWith(".") = True Then
            m_LoginSuffix = m_LoginSuffix.Substring(0, m_LoginSuffix.Length - 1)
        End If

    End Sub

    Private Sub WritePasswordToFile(ByVal password As String)

        m_objExportLog.AddToLog(2118, True, Nothing, Nothing, Nothing)

        Dim pwdLine As String
        pwdLine = ""
        ' The header line is written only when the file does not yet exist, so many sites can
        ' append rows to one shared file.
        If FileManager.IsFilePresent(m_PasswordFilePathName) = False Then
            pwdLine = "Domain Name" & vbTab & vbTab & "Site Owner" & vbTab & vbTab & "Password" & vbTab & vbTab & "Site Admin" & vbNewLine
        End If
        ' One tab-separated row per site: domain, owner from GetSiteOwner, the plain password, and
        ' the admin from GetSiteAdminName.
        pwdLine = pwdLine & m_domainName & vbTab & GetSiteOwner(m_domainName) & vbTab & password & vbTab & GetSiteAdminName(m_domainName)
        FileManager.AppendToFile(pwdLine, m_PasswordFilePathName)

        m_objExportLog.AddToLog(2120, True, Nothing, Nothing, Nothing)

    End Sub

    ''' <summary>
    '''   This method calls all other methods to perform export for a given site
    ''' </summary>
    ''' <remarks>The export process in broken into several steps, each represented by a method</remarks>
    Public Sub ExportSite()

        Try
            m_objExportLog.AddToLog(2122, True, Nothing, m_domainName, Nothing)

            ' The order matters: info.xml needs the site folder from this step, and building
            ' info.xml sets the password that WritePasswordToFile writes at the end.
            CreateSiteFolderStructure()                         'create the folder structure for export
            CreateImportSiteXML()
            CreateSiteInfoXML()                                 ' needed to calling api
            ExportSiteSettings()                                'settings including download of config information for services using soap calls, the files are downloaded to the export structure
            ExportSiteData()                                    'export the binaries for the service
            ExportSSLData()
            CreateHostHeaderData()
            CopyPoolDataToExportStructure()

            WritePasswordToFile(m_AdminUserPassword)

            m_objExportLog.AddToLog(2124, True, Nothing, m_domainName, Nothing)

        Catch objException As Exception
            ' Removes the partial site folder; a failure during that delete is swallowed so the
            ' original error still gets logged.
            Try
                FolderManager.DeleteFolder(m_OwnerRootFolderName & "\" & m_domainName)
            Catch
            End Try
            ' The exception is not rethrown, so a caller cannot tell from this method whether the
            ' site exported.
            m_objExportLog.AddToLog(4324, False, objException.StackTrace, m_domainName, Nothing)
        End Try
    End Sub

    ''' <summary>
    '''   Current directory structure &lt;rootpath&gt;/Sites/<para>     </para>
    '''   Required directory structure &lt;rootpath&gt;/Sites/sitename/Services/webhosting_2.0.0/w3svc_2.0.0 <para>     </para>
    '''   Create the folders for every service for sitename<para>     </para>
    '''   Copy the template files to these folders<para>     </para>
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSiteFolderStructure()

        m_objExportLog.AddToLog(2126, True, Nothing, m_domainName, Nothing)

        Dim webhostingPath As String 'relative to /export36/sites/sitename/Services

        ' Builds <root>\<domain>\Services\WebHosting_2.0.0 one level at a time, then copies the
        ' web hosting template into it as info.xml.
        FolderManager.CreateFolder(m_domainName, m_OwnerRootFolderName)
        Dim servicesPath As String = m_OwnerRootFolderName & "\" & m_domainName
        FolderManager.CreateFolder("Services", servicesPath)

        webhostingPath = m_OwnerRootFolderName & "\" & m_domainName & "\Services"

        FolderManager.CreateFolder("WebHosting_2.0.0", webhostingPath)
        webhostingPath = webhostingPath & "\WebHosting_2.0.0"
        FileManager.CopyFile(m_TemplateFolderPath & "\" & "WebHostingTemplate.xml", webhostingPath & "\info.xml")

        'create webhosting, msftpsvc, w3svc folders
        If ServiceInfoBase.IsServiceEnabled(ServiceType.winbind, m_Services) Then
            FolderManager.CreateFolder("msdns_2.0.0", webhostingPath)
        End If

        If ServiceInfoBase.IsServiceEnabled(ServiceType.msftpsvc, m_Services) Then
            FolderManager.CreateFolder("msftpsvc_2.0.0", webhostingPath)
        End If

        If ServiceInfoBase.IsServiceEnabled(ServiceType.w3svc, m_Services) Then
            FolderManager.CreateFolder("w3svc_2.0.0", webhostingPath)
        End If

        If ServiceInfoBase.IsServiceEnabled(ServiceType.winmail, m_Services) Then
            FolderManager.CreateFolder("mail_1.5.0", webhostingPath)
        End If

        If ServiceInfoBase.IsServiceEnabled(ServiceType.odbc, m_Services) Then
            FolderManager.CreateFolder("odbc_2.0.0", webhostingPath)
        End If

        If ServiceInfoBase.IsServiceEnabled(ServiceType.winfiles, m_Services) Then
            FolderManager.CreateFolder("filemanager_2.0.0", webhostingPath)
        End If

        If ServiceInfoBase.IsServiceEnabled(ServiceType.frontpage, m_Services) Then
            FolderManager.CreateFolder("frontpage_2.0.0", webhostingPath)
        End If

        If ServiceInfoBase.IsServiceEnabled(ServiceType.mysql, m_Services) Then
            FolderManager.CreateFolder("mysql_1.5.0", webhostingPath)
        End If

        If ServiceInfoBase.IsServiceEnabled(ServiceType.php, m_Services) Then
            FolderManager.CreateFolder("php_2.0.0", webhostingPath)
        End If

        If ServiceInfoBase.IsServiceEnabled(ServiceType.perl, m_Services) Then
            FolderManager.CreateFolder("perl_2.0.0", webhostingPath)
        End If

        If ServiceInfoBase.IsServiceEnabled(ServiceType.urchin, m_Services) Then
            FolderManager.CreateFolder("urchin_2.0.0", webhostingPath)
        End If

        m_objExportLog.AddToLog(2128, True, Nothing, m_domainName, Nothing)

    End Function

    ''' <summary>
    ''' The function has no return type and returns Nothing; its work is the files the SOAP helper
    ''' writes under the root folder.
    ''' </summary>
    Private Function ExportSiteSettings()

        m_objExportLog.AddToLog(2130, True, Nothing, m_domainName, Nothing)

        'get the name of the site administrator
        Dim objSoapHelper As New ServicesSOAPManager(m_domainName, GetSiteAdmin, m_Services, m_OwnerRootFolderName)
        objSoapHelper.CreateWebHostingInfoXML() 'Download webhosting XML file from appliance for the current domain
        objSoapHelper.CreateServiceXMLs()

        m_objExportLog.AddToLog(2132, True, Nothing, m_domainName, Nothing)

    End Function

    Private Function GetSiteAdmin() As String

        m_objExportLog.AddToLog(2134, True, Nothing, Nothing, Nothing)

        Dim objSiteData As Object
        objSiteData = GetSiteDataInfo() 'read and store information about siteadmin from registry

        m_objExportLog.AddToLog(2136, True, Nothing, Nothing, Nothing)

        ' Hashtable access is late-bound on Object; a missing AdminUserName key yields Nothing.
        Return objSiteData("AdminUserName") ' may return domain\user or just user in case of local data
    End Function

    ''' <summary>
    '''   Reads all service values from registry and add it to hashtable
    ''' </summary>
    ''' <returns>Hash table of service values</returns>
    ''' <remarks></remarks>
    Private Function GetSiteDataInfo() As Hashtable

        m_objExportLog.AddToLog(2138, True, Nothing, Nothing, Nothing)

        Dim objserviceinfo As New ServiceInfoBase(m_domainName, "SiteData", m_OwnerRootFolderName)
        Dim htblProperty As Hashtable
        htblProperty = objserviceinfo.GetPropertyValueCollectionForClass

        m_objExportLog.AddToLog(2140, True, Nothing, Nothing, Nothing)

        Return htblProperty
    End Function

    Private Function ExportSiteData()

        m_objExportLog.AddToLog(2142, True, Nothing, m_domainName, Nothing)

        ' The data helper is given the site folder itself, <root>\<domain>, rather than the root
        ' folder.
        Dim objAPIManager As New DataManager(m_domainName, m_OwnerRootFolderName & "\" & m_domainName, m_Services)
        objAPIManager.CopySiteData()

        m_objExportLog.AddToLog(2144, True, Nothing, m_domainName, Nothing)

    End Function

    Private Function ExportSSLData()

        m_objExportLog.AddToLog(2150, True, Nothing, m_domainName, Nothing)

        Dim objIIS As IISHelper
        Dim objCertObj As CERTOBJLib.IISCertObj
        'Code to extract the certificate from the current site.
        If IISHelper.IsIIS60Version() Then
            objCertObj = New CERTOBJLib.IISCertObj
            objIIS = New IISHelper(Utility.GetServerName, m_domainName, True, IISHelper.IISSERVICES.W3SVC)
            objCertObj.ServerName = Utility.GetServerName
            ' The IIS instance name is W3svc/ followed by the numeric site ID looked up from the
            ' domain name, such as W3svc/3.
            objCertObj.InstanceName = "W3svc/" & objIIS.GetSiteIDFromName()

            If objCertObj.IsInstalled() Then
                ' The .pfx goes into w3svc_2.0.0\wwwroot, which the folder step does not
                ' create. This step therefore runs after ExportSiteData. The flags export the
                ' private key without the chain and leave the certificate installed on the
                ' site. The .pfx password is a setting of the tool (its .exe.config), which the
                ' import reads the file with.
                objCertObj.Export(m_OwnerRootFolderName & "\" & m_domainName & "\Services\WebHosting_2.0.0\w3svc_2.0.0\wwwroot\" & m_domainName & ".pfx", Configuration.ConfigurationManager.AppSettings("CertificatePassword"), True, False, False)
                ' The SSL access settings are recorded only for sites whose certificate was found
                ' installed.
                SaveIfSSLAccessibleThroughHTTP()
            End If
        End If

        m_objExportLog.AddToLog(2152, True, Nothing, m_domainName, Nothing)

    End Function

    ''' <summary>
    ''' Appends a Domain element with the name, SSL access flags and SSL port to the root of the
    ''' shared SSL file, which must already exist and load as XML.
    ''' </summary>
    Private Function SaveIfSSLAccessibleThroughHTTP()

        Dim objIIS As New IISHelper(Utility.GetServerName, m_domainName, True, IISHelper.IISSERVICES.W3SVC)
        Dim sAccessFlags As Integer
        Dim sPort As String

        sAccessFlags = objIIS.GetSSLAccessFlagsProperty()
        sPort = objIIS.GetSSLPort

        Dim doc As XmlDocument = New XmlDocument()
        doc.Load(m_SSLFilePath)
        Dim xmlContent As String = doc.DocumentElement.InnerXml
        ' The element is built by string concatenation, such as
        ' <Domain><Name>example.com</Name><AccessFlags>n</AccessFlags><SSLPort>443</SSLPort></Domain>,
        ' so a name with & or < would make the InnerXml assignment throw.
        Dim domainNameString As String = ("<Domain><Name>" & m_domainName & "</Name><AccessFlags>")
        domainNameString = domainNameString & (sAccessFlags.ToString() & "</AccessFlags>")
        domainNameString = domainNameString & ("<SSLPort>" & sPort & "</SSLPort></Domain>")
        xmlContent = xmlContent & domainNameString
        ' Each call appends a new element, so exporting the same domain twice leaves two entries
        ' for it.
        doc.DocumentElement.InnerXml = xmlContent
        doc.Save(m_SSLFilePath)
    End Function

    ''' <summary>
    ''' Writes only its two log entries; it produces no data.
    ''' </summary>
    Private Function CreateHostHeaderData()

        m_objExportLog.AddToLog(2154, True, Nothing, m_domainName, Nothing)

        m_objExportLog.AddToLog(2156, True, Nothing, m_domainName, Nothing)

    End Function

    ''' <summary>
    ''' Writes only its two log entries; it copies nothing.
    ''' </summary>
    Private Function CopyPoolDataToExportStructure()

        m_objExportLog.AddToLog(2158, True, Nothing, Nothing, Nothing)

        m_objExportLog.AddToLog(2160, True, Nothing, Nothing, Nothing)

    End Function

    ''' <summary>
    ''' given a domain name, this function returns the site administrator
    ''' </summary>
    Public Shared Function GetSiteAdminName(ByVal domainName As String) As String

        Dim objRegistry As New RegistryHelper(RegistryHelper.BaseKeyReference.LocalMachine)
        Dim domainSiteDataKeyPath As Object
        ' Declared as Object, but it holds the path string to the domain's registry key.
        domainSiteDataKeyPath = "SOFTWARE\Minonex\WEBppliance\domains\" & domainName
        Return objRegistry.GetKeyValue(domainSiteDataKeyPath, "user")

    End Function

    ''' <summary>
    ''' given a domain name, this function returns the site owner
    ''' </summary>
    Public Shared Function GetSiteOwner(ByVal domainName As String) As String

        Dim objRegistry As New RegistryHelper(RegistryHelper.BaseKeyReference.LocalMachine)
        Dim domainSiteDataKeyPath As Object
        domainSiteDataKeyPath = "SOFTWARE\Minonex\WEBppliance\domains\" & domainName
        Dim resellerName As String
        resellerName = objRegistry.GetKeyValue(domainSiteDataKeyPath, "reseller")
        ' A missing reseller value also equals "" in VB, so sites with no reseller get the
        ' @ApplianceAdmin@ marker as owner.
        If resellerName = "" Then
            resellerName = "@ApplianceAdmin@"
        End If
        Return resellerName
    End Function


    Private Function CreateImportSiteXML()

        Dim objXmlDoc As New XmlDocument

        m_objExportLog.AddToLog(2822, True, Nothing, Nothing, Nothing)

        objXmlDoc.Load(m_TemplateFolderPath & "\" & "ImportSiteTemplate.xml")
        ' ShortName here is the full domain name, while the site info XML uses the login suffix
        ' for its ShortName.
        objXmlDoc.SelectSingleNode("orglist/org/property[@name='ShortName']").InnerText = m_domainName
        objXmlDoc.SelectSingleNode("orglist/org/property[@name='ExportImportPath']").InnerText = GetExportImportPath()
        ' SelectSingleNode returns Nothing for a node missing from the template, which would throw
        ' here before anything is saved.
        objXmlDoc.Save(m_SiteMigrationXMLPath)


        m_objExportLog.AddToLog(2824, True, Nothing, Nothing, Nothing)
    End Function

    Private Function GetExportImportPath() As String

        m_objExportLog.AddToLog(2826, True, Nothing, Nothing, Nothing)

        Dim exportImportPath As String
        ' Keeps the path from \Export36 onward, so D:\Export36\Sites gives \Export36\Sites; a root
        ' without \Export36 makes Substring throw.
        exportImportPath = m_OwnerRootFolderName.Substring(m_OwnerRootFolderName.IndexOf("\Export36"))

        m_objExportLog.AddToLog(2828, True, Nothing, Nothing, Nothing)

        Return exportImportPath

    End Function

    Private Function CreateSiteInfoXML()

        m_objExportLog.AddToLog(2170, True, Nothing, Nothing, Nothing)

        Dim objSiteXML As New XmlDocument
        objSiteXML.Load(m_TemplateFolderPath & "\" & "SiteInfoTemplate.xml")
        CreateXMLToAddSiteGeneralInfo(objSiteXML)
        ' Saved at the site folder level, separate from the info.xml copied into WebHosting_2.0.0.
        objSiteXML.Save(m_OwnerRootFolderName & "\" & m_domainName & "\info.xml")

        m_objExportLog.AddToLog(2172, True, Nothing, Nothing, Nothing)

        Return Nothing

    End Function

    Private Sub CreateXMLToAddSiteGeneralInfo(ByRef objSiteDataXML As XmlDocument)

        m_objExportLog.AddToLog(2174, True, Nothing, Nothing, Nothing)


        ' Values come straight from the registry property table; a key the table lacks yields
        ' Nothing for that node's text.
        Dim objSiteData As Object = GetSiteDataInfo()

        objSiteDataXML.SelectSingleNode("Site/SiteData/Name").InnerText = m_domainName
        objSiteDataXML.SelectSingleNode("Site/SiteData/DisplayName").InnerText = m_domainName
        ' ShortName and ADPath both get the login suffix, not the domain name.
        objSiteDataXML.SelectSingleNode("Site/SiteData/ShortName").InnerText = m_LoginSuffix
        objSiteDataXML.SelectSingleNode("Site/SiteData/ADPath").InnerText = m_LoginSuffix
        objSiteDataXML.SelectSingleNode("Site/SiteData/SuspendCount").InnerText = objSiteData("SuspendCount")
        objSiteDataXML.SelectSingleNode("Site/SiteData/EnableServices").InnerText = objSiteData("EnableServices")
        objSiteDataXML.SelectSingleNode("Site/SiteData/ContactName").InnerText = objSiteData("ContactName")
        objSiteDataXML.SelectSingleNode("Site/SiteData/ContactEmail").InnerText = objSiteData("ContactEmail")
        objSiteDataXML.SelectSingleNode("Site/SiteData/ContactPhone").InnerText = objSiteData("ContactPhone")
        objSiteDataXML.SelectSingleNode("Site/SiteData/AdministrativeAccess").InnerText = objSiteData("AdministrativeAccess")
        objSiteDataXML.SelectSingleNode("Site/SiteData/EnableDNSAccess").InnerText = objSiteData("EnableDNSAccess")
        CreateXMLToAddSiteAdminInfo(objSiteDataXML, objSiteData("AdminUserName"))

        m_objExportLog.AddToLog(2176, True, Nothing, Nothing, Nothing)

    End Sub

    ''' <summary>
    '''   Modifes a reference to an xml doc object to include information about the admin
    ''' </summary>
    Private Sub CreateXMLToAddSiteAdminInfo(ByRef objSiteDataXML As XmlDocument, ByVal adminusername As String)

        m_objExportLog.AddToLog(2178, True, Nothing, Nothing, Nothing)

        Dim objPasswordHelper As New PasswordManager()
        Dim adminpassword As String
        ' A new password is made on every call, so the value written to the file is the one from
        ' the most recent info.xml build.
        adminpassword = objPasswordHelper.GetNewPasword() ' get a new random  password

        objSiteDataXML.SelectSingleNode("Site/SiteData/AdminUserName").InnerText = adminusername
        ' The XML holds only the encrypted form; the plain form stays in m_AdminUserPassword for
        ' the password file.
        objSiteDataXML.SelectSingleNode("Site/SiteData/EPassword").InnerText = EPW40DataReader.SimpleEncrypt(adminpassword)
        m_AdminUserPassword = adminpassword

        m_objExportLog.AddToLog(2180, True, Nothing, Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Shared, so callers can get the service map without an instance; the constructor uses it to
    ''' fill m_Services.
    ''' </summary>
    Public Shared Function PopulateServiceList(ByVal domainName As String) As Hashtable

        m_objExportLog.AddToLog(2040, True, Nothing, domainName, Nothing)

        Dim regHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.LocalMachine)
        Dim htblService As Hashtable
        ' Starts from every name/value pair under the domain's services key, then adds four
        ' entries of its own.
        htblService = regHelper.GetListOfKeyNameValuePairs(ServiceInfoBase.ReplaceDomainName(ServiceskeyPath, domainName))
        ' Hashtable.Add throws on a duplicate key, so the services key must not already hold
        ' values named w3svc, msftpsvc, winmail or winbind.
        htblService.Add("w3svc", regHelper.GetKeyValue(ServiceInfoBase.ReplaceDomainName(w3svckeyPath, domainName), "w3svc"))
        htblService.Add("msftpsvc", regHelper.GetKeyValue(ServiceInfoBase.ReplaceDomainName(ftpsvckeyPath, domainName), "msftpsvc"))
        htblService.Add("winmail", regHelper.GetKeyValue(ServiceInfoBase.ReplaceDomainName(winmailkeyPath, domainName), "winmail"))
        ' Stored as 1 or 0 depending on whether the site's DNS file exists, not read from the
        ' registry.
        htblService.Add("winbind", IsDNSExitsForSite(domainName))


        m_objExportLog.AddToLog(2046, True, Nothing, domainName, Nothing)

        Return htblService
    End Function

    ''' <summary>
    ''' Returns 1 when the DNS file from Utility.GetDNSFilePath exists for the site, otherwise 0.
    ''' </summary>
    Private Shared Function IsDNSExitsForSite(ByVal siteName As String) As Integer

        m_objExportLog.AddToLog(2830, True, Nothing, Nothing, Nothing)

        Dim dnsFile
        dnsFile = Utility.GetDNSFilePath(siteName)
        If (FileManager.IsFilePresent(dnsFile) = True) Then

            m_objExportLog.AddToLog(2832, True, Nothing, Nothing, Nothing)

            Return 1
        End If

        m_objExportLog.AddToLog(2832, True, Nothing, Nothing, Nothing)

        Return 0
    End Function

    ''' <summary>
    ''' Reads one value from the product's root key, so the result is the same for every site.
    ''' </summary>
    Public Shared Function GetDataDomainPathForSite() As String

        m_objExportLog.AddToLog(2834, True, Nothing, Nothing, Nothing)

        Dim objHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.LocalMachine)

        m_objExportLog.AddToLog(2836, True, Nothing, Nothing, Nothing)

        Return objHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance", "DataDomainPath")

    End Function

    ''' <summary>
    ''' Reads dataFullPath from the site's own domain key; the path is joined by plain concatenation
    ''' with the site name.
    ''' </summary>
    Public Shared Function GetDataFullPathForSite(ByVal siteName As String) As String

        m_objExportLog.AddToLog(2838, True, Nothing, Nothing, Nothing)

        Dim objHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.LocalMachine)
        Dim datafullpath As String = objHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\domains\" & siteName, "dataFullPath")

        m_objExportLog.AddToLog(2840, True, Nothing, Nothing, Nothing)

        Return datafullpath

    End Function

#End Region

End Class
