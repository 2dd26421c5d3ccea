' Collects the IIS virtual directories of one site for export. The constructor fills the exclusion
' list, gets every virtual directory entry from IISHelper, and keeps only those that are not
' excluded and whose physical path lies under the site's data folder. Each kept directory is
' wrapped in a WWWFolderInformation, which makes its paths site-relative. WriteVDListData later
' turns each kept folder into a hashtable and hands the list to the inherited
' WriteClassDataToXMLFile, so the constructor must finish before any write.
Imports System.IO
Imports System.DirectoryServices
Imports WindowsUtilityLib

''' -----------------------------------------------------------------------------
''' <summary>
''' Gets the virtual directory information of a site.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class WWWVDListData
	Inherits ServiceInfoBase

#Region "Member Variables"
	''' <summary>
	''' Set only by the constructor; after trimming it holds just the kept directories, in the order
	''' IIS listed them, with no empty slots.
	''' </summary>
	Private m_VirtualFolderList As WWWFolderInformation()
	''' <summary>
	''' Holds uppercase names, and candidate names are uppercased before lookup, so matching ignores
	''' case.
	''' </summary>
	Private m_ExcludeFolderList As ArrayList
       Private m_DomainName As String

#End Region

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Constructor of WWWVDListData.
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Sub New(ByVal domainName As String, ByVal siteRootFolder As String)
           MyBase.New(domainName, "WWWVDListData", siteRootFolder)

           ServerExportManager.m_objExportLog.AddToLog(2460, True, Nothing, domainName, Nothing)
           Dim index As Integer
           m_DomainName = domainName
           Dim VDNames As ArrayList
           ' Must run before the loop below, because isPresentInExcludeFolderList reads this list.
           PopulateExcludeFolderList(domainName)
		Dim objIISHelper As IISHelper = New IISHelper(Utility.GetServerName(), domainName, False, IISHelper.IISSERVICES.W3SVC)
		VDNames = objIISHelper.GetListOfALLVirtualDirectoriesPresentInSite()

		ReDim m_VirtualFolderList(VDNames.Count)
		Dim i As Integer
		Dim vdm As DirectoryEntry
		Dim homeDir As String
		Dim strDataStorageFullPath As String
		For i = 0 To VDNames.Count - 1
			vdm = CType(VDNames(i), DirectoryEntry)
			homeDir = CType(vdm.Properties("Path").Value, String)
			strDataStorageFullPath = SiteExportManager.GetDataFullPathForSite(m_DomainName)
			' A directory is kept only if its name is not excluded and its physical Path lies
			' under the site's data folder, in any case. And does not short-circuit, so both
			' sides are always evaluated.
			If (Not isPresentInExcludeFolderList(vdm.Name)) And homeDir.StartsWith(strDataStorageFullPath, StringComparison.OrdinalIgnoreCase) Then
				' WWWFolderInformation keeps only the part of the parent's ADSI path after "/Root"
				' and makes HomeDir relative to the site data folder.
				m_VirtualFolderList(index) = New WWWFolderInformation(vdm.Parent.Path, vdm.Name, CType(vdm.Properties("Path").Value, String), m_DomainName)
				index = index + 1
			End If
		Next
		ReDim Preserve m_VirtualFolderList(index - 1)
           ServerExportManager.m_objExportLog.AddToLog(2462, True, Nothing, domainName, Nothing)
       End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Populates the exclude Folder list.
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Sub PopulateExcludeFolderList(ByVal domainName As String)
           ServerExportManager.m_objExportLog.AddToLog(2464, True, Nothing, domainName, Nothing)
           m_ExcludeFolderList = New ArrayList
		m_ExcludeFolderList.Add("_VTI_BIN")
		m_ExcludeFolderList.Add("DOWNLOAD")
		m_ExcludeFolderList.Add("REPORTS")
		m_ExcludeFolderList.Add("USER")
		m_ExcludeFolderList.Add("WEBMAIL")
		m_ExcludeFolderList.Add("ADMIN")
		m_ExcludeFolderList.Add("SCRIPTS")
           ServerExportManager.m_objExportLog.AddToLog(2466, True, Nothing, domainName, Nothing)

       End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Returns true if the folder is present in Exclude folder list.
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Function isPresentInExcludeFolderList(ByVal dirName As String) As Boolean
           ServerExportManager.m_objExportLog.AddToLog(2468, True, Nothing, m_DomainName, Nothing)
           ' ArrayList.Contains uses plain equality, so a directory named "_vti_bin" is uppercased
           ' to "_VTI_BIN" and matches.
           If m_ExcludeFolderList.Contains(dirName.ToUpper) = True Then
               ServerExportManager.m_objExportLog.AddToLog(2470, True, Nothing, Nothing, Nothing)
               Return True
           Else
               ServerExportManager.m_objExportLog.AddToLog(2470, True, Nothing, m_DomainName, Nothing)
               Return False
           End If
       End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Populates the VD List data.
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Function GetVDListData() As ArrayList
           ServerExportManager.m_objExportLog.AddToLog(2472, True, Nothing, m_DomainName, Nothing)
           Dim vdListData As New ArrayList
           Dim i As Integer
           ' Depends on the constructor's trim, so every element here is a real folder.
           For i = 0 To m_VirtualFolderList.Length - 1
               vdListData.Add(m_VirtualFolderList(i).GetFolderData())
           Next i
           ServerExportManager.m_objExportLog.AddToLog(2474, True, Nothing, m_DomainName, Nothing)
           Return vdListData
       End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Write the Virtual directory data for the siteConfiguration.
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Function WriteVDListData()
           ServerExportManager.m_objExportLog.AddToLog(2476, True, Nothing, m_DomainName, Nothing)
           ' Each element is a Hashtable with the keys ParentPath, Name and HomeDir.
           WriteClassDataToXMLFile(GetVDListData())
           ServerExportManager.m_objExportLog.AddToLog(2478, True, Nothing, m_DomainName, Nothing)

       End Function
End Class
