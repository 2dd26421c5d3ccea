' Runs a server import from an export folder. It sets a migration value in the local-machine
' registry, then imports appliance data and then resellers through their managers. Next it runs up
' to three batch files in a fixed order, and last it installs .pfx certificates into matching IIS
' sites and applies their SSL settings from an XML file. The shared import log must be assigned
' before Import is called, because every step reports through it. Failures in the batch step or
' the certificate step are logged and do not stop the run, and the migration value is removed
' again in Finally.
Imports WindowsUtilityLib

Public Class ServerImportManager
    Private m_RootOfImportFolder As String

    Private m_MailUserFile As String
    Private m_applianceUserId As String
    Private m_appliancePwd As String
    Private m_toolpath As String
    ''' <summary>
    ''' Shared, so every instance sees the value last written. Each constructor call resets it to
    ''' the Yes button value of TruncateUsernameMessage.BTNCLICK.
    ''' </summary>
    Public Shared m_ShowTruncateUserWindowMessage As Integer
    'Log manager. Expected that log is already initiated with file path and other parameter
    Public Shared m_objImportLog As LogManager = Nothing
    Public Shared m_objStatusLog As StatusLogManager = Nothing
    Const CommandFileName_Path As String = "\Command\Import.bat"
    Const COMMANDFILENAME_PATHPOSTIMPORT As String = "\Command\PostImport.bat"
    Const DatabaseFileRelativePath As String = "\Database\MigrationLog.mdb"
    Const DNSCOMMANDFILEPATH As String = "\Command\ImportDNS.bat"
    ''' <summary>
    ''' Unlike the other paths this is a shared field, not a constant, so other code can change it.
    ''' It is used when deleting, appending to and running the adjust batch file.
    ''' </summary>
    Public Shared COMMANDFILEADJUSTQUOTAFILE As String = "\Command\AdjustReseller.bat"

    Public Sub New(ByVal RootOfImportFolder As String, ByVal MailuserFile As String, ByVal applianceUserId As String, ByVal applianceUserPwd As String, ByVal toolpath As String)
        m_RootOfImportFolder = RootOfImportFolder

        ' The export writes MailUserFile.txt only when it was given a mail-user file.
        If FileManager.IsFilePresent(MailuserFile) Then m_MailUserFile = MailuserFile
        m_applianceUserId = applianceUserId
        m_appliancePwd = applianceUserPwd
        m_toolpath = toolpath
        m_ShowTruncateUserWindowMessage = TruncateUsernameMessage.BTNCLICK.Yes
    End Sub

    Public Function Import()
        Dim objApplianceManager As ApplianceImportManager
        Dim objResellerManager As ResellerCollectionManager
        m_objImportLog.AddToLog(3000, True, Nothing, Nothing, Nothing)
        Try
            'Cleanup old command files if OS admin has not started server cleanup
            DeleteCommandFiles()
            CreateMigrationRegistrykey()
            ' A lookup failure other than key-not-found is not caught here and ends the import
            ' through the outer Catch.
            If IsKeyPresentMinonexMigrationTool() = True Then
                'this means old machine has minonex migration tools
                'so we have to put Net Stop while executing any mapi command
                AppendNetStopCommandToAllBatchFiles()
            End If

            objApplianceManager = New ApplianceImportManager(m_RootOfImportFolder, m_MailUserFile, m_applianceUserId, m_appliancePwd, m_toolpath)
            objApplianceManager.ImportApplianceData()

            objResellerManager = New ResellerCollectionManager(m_RootOfImportFolder, m_MailUserFile, m_applianceUserId, m_appliancePwd, m_toolpath)
            objResellerManager.ImportResellers()

            'after import of resellers if the import.bat present
            Try
                If FileManager.IsFilePresent(m_RootOfImportFolder & CommandFileName_Path) = True Then
                    m_objImportLog.SetProgressLabelTextForCmdExecution = LogManager.m_batchFileText
                    ' The path is wrapped in quotes so a root folder with spaces still works.
                    ' Passing True for Wait blocks until the batch file exits, which keeps the
                    ' three files strictly in sequence.
                    Shell("""" & m_RootOfImportFolder & CommandFileName_Path & """", AppWinStyle.Hide, True)
                    m_objImportLog.SetProgressLabelTextForCmdExecution = LogManager.m_batchFileCompletedText
                End If
                ' The migration value is cleared after Import.bat and before PostImport.bat, so
                ' the post-import and adjust files run without it.
                DeleteMigrationRegistrykey()
                If FileManager.IsFilePresent(m_RootOfImportFolder & COMMANDFILENAME_PATHPOSTIMPORT) = True Then
                    m_objImportLog.SetProgressLabelTextForCmdExecution = LogManager.m_batchFileText
                    Shell("""" & m_RootOfImportFolder & COMMANDFILENAME_PATHPOSTIMPORT & """", AppWinStyle.Hide, True)
                    m_objImportLog.SetProgressLabelTextForCmdExecution = LogManager.m_batchFileCompletedText
                End If
                If FileManager.IsFilePresent(m_RootOfImportFolder & COMMANDFILEADJUSTQUOTAFILE) = True Then
                    m_objImportLog.SetProgressLabelTextForCmdExecution = LogManager.m_batchFileText
                    Shell("""" & m_RootOfImportFolder & COMMANDFILEADJUSTQUOTAFILE & """", AppWinStyle.Hide, True)
                    m_objImportLog.SetProgressLabelTextForCmdExecution = LogManager.m_batchFileCompletedText
                End If

            Catch ex As Exception
                m_objImportLog.AddToLog(4322, False, ex.StackTrace, Nothing, Nothing)
            End Try


            'Import SSL Certificates
            Try
                ' An exception for one certificate ends the loop, so later certificates are not
                ' imported.
                ImportSSLCertificates(objApplianceManager, objResellerManager)
            Catch ex As Exception
                m_objImportLog.AddToLog(4322, False, ex.StackTrace, Nothing, Nothing)
            End Try

            m_objImportLog.AddToLog(3002, True, Nothing, Nothing, Nothing)
        Catch ex As Exception
            ' An exception from the managers or the registry setup lands here with its stack
            ' trace, and the batch and certificate steps are skipped.
            m_objImportLog.AddToLog(4322, False, ex.StackTrace, Nothing, Nothing)
        Finally
            DeleteMigrationRegistrykey()

            'Destroying the Appliance object before returning
            objApplianceManager = Nothing
            objResellerManager = Nothing
        End Try

    End Function

    Public Sub CreateMigrationRegistrykey()
        Dim objRegHelper As RegistryHelper
        objRegHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        objRegHelper.CreateNameValuePair("SOFTWARE\Minonex\WEBppliance", "Migration", "1")
    End Sub

    Public Sub DeleteMigrationRegistrykey()
        Dim objRegHelper As RegistryHelper

        objRegHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        objRegHelper.Deletevalue("SOFTWARE\Minonex\WEBppliance", "Migration")
    End Sub

    Private Function ImportSSLCertificates(ByVal applianceManager As ApplianceImportManager, ByVal resellerManager As ResellerCollectionManager)
        'Import all pfx files from the services\ webhosting directory from backup
        'Get Domain Name from the pfx File path...this domain name is required as import code checks
        'the existence of the domainName in IIS metabase

        Dim alSSLCertificatePath As New ArrayList
        ' Fills the list with the paths of .pfx files found under the import root.
        FileManager.GetFileListOfGivenExtension("pfx", m_RootOfImportFolder, alSSLCertificatePath)
        Dim aSSLCertificatePaths As Object

        ' Held as Object, so Length and indexing below are resolved by late binding.
        aSSLCertificatePaths = alSSLCertificatePath.ToArray()

        Dim iterator As Integer

        ' With no .pfx files the upper bound is -1 and the loop body never runs.
        For iterator = 0 To aSSLCertificatePaths.Length - 1
            Dim sslCertPath As String
            sslCertPath = aSSLCertificatePaths(iterator).ToString()

            Dim DomainName As String
            DomainName = GetDomainNameFromSSLPath(sslCertPath)

            Dim objIISManager As IISHelper

            objIISManager = New IISHelper(Utility.GetServerName(), DomainName, False, IISHelper.IISSERVICES.HTTP)

            ' Certificates whose file name matches no existing IIS site are skipped silently.
            If IsNothing(objIISManager.GetSiteIDFromName()) = False Then
                ImportSSLForSite(sslCertPath, DomainName)
            End If
        Next
    End Function


    Private Function GetDomainNameFromSSLPath(ByVal sslCertPath As String) As String

        sslCertPath = sslCertPath.Replace("\Services\WebHosting_2.0.0\w3svc_2.0.0\wwwroot", "")
        ' This keeps only the file name after the last separator. For example,
        ' "C:\Imp\Services\WebHosting_2.0.0\w3svc_2.0.0\wwwroot\site.example.pfx" becomes
        ' "site.example.pfx" here and "site.example" on the next line.
        sslCertPath = sslCertPath.Substring(sslCertPath.LastIndexOfAny({"\"c, IO.Path.DirectorySeparatorChar}) + 1)
        ' LastIndexOf is case-sensitive here. A name ending in ".PFX" gives -1, and Substring then
        ' throws, which stops the certificate loop.
        sslCertPath = sslCertPath.Substring(0, sslCertPath.LastIndexOf(".pfx"))
        Return sslCertPath
    End Function

    Private Function ImportSSLForSite(ByVal certPath As String, ByVal domainName As String)
        'Import the cert using COM Object
        Dim objIISHelper As IISHelper

        objIISHelper = New IISHelper(Utility.GetServerName(), domainName, True, IISHelper.IISSERVICES.HTTP)
        ' The site is looked up again through a helper built with True as its third argument, and
        ' nothing is imported if no site ID is found.
        If IsNothing(objIISHelper.GetSiteIDFromName()) = False Then

            Dim objCertObj As New CERTOBJLib.IISCertObj

            objCertObj.ServerName = Utility.GetServerName()
            objCertObj.UserName = "minonex"
            ' The passwords are settings of the tool (its .exe.config); the .pfx password is the one
            ' the export protected the file with.
            objCertObj.UserPassword = Configuration.ConfigurationManager.AppSettings("CertificateUserPassword")
            ' The metabase path is formed from the site ID. A site with ID 3 gives "W3svc/3".
            objCertObj.InstanceName = "W3svc/" & objIISHelper.GetSiteIDFromName()
            objCertObj.Import(certPath, Configuration.ConfigurationManager.AppSettings("CertificatePassword"), True, True)
            'Update the SSL properties of the site
            UpdateSSLProperties(domainName, objIISHelper)
        End If
    End Function

    ''' <summary>
    ''' This re-reads SSLProperties.xml for every certificate. Each Domain node whose Name matches
    ''' is applied, so a later duplicate wins. If nothing matches, the site's SSL settings stay
    ''' unchanged. A missing child element or a non-numeric AccessFlags throws, which stops the
    ''' remaining certificates.
    ''' </summary>
    Private Function UpdateSSLProperties(ByVal domainName As String, ByRef objIISHelper As IISHelper) As Integer
        Dim xmlDoc As New Xml.XmlDocument
        ' With no resolver, external DTDs and entities referenced by the file are not fetched
        ' while loading.
        xmlDoc.XmlResolver = Nothing
        ' A missing or malformed SSLProperties.xml throws here.
        xmlDoc.Load(m_RootOfImportFolder & "\Command\SSLProperties.xml")

        Dim xmlNodeList As Xml.XmlNodeList
        ' Selects Domain elements directly under a root element named SSLData. Any other root
        ' yields an empty list, so no properties change.
        xmlNodeList = xmlDoc.SelectNodes("SSLData/Domain")

        Dim node As Xml.XmlNode

        For Each node In xmlNodeList
            ' Under VB's default binary comparison the name must match exactly, including case.
            If node("Name").InnerText = domainName Then
                Dim accessFlags As Integer
                ' CInt also accepts numeric text with a fractional part and rounds it, so "512.6"
                ' becomes 513.
                accessFlags = CInt(node("AccessFlags").InnerText)
                objIISHelper.SetSSLAccessFlagsProperty(accessFlags)
                Dim sslPort As String
                sslPort = node("SSLPort").InnerText
                ' The port text is passed through unchanged, without validation.
                objIISHelper.SetSSLPort(sslPort)
            End If
        Next

    End Function

    Private Function IsKeyPresentMinonexMigrationTool() As Boolean
        Dim objRegHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        Try
            objRegHelper.SetRegistryKeyObject("SOFTWARE\Minonex\WEBppliance\MinonexMigrationTool")
        Catch ex As RegistryHelperExceptions.RegistryKeyNotFound
            ' Only a missing key counts as absent. Any other registry error propagates to the
            ' caller.
            Return False
        End Try
        Return True

    End Function

    Private Sub AppendNetStopCommandToAllBatchFiles()
        Dim strNetStopCmd As String
        ' Appended as the last line of each file, so the service stop runs after that file's other
        ' commands.
        strNetStopCmd = "Net Stop MinonexProvisionEngine"
        FileManager.AppendToFile(strNetStopCmd, m_RootOfImportFolder & "\Command\Reseller.bat")
        FileManager.AppendToFile(strNetStopCmd, m_RootOfImportFolder & "\Command\Import.bat")
        FileManager.AppendToFile(strNetStopCmd, m_RootOfImportFolder & COMMANDFILEADJUSTQUOTAFILE)
    End Sub

    Private Function DeleteCommandFiles()
        ' These are the same three files that AppendNetStopCommandToAllBatchFiles writes to.
        FileManager.DeleteFile(m_RootOfImportFolder & "\Command\Reseller.bat")
        FileManager.DeleteFile(m_RootOfImportFolder & "\Command\Import.bat")
        FileManager.DeleteFile(m_RootOfImportFolder & COMMANDFILEADJUSTQUOTAFILE)
    End Function

End Class
