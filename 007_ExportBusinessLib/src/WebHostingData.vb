' Builds one site's web hosting settings from the "WebHostingData" Class node of
' PropertyValueRegistryPath.xml and writes them into the site's template XML. The constructor does
' all the reading: it takes the registry or default values collected by the base class, normalizes
' a few of them and stores them in private fields. WriteWebHostingData then calls
' GetWebHostingData to pack those fields into DictionaryEntry pairs, serializes them as SOAP
' through the base class, and puts the result under the matching service node. The properties only
' wrap the fields, so any value set between construction and writing is what gets exported.
Imports WindowsUtilityLib
Imports System.Xml

Public Class WebHostingData : Inherits ServiceInfoBase

    Private m_netmask As String
    Private m_OldBandwidthCapped As Boolean
    Private m_IsIpbased As Boolean
    Private m_homedir As String
    Private m_DiskQuota As Integer
    Private m_currentIP As String
    Private m_ip As String
    Private m_BandwidthQuota As Integer
    Private m_BandwidthActionSendMail As Boolean
    Private m_BandwidthCapped As Boolean
    Private m_BandwidthActionStopOrganization As Boolean
    Private m_GlobalChangeIPNotification As Boolean
    Private m_MaxUsers As Long
    Private m_IPSelection As Boolean
    Private m_Server As String
    Private m_CurrentUsersCount As Long
    Private m_BillingCycleStartDay As Integer
    Private m_ChangeIPNotification As Boolean
    ''' <summary>
    ''' Set at the end of the constructor and used afterwards for log entries and for the template's
    ''' SiteData/Name text.
    ''' </summary>
    Private m_DomainName As String

    ''' <summary>
    ''' Setting any of these properties after construction changes what GetWebHostingData emits,
    ''' because it reads the fields directly.
    ''' </summary>
    Public Property Netmask() As String
        Get
            Return m_netmask
        End Get
        Set(ByVal Value As String)
            m_netmask = Value
        End Set
    End Property
    Public Property OldBandwidthCapped() As Boolean
        Get
            Return m_OldBandwidthCapped
        End Get
        Set(ByVal Value As Boolean)
            m_OldBandwidthCapped = Value
        End Set
    End Property
    Public Property IsIpbased() As Boolean
        Get
            Return m_IsIpbased
        End Get
        Set(ByVal Value As Boolean)
            m_IsIpbased = Value
        End Set
    End Property
    Public Property homedir() As String
        Get
            Return m_homedir
        End Get
        Set(ByVal Value As String)
            m_homedir = Value
        End Set
    End Property
    Public Property DiskQuota() As Integer
        Get
            Return m_DiskQuota
        End Get
        Set(ByVal Value As Integer)
            m_DiskQuota = Value
        End Set
    End Property
    Public Property currentIP() As String
        Get
            Return m_currentIP
        End Get
        Set(ByVal Value As String)
            m_currentIP = Value
        End Set
    End Property
    Public Property ip() As String
        Get
            Return m_ip
        End Get
        Set(ByVal Value As String)
            m_ip = Value
        End Set
    End Property
    Public Property BandwidthQuota() As Integer
        Get
            Return m_BandwidthQuota
        End Get
        Set(ByVal Value As Integer)
            m_BandwidthQuota = Value
        End Set
    End Property
    Public Property BandwidthActionSendMail() As Boolean
        Get
            Return m_BandwidthActionSendMail
        End Get
        Set(ByVal Value As Boolean)
            m_BandwidthActionSendMail = Value
        End Set
    End Property
    Public Property BandwidthCapped() As Boolean
        Get
            Return m_BandwidthCapped
        End Get
        Set(ByVal Value As Boolean)
            m_BandwidthCapped = Value
        End Set
    End Property
    Public Property BandwidthActionStopOrganization() As Boolean
        Get
            Return m_BandwidthActionStopOrganization
        End Get
        Set(ByVal Value As Boolean)
            m_BandwidthActionStopOrganization = Value
        End Set
    End Property
    Public Property GlobalChangeIPNotification() As Boolean
        Get
            Return m_GlobalChangeIPNotification
        End Get
        Set(ByVal Value As Boolean)
            m_GlobalChangeIPNotification = Value
        End Set
    End Property
    Public Property MaxUsers() As Long
        Get
            Return m_MaxUsers
        End Get
        Set(ByVal Value As Long)
            m_MaxUsers = Value
        End Set
    End Property
    Public Property IPSelection() As Boolean
        Get
            Return m_IPSelection
        End Get
        Set(ByVal Value As Boolean)
            m_IPSelection = Value
        End Set
    End Property
    Public Property Server() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            m_Server = Value
        End Set
    End Property
    Public Property CurrentUsersCount() As Long
        Get
            Return m_CurrentUsersCount
        End Get
        Set(ByVal Value As Long)
            m_CurrentUsersCount = Value
        End Set
    End Property
    Public Property BillingCycleStartDay() As Integer
        Get
            Return m_BillingCycleStartDay
        End Get
        Set(ByVal Value As Integer)
            m_BillingCycleStartDay = Value
        End Set
    End Property
    Public Property ChangeIPNotification() As Boolean
        Get
            Return m_ChangeIPNotification
        End Get
        Set(ByVal Value As Boolean)
            m_ChangeIPNotification = Value
        End Set
    End Property


    Public Sub New(ByVal domainName As String, ByVal siteRootFolder As String)
        MyBase.New(domainName, "WebHostingData", siteRootFolder)
        ' Logs the parameter rather than m_DomainName, which is not assigned until the end of this
        ' constructor.
        m_objExportLog.AddToLog(2568, , , domainName)

        ' Each Property node is read either from HKEY_LOCAL_MACHINE at its KeyPath or from its
        ' DefaultValue; the table also holds an ASPNetVersion entry that this class does not read.
        Dim htWebHostingData As Hashtable = GetPropertyValueCollectionForClass()
        m_netmask = CType(htWebHostingData("netmask"), String)
        m_OldBandwidthCapped = CType(htWebHostingData("OldBandwidthCapped"), Boolean)

        ' Loose comparison of the table value with a string; any other value, including a missing
        ' key (Nothing compares as an empty string), takes the appliance branch.
        If htWebHostingData("IsIpbased") = "IPBased" Then
            m_IsIpbased = True
            m_IPSelection = True
            m_ip = CType(htWebHostingData("ip"), String)
        Else
            m_IsIpbased = False
            m_IPSelection = False
            ' In the appliance case the exported ip comes from the "applianceIP" property, and no
            ' "ip" value is read.
            m_ip = CType(htWebHostingData("applianceIP"), String)
        End If

        m_homedir = CType(htWebHostingData("homedir"), String)
        m_DiskQuota = CType(htWebHostingData("DiskQuota"), Integer)
        ' A zero quota, and also a missing one because CType(Nothing, Integer) gives 0, is stored
        ' and exported as -1.
        If m_DiskQuota = 0 Then
            m_DiskQuota = -1
        End If

        ' Copied after the branch above, so currentIP always equals whichever address was chosen.
        m_currentIP = m_ip
        m_BandwidthQuota = CType(htWebHostingData("BandwidthQuota"), Integer)
        m_BandwidthActionSendMail = CType(htWebHostingData("BandwidthActionSendMail"), Boolean)
        m_BandwidthCapped = CType(htWebHostingData("BandwidthCapped"), Boolean)
        m_BandwidthActionStopOrganization = CType(htWebHostingData("BandwidthActionStopOrganization"), Boolean)
        m_GlobalChangeIPNotification = CType(htWebHostingData("GlobalChangeIPNotification"), Boolean)
        m_MaxUsers = CType(htWebHostingData("MaxUsers"), Long)
        ' Fixed loopback address; no registry or template value is consulted for Server.
        m_Server = "127.0.0.1"
        m_CurrentUsersCount = CType(htWebHostingData("CurrentUsersCount"), Long)
        ' Local day of the month (1 to 31) at the moment this object is built, not a stored
        ' setting.
        m_BillingCycleStartDay = Date.Now.Day
        m_ChangeIPNotification = CType(htWebHostingData("ChangeIPNotification"), Boolean)
        m_DomainName = domainName


        m_objExportLog.AddToLog(2570, , , domainName)

    End Sub

    Public Function GetWebHostingData() As DictionaryEntry()
        m_objExportLog.AddToLog(2572, , , m_DomainName)
        ' Upper bound 17 gives 18 slots, indexes 0 to 17; adding a setting means raising this
        ' bound and filling the new index.
        Dim arrayWebHostingData(17) As DictionaryEntry
        Dim dicWebHostingData As DictionaryEntry

        dicWebHostingData = New DictionaryEntry("netmask", m_netmask)
        arrayWebHostingData(0) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("OldBandwidthCapped", m_OldBandwidthCapped)
        arrayWebHostingData(1) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("IsIpbased", m_IsIpbased)
        arrayWebHostingData(2) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("homedir", m_homedir)
        arrayWebHostingData(3) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("DiskQuota", m_DiskQuota)
        arrayWebHostingData(4) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("currentIP", m_currentIP)
        arrayWebHostingData(5) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("ip", m_ip)
        arrayWebHostingData(6) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("BandwidthQuota", m_BandwidthQuota)
        arrayWebHostingData(7) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("BandwidthActionSendMail", m_BandwidthActionSendMail)
        arrayWebHostingData(8) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("BandwidthCapped", m_BandwidthCapped)
        arrayWebHostingData(9) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("BandwidthActionStopOrganization", m_BandwidthActionStopOrganization)
        arrayWebHostingData(10) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("GlobalChangeIPNotification", m_GlobalChangeIPNotification)
        arrayWebHostingData(11) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("MaxUsers", m_MaxUsers)
        arrayWebHostingData(12) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("IPSelection", m_IPSelection)
        arrayWebHostingData(13) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("Server", m_Server)
        arrayWebHostingData(14) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("CurrentUsersCount", m_CurrentUsersCount)
        arrayWebHostingData(15) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("BillingCycleStartDay", m_BillingCycleStartDay)
        arrayWebHostingData(16) = dicWebHostingData
        dicWebHostingData = New DictionaryEntry("ChangeIPNotification", m_ChangeIPNotification)
        arrayWebHostingData(17) = dicWebHostingData

        m_objExportLog.AddToLog(2574, , , m_DomainName)

        Return arrayWebHostingData
    End Function

    Public Function WriteWebHostingData()
        m_objExportLog.AddToLog(2576, , , m_DomainName)
        ' The base reloads PropertyValueRegistryPath.xml on every call and picks the Class node by
        ' the name passed to MyBase.New.
        Dim objClassNode As XmlNode = GetClassNodeForPropertyValueRegistryPathXML()

        Dim objXmlDoc As XmlDocument
        ' The site root folder and the FilePath text are joined with no separator, so FilePath
        ' must supply any leading backslash.
        Dim filePath As String = GetFilePath(objClassNode)
        objXmlDoc = LoadXMLTemplate(filePath)
        ' Returns Nothing when no node matches, and the next assignment needs a node, so the
        ' template must already hold this service's node.
        Dim objService As XmlNode = GetServiceNode(objClassNode, objXmlDoc)
        Dim strInsertContentsInTag As String = objClassNode("InsertIntoXML")("InsertContentsInTag").InnerText

        ' The whole SOAP string replaces the tag's existing children; it must parse as XML or
        ' setting InnerXml throws.
        objService(strInsertContentsInTag).InnerXml = GetDataInSOAPFormat(GetWebHostingData)

        ' Path is relative to the document element, so the template must contain a SiteData
        ' element with a Name child directly under its root.
        Dim objSiteDataNameNode As XmlNode = objXmlDoc.DocumentElement.SelectSingleNode("SiteData" + "/" + "Name")
        objSiteDataNameNode.InnerText = m_DomainName

        ' Saving rewrites the template file in place; nothing is written unless every earlier step
        ' succeeded.
        objXmlDoc.Save(filePath)

        m_objExportLog.AddToLog(2578, , , m_DomainName)

    End Function


    ''' <summary>
    ''' Own copy of the lookup because the base version is Private; this one matches the
    ''' "ServiceName" child instead of "Name", so templates for this class must use that element.
    ''' </summary>
    Private Function GetServiceNode(ByVal classNode As XmlNode, ByVal xmlDoc As XmlDocument) As XmlNode
        m_objExportLog.AddToLog(2580, , , m_DomainName)

        Dim objNodeCheckService As XmlNode = classNode("InsertIntoXML")
        Dim strXpath As String = objNodeCheckService("CheckServiceNameInPath").InnerText
        Dim stringAttributeValue As String = objNodeCheckService("ServiceName").InnerText
        ' The XPath from CheckServiceNameInPath is evaluated from the template's root element, and
        ' an empty result leaves objNode as Nothing.
        Dim NodeList As XmlNodeList = xmlDoc.DocumentElement.SelectNodes(strXpath)

        Dim objNode As XmlNode
        ' The first match wins, so a duplicate service entry later in the list is never updated;
        ' with nodes A and B and target C the loop ends on B and the check below then resets it.
        For Each objNode In NodeList
            If objNode("ServiceName").InnerText = stringAttributeValue Then
                Exit For
            End If
        Next
        ' With no match the loop leaves the last node; there is no node of that service then.
        If objNode IsNot Nothing AndAlso objNode("ServiceName").InnerText <> stringAttributeValue Then objNode = Nothing

        m_objExportLog.AddToLog(2582, , , m_DomainName)

        Return objNode

    End Function

End Class
