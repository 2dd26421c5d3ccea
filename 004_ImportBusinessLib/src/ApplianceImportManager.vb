Option Explicit On 

Imports System
Imports WindowsUtilityLib

''' <summary>
''' Drives an import from the Appliance subtree of the import folder. It registers ODBC data
''' sources, queues a logo command, rewrites the site migration XMLs, and then appends one ImportObj
''' command per new site to Import.bat. When a mail user file is given, it also runs a user import
''' for every site folder.
''' </summary>
Public Class ApplianceImportManager
    Inherits ImportBase

#Region "Private member variables"
    ''' <summary>
    ''' The fixed pool number handed to each SiteImportManager and returned by GetPoolID.
    ''' </summary>
    Private Const m_PoolID As Integer = 1
    Private m_RootOfImportFolderpath As String
    ''' <summary>
    ''' When Nothing or empty, the per-site user import in UpdateAllSiteDataAndGenerateCommands is
    ''' skipped.
    ''' </summary>
    Private m_MailUserFile As String

    ''' <summary>
    ''' The same credentials go to the base class as the site owner and, per site, to
    ''' UserImportManager.
    ''' </summary>
    Private m_Appl_Userid As String
    Private m_Appl_Pwd As String
    Private m_toolpath As String

    Private Const ODBCRELATIVEPATH As String = "\ODBC"
    Private Const ODBCFILENAME As String = "ApplianceODBCDsn.xml"
    ''' <summary>
    ''' This folder sits under the import root, not under the Appliance folder, so
    ''' GetApplianceSiteMigrationXMLPath appends it straight to m_RootOfImportFolder.
    ''' </summary>
    Private Const SITEMIGRATIONXMLRELATIVEPATH As String = "\Appliance\Site Migration XMLs"
    Private Const APPLIANCESITERELATIVEPATH As String = "\Sites"
    Private Const WEBHOSTINGFOLDERRELATIVEPATH As String = "\Services\WebHosting_2.0.0"
#End Region

#Region "Public Functions/Properties"
    ''' <summary>
    ''' Checks the credentials by binding to the local account through ADSI and changing its
    ''' password to the same value. The change succeeds only when the old password matches, so
    ''' success means the pair is valid and the password itself is left as it was.
    ''' </summary>
    Public Shared Function IsApplianceAdminValid(ByVal UserId As String, ByVal P_pwd As String) As Boolean
        Dim obj As System.Object = Nothing
        Try
            obj = GetObject("WinNT://" & System.Environment.MachineName & "/" & UserId & ",user")
            ' The old and new password are the same, so a successful call leaves the account
            ' unchanged.
            obj.changepassword(P_pwd, P_pwd)
            obj.setinfo()
            Return True

        Catch excUnAuthorized As System.Runtime.InteropServices.COMException
            ' Only this COM error code returns early; any other COMException falls through to the
            ' final Return False.
            If excUnAuthorized.ErrorCode = -2147024810 Then
                Return False
            End If

        Catch exCreateAciveXComponentFail As System.Exception
            ' Compares the exact text of the message, so a differently worded failure still
            ' reaches the final Return False.
            If exCreateAciveXComponentFail.Message = "Cannot create ActiveX component." Then
                Return False
            End If

        Finally
            obj = Nothing
        End Try

        ' Only a sign-in that went through counts; any other error refuses the credentials too.
        Return False
    End Function

    Public Sub New(ByVal RootOfImportFolder As String, ByVal mailuserfile As String, _
                    ByVal Appliance_UserID As String, ByVal Appliance_Password As String, ByVal toolapth As String)
        ' The "@ApplianceAdmin@" owner name is the marker that makes GetLogFileName and
        ' ImportUserLogo use the APPLIANCE prefix for log files.
        MyBase.New(RootOfImportFolder, "@ApplianceAdmin@", Appliance_UserID, Appliance_Password)
        ServerImportManager.m_objImportLog.AddToLog(3028, True)
        m_RootOfImportFolderpath = RootOfImportFolder
        m_MailUserFile = mailuserfile
        m_Appl_Userid = Appliance_UserID
        m_Appl_Pwd = Appliance_Password
        m_toolpath = toolapth
        ServerImportManager.m_objImportLog.AddToLog(3030, True)
    End Sub

    Public Sub ImportApplianceData()
        Dim objApplianceODBCImportHelper As ApplianceODBCImportHelper
        Try
            ServerImportManager.m_objImportLog.AddToLog(3032, True)

            ' Nothing is imported unless the Appliance folder exists, so a backup without that
            ' folder only produces the two log entries.
            If IsApplianceInformationPresent() = True Then
                ' The helper gets the import root and appends "\Appliance\ODBC" itself.
                objApplianceODBCImportHelper = New ApplianceODBCImportHelper(m_RootOfImportFolder)
                objApplianceODBCImportHelper.ImportApplianceDSNs()

                'Import Logo
                ImportUserLogo(m_RootOfImportFolder & "\Appliance\Logo\Logo.gif")

                'For Appliance there is one more path change required for its site migration xml
                ImportBase.UpdatePathInSiteMigrationXMLs(GetApplianceSiteMigrationXMLPath(), GetApplianceFolderPath() & APPLIANCESITERELATIVEPATH)
                ' The XMLs are rewritten before this call, so each command appended here points at
                ' an XML that already holds the updated ExportImportPath. The logo command was
                ' appended earlier, so it comes before the site commands in Import.bat.
                UpdateAllSiteDataAndGenerateCommands()
            End If


            ServerImportManager.m_objImportLog.AddToLog(3034, True)
        Catch exc As System.Exception
            ' Any failure is logged with its stack trace and stops the rest of the import. Lines
            ' already appended to the batch file stay there.
            ServerImportManager.m_objImportLog.AddToLog(4321, False, exc.StackTrace)
        End Try
    End Sub
#End Region


#Region "Private functions"
    ''' <summary>
    ''' Only the folder's presence is tested; an empty Appliance folder still counts as present.
    ''' </summary>
    Private Function IsApplianceInformationPresent() As Boolean
        Dim appFolderPath As String
        appFolderPath = GetApplianceFolderPath()
        If FolderManager.IsFolderPresent(appFolderPath) = True Then
            Return True
        End If
        Return False
    End Function

    Private Function GetApplianceSiteMigrationXMLPath() As String
        ServerImportManager.m_objImportLog.AddToLog(3036, True)
        ServerImportManager.m_objImportLog.AddToLog(3038, True)
        Return m_RootOfImportFolder & SITEMIGRATIONXMLRELATIVEPATH
    End Function

    ''' <summary>
    ''' For each subfolder of Appliance\Sites, checks whether the site already exists. For a new
    ''' site, it builds a SiteImportManager and, if the site data updates, appends the import
    ''' command and any FrontPage command. Sites that already exist get an error row in the status
    ''' log instead. It returns no value.
    ''' </summary>
    Private Function UpdateAllSiteDataAndGenerateCommands()
        Dim siteRootFolder As String
        Dim siteFolder As String
        Dim siteMigrationXMLPath As String
        Dim command As String
        Dim siteOjb As SiteImportManager
        Dim site As String
        Dim sites As String()
        Dim exc As System.Exception
        Dim objReader As New EPW40DataReader

        ServerImportManager.m_objImportLog.AddToLog(3040, True)
        siteFolder = GetApplianceFolderPath() & APPLIANCESITERELATIVEPATH
        ' This value is replaced for each site inside the loop.
        siteMigrationXMLPath = GetApplianceSiteMigrationXMLPath()


        'Fetch all sites that needs to be imported for this Backup
        sites = GetAllApplianceSites()

        Try
            ' One exception inside the loop ends the whole loop, so the sites after it are not
            ' processed.
            For Each site In sites

                'Check whether site is already existing or not
                If objReader.ifSiteExists(site) = False Then

                    siteRootFolder = siteFolder & "\" & site
                    ' The XML name is the folder name plus ".xml"; for example, site folder
                    ' "example.com" maps to "...\Site Migration XMLs\example.com.xml".
                    siteMigrationXMLPath = GetApplianceSiteMigrationXMLPath() & "\" & site & ".xml"

                    siteOjb = New SiteImportManager(siteRootFolder, "@ApplianceAdmin@", m_PoolID, GetSharedPoolName)

                    ' If UpdateSiteInfo returns False, no command is written for the site and it
                    ' is silently passed over.
                    If siteOjb.UpdateSiteInfo() = True Then

                        'Create Command to import this site and append the same in the command batch file
                        command = GetCommandForImportSite(siteMigrationXMLPath, CType(siteOjb.DomainName, String))
                        ' The domain name from the site object, not the folder name, names the log
                        ' file and the status row.
                        AppendToCommandBatchFile(command, m_CommandFilePath, CType(siteOjb.DomainName, String))

                        'Enable Frontpage, if it is enabled on the site
                        AppendFrontPageCmdIfEnabled(siteRootFolder, CType(siteOjb.DomainName, String))
                    End If

                    siteOjb = Nothing

                Else
                    ' error is the enum value the status reader treats as skipped.
                    ServerImportManager.m_objStatusLog.AddToStatusLog(LogManager.StatusFor.Site, site, "Site " + site + " already present.", ebaexceptiontype.error)
                End If
                'Add all the user into the site
                If Not (m_MailUserFile Is Nothing) Then
                    ' This runs for every site folder, including ones reported as already present.
                    If m_MailUserFile.Length > 0 Then
                        Dim objUserImportManager As New UserImportManager("@ApplianceAdmin@", m_RootOfImportFolder, m_Appl_Userid, m_Appl_Pwd, site, m_MailUserFile, m_toolpath)
                        objUserImportManager.Importusers()
                    End If
                End If
            Next

            ServerImportManager.m_objImportLog.AddToLog(3042, True)

        Catch exc
            ' site holds the site being processed when the failure happened, which identifies it
            ' in the log.
            ServerImportManager.m_objImportLog.AddToLog(4348, False, exc.StackTrace, site)
        End Try
    End Function

    Private Function GetAllApplianceSites() As String()
        ServerImportManager.m_objImportLog.AddToLog(3044, True)
        ServerImportManager.m_objImportLog.AddToLog(3046, True)

        ' The folder names under Appliance\Sites are the site names used throughout the import.
        Return FolderManager.GetListOfSubDirectoryNames(GetApplianceFolderPath() & APPLIANCESITERELATIVEPATH)
    End Function

    Private Function GetApplianceFolderPath() As String

        ServerImportManager.m_objImportLog.AddToLog(3048, True)
        ServerImportManager.m_objImportLog.AddToLog(3050, True)

        Return m_RootOfImportFolder & "\Appliance"
    End Function

    Public Function GetPoolID() As Integer
        ServerImportManager.m_objImportLog.AddToLog(3052, True)
        ServerImportManager.m_objImportLog.AddToLog(3054, True)
        Return m_PoolID
    End Function

    Public ReadOnly Property GetSharedPoolName() As String
        Get
            ' For a server named WEB01, this returns "SHARED_POOL_WEB01".
            Return "SHARED_POOL_" & Utility.GetServerName()
        End Get
    End Property

#End Region
End Class

''' <summary>
''' Reads Appliance\ODBC\ApplianceODBCDsn.xml under the import root. For each ApplianceData/ODBC
''' entry, it creates a registry DSN from its RegDetails node according to its Type.
''' </summary>
Public Class ApplianceODBCImportHelper

    Private m_rootPathForImport As String
    Private Const m_odbcFileName As String = "ApplianceODBCDsn.xml"
    Private Const m_odbcPath As String = "\Appliance\ODBC"

    Public Sub New(ByVal RootPathForImport As String)
        m_rootPathForImport = RootPathForImport
    End Sub

    Public Sub ImportApplianceDSNs()
        Dim objXMLDoc As System.Xml.XmlDocument
        Dim objDSNArrayNodes As System.Xml.XmlNodeList
        Dim dsndataNode As System.Xml.XmlNode
        Dim odbcType As String
        Dim xmlRegNode As System.Xml.XmlNode
        Dim objSQLDSN As SQLServerDSNData
        Dim objAccessDSN As AccessDSNData
        ' When the folder or the file is missing, the method returns without doing anything.
        If IfExistsODBCInformation() = True Then
            objXMLDoc = New System.Xml.XmlDocument()
            objXMLDoc.Load(m_rootPathForImport & m_odbcPath & "\" & m_odbcFileName)
            ' The path is relative to the document, so the root element must be ApplianceData.
            objDSNArrayNodes = objXMLDoc.SelectNodes("ApplianceData/ODBC")
            For Each dsndataNode In objDSNArrayNodes
                ' An ODBC entry without a Type child makes SelectSingleNode return Nothing and
                ' throws here.
                odbcType = dsndataNode.SelectSingleNode("Type").InnerText
                xmlRegNode = dsndataNode.SelectSingleNode("RegDetails")
                ' The comparison is exact, so types other than "SQL" and "ACCESS", including other
                ' casings, are ignored.
                If odbcType = "SQL" Then
                    objSQLDSN = New SQLServerDSNData(xmlRegNode)
                    objSQLDSN.CreateSQLDSNInRegistry()
                ElseIf odbcType = "ACCESS" Then
                    objAccessDSN = New AccessDSNData(xmlRegNode)
                    objAccessDSN.CreateAccessDSNInRegistry()
                End If
            Next
        End If
    End Sub

    Private Function IfExistsODBCInformation()
        Dim odbcFolderPath As String
        odbcFolderPath = m_rootPathForImport & m_odbcPath
        ' AndAlso skips the file check when the folder is absent.
        If FolderManager.IsFolderPresent(odbcFolderPath) = True AndAlso FileManager.IsFilePresent(odbcFolderPath & "\" & m_odbcFileName) = True Then
            Return True
        End If
        Return False
    End Function
End Class

Public Class MinonexProImportExceptionList
    Public Class DomainNameNotFound
        Inherits Exception
        Private m_message As String

        Public Sub New(ByVal strMessage As String)
            m_message = strMessage
        End Sub
        ''' <summary>
        ''' Returns the text passed to the constructor rather than the message held by the base
        ''' Exception.
        ''' </summary>
        Public Overrides ReadOnly Property Message() As String
            Get
                Return (m_message)
            End Get

        End Property
    End Class

    Public Class SiteInfoXMLNotFound
        Inherits Exception
        Private m_message As String

        Public Sub New(ByVal strMessage As String)
            m_message = strMessage
        End Sub
        Public Overrides ReadOnly Property Message() As String
            Get
                Return (m_message)
            End Get

        End Property
    End Class
End Class

''' <summary>
''' Holds the import root and the site owner credentials, and builds batch command lines for
''' ImportObj, AddObj, FrontPage fixes and logo import. Each command line's output is redirected to
''' a log file under ImportLog.
''' </summary>
Public Class ImportBase
#Region "Protected variables"
    Protected m_RootOfImportFolder As String
    Protected m_SiteOwnerName As String
    Protected m_siteOwner_userID As String
    Protected m_siteOwner_password As String
    ''' <summary>
    ''' Path of Import.bat in the Command folder; the site, FrontPage and logo commands are all
    ''' appended here.
    ''' </summary>
    Protected m_CommandFilePath As String
    Protected m_CommandFilePathPostMigration As String
#End Region

#Region "Private member variables"
    Private Const BATCHFILENAME As String = "\Import.bat"
    Private Const POSTBATCHFILENAME As String = "\PostImport.bat"

    Private Const COMMANDFOLDERRELATIVEPATH As String = "\Command"
    Private Const ImportLogFolderRelativePath As String = "\ImportLog"

    Shared m_SiteDataPath As String = Nothing
#End Region

#Region "Public functions/Properties"
    Public Sub New(ByVal RootOfImportFolder As String, ByVal SiteOwnerName As String, _
                    ByVal SiteOwner_UserID As String, ByVal SiteOwner_Password As String)
        m_RootOfImportFolder = RootOfImportFolder
        m_SiteOwnerName = SiteOwnerName
        m_siteOwner_userID = SiteOwner_UserID
        m_siteOwner_password = SiteOwner_Password
        ' Both paths are fixed at construction, so later changes to m_RootOfImportFolder do not
        ' move the batch files.
        m_CommandFilePath = GetCommandFolderPath() & BATCHFILENAME
        m_CommandFilePathPostMigration = GetCommandFolderPath() & POSTBATCHFILENAME
    End Sub


    Private Function GetCommandFolderPath() As String
        ServerImportManager.m_objImportLog.AddToLog(3056, True)
        ServerImportManager.m_objImportLog.AddToLog(3058, True)
        Return m_RootOfImportFolder & COMMANDFOLDERRELATIVEPATH
    End Function

    ''' <summary>
    ''' Loads each file in the folder as XML and sets the first ExportImportPath property to the
    ''' sites root plus the file's base name, then saves the file in place. A file that lacks that
    ''' property makes Item(0) return Nothing and throws, which stops the remaining files.
    ''' </summary>
    Shared Sub UpdatePathInSiteMigrationXMLs(ByVal SiteMigrationXMLPath As String, ByVal sitesRootPath As String)
        Dim xmlFile As String
        Dim idxChar As Integer
        Dim dirFiles() As String
        Dim strFileName As String
        Dim xmlDoc As System.Xml.XmlDocument
        ServerImportManager.m_objImportLog.AddToLog(3012, True)
        dirFiles = System.IO.Directory.GetFiles(SiteMigrationXMLPath)
        xmlDoc = New System.Xml.XmlDocument

        For Each xmlFile In dirFiles
            xmlDoc.Load(xmlFile)
            ' Accepts either a backslash or the platform separator, so the name is split correctly
            ' on both.
            idxChar = xmlFile.LastIndexOfAny({"\"c, IO.Path.DirectorySeparatorChar})
            ' The substring keeps the leading separator. For "...\example.com.xml" it gives
            ' "\example.com.xml", and after the extension is removed the result is sitesRootPath &
            ' "\example.com".
            strFileName = xmlFile.Substring(idxChar)
            ' Only the last dot is removed, so dotted domain names keep their inner dots.
            idxChar = strFileName.LastIndexOf(".")
            strFileName = strFileName.Substring(0, idxChar)
            xmlDoc.SelectNodes("orglist/org/property[@name='ExportImportPath']").Item(0).InnerText = sitesRootPath & strFileName
            xmlDoc.Save(xmlFile)

        Next
        ServerImportManager.m_objImportLog.AddToLog(3014, True)
    End Sub

    Public Function GetCommandForImportSite(ByVal SiteMigrationXML_FQName As String, ByVal DomainName As String) As String
        Dim LogFileName As String
        Dim command As System.Text.StringBuilder

        ServerImportManager.m_objImportLog.AddToLog(3016, True)

        command = New System.Text.StringBuilder("")
        ' Every argument goes through QuoteForBatch, so spaces, quotes and percent signs in paths
        ' or passwords cannot split the line or expand as batch variables.
        command.Append("Call " & QuoteForBatch(EPW40DataReader.GetEPW40CLIPath() & "\ImportObj.exe") & " -t org -f " & QuoteForBatch(SiteMigrationXML_FQName) & " -u " & QuoteForBatch(m_siteOwner_userID) & " -p " & QuoteForBatch(m_siteOwner_password))
        LogFileName = GetLogFileName(DomainName)
        command.Append(" > " & QuoteForBatch(LogFileName))
        ServerImportManager.m_objImportLog.AddToLog(3018, True)
        Return command.ToString
    End Function

    ''' <summary>
    ''' Arg is inserted without quoting, so it must be a single plain token.
    ''' </summary>
    Public Function GetCommandForImportUserOrTemplate(ByVal Arg As String, ByVal UserMigrationXML As String, ByVal DomainName As String, ByVal Siteadmin As String, ByVal siteAdminPwd As String) As String
        Dim LogFileName As String
        Dim command As New System.Text.StringBuilder("")

        command.Append("Call " & QuoteForBatch(EPW40DataReader.GetEPW40CLIPath() & "\AddObj.exe") & " -t " & Arg & " -f " & QuoteForBatch(UserMigrationXML) & " -u " & QuoteForBatch(Siteadmin) & " -p " & QuoteForBatch(siteAdminPwd))
        LogFileName = GetLogFileName(DomainName)
        command.Append(" > " & QuoteForBatch(LogFileName))
        Return command.ToString
    End Function

    Public Sub AppendFrontPageCmdIfEnabled(ByVal siteRootFolder As String, ByVal DomainName As String)
        If SiteImportManager.IsFrontPageEnabled(siteRootFolder) = True Then
            Dim strPath As String = ImportInputChecker.ToolPath
            Dim strCmd As String = "cscript.exe /nologo " + QuoteForBatch(strPath + "\bin\fixfp.vbs") + " " + QuoteForBatch(DomainName)
            Dim strLogFileName As String = "Frontpage_" + DomainName + ".txt"
            ' Produces a line such as cscript.exe /nologo "tool\bin\fixfp.vbs" "example.com" >
            ' "root\ImportLog\Frontpage_example.com.txt".
            strCmd = strCmd + " > " + QuoteForBatch(m_RootOfImportFolder & ImportLogFolderRelativePath & "\" + strLogFileName)
            FileManager.AppendToFile(strCmd, m_CommandFilePath)
        End If
    End Sub

    ''' <summary>
    ''' Removes CR and LF, doubles % and ", and wraps the result in quotes. For example, 50%"off
    ''' becomes "50%%""off". A Nothing value becomes "".
    ''' </summary>
    Friend Shared Function QuoteForBatch(ByVal value As String) As String
        Dim text As String = If(value, String.Empty)
        text = text.Replace(vbCr, String.Empty).Replace(vbLf, String.Empty)
        text = text.Replace("%", "%%").Replace("""", """""")
        Return """" & text & """"
    End Function

    ''' <summary>
    ''' For root C:\Imp and domain example.com, the appliance owner gets
    ''' C:\Imp\ImportLog\APPLIANCE_example.com.txt; other owners get their own name as the prefix.
    ''' </summary>
    Private Function GetLogFileName(ByVal domainName As String) As String
        If m_SiteOwnerName = "@ApplianceAdmin@" Then
            Return m_RootOfImportFolder & "\ImportLog\" & "APPLIANCE" & "_" & domainName & ".txt"
        Else
            Return m_RootOfImportFolder & "\ImportLog\" & m_SiteOwnerName & "_" & domainName & ".txt"
        End If
    End Function

    ''' <summary>
    ''' Writes the command and then records an informed row whose log file matches the redirect
    ''' target built by GetCommandForImportSite for the same domain.
    ''' </summary>
    Public Function AppendToCommandBatchFile(ByVal Command As String, ByVal CommandFileFQName As String, ByVal domainName As String)
        Dim LogFileName As String
        ServerImportManager.m_objImportLog.AddToLog(3020, True)
        FileManager.AppendToFile(Command, CommandFileFQName)
        LogFileName = GetLogFileName(domainName)
        ServerImportManager.m_objStatusLog.AddToStatusLog(LogManager.StatusFor.Site, domainName, "Importing site " & domainName, ebaexceptiontype.informed, LogFileName)
        ServerImportManager.m_objImportLog.AddToLog(3022, True)
    End Function

    Public Function AppendToUserImportCommandBatchFile(ByVal Command As String, ByVal CommandFileFQName As String, ByVal domainName As String, ByVal UserName As String)
        Dim LogFileName As String
        ' Joins domain and user, so each user gets a separate log file, such as
        ' OWNER_example.com_jane.txt.
        LogFileName = GetLogFileName(domainName & "_" & UserName)
        FileManager.AppendToFile(Command, CommandFileFQName)
        ' StrComp here is case-sensitive, so only the exact name "userTemplate" is kept out of the
        ' status log.
        If (StrComp(UserName, "userTemplate") <> 0) Then
            ServerImportManager.m_objStatusLog.AddToStatusLog(LogManager.StatusFor.User, UserName + "@" + domainName, "Importing user " & UserName & " for site " & domainName, ebaexceptiontype.informed, LogFileName)
        End If
    End Function


    ''' <summary>
    ''' Queues the logo import only when both the logo file and ImportLogo.exe exist; otherwise
    ''' nothing is appended. It returns no value.
    ''' </summary>
    Public Function ImportUserLogo(ByVal logoFile_FQN As String)

        Dim command, LogFileName As String
        If FileManager.IsFilePresent(logoFile_FQN) = True Then
            Dim logoToolPath = ImportInputChecker.ToolPath
            Dim strLogoTool As String = logoToolPath & "\bin\ImportLogo.exe"

            If FileManager.IsFilePresent(strLogoTool) Then
                command = "Call " + QuoteForBatch(strLogoTool) + " -u " + QuoteForBatch(m_siteOwner_userID) + " -f " + QuoteForBatch(logoFile_FQN)
                If m_SiteOwnerName = "@ApplianceAdmin@" Then
                    LogFileName = "APPLIANCE_LOGO.txt"
                Else
                    LogFileName = m_SiteOwnerName + "_LOGO.txt"
                End If
                command = command + " > " + QuoteForBatch(m_RootOfImportFolder & ImportLogFolderRelativePath + "\" + LogFileName)
                FileManager.AppendToFile(command, m_CommandFilePath)
            End If
        End If

    End Function

#End Region

End Class

''' <summary>
''' The Status of a row as ImportStatusHelper reads it back: informed is in progress (the command
''' is in Import.bat), error is skipped.
''' </summary>
Public Enum ebaexceptiontype
    ''' <summary>
    ''' AppendToCommandBatchFile and AppendToUserImportCommandBatchFile write this value; the
    ''' already-present case in ApplianceImportManager writes error.
    ''' </summary>
    informed = 2
    [error] = 3
End Enum
