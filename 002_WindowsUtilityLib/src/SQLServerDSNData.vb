Imports System
Imports System.Xml

'-----------------------------------------------------------------------------------------
''' <summary> Utility class to handle reading/writing to registry for ODBC SQL Configuration </summary>
'''<remarks>
'''  <para>Revision History</para>
'''  <list type="bullet">
'''   <item>
'''    <list type="bullet">
'''      <item> Holds the Data File stored in the XML file </item>
'''    </list>
'''   </item>
'''  </list>
'''</remarks>
'------------------------------------------------------------------------------------------

Public Class SQLServerDSNData

  ''' <summary>
  ''' One system data source using the SQL Server ODBC driver. It is filled either from the export
  ''' server's registry or from the exported XML, and written either to the import registry or to
  ''' the XML.
  ''' </summary>
  Private m_Server As String
  '  Server name
  Private m_Driver As String
  '  Driver Name
  Private m_Database As String
  ' Database name
  Private m_Type As String
  '  Type
  Private m_Description As String
  ' Description
  Private m_LastUser As String
  ' LastUser
  Private m_DataSourceName As String
  ' DataSourceName

  '----------------------------------------------------------------------------------------------------
  ''' <summary> registry path and value name of the SQL Server ODBC driver </summary>
  '----------------------------------------------------------------------------------------------------
  Private Const SQLDRIVER_PATH As String = "SOFTWARE\ODBC\ODBCINST.INI\SQL Server"
  ''' <summary>
  ''' "Driver" names the driver-path value under ODBCINST.INI and under the data source key, and
  ''' it is also the hashtable entry and the XML element. All of these must stay in step.
  ''' </summary>
  Private Const SQLDRIVER_KEY As String = "Driver"

  '---------------------------------------------------------
  ''' <summary>   get/set Server property </summary>
  '---------------------------------------------------------
  Public Property Server() As String
    Get
      Return m_Server
    End Get
    Set(ByVal Value As String)
      m_Server = Value
    End Set
  End Property

  '--------------------------------------------------------
  ''' <summary>   get/set Driver property </summary>
  '--------------------------------------------------------
  Public Property Driver() As String
    Get
      Return m_Driver
    End Get
    Set(ByVal Value As String)
      m_Driver = Value
    End Set
  End Property


  '--------------------------------------------------------------------
  ''' <summary>   get/set Database property </summary>
  '-------------------------------------------------------------------
  Public Property Database() As String
    Get
      Return m_Database
    End Get
    Set(ByVal Value As String)
      m_Database = Value
    End Set
  End Property

  '--------------------------------------------------------------------
  ''' <summary>   get/set Type property </summary>
  '-------------------------------------------------------------------
  Public Property Type() As String
    Get
      Return m_Type
    End Get
    Set(ByVal Value As String)
      m_Type = Value
    End Set
  End Property

  '--------------------------------------------------------------------
  ''' <summary>   get/set Description property </summary>
  '-------------------------------------------------------------------
  Public Property Description() As String
    Get
      Return m_Description
    End Get
    Set(ByVal Value As String)
      m_Description = Value
    End Set
  End Property

  '--------------------------------------------------------------------
  ''' <summary>   get/set LastUser property </summary>
  '-------------------------------------------------------------------
  Public Property LastUser() As String
    Get
      Return m_LastUser
    End Get
    Set(ByVal Value As String)
      m_LastUser = Value
    End Set
  End Property

  '--------------------------------------------------------------------
  ''' <summary>   get/set DataSourceName property </summary>
  '-------------------------------------------------------------------
  Public Property DataSourceName() As String
    Get
      Return m_DataSourceName
    End Get
    Set(ByVal Value As String)
      m_DataSourceName = Value
    End Set
  End Property


  '---------------------------------------------------------------------------------------------------------------------
  ''' <summary> Reads information about the sql dsn added on the export server from the registry.     </summary>
  ''' <param name="keyPath">OBDC DSN Registry Path</param>
  '''<remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''    <list type="bullet">
  '''      <item> Get values corresponding to SQL DSN fields </item>
  '''    </list>
  '''   </item>
  '''  </list>
  '''</remarks>
  '----------------------------------------------------------------------------------------------------------------------------------
  Public Sub New(ByVal keyPath As String)

    Dim htSQLDsnData As Hashtable
    Dim objRegHelper As RegistryHelper
    ' All registry access here goes through HKEY_LOCAL_MACHINE, so writing needs administrative
    ' rights. Keys are also opened writable when they are only read.
    objRegHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
    ' Throws RegistryKeyNotFound if keyPath does not exist. A value missing from the key leaves
    ' its field Nothing, since Hashtable.Item returns Nothing for an absent entry.
    htSQLDsnData = objRegHelper.GetListOfKeyNameValuePairs(keyPath)
    m_Server = CType(htSQLDsnData.Item("Server"), String)
    m_Driver = CType(htSQLDsnData.Item(SQLDRIVER_KEY), String)
    m_Database = CType(htSQLDsnData.Item("Database"), String)
    ' Type is not read from the registry. Every data source built here is marked "sql", and the
    ' XML constructor reads back whatever was stored.
    m_Type = "sql"
    m_Description = CType(htSQLDsnData.Item("Description"), String)
    m_LastUser = CType(htSQLDsnData.Item("LastUser"), String)
    ' The data source name is the last path segment, so "SOFTWARE\ODBC\ODBC.INI\Sales" gives
    ' "Sales". A path with no backslash is taken whole.
    m_DataSourceName = keyPath.Substring(keyPath.LastIndexOf("\") + 1)

  End Sub
  '--------------------------------------------------------------------------------------------------------------------------------
  ''' <summary>Function reads information about sql dsn from the xml file.    </summary>
  ''' <param name="xmlSQLDetails">xml node containing sql dsn details</param>
  ''' <remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''    <list type="bullet">
  '''      <item> Get information about sql dsn from the xml file </item>
  '''    </list>
  '''   </item>
  '''  </list>
  '''</remarks>
  '-------------------------------------------------------------------------------------------------------------------------------------------
  Public Sub New(ByVal xmlSQLDetails As XmlNode)

    ' Item returns the first child element with that name. If an element is missing, Item
    ' returns Nothing and InnerText throws NullReferenceException.
    m_Server = xmlSQLDetails.Item("Server").InnerText
    ' The exported Driver element is never read. The driver path comes from this machine's
    ' registry instead, since the driver may be installed in another folder here. Throws
    ' RegistryKeyNotFound if the SQL Server driver is not registered.
    ReplaceDriverPath()
    m_Database = xmlSQLDetails.Item("Database").InnerText
    m_Type = xmlSQLDetails.Item("Type").InnerText
    m_Description = xmlSQLDetails.Item("Description").InnerText
    m_LastUser = xmlSQLDetails.Item("LastUser").InnerText
    m_DataSourceName = xmlSQLDetails.Item("DataSourceName").InnerText

  End Sub


  '----------------------------------------------------------------------------------------------
  ''' <summary>   Check if sql dsn entry exists in the regsitry on the import machine. </summary>
  ''' <returns> True if sql dsn details present else false</returns>
  '''<remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''    <list type="bullet">
  '''      <item> if DSN name exists return true else false</item>
  '''    </list>
  '''   </item>
  '''  </list>
  '''</remarks>
  '----------------------------------------------------------------------------------------------

  Private Function IsDSNPresentInRegistry() As Boolean

    Dim objRegHelper As RegistryHelper
    objRegHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
    Dim ht As Hashtable
    ' The Hashtable lookup is case-sensitive, so a registry name that differs from
    ' m_DataSourceName only in case is not found.
    ht = objRegHelper.GetListOfKeyNameValuePairs(AccessDSNData.ODBC_REGISTRY_ROOTPATH & "ODBC Data Sources")
    If (ht.Contains(m_DataSourceName)) Then
      Return True
    End If
    Return False
  End Function

  '----------------------------------------------------------------------------------------------
  ''' <summary>Gets the absolute path where sql driver files resides  </summary>
  ''' <returns>absolute path for sql driver files. </returns>
  '''<remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''    <list type="bullet">
  '''      <item> Creates new instance of Registryhelper class </item>
  '''      <item> Get the value for path in the registry for SQL driver filers </item>
  '''    </list>
  '''   </item>
  '''  </list>
  '''</remarks>
  '----------------------------------------------------------------------------------------------
  Public Shared Function GetSQLDriverPathOnServer() As String

    Dim objRegHelper As RegistryHelper
    objRegHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
    ' Reads the Driver value of the installed SQL Server driver, which is the path of its
    ' library. Returns Nothing if that value is absent.
    Return objRegHelper.GetKeyValue(SQLDRIVER_PATH, SQLDRIVER_KEY)

  End Function

  '--------------------------------------------------------------------------
  ''' <summary>    Replaces the driver path. Used by Import Utility.</summary>
  '''<remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''    <list type="bullet">
  '''      <item> In the class Member Driver calls GetSQLDriverPathOnServer() to set in it's path</item>
  '''    </list>
  '''   </item>
  '''  </list>
  '''</remarks>
  '------------------------------------------------------------------------
  Private Function ReplaceDriverPath()

    ' Called only for its effect on m_Driver.
    m_Driver = GetSQLDriverPathOnServer()

  End Function

  '----------------------------------------------------------------------------------------------
  ''' <summary>  Creates the SQL Dsn in  registry on the import server. </summary>
  '''<remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''    <list type="bullet">
  '''      <item> creates new instance of Registry Helper</item>
  '''      <item> Calls functions to Create Dsn in Registry</item>
  '''    </list>
  '''   </item>
  '''  </list>
  '''</remarks>
  '----------------------------------------------------------------------------------------------
  Public Sub CreateSQLDSNInRegistry()

    Dim objRegHelper As RegistryHelper
    objRegHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
    ' The order matters. First the name is listed under ODBC Data Sources with the driver
    ' description "SQL Server", then its key is created, then the key is filled.
    ' AddSQLDSNProperties opens the key with SetRegistryKeyObject, which throws if the key is
    ' missing, so CreateNewKey must come first.
    objRegHelper.CreateNameValuePair("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources", m_DataSourceName, "SQL Server")
    ' CreateSubKey opens an existing key instead of failing. Running again over an existing data
    ' source therefore overwrites its values.
    objRegHelper.CreateNewKey("SOFTWARE\ODBC\ODBC.INI", m_DataSourceName)
    AddSQLDSNProperties()
  End Sub

  '----------------------------------------------------------------------------------------------
  ''' <summary>  Function to add SQL DSN properties. </summary>
  '''<remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''    <list type="bullet">
  '''      <item> creates new instance of Registry Helper</item> 
  '''      <item> Creates Hashtable</item>
  '''      <item> Add Properties to HashTable</item>
  '''      <item> Calls Registry Helper to add Property List in registry</item>
  '''    </list>
  '''   </item>
  '''  </list>
  '''</remarks>
  '----------------------------------------------------------------------------------------------
  Private Sub AddSQLDSNProperties()
    Dim objRegHelper As RegistryHelper
    objRegHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)

    Dim ht As Hashtable
    ht = New Hashtable()
    ' Type and DataSourceName are not stored as values, because the name is the key itself. Each
    ' value is written as a string, and a field that is Nothing makes SetValue throw
    ' ArgumentNullException.
    ht.Add("Database", m_Database)
    ht.Add("Description", m_Description)
    ht.Add(SQLDRIVER_KEY, m_Driver)
    ht.Add("LastUser", m_LastUser)
    ht.Add("Server", m_Server)

    objRegHelper.AddListOfNameValuePairsToKeyPath("SOFTWARE\ODBC\ODBC.INI\" & m_DataSourceName, ht)
  End Sub

  '----------------------------------------------------------------------------------------------
  ''' <summary> Function creates the SQL Dsn Node in the exported XML File. </summary>
  ''' <return>Returns the XML Node. </return>
  '''<remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''    <list type="bullet">
  '''      <item> Exports and Adds  SQL DSN Properties to XML</item>
  '''    </list>
  '''   </item>
  '''  </list>
  '''</remarks>
  '----------------------------------------------------------------------------------------------
  Public Function CreateSQLDSNNode(ByVal xmlPart As XmlNode) As XmlNode
    Dim objXMLNode As XmlNode
    ' Fills a template, so xmlPart must already hold a RegDetails element with all seven
    ' children. The parent xmlPart is returned, not RegDetails.
    objXMLNode = xmlPart.Item("RegDetails")
    objXMLNode.Item("Server").InnerText = m_Server
    objXMLNode.Item(SQLDRIVER_KEY).InnerText = m_Driver
    objXMLNode.Item("Database").InnerText = m_Database
    objXMLNode.Item("Type").InnerText = m_Type
    objXMLNode.Item("Description").InnerText = m_Description
    objXMLNode.Item("LastUser").InnerText = m_LastUser
    objXMLNode.Item("DataSourceName").InnerText = m_DataSourceName
    Return xmlPart
  End Function

  '----------------------------------------------------------------------------------------------
  ''' <summary>    Function to get SQL DSN properties. </summary>
  ''' <returns> Hashtable contating the details of the SQL Dsn</returns>
  '''<remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''    <list type="bullet">
  '''      <item> Creates Hash Table</item>
  '''      <item> Adds SQL DSN value to Hashtable</item>
  '''      <item> Return Hashtable</item>
  '''    </list>
  '''   </item>
  '''  </list>
  '''</remarks>
  '----------------------------------------------------------------------------------------------
  Public Function GetSQLDSNData() As Hashtable
    Dim objHtProps As Hashtable
    objHtProps = New Hashtable()
    ' The keys match the XML element names. Add would throw on a repeated key.
    objHtProps.Add("Server", m_Server)
    objHtProps.Add(SQLDRIVER_KEY, m_Driver)
    objHtProps.Add("Database", m_Database)
    objHtProps.Add("Type", m_Type)
    objHtProps.Add("Description", m_Description)
    objHtProps.Add("LastUser", m_LastUser)
    objHtProps.Add("DataSourceName", m_DataSourceName)
    Return objHtProps
  End Function

  '----------------------------------------------------------------------------------------------
  ''' <summary>Function gets the Last User from the SQL DSN Registry </summary>
  ''' <returns>Returns Last User</returns>
  '''<remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''    <list type="bullet">
  '''      <item> Creates instance of Registry Helper</item>
  '''      <item> Calls GetKeyValue getting value of LastUser in Registry </item>
  '''    </list>
  '''   </item>
  '''  </list>
  '''</remarks>
  '----------------------------------------------------------------------------------------------
  Public Shared Function GetLastUser(ByVal keyPath As String) As String
    Dim objRegHelper As RegistryHelper
    objRegHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
    ' Returns Nothing if the key has no LastUser value. A missing key throws
    ' RegistryKeyNotFound.
    Return objRegHelper.GetKeyValue(keyPath, "LastUser")
  End Function

  '----------------------------------------------------------------------------------------------
  ''' <summary>Function returns the list of sql DSN Names on the server.    </summary>
  ''' <returns>Returns List of SQL DSN Names in Registry</returns>
  '''<remarks>
  '''  <para>Revision History</para>
  '''  <list type="bullet">
  '''   <item>
  '''    <list type="bullet">
  '''      <item> Creates Instance of Registry Helper</item>
  '''      <item> Calls GetListOfNamesForGivenValue which gets the List of sql DSN Names From the Registry</item>
  '''      <item> Returns List of SQL DSN NAmes </item>
  '''    </list>
  '''   </item>
  '''  </list>
  '''</remarks>
  '----------------------------------------------------------------------------------------------
  Public Shared Function GETSQLDSNNameList() As String()

    Dim objRegHelper As RegistryHelper
    objRegHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
    ' Only names whose value is exactly "SQL Server" are returned, compared case-sensitively, so
    ' data sources of other drivers are left out. With no match, the array is empty rather than
    ' Nothing.
    Return objRegHelper.GetListOfNamesForGivenValue(AccessDSNData.ODBC_REGISTRY_ROOTPATH & "ODBC Data Sources", "SQL Server")
  End Function
End Class
