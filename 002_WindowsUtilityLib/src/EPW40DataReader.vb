Imports System.Text

''' <summary>
''' Reads the target Minonex Pro 10.2 appliance for the import, and encodes the site admin
''' password that the export writes into a site's info.xml.
''' </summary>
Public Class EPW40DataReader

    ''' <summary>
    ''' The password as Base64 of its UTF-8 bytes: reversible, and safe inside XML.
    ''' </summary>
    Public Shared Function SimpleEncrypt(ByVal plainText As String) As String
        Return Convert.ToBase64String(Encoding.UTF8.GetBytes(plainText))
    End Function

    ' The appliance's key; its sites, resellers and users are subkeys named after them.
    Private Const APPLIANCEKEYPATH As String = "SOFTWARE\Minonex\WEBppliance"
    Private Const SHAREDPOOLID As Integer = 1

    ''' <summary>
    ''' True when the VERSION file in the appliance's FullVirtualHostingPath starts with 10.2. A
    ''' machine without the appliance (no key, no file) answers False.
    ''' </summary>
    Public Function IsMinonexProVersion4X() As Boolean
        Try
            Dim versionFile As String = New RegistryHelper().GetKeyValue(APPLIANCEKEYPATH, "FullVirtualHostingPath") & "VERSION"
            Return FileManager.GetLinesInFile(versionFile)(0).Trim().StartsWith("10.2")
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The folder holding the appliance's Domains folder, ending in a backslash.
    ''' </summary>
    Public Function GetEPW40SiteDataPath() As String
        Dim dataPath As String = New RegistryHelper().GetKeyValue(APPLIANCEKEYPATH, "FullDataDomainPath")
        If Not dataPath.EndsWith("\") Then dataPath = dataPath & "\"
        Return dataPath
    End Function

    ''' <summary>
    ''' The folder of the appliance's command-line tools (ImportObj.exe, AddObj.exe,
    ''' updateobj.exe): bin in its FullVirtualHostingPath, with no backslash at the end.
    ''' </summary>
    Public Shared Function GetEPW40CLIPath() As String
        Return New RegistryHelper().GetKeyValue(APPLIANCEKEYPATH, "FullVirtualHostingPath") & "bin"
    End Function

    Public Function ifSiteExists(ByVal domainName As String) As Boolean
        Return IsKeyPresent(APPLIANCEKEYPATH & "\domains\" & domainName)
    End Function

    Public Function ifResellerExists(ByVal resellerDomainName As String) As Boolean
        Return IsKeyPresent(APPLIANCEKEYPATH & "\Reseller Manager\resellers\" & resellerDomainName)
    End Function

    ''' <summary>
    ''' userLogin is the user's login, user@siteShortName.
    ''' </summary>
    Public Function ifUserExists(ByVal userLogin As String) As Boolean
        Return IsKeyPresent(APPLIANCEKEYPATH & "\users\" & userLogin)
    End Function

    ''' <summary>
    ''' The reseller's own pool (its poolid value). A reseller with none, or not yet on the
    ''' appliance, has its sites in the appliance's shared pool.
    ''' </summary>
    Public Function GetPoolId(ByVal resellerDomainName As String) As Integer
        Try
            Dim poolId As String = New RegistryHelper().GetKeyValue(APPLIANCEKEYPATH & "\Reseller Manager\resellers\" & resellerDomainName, "poolid")
            If Not IsNothing(poolId) Then Return CInt(poolId)
        Catch ex As RegistryHelperExceptions.RegistryKeyNotFound
        End Try
        Return SHAREDPOOLID
    End Function

    Private Function IsKeyPresent(ByVal keyPath As String) As Boolean
        Try
            Call New RegistryHelper().SetRegistryKeyObject(keyPath)
        Catch ex As RegistryHelperExceptions.RegistryKeyNotFound
            Return False
        End Try
        Return True
    End Function

End Class
