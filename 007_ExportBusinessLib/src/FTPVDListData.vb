' Collects FTP virtual folder descriptions for one domain and writes them out through the base
' class's XML writer. Each FTPFolderInformation turns its five fields into a Hashtable through
' GetFolderData. FTPVDListData.GetVDListData gathers those tables into an ArrayList in array
' order, and WriteVDListData hands that list to WriteClassDataToXMLFile. Each step writes numbered
' start and end entries to the shared ServerExportManager export log.
Imports WindowsUtilityLib

Public Class FTPVDListData
    Inherits ServiceInfoBase

    Private m_DomainName As String
    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so the loop in GetVDListData runs zero times
    ''' and returns an empty ArrayList instead of failing on Length.
    ''' </summary>
    Private m_virtualFolderList() As FTPFolderInformation = New FTPFolderInformation() {}

    Public Sub New(ByVal domainName As String, ByVal siteRootFolder As String)
        MyBase.New(domainName, "FTPVDListData", siteRootFolder)
        m_DomainName = domainName
    End Sub

    ''' <summary>
    ''' Returns one Hashtable per folder, in the same order as m_virtualFolderList. With no folders
    ''' the list is empty, but the start and end log entries are still written.
    ''' </summary>
    Private Function GetVDListData() As ArrayList
        ServerExportManager.m_objExportLog.AddToLog(2402, True, Nothing, Nothing, Nothing)

        Dim arrayReturnedValues As New ArrayList()

        Dim loopCount As Integer
        For loopCount = 0 To m_virtualFolderList.Length - 1
            arrayReturnedValues.Add(m_virtualFolderList(loopCount).GetFolderData)
        Next

        ServerExportManager.m_objExportLog.AddToLog(2404, True, Nothing, Nothing, Nothing)
        Return arrayReturnedValues
    End Function

    ''' <summary>
    ''' Log entry 2406 comes before the list is built and 2408 after the write, so the log shows
    ''' whether the write finished.
    ''' </summary>
    Public Function WriteVDListData() As Object
        ServerExportManager.m_objExportLog.AddToLog(2406, True, Nothing, Nothing, Nothing)
        Call WriteClassDataToXMLFile(GetVDListData)
        ServerExportManager.m_objExportLog.AddToLog(2408, True, Nothing, Nothing, Nothing)
    End Function
End Class 'FTPVDListData

Public Class FTPFolderInformation
    Private m_IISPermRead As Boolean
    Private m_ParentPath As String
    Private m_IISPermWrite As Boolean
    Private m_Name As String
    Private m_HomeDir As String

#Region "Properties"
    Public Property IISPermRead() As Boolean
        Get
            Return (m_IISPermRead)
        End Get
        Set(ByVal Value As Boolean)
            m_IISPermRead = Value
        End Set
    End Property

    Public Property ParentPath() As String
        Get
            Return (m_ParentPath)
        End Get
        Set(ByVal Value As String)
            m_ParentPath = Value
        End Set
    End Property

    Public Property IISPermWrite() As Boolean
        Get
            Return (m_IISPermWrite)
        End Get
        Set(ByVal Value As Boolean)
            m_IISPermWrite = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return (m_Name)
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property


    Public Property HomeDir() As String
        Get
            Return (m_HomeDir)
        End Get
        Set(ByVal Value As String)
            m_HomeDir = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Arguments run name, home directory, parent path, read, then write. Callers must keep this
    ''' order, because the three String parameters are not told apart by type.
    ''' </summary>
    Public Sub New(ByVal foldername As String, ByVal homeDir As String, ByVal parentPath As String, ByVal permRead As Boolean, ByVal permWrite As Boolean)
        m_Name = foldername
        m_HomeDir = homeDir
        m_ParentPath = parentPath
        m_IISPermRead = permRead
        m_IISPermWrite = permWrite
    End Sub

    ''' <summary>
    ''' Keys match the property names exactly, so each entry maps back to its property.
    ''' Hashtable.Add throws on a duplicate key, and the five distinct literals avoid that.
    ''' </summary>
    Public Function GetFolderData() As Hashtable
        ServerExportManager.m_objExportLog.AddToLog(2410, True, Nothing, Nothing, Nothing)
        Dim _htFolderData As New Hashtable
        _htFolderData.Add("IISPermRead", m_IISPermRead)
        _htFolderData.Add("ParentPath", m_ParentPath)
        _htFolderData.Add("IISPermWrite", m_IISPermWrite)
        _htFolderData.Add("Name", m_Name)
        _htFolderData.Add("HomeDir", m_HomeDir)
        ServerExportManager.m_objExportLog.AddToLog(2412, True, Nothing, Nothing, Nothing)
        Return (_htFolderData)
    End Function
End Class
