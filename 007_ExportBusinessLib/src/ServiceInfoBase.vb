Imports System
Imports System.Xml
Imports System.Collections
Imports System.Text
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports WindowsUtilityLib
Imports System.Runtime.InteropServices

''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
' Module Purpose     : Create Service Data
''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
''' <summary>
''' Shared plumbing for per-service exporters. It looks up the Class node named by m_ClassName
''' in PropertyValueRegistryPath.xml, resolves property values, serializes them as SOAP and
''' writes them to the site's template.
''' </summary>
Public Class ServiceInfoBase

    Dim m_DomainName As String
    Dim m_ClassName As String
    Dim m_SiteRootFolder As String
    ''' <summary>
    ''' All registry reads, including the ASP.NET version, go to HKEY_LOCAL_MACHINE.
    ''' </summary>
    Const BASEKEYREFERENCE As RegistryHelper.BaseKeyReference = RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE

    Public Sub New(ByVal domainName As String, ByVal className As String, ByVal siteRootFolder As String)
        m_DomainName = domainName
        m_ClassName = className
        m_SiteRootFolder = siteRootFolder
    End Sub

    ''' <summary>
    ''' Read Property Value and KeyPath from PropertyValueRegistry.XML and store
    ''' them in a hash table
    ''' </summary>
    ''' <returns>Hash table</returns>
    Public Function GetPropertyValueCollectionForClass() As Hashtable

        m_objExportLog.AddToLog(2302)

        Dim objHTPropertyVales As New Hashtable
        ' A Property node is read from the registry when isPresentInRegistry has child nodes.
        ' Otherwise its DefaultValue text is used as a plain string.
        Dim schemaNodes As XmlNodeList = GetClassNodeForPropertyValueRegistryPathXML.SelectNodes("Property")
        Dim schemaNode As XmlNode
        Dim objRegistryHelper As New RegistryHelper(BASEKEYREFERENCE)
        Dim value As Object
        Dim strKeyPath, StrKeyName, strASPNetVersion As String
        For Each schemaNode In schemaNodes
            If schemaNode("isPresentInRegistry").HasChildNodes = True Then
                ' "@domainname" in KeyPath is replaced with this site's domain, so one map
                ' entry serves every site.
                strKeyPath = ReplaceDomainName(schemaNode.SelectSingleNode("isPresentInRegistry/KeyPath").InnerText, m_DomainName)
                StrKeyName = schemaNode.SelectSingleNode("isPresentInRegistry/KeyName").InnerText
                value = objRegistryHelper.GetKeyValue(strKeyPath, StrKeyName)
            Else
                value = schemaNode("DefaultValue").InnerText
            End If
            ' Hashtable.Add throws on a duplicate key, so Name must be unique within a Class
            ' node. "ASPNetVersion" is also taken by the entry added below.
            objHTPropertyVales.Add(schemaNode("Name").InnerText, value)
        Next

        ' If the ASP.NET key cannot be read, 1.1.4322.0 is used and the export carries on.
        Try
            strASPNetVersion = objRegistryHelper.GetKeyValue("SOFTWARE\Microsoft\ASP.NET\", "RootVer")
        Catch ex As Exception
            strASPNetVersion = "1.1.4322.0"
        End Try
        objHTPropertyVales.Add("ASPNetVersion", strASPNetVersion)

        m_objExportLog.AddToLog(2304)

        Return objHTPropertyVales
    End Function

    Public Function WriteClassDataToXMLFile(ByRef p_Obj As Object)

        m_objExportLog.AddToLog(2306)

        Dim objClassNode As XmlNode = GetClassNodeForPropertyValueRegistryPathXML()

        ' p_Obj is ByRef, so a variable passed in now holds the SOAP string instead of the
        ' original data.
        p_Obj = GetDataInSOAPFormat(p_Obj)

        ' When InsertIntoXML has content, the SOAP replaces one tag's contents inside an
        ' existing template. Otherwise the file at FilePath is overwritten with the SOAP
        ' alone.
        If objClassNode("InsertIntoXML").HasChildNodes Then
            InsertServiceInfoIntoTemplate(p_Obj, objClassNode)
        Else
            WriteDataToFile(p_Obj, GetFilePath(objClassNode))
        End If

        m_objExportLog.AddToLog(2308)

    End Function

    Private Sub InsertServiceInfoIntoTemplate(ByVal p_obj As Object, ByVal classNode As XmlNode)
        m_objExportLog.AddToLog(2310)

        Dim xmlDoc As XmlDocument
        Dim filePath As String = GetFilePath(classNode)
        xmlDoc = LoadXMLTemplate(filePath)
        Dim objServiceNode As XmlNode = GetServiceNode(classNode, xmlDoc)
        Dim strInsertContentsInTag As String = classNode("InsertIntoXML")("InsertContentsInTag").InnerText

        ' Setting InnerXml discards the tag's previous children, so a repeated export replaces
        ' the data rather than appending to it.
        objServiceNode(strInsertContentsInTag).InnerXml = CType(p_obj, String)

        xmlDoc.Save(filePath)

        m_objExportLog.AddToLog(2312)

    End Sub

    Public Sub RemoveServiceXMLFromTemplate()
        m_objExportLog.AddToLog(2314)

        Dim objXmlDoc As New XmlDocument
        Dim objClassNode As XmlNode = GetClassNodeForPropertyValueRegistryPathXML()
        Dim filePath As String = GetFilePath(objClassNode)
        objXmlDoc.Load(filePath)
        ' The service node must be a direct child of Site/Services/VirtualService, otherwise
        ' RemoveChild throws.
        Dim objServicesNode As XmlNode = objXmlDoc.SelectSingleNode("Site/Services/VirtualService")
        objServicesNode.RemoveChild(GetServiceNode(objClassNode, objXmlDoc))
        objXmlDoc.Save(filePath)

        m_objExportLog.AddToLog(2316)

    End Sub

    Private Function GetServiceNode(ByVal classNode As XmlNode, ByVal xmldoc As XmlDocument) As XmlNode
        m_objExportLog.AddToLog(2318)

        Dim objNodeCheckService As XmlNode = classNode("InsertIntoXML")
        ' CheckServiceNameInPath is an XPath evaluated from the document element. The loop
        ' stops at the first node whose Name child equals ServiceName.
        Dim strXpath As String = objNodeCheckService("CheckServiceNameInPath").InnerText
        Dim stringAttributeValue As String = objNodeCheckService("ServiceName").InnerText
        Dim NodeList As XmlNodeList = xmldoc.DocumentElement.SelectNodes(strXpath)

        Dim objNode As XmlNode
        For Each objNode In NodeList
            If objNode("Name").InnerText = stringAttributeValue Then
                Exit For
            End If
        Next
        ' With no match the loop leaves the last node; there is no node of that service then.
        If objNode IsNot Nothing AndAlso objNode("Name").InnerText <> stringAttributeValue Then objNode = Nothing

        m_objExportLog.AddToLog(2320)

        Return objNode

    End Function

    ''' <summary>
    ''' Retrieves the file path from the class node
    ''' </summary>
    ''' <param name="classNode">The node of the corresponding class</param>
    ''' <returns>string</returns>
    Public Function GetFilePath(ByVal classNode As XmlNode) As String
        m_objExportLog.AddToLog(2322)

        m_objExportLog.AddToLog(2324)

        ' Joined without a separator, so the root or FilePath must supply one. For example,
        ' "C:\Sites\a" and "\Template.xml" give "C:\Sites\a\Template.xml".
        Return m_SiteRootFolder & classNode("FilePath").InnerText
    End Function

    ''' <summary>
    ''' Loads the XML template and returns the Node of the corresponding class
    ''' </summary>
    ''' <returns>XmlNode</returns>
    Public Function GetClassNodeForPropertyValueRegistryPathXML() As XmlNode
        m_objExportLog.AddToLog(2326)

        Dim templateXmlDoc As XmlDocument
        ' The map is parsed from disk on every call, so each lookup costs a file load.
        templateXmlDoc = LoadXMLTemplate(m_TemplateFolderPath & "\PropertyValueRegistryPath.xml")

        m_objExportLog.AddToLog(2328)

        ' The class name is placed inside single quotes in the XPath, so it must not contain
        ' an apostrophe.
        Return templateXmlDoc.DocumentElement.SelectSingleNode("Site/" & "Class[@name='" & m_ClassName & "']")
    End Function

    ''' <summary>
    ''' Replaces domain name in the supplied template
    ''' </summary>
    ''' <param name="stringToBeSearched">The srting where domain name 
    ''' has to be replaced</param>
    ''' <param name="domainName">The actual name of the domain</param>
    ''' <returns>string </returns>
    Public Shared Function ReplaceDomainName(ByVal stringToBeSearched As String, ByVal domainName As String) As String
        m_objExportLog.AddToLog(2042, , , domainName)

        m_objExportLog.AddToLog(2044, , , domainName)

        ' Replace is case-sensitive, so only the lowercase token "@domainname" is substituted.
        Return stringToBeSearched.Replace("@domainname", domainName)
    End Function

    ''' <summary>
    ''' Replaces reseller name in the supplied template
    ''' </summary>
    ''' <param name="stringToBeSearched">The srting where reseller name
    ''' has to be replaced</param>
    ''' <param name="ResellerName">The actual name of the reseller</param>
    ''' <returns>string</returns>
    Public Shared Function ReplaceResellerName(ByVal stringToBeSearched As String, _
      ByVal ResellerName As String) As String
        m_objExportLog.AddToLog(2330, , , , ResellerName)

        m_objExportLog.AddToLog(2332, , , , ResellerName)

        Return stringToBeSearched.Replace("@resellername", ResellerName)
    End Function
    ''' <summary>
    ''' Load the XML Template
    ''' </summary>
    ''' <param name="filePath">The path of the xml that has to be loaded</param>
    ''' <returns>XMLDocument</returns>
    ''' <remarks>returns the xmldocument </remarks>
    Protected Function LoadXMLTemplate(ByVal filePath As String) As XmlDocument
        m_objExportLog.AddToLog(2334)

        Dim xmlDoc As New XmlDocument

        xmlDoc.Load(filePath)

        m_objExportLog.AddToLog(2336)

        Return xmlDoc
    End Function

    ''' <summary>
    ''' This function converts the input data into SOAP format
    ''' </summary>
    ''' <param name="p_Data">Input data</param>
    ''' <returns>Serialized data in string format</returns>
    Public Function GetDataInSOAPFormat(ByVal p_Data As Object) As String
        m_objExportLog.AddToLog(2338)

        Dim formatter As New SoapFormatter
        Dim stream As New MemoryStream
        If IsNothing(p_Data) Then
            formatter.Serialize(stream, New Object)
            m_objExportLog.AddToLog(2340)
            Return Encoding.UTF8.GetString(stream.GetBuffer(), 0, CInt(stream.Length))
        Else
            formatter.Serialize(stream, p_Data)
            ' GetBuffer returns the whole internal buffer, which can be longer than the data.
            ' Length limits decoding to the bytes actually written.
            Dim objstrData As String = Encoding.UTF8.GetString(stream.GetBuffer(), 0, CInt(stream.Length))
            m_objExportLog.AddToLog(2340)

            Return objstrData
        End If

    End Function

    Private Sub WriteDataToFile(ByVal p_Data As Object, ByVal p_FileName As String)
        m_objExportLog.AddToLog(2342)

        Dim fsFile As FileStream
        Dim data() As Byte
        Try
            ' FileMode.Create truncates an existing file, so the file ends up holding only
            ' this payload.
            fsFile = New FileStream(p_FileName, FileMode.Create)
            data = Encoding.UTF8.GetBytes(p_Data.ToCharArray)
            fsFile.Write(data, 0, data.Length)
            m_objExportLog.AddToLog(2344)

            Return
        Catch Excp As Exception
            System.Console.WriteLine("Failed to write. Reason: " & Excp.Message)
            Throw
        Finally
            If fsFile IsNot Nothing Then fsFile.Close()
        End Try
    End Sub

    ''' <summary>
    '''     Returns whether the supplied service is enabled
    ''' </summary>
    ''' <returns>
    '''     A boolean value
    ''' </returns>
    Public Shared Function IsServiceEnabled(ByVal serviceName As SiteExportManager.ServiceType, ByRef htService As Hashtable) As Boolean
        m_objExportLog.AddToLog(2346)

        m_objExportLog.AddToLog(2348)

        ' The value is looked up by the enum member's name and converted to Integer: 0 means
        ' disabled and any other number means enabled. A missing key gives Nothing, which CInt
        ' turns into 0, so the result is False.
        Return CType(CInt(htService(serviceName.ToString)), Boolean)
    End Function

End Class
