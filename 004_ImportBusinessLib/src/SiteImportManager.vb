' Prepares an extracted site folder for import by rewriting its web-hosting configuration files to
' suit the local machine. The constructor reads the domain name from info.xml under the import
' root, so every later step assumes that file is there. UpdateSiteInfo then runs the update steps
' in a fixed order. Each step loads info.xml or odbcdsn.xml again, edits key/value items in a
' SOAP-style array inside a service's config node, and saves the file straight back, so no XML is
' held between calls. Local values come from the site data path reader, the configuration database
' on this machine and the ODBC driver entries in the registry.
Option Explicit On
Imports System.IO
Imports System.Xml
Imports WindowsUtilityLib.FolderManager
Imports WindowsUtilityLib.FileManager
Imports WindowsUtilityLib.LogManager
Imports WindowsUtilityLib.EPW40DataReader
Imports WindowsUtilityLib.RegistryHelper
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports WindowsUtilityLib

Public Class SiteImportManager

#Region "Declarations"

    Private m_DomainName As String
    Private m_RootFolderForImport As String
    Private m_SiteOwnerName As String
    Private m_PoolID As Integer
    Private m_PoolName As String
    ''' <summary>
    ''' Appended directly to the import root, so the root must not end in a backslash:
    ''' "C:\Import\site1" gives "C:\Import\site1\Services\WebHosting_2.0.0\info.xml".
    ''' </summary>
    Private Const WEBINFOXML_FQN As String = "\Services\WebHosting_2.0.0\info.xml"

    Private Const ODBCDSNXML_FQN As String = "\Services\WebHosting_2.0.0\odbc_2.0.0\odbcdsn.xml"
    ''' <summary>
    ''' Registry keys under LocalMachine whose Driver value holds the full path of the local ODBC
    ''' driver DLL; UpdateODBCXML copies these paths into odbcdsn.xml.
    ''' </summary>
    Private Const ACCESSDRIVER_PATH As String = "SOFTWARE\ODBC\ODBCINST.INI\Microsoft Access Driver (*.mdb)"
    Private Const ACCESSDRIVER_KEY As String = "Driver"
    Private Const SQLDRIVER_PATH As String = "SOFTWARE\ODBC\ODBCINST.INI\SQL Server"
    Private Const SQLDRIVER_KEY As String = "Driver"

    ''' <summary>
    ''' Catalog opened by ExecuteScaler on the SQL Server named after this machine.
    ''' </summary>
    Private Const CONFIGDBNAME As String = "Minonex_WVH_Configuration"
#End Region

#Region "Properties"

    Public ReadOnly Property DomainName() As Object
        Get
            Return m_DomainName
        End Get
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' The domain name is read here rather than on first use, so a missing info.xml makes
    ''' construction itself throw DomainNameNotFound.
    ''' </summary>
    Public Sub New(ByVal RootFolderForImport As String, ByVal SiteOwnerName As String, _
            ByVal PoolID As Integer, ByVal PoolName As String)

        m_objImportLog.AddToLog(3088)

        m_RootFolderForImport = RootFolderForImport
        m_SiteOwnerName = SiteOwnerName
        m_PoolID = PoolID
        m_PoolName = PoolName

        m_DomainName = GetSiteDomainName()

        m_objImportLog.AddToLog(3090)

    End Sub

#End Region

#Region "Site Information Extraction Functions"

    ''' <summary>
    ''' The existence check uses the DomainName argument, while both log entries record the domain
    ''' stored by the constructor.
    ''' </summary>
    Public Function IsSitePresent(ByVal DomainName As String) As Boolean

        m_objImportLog.AddToLog(3092, , m_DomainName)
        Dim objEPW40DataReader As New EPW40DataReader
        m_objImportLog.AddToLog(3094, , m_DomainName)

        Return objEPW40DataReader.ifSiteExists(DomainName)

    End Function

    ''' <summary>
    ''' Reads SiteData/Name under the document element of info.xml and trims surrounding white
    ''' space.
    ''' </summary>
    Private Function GetSiteDomainName() As String
        'Takes the domainname from approximately proper place.

        'This function might throw following exceptions 
        'MinonexProImportExceptionList.DomainNameNotFound 
        m_objImportLog.AddToLog(3096)
        Dim infoXMLFilenameDomainName As Object = m_RootFolderForImport & WEBINFOXML_FQN
        If IsFilePresent(infoXMLFilenameDomainName) Then

            Dim xmlNameDoc As New XmlDocument
            xmlNameDoc.Load(infoXMLFilenameDomainName)
            Return xmlNameDoc.DocumentElement.SelectSingleNode("SiteData/Name").InnerText.Trim

        Else       'No data from any XML file 

            Throw New MinonexProImportExceptionList.DomainNameNotFound("Site information XML is not present in folder path " & m_RootFolderForImport & ".")
        End If

    End Function

#End Region

#Region "Generic Functions to Acess InfoXML"

    ''' <summary>
    ''' The flag is the IISApplProtection value of the w3svc service. The CType conversion accepts
    ''' "True" or "False" text and throws on text it cannot convert.
    ''' </summary>
    Private Function IsSiteUsingSharedPool() As Boolean
        m_objImportLog.AddToLog(3100)
        Dim strReturnValue As String
        strReturnValue = GetPropertyValueInInfoXML("w3svc", "IISApplProtection")
        m_objImportLog.AddToLog(3102)

        Return CType(strReturnValue, Boolean)

    End Function


    ''' <summary>
    ''' Scans the item elements of the SOAP-ENC:Array under the envelope body and returns the _value
    ''' of the first item whose _key matches exactly. If no key matches, the function ends without a
    ''' Return, so VB yields Nothing. The closing log entry is written only in that case.
    ''' </summary>
    Private Function GetPropertyNodeValueFromSOAP(ByRef ServiceData As XmlNode, ByVal propertyName As String) As String
        m_objImportLog.AddToLog(3104)
        Dim currentItem As XmlNode
        Dim allItems As XmlNodeList

        allItems = ServiceData("SOAP-ENV:Envelope")("SOAP-ENV:Body")("SOAP-ENC:Array").SelectNodes("item")
        For Each currentItem In allItems
            If currentItem("_key").InnerText = propertyName Then
                Return currentItem("_value").InnerText
            End If
        Next
        m_objImportLog.AddToLog(3106)
    End Function

    ''' <summary>
    ''' Throws SiteInfoXMLNotFound when info.xml is absent. Otherwise it finds the
    ''' VirtualServiceComponentData whose Name equals serviceName and reads the property from that
    ''' entry's config node.
    ''' </summary>
    Private Function GetPropertyValueInInfoXML(ByVal serviceName As String, ByVal propertyName As String) As String

        m_objImportLog.AddToLog(3108)
        Dim currentService As XmlNode
        Dim allServices As XmlNodeList
        Dim serviceConfiguration As XmlDocument
        Dim InfoXMLFilename As String
        InfoXMLFilename = m_RootFolderForImport & WEBINFOXML_FQN
        If IsFilePresent(InfoXMLFilename) Then

            serviceConfiguration = New XmlDocument
            serviceConfiguration.Load(InfoXMLFilename)
            ' If no entry matches, the loop still leaves currentService on the last entry, which
            ' is why the name is compared again after the loop.
            allServices = serviceConfiguration.DocumentElement.SelectNodes("Services/VirtualService/VirtualServiceComponentData")
            For Each currentService In allServices
                If currentService.SelectSingleNode("Name").InnerText = serviceName Then
                    Exit For
                End If
            Next
        Else        'File name 
            Throw New MinonexProImportExceptionList.SiteInfoXMLNotFound("Site information XML is not present in folder path " & m_RootFolderForImport & ".")
        End If

        m_objImportLog.AddToLog(3110)
        ' With no service of that name the property has no value, as for a missing key.
        If currentService Is Nothing OrElse currentService.SelectSingleNode("Name").InnerText <> serviceName Then Return Nothing
        Return GetPropertyNodeValueFromSOAP(currentService.SelectSingleNode("config"), propertyName)

    End Function

    ''' <summary>
    ''' Only the first item with a matching _key is changed. If no key matches, the data is left as
    ''' it was and no item is added.
    ''' </summary>
    Private Sub UpdatePropertyNodeValueInSOAP(ByRef serviceData As XmlNode, ByVal propertyName As String, ByVal newPropertyValue As String, Optional ByVal oldPropertyValue As String = Nothing, Optional ByVal replaceInPart As Boolean = False)
        m_objImportLog.AddToLog(3112)
        Dim currentItem As XmlNode
        Dim allItems As XmlNodeList
        Dim strPropertyValue As String
        allItems = serviceData("SOAP-ENV:Envelope")("SOAP-ENV:Body")("SOAP-ENC:Array").SelectNodes("item")
        For Each currentItem In allItems
            If currentItem("_key").InnerText = propertyName Then           'Normal replacement of values
                If replaceInPart = False Then
                    currentItem("_value").InnerText = newPropertyValue

                    Exit For
                Else
                strPropertyValue = currentItem("_value").InnerText
                ' String.Replace swaps every occurrence, e.g. the value "C:\old\site" with old
                ' "C:\old" and new "D:\new" becomes "D:\new\site".
                strPropertyValue = strPropertyValue.Replace(oldPropertyValue, newPropertyValue) 'Only a specific part of value is to be replaced
                currentItem("_value").InnerText = strPropertyValue
                Exit For
                End If
            End If
        Next
        m_objImportLog.AddToLog(3114)

    End Sub

    ''' <summary>
    ''' Unlike GetPropertyValueInInfoXML, this does nothing when info.xml is absent. When the file
    ''' is present, it is saved even if no service or key matched.
    ''' </summary>
    Private Sub UpdatePropertyValueInInfoXML(ByVal serviceName As String, ByVal propertyName As String, ByVal newPropertyValue As String, Optional ByVal oldPropertyValue As String = Nothing, Optional ByVal replaceInPart As Boolean = False)
        m_objImportLog.AddToLog(3116)
        Dim currentService As XmlNode
        Dim allServices As XmlNodeList
        Dim serviceConfiguration As XmlDocument
        Dim InfoXMLFilename As String
        InfoXMLFilename = m_RootFolderForImport & WEBINFOXML_FQN

        If IsFilePresent(InfoXMLFilename) Then
            serviceConfiguration = New XmlDocument
            serviceConfiguration.Load(InfoXMLFilename)
            allServices = serviceConfiguration.DocumentElement.SelectNodes("Services/VirtualService/VirtualServiceComponentData")
            For Each currentService In allServices
                If currentService.SelectSingleNode("Name").InnerText = serviceName Then
                    UpdatePropertyNodeValueInSOAP(currentService.SelectSingleNode("config"), propertyName, newPropertyValue, oldPropertyValue, replaceInPart)
                    Exit For
                End If
            Next

            serviceConfiguration.Save(InfoXMLFilename)
        End If
        m_objImportLog.AddToLog(3118)

    End Sub

#End Region

#Region "Update Information XML"
    ''' <summary>
    ''' The steps share no memory, only the files on disk. Each one saves its own changes, so if a
    ''' later step throws, the earlier edits stay written. The exception is logged with its stack
    ''' trace and the caller gets False.
    ''' </summary>
    Public Function UpdateSiteInfo() As Boolean            'This function will contain all functions.
        Try
            m_objImportLog.AddToLog(3120)
            UpdateInfoXML()                                 'Update info.xml for servicewise info

            UpdateIP_InfoXML()                              'Update IPs

            UpdatePoolID()                                  'Pool ID

            UpdateODBCXML()                                 'Update ODBC DLL names in odbcdsn.xml

            m_objImportLog.AddToLog(3122)
            Return True
        Catch ex As Exception
            m_objImportLog.AddToLog(4320, False, ex.StackTrace, m_DomainName)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Targets the config of the first VirtualService element and sets its lowercase "homedir" key.
    ''' Key matching is case-sensitive, so this is separate from the w3svc "HomeDir" set later. With
    ''' siteDataPath "D:\Sites\" and domain "example.com", the value becomes
    ''' "D:\Sites\Domains\example.com\ROOT".
    ''' </summary>
    Private Function UpdateWebHostingHomeDir(ByVal siteDataPath As String)
        m_objImportLog.AddToLog(3124, , m_DomainName)

        Dim InfoXMLFilename As String
        Dim dirInfoXML As XmlDocument
        InfoXMLFilename = m_RootFolderForImport & WEBINFOXML_FQN
        If IsFilePresent(InfoXMLFilename) Then
            dirInfoXML = New XmlDocument
            dirInfoXML.Load(InfoXMLFilename)
            Dim confignode As XmlNode
            confignode = dirInfoXML.DocumentElement.SelectSingleNode("Services/VirtualService/config")

            ' siteDataPath is joined without a separator, so it must already end in a backslash.
            Dim newhomedir As String = siteDataPath & "Domains\" & m_DomainName & "\ROOT"
            UpdatePropertyNodeValueInSOAP(confignode, "homedir", newhomedir)   'mod path wvh

            dirInfoXML.Save(InfoXMLFilename)
        End If
        m_objImportLog.AddToLog(3126, , m_DomainName)
    End Function

#End Region

#Region "Fulfill Pre-requisites"


    ''' <summary>
    ''' Runs only when the first VirtualService is named WebHosting. Each
    ''' UpdatePropertyValueInInfoXML call reloads and saves info.xml, so the edits are applied to
    ''' the file one after another.
    ''' </summary>
    Private Function UpdateInfoXML()
        m_objImportLog.AddToLog(3128, , m_DomainName)

        If IsWebHostingEnabled() Then
            Dim siteDataPath As String
            Dim phptoolid As String
            Dim cpName As String
            Dim homedir As String
            Dim objEPW40DataReader As New EPW40DataReader
            siteDataPath = objEPW40DataReader.GetEPW40SiteDataPath()
            phptoolid = GetphpMyadmindbToolID()
            UpdateWebHostingHomeDir(siteDataPath)
            ' For siteDataPath "D:\Sites\" and domain "example.com", this gives
            ' "D:\Sites\Domains\example.com\ROOT\Inetpub\wwwroot". The log folder below follows
            ' the same pattern under ROOT\LogFiles.
            homedir = siteDataPath & "Domains\" & m_DomainName & "\ROOT\Inetpub\wwwroot"
            Dim logdir As String
            logdir = siteDataPath & "Domains\" & m_DomainName & "\ROOT\LogFiles"
            cpName = System.Environment.MachineName
            UpdatePropertyValueInInfoXML("w3svc", "HomeDir", homedir)
            UpdatePropertyValueInInfoXML("w3svc", "IISLogDir", logdir)
            ' The control panel entry is set to the bare machine name, not to a full address.
            UpdatePropertyValueInInfoXML("w3svc", "CPUrl", cpName)
            UpdatePropertyValueInInfoXML("mysql", "DatabaseTools", phptoolid)

        End If
        m_objImportLog.AddToLog(3130, , m_DomainName)
    End Function
    Private Function GetphpMyadmindbToolID() As String

        ' If no phpmyadmin row exists, ExecuteScalar gives Nothing, and that value is what gets
        ' written as the mysql DatabaseTools property.
        Dim strSQL As String = "select id from customdbtools where toolname='phpmyadmin'"
        Return ExecuteScaler(strSQL, CONFIGDBNAME)

    End Function
    ''' <summary>
    ''' Returns the first column of the first row as a string. There is no Catch, so connection and
    ''' query errors reach the caller, while Finally still closes the connection.
    ''' </summary>
    Private Function ExecuteScaler(ByVal strSQL As String, ByVal dbname As String) As String
        'Throws Exceptions

        Dim cmd As SqlCommand
        Dim conn As SqlConnection = Nothing
        Dim strconn As String
        Dim strReturnValue As String
        ' Connects with Windows integrated security to the default SQL Server instance named after
        ' this machine. The database name is placed inside quotes in the connection string.
        strconn = "Data Source='" & System.Environment.MachineName & "';Trusted_Connection=Yes;Initial Catalog='" & dbname & "'"

        Try
            cmd = New SqlCommand(strSQL)
            conn = New SqlConnection(strconn)
            cmd.Connection = conn
            conn.Open()
            strReturnValue = CType(cmd.ExecuteScalar(), String)
            conn.Close()
            Return strReturnValue

        Finally
            ' After an exception the connection may still be open or broken, so it is closed here.
            ' On the normal path it was already closed before Return.
            If Not IsNothing(conn) AndAlso (conn.State = ConnectionState.Open Or conn.State = ConnectionState.Broken) Then
                conn.Close()
            End If
            conn = Nothing
            cmd = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Loads info.xml without checking that it exists, so a missing file raises an exception from
    ''' Load. The match on "WebHosting" is exact and case-sensitive, and only the first
    ''' VirtualService is read.
    ''' </summary>
    Private Function IsWebHostingEnabled() As Boolean
        m_objImportLog.AddToLog(3132)
        Dim webhostingsite As New XmlDocument

        webhostingsite.Load(m_RootFolderForImport & WEBINFOXML_FQN)
        Dim ServiceName As String = webhostingsite.DocumentElement.SelectSingleNode("Services/VirtualService/ServiceName").InnerText
        If ServiceName = "WebHosting" Then
            m_objImportLog.AddToLog(3134)
            Return True
        Else
            m_objImportLog.AddToLog(3134)
            Return False
        End If

    End Function



    ''' <summary>
    ''' Repoints driver paths in odbcdsn.xml to the DLLs installed on this machine. The registry is
    ''' read even when the XML file is absent, so missing driver entries fail before the file check.
    ''' </summary>
    Private Function UpdateODBCXML()
        'Throws Exceptions

        m_objImportLog.AddToLog(3136)
        Dim AccessStringOnTargetMachine As String
        Dim SQLStringOnTargetMachine As String
        Dim ParsedAccessStringOnTargetMachine As String
        Dim ParsedSQLStringOnTargetMachine As String
        Dim objRegHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.LocalMachine)
        AccessStringOnTargetMachine = objRegHelper.GetKeyValue(ACCESSDRIVER_PATH, ACCESSDRIVER_KEY)
        SQLStringOnTargetMachine = objRegHelper.GetKeyValue(SQLDRIVER_PATH, SQLDRIVER_KEY)

        ' Comparing on the upper-cased file name, leading backslash included, matches an item
        ' whatever its folder or case. Keeping the backslash stops "\DRV.DLL" from matching
        ' "\MYDRV.DLL".
        ParsedAccessStringOnTargetMachine = ParseDLLName(AccessStringOnTargetMachine).ToUpper()
        ParsedSQLStringOnTargetMachine = ParseDLLName(SQLStringOnTargetMachine).ToUpper()

        If IsFilePresent(m_RootFolderForImport & ODBCDSNXML_FQN) Then

            Dim ODBCXML As XmlDocument
            Dim odbcarray As XmlNodeList
            Dim odbcnode As XmlNode
            Dim objarraynodes As XmlNodeList
            Dim objnode As XmlNode
            Dim odbcnodeInnnerText As String
            ODBCXML = New XmlDocument
            ODBCXML.Load(m_RootFolderForImport & ODBCDSNXML_FQN)
            odbcarray = ODBCXML("SOAP-ENV:Envelope")("SOAP-ENV:Body").GetElementsByTagName("SOAP-ENC:Array")

            For Each odbcnode In odbcarray
                objarraynodes = odbcnode.SelectNodes("item")
                For Each objnode In objarraynodes
                    odbcnodeInnnerText = objnode.InnerText.ToUpper()
                    ' The Access driver is tested first, so an item that contains both names gets
                    ' the Access path. The whole item text is replaced, e.g. "X:\Old\drv.dll"
                    ' becomes the local "C:\New\drv.dll".
                    If odbcnodeInnnerText.IndexOf(ParsedAccessStringOnTargetMachine) >= 0 Then
                        objnode.InnerText = AccessStringOnTargetMachine

                    ElseIf odbcnodeInnnerText.IndexOf(ParsedSQLStringOnTargetMachine) >= 0 Then
                        objnode.InnerText = SQLStringOnTargetMachine

                    End If
                Next
            Next
            ODBCXML.Save(m_RootFolderForImport & ODBCDSNXML_FQN)
        End If
        m_objImportLog.AddToLog(3138)

    End Function

    ''' <summary>
    ''' Keeps everything from the last backslash on, so "C:\x\y\drv.dll" gives "\drv.dll".
    ''' </summary>
    Private Function ParseDLLName(ByVal dllPath As String) As String
        m_objImportLog.AddToLog(3140)
        m_objImportLog.AddToLog(3142)
        Return dllPath.Substring(dllPath.LastIndexOf("\"))

    End Function


    ''' <summary>
    ''' Reads the config node at Site/Services/VirtualService/config, a different path from the one
    ''' used by the other info.xml readers. When info.xml is absent, the function ends without a
    ''' Return and so yields False.
    ''' </summary>
    Private Function IsNameBasedSite() As Boolean
        'Procedure-To identify a Name Based or IP Based site , in info.xml check the key - "IsIpbased"
        ' if node value is True, it indicates an IP Based site and False indicates a Named Based Site
        'Throws Exceptions
        m_objImportLog.AddToLog(3144)
        Dim webhostingsite As XmlDocument
        Dim confignode As XmlNode
        Dim strIsIpbased As String
        If IsFilePresent(m_RootFolderForImport & WEBINFOXML_FQN) Then

            webhostingsite = New XmlDocument
            webhostingsite.Load(m_RootFolderForImport & WEBINFOXML_FQN)
            confignode = webhostingsite.DocumentElement.SelectSingleNode("Site/Services/VirtualService/config")
            strIsIpbased = GetPropertyNodeValueFromSOAP(confignode, "IsIpbased")
            m_objImportLog.AddToLog(3146)
            Return CType(strIsIpbased, Boolean)

        End If

    End Function

    ''' <summary>
    ''' Only writes its two log entries and changes no data.
    ''' </summary>
    Private Function UpdateIPForNameBasedSite()
        m_objImportLog.AddToLog(3148)
        m_objImportLog.AddToLog(3150)

    End Function


#Region "UpdatingInfoXML"
    Private Function UpdateIP_InfoXML()
        'Import site specification does not provide any info related to IP 
        'Hence the IP values in the info.xml will be updated using the IP value from DNS configuration during 
        'registration of GLOBAL IP in  Host Manager
        'This is done by giving the infoxml to epw to process during site creation
        'Execution of this add-on will not perform any action in this function

        m_objImportLog.AddToLog(3152)
        m_objImportLog.AddToLog(3154)

    End Function

#End Region

#Region "IP Entries in DNS"
    ' Retriving IP address and DNS functions doesnot requires any updation

    Private Function UpdateIP_DNS()
        m_objImportLog.AddToLog(3156)
        m_objImportLog.AddToLog(3158)

    End Function
#End Region

#Region "Pool Id and Names"
    'Pool ID and pool name in infoxml are updated previously in ImportOptions form

    Private Function UpdatePoolID()
        ' UpdateSiteInfo calls this after UpdateIP_InfoXML. Only the PoolID of the first
        ' VirtualService element is set.
        m_objImportLog.AddToLog(3160)

        If IsFilePresent(m_RootFolderForImport & WEBINFOXML_FQN) Then

            Dim infoxml As XmlDocument
            Dim poolIdNode As XmlNode
            infoxml = New XmlDocument
            infoxml.Load(m_RootFolderForImport & WEBINFOXML_FQN)

            poolIdNode = infoxml.DocumentElement.SelectSingleNode("Services/VirtualService/PoolID")
            ' The Integer pool ID becomes its decimal text. If the PoolID element is missing,
            ' poolIdNode is Nothing and the assignment throws, which UpdateSiteInfo catches and
            ' reports as False.
            poolIdNode.InnerText = m_PoolID
            infoxml.Save(m_RootFolderForImport & WEBINFOXML_FQN)

        End If
        m_objImportLog.AddToLog(3162)

    End Function

    ''' <summary>
    ''' Writes the pool name to w3svc AppPoolId only when IsSiteUsingSharedPool returns True. That
    ''' check throws if info.xml is absent or the flag text cannot be converted.
    ''' </summary>
    Private Function UpdatePoolName()

        m_objImportLog.AddToLog(3164)
        If IsSiteUsingSharedPool() = True Then
            UpdatePropertyValueInInfoXML("w3svc", "AppPoolId", m_PoolName)
        End If
        m_objImportLog.AddToLog(3166)

    End Function

#End Region

#End Region

#Region "Public Function"

    ''' <summary>
    ''' Shared, so it needs no instance and can run on a folder whose info.xml would make the
    ''' constructor throw. The result depends only on whether the frontpage service folder exists
    ''' under the root.
    ''' </summary>
    Public Shared Function IsFrontPageEnabled(ByVal rootFolderForImport As String) As Boolean

        If WindowsUtilityLib.FolderManager.IsFolderPresent(rootFolderForImport & "\Services\WebHosting_2.0.0\frontpage_2.0.0") Then
            Return True
        Else
            Return False
        End If

    End Function 'IsFrontPageEnabled

#End Region

End Class
