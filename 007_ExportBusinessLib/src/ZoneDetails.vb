''' <summary>
''' Gathers one DNS zone's records as strings joined by "|", in the form name|type|value.
''' ZoneListData creates one per SOA line and adds that SOA line first, then later records through
''' AddDomainDetails and SOA continuation fields through AppendSOARecord. After all lines are read,
''' it calls TrimSOARecord once. Both SOA methods find their entry through GetSOARecordIndex.
''' </summary>
Public Class ZoneDetails
    Private m_domainName As String

    ''' <summary>
    ''' Starts empty (length 0), so the first AddDomainDetails grows it to one slot.
    ''' </summary>
    Private m_objDomainDetails As String() = New String(-1) {}

    Public Property domainName() As String
        Get
            Return m_domainName
        End Get
        Set(ByVal Value As String)
            m_domainName = Value
        End Set
    End Property

    Public ReadOnly Property DomainDetails() As String()
        Get
            Return m_objDomainDetails
        End Get
    End Property

    Public Sub New(ByVal domainName As String)
        m_domainName = domainName
    End Sub

    Public Sub AddDomainDetails(ByVal domainName As Object, ByVal Type As Object, ByVal value As Object)
        ServerExportManager.m_objExportLog.AddToLog(2496, True, Nothing, m_domainName, Nothing)
        ' Redimensioning to the current length adds one slot at the end. For example, length 2
        ' becomes indices 0 to 2, and the new record goes into slot 2.
        ReDim Preserve m_objDomainDetails(m_objDomainDetails.Length)
        m_objDomainDetails(m_objDomainDetails.Length - 1) = domainName + "|" + Type + "|" + value
        ServerExportManager.m_objExportLog.AddToLog(2498, True, Nothing, m_domainName, Nothing)
    End Sub

    Public Sub AppendSOARecord(ByVal value As String)
        ServerExportManager.m_objExportLog.AddToLog(2500, True, Nothing, Nothing, Nothing)
        Dim index As Integer
        index = GetSOARecordIndex()
        m_objDomainDetails(index) = m_objDomainDetails(index) + value
        ServerExportManager.m_objExportLog.AddToLog(2502, True, Nothing, Nothing, Nothing)
    End Sub

    Public Sub TrimSOARecord()
        ServerExportManager.m_objExportLog.AddToLog(2504, True, Nothing, Nothing, Nothing)
        Dim index As Integer
        index = GetSOARecordIndex()
        m_objDomainDetails(index) = m_objDomainDetails(index).Substring(0, m_objDomainDetails(index).Length - 2) 'The SOA record ends with a ",". Remove.
        ServerExportManager.m_objExportLog.AddToLog(2506, True, Nothing, Nothing, Nothing)
    End Sub

    Private Function GetSOARecordIndex()
        ServerExportManager.m_objExportLog.AddToLog(2508, True, Nothing, Nothing, Nothing)

        Dim i As Integer
        For i = 0 To m_objDomainDetails.Length - 1
            ' The first entry containing "SOA" anywhere wins. Because ZoneListData adds the SOA
            ' line first, that is normally index 0.
            If (m_objDomainDetails(i).IndexOf("SOA") >= 0) Then
                Return i
            End If
        Next i
        ServerExportManager.m_objExportLog.AddToLog(2510, True, Nothing, Nothing, Nothing)

    End Function
End Class
