Imports System.IO
Imports WindowsUtilityLib

''' -----------------------------------------------------------------------------
''' <summary>
''' Gets the zone information in the domain.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class ZoneListData
	Inherits ServiceInfoBase

#Region "Member variables"
	''' <summary>
	''' One ZoneDetails per SOA line in the DNS file, in file order.
	''' </summary>
	Private m_domainList As ZoneDetails()
	Private m_filePath As String
	Private m_DomainName As String
#End Region

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Constructor for ZoneListData.
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Sub New(ByVal domainName As String, ByVal siteRootFolder As String)
		MyBase.New(domainName, "ZoneListData", siteRootFolder)

		ServerExportManager.m_objExportLog.AddToLog(2512, True, Nothing, domainName, Nothing)
		InitializeFilePath(domainName)
		m_DomainName = domainName
		ServerExportManager.m_objExportLog.AddToLog(2514, True, Nothing, domainName, Nothing)
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Write the zone list data to an XML file.
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Sub WriteZoneListData()
           ServerExportManager.m_objExportLog.AddToLog(2516, True, Nothing, m_DomainName, Nothing)
           ParseFileData()
		WriteClassDataToXMLFile(GetZoneListData())
           ServerExportManager.m_objExportLog.AddToLog(2518, True, Nothing, m_DomainName, Nothing)
       End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Initialize file path.
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Sub InitializeFilePath(ByVal domainName As String)
           ServerExportManager.m_objExportLog.AddToLog(2520, True, Nothing, domainName, Nothing)
           m_filePath = Utility.GetDNSFilePath(domainName)
           ServerExportManager.m_objExportLog.AddToLog(2522, True, Nothing, domainName, Nothing)
       End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Get the zone list data.
	''' </summary>
	''' -----------------------------------------------------------------------------
       Private Function GetZoneListData() As Hashtable
           ServerExportManager.m_objExportLog.AddToLog(2524, True, Nothing, m_DomainName, Nothing)
           Dim zoneListData As New Hashtable
           ' One entry per zone parsed from the DNS file: the zone name and its records.
           For Each zone As ZoneDetails In m_domainList
               zoneListData.Add(zone.domainName, zone.DomainDetails)
           Next
           ServerExportManager.m_objExportLog.AddToLog(2526, True, Nothing, m_DomainName, Nothing)
           Return zoneListData
       End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Read the file data.
	''' </summary>
	''' -----------------------------------------------------------------------------
       Private Function ReadFileData() As String()
           ServerExportManager.m_objExportLog.AddToLog(2528, True, Nothing, m_DomainName, Nothing)
           ServerExportManager.m_objExportLog.AddToLog(2530, True, Nothing, m_DomainName, Nothing)
           Return FileManager.GetLinesInFile(m_filePath)
       End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Return the record type of the DNS record which is passed to the method.
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Function GetRecordType(ByVal line As String) As String
           ServerExportManager.m_objExportLog.AddToLog(2532, True, Nothing, Nothing, Nothing)
           ' Lines are tab-separated and the third field holds the type. A line with fewer than
           ' three fields throws IndexOutOfRangeException.
           Dim splitStrings As String() = line.Split(New Char() {CType(vbTab, Char)})
           ServerExportManager.m_objExportLog.AddToLog(2534, True, Nothing, Nothing, Nothing)
           Return splitStrings(2)
       End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Parse the file data.
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Function ParseFileData() As String()
           ServerExportManager.m_objExportLog.AddToLog(2536, True, Nothing, m_DomainName, Nothing)
           Dim fileData As String() = ReadFileData()
		Dim zoneIndex As Integer = 0
		Dim line As String
		Dim splitStrings As String()
           Dim listOfDirName As String() = Nothing
		Dim recordType As String
		' Types are matched with IndexOf, so any substring of this list counts as a known
		' type, not only whole names.
		Dim recordTypeListString As String = "SOA,MX,A,NS,CNAME"
		'Read the file data line by line. Build the Class ZoneDetails for each domain.
		For Each line In fileData
			splitStrings = line.Split(New Char() {CType(vbTab, Char)})
			' A blank line, or one without a value field, holds no record.
			If splitStrings.Length < 4 Then Continue For
			recordType = GetRecordType(line)

			' The SOA value is blanked so the record starts as "name|SOA|", and the following
			' lines supply its fields.
			If recordType = "SOA" Then 'Special case: the SOA record data continues on the following lines
				splitStrings(3) = ""
				' Grows the zone list by one per SOA line. The third SOA, for example,
				' redimensions to bound 2.
				ReDim Preserve m_domainList(zoneIndex)
				m_domainList(zoneIndex) = New ZoneDetails(splitStrings(0))
				zoneIndex = zoneIndex + 1
			End If

			' IndexOf returns 0 for an empty string, so the empty check is what sends lines
			' with a blank type to the SOA continuation branch.
			If recordTypeListString.IndexOf(recordType) >= 0 AndAlso recordType <> "" Then

				' Records attach to the zone opened by the most recent SOA line. The file must
				' therefore start with an SOA line, or zoneIndex - 1 is -1 here.
				m_domainList(zoneIndex - 1).AddDomainDetails(splitStrings(0), splitStrings(2), splitStrings(3))
			ElseIf recordType = "" Then
				' Each continuation field gets a trailing "," so fields stay separated, and
				' TrimSOARecord strips the end once all lines are read. Records of other types
				' (TXT, SRV, AAAA, PTR) are left out.
				m_domainList(zoneIndex - 1).AppendSOARecord(splitStrings(3) + ",")
			End If

		Next line
		Dim i As Integer
		' Trimming waits until the whole file is read, because only then is each SOA record
		' complete. It needs at least one SOA line, or m_domainList is still Nothing.
		For i = 0 To m_domainList.Length - 1
			m_domainList(i).TrimSOARecord()
		Next i
           ServerExportManager.m_objExportLog.AddToLog(2538, True, Nothing, m_DomainName, Nothing)
           Return listOfDirName
       End Function
End Class
