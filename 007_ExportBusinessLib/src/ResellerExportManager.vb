' Exports one reseller from the local registry and a caller-supplied DataSet into a folder tree
' for migration. The constructor only records the reseller name, the export root and the DataSet.
' In that DataSet, table 0 maps site domain names to login suffixes and table 1 holds one row per
' reseller. ExportReseller then runs a fixed sequence: build the folders, write the Add, Update
' and Adjust reseller XML files from templates, copy the logo, and export sites through
' SiteExportManager. The Add step must run before the Update and Adjust steps because it loads
' m_drResellerDetails, which both of them read.
Imports WindowsUtilityLib.TextFileManager
Imports WindowsUtilityLib.RegistryHelper
Imports WindowsUtilityLib
Imports WindowsUtilityLib.FileManager
Imports WindowsUtilityLib.FolderManager
Imports ExportBusinessLib.ServerExportManager
Imports WindowsUtilityLib.ConfigHelper
Imports System.Xml

Public Class ResellerExportManager

#Region "Class Scope Variables..."

    'Stores the reseller name & folder for export..
    Private m_resellerName As String
    Private m_domainName As String
    Private m_siteList As String()
    ''' <summary>
    ''' Every folder and file this class writes lies under this path, in "&lt;root&gt;\Reseller
    ''' Migration XMLs" or "&lt;root&gt;\&lt;reseller name&gt;".
    ''' </summary>
    Private m_rootFolderForExport As String

    'This variable stores Reseller's details like 'Domain Name & Login Suffix'
    Private m_dsResellersSitesDetails As DataSet

    'Holds the row of reseller details from m_dsResellersSitesDetails.
    Private m_drResellerDetails As DataRow
    Private m_resellerLogoPath As String

    ''' <summary>
    ''' Each subkey of this key is one reseller, named as in m_resellerName; the reseller's own
    ''' settings are read from the values of that subkey.
    ''' </summary>
    Const ResellersKeyPath As String = "SOFTWARE\Minonex\WEBppliance\Reseller Manager\resellers"
    Const SiteKeyPath As String = "SOFTWARE\Minonex\WEBppliance\domains"
    ''' <summary>
    ''' Appended directly to the site data root with no separator added, so the root path must
    ''' already end in one for the result to be a valid path.
    ''' </summary>
    Const ResellerLogoRelativePath As String = "webppliance\conf\custom\reseller\@resellername\@resellername.gif"

#End Region

#Region "Public Functions and Subroutines..."

    ''' <summary>
    ''' Only stores state and builds the logo path template; no registry, file or DataSet access
    ''' happens until ExportReseller is called.
    ''' </summary>
    Public Sub New(ByVal resellerName As String, _
         ByVal folderForResellerExport As String, ByVal dsResellersSitesDetails As DataSet)

        m_objExportLog.AddToLog(MessageID.FN_ENTRY_RESELLER_EXPORT)
        m_resellerName = resellerName
        m_rootFolderForExport = folderForResellerExport
        m_dsResellersSitesDetails = dsResellersSitesDetails
        ' GetSiteDataRootPath is read once here, so the logo lookup uses the root as it was when
        ' this object was built.
        m_resellerLogoPath = ServerExportManager.GetSiteDataRootPath & ResellerLogoRelativePath
        m_objExportLog.AddToLog(MessageID.FN_EXIT_RESELLER_EXPORT)

    End Sub

    ''' <summary>
    ''' Shared, so callers can list resellers before building any instance; each returned name is a
    ''' subkey of ResellersKeyPath and suits the resellerName argument of the constructor.
    ''' </summary>
    Public Shared Function GetListOfResellers() As String()

        Dim regHelper As RegistryHelper = New RegistryHelper
        Return regHelper.GetListOfSubKeyNames(ResellersKeyPath)

    End Function

    ''' <summary>
    ''' Exports the reseller and every site whose registry "reseller" value equals m_resellerName.
    ''' </summary>
    Public Sub ExportReseller()

        Try
            m_objExportLog.AddToLog(MessageID.FN_ENTRY_RESELLER_EXPORT)
            ' Folders come first because each later step saves into "Reseller Migration XMLs" or
            ' the reseller's Logo and Sites folders.
            CreateResellerFolderStructure()
            ' Must precede the Update and Adjust steps: it sets m_drResellerDetails, which they
            ' index for the reseller name, domain name and login suffix.
            CreateResellerAddXML()
            CreateUpdateResellerXML()
            CreateUpdateResellerXMLForQuotaAdjustment()
            ExportResellerLogo()
            ExportResellerSiteData()
            m_objExportLog.AddToLog(MessageID.FN_EXIT_RESELLER_EXPORT)
        Catch ex As Exception
            m_objExportLog.AddToLog(MessageID.ERR_IN_RESELLER_EXPORT, _
                                            MessagePriority.error, ex.StackTrace, , m_resellerName)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the same reseller steps but exports only the one given site instead of all of the
    ''' reseller's sites. It has no Try block, so exceptions reach the caller. It does not check
    ''' that domainName belongs to this reseller.
    ''' </summary>
    Public Sub ExportReseller(ByVal domainName As String)

        m_objExportLog.AddToLog(MessageID.FN_ENTRY_RESELLER_EXPORT, _
                                MessagePriority.utility, , domainName)
        CreateResellerFolderStructure()
        CreateResellerAddXML()
        CreateUpdateResellerXML()
        CreateUpdateResellerXMLForQuotaAdjustment()
        ExportResellerLogo()

        ' Same Sites folder as ExportResellerSiteData uses, so single-site and full exports place
        ' site data side by side.
        Dim strPathForSiteExport As String = m_rootFolderForExport & "\" & m_resellerName & "\Sites"
        Dim objSiteExportManager As New SiteExportManager(domainName, _
                                            GetSiteLoginSuffix(domainName), strPathForSiteExport, m_resellerName)

        objSiteExportManager.ExportSite()

        m_objExportLog.AddToLog(MessageID.FN_EXIT_RESELLER_EXPORT, _
                                MessagePriority.utility, , domainName)

    End Sub

#End Region

#Region "Private Functions and Subroutines..."

    ''' <summary>
    ''' Scans table 0 for the first row whose DomainName equals siteName and returns its
    ''' LoginSuffix. If no row matches, the result is Nothing and SiteExportManager receives Nothing
    ''' as the suffix. The match does not trim or upper-case the way GetResellerDetails does.
    ''' </summary>
    Private Function GetSiteLoginSuffix(ByVal siteName As String) As String

        Dim loginSuffix As String
        m_objExportLog.AddToLog(MessageID.FN_ENTRY_GET_SITE_LOGIN_SUFFIX)

        'If siteName is provided, then Login Suffix is returns
        'corresponding to provided siteName from the dataset.
        Dim dr As DataRow
        For Each dr In m_dsResellersSitesDetails.Tables(0).Rows
            If (dr("DomainName") = siteName) Then
                m_objExportLog.AddToLog(MessageID.MSG_LOGINSUFFIX_FOUND_FOR_SITE)
                loginSuffix = dr("LoginSuffix")
                Exit For
            End If
        Next
        Return loginSuffix

    End Function

    ''' <summary>
    ''' Returns the first row of table 1 whose ResellerName matches m_resellerName after trimming
    ''' and upper-casing both sides, so " acme" matches "ACME". If there is no match, Nothing is
    ''' returned and the XML steps throw when they index the row.
    ''' </summary>
    Private Function GetResellerDetails() As DataRow

        'Returns the DataRow of reseller details whose name matches the reseller.
        m_objExportLog.AddToLog(MessageID.FN_ENTRY_GET_RESELLER_DETAILS_FOR_RESELLER_MANAGER)
        Dim resellerDataRow As DataRow
        Dim dr As DataRow
        For Each dr In m_dsResellersSitesDetails.Tables(1).Rows
            If (dr("ResellerName").ToString().ToUpper().Trim() = m_resellerName.ToUpper().Trim()) Then
                m_objExportLog.AddToLog(MessageID.MSG_RESELLER_DETAILS_FOUND_FOR_RESELLER_MANAGER)
                resellerDataRow = dr
                Exit For
            End If
        Next
        Return resellerDataRow

    End Function

    ''' <summary>
    ''' Reads the four admin values from the reseller's registry subkey for the Add XML.
    ''' Hashtable.Add would throw on a repeated key, so each key appears once.
    ''' </summary>
    Private Function GetResellerAdminInfo() As Hashtable

        m_objExportLog.AddToLog(MessageID.FN_ENTRY_RESELLER_ADMINCONFIG)

        Dim resellerAttributes As New Hashtable
        Dim regHelper As New RegistryHelper

        'Getting info. from regitsryHelper to be stored in Hash Table.
        resellerAttributes.Add("FullName", regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\Reseller Manager\resellers\" & m_resellerName, "fullname"))
        resellerAttributes.Add("UserName", regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\Reseller Manager\resellers\" & m_resellerName, "username"))
        resellerAttributes.Add("Password", regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\Reseller Manager\resellers\" & m_resellerName, "passwd"))
        resellerAttributes.Add("Email", regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\Reseller Manager\resellers\" & m_resellerName, "email"))

        m_objExportLog.AddToLog(MessageID.FN_EXIT_RESELLER_ADMINCONFIG)
        Return resellerAttributes

    End Function

    'Purpose:Return the reseller quotas with the list of sites under it
    'bug 2145
    Public Function GetResellerquotas(ByRef sites As String()) As Hashtable

        'To collect the reseller registry settings
        Dim resellerupdatedata As Hashtable = GetResellerUpdateData()
        ' Hands the caller this reseller's site names through the ByRef argument; sites is Nothing
        ' when no site in the registry names this reseller.
        sites = GetResellerSiteList()

        'No need to calculate the total number of Sites if site Array is null.
        'Hence returning resellerupdatedata from here.
        If (sites Is Nothing) Then
            Return resellerupdatedata
        End If


        'To get the total number of site in the reseller
        Dim resellerSiteCount As Integer = 0
        resellerSiteCount = CInt(resellerupdatedata.Item("IpBased")) _
                                                  + CInt(resellerupdatedata.Item("NameBased"))

        Return resellerupdatedata
    End Function

    ''' <summary>
    ''' Walks every site from GetListOfSites and keeps those whose "reseller" registry value equals
    ''' m_resellerName exactly. The array grows by one slot per match through ReDim Preserve. Three
    ''' matches give indexes 0 to 2; no match leaves the array Nothing, which callers must test for.
    ''' </summary>
    Private Function GetResellerSiteList() As String()

        m_objExportLog.AddToLog(MessageID.FN_ENTRY_RESELLER_SITELIST)

        Dim increment As Integer
        Dim resellerSiteList() As String
        Dim regHelper As New RegistryHelper
        Dim objSiteOwnerData As ServerExportManager.SiteOwnerData
        Dim listofAllSites As Array = GetListOfSites()

        For Each objSiteOwnerData In listofAllSites
            If (regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\domains\" _
                                         & objSiteOwnerData.siteName, "reseller") = m_resellerName) Then
                ReDim Preserve resellerSiteList(increment)
                resellerSiteList(increment) = objSiteOwnerData.siteName
                increment += 1
            End If
        Next

        m_objExportLog.AddToLog(MessageID.FN_EXIT_RESELLER_SITELIST)
        Return resellerSiteList

    End Function

    ''' <summary>
    ''' Writes Adjust_&lt;reseller&gt;.xml with the general info only, without service quotas; if
    ''' the file already exists, nothing is rewritten. Registry data is read only for the contact
    ''' email.
    ''' </summary>
    Private Sub CreateUpdateResellerXMLForQuotaAdjustment()

        m_objExportLog.AddToLog(MessageID.MSG_CREATE_UPDATE_XML_FOR_RESELLER_MANAGER)

        'Check if the reseller XML exists or not
        If Not IsUpdateResellerXMLExists("Adjust_" & m_resellerName & ".xml") Then

            Dim XmlDoc As New XmlDocument
            Dim resellerAttributes As Hashtable
            ' With no resolver, loading the template cannot fetch external DTDs or entities; only
            ' the local file's own content is parsed.
            XmlDoc.XmlResolver = Nothing
            XmlDoc.Load(ServerExportManager.m_TemplateFolderPath & "\AdjustResellerInfoTemplate.xml")

            'Getting info. from regitsryHelper to be stored in Hash Table.
            resellerAttributes = GetResellerUpdateData()

            'Setting values to be updated in XML
            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='DisplayName']").InnerText = m_drResellerDetails("ResellerName")

            ' The reseller's domain name goes into ContactName here, whereas the Add XML puts it
            ' into a property named Name.
            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='ContactName']").InnerText = m_drResellerDetails("DomainName")

            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='ShortName']").InnerText = m_drResellerDetails("LoginSuffix")

            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='ContactPhone']").InnerText = ""

            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='ContactEmail']").InnerText = resellerAttributes.Item("Email")

            'Saving XML
            XmlDoc.Save(m_rootFolderForExport & "\" & "Reseller Migration XMLs\" & "Adjust_" _
                                & m_resellerName & ".xml")

        End If

        m_objExportLog.AddToLog(MessageID.MSG_EXIT_CREATE_UPDATE_XML_FOR_RESELLER_MANAGER)

    End Sub

    ''' <summary>
    ''' Per site, each DSN kind counts as the larger of its current DSN count and 5. Sites
    ''' counted in the registry (totalSites) but not found on the server add 5 each to both
    ''' totals. Example: with totalSites 4 and two sites found holding 3 and 7 SQL DSNs, the SQL
    ''' total is 5 + 7 + (4 - 2) * 5 = 22. Results are added to the ByRef totals, so callers
    ''' pass them in as zero. With no sites found, each counted site adds 5.
    ''' </summary>
    Private Function CalculateDSNQuotaForSQLAndAccess(ByVal totalSites As Integer, ByRef totalSQLQuota As Integer, _
                         ByRef totalAccessQuota As Integer) As Integer

        ' The site list is read from the registry again on every call rather than passed in, so it
        ' reflects the registry at this moment.
        Dim siteName As String
        Dim resellerSites As String() = Me.GetResellerSiteList()
        ' An empty array lets the loop and the Length comparison below run when no site belongs to
        ' the reseller; then every counted site gets the default of 5.
        If resellerSites Is Nothing Then resellerSites = New String() {}

        ' Get the quota
        If Not resellerSites Is Nothing Then
            Dim implicitAdmin As String
            For Each siteName In resellerSites
                ' SQL DSNs are looked up by the site's admin user, while Access DSNs below are
                ' looked up by site name.
                implicitAdmin = SiteExportManager.GetSiteAdminUser(siteName)
                totalSQLQuota = totalSQLQuota + Me.GetDSNCount(ODBCData.GetActualSQLDSNList(implicitAdmin).Length, 5)
                totalAccessQuota = totalAccessQuota + Me.GetDSNCount(ODBCData.GetActualAccessDSNList(siteName).Length, 5)
            Next

            ' Only a shortfall adds defaults. If more sites are found than totalSites counts,
            ' nothing is taken away and the totals rest on the found sites alone.
            If resellerSites.Length < totalSites Then
                Dim value As Integer
                value = (totalSites - resellerSites.Length) * 5
                totalSQLQuota = totalSQLQuota + value
                totalAccessQuota = totalAccessQuota + value
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the larger of the current count and the floor: with a floor of 5, a count of 3 gives
    ''' 5 and a count of 7 gives 7.
    ''' </summary>
    Private Function GetDSNCount(ByVal currentDSNCount As Integer, ByVal DSN_SITE_COUNT As Integer) As Integer

        Dim dsnCount As Integer = DSN_SITE_COUNT
        If currentDSNCount > dsnCount Then
            dsnCount = currentDSNCount
        End If
        Return dsnCount

    End Function


    'Purpose:To create Update_<resellername>.xml 
    'Bug2145
    Private Sub CreateUpdateResellerXML()

        m_objExportLog.AddToLog(MessageID.MSG_CREATE_UPDATE_XML_FOR_RESELLER_MANAGER)

        'Check if the reseller XML exists or not
        If Not IsUpdateResellerXMLExists("Update_" & m_resellerName & ".xml") Then

            Dim XmlDoc As New XmlDocument

            XmlDoc.XmlResolver = Nothing
            XmlDoc.Load(ServerExportManager.m_TemplateFolderPath & "\UpdateResellerInfoTemplate.xml")

            'Getting info. from regitsryHelper to be stored in Hash Table.
            Dim resellerAttributes As Hashtable = GetResellerUpdateData()

            'Get the total number of sites in the reseller
            Dim resellerSiteCount As Integer = CInt(resellerAttributes.Item("IpBased")) _
                                                      + CInt(resellerAttributes.Item("NameBased"))

            ''Part of bug2145
            'Variables to store Quota value for exporting SQL & Access DSN
            Dim totalSQLQuota As Integer = 0
            Dim totalAccessQuota As Integer = 0
            ' Calculate the quotas for Sql and Access DSN
            CalculateDSNQuotaForSQLAndAccess(resellerSiteCount, totalSQLQuota, totalAccessQuota)

            'Setting values to be updated in XML
            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='DisplayName']").InnerText = m_drResellerDetails("ResellerName")

            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='ContactName']").InnerText = m_drResellerDetails("DomainName")

            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='ShortName']").InnerText = m_drResellerDetails("LoginSuffix")

            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='ContactPhone']").InnerText = ""

            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='ContactEmail']").InnerText = resellerAttributes.Item("Email")

            XmlDoc.SelectSingleNode("reseller/service/" _
                & "property[@quota='Disk Space']").InnerText = resellerAttributes.Item("DiskQuota")

            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='Number of Installations of mysql']").InnerText = resellerSiteCount

            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='Number of Installations of w3svc']").InnerText = resellerSiteCount

            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='Number of Installations of frontpage']").InnerText = resellerSiteCount

            ' The integer totals become InnerText through implicit conversion to their decimal
            ' text.
            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='# of Access DSNs']").InnerText = totalAccessQuota

            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='Number of Installations of msftpsvc']").InnerText = resellerSiteCount

            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='Number of Installations of php']").InnerText = resellerSiteCount

            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='# of DNS Zones']").InnerText = resellerSiteCount

            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='Number of Installations of perl']").InnerText = resellerSiteCount

            'Bug2145
            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='# of SQL DSNs']").InnerText = totalSQLQuota

            ' The MyODBC DSN quota is written as a fixed 0 whatever the reseller's settings are.
            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='# of MyODBC DSNs']").InnerText = 0

            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='# of MySQL Databases']").InnerText = resellerSiteCount

            ' The value comes from the registry "mailboxes" setting, so a reseller with no value
            ' there gets -1 here (see GetResellerUpdateData).
            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='Number of Users']").InnerText = resellerAttributes.Item("MailBoxes")

            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='Number of Installations of odbc']").InnerText = resellerSiteCount

            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='Number of Installations of filemanager']").InnerText = resellerSiteCount

            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='Number of Installations of urchin']").InnerText = resellerSiteCount

            XmlDoc.SelectSingleNode("reseller/service/" _
            & "property[@quota='Instances of DNS']").InnerText = resellerSiteCount

            'Saving XML
            XmlDoc.Save(m_rootFolderForExport & "\" & "Reseller Migration XMLs\" _
                                & "Update_" & m_resellerName & ".xml")
        End If

        m_objExportLog.AddToLog(MessageID.MSG_EXIT_CREATE_UPDATE_XML_FOR_RESELLER_MANAGER)

    End Sub

    ''' <summary>
    ''' Collects the reseller's quota and contact settings from its registry subkey into fixed keys.
    ''' The Update, Adjust and quota paths all read those keys by name.
    ''' </summary>
    Private Function GetResellerUpdateData() As Hashtable

        m_objExportLog.AddToLog(MessageID.FN_ENTRY_RESELLER_UPDATE_INFO)

        Dim resellerAttributes As New Hashtable
        Dim regHelper As New RegistryHelper
        Dim mailboxesCount As String

        'Getting info. from regitsryHelper to be stored in Hash Table.
        resellerAttributes.Add("DiskQuota", regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\Reseller Manager\resellers\" & m_resellerName, "diskquota"))
        resellerAttributes.Add("DisplayName", regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\Reseller Manager\resellers\" & m_resellerName, "user"))
        resellerAttributes.Add("FullName", regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\Reseller Manager\resellers\" & m_resellerName, "fullname"))
        resellerAttributes.Add("IpBased", regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\Reseller Manager\resellers\" & m_resellerName, "ipbased"))
        resellerAttributes.Add("Email", regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\Reseller Manager\resellers\" & m_resellerName, "email"))
        resellerAttributes.Add("NameBased", regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\Reseller Manager\resellers\" & m_resellerName, "namebased"))

        ''bug 2680
        mailboxesCount = regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\Reseller Manager\resellers\" & m_resellerName, "mailboxes")


        ' A blank mailboxes setting is stored as "-1" so that the Update XML always gets a numeric
        ' user quota. A set value such as "20" passes through unchanged.
        If (mailboxesCount = "") Then
            mailboxesCount = "-1"
        End If

        resellerAttributes.Add("MailBoxes", mailboxesCount)
        ' Bandwidth comes from the DefaultPlan's w3svc subkey below the reseller key, not from the
        ' reseller key itself.
        resellerAttributes.Add("BandWidth", regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\Reseller Manager\resellers\" & m_resellerName & "\plans\DefaultPlan\services\w3svc", "maxbandwidth"))

        m_objExportLog.AddToLog(MessageID.FN_EXIT_RESELLER_UPDATE_INFO)
        Return resellerAttributes

    End Function

    ''' <summary>
    ''' Exports each of the reseller's sites with its own SiteExportManager, all into the same Sites
    ''' folder. A site missing from table 0 still exports, with a Nothing login suffix.
    ''' </summary>
    Private Sub ExportResellerSiteData()

        m_objExportLog.AddToLog(MessageID.FN_ENTRY_SITE_EXPORT_FROM_RESELLER_MANAGER)

        Dim resellerSiteList As String()
        Dim siteName As String
        Dim strPathForSiteExport As String = m_rootFolderForExport & "\" & m_resellerName & "\Sites"
        Dim objSiteExportManager As SiteExportManager

        resellerSiteList = GetResellerSiteList()

        ' Without this test, For Each would throw on the Nothing array that GetResellerSiteList
        ' returns when the reseller has no sites.
        If (resellerSiteList IsNot Nothing) Then
            For Each siteName In resellerSiteList
                objSiteExportManager = New SiteExportManager(siteName, _
                     GetSiteLoginSuffix(siteName), strPathForSiteExport, m_resellerName)
                objSiteExportManager.ExportSite()
            Next 'For loop for resellerSiteList()
        End If

        m_objExportLog.AddToLog(MessageID.FN_EXIT_SITE_EXPORT_FROM_RESELLER_MANAGER)

    End Sub

    ''' <summary>
    ''' Sets m_drResellerDetails and writes &lt;name&gt;.xml once. When the file already exists,
    ''' it is left as it is.
    ''' </summary>
    Private Sub CreateResellerAddXML()

        m_objExportLog.AddToLog(MessageID.MSG_CREATE_SITE_XML_FOR_RESELLER_MANAGER)
        ' The Update and Adjust XML steps read this row after this method returns, also when an
        ' earlier run already wrote the file.
        m_drResellerDetails = GetResellerDetails()

        'Check if the reseller XML exists or not
        If Not IsResellerAddXMLExists() Then

            Dim XmlDoc As New XmlDocument
            Dim resellerAttributes As Hashtable
            XmlDoc.XmlResolver = Nothing
            ' The Add XML alone carries the admin block: full name, user name, password and email
            ' from GetResellerAdminInfo.
            XmlDoc.Load(ServerExportManager.m_TemplateFolderPath & "\AddResellerTemplate.xml")

            'Getting info. from regitsryHelper to be stored in Hash Table.
            resellerAttributes = GetResellerAdminInfo()

            'Setting values to be updated in XML
            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='DisplayName']").InnerText = m_drResellerDetails("ResellerName")

            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='Name']").InnerText = m_drResellerDetails("DomainName")

            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='ShortName']").InnerText = m_drResellerDetails("LoginSuffix")

            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='ContactPhone']").InnerText = ""

            XmlDoc.SelectSingleNode("reseller/generalinfo/" _
                & "property[@name='ContactEmail']").InnerText = resellerAttributes.Item("Email")

            XmlDoc.SelectSingleNode("reseller/admin/" _
                & "property[@name='FullName']").InnerText = resellerAttributes.Item("FullName")

            XmlDoc.SelectSingleNode("reseller/admin/" _
                & "property[@name='UserName']").InnerText = resellerAttributes.Item("UserName")

            XmlDoc.SelectSingleNode("reseller/admin/" _
                & "property[@name='Password']").InnerText = resellerAttributes.Item("Password")

            XmlDoc.SelectSingleNode("reseller/admin/" _
                & "property[@name='Email']").InnerText = resellerAttributes.Item("Email")

            'Saving XML
            XmlDoc.Save(m_rootFolderForExport & "\" & "Reseller Migration XMLs\" _
                                        & m_resellerName & ".xml")

            m_objExportLog.AddToLog(MessageID.MSG_EXIT_CREATE_SITE_XML_FOR_RESELLER_MANAGER)

        End If

    End Sub

    ''' <summary>
    ''' Tests only for &lt;root&gt;\Reseller Migration XMLs\&lt;reseller&gt;.xml; any file at that
    ''' path counts as already written.
    ''' </summary>
    Private Function IsResellerAddXMLExists() As Boolean

        m_objExportLog.AddToLog(MessageID.FN_ENTRY_CHECK_ADDRESELLER_XML)

        If FileManager.IsFilePresent(m_rootFolderForExport & "\" _
            & "Reseller Migration XMLs\" & m_resellerName & ".xml") Then

            m_objExportLog.AddToLog(MessageID.FN_PARAM_CHECK_ADDRESELLER_XML_SUCCEED)
            Return True
        Else
            m_objExportLog.AddToLog(MessageID.FN_EXIT_CHECK_ADDRESELLER_XML)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Takes the full file name so that one check serves both the Update_ and the Adjust_ prefixes.
    ''' </summary>
    Private Function IsUpdateResellerXMLExists(ByVal fileName As String) As Boolean

        m_objExportLog.AddToLog(MessageID.FN_ENTRY_CHECK_UPDATERESELLER_XML)

        If FileManager.IsFilePresent(m_rootFolderForExport & "\" _
            & "Reseller Migration XMLs\" & fileName) Then

            m_objExportLog.AddToLog(MessageID.FN_PARAM_CHECK_UPDATERESELLER_XML_SUCCEED)
            Return True
        Else
            m_objExportLog.AddToLog(MessageID.FN_EXIT_CHECK_UPDATERESELLER_XML)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Creates the shared XML folder and the reseller's folder tree, skipping parts that already
    ''' exist.
    ''' </summary>
    Private Sub CreateResellerFolderStructure()

        m_objExportLog.AddToLog(MessageID.FN_ENTRY_CREATE_RESELLER_FOLDER_STRUCTURE)
        Dim siteRootPath As String

        'Create reseller folder structure only if it doesn't exists
        If Not (IsFolderPresent(m_rootFolderForExport & "\" & "Reseller Migration XMLs")) Then
            CreateFolder("Reseller Migration XMLs", m_rootFolderForExport & "\")
        End If

        ' The three subfolders are made only together with a new reseller folder. An existing
        ' reseller folder is taken as complete, so a subfolder missing from it is not recreated.
        If Not IsResellerExists() Then
            'Creating Reseller folder which contains Sites folder, Logo folder
            'Site Migration XMLs and Reseller_Addition XML
            CreateFolder(m_resellerName, m_rootFolderForExport & "\")

            'Creating all sub folders.
            siteRootPath = m_rootFolderForExport & "\" & m_resellerName & "\"
            CreateFolder("Site Migration XMLs", siteRootPath)
            CreateFolder("Sites", siteRootPath)
            CreateFolder("Logo", siteRootPath)
        End If

        m_objExportLog.AddToLog(MessageID.FN_EXIT_CREATE_RESELLER_FOLDER_STRUCTURE)

    End Sub

    ''' <summary>
    ''' Copies the logo into the reseller's Logo folder as &lt;reseller&gt;.gif; when no logo exists
    ''' at the standard place, the step is skipped without logging an error.
    ''' </summary>
    Private Function ExportResellerLogo()

        m_objExportLog.AddToLog(MessageID.FN_ENTRY_EXPORT_RESELLER_LOGO)

        'We can get the reseller's logo here.
        'Check for the logo at the standard loaction.
        'Let us get the standard Logo.
        Dim resellerLogoPath As String

        ' The template holds @resellername twice, as the folder and as the file name, and both
        ' must become the reseller's name.
        resellerLogoPath = ServiceInfoBase.ReplaceResellerName(m_resellerLogoPath, m_resellerName)

        If FileManager.IsFilePresent(resellerLogoPath) Then
            FileManager.CopyFile(resellerLogoPath, m_rootFolderForExport _
                & "\" & m_resellerName & "\Logo\" _
                & m_resellerName & ".gif")
        End If

        m_objExportLog.AddToLog(MessageID.FN_EXIT_EXPORT_RESELLER_LOGO)

    End Function

    ''' <summary>
    ''' Only the reseller folder itself is checked; its subfolders are not looked at.
    ''' </summary>
    Private Function IsResellerExists() As Boolean

        m_objExportLog.AddToLog(MessageID.FN_ENTRY_CHECK_RESELELR_FOLDER)
        Dim resellerFolderPath As String = m_rootFolderForExport & "\" & m_resellerName

        If (IsFolderPresent(resellerFolderPath)) Then
            m_objExportLog.AddToLog(MessageID.FN_PARAM_CHECK_RESELELR_FOLDER_SUCCEED)
            Return True
        Else
            m_objExportLog.AddToLog(MessageID.FN_EXIT_CHECK_RESELELR_FOLDER)
            Return False
        End If

    End Function

#End Region

End Class
