' Validates a command-line import request given either as a path to an XML file or as XML text,
' then runs the server import and records its outcome. The constructor runs a fixed chain:
' environment checks through ImportInputChecker, load the XML, check its root and tags, derive the
' import folder, check that folder's structure, read and verify the appliance credentials, and
' resolve the tool path. Any failed step throws, so a constructed instance holds checked values.
' Import passes those values to ServerImportManager and, whether it succeeds or fails, reconciles
' the status rows and closes the logs shared through ServerImportManager's fields.
Imports System.Xml
Imports System.IO
Imports WindowsUtilityLib
Imports WindowsUtilityLib.Utility


Public Class ImportCLIHelper

    Public Enum PARAMETERTYPE
        XMLFILE
        XMLSTRING
    End Enum

    Private m_xmlDoc As New Xml.XmlDocument

#Region " Local Variables "
    Private m_ImportFolderPath As String

    Private m_ApplianceUserId As String
    Private m_AppliancePassword As String
    Private m_ToolPath As String
#End Region

    ''' <summary>
    ''' The order matters: SetFolderPath and SetApplianceAdminDetails read InnerText from
    ''' SelectSingleNode, which is only guaranteed a node after ValidateXML has confirmed each tag
    ''' appears once, and ValidateExportFolderSructure needs m_ImportFolderPath already set.
    ''' </summary>
    Sub New(ByVal argument As String, ByVal parameterType As PARAMETERTYPE)
        ServerImportManager.m_objImportLog.AddToLog(3224, True)

        Dim inputChecker As New ImportInputChecker(ImportInputChecker.IMPORTUTILITYTYPE.CLI)
        inputChecker.CheckIfEPW40VersionPresent()
        inputChecker.ValidateEPW40ImportSetUp()
        inputChecker.CheckIfSpaceAvailableForImport()

        LoadXMLParameter(argument, parameterType)
        ValidateXML()
        SetFolderPath()
        inputChecker.ValidateExportFolderSructure(m_ImportFolderPath)
        SetApplianceAdminDetails()
        ValidateApplianceAdminInputs()
        LoadToolPath()
        ServerImportManager.m_objImportLog.AddToLog(3226, True)
    End Sub

    ''' <summary>
    ''' Caches the tool path that Import later hands to ServerImportManager.
    ''' </summary>
    Private Function LoadToolPath()
        m_ToolPath = Utility.GetToolPathForCLI()
    End Function
    Private Function ValidateXML()
        ServerImportManager.m_objImportLog.AddToLog(3208, True)
        ValidateDocumentRootElement()
        ValidateInputXMLTags()
        ServerImportManager.m_objImportLog.AddToLog(3210, True)
    End Function

    Private Sub ValidateDocumentRootElement()
        ServerImportManager.m_objImportLog.AddToLog(3212, True)
        ' LocalName ignores any namespace prefix, so a root such as "x:EPWImport" also passes.
        If (m_xmlDoc.DocumentElement.LocalName <> "EPWImport") Then
            Throw New CLIExceptions.InvalidXMLStructureException("Root Element of XML should be EPWImport")
        End If
        ServerImportManager.m_objImportLog.AddToLog(3214, True)
    End Sub

    Private Sub ValidateInputXMLTags()
        ServerImportManager.m_objImportLog.AddToLog(3238, True)

        ' SelectNodes with a bare name matches only direct children of the root, so a FolderPath
        ' nested deeper counts as missing; both zero and duplicate occurrences fail.
        If (Not IsSingleNode(m_xmlDoc.DocumentElement.SelectNodes("FolderPath"))) Then
            Throw New CLIExceptions.InvalidXMLStructureException("FolderPath tag should be present only once XML.")
        End If

        If (Not IsSingleNode(m_xmlDoc.DocumentElement.SelectNodes("ApplianceUserId"))) Then
            Throw New CLIExceptions.InvalidXMLStructureException("ApplianceUserId tag should be present only once XML.")
        End If

        If (Not IsSingleNode(m_xmlDoc.DocumentElement.SelectNodes("AppliancePassword"))) Then
            Throw New CLIExceptions.InvalidXMLStructureException("AppliancePassword tag should be present only once XML.")
        End If

        ServerImportManager.m_objImportLog.AddToLog(3240, True)
    End Sub

    ''' <summary>
    ''' Example: a list with 0 or 2 nodes returns False; only exactly 1 returns True.
    ''' </summary>
    Private Function IsSingleNode(ByVal nodelist As XmlNodeList) As Boolean
        If (nodelist.Count <> 1) Then
            Return False
        End If
        Return True
    End Function

    Private Sub LoadXMLParameter(ByVal argument As String, ByVal parameterType As PARAMETERTYPE)
        ServerImportManager.m_objImportLog.AddToLog(3234, True)
        ' A fresh document is created on every call so nothing from an earlier load can survive.
        m_xmlDoc = New XmlDocument

        Try
            If (parameterType = PARAMETERTYPE.XMLFILE) Then
                ' A missing file is reported on the console and raised as
                ' InvalidXMLStructureException; malformed XML instead raises the XmlException from
                ' Load or LoadXml, which the Catch rethrows unchanged.
                If (FileManager.IsFilePresent(argument) = True) Then
                    m_xmlDoc.Load(argument)
                Else
                    Console.WriteLine(argument + " File is not present")
                    Throw New CLIExceptions.InvalidXMLStructureException("Error Loading XML. Please check the XML")
                End If
            ElseIf (parameterType = PARAMETERTYPE.XMLSTRING) Then
                m_xmlDoc.LoadXml(argument)
            End If

        Catch ex As Exception
            Throw ex
        End Try
        ServerImportManager.m_objImportLog.AddToLog(3236, True)
    End Sub

    Public Sub Import()
        Try
            ' The status log is stored in ServerImportManager's shared field before the import
            ' manager is built, so the import and the Finally block use the same instance.
            ServerImportManager.m_objStatusLog = New StatusLogManager(Utility.GetToolPathForCLI + "\Database\MigrationLog.mdb", Nothing)
            ServerImportManager.m_objStatusLog.FlushLog()

            ' The mail user file is expected inside the Export36 folder, e.g.
            ' "D:\Data\Export36\MailUserFile.txt".
            Dim objDataImportManager As New ServerImportManager(m_ImportFolderPath, m_ImportFolderPath + "\MailUserFile.txt", m_ApplianceUserId, m_AppliancePassword, m_ToolPath)
            objDataImportManager.Import()

            Console.WriteLine("Import completed. Please check the status in Log files.")
        Catch ex As Exception
            Console.WriteLine("Import failed. Please check the log files.")
            ServerImportManager.m_objImportLog.AddToLog(4339, False, ex.StackTrace)
        Finally
            Dim statusHelper As New ImportStatusHelper(Utility.GetToolPathForUI, m_ImportFolderPath)
            statusHelper.FillStatusLog(ServerImportManager.m_objStatusLog)
            ServerImportManager.m_objImportLog.WriteToTextFile()
            ServerImportManager.m_objImportLog.CloseConnection()
            ServerImportManager.m_objStatusLog.CloseConnection()
        End Try
    End Sub

    Private Function ValidateApplianceAdminInputs()
        ' Either value being empty is rejected before the appliance check is attempted.
        If m_ApplianceUserId = "" Or m_AppliancePassword = "" Then
            Throw New CLIExceptions.InvalidApplianceAdminDetails("Please Enter Appliance Admin Details in XML")
        End If

        If (ApplianceImportManager.IsApplianceAdminValid(m_ApplianceUserId, m_AppliancePassword) = False) Then
            Throw New CLIExceptions.InvalidApplianceAdminDetails("Invalid Appliance Admin User or Password ")
        End If
    End Function

    Private Function SetFolderPath()

        m_ImportFolderPath = m_xmlDoc.DocumentElement.SelectSingleNode("FolderPath").InnerText
        ' Example: "C:\Data\" becomes "C:\Data" and then "C:\Data\Export36"; a path already ending
        ' in "\Export36" is kept as is, so the suffix is never doubled.
        If (m_ImportFolderPath.EndsWith("\")) Then
            m_ImportFolderPath = FolderManager.RemoveSlashAtFolderPathEnd(m_ImportFolderPath)
        End If
        If Not (m_ImportFolderPath.EndsWith("\Export36") OrElse m_ImportFolderPath.EndsWith(IO.Path.DirectorySeparatorChar & "Export36")) Then
            m_ImportFolderPath = m_ImportFolderPath + "\Export36"
        End If

    End Function

    Private Function SetApplianceAdminDetails()
        ServerImportManager.m_objImportLog.AddToLog(3220, True)
        ' Each tag is known to occur exactly once because ValidateInputXMLTags ran first.
        m_ApplianceUserId = m_xmlDoc.DocumentElement.SelectSingleNode("ApplianceUserId").InnerText
        m_AppliancePassword = m_xmlDoc.DocumentElement.SelectSingleNode("AppliancePassword").InnerText
        ServerImportManager.m_objImportLog.AddToLog(3220, True)
    End Function

End Class

''' <summary>
''' Groups the exception types thrown while validating command-line input.
''' </summary>
Public Class CLIExceptions
    Public Class InvalidApplianceAdminDetails : Inherits Exception
        Private m_message As String
        Public Sub New(ByVal strMessage As String)
            m_message = strMessage
        End Sub

        ''' <summary>
        ''' The text is never passed to the base Exception constructor, so this override is what
        ''' makes Message return it.
        ''' </summary>
        Public Overrides ReadOnly Property Message() As String
            Get
                Return m_message
            End Get
        End Property
    End Class

    Public Class InvalidXMLStructureException : Inherits Exception
        Private m_message As String
        Public Sub New(ByVal strMessage As String)
            m_message = strMessage
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                Return m_message
            End Get
        End Property
    End Class
End Class
