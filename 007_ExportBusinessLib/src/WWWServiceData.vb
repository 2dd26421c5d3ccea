' Collects one domain's web-service settings for export and writes them out through the base
' class. The constructor first asks IISHelper for the hit count, logging state and logging type.
' It then reads every other value from the base class's property collection for the
' "WWWServiceData" class name, and normalises the connection limit, application protection, the
' third-party certificate flag and the IP-based flag on the way. The properties only expose the
' captured fields. WriteWWWServiceData turns them into a fixed, ordered array of 44 name/value
' pairs and passes it to WriteClassDataToXMLFile.
Imports WindowsUtilityLib
Imports CERTOBJLib

Public Class WWWServiceData
  Inherits ServiceInfoBase

    Private m_DocFooterFile, m_SharedSSLURL, m_AnonymousUserPassword As String
    Private m_DefaultSSL As Boolean
    Private m_DefaultDocument As String
    Private m_MaxConnections As Integer
    Private m_SiteLogs As Boolean
    Private m_AnonymousUserName As String
    Private m_EnableDotNet As Boolean
    Private m_IISPermWrite As Boolean
    Private m_SharedSSL As Boolean
    Private m_PreviewURL As String
    Private m_CurrentSubDomainCount As Integer
    Private m_LogType As String
    Private m_DocEnableDefault As Boolean
    Private m_DocEnableFooter As Boolean
    Private m_BandwidthQuota As Integer
    Private m_IISLogDir, m_ParkedDomainList As String
    ''' <summary>
    ''' m_Hits, like m_SiteLogs and m_LogType, is filled by a live IISHelper query rather than from
    ''' the property collection.
    ''' </summary>
    Private m_Hits As Integer
    Private m_IISPermRead As Boolean
    Private m_CPUrl As String
    Private m_IISPermDirectoryBrowsing As Boolean
    Private m_SubDomainList, m_URL, m_SharedSSLHost As String
    Private m_ReverseDNS As Boolean
    Private m_SSL As Boolean
    Private m_EnableBWQuota As Boolean
    Private m_MaxSubDomains As Integer
    Private m_HomeDir As String
    Private m_ChangeLogFormat As Boolean
    ''' <summary>
    ''' After construction this holds only 0 or 1, never the raw value read from the collection.
    ''' </summary>
    Private m_IISApplProtection As Integer
    Private m_UseAsPDH As Boolean
    Private m_Index As Integer
    ''' <summary>
    ''' Unlike the other IIS permission fields this one is an Integer, so it is read and exported as
    ''' a number.
    ''' </summary>
    Private m_IISPermExec As Integer
    Private m_ThirdyPartySSLCertificateInstalled As Boolean
    Private m_HostHeaders, m_SSI As Boolean
    Private m_DocFooterString As String
    ''' <summary>
    ''' Derived from the "IsIpbased" string entry, not read as a Boolean.
    ''' </summary>
    Private m_IpBased As Boolean
    Private m_Timeout As Integer
    Private m_AppPoolId As String
    ''' <summary>
    ''' MAXCONNECTIONSUNLIMITED is the flag value in MaxConnectionsUnlimited that means no limit.
    ''' MAXCONNECTIONSUNLIMITEDVALUE is what then goes into m_MaxConnections, so the exported data
    ''' carries one number instead of a flag plus a count.
    ''' </summary>
    Const MAXCONNECTIONSUNLIMITED As Integer = 1
    Const MAXCONNECTIONSUNLIMITEDVALUE As Integer = -1
    ''' <summary>
    ''' Must be set before any IIS lookup, because SetIISPropertiesValues and
    ''' SetThirdyPartySSLCertificateInstalled use it to locate the site.
    ''' </summary>
    Private m_DomainName As String
    ''' <summary>
    ''' Has no public property; it is filled only in the constructor and exported as the last array
    ''' entry.
    ''' </summary>
    Private m_ASPNetVersion As String

#Region "Public Property Procedures"
    Public Property DocFooterFile() As String
        Get
            Return (m_DocFooterFile)
        End Get
        Set(ByVal value As String)
            m_DocFooterFile = value
        End Set
    End Property


    Public Property DefaultSSL() As Boolean
        Get
            Return (m_DefaultSSL)
        End Get
        Set(ByVal value As Boolean)
            m_DefaultSSL = value
        End Set
    End Property


    Public Property SharedSSLURL() As String
        Get
            Return (m_SharedSSLURL)
        End Get
        Set(ByVal value As String)
            m_SharedSSLURL = value
        End Set
    End Property


    Public Property AnonymousUserPassword() As String
        Get
            Return (m_AnonymousUserPassword)
        End Get
        Set(ByVal value As String)
            m_AnonymousUserPassword = value
        End Set
    End Property


    Public Property DefaultDocument() As String
        Get
            Return (m_DefaultDocument)
        End Get
        Set(ByVal value As String)
            m_DefaultDocument = value
        End Set
    End Property


    ''' <summary>
    ''' The setter stores the value as given; only the constructor maps the unlimited flag to -1.
    ''' </summary>
    Public Property MaxConnections() As Integer
        Get
            Return (m_MaxConnections)
        End Get
        Set(ByVal value As Integer)
            m_MaxConnections = value
        End Set
    End Property


    Public Property SiteLogs() As Boolean
        Get
            Return (m_SiteLogs)
        End Get
        Set(ByVal value As Boolean)
            m_SiteLogs = value
        End Set
    End Property


    Public Property AnonymousUserName() As String
        Get
            Return (m_AnonymousUserName)
        End Get
        Set(ByVal value As String)
            m_AnonymousUserName = value
        End Set
    End Property


    Public Property EnableDotNet() As Boolean
        Get
            Return (m_EnableDotNet)
        End Get
        Set(ByVal value As Boolean)
            m_EnableDotNet = value
        End Set
    End Property


    Public Property IISPermWrite() As Boolean
        Get
            Return (m_IISPermWrite)
        End Get
        Set(ByVal value As Boolean)
            m_IISPermWrite = value
        End Set
    End Property


    Public Property SharedSSL() As Boolean
        Get
            Return (m_SharedSSL)
        End Get
        Set(ByVal value As Boolean)
            m_SharedSSL = value
        End Set
    End Property


    Public Property PreviewURL() As String
        Get
            Return (m_PreviewURL)
        End Get
        Set(ByVal value As String)
            m_PreviewURL = value
        End Set
    End Property


    Public Property CurrentSubDomainCount() As Integer
        Get
            Return (m_CurrentSubDomainCount)
        End Get
        Set(ByVal value As Integer)
            m_CurrentSubDomainCount = value
        End Set
    End Property


    Public Property LogType() As String
        Get
            Return (m_LogType)
        End Get
        Set(ByVal value As String)
            m_LogType = value
        End Set
    End Property


    Public Property DocEnableDefault() As Boolean
        Get
            Return (m_DocEnableDefault)
        End Get
        Set(ByVal value As Boolean)
            m_DocEnableDefault = value
        End Set
    End Property


    Public Property DocEnableFooter() As Boolean
        Get
            Return (m_DocEnableFooter)
        End Get
        Set(ByVal value As Boolean)
            m_DocEnableFooter = value
        End Set
    End Property


    Public Property BandwidthQuota() As Integer
        Get
            Return (m_BandwidthQuota)
        End Get
        Set(ByVal value As Integer)
            m_BandwidthQuota = value
        End Set
    End Property


    Public Property IISLogDir() As String
        Get
            Return (m_IISLogDir)
        End Get
        Set(ByVal value As String)
            m_IISLogDir = value
        End Set
    End Property


    Public Property ParkedDomainList() As String
        Get
            Return (m_ParkedDomainList)
        End Get
        Set(ByVal value As String)
            m_ParkedDomainList = value
        End Set
    End Property


    Public Property Hits() As Integer
        Get
            Return (m_Hits)
        End Get
        Set(ByVal value As Integer)
            m_Hits = value
        End Set
    End Property


    Public Property IISPermRead() As Boolean
        Get
            Return (m_IISPermRead)
        End Get
        Set(ByVal value As Boolean)
            m_IISPermRead = value
        End Set
    End Property


    Public Property CPUrl() As String
        Get
            Return (m_CPUrl)
        End Get
        Set(ByVal value As String)
            m_CPUrl = value
        End Set
    End Property


    Public Property IISPermDirectoryBrowsing() As Boolean
        Get
            Return (m_IISPermDirectoryBrowsing)
        End Get
        Set(ByVal value As Boolean)
            m_IISPermDirectoryBrowsing = value
        End Set
    End Property


    Public Property SubDomainList() As String
        Get
            Return (m_SubDomainList)
        End Get
        Set(ByVal value As String)
            m_SubDomainList = value
        End Set
    End Property


    Public Property URL() As String
        Get
            Return (m_URL)
        End Get
        Set(ByVal value As String)
            m_URL = value
        End Set
    End Property


    Public Property SharedSSLHost() As String
        Get
            Return (m_SharedSSLHost)
        End Get
        Set(ByVal value As String)
            m_SharedSSLHost = value
        End Set
    End Property


    Public Property ReverseDNS() As Boolean
        Get
            Return (m_ReverseDNS)
        End Get
        Set(ByVal value As Boolean)
            m_ReverseDNS = value
        End Set
    End Property


    Public Property SSL() As Boolean
        Get
            Return (m_SSL)
        End Get
        Set(ByVal value As Boolean)
            m_SSL = value
        End Set
    End Property


    Public Property EnableBWQuota() As Boolean
        Get
            Return (m_EnableBWQuota)
        End Get
        Set(ByVal value As Boolean)
            m_EnableBWQuota = value
        End Set
    End Property


    Public Property MaxSubDomains() As Integer
        Get
            Return (m_MaxSubDomains)
        End Get
        Set(ByVal value As Integer)
            m_MaxSubDomains = value
        End Set
    End Property


    Public Property HomeDir() As String
        Get
            Return (m_HomeDir)
        End Get
        Set(ByVal value As String)
            m_HomeDir = value
        End Set
    End Property


    Public Property ChangeLogFormat() As Boolean
        Get
            Return (m_ChangeLogFormat)
        End Get
        Set(ByVal value As Boolean)
            m_ChangeLogFormat = value
        End Set
    End Property


    ''' <summary>
    ''' The setter accepts any integer; the 2-to-0, otherwise-1 mapping is applied only in the
    ''' constructor.
    ''' </summary>
    Public Property IISApplProtection() As Integer
        Get
            Return (m_IISApplProtection)
        End Get
        Set(ByVal value As Integer)
            m_IISApplProtection = value
        End Set
    End Property


    Public Property UseAsPDH() As Boolean
        Get
            Return (m_UseAsPDH)
        End Get
        Set(ByVal value As Boolean)
            m_UseAsPDH = value
        End Set
    End Property


    Public Property Index() As Integer
        Get
            Return (m_Index)
        End Get
        Set(ByVal value As Integer)
            m_Index = value
        End Set
    End Property


    Public Property IISPermExec() As Integer
        Get
            Return (m_IISPermExec)
        End Get
        Set(ByVal value As Integer)
            m_IISPermExec = value
        End Set
    End Property


    ''' <summary>
    ''' Setting this replaces the flag the constructor computed from the IIS 6.0 certificate check.
    ''' </summary>
    Public Property ThirdyPartySSLCertificateInstalled() As Boolean
        Get
            Return (m_ThirdyPartySSLCertificateInstalled)
        End Get
        Set(ByVal value As Boolean)
            m_ThirdyPartySSLCertificateInstalled = value
        End Set
    End Property


    Public Property HostHeaders() As Boolean
        Get
            Return (m_HostHeaders)
        End Get
        Set(ByVal value As Boolean)
            m_HostHeaders = value
        End Set
    End Property


    Public Property SSI() As Boolean
        Get
            Return (m_SSI)
        End Get
        Set(ByVal value As Boolean)
            m_SSI = value
        End Set
    End Property

    Public Property DocFooterString() As String
        Get
            Return (m_DocFooterString)
        End Get
        Set(ByVal value As String)
            m_DocFooterString = value
        End Set
    End Property


    ''' <summary>
    ''' Exported under the key "IpBased", although the constructor reads it from the "IsIpbased"
    ''' entry.
    ''' </summary>
    Public Property IpBased() As Boolean
        Get
            Return (m_IpBased)
        End Get
        Set(ByVal value As Boolean)
            m_IpBased = value
        End Set
    End Property


    Public Property Timeout() As Integer
        Get
            Return (m_Timeout)
        End Get
        Set(ByVal value As Integer)
            m_Timeout = value
        End Set
    End Property


    Public Property AppPoolId() As String
        Get
            Return (m_AppPoolId)
        End Get
        Set(ByVal value As String)
            m_AppPoolId = value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Order matters: m_DomainName is assigned before the IIS lookups, and m_SSL is read before
    ''' SetThirdyPartySSLCertificateInstalled, which depends on it.
    ''' </summary>
    Public Sub New(ByVal domainName As String, ByVal siteRootFolder As String)
        MyBase.New(domainName, "WWWServiceData", siteRootFolder)
        ' 2452=Constructing  {0}            
        m_objExportLog.AddToLog(2452, True, Nothing, domainName, Nothing)
        Dim propValCol As Hashtable
        m_DomainName = domainName

        ' These three values come straight from the server and are not taken from the property
        ' collection.
        SetIISPropertiesValues()
        ' Missing keys come back as Nothing, which CType turns into 0, False or Nothing for
        ' Integer, Boolean and String fields, so absent settings do not raise here.
        propValCol = GetPropertyValueCollectionForClass()
        m_DocFooterFile = CType(propValCol.Item("DocFooterFile"), String)
        m_DefaultSSL = CType(propValCol.Item("DefaultSSL"), Boolean)
        m_SharedSSLURL = CType(propValCol.Item("SharedSSLURL"), String)
        m_AnonymousUserPassword = CType(propValCol.Item("AnonymousUserPassword"), String)
        m_DefaultDocument = CType(propValCol.Item("DefaultDocument"), String)
        ' Example: MaxConnectionsUnlimited 1 with MaxConnections 500 stores -1;
        ' MaxConnectionsUnlimited 0 with MaxConnections 500 stores 500.
        SetMaxConnectionsValue(CType(propValCol.Item("MaxConnectionsUnlimited"), Integer), CType(propValCol.Item("MaxConnections"), Integer))
        m_AnonymousUserName = CType(propValCol.Item("AnonymousUserName"), String)
        m_EnableDotNet = CType(propValCol.Item("EnableDotNet"), Boolean)
        m_IISPermWrite = CType(propValCol.Item("IISPermWrite"), Boolean)
        m_IISPermExec = CType(propValCol.Item("IISPermExec"), Integer)
        m_SharedSSL = CType(propValCol.Item("SharedSSL"), Boolean)
        m_PreviewURL = CType(propValCol.Item("PreviewURL"), String)
        m_CurrentSubDomainCount = CType(propValCol.Item("CurrentSubDomainCount"), Integer)
        m_DocEnableDefault = CType(propValCol.Item("DocEnableDefault"), Boolean)
        m_DocEnableFooter = CType(propValCol.Item("DocEnableFooter"), Boolean)
        m_BandwidthQuota = CType(propValCol.Item("BandwidthQuota"), Integer)
        m_IISLogDir = CType(propValCol.Item("IISLogDir"), String)
        m_ParkedDomainList = CType(propValCol.Item("ParkedDomainList"), String)
        m_IISPermRead = CType(propValCol.Item("IISPermRead"), Boolean)
        m_CPUrl = CType(propValCol.Item("CPUrl"), String)
        m_IISPermDirectoryBrowsing = CType(propValCol.Item("IISPermDirectoryBrowsing"), Boolean)
        m_SubDomainList = CType(propValCol.Item("SubDomainList"), String)
        m_URL = CType(propValCol.Item("URL"), String)
        m_SharedSSLHost = CType(propValCol.Item("SharedSSLHost"), String)
        m_ReverseDNS = CType(propValCol.Item("ReverseDNS"), Boolean)
        m_SSL = CType(propValCol.Item("SSL"), Boolean)
        m_EnableBWQuota = CType(propValCol.Item("EnableBWQuota"), Boolean)
        m_MaxSubDomains = CType(propValCol.Item("MaxSubDomains"), Integer)
        m_HomeDir = CType(propValCol.Item("HomeDir"), String)
        m_ChangeLogFormat = CType(propValCol.Item("ChangeLogFormat"), Boolean)
        m_IISApplProtection = CType(propValCol.Item("IISApplProtection"), Integer)
        ' The field is passed to a ByRef Object parameter, so the converted value is copied back
        ' into m_IISApplProtection. A stored 2 becomes 0; 0, 1 or any other number becomes 1.
        ConvertProtectionValueForImport(m_IISApplProtection)
        m_UseAsPDH = CType(propValCol.Item("UseAsPDH"), Boolean)
        m_Index = CType(propValCol.Item("Index"), Integer)
        ' The next call sets this field in every branch, so the value read here does not reach the
        ' export.
        m_ThirdyPartySSLCertificateInstalled = CType(propValCol.Item("ThirdyPartySSLCertificateInstalled"), Boolean)
        'Adding following function to check the windows 2003 server case
        'as to check the Certificate the IIS6.0 FrameWork class are used to check the ThirdyPartySSLCertificate Status
        SetThirdyPartySSLCertificateInstalled()
        m_HostHeaders = CType(propValCol.Item("HostHeaders"), Boolean)
        m_SSI = CType(propValCol.Item("SSI"), Boolean)
        m_DocFooterString = CType(propValCol.Item("DocFooterString"), String)
        ' Only the string "IPBased" gives True; any other text, an empty string or a missing entry
        ' gives False.
        SetIsIPBasedValue(CType(propValCol.Item("IsIpbased"), String))
        m_Timeout = CType(propValCol.Item("Timeout"), Integer)
        m_AppPoolId = CType(propValCol.Item("AppPoolId"), String)
        m_ASPNetVersion = CType(propValCol.Item("ASPNetVersion"), String)
        ' 2454=Construction of {0} completed
        m_objExportLog.AddToLog(2454, True, Nothing, domainName, Nothing)
    End Sub

    ''' <summary>
    ''' Maps application protection for export: 2 becomes 0, anything else becomes 1. The result
    ''' travels back through the ByRef argument, not through the return value.
    ''' </summary>
    Private Function ConvertProtectionValueForImport(ByRef protectionValue As Object) As Object
        If protectionValue = 2 Then
            protectionValue = 0
        Else
            protectionValue = 1
        End If
    End Function

    ''' <summary>
    ''' Folds the unlimited flag into the count, so the exported MaxConnections alone carries the
    ''' limit; the flag itself is not exported.
    ''' </summary>
    Private Sub SetMaxConnectionsValue(ByVal maxUnlimitedConnection As Integer, ByVal maxConnectionValue As Integer)
        If maxUnlimitedConnection = MAXCONNECTIONSUNLIMITED Then
            'to make objects consistant wrt Vista SP1 where property, MaxConnectionsUnlimited has been removed
            m_MaxConnections = MAXCONNECTIONSUNLIMITEDVALUE
        Else
            m_MaxConnections = maxConnectionValue
        End If
    End Sub

    ''' <summary>
    ''' Turns the collection's site-type string into the Boolean that is stored and exported as
    ''' IpBased.
    ''' </summary>
    Private Sub SetIsIPBasedValue(ByVal siteType As String)
        If siteType = "IPBased" Then
            m_IpBased = True
        Else
            m_IpBased = False
        End If
    End Sub


    ''' <summary>
    ''' Creates its own IISHelper for this server, domain and WWW service, and reads the hit count,
    ''' whether logging is enabled, and the logging type.
    ''' </summary>
    Private Sub SetIISPropertiesValues()
        Dim siteHelper As New IISHelper(Utility.GetServerName, m_DomainName, True, IISHelper.IISSERVICES.WWW_DATA)
        m_Hits = siteHelper.GetNumberOfHits()
        m_SiteLogs = siteHelper.GetIsLogEnabled()
        m_LogType = siteHelper.GetLoggingType()
    End Sub

    ''' <summary>
    ''' The flag becomes True only on IIS 6.0 when SSL is on for the site and the certificate object
    ''' reports a certificate installed for the site's instance; every other case gives False.
    ''' </summary>
    Private Sub SetThirdyPartySSLCertificateInstalled()
        If IISHelper.IsIIS60Version Then
            Dim siteHelper As IISHelper
            Dim certObj As IISCertObj = New IISCertObjClass
            siteHelper = New IISHelper(Utility.GetServerName, m_DomainName, True, IISHelper.IISSERVICES.WWW_DATA)
            certObj.ServerName = Utility.GetServerName
            ' The instance path is "W3svc/" followed by the site ID looked up from the domain
            ' name, so an ID of 5 gives "W3svc/5".
            certObj.InstanceName = "W3svc/" & siteHelper.GetSiteIDFromName
            ' m_SSL is already set because the constructor reads SSL before calling this method.
            ' And evaluates both operands, so IsInstalled is queried even when SSL is off.
            If m_SSL And certObj.IsInstalled Then
                m_ThirdyPartySSLCertificateInstalled = True
            Else
                m_ThirdyPartySSLCertificateInstalled = False
            End If
        Else
            ' Do not export on anything lower then IIS6
            m_ThirdyPartySSLCertificateInstalled = False
        End If
    End Sub

    ''' <summary>
    ''' Builds a 44-entry array (bounds 0 to 43) in a fixed order, unlike the unordered Hashtable
    ''' used for log settings. Adding a setting means raising the bound and appending an entry;
    ''' writing past index 43 throws.
    ''' </summary>
    Private Function GetWWWServiceData() As DictionaryEntry()
        ' 2456=Setting values to be serialized for {0}
        m_objExportLog.AddToLog(2456, True, Nothing, m_DomainName, Nothing)
        Dim wwwDictArr(43) As DictionaryEntry
        wwwDictArr(0) = New DictionaryEntry("DocFooterFile", m_DocFooterFile)
        wwwDictArr(1) = New DictionaryEntry("DefaultSSL", m_DefaultSSL)
        wwwDictArr(2) = New DictionaryEntry("SharedSSLURL", m_SharedSSLURL)
        wwwDictArr(3) = New DictionaryEntry("AnonymousUserPassword", m_AnonymousUserPassword)
        wwwDictArr(4) = New DictionaryEntry("DefaultDocument", m_DefaultDocument)
        ' Holds -1 when the source flagged an unlimited connection count.
        wwwDictArr(5) = New DictionaryEntry("MaxConnections", m_MaxConnections)
        wwwDictArr(6) = New DictionaryEntry("SiteLogs", m_SiteLogs)
        wwwDictArr(7) = New DictionaryEntry("AnonymousUserName", m_AnonymousUserName)
        wwwDictArr(8) = New DictionaryEntry("EnableDotNet", m_EnableDotNet)
        wwwDictArr(9) = New DictionaryEntry("IISPermWrite", m_IISPermWrite)
        wwwDictArr(10) = New DictionaryEntry("SharedSSL", m_SharedSSL)
        wwwDictArr(11) = New DictionaryEntry("PreviewURL", m_PreviewURL)
        wwwDictArr(12) = New DictionaryEntry("CurrentSubDomainCount", m_CurrentSubDomainCount)
        wwwDictArr(13) = New DictionaryEntry("LogType", m_LogType)
        wwwDictArr(14) = New DictionaryEntry("DocEnableDefault", m_DocEnableDefault)
        wwwDictArr(15) = New DictionaryEntry("DocEnableFooter", m_DocEnableFooter)
        wwwDictArr(16) = New DictionaryEntry("BandwidthQuota", m_BandwidthQuota)
        wwwDictArr(17) = New DictionaryEntry("IISLogDir", m_IISLogDir)
        wwwDictArr(18) = New DictionaryEntry("ParkedDomainList", m_ParkedDomainList)
        ' Hits, together with SiteLogs and LogType, carries the values queried from IIS during
        ' construction.
        wwwDictArr(19) = New DictionaryEntry("Hits", m_Hits)
        wwwDictArr(20) = New DictionaryEntry("IISPermRead", m_IISPermRead)
        wwwDictArr(21) = New DictionaryEntry("CPUrl", m_CPUrl)
        wwwDictArr(22) = New DictionaryEntry("IISPermDirectoryBrowsing", m_IISPermDirectoryBrowsing)
        wwwDictArr(23) = New DictionaryEntry("SubDomainList", m_SubDomainList)
        wwwDictArr(24) = New DictionaryEntry("URL", m_URL)
        wwwDictArr(25) = New DictionaryEntry("SharedSSLHost", m_SharedSSLHost)
        wwwDictArr(26) = New DictionaryEntry("ReverseDNS", m_ReverseDNS)
        wwwDictArr(27) = New DictionaryEntry("SSL", m_SSL)
        wwwDictArr(28) = New DictionaryEntry("EnableBWQuota", m_EnableBWQuota)
        wwwDictArr(29) = New DictionaryEntry("MaxSubDomains", m_MaxSubDomains)
        wwwDictArr(30) = New DictionaryEntry("HomeDir", m_HomeDir)
        wwwDictArr(31) = New DictionaryEntry("ChangeLogFormat", m_ChangeLogFormat)
        ' Holds the converted 0 or 1 value, not the raw value read from the collection.
        wwwDictArr(32) = New DictionaryEntry("IISApplProtection", m_IISApplProtection)
        wwwDictArr(33) = New DictionaryEntry("UseAsPDH", m_UseAsPDH)
        wwwDictArr(34) = New DictionaryEntry("Index", m_Index)
        wwwDictArr(35) = New DictionaryEntry("IISPermExec", m_IISPermExec)
        wwwDictArr(36) = New DictionaryEntry("ThirdyPartySSLCertificateInstalled", m_ThirdyPartySSLCertificateInstalled)
        wwwDictArr(37) = New DictionaryEntry("HostHeaders", m_HostHeaders)
        wwwDictArr(38) = New DictionaryEntry("SSI", m_SSI)
        wwwDictArr(39) = New DictionaryEntry("DocFooterString", m_DocFooterString)
        ' The key "IpBased" differs from the "IsIpbased" key the value was read from.
        wwwDictArr(40) = New DictionaryEntry("IpBased", m_IpBased)
        wwwDictArr(41) = New DictionaryEntry("Timeout", m_Timeout)
        wwwDictArr(42) = New DictionaryEntry("AppPoolId", m_AppPoolId)
        ' ASPNetVersion has no property but is still exported as the final entry.
        wwwDictArr(43) = New DictionaryEntry("ASPNetVersion", m_ASPNetVersion)
        ' 2458=Values successfully set for {0}
        m_objExportLog.AddToLog(2458, True, Nothing, m_DomainName, Nothing)
        Return wwwDictArr
    End Function


    ''' <summary>
    ''' Builds the array on each call, so setter changes made after construction are written. Unlike
    ''' WriteWWWLogSettingData, it adds no begin or end log entries of its own.
    ''' </summary>
    Public Function WriteWWWServiceData()
        WriteClassDataToXMLFile(GetWWWServiceData())
    End Function

End Class
