' Updates the status log after an import so that each reseller, site and user row shows whether
' that entity now exists according to EPW40DataReader. FillStatusLog is the entry point: it
' creates the reader, fetches the three name lists from the status log, and passes each one to a
' per-kind method. That method issues one UPDATE per name through AddToStatus. The ResellerOrSite
' column tells the kinds apart: 0 for resellers, 1 for sites, 2 for users.
Imports WindowsUtilityLib
Imports System.Text

Public Class ImportStatusHelper

    Private Const applianceFolderRelativePath As String = "\Appliance"
    Private Const resellerFolderRelativePath As String = "\Resellers"
    Private Const siteFolderRelativePath As String = "\Sites"
    Private Const databaseFileRelativePath As String = "\Database\MigrationLog.mdb"

    Private Const FOLDERRESELLERMIGRATIONXMLs As String = "Reseller Migration XMLs"
    Private Const FOLDERSITEMIGRATIONXMLs As String = "Site Migration XMLs"

    Private m_applicationPath As String
    Private m_rootFolderForImport As String
    Private objEPW40Helper As EPW40DataReader

    Sub New(ByVal applicationPath As String, ByVal strRootFolderPathForImport As String)
        m_applicationPath = applicationPath
        m_rootFolderForImport = strRootFolderPathForImport
    End Sub

    ''' <summary>
    ''' Each reseller is set to Status 1 if it exists and 0 otherwise; rows whose Status is 3 are
    ''' left untouched by the WHERE clause.
    ''' </summary>
    Private Function PopulateResellerInsertStatements(ByRef objStatusLog As StatusLogManager, ByRef resellerList() As String, ByRef strSQL As StringBuilder)

        For Each reseller As String In resellerList
            If objEPW40Helper.ifResellerExists(reseller) Then
                ' Single quotes are doubled so that a name like "Bob's Shop" becomes 'Bob''s Shop'
                ' inside the SQL literal.
                objStatusLog.AddToStatus("UPDATE Status Set Status=1 WHERE ResellerOrSite=0 AND Status <> 3 AND ResellerOrSiteName='" + reseller.Replace("'", "''") + "' ")
            Else
                objStatusLog.AddToStatus("UPDATE Status Set Status=0 WHERE ResellerOrSite=0 AND Status <> 3 AND ResellerOrSiteName='" + reseller.Replace("'", "''") + "' ")
            End If
        Next
    End Function

    Public Sub FillStatusLog(ByVal objStatusLog As StatusLogManager)
        ' The reader is created here, so the Populate methods depend on being reached through
        ' FillStatusLog; otherwise objEPW40Helper would be Nothing.
        objEPW40Helper = New EPW40DataReader
        Dim strSQL As New StringBuilder

        Dim allResellerList As String() = objStatusLog.GetListOfResellersOrSites(LogManager.StatusFor.Reseller)
        ' A list that is Nothing is skipped; an empty array simply runs the loop zero times.
        If False = IsNothing(allResellerList) Then
            PopulateResellerInsertStatements(objStatusLog, allResellerList, strSQL)
        End If

        Dim allSiteList As String() = objStatusLog.GetListOfResellersOrSites(LogManager.StatusFor.Site)
        If False = IsNothing(allSiteList) Then
            PopulateSiteInsertStatements(objStatusLog, allSiteList, strSQL)
        End If

        Dim allUserList As String() = objStatusLog.GetListOfResellersOrSites(LogManager.StatusFor.User)
        If False = IsNothing(allUserList) Then
            PopulateUserInsertStatements(objStatusLog, allUserList, strSQL)
        End If
    End Sub

    ''' <summary>
    ''' Same rule as for resellers, applied to rows with ResellerOrSite=2 using the user existence
    ''' check.
    ''' </summary>
    Private Sub PopulateUserInsertStatements(ByRef objStatusLog As StatusLogManager, ByRef UserList() As String, ByRef strSQL As StringBuilder)
        For Each user As String In UserList
            If objEPW40Helper.ifUserExists(user) Then
                objStatusLog.AddToStatus("UPDATE Status Set Status=1 WHERE ResellerOrSite=2 AND Status <> 3 AND ResellerOrSiteName='" + user.Replace("'", "''") + "' ")
            Else
                objStatusLog.AddToStatus("UPDATE Status Set Status=0 WHERE ResellerOrSite=2 AND Status <> 3 AND ResellerOrSiteName='" + user.Replace("'", "''") + "' ")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same rule as for resellers, applied to rows with ResellerOrSite=1 using the site existence
    ''' check.
    ''' </summary>
    Private Sub PopulateSiteInsertStatements(ByRef objStatusLog As StatusLogManager, ByRef siteList() As String, ByRef strSQL As StringBuilder)
        For Each site As String In siteList
            If objEPW40Helper.ifSiteExists(site) Then
                objStatusLog.AddToStatus("UPDATE Status Set Status=1 WHERE ResellerOrSite=1 AND Status <> 3 AND ResellerOrSiteName='" + site.Replace("'", "''") + "' ")
            Else
                objStatusLog.AddToStatus("UPDATE Status Set Status=0 WHERE ResellerOrSite=1 AND Status <> 3 AND ResellerOrSiteName='" + site.Replace("'", "''") + "' ")
            End If
        Next
    End Sub

End Class
