' Captures a site's log-file truncate size and log period for export. The constructor reads both
' values from the base class's property collection for the "WWWLogSettingsData" class name.
' WriteWWWLogSettingData then packs them into a Hashtable and hands it to the base class writer.
Imports WindowsUtilityLib

Public Class WWWLogSettingsData
    Inherits ServiceInfoBase

    Private m_LogFileTruncateSize, m_LogFilePeriod As Integer
    Private m_DomainName As String

#Region "PropertyProcedures"

    Public Property LogFileTruncateSize() As Integer
        Get
            Return (m_LogFileTruncateSize)
        End Get
        Set(ByVal value As Integer)
            m_LogFileTruncateSize = value
        End Set
    End Property


    Public Property LogFilePeriod() As Integer
        Get
            Return (m_LogFilePeriod)
        End Get
        Set(ByVal value As Integer)
            m_LogFilePeriod = value
        End Set
    End Property


#End Region


    Public Sub New(ByVal domainName As String, ByVal siteRootFolder As String)
        MyBase.New(domainName, "WWWLogSettingsData", siteRootFolder)
        '2374=Constructing {0}
        m_objExportLog.AddToLog(2374, True, Nothing, domainName, Nothing)
        Dim propValCol As Hashtable = GetPropertyValueCollectionForClass()
        ' A key absent from the collection yields Nothing, which CType turns into 0 rather than
        ' raising, so a missing setting exports as 0.
        m_LogFileTruncateSize = CType(propValCol.Item("LogFileTruncateSize"), Integer)
        m_LogFilePeriod = CType(propValCol.Item("LogFilePeriod"), Integer)
        m_DomainName = domainName
        '2376=Construction of {0} completed
        m_objExportLog.AddToLog(2376, True, Nothing, domainName, Nothing)
    End Sub

    Private Function GetWWWLogData() As Hashtable
        '2378=Setting values to be serialized for {0}
        m_objExportLog.AddToLog(2378, True, Nothing, m_DomainName, Nothing)
        ' Keys match the names read in the constructor, so a write with no setter calls reproduces
        ' the values read. A Hashtable gives no fixed entry order.
        Dim wwwHash As New Hashtable
        wwwHash.Add("LogFileTruncateSize", m_LogFileTruncateSize)
        wwwHash.Add("LogFilePeriod", m_LogFilePeriod)
        '2380=Values successfully set for {0}
        m_objExportLog.AddToLog(2380, True, Nothing, m_DomainName, Nothing)
        Return wwwHash
    End Function

    ''' <summary>
    ''' Builds the table anew on each call, so setter changes made after construction are written.
    ''' </summary>
    Public Function WriteWWWLogSettingData()
        '2382=Begin Serialisation of {0}
        m_objExportLog.AddToLog(2382, True, Nothing, m_DomainName, Nothing)
        WriteClassDataToXMLFile(GetWWWLogData())
        '2384=Completed serialization of {0} into xml object
        m_objExportLog.AddToLog(2384, True, Nothing, m_DomainName, Nothing)
    End Function


End Class
