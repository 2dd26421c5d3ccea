' Each class here gathers one domain's service settings for an export. Except for the alias
' classes, each passes its own section name to the ServiceInfoBase constructor, then calls
' GetPropertyValueCollectionForClass to get a Hashtable of stored values and copies them into
' typed fields. A later Write call packs those fields into key/value pairs and hands them to the
' base WriteClassDataToXMLFile, so each object must be constructed before it is written.
' DomainAliasList and DomainAliasData do not write anything themselves; they only return
' Hashtables for a caller to use. Every step adds a numbered entry to the shared
' ServerExportManager export log before and after its work.
Imports System
Imports System.DirectoryServices
Imports System.IO
Imports System.Data
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.reflection
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports CERTOBJLib
Imports System.Collections
Imports WindowsUtilityLib

''' <summary>
''' Holds the FTP settings of one domain, read from the "FTPServiceData" value collection. A few
''' values are adjusted on the way in: the messages are reduced to ASCII, the connection limit uses
''' a sentinel, the log type comes from IIS, and the port is fixed.
''' </summary>
Public Class FTPServiceData
    Inherits ServiceInfoBase

#Region " Private Data Member "
    Private m_Status As Boolean
    Private m_MessageMaxClients As String
    Private m_AnonymousConnections As Boolean
    Private m_IISPermWrite As Boolean
    Private m_MessageExit As String
    Private m_Timeout As UInteger
    Private m_IISPermRead As Boolean
    ''' <summary>
    ''' Holds -1 when the stored collection marks connections as unlimited; otherwise it holds the
    ''' stored MaxConnections value.
    ''' </summary>
    Private m_MaxConnections As Long
    Private m_CurrentUsersCount As Long
    Private m_MessageWelcome As String
    Private m_Index As Integer
    ''' <summary>
    ''' Filled from the IIS helper in the constructor rather than from the stored value collection.
    ''' </summary>
    Private m_LogType As String
    Private m_UploaderGrpName As String
    Private m_SiteLogs As Boolean
    ''' <summary>
    ''' The constructor always sets this to 0, so the stored collection never supplies the port.
    ''' </summary>
    Private m_FtpPort As Integer
    Private m_UserIsolationMode As Integer
    Private m_URL As String
    ''' <summary>
    ''' Compared against the stored "MaxConnectionsUnlimited" value; a match switches
    ''' m_MaxConnections to the -1 sentinel.
    ''' </summary>
    Const MAXCONNECTIONSUNLIMITED = 1
    ''' <summary>
    ''' Used only to tag the export log entries written by the other methods.
    ''' </summary>
    Dim m_DomainName As String

#End Region

#Region " Public Property "

    Public Property Status() As Boolean
        Get
            Return m_Status
        End Get
        Set(ByVal Value As Boolean)
            m_Status = Value
        End Set
    End Property

    Public Property MessageMaxClients() As String
        Get
            Return m_MessageMaxClients
        End Get
        Set(ByVal Value As String)
            m_MessageMaxClients = Value
        End Set
    End Property

    Public Property AnonymousConnections() As Boolean
        Get
            Return m_AnonymousConnections
        End Get
        Set(ByVal Value As Boolean)
            m_AnonymousConnections = Value
        End Set
    End Property
    Public Property IISPermWrite() As Boolean
        Get
            Return m_IISPermWrite
        End Get
        Set(ByVal Value As Boolean)
            m_IISPermWrite = Value
        End Set
    End Property
    Public Property MessageExit() As String
        Get
            Return m_MessageExit
        End Get
        Set(ByVal Value As String)
            m_MessageExit = Value
        End Set
    End Property
    Public Property Timeout() As UInteger
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As UInteger)
            m_Timeout = Value
        End Set
    End Property
    Public Property IISPermRead() As Boolean
        Get
            Return m_IISPermRead
        End Get
        Set(ByVal Value As Boolean)
            m_IISPermRead = Value
        End Set
    End Property
    Public Property MaxConnections() As Long
        Get
            Return m_MaxConnections
        End Get
        Set(ByVal Value As Long)
            m_MaxConnections = Value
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
    Public Property MessageWelcome() As String
        Get
            Return m_MessageWelcome
        End Get
        Set(ByVal Value As String)
            m_MessageWelcome = Value
        End Set
    End Property
    Public Property Index() As Integer
        Get
            Return m_Index
        End Get
        Set(ByVal Value As Integer)
            m_Index = Value
        End Set
    End Property
    Public Property LogType() As String
        Get
            Return m_LogType
        End Get
        Set(ByVal Value As String)
            m_LogType = Value
        End Set
    End Property
    Public Property UploaderGrpName() As String
        Get
            Return m_UploaderGrpName
        End Get
        Set(ByVal Value As String)
            m_UploaderGrpName = Value
        End Set
    End Property
    Public Property SiteLogs() As Boolean
        Get
            Return m_SiteLogs
        End Get
        Set(ByVal Value As Boolean)
            m_SiteLogs = Value
        End Set
    End Property
    Public Property FtpPort() As Integer
        Get
            Return m_FtpPort
        End Get
        Set(ByVal Value As Integer)
            m_FtpPort = Value
        End Set
    End Property
    Public Property UserIsolationMode() As Integer
        Get
            Return m_UserIsolationMode
        End Get
        Set(ByVal Value As Integer)
            m_UserIsolationMode = Value
        End Set
    End Property
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal Value As String)
            m_URL = Value
        End Set
    End Property

#End Region '*** Public Property
#Region " Public Function "

    ''' <summary>
    ''' Reads every setting once, when the object is built; later changes in the source are not seen
    ''' until a new object is made.
    ''' </summary>
    Sub New(ByVal domainName As String, ByVal siteRootFolder As String)
        ' The section name passed here selects which stored values
        ' GetPropertyValueCollectionForClass returns below.
        MyBase.New(domainName, "FTPServiceData", siteRootFolder)
        ServerExportManager.m_objExportLog.AddToLog(2440, True, vbNullString, domainName)

        Dim myValueCollection As Hashtable = GetPropertyValueCollectionForClass()
        ' Hashtable lookups return Object and are converted implicitly to each field's type. A
        ' missing key returns Nothing, which becomes False, 0 or Nothing depending on the field.
        m_Status = myValueCollection("Status")
        m_MessageMaxClients = myValueCollection("MessageMaxClients")
        m_AnonymousConnections = myValueCollection("AnonymousConnections")
        m_IISPermWrite = myValueCollection("IISPermWrite")
        ' The message is passed through FormatMessageForSpecialChars, so non-ASCII characters
        ' become "?" and "?#?" markers become line breaks before the text is stored.
        m_MessageExit = FormatMessageForSpecialChars(myValueCollection("MessageExit"))
        ' Convert.ToUInt32 turns Nothing into 0. It throws an OverflowException for negative or
        ' too-large numbers, which aborts the whole constructor.
        m_Timeout = Convert.ToUInt32(myValueCollection("Timeout"))
        m_IISPermRead = myValueCollection("IISPermRead")
        ' Example: a stored flag of 1 gives m_MaxConnections = -1 whatever MaxConnections holds. A
        ' flag of 0 copies MaxConnections as it is.
        If myValueCollection("MaxConnectionsUnlimited") = MAXCONNECTIONSUNLIMITED Then

            m_MaxConnections = -1
        Else
            m_MaxConnections = myValueCollection("MaxConnections")
        End If
        m_CurrentUsersCount = myValueCollection("CurrentUsersCount")
        m_MessageWelcome = FormatMessageForSpecialChars(myValueCollection("MessageWelcome"))
        m_Index = myValueCollection("Index")
        m_UploaderGrpName = myValueCollection("UploaderGrpName")
        ' The helper is built for this domain on the local server with the FTP service selected,
        ' and it is used only to read the logging type.
        Dim iiHelper As IISHelper = New IISHelper(Utility.GetServerName(), domainName, True, IISHelper.IISSERVICES.FTP)
        ' Keeps the stored value for SiteLogs, while the log type is taken separately from the
        ' helper.
        m_SiteLogs = myValueCollection("SiteLogs")
        m_FtpPort = 0
        m_LogType = iiHelper.GetLoggingType()
        m_UserIsolationMode = myValueCollection("UserIsolationMode")
        m_URL = myValueCollection("URL")
        m_DomainName = domainName
        ServerExportManager.m_objExportLog.AddToLog(2442, True, vbNullString, domainName)

    End Sub

    '*********************************************************************
    '
    '* Function:	FormatMessageForSpecialChars
    '*
    '* Purpose:		This function is used to convert the message (having special character [copyright, trademark, etc])
    '*				and convert the UNIcode format to ASCII format to write it into the XML file
    '*
    '* Inputs:		pMsgTxt: Message Text
    '*
    '* Outputs:		pMsgTxt		
    '*
    '* Revision History:
    '*
    '* Created	05/04/00
    '*
    '*********************************************************************
    Private Function FormatMessageForSpecialChars(ByVal msgText As String) As String
        'Trasfer msgText to UNIcode format to ASCII usign ASCII.GetBytes function and store it in a byte variable
        Dim unIcodeMessageTestInByte As Byte()
        'This statement will convert UNIcode bytes into ASCII bytes
        unIcodeMessageTestInByte = System.Text.Encoding.Convert(System.Text.Encoding.Unicode, _
        System.Text.Encoding.ASCII, _
        System.Text.Encoding.Unicode.GetBytes(msgText))
        'This statement will convert ASCII bytes into String (along with special char.)
        msgText = System.Text.Encoding.UTF8.GetString(unIcodeMessageTestInByte, 0, _
        unIcodeMessageTestInByte.Length)
        'This statement will convert "?#?" into new line char
        msgText = msgText.Replace("?#?", ControlChars.CrLf)

        Return msgText
    End Function

    ''' <summary>
    ''' Returns an array of pairs rather than a Hashtable, so the 17 entries reach the writer in the
    ''' fixed order listed here.
    ''' </summary>
    Private Function GetFTPServiceData() As DictionaryEntry()
        ServerExportManager.m_objExportLog.AddToLog(2444, True, vbNullString, m_DomainName)
        '** add the property values to myHashTable	
        Dim myHashTable(16) As DictionaryEntry
        myHashTable(0) = New DictionaryEntry("Status", m_Status)
        myHashTable(1) = New DictionaryEntry("MessageMaxClients", m_MessageMaxClients)
        myHashTable(2) = New DictionaryEntry("AnonymousConnections", m_AnonymousConnections)
        myHashTable(3) = New DictionaryEntry("IISPermWrite", m_IISPermWrite)
        myHashTable(4) = New DictionaryEntry("MessageExit", m_MessageExit)
        myHashTable(5) = New DictionaryEntry("Timeout", m_Timeout)
        myHashTable(6) = New DictionaryEntry("IISPermRead", m_IISPermRead)
        myHashTable(7) = New DictionaryEntry("MaxConnections", m_MaxConnections)
        myHashTable(8) = New DictionaryEntry("CurrentUsersCount", m_CurrentUsersCount)
        myHashTable(9) = New DictionaryEntry("MessageWelcome", m_MessageWelcome)
        myHashTable(10) = New DictionaryEntry("Index", m_Index)
        myHashTable(11) = New DictionaryEntry("LogType", m_LogType)
        myHashTable(12) = New DictionaryEntry("UploaderGrpName", m_UploaderGrpName)
        myHashTable(13) = New DictionaryEntry("SiteLogs", m_SiteLogs)
        myHashTable(14) = New DictionaryEntry("FtpPort", m_FtpPort)
        myHashTable(15) = New DictionaryEntry("UserIsolationMode", m_UserIsolationMode)
        myHashTable(16) = New DictionaryEntry("URL", m_URL)
        ServerExportManager.m_objExportLog.AddToLog(2446, True, vbNullString, m_DomainName)
        Return myHashTable
    End Function

    ''' <summary>
    ''' Builds the ordered pairs and passes them straight to the base writer. No value is returned,
    ''' so callers get Nothing.
    ''' </summary>
    Public Function WriteFTPServiceData()
        ServerExportManager.m_objExportLog.AddToLog(2448, True, vbNullString, m_DomainName)
        WriteClassDataToXMLFile(GetFTPServiceData)
        ServerExportManager.m_objExportLog.AddToLog(2450, True, vbNullString, m_DomainName)
    End Function

#End Region '*** Public Function
End Class

''' <summary>
''' Holds the FTP log rollover settings of one domain from the "FTPLogSettingsData" value
''' collection. It has only the two values to read and write.
''' </summary>
Public Class FTPLogSettingsData
    Inherits ServiceInfoBase

#Region " Private Data Member "

    Private m_LogFileTruncateSize As Integer
    Private m_LogFilePeriod As Integer
    ''' <summary>
    ''' Used only to tag this object's export log entries.
    ''' </summary>
    Dim m_DomainName As String

#End Region '*** Private Data Member

#Region " Public Property "

    Public Property LogFileTruncateSize() As Integer
        Get
            Return m_LogFileTruncateSize
        End Get
        Set(ByVal Value As Integer)
            m_LogFileTruncateSize = Value
        End Set
    End Property

    Public Property LogFilePeriod() As Integer
        Get
            Return m_LogFilePeriod
        End Get
        Set(ByVal Value As Integer)
            m_LogFilePeriod = Value
        End Set
    End Property

#End Region '*** Public Property

#Region " Public Function "
    ' ********************************************************************************
    '
    ' * Function: Constructor for FTPLogSettings class. Loads the class members.
    '*
    '* Inputs:
    '*		Domain Name
    '*		Site Root Folder
    '*
    '* Outputs:
    '*		New FTPLOgSettings object
    '*
    ' *******************************************************************************/		
    Sub New(ByVal domainName As String, ByVal siteRootFolder As String)
        MyBase.new(domainName, "FTPLogSettingsData", siteRootFolder)
        ServerExportManager.m_objExportLog.AddToLog(2414, True, vbNullString, domainName)

        Dim myValueCollection As Hashtable = GetPropertyValueCollectionForClass()
        ' Missing keys become 0 through the implicit conversion from Nothing.
        m_LogFileTruncateSize = myValueCollection("LogFileTruncateSize")
        m_LogFilePeriod = myValueCollection("LogFilePeriod")
        m_DomainName = domainName
        ServerExportManager.m_objExportLog.AddToLog(2415, True, vbNullString, domainName)
    End Sub

    ''' <summary>
    ''' Uses a Hashtable, not an ordered array, so the two keys reach the writer in hash order
    ''' rather than the order they are added here.
    ''' </summary>
    Private Function GetFTPLogData() As Hashtable
        ServerExportManager.m_objExportLog.AddToLog(2416, True, vbNullString, m_DomainName)
        Dim myHashTable As Hashtable = New Hashtable()
        myHashTable.Add("LogFileTruncateSize", m_LogFileTruncateSize)
        myHashTable.Add("LogFilePeriod", m_LogFilePeriod)
        ServerExportManager.m_objExportLog.AddToLog(2418, True, vbNullString, m_DomainName)
        Return myHashTable
    End Function

    ''' <summary>
    ''' The base writer receives a Hashtable here, while most sibling classes pass a DictionaryEntry
    ''' array.
    ''' </summary>
    Public Function WriteFTPLogData()
        ServerExportManager.m_objExportLog.AddToLog(2420, True, vbNullString, m_DomainName)
        WriteClassDataToXMLFile(GetFTPLogData())
        ServerExportManager.m_objExportLog.AddToLog(2422, True, vbNullString, m_DomainName)
    End Function

#End Region '*** Public Function
End Class

''' <summary>
''' Holds the FrontPage authoring and mail settings of one domain from the "FrontPageServiceData"
''' value collection. Each stored value is copied unchanged.
''' </summary>
Public Class FrontPageServiceData
    Inherits ServiceInfoBase

#Region " Private Data Member "

    Private m_SMTPHost As String
    Private m_RequireSSL As Boolean
    Private m_EnableAuthoring As Boolean
    Private m_UserSAMAccountName As String
    Private m_MailReplyTo As String
    Private m_MailSender As String
    ''' <summary>
    ''' Used only to tag this object's export log entries.
    ''' </summary>
    Dim m_domainName As String
#End Region '*** Private Data Member

#Region " Public Property "

    Public Property SMTPHost() As String
        Get
            Return m_SMTPHost
        End Get
        Set(ByVal Value As String)
            m_SMTPHost = Value
        End Set
    End Property

    Public Property RequireSSL() As Boolean
        Get
            Return m_RequireSSL
        End Get
        Set(ByVal Value As Boolean)
            m_RequireSSL = Value
        End Set
    End Property

    Public Property EnableAuthoring() As Boolean
        Get
            Return m_EnableAuthoring
        End Get
        Set(ByVal Value As Boolean)
            m_EnableAuthoring = Value
        End Set
    End Property

    Public Property UserSAMAccountName() As String
        Get
            Return m_UserSAMAccountName
        End Get
        Set(ByVal Value As String)
            m_UserSAMAccountName = Value
        End Set
    End Property

    Public Property MailReplyTo() As String
        Get
            Return m_MailReplyTo
        End Get
        Set(ByVal Value As String)
            m_MailReplyTo = Value
        End Set
    End Property

    Public Property MailSender() As String
        Get
            Return m_MailSender
        End Get
        Set(ByVal Value As String)
            m_MailSender = Value
        End Set
    End Property

#End Region '*** Public Property

#Region " Public Function "
    ' ********************************************************************************
    '
    ' * Function			: Constructor for FrontPageService..
    '*						This class is used to Load/Store the Front Page Service
    '*						related properties in XML file.
    '* Inputs			:
    '*		Domain Name
    '*		Site Root Folder
    '*
    '* Outputs			: New FrontPageServiceData object
    '*
    '* Revision History : 11/15/99		Change in Function
    '*
    ' *******************************************************************************/
    Public Sub New(ByVal domainName As String, ByVal siteRootFolder As String)
        MyBase.New(domainName, "FrontPageServiceData", siteRootFolder)
        ServerExportManager.m_objExportLog.AddToLog(2362, True, vbNullString, domainName)

        Dim myValueCollection As Hashtable = GetPropertyValueCollectionForClass()
        ' Each value is copied as it is stored, with no reformatting, unlike the FTP messages.
        m_SMTPHost = myValueCollection("SMTPHost")
        m_RequireSSL = myValueCollection("RequireSSL")
        m_EnableAuthoring = myValueCollection("EnableAuthoring")
        m_UserSAMAccountName = myValueCollection("UserSAMAccountName")
        m_MailReplyTo = myValueCollection("MailReplyTo")
        m_MailSender = myValueCollection("MailSender")
        m_domainName = domainName
        ServerExportManager.m_objExportLog.AddToLog(2364, True, vbNullString, domainName)
    End Sub

    ' *******************************************************************************
    '
    ' * Function			: Get the Front Page properties and store in MyHashTable
    '
    ' * Revision History	: 11/15/99		Created
    ' *******************************************************************************/	
    Private Function GetFrontpagePropertiesData() As DictionaryEntry()
        ServerExportManager.m_objExportLog.AddToLog(2366, True, vbNullString, m_domainName)

        ' Bound 5 gives six ordered slots, one for each property. A new property needs a larger
        ' bound.
        Dim myHashTable(5) As DictionaryEntry
        myHashTable(0) = New DictionaryEntry("SMTPHost", m_SMTPHost)
        myHashTable(1) = New DictionaryEntry("RequireSSL", m_RequireSSL)
        myHashTable(2) = New DictionaryEntry("EnableAuthoring", m_EnableAuthoring)
        myHashTable(3) = New DictionaryEntry("UserSAMAccountName", m_UserSAMAccountName)
        myHashTable(4) = New DictionaryEntry("MailReplyTo", m_MailReplyTo)
        myHashTable(5) = New DictionaryEntry("MailSender", m_MailSender)
        ServerExportManager.m_objExportLog.AddToLog(2368, True, vbNullString, m_domainName)
        Return myHashTable
    End Function

    ''' <summary>
    ''' Writes the six ordered pairs through the base class and returns nothing.
    ''' </summary>
    Public Function WriteFrontPageServiceData()
        ServerExportManager.m_objExportLog.AddToLog(2370, True, vbNullString, m_domainName)
        WriteClassDataToXMLFile(GetFrontpagePropertiesData)
        ServerExportManager.m_objExportLog.AddToLog(2372, True, vbNullString, m_domainName)
    End Function

#End Region '*** Public Function
End Class
'-----------------------------------------------------------------------
'EmptySOAPEnvolope
'The purpose of this class is to write an empty class section through the base class.
Public Class EmptySOAPEnvolope
    Inherits ServiceInfoBase

#Region " Public Function "

    ' ********************************************************************************
    '
    ' * Function			: Constructor for Empty Envolope class.
    '
    '* Inputs			:
    '*		Domain Name
    '*		Site Root Folder
    '*		Class Name
    '*
    '* Outputs			: New EmptySOAPEnvolope object.
    ' * Revision History : 04/12/00		Created
    ' *******************************************************************************/		
    Sub New(ByVal domainName As String, ByVal siteRootFolder As String, ByVal className As String)
        ' The caller chooses the section name, so one class can emit an empty section under any
        ' name.
        MyBase.New(domainName, className, siteRootFolder)
    End Sub

    ' *******************************************************************************
    '
    ' * Function			:	Get the XML data for EmptySOAPEnvolope class and pass it back to 
    '*						WriteClassDataToXMLFile in the base class.
    '
    ' * Revision History	:	5/24/00
    ' *******************************************************************************/	
    Private Function GetSOAPEnvolope() As ArrayList
        ' These log calls pass no domain name, unlike the other classes in this file.
        ServerExportManager.m_objExportLog.AddToLog(2432, True)

        Dim SOAPEnvolopeElement As ArrayList
        ' A new empty list, so the writer receives no entries for the section.
        SOAPEnvolopeElement = New ArrayList()
        ServerExportManager.m_objExportLog.AddToLog(2434, True)
        Return SOAPEnvolopeElement
    End Function

    ''' <summary>
    ''' Builds the empty list and hands it to the base writer in one call.
    ''' </summary>
    Public Function WriteEmptySOAPEnvolope()
        ServerExportManager.m_objExportLog.AddToLog(2436, True)
        WriteClassDataToXMLFile(GetSOAPEnvolope)
        ServerExportManager.m_objExportLog.AddToLog(2438, True)
    End Function

#End Region '*** Public Function

End Class

''' <summary>
''' Wraps an array of DomainAliasData and turns it into a list of Hashtables, one for each alias.
''' </summary>
Public Class DomainAliasList
#Region " Private Data Member "

    Private m_objDomainAliasList() As DomainAliasData

#End Region ' *** Private Data Member

#Region " Public Property "

    ''' <summary>
    ''' Has no declared type, so it returns Object holding the array length.
    ''' </summary>
    Public ReadOnly Property DomainAliasCount()
        Get
            Return m_objDomainAliasList.Length
        End Get
    End Property

#End Region '*** Public Property

#Region " Public Function "

    Public Function GetDomainAliasListData() As ArrayList
        ServerExportManager.m_objExportLog.AddToLog(2350, True)
        Dim DomainAliases As ArrayList = New ArrayList()
        Dim i As Integer
        ' Keeps array order, so entry i of the result describes alias i.
        For i = 0 To m_objDomainAliasList.Length - 1
            DomainAliases.Add(m_objDomainAliasList(i).GetDomainAliasData())
        Next
        ServerExportManager.m_objExportLog.AddToLog(2352, True)
        Return (DomainAliases)
    End Function

#End Region '*** Public Function
End Class

''' <summary>
''' Holds one alias binding as three strings. It is filled only through its constructor or its
''' setters.
''' </summary>
Public Class DomainAliasData
#Region " Private Data Member "
    Private m_IP As String
    ''' <summary>
    ''' Kept as a string, so whatever text the caller passed is written without a numeric check.
    ''' </summary>
    Private m_Port As String
    Private m_Name As String
#End Region '*** Private Data Member 

#Region " Public Properties "

    Public Property IP() As String
        Get
            Return m_IP
        End Get
        Set(ByVal Value As String)
            m_IP = Value
        End Set
    End Property

    Public Property Port() As String
        Get
            Return m_Port
        End Get
        Set(ByVal Value As String)
            m_Port = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
#End Region '*** Public Properties 

#Region " Public Functions "
    Public Sub New(ByVal ip As String, ByVal port As String, ByVal name As String)
        m_IP = ip
        m_Port = port
        m_Name = name
    End Sub

    ''' <summary>
    ''' Returns a new Hashtable on each call, so changes a caller makes to it do not reach this
    ''' object.
    ''' </summary>
    Public Function GetDomainAliasData() As Hashtable
        ServerExportManager.m_objExportLog.AddToLog(2258, True)

        Dim myHashTable As Hashtable
        myHashTable = New Hashtable()
        myHashTable.Add("IP", m_IP)
        myHashTable.Add("Port", m_Port)
        myHashTable.Add("Name", m_Name)
        ServerExportManager.m_objExportLog.AddToLog(2260, True)
        Return myHashTable
    End Function
#End Region '*** Public Functions
End Class

''' <summary>
''' Holds the DNS zone settings of one domain from the "DNSSiteData" value collection. The parent
''' domain and zone list are derived from the domain name rather than read from storage.
''' </summary>
Public Class DNSSiteData
    Inherits ServiceInfoBase

#Region " Private Data Member "

    Private m_AutoCreatedZones As String
    Private m_NumDNSZones As Integer
    Private m_AllowSubdomainsOnly As Boolean
    Private m_AllowReverseZone As Boolean
    ''' <summary>
    ''' Always set to the domain name passed to the constructor; no stored value is used.
    ''' </summary>
    Private m_ParentDomain As String
    ''' <summary>
    ''' Rebuilt in the constructor with a single entry, the domain name.
    ''' </summary>
    Private m_ZoneList As ArrayList
    Private m_UsedNumDNSZones As Integer
    Dim m_DomainName As String

#End Region '*** Private Data Member

#Region " Public Property "


    Public Property AutoCreatedZones() As String
        Get
            Return m_AutoCreatedZones
        End Get
        Set(ByVal Value As String)
            m_AutoCreatedZones = Value
        End Set
    End Property
    Public Property NumDNSZones() As Integer
        Get
            Return m_NumDNSZones
        End Get
        Set(ByVal Value As Integer)
            m_NumDNSZones = Value
        End Set
    End Property
    Public Property AllowSubdomainsOnly() As Boolean
        Get
            Return m_AllowSubdomainsOnly
        End Get
        Set(ByVal Value As Boolean)
            m_AllowSubdomainsOnly = Value
        End Set
    End Property
    Public Property AllowReverseZone() As Boolean
        Get
            Return m_AllowReverseZone
        End Get
        Set(ByVal Value As Boolean)
            m_AllowReverseZone = Value
        End Set
    End Property
    Public Property ParentDomain() As String
        Get
            Return m_ParentDomain
        End Get
        Set(ByVal Value As String)
            m_ParentDomain = Value
        End Set
    End Property

    Public Property ZoneList() As ArrayList
        Get
            Return m_ZoneList
        End Get
        Set(ByVal Value As ArrayList)
            m_ZoneList = Value
        End Set
    End Property
    Public Property UsedNumDNSZones() As Integer
        Get
            Return m_UsedNumDNSZones
        End Get
        Set(ByVal Value As Integer)
            m_UsedNumDNSZones = Value
        End Set
    End Property

#End Region '*** Public Property

#Region " Public Function "

    ''' <summary>
    ''' Example: for domain D, ParentDomain becomes D and ZoneList becomes a one-item list holding
    ''' D. The counts and flags are copied from storage.
    ''' </summary>
    Public Sub New(ByVal domainName As String, ByVal siteRootFolder As String)
        MyBase.New(domainName, "DNSSiteData", siteRootFolder)
        ServerExportManager.m_objExportLog.AddToLog(2584, True, vbNullString, domainName)
        Dim myValueCollection As Hashtable = GetPropertyValueCollectionForClass()
        m_AutoCreatedZones = myValueCollection("AutoCreatedZones")
        m_NumDNSZones = myValueCollection("NumDNSZones")
        m_AllowSubdomainsOnly = myValueCollection("AllowSubdomainsOnly")
        m_AllowReverseZone = myValueCollection("AllowReverseZone")
        ' Uses the constructor argument rather than any stored "ParentDomain" value.
        m_ParentDomain = domainName
        ' Replaces any previous list. Reading UsedNumDNSZones afterwards does not depend on the
        ' list.
        CreateZoneList(domainName)
        m_UsedNumDNSZones = myValueCollection("UsedNumDNSZones")
        m_DomainName = domainName
        ServerExportManager.m_objExportLog.AddToLog(2586, True, vbNullString, domainName)
    End Sub

    '''**********************************************************************/		
    '''* Function: Creates a default zone list for the configuratoin tool
    '''* to use. The zone list contains the domain name.
    ''' *********************************************************************/		
    Private Function CreateZoneList(ByVal domainName As String)
        ServerExportManager.m_objExportLog.AddToLog(2588, True, vbNullString, domainName)
        m_ZoneList = New ArrayList()
        m_ZoneList.Add(domainName)
        ServerExportManager.m_objExportLog.AddToLog(2590, True, vbNullString, domainName)

    End Function


    ''' <summary>
    ''' Bound 6 gives seven ordered slots. The ZoneList slot holds the ArrayList object itself
    ''' rather than a string.
    ''' </summary>
    Private Function GetDNSProperties() As DictionaryEntry()
        ServerExportManager.m_objExportLog.AddToLog(2592, True, vbNullString, m_DomainName)

        '** add the property values to myHashTable
        Dim myHashTable(6) As DictionaryEntry
        myHashTable(0) = New DictionaryEntry("AutoCreatedZones", m_AutoCreatedZones)
        myHashTable(1) = New DictionaryEntry("NumDNSZones", m_NumDNSZones)
        myHashTable(2) = New DictionaryEntry("AllowSubdomainsOnly", m_AllowSubdomainsOnly)
        myHashTable(3) = New DictionaryEntry("AllowReverseZone", m_AllowReverseZone)
        myHashTable(4) = New DictionaryEntry("ParentDomain", m_ParentDomain)
        myHashTable(5) = New DictionaryEntry("ZoneList", m_ZoneList)
        myHashTable(6) = New DictionaryEntry("UsedNumDNSZones", m_UsedNumDNSZones)
        ServerExportManager.m_objExportLog.AddToLog(2594, True, vbNullString, m_DomainName)
        Return myHashTable
    End Function

    ''' <summary>
    ''' Writes the seven ordered pairs through the base class, including the list built in the
    ''' constructor.
    ''' </summary>
    Public Function WriteDNSServiceData()
        ServerExportManager.m_objExportLog.AddToLog(2596, True, vbNullString, m_DomainName)
        WriteClassDataToXMLFile(GetDNSProperties)
        ServerExportManager.m_objExportLog.AddToLog(2598, True, vbNullString, m_DomainName)

    End Function

#End Region '*** Public Function
End Class
