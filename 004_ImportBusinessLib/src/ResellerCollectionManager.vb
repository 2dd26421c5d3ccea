Imports System.Text
Imports System.Xml
Imports WindowsUtilityLib

Public Class ResellerCollectionManager

    'Reseller.bat is the command file where all commands are added.
    Const RESELLER_CMD_FQN As String = "\bin\ResetEnableSubRes.vbs"
    Const ImportLogFolderRelativePath As String = "\ImportLog"
    ''' <summary>
    ''' Batch file that collects the add and update commands for all resellers; ImportResellers runs
    ''' it once, after every reseller has been appended.
    ''' </summary>
    Const COMMANDFILENAMERELATIVEPATH As String = "\Command\Reseller.bat"
    Const RESELLERRELATIVEFOLDERPATH As String = "\Resellers"
    Const FOLDERRESELLERMIGRATIONXMLs As String = "Reseller Migration XMLs"
    ''' <summary>
    ''' Folder holding the per-reseller XMLs: &lt;name&gt;.xml for the add, and
    ''' Update_&lt;name&gt;.xml and Adjust_&lt;name&gt;.xml for the two update passes.
    ''' </summary>
    Const RESELLERXMLRELATIVEFOLDERPATH As String = "\Resellers\Reseller Migration XMLs"

    Dim m_RootOfImportFolder As String
    Dim m_Appliance_UserId As String
    ''' <summary>
    ''' Appliance admin credentials, written into every addobj and updateobj command line this class
    ''' builds.
    ''' </summary>
    Dim m_Password As String
    Dim m_mailuserFile As String
    ''' <summary>
    ''' Passed unchanged to each ResellerImportManager; the disable command uses
    ''' ImportInputChecker.ToolPath instead.
    ''' </summary>
    Dim m_Toolpath As String

    Sub New(ByVal RootOfImportFolder As String, ByVal mailuserfile As String, ByVal Appliance_UserId As String, ByVal Appliance_Password As String, ByVal toolpath As String)
        m_RootOfImportFolder = RootOfImportFolder
        m_Appliance_UserId = Appliance_UserId
        m_Password = Appliance_Password
        m_mailuserFile = mailuserfile
        m_Toolpath = toolpath
    End Sub
    ''' <summary>
    ''' The steps run in a fixed order. First, the urchin property is stripped from the XMLs before
    ''' any command that reads them runs. Next, the add and update commands are appended and
    ''' executed. Only after that are the sites imported. Adjust commands go to a separate file and
    ''' are not run here. Any exception skips the remaining steps and is logged as 4323 with its
    ''' stack trace.
    ''' </summary>
    Public Function ImportResellers()
        Try
            If IsResellerExportInformationPresent() Then
                ServerImportManager.m_objImportLog.AddToLog(3060, True, Nothing, Nothing, Nothing)
                Dim ResellerList As String() = GetAllResellers()
                RemovePropertyUrchinIfNotInstalled(ResellerList)
                Me.AppendAddUpdateResellerCommandsToBatchFile(ResellerList)
                Me.AppendAdjustQuotaForResellerCommandsToBatchFile(ResellerList)
                ' When every reseller is already present, no command is appended, so the file may
                ' be absent and execution is skipped.
                If FileManager.IsFilePresent(m_RootOfImportFolder & COMMANDFILENAMERELATIVEPATH) Then
                    ServerImportManager.m_objImportLog.SetProgressLabelTextForCmdExecution = LogManager.m_batchFileText
                    ' The path is wrapped in quotes so a root folder containing spaces stays one
                    ' argument; the final True makes Shell wait until the hidden batch ends, so
                    ' the resellers exist before their sites are imported.
                    Shell("""" & m_RootOfImportFolder & COMMANDFILENAMERELATIVEPATH & """", AppWinStyle.Hide, True)
                    ServerImportManager.m_objImportLog.SetProgressLabelTextForCmdExecution = LogManager.m_batchFileCompletedText


                End If
                ImportResellerSites(ResellerList)
                ServerImportManager.m_objImportLog.AddToLog(3062, True, Nothing, Nothing, Nothing)
            End If
        Catch ex As Exception
            ServerImportManager.m_objImportLog.AddToLog(4323, False, ex.StackTrace, Nothing, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' The registry key is probed only to detect an urchin install. When SetRegistryKeyObject
    ''' throws RegistryKeyNotFound, the urchin quota property is removed from every reseller's
    ''' Update_ and Adjust_ XML. When the key exists, nothing is changed. The list itself is not
    ''' modified despite ByRef.
    ''' </summary>
    Private Function RemovePropertyUrchinIfNotInstalled(ByRef resellerList() As String)
        Dim regHelpChk As New RegistryHelper(RegistryHelper.BaseKeyReference.LocalMachine)
        Try
            regHelpChk.SetRegistryKeyObject("SOFTWARE\Minonex\WEBppliance\serviceComponents\urchin")
        Catch rgn As RegistryHelperExceptions.RegistryKeyNotFound
            'Remove Urchin Property if not installed
            Dim reseller As String
            Dim DirRes As String = m_RootOfImportFolder & RESELLERXMLRELATIVEFOLDERPATH
            Dim resellerXMLFileName As String
            For Each reseller In resellerList
                resellerXMLFileName = "Update_" & reseller & ".xml"
                RemoveUrchinProperty(DirRes & "\" & resellerXMLFileName)
                resellerXMLFileName = "Adjust_" & reseller & ".xml"
                RemoveUrchinProperty(DirRes & "\" & resellerXMLFileName)
            Next
        End Try
    End Function
    ''' <summary>
    ''' Loads the XML, deletes the service property whose quota attribute names urchin
    ''' installations, and saves to the same path; the file is rewritten even when no such node
    ''' exists.
    ''' </summary>
    Private Function RemoveUrchinProperty(ByVal resellerXML_FQN As String)
        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(resellerXML_FQN)
        Dim urchinNode As XmlNode
        urchinNode = xmlDoc.SelectSingleNode("reseller/service/property[@quota='Number of Installations of urchin']")
        ' A second run finds the property already removed by the first.
        If Not IsNothing(urchinNode) Then xmlDoc.SelectSingleNode("reseller/service").RemoveChild(urchinNode)
        xmlDoc.Save(resellerXML_FQN)
        xmlDoc = Nothing
    End Function
    ''' <summary>
    ''' For each reseller not yet on the appliance, appends two lines to the adjust-quota batch
    ''' file. The first is an updateobj call on Adjust_&lt;name&gt;.xml that logs to
    ''' AdjustReseller_&lt;name&gt;.txt; the second is a cscript call using the short name read from
    ''' &lt;name&gt;.xml. Because Reseller.bat has not run yet, the presence check sees the same
    ''' appliance state as the add/update pass.
    ''' </summary>
    Private Function AppendAdjustQuotaForResellerCommandsToBatchFile(ByRef resellerList() As String)

        Dim AdjustCommand, resellerDomainName, ResellerMigrationXML_FQName, ParamCommand As String
        For indexResellerList As Integer = 0 To resellerList.Length - 1

            ResellerMigrationXML_FQName = "Adjust_" & resellerList(indexResellerList) & ".xml"
            resellerDomainName = ResellerImportManager.GetResellerDomainName(m_RootOfImportFolder, resellerList(indexResellerList))
            If Me.isResellerPresent_EPW40(resellerDomainName) = False Then
                AdjustCommand = GetUpdateCommandForReseller(m_Appliance_UserId, m_Password, _
                                                       m_RootOfImportFolder & RESELLERXMLRELATIVEFOLDERPATH & "\" & ResellerMigrationXML_FQName, _
                                                       resellerList(indexResellerList), _
                                                       "AdjustReseller_" & resellerList(indexResellerList) & ".txt")

                Me.AppendToCommandBatchFile(AdjustCommand, m_RootOfImportFolder & ServerImportManager.COMMANDFILEADJUSTQUOTAFILE)

                ResellerMigrationXML_FQName = resellerList(indexResellerList) & ".xml"

                ParamCommand = GetDisableResellerCommand(ImportInputChecker.ToolPath & RESELLER_CMD_FQN, m_RootOfImportFolder & RESELLERXMLRELATIVEFOLDERPATH & "\" & ResellerMigrationXML_FQName)
                Me.AppendToCommandBatchFile(ParamCommand, m_RootOfImportFolder & ServerImportManager.COMMANDFILEADJUSTQUOTAFILE)

            End If
        Next

    End Function
    ''' <summary>
    ''' Counts the subfolders of \Resellers and returns the count as a Boolean, so any nonzero count
    ''' means True. The decrement applies only above one: 3 folders give 2, 1 stays 1, and 0 gives
    ''' False.
    ''' </summary>
    Private Function IsResellerExportInformationPresent() As Boolean
        '0 count implies no reseller information present
        Dim count As Integer
        count = FolderManager.GetListOfSubDirectoryNames(m_RootOfImportFolder & RESELLERRELATIVEFOLDERPATH).Length
        If count > 1 Then count = count - 1
        Return count
    End Function
    ''' <summary>
    ''' For each reseller absent from the appliance, appends an addobj call on &lt;name&gt;.xml
    ''' followed by an updateobj call on Update_&lt;name&gt;.xml, so the update runs after the add
    ''' within the batch. Resellers that are already present get an error status entry and no
    ''' commands.
    ''' </summary>
    Private Function AppendAddUpdateResellerCommandsToBatchFile(ByRef resellerList() As String)

        Dim addCommand, updateCommand, ResellerMigrationXML_FQName, resellerDomainName, resellerName, updateResellerMigrationXML_FQName, logFileFQName As String
        For indexResellerList As Integer = 0 To resellerList.Length - 1
            ResellerMigrationXML_FQName = resellerList(indexResellerList) & ".xml"
            updateResellerMigrationXML_FQName = "Update_" & resellerList(indexResellerList) & ".xml"
            resellerDomainName = ResellerImportManager.GetResellerDomainName(m_RootOfImportFolder, resellerList(indexResellerList))
            'SKIP ADD and UPDATE Command if Reseller is already present on the Appliance.
            If Me.isResellerPresent_EPW40(resellerDomainName) = False Then
                'generate ADD and UPDATE Command for Reseller
                addCommand = GetAddCommandForReseller(m_Appliance_UserId, m_Password, m_RootOfImportFolder & RESELLERXMLRELATIVEFOLDERPATH & "\" & ResellerMigrationXML_FQName, resellerList(indexResellerList))
                updateCommand = GetUpdateCommandForReseller(m_Appliance_UserId, m_Password, m_RootOfImportFolder & RESELLERXMLRELATIVEFOLDERPATH & "\" & updateResellerMigrationXML_FQName, resellerList(indexResellerList), "UpdateReseller_" & resellerList(indexResellerList) & ".txt")

                Me.AppendToCommandBatchFile(addCommand, m_RootOfImportFolder & COMMANDFILENAMERELATIVEPATH)
                Me.AppendToCommandBatchFile(updateCommand, m_RootOfImportFolder & COMMANDFILENAMERELATIVEPATH)

                resellerName = resellerList(indexResellerList)

                ' This is the same path the add command redirects its output to, so the status
                ' entry points at the addobj output.
                logFileFQName = GetLogFileFQN(resellerName)
                ServerImportManager.m_objStatusLog.AddToStatusLog(LogManager.StatusFor.Reseller, resellerDomainName, "Importing reseller " & resellerName, ebaexceptiontype.informed, logFileFQName)

            Else
                ServerImportManager.m_objStatusLog.AddToStatusLog(LogManager.StatusFor.Reseller, resellerDomainName, "Reseller " & resellerList(indexResellerList) & " already present.", ebaexceptiontype.error, "")
            End If
        Next
    End Function
    ''' <summary>
    ''' Reads ShortName from the reseller XML; escaping keeps batch metacharacters in the name from
    ''' splitting or redirecting the command line.
    ''' </summary>
    Private Function GetDisableResellerCommand(ByVal resellerCmd_FQN As String, ByVal ResellerMigrationXML_FQName As String) As String
        'Read Reseller short name from the reseller migration XML
        Dim ResellerDoc As New XmlDocument
        ResellerDoc.Load(ResellerMigrationXML_FQName)

        Dim resellerShortname As String
        resellerShortname = ResellerDoc.SelectSingleNode("reseller/generalinfo/property[@name='ShortName']").InnerText
        Return "cscript.exe " & """" & resellerCmd_FQN & """" & " --shortname=" & EscapeBatchArgument(resellerShortname)

    End Function
    ''' <summary>
    ''' Prepares a value for a batch command line. A % is doubled so it is not read as a variable,
    ''' the listed metacharacters and the double quote get a caret prefix, and CR and LF are dropped
    ''' so the value stays on one line. Example: a&amp;b%c becomes a^&amp;b%%c.
    ''' </summary>
    Private Shared Function EscapeBatchArgument(ByVal value As String) As String
        Dim escaped As New StringBuilder()
        For Each c As Char In value
            Select Case c
                Case "%"c
                    escaped.Append("%%")
                Case "^"c, "&"c, "|"c, "<"c, ">"c, "("c, ")"c, """"c
                    escaped.Append("^"c).Append(c)
                ' Empty case: line breaks are discarded rather than copied.
                Case ControlChars.Cr, ControlChars.Lf
                Case Else
                    escaped.Append(c)
            End Select
        Next
        Return escaped.ToString()
    End Function
    ''' <summary>
    ''' Reseller names are the subfolder names under \Resellers, minus the folder that holds the
    ''' migration XMLs.
    ''' </summary>
    Private Function GetAllResellers() As String()
        ServerImportManager.m_objImportLog.AddToLog(3064, True, Nothing, Nothing, Nothing)


        Dim ResellerList() As String
        ResellerList = FolderManager.GetListOfSubDirectoryNames(m_RootOfImportFolder & RESELLERRELATIVEFOLDERPATH)

        'Remove Reseller folder "Reseller Migration XMLs" from being identified as a Reseller
        ResellerList = ExcludeFolderResellerMigrationXMLs(ResellerList, FOLDERRESELLERMIGRATIONXMLs)
        ServerImportManager.m_objImportLog.AddToLog(3066, True, Nothing, Nothing, Nothing)
        Return ResellerList

    End Function
    ''' <summary>
    ''' Copies every name except excludedFolderName into an array one element shorter than the
    ''' input, so the input is expected to hold that name exactly once. Example: {A, Reseller
    ''' Migration XMLs, B} gives {A, B}.
    ''' </summary>
    Shared Function ExcludeFolderResellerMigrationXMLs(ByVal resellerList() As String, ByVal excludedFolderName As String) As String()
        Dim indexRes As Integer
        Dim newResellerList(resellerList.Length - 2) As String
        Dim i As Integer
        For i = 0 To resellerList.Length - 1
            If resellerList(i) <> excludedFolderName Then

                newResellerList(indexRes) = resellerList(i)
                indexRes = indexRes + 1
            End If
        Next
        Return newResellerList
    End Function
    ''' <summary>
    ''' Asks EPW40DataReader whether a reseller with this domain name exists on the appliance; a new
    ''' reader is created for each call.
    ''' </summary>
    Private Function isResellerPresent_EPW40(ByVal ResellerDomainname As String) As Boolean
        ServerImportManager.m_objImportLog.AddToLog(3068, True, Nothing, Nothing, ResellerDomainname)
        Dim epw40_Data As New EPW40DataReader
        Dim returnedVal As Boolean
        returnedVal = epw40_Data.ifResellerExists(ResellerDomainname)
        epw40_Data = Nothing
        ServerImportManager.m_objImportLog.AddToLog(3070, True, Nothing, Nothing, ResellerDomainname)
        Return returnedVal
    End Function
    Private Function GetLogFileFQN(ByVal ResellerName As String) As String
        Return m_RootOfImportFolder & ImportLogFolderRelativePath & "\" & "AddReseller_" & ResellerName & ".txt"
    End Function
    ''' <summary>
    ''' Builds one batch line of the form Call addobj.exe -t reseller -f &lt;xml&gt; -u &lt;user&gt;
    ''' -p &lt;password&gt; &gt; AddReseller_&lt;name&gt;.txt, with each path and credential passed
    ''' through ImportBase.QuoteForBatch.
    ''' </summary>
    Private Function GetAddCommandForReseller(ByVal UserId As String, ByVal Password As String, ByVal ResellerMigrationXML_FQName As String, ByVal ResellerName As String) As String
        ServerImportManager.m_objImportLog.AddToLog(3072, True, Nothing, Nothing, ResellerName)

        Dim EPW40_CLICMD_FQN As String
        Dim CommandForAddingReseller As New Text.StringBuilder("")

        EPW40_CLICMD_FQN = EPW40DataReader.GetEPW40CLIPath & "\" & "addobj.exe"

        CommandForAddingReseller.Append("Call " & ImportBase.QuoteForBatch(EPW40_CLICMD_FQN) & " -t reseller -f " & ImportBase.QuoteForBatch(ResellerMigrationXML_FQName) & _
                                        " -u " & ImportBase.QuoteForBatch(UserId) & " -p " & ImportBase.QuoteForBatch(Password) & " > " & ImportBase.QuoteForBatch(m_RootOfImportFolder & ImportLogFolderRelativePath & "\" & "AddReseller_" & ResellerName & ".txt"))
        ServerImportManager.m_objImportLog.AddToLog(3074, True, Nothing, Nothing, ResellerName)

        Return CommandForAddingReseller.ToString()

    End Function

    ''' <summary>
    ''' Same shape as the add command but uses updateobj.exe and a caller-chosen output file, so it
    ''' serves both the Update_ and the Adjust_ passes.
    ''' </summary>
    Private Function GetUpdateCommandForReseller(ByVal UserId As String, ByVal Password As String, ByVal ResellerMigrationXML_FQName As String, ByVal ResellerName As String, ByVal stdOutFileName As String) As String
        ServerImportManager.m_objImportLog.AddToLog(3072, True, Nothing, Nothing, ResellerName)

        Dim EPW40_CLICMD_FQN As String
        Dim CommandForUpdatingReseller As New Text.StringBuilder("")

        EPW40_CLICMD_FQN = EPW40DataReader.GetEPW40CLIPath & "\" & "updateobj.exe"

        CommandForUpdatingReseller.Append("Call " & ImportBase.QuoteForBatch(EPW40_CLICMD_FQN) & " -t reseller -f " & ImportBase.QuoteForBatch(ResellerMigrationXML_FQName) & _
                                        " -u " & ImportBase.QuoteForBatch(UserId) & " -p " & ImportBase.QuoteForBatch(Password) & " > " & ImportBase.QuoteForBatch(m_RootOfImportFolder & ImportLogFolderRelativePath & "\" & stdOutFileName))
        ServerImportManager.m_objImportLog.AddToLog(3074, True, Nothing, Nothing, ResellerName)

        Return CommandForUpdatingReseller.ToString()

    End Function
    Private Function AppendToCommandBatchFile(ByVal Command As String, ByVal CommandFileFQName As String)
        ServerImportManager.m_objImportLog.AddToLog(3076, True, Nothing, Nothing, Nothing)
        FileManager.AppendToFile(Command, CommandFileFQName)
        ServerImportManager.m_objImportLog.AddToLog(3078, True, Nothing, Nothing, Nothing)

    End Function
    ''' <summary>
    ''' Resellers are processed one at a time, each with its own credentials. A failure in
    ''' GetResellerCredentials propagates to ImportResellers and stops the remaining resellers;
    ''' failures inside ImportResellerData are logged there instead.
    ''' </summary>
    Private Function ImportResellerSites(ByVal ResellerList() As String)
        ServerImportManager.m_objImportLog.AddToLog(3080, True, Nothing, Nothing, Nothing)
        Dim indexRes As Integer
        Dim ResellerImporter As ResellerImportManager
        Dim resellerUserId As String
        Dim resellerPassword As String
        For indexRes = 0 To ResellerList.Length - 1

            'Call ResellerImportManager for each Reseller.
            Call Me.GetResellerCredentials(ResellerList(indexRes), resellerUserId, resellerPassword)
            ResellerImporter = New ResellerImportManager(m_RootOfImportFolder, ResellerList(indexRes), resellerUserId, resellerPassword, m_mailuserFile, m_Toolpath)
            ResellerImporter.ImportResellerData()
            ResellerImporter = Nothing
        Next
        ServerImportManager.m_objImportLog.AddToLog(3082, True, Nothing, Nothing, Nothing)

    End Function

    ''' <summary>
    ''' Returns its results through the ByRef parameters. The user id is UserName@ShortName from the
    ''' reseller XML, so admin and acme give admin@acme, and the password is read as stored. Throws
    ''' when &lt;name&gt;.xml is missing.
    ''' </summary>
    Private Function GetResellerCredentials(ByVal ResellerName As String, ByRef Reseller_UserID As String, ByRef Reseller_Password As String)
        ServerImportManager.m_objImportLog.AddToLog(3084, True, Nothing, Nothing, ResellerName)

        Dim ResellerDoc As New XmlDocument
        Dim shortnameID, UserName As String
        If FileManager.IsFilePresent(m_RootOfImportFolder & RESELLERXMLRELATIVEFOLDERPATH & "\" & ResellerName & ".xml") Then
            ResellerDoc.Load(m_RootOfImportFolder & "\\Resellers\Reseller Migration XMLs\" & ResellerName & ".xml")
            shortnameID = ResellerDoc.DocumentElement.SelectSingleNode("generalinfo/property[@name='ShortName']").InnerText
            UserName = ResellerDoc.DocumentElement.SelectSingleNode("admin/property[@name='UserName']").InnerText
            Reseller_UserID = UserName & "@" & shortnameID
            Reseller_Password = ResellerDoc.DocumentElement.SelectSingleNode("admin/property[@name='Password']").InnerText
        Else
            Throw New Exception("Reseller " & ResellerName & " not present in folder path " & m_RootOfImportFolder & RESELLERXMLRELATIVEFOLDERPATH & ".")
        End If
        ServerImportManager.m_objImportLog.AddToLog(3086, True, Nothing, Nothing, ResellerName)
    End Function
End Class
