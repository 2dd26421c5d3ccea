''' -----------------------------------------------------------------------------
''' <summary>
''' Holds virtual directory information.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class WWWFolderInformation

	''' <summary>
	''' m_domainname has no property. It is used only to locate the site data folder when
	''' shortening the home directory.
	''' </summary>
	Private m_ParentPath, m_Name, m_HomeDir, m_domainname As String


	Public Property ParentPath() As String
		Get
			Return m_ParentPath
		End Get
		Set(ByVal Value As String)
			m_ParentPath = Value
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


	Public Property HomeDir() As String
		Get
			Return m_HomeDir
		End Get
		Set(ByVal Value As String)
			m_HomeDir = Value
		End Set
	End Property

       ''' -----------------------------------------------------------------------------
       ''' <summary>
       ''' Constructor function of WWWFolderInformation.
       ''' </summary>
       ''' -----------------------------------------------------------------------------
       Public Sub New(ByVal parentPath As String, ByVal foldername As String, ByVal homeDir As String, ByVal domainname As String)
           ServerExportManager.m_objExportLog.AddToLog(2480, True, Nothing, Nothing, Nothing)
           ' Must be set before ManipulateHomeDir runs, since that method reads m_domainname.
           m_domainname = domainname
		m_ParentPath = ManipulateParentPath(parentPath)
		m_Name = foldername
           m_HomeDir = ManipulateHomeDir(homeDir)
           ServerExportManager.m_objExportLog.AddToLog(2482, True, Nothing, Nothing, Nothing)
       End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Manipulate parent path to remove the string "/Root" from the Path.
	''' </summary>
	''' -----------------------------------------------------------------------------
       Private Function ManipulateParentPath(ByVal parentPath As String) As String
           ServerExportManager.m_objExportLog.AddToLog(2484, True, Nothing, Nothing, Nothing)
           If (parentPath.EndsWith("/Root")) Then
               parentPath = ""
           Else
               parentPath = parentPath.Substring(parentPath.IndexOf("/Root") + "/Root".Length)
           End If
           ServerExportManager.m_objExportLog.AddToLog(2486, True, Nothing, Nothing, Nothing)
           Return parentPath
       End Function

       ''' -----------------------------------------------------------------------------
       ''' <summary>
       ''' Manipulate homedir to return a string relative to site and not the full path.
       ''' </summary>
       ''' -----------------------------------------------------------------------------
       Private Function ManipulateHomeDir(ByVal homeDir As String)
           ServerExportManager.m_objExportLog.AddToLog(2488, True, Nothing, Nothing, Nothing)
           ' Drops one trailing backslash so the "\ROOT" comparison below can match a path
           ' written with a final separator.
           If homeDir.Substring(homeDir.Length - 1) = "\" Then
               homeDir = homeDir.Substring(0, homeDir.Length - 1)
           End If
           Dim strToBeFetchedFromHomeDir As String = SiteExportManager.GetDataFullPathForSite(m_domainname)

           ' Keeps only the text after the site data folder, in any case as Windows paths are. With
           ' data folder "D:\Data\site", the home dir "D:\Data\site\ROOT\app" becomes "\ROOT\app".
           Dim intIndex As Integer = homeDir.IndexOf(strToBeFetchedFromHomeDir, StringComparison.OrdinalIgnoreCase) + strToBeFetchedFromHomeDir.Length
           homeDir = homeDir.Substring(intIndex)
           ' The site's own root folder maps to "\", "\root" too.
           If String.Equals(homeDir, "\ROOT", StringComparison.OrdinalIgnoreCase) Then
               homeDir = "\"
           End If
           ServerExportManager.m_objExportLog.AddToLog(2490, True, Nothing, Nothing, Nothing)
           Return homeDir
       End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Stores Name, Homedir and virtual path data in a hashtable.
	''' </summary>
	''' -----------------------------------------------------------------------------
       Public Function GetFolderData() As Hashtable
           ServerExportManager.m_objExportLog.AddToLog(2492, True, Nothing, Nothing, Nothing)
           Dim folderData As New Hashtable
           ' These key names are what GetVDListData passes on to WriteClassDataToXMLFile for each
           ' directory.
           folderData.Add("ParentPath", m_ParentPath)
           folderData.Add("Name", m_Name)
           folderData.Add("HomeDir", m_HomeDir)
           ServerExportManager.m_objExportLog.AddToLog(2494, True, Nothing, Nothing, Nothing)
           Return folderData
       End Function
End Class
