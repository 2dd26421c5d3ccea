Imports WindowsUtilityLib

''' <summary>
''' Imports one reseller's data once the reseller account exists: its logo, its sites and, when a
''' mail user file is given, the mail users of each site.
''' </summary>
Public Class ResellerImportManager
    Inherits ImportBase

    Private m_resellerName As String
    Dim m_reseller_UserID As String
    Dim m_reseller_Pwd As String
    ''' <summary>
    ''' Mail user file; when it is Nothing or empty, user import is skipped for every site.
    ''' </summary>
    Private m_MailUsrFile As String
    Private m_ToolPath As String

    Const RESELLERXMLFOLDERRELATIVEPATH As String = "\Resellers\Reseller Migration XMLs"
    Const RESELLERFOLDERRELATIVEPATH As String = "\Resellers"
    Const SITEXMLFOLDERRELATIVEPATH As String = "\Site Migration XMLs"
    Const SITEROOTPATH As String = "\Sites"


    ''' <summary>
    ''' Joined with the reseller's domain name to form the shared pool name.
    ''' </summary>
    Const SHARED_POOL_Prefix As String = "SHARED_POOL_"


    Public Sub New(ByVal RootFolderForImport As String, ByVal ResellerName As String, ByVal Reseller_UserID As String, ByVal Reseller_Password As String, ByVal MailuserFile As String, ByVal Toolpath As String)
        MyBase.New(RootFolderForImport, ResellerName, Reseller_UserID, Reseller_Password)
        ServerImportManager.m_objImportLog.AddToLog(3168, True, Nothing, Nothing, ResellerName)
        m_resellerName = ResellerName
        m_reseller_UserID = Reseller_UserID
        m_reseller_Pwd = Reseller_Password
        m_MailUsrFile = MailuserFile
        m_ToolPath = Toolpath
        ServerImportManager.m_objImportLog.AddToLog(3170, True, Nothing, Nothing, ResellerName)
    End Sub

    ''' <summary>
    ''' Imports the logo from Resellers\&lt;name&gt;\Logo\&lt;name&gt;.gif and then the sites.
    ''' Exceptions are logged as 4319 and not rethrown, so the caller's loop moves on to the next
    ''' reseller.
    ''' </summary>
    Public Sub ImportResellerData()
        Try
            ServerImportManager.m_objImportLog.AddToLog(3172, True, Nothing, Nothing, m_resellerName)

            ImportUserLogo(m_RootOfImportFolder & "\Resellers\" & m_resellerName & "\Logo\" & m_resellerName & ".gif")
            UpdateAllSiteDataAndGenerateCommands()
            ServerImportManager.m_objImportLog.AddToLog(3174, True, Nothing, Nothing, m_resellerName)
        Catch ex As Exception

            ServerImportManager.m_objImportLog.AddToLog(4319, False, ex.StackTrace, Nothing, m_resellerName)
        End Try
    End Sub
    Private Function GetResellerSiteMigrationXMLPath() As String
        ServerImportManager.m_objImportLog.AddToLog(3176, True, Nothing, Nothing, m_resellerName)
        ServerImportManager.m_objImportLog.AddToLog(3178, True, Nothing, Nothing, m_resellerName)
        Return m_RootOfImportFolder & RESELLERFOLDERRELATIVEPATH & "\" & m_resellerName & SITEXMLFOLDERRELATIVEPATH

    End Function
    ''' <summary>
    ''' The pool name and ID are resolved once and shared by every site of this reseller. Paths in
    ''' the site XMLs are rewritten to point into this reseller's Sites folder before any site is
    ''' read. Each subfolder of Sites is taken as a subscription name. A site already on the
    ''' appliance gets an error status. Otherwise its data is updated and, on success, its import
    ''' command and any FrontPage command are appended to m_CommandFilePath.
    ''' </summary>
    Private Function UpdateAllSiteDataAndGenerateCommands()

        Dim SubDirs() As String
        Dim SubscriptionName As String

        ServerImportManager.m_objImportLog.AddToLog(3180, True, Nothing, Nothing, m_resellerName)
        Dim strSharedPoolName As String, POOLID As Integer
        strSharedPoolName = GetSharedPoolName()
        POOLID = GetPoolID()

        'Replace all Folder path with Actual Folder path where XML files will reside

        ImportBase.UpdatePathInSiteMigrationXMLs(GetResellerSiteMigrationXMLPath(), m_RootOfImportFolder & RESELLERFOLDERRELATIVEPATH & "\" & m_resellerName & SITEROOTPATH)

        Dim SitePath As String
        SitePath = m_RootOfImportFolder & RESELLERFOLDERRELATIVEPATH & "\" & m_resellerName & SITEROOTPATH


        SubDirs = FolderManager.GetListOfSubDirectoryNames(SitePath)


        'For each folder extract domainname and read Subscription name, UpdateSiteInfo
        Dim index As Integer
        Dim SiteFolderPath, SiteCommand As String

        Dim objEPW40Data As New EPW40DataReader
        For index = 0 To SubDirs.Length - 1
            SubscriptionName = SubDirs(index)
            If objEPW40Data.ifSiteExists(SubscriptionName) = False Then
                SiteFolderPath = SitePath & "\" & SubscriptionName
                Dim SiteImporter As New SiteImportManager(SiteFolderPath, m_resellerName, POOLID, strSharedPoolName)

                If SiteImporter.UpdateSiteInfo() = True Then
                    SiteCommand = Me.GetCommandForImportSite((GetResellerSiteMigrationXMLPath() & "\") + SiteImporter.DomainName + ".xml", SiteImporter.DomainName)

                    'AppendToCommandBatchFile is not checked if Command is successful.
                    Me.AppendToCommandBatchFile(SiteCommand, m_CommandFilePath, SubscriptionName)
                    AppendFrontPageCmdIfEnabled(SiteFolderPath, SiteImporter.DomainName)
                End If

            Else
                ServerImportManager.m_objStatusLog.AddToStatusLog(LogManager.StatusFor.Site, SubscriptionName, "Site " & SubscriptionName & " already present.", ebaexceptiontype.error, "")
            End If


            ' Runs for every subscription, including ones already present on the appliance,
            ' whenever a mail user file was given.
            If Not (m_MailUsrFile Is Nothing) AndAlso m_MailUsrFile.Length > 0 Then

                Dim UserImmporter As New UserImportManager(m_resellerName, m_RootOfImportFolder, m_reseller_UserID, m_reseller_Pwd, SubscriptionName, m_MailUsrFile, m_ToolPath)
                UserImmporter.Importusers()
            End If
        Next
        ServerImportManager.m_objImportLog.AddToLog(3182, True, Nothing, Nothing, m_resellerName)

    End Function
    ''' <summary>
    ''' Directory.GetDirectories returns the full paths of the reseller folder's immediate
    ''' subfolders.
    ''' </summary>
    Private Function GetAllResellerSitesFolderPath() As String()
        ServerImportManager.m_objImportLog.AddToLog(3184, True, Nothing, Nothing, m_resellerName)
        ServerImportManager.m_objImportLog.AddToLog(3186, True, Nothing, Nothing, m_resellerName)

        Return System.IO.Directory.GetDirectories(Me.GetResellerFolderPath)
    End Function
    Private Function GetResellerFolderPath() As String
        ServerImportManager.m_objImportLog.AddToLog(3188, True, Nothing, Nothing, m_resellerName)
        ServerImportManager.m_objImportLog.AddToLog(3190, True, Nothing, Nothing, m_resellerName)


        Return m_RootOfImportFolder & RESELLERFOLDERRELATIVEPATH & "\" & m_resellerName

    End Function
    ''' <summary>
    ''' Example: a reseller domain of example.com gives SHARED_POOL_example.com.
    ''' </summary>
    Private Function GetSharedPoolName() As String
        ServerImportManager.m_objImportLog.AddToLog(3192, True, Nothing, Nothing, m_resellerName)
        Dim ResDomainName As String
        ResDomainName = GetResellerDomainName(m_RootOfImportFolder, m_resellerName)
        ServerImportManager.m_objImportLog.AddToLog(3194, True, Nothing, Nothing, m_resellerName)

        Return SHARED_POOL_Prefix & ResDomainName

    End Function
    ''' <summary>
    ''' Shared so that ResellerCollectionManager can call it without an instance. Reads the Name
    ''' property from &lt;name&gt;.xml in the migration XML folder and throws when that file is
    ''' missing.
    ''' </summary>
    Shared Function GetResellerDomainName(ByVal RootOfImportFolder As String, ByVal resellerName As String) As String
        ServerImportManager.m_objImportLog.AddToLog(3196, True, Nothing, Nothing, resellerName)

        Dim ResellerDocXML_FQN As String
        ResellerDocXML_FQN = RootOfImportFolder & RESELLERXMLFOLDERRELATIVEPATH & "\" & resellerName & ".xml"
        If FileManager.IsFilePresent(ResellerDocXML_FQN) Then
            Dim resellerXMLDoc As New System.Xml.XmlDocument
            Dim resellerDomainName As String
            resellerXMLDoc.Load(ResellerDocXML_FQN)
            resellerDomainName = resellerXMLDoc.SelectSingleNode("reseller/generalinfo/property[@name='Name']").InnerText
            ServerImportManager.m_objImportLog.AddToLog(3198, True, Nothing, Nothing, resellerName)

            Return resellerDomainName
        Else
            Throw New Exception("Reseller " & resellerName & " not present in folder path " & RootOfImportFolder & RESELLERXMLFOLDERRELATIVEPATH & ".")
        End If

    End Function
    ''' <summary>
    ''' Looks up the pool ID on the appliance by the reseller's domain name, which is read from the
    ''' reseller XML again.
    ''' </summary>
    Private Function GetPoolID() As Integer
        ServerImportManager.m_objImportLog.AddToLog(3200, True, Nothing, Nothing, m_resellerName)
        Dim objEPW40Data As New EPW40DataReader
        Dim resellerDomain As String
        resellerDomain = GetResellerDomainName(m_RootOfImportFolder, m_resellerName)
        ServerImportManager.m_objImportLog.AddToLog(3202, True, Nothing, Nothing, m_resellerName)

        Return objEPW40Data.GetPoolId(resellerDomain)
    End Function
End Class
