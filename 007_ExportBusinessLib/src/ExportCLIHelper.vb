' Runs a command-line export described by XML, given either as a file path or as an inline string.
' The constructor works in a fixed order: environment checks, then loading, root and tag
' validation, then copying folder paths, the mail-user file, the export type and the site lists
' into fields, then folder and optional mail-user validation, and finally rejecting an empty site
' selection and printing unknown sites. Export later builds a ServerExportManager from those
' fields, asks before overwriting existing Export36 folders, and stops early if the reseller check
' returns a message.
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml

Imports WindowsUtilityLib
Imports ExportBusinessLib.ServerExportManager

''' <summary>
''' Helper class for Server export CLI. Handles Input Strings/XML_file
''' </summary>
''' <remarks></remarks>
Public Class ExportCLIHelper

#Region "Member Variables"

    ''' <summary>
    ''' Holds the parsed input; stays Nothing until LoadXMLParameter runs, and every later XML read
    ''' depends on it.
    ''' </summary>
    Private m_xmlDoc As XmlDocument = Nothing
    Private m_ExportType As EXPORTTYPE
    Private m_TempFolderName As String
    Private m_TargetFolderName As String
    ''' <summary>
    ''' Registry-matched site names in XML order; SetSiteLists keeps a name out of both lists once
    ''' it has been classified.
    ''' </summary>
    Private m_ValidSitesNamesList As ArrayList
    Private m_InvalidSitesList As ArrayList
    Private m_applicationPath As String
    ''' <summary>
    ''' Text of the required MailUserFile tag; an empty element gives an empty string, which skips
    ''' mail-user validation.
    ''' </summary>
    Private m_mailuserfile As String
#End Region

#Region "Constructor"

    ''' <summary>
    ''' Constructor to Import MailUser Attributes of Selected Sites from  Excel files containing Mailuser Informations. Reads data from XMLfile/XMLstring  
    ''' </summary>
    ''' <param name="argument">XMLfileName/ XML string</param>
    ''' <param name="parameterType">Second Parameter can be either XML file name or XML String</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal argument As String, ByVal parameterType As PARAMETERTYPE)
        ' The validator runs its two environment checks before any logging or XML loading, so
        ' those checks gate everything else in the constructor.
        Dim exportCLIValidation As New ExportInputChecker(ExportInputChecker.EXPORTUTILITYTYPE.CLI)
        exportCLIValidation.CheckIfEPW36VersionPresent()
        exportCLIValidation.ValidateEPW36SetUpBeforeExport()
        ServerExportManager.m_objExportLog.AddToLog(TraceId.SERVER_SITE_EXPORT_CLI_CONSTRUCTOR_CALLED)

        ' The order matters: SetInputVariables reads tags through SelectSingleNode(...).InnerText,
        ' which would fail on a missing tag, so ValidateXML must first confirm that each tag
        ' occurs exactly once.
        LoadXMLParameter(argument, parameterType)
        ValidateXML()
        SetInputVariables()
        exportCLIValidation.ValidateFoldersPathInputsForExport(m_TempFolderName, m_TargetFolderName)

        If m_mailuserfile.Length > 0 Then
            Dim strErrorMessages(), strErrorMessage As String
            Dim isMailUserFileInvalid As Boolean

            Select Case m_ExportType

                Case ServerExportManager.EXPORTTYPE.SERVER
                    ' Server export passes no site data, and selected-sites export passes the
                    ' owners of the valid sites. A True result means the file is invalid, and the
                    ' messages left in strErrorMessages are logged.
                    isMailUserFileInvalid = exportCLIValidation.ValidateMailUserFile(m_mailuserfile, strErrorMessages, Nothing)
                Case ServerExportManager.EXPORTTYPE.SELECTED_SITES
                    ' GetSiteOwnerData can return Nothing here, because the check for an empty
                    ' site selection only runs later, at CheckIfValidSitesPresentForExport.
                    isMailUserFileInvalid = exportCLIValidation.ValidateMailUserFile(m_mailuserfile, strErrorMessages, GetSiteOwnerData)
            End Select

            If isMailUserFileInvalid Then
                For Each strErrorMessage In strErrorMessages
                    ServerExportManager.m_objExportLog.AddToLog(TraceId.VALIDATION_ERROR_CLI, False, Nothing, strErrorMessage)
                Next
                Throw New Exception("Invalid Mail User File.")
            End If
        End If
        ' This runs after the mail-user checks, so invalid sites are printed only when the
        ' selection still has at least one valid site or the export covers the whole server.
        CheckIfValidSitesPresentForExport()
        DisplayListOfInvalidSites()

        ServerExportManager.m_objExportLog.AddToLog(TraceId.SERVER_SITE_EXPORT_CLI_CONSTRUCTOR_EXITED)

    End Sub

#End Region

#Region "Constructor sub-division"
    ''' <summary>
    ''' Convert the input argument to XML Doc and load into the member variable m_xmlDoc
    ''' </summary>
    ''' <param name="argument">XMLfileName/ XML string</param>
    ''' <param name="parameterType">Second Parameter can be either XML file name or XML String</param>
    ''' <remarks></remarks>
    Private Sub LoadXMLParameter(ByVal argument As String, ByVal parameterType As PARAMETERTYPE)
        ' Every failure inside, whether a missing file, malformed XML or a load error, surfaces as
        ' the same InvalidXMLStructureException with a generic message.
        Try
            ServerExportManager.m_objExportLog.AddToLog(TraceId.LOAD_XML_PARAMETER_CLI_CALLED)
            m_xmlDoc = New XmlDocument
            If parameterType = PARAMETERTYPE.XMLFILE Then
                'validate the XMLfile
                If WindowsUtilityLib.FileManager.IsFilePresent(argument) Then
                    'Load the file arguement
                    m_xmlDoc.Load(argument)
                Else
                    Console.WriteLine(argument & " File is not present")
                    ' This bare exception only jumps to the Catch after the missing-file message
                    ' has been printed.
                    Throw New Exception()
                End If
            ElseIf parameterType = PARAMETERTYPE.XMLSTRING Then
                'Load the string argument
                m_xmlDoc.LoadXml(argument)
            End If
            ServerExportManager.m_objExportLog.AddToLog(TraceId.LOAD_XML_PARAMETER_CLI_EXITED)
        Catch ex As Exception
            Throw New CLIExceptions.InvalidXMLStructureException("Error Loading XML. Please check the XML")
        End Try
    End Sub

    Private Sub SetInputVariables()
        ServerExportManager.m_objExportLog.AddToLog(TraceId.SET_INPUT_VARIABLES_CLI_CALLED)
        'Set temp and target folder names
        m_TempFolderName = WindowsUtilityLib.FolderManager.RemoveSlashAtFolderPathEnd(m_xmlDoc.DocumentElement.SelectSingleNode("TemporaryFolderPath").InnerText)
        m_TargetFolderName = WindowsUtilityLib.FolderManager.RemoveSlashAtFolderPathEnd(m_xmlDoc.DocumentElement.SelectSingleNode("TargetFolderPath").InnerText)
        m_mailuserfile = m_xmlDoc.DocumentElement.SelectSingleNode("MailUserFile").InnerText
        ' The tool path is not in the XML; it is passed on to ServerExportManager as the
        ' application path.
        m_applicationPath = Utility.GetToolPathForCLI()
        'Set Export Type
        SetExportType()
        'Set Lists of valid and invalid sites
        SetSiteLists()
        ServerExportManager.m_objExportLog.AddToLog(TraceId.SET_INPUT_VARIABLES_CLI_EXITED)
    End Sub

#End Region

#Region "Procedures/Functions used in input XML handling"

    Private Sub SetExportType()
        ServerExportManager.m_objExportLog.AddToLog(TraceId.SET_EXPORT_TYPE_CLI_CALLED)

        ' The comparison ignores case and surrounding spaces. For example, " server " becomes
        ' "SERVER", which matches the enum name. Any other value maps to SELECTED_SITES, and
        ' ValidateSiteXMLTag has already limited the value to Site-by-Site or Server.
        Dim strExportType As String = m_xmlDoc.DocumentElement.SelectSingleNode("ExportType").InnerText.Trim()

        If strExportType.ToUpper() = ServerExportManager.EXPORTTYPE.SERVER.ToString().Trim().ToUpper() Then
            m_ExportType = ServerExportManager.EXPORTTYPE.SERVER
        Else
            m_ExportType = ServerExportManager.EXPORTTYPE.SELECTED_SITES
        End If
        ServerExportManager.m_objExportLog.AddToLog(TraceId.SET_EXPORT_TYPE_CLI_EXITED)
    End Sub

    Private Sub SetSiteLists()
        ServerExportManager.m_objExportLog.AddToLog(TraceId.SET_SITE_LISTS_CLI_CALLED)
        ' The array is sorted because Array.BinarySearch requires it. Both calls use the default
        ' comparer, so matching is case-sensitive: "site1" does not find "Site1".
        Dim siteListInRegistry() As String = ServerExportManager.GetListOfSitesInRegistry()
        Array.Sort(siteListInRegistry)

        ' For a server export, ValidateSiteXMLTag has already ensured there are no Org nodes, so
        ' both lists stay empty.
        Dim xmlSiteList As XmlNodeList = m_xmlDoc.DocumentElement.SelectNodes("Sites/Org")
        Dim xmlSiteNode As XmlNode
        Dim strSitename As String

        ' Initialise site list objects
        m_ValidSitesNamesList = New ArrayList
        m_InvalidSitesList = New ArrayList

        For Each xmlSiteNode In xmlSiteList
            strSitename = xmlSiteNode.InnerText
            'Prevents Duplicate Entries
            If Not m_ValidSitesNamesList.Contains(strSitename) And Not m_InvalidSitesList.Contains(strSitename) Then
                If Array.BinarySearch(siteListInRegistry, strSitename) >= 0 Then
                    m_ValidSitesNamesList.Add(xmlSiteNode.InnerText)
                Else
                    m_InvalidSitesList.Add(strSitename)
                End If
            End If
        Next
        ServerExportManager.m_objExportLog.AddToLog(TraceId.SET_SITE_LISTS_CLI_EXITED)
    End Sub

    ''' <summary>
    ''' Validates the root first, because the tag checks query its children. The function's return
    ''' value is never used.
    ''' </summary>
    Private Function ValidateXML()
        ServerExportManager.m_objExportLog.AddToLog(TraceId.VALIDATE_XML_CLI_CALLED)
        ValidateDocumentRootElement()
        ValidateInputXMLTags()
        ServerExportManager.m_objExportLog.AddToLog(TraceId.VALIDATE_XML_CLI_EXITED)
    End Function

    Private Sub ValidateDocumentRootElement()
        ' LocalName ignores any namespace prefix, but the comparison is case-sensitive.
        If m_xmlDoc.DocumentElement.LocalName <> "EPW36Export" Then
            Throw New CLIExceptions.InvalidXMLStructureException("Root Element of XML should be EPW36Export")
        End If
    End Sub

    Private Sub ValidateInputXMLTags()
        ' SelectNodes looks only at direct children of the root. A count of zero or more than one
        ' is rejected, which guarantees that the later SelectSingleNode reads are not Nothing.
        If Not IsSingleNode(m_xmlDoc.DocumentElement.SelectNodes("TemporaryFolderPath")) Then
            Throw New CLIExceptions.InvalidXMLStructureException("TemporaryFolderPath tag should be present only once XML.")
        End If
        If Not IsSingleNode(m_xmlDoc.DocumentElement.SelectNodes("TargetFolderPath")) Then
            Throw New CLIExceptions.InvalidXMLStructureException("TargetFolderPath tag should be present only once XML.")
        End If
        If Not IsSingleNode(m_xmlDoc.DocumentElement.SelectNodes("ExportType")) Then
            Throw New CLIExceptions.InvalidXMLStructureException("ExportType tag should be present only once XML.")
        End If
        If Not IsSingleNode(m_xmlDoc.DocumentElement.SelectNodes("Sites")) Then
            Throw New CLIExceptions.InvalidXMLStructureException("Sites tag should be present only once XML.")
        End If
        If Not IsSingleNode(m_xmlDoc.DocumentElement.SelectNodes("MailUserFile")) Then
            Throw New CLIExceptions.InvalidXMLStructureException("MailUserFile tag should be present only once XML.")
        End If
        ' Runs last because it reads ExportType, which has just been confirmed to occur exactly
        ' once.
        ValidateSiteXMLTag()
    End Sub

    Private Sub ValidateSiteXMLTag()
        Dim strExportType As String = m_xmlDoc.DocumentElement.SelectSingleNode("ExportType").InnerText.Trim().ToUpper()
        Dim xmlSiteList As XmlNodeList = m_xmlDoc.DocumentElement.SelectNodes("Sites/Org")
        ' The value is trimmed and upper-cased, so "Site-by-Site" and " site-by-site " both match.
        If strExportType = "SITE-BY-SITE" Then
            'Sites tag should have at least one Org Tag
            If xmlSiteList.Count = 0 Then
                Throw New CLIExceptions.InvalidXMLStructureException("Please Enter site names for export")
            End If
        ElseIf strExportType = "SERVER" Then
            'No Sites Tag is needed
            If xmlSiteList.Count > 0 Then
                Throw New CLIExceptions.InvalidXMLStructureException("Sites need not be mentioned for server export.Please keep the Site tag empty")
            End If
        Else
            ' An unknown export type is raised as a plain Exception, not as
            ' InvalidXMLStructureException.
            Throw New Exception("Export Type should be either 'Site-by-Site' or 'Server'")
        End If
    End Sub

    Private Function IsSingleNode(ByVal nodelist As XmlNodeList) As Boolean
        ' Returns True only for exactly one node.
        If nodelist.Count <> 1 Then
            Return False
        End If
        Return True
    End Function

    Private Sub CheckIfValidSitesPresentForExport()
        ' A server export never needs site names, so an empty list only matters for selected-sites
        ' export.
        If m_ExportType = ServerExportManager.EXPORTTYPE.SELECTED_SITES AndAlso m_ValidSitesNamesList.Count = 0 Then
            Throw New CLIExceptions.NoSitesPresentForExportException("No Valid Site Names present for export")
        End If
    End Sub

#End Region

#Region "Perform Export"
    ''' <summary>
    ''' Perform Server/Site Export
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Export()
        ' An ExitProcessException is printed, and any other exception is logged with its stack
        ' trace and not rethrown, so Export returns normally in every case.
        Try
            Dim objServerExportManager As ServerExportManager
            Select Case m_ExportType
                Case ServerExportManager.EXPORTTYPE.SERVER
                    objServerExportManager = New ServerExportManager(m_mailuserfile, ServerExportManager.EXPORTTYPE.SERVER, m_TempFolderName, m_applicationPath, m_TargetFolderName, Nothing)
                Case ServerExportManager.EXPORTTYPE.SELECTED_SITES
                    ' Site owners are looked up again here, not reused from the constructor.
                    objServerExportManager = New ServerExportManager(m_mailuserfile, ServerExportManager.EXPORTTYPE.SELECTED_SITES, m_TempFolderName, m_applicationPath, m_TargetFolderName, GetSiteOwnerData())
            End Select

            ' The overwrite prompt comes before the reseller check. Answering N throws
            ' ExitProcessException, which the Catch below handles, so nothing is exported.
            CheckIfExport36folderExists(objServerExportManager)
            ' Nothing means the reseller data is acceptable; any other text is printed and the
            ' export is skipped.
            Dim strResellerInformationMessage As String = objServerExportManager.CheckIfResellerInformationFilledInExcel()
            If Not IsNothing(strResellerInformationMessage) Then
                Console.WriteLine(strResellerInformationMessage)
                Exit Sub
            End If
            objServerExportManager.Export()

        Catch cliEx As CLIExceptions.ExitProcessException
            Console.WriteLine(cliEx.Message)
        Catch ex As Exception
            ServerExportManager.m_objExportLog.AddToLog(TraceId.EXPORT_CLI_ERROR, False, ex.StackTrace)
        End Try
       
    End Sub

    ''' <summary>
    ''' Initialize Org List
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetSiteOwnerData() As ServerExportManager.SiteOwnerData()
        ServerExportManager.m_objExportLog.AddToLog(TraceId.GET_SITE_OWNER_DATA_CLI_CALLED)

        ' The counter starts at the Integer default of 0 and indexes the array in the same order
        ' as the valid-site list.
        Dim siteCounter As Integer
        Dim strSiteName As String
        Dim organization() As ServerExportManager.SiteOwnerData

        ' With no valid sites, organization is never sized, and the function returns Nothing
        ' rather than an empty array.
        If m_ValidSitesNamesList.Count > 0 Then
            ' The upper bound is Count - 1. For example, three sites fill indexes 0 to 2.
            ReDim organization(m_ValidSitesNamesList.Count - 1)
            For Each strSiteName In m_ValidSitesNamesList
                organization(siteCounter).siteName = strSiteName
                ' Each call looks up the owner per site through SiteExportManager, so the lookups
                ' repeat every time this function runs.
                organization(siteCounter).ownerName = SiteExportManager.GetSiteOwner(strSiteName)
                siteCounter = siteCounter + 1
            Next
        End If

        ServerExportManager.m_objExportLog.AddToLog(TraceId.GET_SITE_OWNER_DATA_CLI_EXITED)

        Return organization
    End Function

    ''' <summary>
    ''' If Export36 folder is present in Temp or target,The user is asked if the folder is to be overwritten
    ''' </summary>
    ''' <param name="objServerExportManager">Serverexportmanager object</param>
    ''' <remarks></remarks>
    Private Sub CheckIfExport36folderExists(ByVal objServerExportManager As ServerExportManager)
        Const IS_FOLDER_PRESENT As Boolean = True
        Dim errorMessage As New StringBuilder("")

        ' Each folder that exists adds its own line. If neither exists, the builder stays empty
        ' and no prompt is shown.
        errorMessage.Append(IIf(objServerExportManager.IsExport36FolderPresentInTargetFolder() = IS_FOLDER_PRESENT, "Export36 folder is already present in the Target Folder." & vbCrLf, ""))
        errorMessage.Append(IIf(objServerExportManager.IsExport36FolderPresentInTempFolder() = IS_FOLDER_PRESENT, "Export36 folder is already present in the Temporary Folder." & vbCrLf, ""))

        If errorMessage.ToString() <> "" Then
            errorMessage.Append("Do you want to overwrite?(Y/N)")
            ConfirmToOverWriteFolder(objServerExportManager, errorMessage.ToString())
        End If
    End Sub

    ''' <summary>
    ''' Accepts y or n in either case. Any other answer, including one with spaces around it,
    ''' re-prints the whole prompt through recursion, adding one call per retry.
    ''' </summary>
    Private Sub ConfirmToOverWriteFolder(ByVal objServerExportManager As ServerExportManager, ByVal errorMessage As String)
        Console.WriteLine(errorMessage)
        ' The end of the input answers N.
        Dim res As String = If(Console.ReadLine(), "N")

        If res.ToUpper() = "N" Then
            'exit
            Throw New CLIExceptions.ExitProcessException("Exiting Export process")
        ElseIf res.ToUpper() = "Y" Then
            ' After the folder is deleted, control returns to Export, which goes on to the
            ' reseller check.
            objServerExportManager.DeleteExport36Folder()
        Else
            ConfirmToOverWriteFolder(objServerExportManager, errorMessage)
        End If
    End Sub

    ''' <summary>
    ''' 1)Check if invalid sites are present
    ''' 2)Display them
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayListOfInvalidSites()
        ' Lists unknown names in the order they appeared in the XML, one per line, between a
        ' header and a trailer.
        If m_InvalidSitesList.Count > 0 Then
            Dim strInvalidSites As New StringBuilder()
            strInvalidSites.Append("Following sites " & vbCrLf)
            For Each site As String In m_InvalidSitesList
                strInvalidSites.Append(site & vbCrLf)
            Next
            strInvalidSites.Append("mentioned in XML are not present.")
            Console.WriteLine(strInvalidSites)
        End If

    End Sub

#End Region

#Region "Command Line Interface"
    ''' <summary>
    ''' Tells LoadXMLParameter how to read its argument. XMLFILE is treated as a path that must
    ''' exist and is loaded with Load, while XMLSTRING is parsed directly with LoadXml.
    ''' </summary>
    Public Enum PARAMETERTYPE
        ''' <summary>
        ''' Indicates input Parameter is XML file name
        ''' </summary>
        ''' <remarks></remarks>
        XMLFILE = 0
        ''' <summary>
        ''' Indicates input Parameter is XML string
        ''' </summary>
        ''' <remarks></remarks>
        XMLSTRING = 1
    End Enum

    ''' <summary>
    ''' Removes export36 folder from specified temp folder
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ClearExportedDataFromCLI()
        ' Relies on m_TempFolderName having been set by the constructor, so it is only meaningful
        ' on a fully constructed helper.
        WindowsUtilityLib.FolderManager.DeleteFolder(m_TempFolderName & "\Export36")
    End Function

#End Region

End Class
