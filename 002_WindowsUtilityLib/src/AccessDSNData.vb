' Holds the settings of one ODBC data source for the Access driver and moves them between the
' local machine registry, an XML node and a hashtable. The registry constructor reads a DSN key
' and its Engines\Jet subkey, and can strip a domain's data path from the front of DBQ. The XML
' constructor reads a node's child elements and then replaces the driver with the driver path
' registered on the current machine. CreateAccessDSNInRegistry writes the object back: it lists
' the name under ODBC Data Sources, then creates the DSN key and its values, then Engines\Jet and
' its values. Shared helpers read the driver path, a DSN's DBQ, the names of Access DSNs and a
' domain's data path.
Imports System.Xml
Public Class AccessDSNData
    ''' <summary>
    ''' Registry key of the installed Access driver; GetAccessDriverPathOnServer reads the driver
    ''' path from its Driver value.
    ''' </summary>
    Const ACCESSDRIVER_PATH As String = "SOFTWARE\ODBC\ODBCINST.INI\Microsoft Access Driver (*.mdb)"
    ''' <summary>
    ''' Used as the registry value name for the driver path, and also as the XML element name and
    ''' hashtable key for the driver, so all three use the same name.
    ''' </summary>
    Const ACCESSDRIVER_KEY As String = "Driver"


    ''' <summary>
    ''' Root of the per-DSN keys: a DSN named X lives at this path plus X, and the list of DSN names
    ''' lives at this path plus "ODBC Data Sources".
    ''' </summary>
    Public Shared ReadOnly ODBC_REGISTRY_ROOTPATH As String = "SOFTWARE\ODBC\ODBC.INI\"

    ''' <summary>
    ''' Makes sure the ODBC Data Sources key exists, since CreateAccessDSNInRegistry starts by
    ''' writing a name-value pair into it. Only a RegistryKeyNotFound exception leads to creating
    ''' the key; any other exception reaches the caller.
    ''' </summary>
    Public Shared Function CreateDataSourceRegistryIfNotPresent()
        Dim RHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        ' Check for "ODBC Data Sources" in the registry - if not there create it
        Try
            RHelper.SetRegistryKeyObject("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources")
        Catch ExNothing As RegistryHelperExceptions.RegistryKeyNotFound
            RHelper.CreateNewKey("SOFTWARE\ODBC\ODBC.INI\", "ODBC Data Sources")
        End Try
    End Function

    ''' <summary>
    ''' Each field below holds one DSN setting that is carried as a registry value, an XML element
    ''' and a hashtable entry; m_Type is set to "access" when the object is loaded from the
    ''' registry.
    ''' </summary>
    Dim m_PWD As String
    Dim m_MaxBufferSize As Integer
    Dim m_ReadOnly As Boolean
    Dim m_ImplicitCommitSync As Boolean
    Dim m_PageTimeout As Integer
    Dim m_FIL As String
    Dim m_NumThreads As Integer
    Dim m_Exclusive As Boolean
    Dim m_DBQ As String
    Dim m_DriverId As Integer
    Dim m_MaxScanRows As Integer
    Dim m_Driver As String
    Dim m_Description As String
    Dim m_Type As String
    Dim m_DataSourceName As String
    Dim m_UserCommitSync As Boolean
    Dim m_UID As String
    Dim m_SafeTransactions As Boolean

    ''' <summary>
    ''' Stored as element "Password" in XML but under the name "PWD" in the registry and in
    ''' GetAccessDSNData.
    ''' </summary>
    Public Property PWD() As String
        Get
            Return m_PWD
        End Get
        Set(ByVal value As String)
            m_PWD = value
        End Set
    End Property

    Public Property MaxBufferSize() As Integer
        Get
            Return m_MaxBufferSize
        End Get
        Set(ByVal value As Integer)
            m_MaxBufferSize = value
        End Set
    End Property

    ''' <summary>
    ''' Named ReadOnlyProperty because ReadOnly is a keyword in Visual Basic; it still maps to the
    ''' registry value and XML element "ReadOnly".
    ''' </summary>
    Public Property ReadOnlyProperty() As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal value As Boolean)
            m_ReadOnly = value
        End Set
    End Property

    Public Property ImplicitCommitSync() As Boolean
        Get
            Return m_ImplicitCommitSync
        End Get
        Set(ByVal value As Boolean)
            m_ImplicitCommitSync = value
        End Set
    End Property

    Public Property PageTimeout() As Integer
        Get
            Return m_PageTimeout
        End Get
        Set(ByVal value As Integer)
            m_PageTimeout = value
        End Set
    End Property

    Public Property FIL() As String
        Get
            Return m_FIL
        End Get
        Set(ByVal value As String)
            m_FIL = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to the registry value "Threads" under Engines\Jet, but to "NumThreads" in XML and in
    ''' the hashtable.
    ''' </summary>
    Public Property NumThreads() As Integer
        Get
            Return m_NumThreads
        End Get
        Set(ByVal value As Integer)
            m_NumThreads = value
        End Set
    End Property

    Public Property Exclusive() As Boolean
        Get
            Return m_Exclusive
        End Get
        Set(ByVal value As Boolean)
            m_Exclusive = value
        End Set
    End Property

    Public Property DBQ() As String
        Get
            Return m_DBQ
        End Get
        Set(ByVal value As String)
            m_DBQ = value
        End Set
    End Property

    Public Property DriverId() As Integer
        Get
            Return m_DriverId
        End Get
        Set(ByVal value As Integer)
            m_DriverId = value
        End Set
    End Property

    Public Property MaxScanRows() As Integer
        Get
            Return m_MaxScanRows
        End Get
        Set(ByVal value As Integer)
            m_MaxScanRows = value
        End Set
    End Property

    Public Property Driver() As String
        Get
            Return m_Driver
        End Get
        Set(ByVal value As String)
            m_Driver = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property

    Public Property Type() As String
        Get
            Return m_Type
        End Get
        Set(ByVal value As String)
            m_Type = value
        End Set
    End Property

    Public Property DataSourceName() As String
        Get
            Return m_DataSourceName
        End Get
        Set(ByVal value As String)
            m_DataSourceName = value
        End Set
    End Property

    Public Property UserCommitSync() As Boolean
        Get
            Return m_UserCommitSync
        End Get
        Set(ByVal value As Boolean)
            m_UserCommitSync = value
        End Set
    End Property

    Public Property UID() As String
        Get
            Return m_UID
        End Get
        Set(ByVal value As String)
            m_UID = value
        End Set
    End Property

    Public Property SafeTransactions() As Boolean
        Get
            Return m_SafeTransactions
        End Get
        Set(ByVal value As Boolean)
            m_SafeTransactions = value
        End Set
    End Property

    ''' <summary>
    ''' keyPath is the full path of a DSN key under HKEY_LOCAL_MACHINE, such as
    ''' "SOFTWARE\ODBC\ODBC.INI\Sales". Values are assigned from the Hashtable's Object entries
    ''' through implicit conversion, so each must convert to its field's type.
    ''' </summary>
    Public Sub New(ByVal keyPath As String, Optional ByVal domainName As String = Nothing)
        Dim AccessDSNEnginesJetIntList As System.Collections.Hashtable
        Dim AccessDSNList As System.Collections.Hashtable
        Dim regHelper As RegistryHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        ' Store the "keyPath"s in the registry to their respective properties
        AccessDSNList = regHelper.GetListOfKeyNameValuePairs(keyPath)
        ' The Jet engine settings live in a subkey of the DSN, not in the DSN key itself.
        AccessDSNEnginesJetIntList = regHelper.GetListOfKeyNameValuePairs(keyPath & "\Engines\Jet")

        ' For "SOFTWARE\ODBC\ODBC.INI\Sales", LastIndexOf finds the last backslash and adding 1
        ' skips it, which gives "Sales". A path without a backslash gives -1 + 1 = 0, so the whole
        ' string is used.
        m_DataSourceName = keyPath.Substring(keyPath.LastIndexOf("\") + 1)
        m_Type = "access"
        m_PWD = AccessDSNList("PWD")
        m_FIL = AccessDSNList("FIL")
        m_ReadOnly = AccessDSNList("ReadOnly")
        m_Exclusive = AccessDSNList("Exclusive")

        ' DBQ must be present, because ToString is called on it. It is set before the domain
        ' trimming below, which reads m_DBQ.
        m_DBQ = AccessDSNList("DBQ").ToString()
        ' When a domain is given, its data path prefix is removed so that DBQ becomes relative to
        ' that path.
        If Not IsNothing(domainName) Then
            SetRelativeDBQPath(domainName)
        End If
        m_DriverId = CInt(AccessDSNList("DriverId"))
        m_UID = AccessDSNList("UID")
        m_Description = AccessDSNList("Description")
        m_SafeTransactions = AccessDSNList("SafeTransactions")

        m_MaxBufferSize = AccessDSNEnginesJetIntList("MaxBufferSize")
        ' The commit sync settings are Yes/No strings, which AddAccessDSNJetProperties writes
        ' through ConvertBoolToYesNo. ConvertStringToBoolean also accepts "True".
        m_ImplicitCommitSync = ConvertStringToBoolean(AccessDSNEnginesJetIntList("ImplicitCommitSync"))
        m_PageTimeout = AccessDSNEnginesJetIntList("PageTimeout")
        m_NumThreads = AccessDSNEnginesJetIntList("Threads")
        m_MaxScanRows = AccessDSNEnginesJetIntList("MaxScanRows")

        ' The driver is a value of the DSN key itself, where CreateAccessDSNInRegistry writes it.
        m_Driver = AccessDSNList(ACCESSDRIVER_KEY)
        m_UserCommitSync = ConvertStringToBoolean(AccessDSNEnginesJetIntList("UserCommitSync"))
    End Sub

    ''' <summary>
    ''' For a data path of "D:\data\site1\" and a DBQ of "D:\data\site1\db\a.mdb", DBQ becomes
    ''' "db\a.mdb". If DBQ does not begin with the data path, it stays unchanged. The test is
    ''' case-sensitive.
    ''' </summary>
    Private Sub SetRelativeDBQPath(ByVal domainName As String)
        Dim STARTS_WITH As Boolean = 1
        Dim DataDomainPathForAccess As String = GetDataDomainPathForAccess(domainName)
        If m_DBQ.StartsWith(DataDomainPathForAccess) = STARTS_WITH Then
            m_DBQ = m_DBQ.Substring(DataDomainPathForAccess.Length)
        End If
    End Sub

    ''' <summary>
    ''' The comparison ignores case: "yes" and "TRUE" give True, while "No", "1" or "" give False.
    ''' value must not be Nothing, since ToUpper is called on it.
    ''' </summary>
    Private Function ConvertStringToBoolean(ByVal value As String) As Boolean
        ' Registry Yes = true no = false strings
        If value.ToUpper = "YES" Or value.ToUpper = "TRUE" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Unlike ConvertStringToBoolean, only "YES" in any case gives True.
    ''' </summary>
    Private Function ConvertYESNOToBoolean(ByVal value As String) As Boolean
        ' Registry Yes = true no = false strings
        If value.ToUpper = "YES" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Produces the strings that ConvertStringToBoolean turns back into the same Boolean when the
    ''' Jet values are read from the registry.
    ''' </summary>
    Private Function ConvertBoolToYesNo(ByVal value As Boolean) As String
        If value Then
            Return "Yes"
        Else
            Return "No"
        End If
    End Function

    ''' <summary>
    ''' Reads each child element by name. A missing element gives Nothing from the XmlNode indexer,
    ''' so reading InnerText throws. Booleans and integers are parsed with CType, which matches the
    ''' "True"/"False" and digit text that CreateAccessDSNNode writes.
    ''' </summary>
    Public Sub New(ByVal xmlAccessDetails As XmlNode)
        m_PWD = xmlAccessDetails("Password").InnerText
        m_MaxBufferSize = CType(xmlAccessDetails("MaxBufferSize").InnerText, Integer)
        m_ReadOnly = CType(xmlAccessDetails("ReadOnly").InnerText, Boolean)
        m_ImplicitCommitSync = CType(xmlAccessDetails("ImplicitCommitSync").InnerText, Boolean)
        m_PageTimeout = CType(xmlAccessDetails("PageTimeout").InnerText, Integer)
        m_FIL = xmlAccessDetails("FIL").InnerText
        m_NumThreads = CType(xmlAccessDetails("NumThreads").InnerText, Integer)
        m_Exclusive = CType(xmlAccessDetails("Exclusive").InnerText, Boolean)
        m_DBQ = xmlAccessDetails("DBQ").InnerText
        m_DriverId = CType(xmlAccessDetails("DriverId").InnerText, Integer)
        m_MaxScanRows = CType(xmlAccessDetails("MaxScanRows").InnerText, Integer)
        ' The driver read from XML is only temporary: ReplaceDriverPath overwrites it at the end
        ' of this constructor, so that call must stay after this line.
        m_Driver = xmlAccessDetails(ACCESSDRIVER_KEY).InnerText
        m_Description = xmlAccessDetails("Description").InnerText
        m_Type = xmlAccessDetails("Type").InnerText
        m_DataSourceName = xmlAccessDetails("DataSourceName").InnerText
        m_UserCommitSync = CType(xmlAccessDetails("UserCommitSync").InnerText, Boolean)
        m_UID = xmlAccessDetails("UID").InnerText
        m_SafeTransactions = CType(xmlAccessDetails("SafeTransactions").InnerText, Boolean)
        ' Grab the driver path off the destination machine from the registry
        ' Instead of using the path from the src machine
        ReplaceDriverPath()
    End Sub

    ''' <summary>
    ''' Looks only in the name list under ODBC Data Sources, not for the DSN's own key.
    ''' </summary>
    Private Function IsDSNPresentInRegistry() As Boolean
        ' Returns true if a given DSN exists in the registry
        Dim AccessRegHash As System.Collections.Hashtable
        Dim regHelper As RegistryHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        AccessRegHash = regHelper.GetListOfKeyNameValuePairs(ODBC_REGISTRY_ROOTPATH & "ODBC Data Sources")
        If AccessRegHash.Contains(m_DataSourceName) Then
            Return True
        End If
        Return False
    End Function

    ' Retrieve the Access driver path from the registry
    Public Shared Function GetAccessDriverPathOnServer() As String
        ' Reads the Driver value of the installed driver's key, so the result reflects the machine
        ' this code runs on.
        Dim regHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        ' Return the access driver path from the registry
        Return regHelper.GetKeyValue(ACCESSDRIVER_PATH, ACCESSDRIVER_KEY)
    End Function

    ' This function replaces the driver path of each access DSN with the actual path found on the machine
    Private Function ReplaceDriverPath()
        ' Overwrites whatever driver value was loaded before, including one read from XML.
        m_Driver = GetAccessDriverPathOnServer()
    End Function

    ''' <summary>
    ''' The steps run in this order because each Add... method writes into a key by its path, so the
    ''' DSN key must exist before its values are added, and Engines\Jet must exist before the Jet
    ''' values are added. The list entry's value is the driver name that GETAccessDSNNameList
    ''' matches.
    ''' </summary>
    Public Sub CreateAccessDSNInRegistry()
        Dim RHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)

        ' This procedure creates a DSN Entry in the registry
        RHelper.CreateNameValuePair("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources", Me.DataSourceName, "Microsoft Access Driver (*.mdb)")
        RHelper.CreateNewKey("SOFTWARE\ODBC\ODBC.INI", Me.DataSourceName)
        AddAccessDSNProperties()
        RHelper.CreateNewKey("SOFTWARE\ODBC\ODBC.INI\" & Me.DataSourceName, "Engines")
        RHelper.CreateNewKey("SOFTWARE\ODBC\ODBC.INI\" & Me.DataSourceName & "\Engines", "Jet")
        AddAccessDSNJetProperties()
    End Sub

    ''' <summary>
    ''' Description, Driver and PWD are written only when they are not empty; every other value is
    ''' always written. Description is trimmed, so it must not be Nothing. The integer and Boolean
    ''' values are passed to the helper unconverted.
    ''' </summary>
    Private Sub AddAccessDSNProperties()
        Dim AccessDSNGenericProperties As Hashtable
        Dim RHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        AccessDSNGenericProperties = New Hashtable
        ' This procedure sets the properties of a DSN Entry
        AccessDSNGenericProperties.Add("DBQ", Me.DBQ)

        'Description
        If Not Me.Description.Trim() = "" Then
            AccessDSNGenericProperties.Add("Description", Me.Description)
        End If
        'Driver
        If Not Me.Driver = "" Then
            AccessDSNGenericProperties.Add(ACCESSDRIVER_KEY, Me.Driver)
        End If

        'DriverId
        AccessDSNGenericProperties.Add("DriverId", Me.DriverId)
        'Exclusive
        AccessDSNGenericProperties.Add("Exclusive", Me.Exclusive)
        'FIL
        AccessDSNGenericProperties.Add("FIL", Me.FIL)
        'PWD
        If Not Me.PWD = "" Then
            AccessDSNGenericProperties.Add("PWD", Me.PWD)
        End If
        'ReadOnly
        AccessDSNGenericProperties.Add("ReadOnly", Me.ReadOnlyProperty)

        'SafeTransactions
        AccessDSNGenericProperties.Add("SafeTransactions", Me.SafeTransactions)

        'UID
        AccessDSNGenericProperties.Add("UID", Me.UID)
        RHelper.AddListOfNameValuePairsToKeyPath("SOFTWARE\ODBC\ODBC.INI\" & Me.DataSourceName, AccessDSNGenericProperties)
    End Sub

    ''' <summary>
    ''' Both commit sync settings are written as "Yes"/"No" strings, and NumThreads is written under
    ''' the name "Threads", matching the names the registry constructor reads back.
    ''' </summary>
    Private Sub AddAccessDSNJetProperties()
        Dim AccessDSNJetProperties As Hashtable
        Dim RHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        AccessDSNJetProperties = New Hashtable
        ' This procedure sets the properties of a DSN Entry
        'ImplicitCommitSync
        AccessDSNJetProperties.Add("ImplicitCommitSync", ConvertBoolToYesNo(Me.ImplicitCommitSync))

        'MaxBufferSize
        AccessDSNJetProperties.Add("MaxBufferSize", Me.MaxBufferSize)

        'MaxScanRows
        If Not IsNothing(Me.MaxScanRows) Then
            AccessDSNJetProperties.Add("MaxScanRows", Me.MaxScanRows)
        End If

        'PageTimeout
        AccessDSNJetProperties.Add("PageTimeout", Me.PageTimeout)
        'Threads
        AccessDSNJetProperties.Add("Threads", Me.NumThreads)
        'UserCommitSync
        AccessDSNJetProperties.Add("UserCommitSync", ConvertBoolToYesNo(Me.UserCommitSync))
        RHelper.AddListOfNameValuePairsToKeyPath("SOFTWARE\ODBC\ODBC.INI\" & Me.DataSourceName & "\Engines\Jet", AccessDSNJetProperties)
    End Sub

    ''' <summary>
    ''' xmlPart must have a RegDetails child that already holds every element named below, because
    ''' the code assigns to existing elements and does not create them. The method returns xmlPart
    ''' itself, not the RegDetails child. Booleans become "True"/"False" through ToString.
    ''' </summary>
    Public Function CreateAccessDSNNode(ByVal xmlPart As XmlNode) As XmlNode
        Dim xmlAccessParmsNode As XmlNode
        ' Given an XML node, fill it with the appropriate attributes
        xmlAccessParmsNode = xmlPart("RegDetails")
        xmlAccessParmsNode("Password").InnerText = m_PWD
        xmlAccessParmsNode("MaxBufferSize").InnerText = m_MaxBufferSize.ToString
        xmlAccessParmsNode("ReadOnly").InnerText = m_ReadOnly.ToString
        xmlAccessParmsNode("ImplicitCommitSync").InnerText = m_ImplicitCommitSync.ToString
        xmlAccessParmsNode("PageTimeout").InnerText = m_PageTimeout.ToString
        xmlAccessParmsNode("FIL").InnerText = m_FIL
        xmlAccessParmsNode("NumThreads").InnerText = m_NumThreads.ToString
        xmlAccessParmsNode("Exclusive").InnerText = m_Exclusive.ToString
        xmlAccessParmsNode("DBQ").InnerText = m_DBQ
        xmlAccessParmsNode("DriverId").InnerText = m_DriverId.ToString
        xmlAccessParmsNode("MaxScanRows").InnerText = m_MaxScanRows.ToString
        xmlAccessParmsNode(ACCESSDRIVER_KEY).InnerText = m_Driver
        xmlAccessParmsNode("Description").InnerText = m_Description
        xmlAccessParmsNode("Type").InnerText = m_Type
        xmlAccessParmsNode("DataSourceName").InnerText = m_DataSourceName
        xmlAccessParmsNode("UserCommitSync").InnerText = m_UserCommitSync.ToString
        xmlAccessParmsNode("UID").InnerText = m_UID
        xmlAccessParmsNode("SafeTransactions").InnerText = m_SafeTransactions.ToString
        Return xmlPart
    End Function

    ''' <summary>
    ''' Builds a new hashtable with the same keys as the XML elements, except that the password is
    ''' under "PWD". Values keep their .NET types (Integer, Boolean, String).
    ''' </summary>
    Public Function GetAccessDSNData() As Hashtable
        Dim AccessDSNDetails As Hashtable
        AccessDSNDetails = New Hashtable
        AccessDSNDetails.Add("PWD", m_PWD)
        AccessDSNDetails.Add("MaxBufferSize", m_MaxBufferSize)
        AccessDSNDetails.Add("ReadOnly", m_ReadOnly)
        AccessDSNDetails.Add("ImplicitCommitSync", m_ImplicitCommitSync)
        AccessDSNDetails.Add("PageTimeout", m_PageTimeout)
        AccessDSNDetails.Add("FIL", m_FIL)
        AccessDSNDetails.Add("NumThreads", m_NumThreads)
        AccessDSNDetails.Add("Exclusive", m_Exclusive)
        AccessDSNDetails.Add("DBQ", m_DBQ)
        AccessDSNDetails.Add("DriverId", m_DriverId)
        AccessDSNDetails.Add("MaxScanRows", m_MaxScanRows)
        AccessDSNDetails.Add(ACCESSDRIVER_KEY, m_Driver)
        AccessDSNDetails.Add("Description", m_Description)
        AccessDSNDetails.Add("Type", m_Type)
        AccessDSNDetails.Add("DataSourceName", m_DataSourceName)
        AccessDSNDetails.Add("UserCommitSync", m_UserCommitSync)
        AccessDSNDetails.Add("UID", m_UID)
        AccessDSNDetails.Add("SafeTransactions", m_SafeTransactions)
        Return AccessDSNDetails
    End Function

    ' Get the DBQ for databases on the source machine so we don't have to delete the database file
    ' extention and overwrite the destination with just the root
    Public Shared Function GetDBQPath(ByVal keyPath As String) As String
        ' Reads the DBQ value of the key at keyPath as it is stored, without the domain trimming
        ' that the registry constructor can apply.
        Dim regHelper As RegistryHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        Return regHelper.GetKeyValue(keyPath, "DBQ")
    End Function

    Public Shared Function GETAccessDSNNameList() As String()
        Dim regHelper As RegistryHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        ' Returns the names in ODBC Data Sources whose value is the Access driver name, which is
        ' the same string CreateAccessDSNInRegistry writes there.
        Return regHelper.GetListOfNamesForGivenValue(ODBC_REGISTRY_ROOTPATH & "ODBC Data Sources", "Microsoft Access Driver (*.mdb)")
    End Function

    Public Shared Function GetDataDomainPathForAccess(ByVal domainName As String) As String
        Dim regHelper As RegistryHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        ' Reads the domain's dataShortPath value; SetRelativeDBQPath strips this path from the
        ' front of DBQ.
        Return regHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance\domains\" & domainName, "dataShortPath")
    End Function

End Class
