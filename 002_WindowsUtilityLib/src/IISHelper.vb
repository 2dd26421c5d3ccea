Imports System.DirectoryServices

Public Class IISHelper

    ''' <summary>
    ''' Bound once in the constructor to m_DirectoryPath; every later property read on the site goes
    ''' through this entry.
    ''' </summary>
    Private m_WebServer As DirectoryEntry
    Private m_IISServiceName As String
    Private m_serverName As String
    Private m_webSiteId As String
    Private m_webSiteName As String
    Private m_IISServiceType As String
    Private m_DirectoryPath As String
    Private Const IISWEBSERVICEREGPATH As String = "SYSTEM\CurrentControlSet\Services\W3SVC\Parameters"
    Private Const IISVERSION As Integer = 6
    ''' <summary>
    ''' Raw AccessFlags values that GetScriptingPermissions maps to the codes NONE, SCRIPTS and
    ''' SCRIPTSANDEXEC below.
    ''' </summary>
    Private Const ACCESSFLAG_NONE As Integer = 1
    Private Const ACCESSFLAG_SCRIPTS As Integer = 513
    Private Const ACCESSFLAG_SCRIPTSANDEXEC As Integer = 517
    Private Const NONE As Integer = 0
    Private Const SCRIPTS As Integer = 1
    Private Const SCRIPTSANDEXEC As Integer = 2

    Public Enum IISSERVICES As Integer
        WEB = 0
        FTP = 1
        ''' <summary>
        ''' W3SVC, WWW_DATA and HTTP share WEB's value 0, so every Select Case on this enum treats
        ''' them exactly like WEB.
        ''' </summary>
        W3SVC = WEB
        WWW_DATA = WEB
        HTTP = WEB
    End Enum

    Public Sub New(ByVal serverName As String, ByVal webSite As String)
        Me.New(serverName, webSite, False, IISSERVICES.WEB)
    End Sub

    Public Sub New(ByVal serverName As String, ByVal webSite As String, ByVal isRootDirectory As Boolean, ByVal IISService As IISHelper.IISSERVICES)
        ' Order matters. The service type and name, then the server and site names, must be set
        ' before GetSiteIDFromName reads them, and the site id must be set before
        ' SetDirectoryEntryPath builds the path the entry binds to.
        SetIISServiceType(IISService)
        SetIISServiceName(IISService)
        Me.m_serverName = serverName
        Me.m_webSiteName = webSite
        Me.m_webSiteId = GetSiteIDFromName()
        SetDirectoryEntryPath(isRootDirectory)
        Me.m_WebServer = New DirectoryEntry(Me.m_DirectoryPath)
    End Sub

    Public Function GetLoggingType() As String

        Dim dirEntry As DirectoryEntry
        Dim logModuleEnum As DirectoryEntry

        Try
            logModuleEnum = New DirectoryEntry("IIS://" + m_serverName + "/Logging")
            For Each moduleLogDir As DirectoryEntry In logModuleEnum.Children
                If (moduleLogDir.SchemaClassName = "IIsLogModule") Then
                    dirEntry = New DirectoryEntry("IIS://" + m_serverName + "/Logging/" + moduleLogDir.Name)
                    ' A log module matches when its LogModuleId equals the site's LogPluginClsId,
                    ' and the first match's name is returned. If none matches, the function ends
                    ' without a Return and yields Nothing.
                    If (dirEntry.Properties("LogModuleId").Value = m_WebServer.Properties("LogPluginClsId").Value) Then
                        Return moduleLogDir.Name
                    End If
                    dirEntry = Nothing
                End If
            Next
        Finally
            logModuleEnum = Nothing
            dirEntry = Nothing
        End Try
    End Function

    Public Function GetFTPPort() As Long
        Dim arrInfo(2) As String
        Dim strServerBindings As String
        strServerBindings = m_WebServer.Properties("ServerBindings").Value.ToString
        ' ServerBindings is split on colons and the second field is taken as the port; for example
        ' :21: splits into empty, 21, empty and returns 21.
        arrInfo = strServerBindings.Split(CChar(":"))
        Return CLng(arrInfo(1))
    End Function

    Public Function GetNumberOfHits() As Integer
        Return CInt(m_WebServer.Properties("ServerSize").Value)
    End Function

    Public Function GetScriptingPermissions() As Integer
        Dim iFlags As Object
        Dim permissionType As Integer
        Dim Root As DirectoryEntry

        ' Binds the Root child under the stored path, which already ends in /Root unless the
        ' object was built with isRootDirectory True; the entry read therefore depends on that
        ' choice.
        Root = New DirectoryEntry(m_DirectoryPath + "/Root")
        iFlags = Root.Properties("AccessFlags").Value
        ' iFlags is an Object compared late-bound with the constants. Any unlisted value leaves
        ' permissionType at its default 0, the same code as NONE.
        Select Case iFlags
            Case ACCESSFLAG_NONE
                permissionType = NONE
            Case ACCESSFLAG_SCRIPTS
                permissionType = SCRIPTS
            Case ACCESSFLAG_SCRIPTSANDEXEC
                permissionType = SCRIPTSANDEXEC
        End Select
        Return permissionType
    End Function

    Public Function GetIsLogEnabled() As Boolean
        ' CBool turns any nonzero LogType into True and zero into False.
        Return CBool(m_WebServer.Properties("LogType").Value)
    End Function


    Private Sub SetIISServiceName(ByVal IISService As IISSERVICES)
        Select Case IISService
            Case IISSERVICES.WEB
                m_IISServiceName = "W3SVC"
            Case IISSERVICES.FTP
                m_IISServiceName = "MSFTPSVC"
        End Select
    End Sub

    Private Sub SetDirectoryEntryPath(ByVal isRootDirectory As Boolean)
        Me.m_DirectoryPath = "IIS://" & m_serverName & "/" & Me.m_IISServiceName & "/" & m_webSiteId
        If Not isRootDirectory Then Me.m_DirectoryPath = Me.m_DirectoryPath + "/Root"
    End Sub

    Private Sub SetIISServiceType(ByVal webServiceName As IISSERVICES)
        Select Case webServiceName
            Case IISSERVICES.WEB
                Me.m_IISServiceType = "Web"
            Case IISSERVICES.FTP
                Me.m_IISServiceType = "Ftp"
        End Select
    End Sub

    Public Function GetListOfALLVirtualDirectoriesPresentInSite() As ArrayList
        Dim ALL_VirtualDirectoryList As New ArrayList
        Try
            GetListOfVirtualDirectories(m_WebServer, ALL_VirtualDirectoryList)
            'return the list of virtual dir. present in the site.
            Return ALL_VirtualDirectoryList
        Finally
            ' The return value is taken before this Finally runs, so clearing the local does not
            ' empty the caller's list.
            ALL_VirtualDirectoryList = Nothing
        End Try
    End Function

    Public Function GetListOfVirtualDirectories(ByVal webServer As System.DirectoryServices.DirectoryEntry, ByRef arr_VirtualDirectoryList As ArrayList)
        Dim childDirEntry As DirectoryServices.DirectoryEntry
        'get all nested virtual directory with in all existing virtual directory starting from root directory.
        For Each childDirEntry In webServer.Children
            ' The wanted class name comes from the service type, for example IIsWebVirtualDir for
            ' WEB. Every child is recursed into whether or not it matched, so the list fills
            ' depth-first and includes virtual directories nested under plain ones.
            If childDirEntry.SchemaClassName = "IIs" + Me.m_IISServiceType + "VirtualDir" Then
                arr_VirtualDirectoryList.Add(childDirEntry)
            End If
            GetListOfVirtualDirectories(childDirEntry, arr_VirtualDirectoryList)
        Next
    End Function

    Public Function GetSiteIDFromName() As String
        Dim childDirEntry_M As DirectoryEntry
        Dim webServer As DirectoryEntry
        Try
            webServer = New DirectoryEntry("IIS://" & Me.m_serverName & "/" & Me.m_IISServiceName)
            For Each childDirEntry As DirectoryServices.DirectoryEntry In webServer.Children
                ' The schema class and ServerComment are both compared upper-cased, so the site
                ' name match ignores case. The first matching server's entry name becomes the site
                ' id, and Nothing is returned when no site matches.
                If UCase(childDirEntry.SchemaClassName) = UCase("IIS" & Me.m_IISServiceType & "Server") Then
                    childDirEntry_M = New DirectoryEntry("IIS://" & Me.m_serverName & "/" & Me.m_IISServiceName & "/" & childDirEntry.Name)
                    If (UCase(childDirEntry_M.Properties("ServerComment").Value) = UCase(Me.m_webSiteName)) Then
                        Return childDirEntry.Name
                    End If
                    childDirEntry_M = Nothing
                End If
            Next
            Return Nothing
        Finally
            webServer = Nothing
            childDirEntry_M = Nothing
        End Try
    End Function

    Public Function GetCustomErrorFileList() As ArrayList
        Dim arr_CustomErrorList As New ArrayList
        Dim childDirEntry As DirectoryServices.DirectoryEntry
        Dim childDirEntry_M As DirectoryEntry
        Dim webServer As DirectoryEntry = New DirectoryEntry("IIS://" & m_serverName & "/" & m_IISServiceName)
        For Each childDirEntry In webServer.Children
            If UCase(childDirEntry.SchemaClassName) = UCase("IISWebServer") Then
                childDirEntry_M = New DirectoryEntry("IIS://" & Me.m_serverName & "/" & Me.m_IISServiceName & "/" & childDirEntry.Name)
                ' Unlike GetSiteIDFromName, this method fixes the class name to IISWebServer and
                ' compares ServerComment with = without upper-casing. The first matching site ends
                ' the search through Exit For, and the list stays empty when none matches.
                If (childDirEntry_M.Properties("ServerComment").Value = Me.m_webSiteName) Then
                    Dim Root As New DirectoryEntry("IIS://" & m_serverName & "/" & m_IISServiceName & "/" & childDirEntry.Name & "/Root")
                    For i As Long = 0 To Root.Properties("HttpErrors").Count - 1
                        Dim strCustomErrorRecord As String = Root.Properties("HttpErrors")(CInt(i)).ToString
                        ' Each HttpErrors record keeps only the text after its last comma, so
                        ' 404,*,FILE,err.htm yields err.htm. A record with no comma is kept whole,
                        ' because LastIndexOf returns -1.
                        Dim strCustomErrorFileName As String = strCustomErrorRecord.Substring(strCustomErrorRecord.LastIndexOf(",") + 1)
                        arr_CustomErrorList.Add(strCustomErrorFileName)
                    Next
                    Exit For
                End If
                childDirEntry_M = Nothing
            End If
        Next
        Return arr_CustomErrorList
    End Function

    Public Shared Function IsIIS60Version() As Boolean
        'Registry Path: SYSTEM\CurrentControlSet\Services\W3SVC\Parameters
        'String value name : MajorVersion
        'if MajorVersion = 6 then true else false
        Dim registryHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        Try
            ' The registry value is converted with CDbl and compared to 6, so 6 gives True and 7
            ' gives False. The helper is disposed even when the read or the conversion throws.
            If CDbl(registryHelper.GetKeyValue(IISWEBSERVICEREGPATH, "MajorVersion")) = IISVERSION Then
                Return True
            Else
                Return False
            End If
        Finally
            registryHelper.Dispose()
        End Try
    End Function

    Public Function GetSSLPort() As String
        Dim childDirEntry As DirectoryServices.DirectoryEntry
        Dim childDirEntry_M As DirectoryEntry
        Dim webServer As DirectoryEntry = New DirectoryEntry("IIS://" & Me.m_serverName & "/" & Me.m_IISServiceName)
        For Each childDirEntry In webServer.Children
            If UCase(childDirEntry.SchemaClassName) = UCase("IISWebServer") Then
                childDirEntry_M = New DirectoryEntry("IIS://" & Me.m_serverName & "/" & Me.m_IISServiceName & "/" & childDirEntry.Name)
                ' Returns the first matching site's SecureBindings as text, or Nothing after the
                ' loop when no site's ServerComment equals the name.
                If (childDirEntry_M.Properties("ServerComment").Value = Me.m_webSiteName) Then
                    'get sslport
                    Return CStr(childDirEntry_M.Properties("SecureBindings").Value)
                End If
            End If
            childDirEntry_M = Nothing
        Next
        Return Nothing
    End Function

    Public Function GetSSLAccessFlagsProperty() As Integer
        ' Reads AccessSSLFlags, as an Integer, from the same Root child that
        ' SetSSLAccessFlagsProperty writes.
        Dim Root As DirectoryEntry = New DirectoryEntry(Me.m_DirectoryPath + "/Root")
        Return CInt(Root.Properties("AccessSSLFlags").Value)
    End Function

    Public Sub SetSSLAccessFlagsProperty(ByVal value As Integer)
        Dim Root As DirectoryEntry = New DirectoryEntry(Me.m_DirectoryPath + "/Root")
        Root.Properties("AccessSSLFlags").Value = value
        ' CommitChanges writes the new value to the metabase, and RefreshCache then reloads the
        ' entry's cached properties.
        Root.CommitChanges()
        Root.RefreshCache()
    End Sub

    Public Sub SetSSLPort(ByVal value As String)
        Dim childDirEntry As DirectoryServices.DirectoryEntry
        Dim childDirEntry_M As DirectoryEntry
        Dim webServer As DirectoryEntry = New DirectoryEntry("IIS://" & m_serverName & "/" & m_IISServiceName)
        For Each childDirEntry In webServer.Children
            If UCase(childDirEntry.SchemaClassName) = UCase("IISWebServer") Then
                childDirEntry_M = New DirectoryEntry("IIS://" & Me.m_serverName & "/" & Me.m_IISServiceName & "/" & childDirEntry.Name)
                If (childDirEntry_M.Properties("ServerComment").Value = Me.m_webSiteName) Then
                    ' Only the first site whose ServerComment equals the name is changed, and
                    ' nothing happens when none matches.
                    childDirEntry_M.Properties("SecureBindings").Value = value
                    childDirEntry_M.CommitChanges()
                    childDirEntry_M.RefreshCache()
                    Exit For
                End If
            End If
            childDirEntry_M = Nothing
        Next
    End Sub

End Class
