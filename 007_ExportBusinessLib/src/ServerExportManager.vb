' Builds an "Export36" folder tree under a working root folder, fills it with appliance data,
' sites and resellers, and then moves it to an optional target folder. The constructor works out
' the file paths and loads a spreadsheet into a DataSet, which the reseller checks and
' login-suffix lookups read later. Export first sums the disk and mailbox quotas of each
' reseller's sites against the reseller's limits and throws if any limit is exceeded. It then
' recreates the tree and runs either a server export or a selected-sites export, copies the mail
' user file, and moves the tree. The shared log and paths are used by every method, so
' m_objExportLog must be assigned before the class is used at all.
Imports System.Collections.Generic
Imports System.Data
Imports WindowsUtilityLib


''' <summary>
''' Each instance is built for one export run: construct it with the run's paths and mode,
''' optionally call the check methods, then call Export.
''' </summary>
Public Class ServerExportManager
#Region " Private Variables "
    ''' <summary>
    ''' Holds the enum number as text (SELECTED_SITES is stored as "1"), and every check in the
    ''' class compares it against EXPORTTYPE values.
    ''' </summary>
    Private m_exportType As String
    ''' <summary>
    ''' Working root folder under which the Export36 tree is built; CopyExportFolderToTarget later
    ''' moves the tree away from here.
    ''' </summary>
    Private m_rootFolderForExport As String
    ''' <summary>
    ''' Site/owner pairs chosen by the user; the default is Nothing, and only the SELECTED_SITES
    ''' code paths loop over it.
    ''' </summary>
    Private m_arrSiteOwnerData() As SiteOwnerData
    ''' <summary>
    ''' Target folder for the finished tree; an empty string means the tree stays under the working
    ''' root.
    ''' </summary>
    Private m_tagetFolderPath As String
    ''' <summary>
    ''' Full path of the appliance logo, built from the registry data root, which
    ''' ExportApplianceLogo copies if the file exists.
    ''' </summary>
    Private m_ApplianceLogoPath As String
    ''' <summary>
    ''' Spreadsheet that FillSitesResellersData loads into m_dsSitesResellerDetails.
    ''' </summary>
    Private m_excelFilePath As String
    ''' <summary>
    ''' Source of MailUserFile.txt; Export reads its Length, so it must be a string, and an empty
    ''' string means no file is copied.
    ''' </summary>
    Private m_MailUserFile As String
    ''' <summary>
    ''' Replaced in the constructor by the spreadsheet contents; later code reads its "ResellerData"
    ''' table by name and its first table by index.
    ''' </summary>
    Private m_dsSitesResellerDetails As New DataSet
#End Region

#Region " Public variables "
    ''' <summary>
    ''' Shared by all instances and by the shared methods; nothing here assigns it, and it is called
    ''' without a null check, so the caller must set it before any member runs. The second argument
    ''' to AddToLog is False only where a problem is reported.
    ''' </summary>
    Public Shared m_objExportLog As LogManager = Nothing
    ''' <summary>
    ''' Shared, but rewritten by every constructor call, so it always reflects the most recently
    ''' built instance's application path.
    ''' </summary>
    Public Shared m_TemplateFolderPath As String
    ''' <summary>
    ''' Rewritten by each constructor call with a new stamped file name under Export36\Password.
    ''' </summary>
    Public Shared m_PasswordFilePathName As String
    ''' <summary>
    ''' Destination of the SSL properties template copied in CreateExportFolderStructure.
    ''' </summary>
    Public Shared m_SSLFilePath As String
    ''' <summary>
    ''' Shared application folder; the template folder, spreadsheet path and ODBC helper all derive
    ''' from it.
    ''' </summary>
    Public Shared m_ApplicationPath As String
#End Region

#Region " Sub Routiness "
#Region "Constants"
    '
    '            GLOBAL CONSTANTS
    '

    Private Const SiteKeyPath As String = "SOFTWARE\Minonex\WEBppliance\domains"
    ''' <summary>
    ''' No leading backslash, so the registry data root must end with one; the fallback "c:\" does.
    ''' </summary>
    Private Const ApplianceLogoRelativePath As String = "webppliance\conf\custom\appliance\logo.gif"
    Private Const ExcelFileRelativePath As String = "\ExcelTemplates\Minonex_Data.xls"
#End Region

#Region "Public Interface Routiness"



    ''' -----------------------------------------------------------------------------
    ''' Procedure:    ServerExportManager.GetSiteDataRootPath
    ''' Description:  Gets path fro site data root.
    ''' Parameters:   None
    ''' Returns:      String
    ''' -----------------------------------------------------------------------------
    Public Shared Function GetSiteDataRootPath() As String

        ' Shared method, yet it still logs through m_objExportLog, so the log must exist even when
        ' no instance has been built.
        m_objExportLog.AddToLog(2756, True, Nothing, Nothing, Nothing)

        Dim objRegistryHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        Dim strPath As String
        m_objExportLog.AddToLog(2758, True, Nothing, Nothing, Nothing)
        ' Reads the value FullDataDomainPath from HKEY_LOCAL_MACHINE; the helper's result may be
        ' Nothing, which the next check covers.
        strPath = objRegistryHelper.GetKeyValue("SOFTWARE\Minonex\WEBppliance", "FullDataDomainPath")
        ' A missing, empty or all-blank value falls back to "c:\", so the logo path becomes "c:\"
        ' followed by ApplianceLogoRelativePath.
        If (IsNothing(strPath) OrElse strPath.Trim = "") Then
            strPath = "c:\"
        End If

        Return strPath

    End Function


    ''' <summary>
    ''' The order of steps matters: m_excelFilePath must be set before FillSitesResellersData reads
    ''' it, and m_ApplicationPath before InitialiseTemplateFolderPath uses it.
    ''' </summary>
    Public Sub New(ByVal MailUserFile As String, ByVal typeOfExport As EXPORTTYPE, ByVal rootFolderForExport As String, ByVal applicationPath As String, _
                   Optional ByVal targetFolderPath As String = "", Optional ByVal arrSiteOwnerData() As SiteOwnerData = Nothing)
        m_objExportLog.AddToLog(2752, True, Nothing, Nothing, Nothing)
        ' CInt turns the enum into its number, which is then stored as text in the String field,
        ' for example SERVER becomes "0".
        m_exportType = CInt(typeOfExport)
        m_rootFolderForExport = rootFolderForExport
        m_tagetFolderPath = targetFolderPath
        m_arrSiteOwnerData = arrSiteOwnerData
        m_MailUserFile = MailUserFile
        ' Adds a stamp from Utility.GetDateTimeStamp to the file name, so runs made at different
        ' moments name different password files.
        m_PasswordFilePathName = rootFolderForExport & "\Export36\Password\Password" & Utility.GetDateTimeStamp() & ".txt"
        ' Only a path here; the file itself is copied into the Command folder after
        ' CreateExportFolderStructure creates that folder.
        m_SSLFilePath = rootFolderForExport & "\Export36\Command\SSLProperties.xml"
        ' Reads the registry on every construction; when no data root is set, the logo path falls
        ' back to a location under "c:\".
        m_ApplianceLogoPath = GetSiteDataRootPath() & ApplianceLogoRelativePath
        m_ApplicationPath = applicationPath
        ' The relative path starts with a backslash, so applicationPath must not end with one.
        ' Example: "C:\App" gives "C:\App\ExcelTemplates\Minonex_Data.xls".
        m_excelFilePath = m_ApplicationPath + ExcelFileRelativePath
        ' Runs after the Excel path is known and replaces the empty DataSet made by the field
        ' initializer.
        FillSitesResellersData()

        ' Sets the shared template folder that CreateExportFolderStructure needs in order to copy
        ' SSLProperties.xml.
        InitialiseTemplateFolderPath()

        m_objExportLog.AddToLog(2754, True, Nothing, Nothing, Nothing)
    End Sub

    Private Sub InitialiseTemplateFolderPath()
        m_objExportLog.AddToLog(2760, True, Nothing, Nothing, Nothing)

        ' An application path of "C:\App" gives "C:\App\XMLTemplates".
        m_TemplateFolderPath = String.Format("{0}\XMLTemplates", m_ApplicationPath)

        m_objExportLog.AddToLog(2762, True, Nothing, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Export Temp and Target Folder Same 
    ''' </summary>
    Public Function IsExportTempandTargetFolderSame() As Boolean
        m_objExportLog.AddToLog(2764, True, Nothing, Nothing, Nothing)

        ' Compares after ToUpper, so case is ignored, but the paths are not normalised: "C:\Temp\"
        ' and "C:\Temp" count as different. An empty target always gives False.
        If m_tagetFolderPath <> "" AndAlso m_rootFolderForExport.ToUpper() = m_tagetFolderPath.ToUpper() Then
            m_objExportLog.AddToLog(2766, True, Nothing, Nothing, Nothing)
            Return True
        End If
        m_objExportLog.AddToLog(2766, True, Nothing, Nothing, Nothing)
        Return False
    End Function


    ''' <summary>
    ''' Checks if Export36 folder is present in Target Folder
    ''' </summary>
    Public Function IsExport36FolderPresentInTargetFolder() As Boolean
        m_objExportLog.AddToLog(2768, True, Nothing, Nothing, Nothing)

        ' Lets a caller warn before an earlier export in the target is overwritten; an empty
        ' target gives False.
        If m_tagetFolderPath <> "" AndAlso FolderManager.IsFolderPresent(m_tagetFolderPath & "\Export36") Then
            m_objExportLog.AddToLog(2770, True, Nothing, Nothing, Nothing)
            Return True
        End If
        m_objExportLog.AddToLog(2769, True, Nothing, Nothing, Nothing)
        Return False
    End Function


    ''' <summary>
    ''' Checks if Export36 folder is present in Temp Folder
    ''' </summary>
    Public Function IsExport36FolderPresentInTempFolder() As Boolean
        m_objExportLog.AddToLog(2770, True, Nothing, Nothing, Nothing)

        ' Checks only the working root, whatever the target folder is.
        If FolderManager.IsFolderPresent(m_rootFolderForExport & "\Export36") Then
            m_objExportLog.AddToLog(2772, True, Nothing, Nothing, Nothing)
            Return True
        End If
        m_objExportLog.AddToLog(2772, True, Nothing, Nothing, Nothing)
        Return False
    End Function

    ''' <summary>
    ''' Delete Export36 folder present in Temp folder 
    ''' </summary>
    Public Sub DeleteExport36Folder()
        m_objExportLog.AddToLog(2774, True, Nothing, Nothing, Nothing)

        ' Clears the working copy first; the target copy is handled next and only when a target is
        ' set.
        If FolderManager.IsFolderPresent(m_rootFolderForExport & "\Export36") Then
            FolderManager.DeleteFolder(m_rootFolderForExport & "\Export36")
        End If

        ' An empty target names no folder.
        If m_tagetFolderPath <> "" AndAlso FolderManager.IsFolderPresent(m_tagetFolderPath & "\Export36") Then
            FolderManager.DeleteFolder(m_tagetFolderPath & "\Export36")
        End If
        m_objExportLog.AddToLog(2776, True, Nothing, Nothing, Nothing)
    End Sub

    ''' This function checks if for each reseller quotas and login suffix are specified in excel
    ''' if yes, it returns null
    ''' else it returns the reseller name for which this information is not specified.
    Public Function CheckIfResellerInformationFilledInExcel() As String

        ' Turns the error text from GetResellerListWithNoDomainName into Nothing when there is
        ' nothing to report, so callers test the result for Nothing.
        m_objExportLog.AddToLog(2778, True, Nothing, Nothing, Nothing)

        Dim strResult As String

        strResult = GetResellerListWithNoDomainName()
        ' In VB, = treats Nothing as equal to "", so an unassigned result (no resellers to check)
        ' and an empty message both become Nothing.
        If (strResult = "") Then
            strResult = Nothing
        End If

        m_objExportLog.AddToLog(2780, True, Nothing, Nothing, Nothing)
        Return strResult
    End Function

    ''' <summary>
    ''' Export 
    ''' </summary>
    Public Function Export()
        ' Steps run in a fixed order: quota check, fresh folder tree, mode-specific export, mail
        ' user file, then moving the tree to the target.
        m_objExportLog.AddToLog(2000, True, Nothing, Nothing, Nothing)

        ' Runs before any folder is touched, so a failed check leaves an existing Export36 tree as
        ' it was; the details were already logged per reseller by the check.
        If CheckForResellerQuotasIfExceed() = True Then
            Throw New Exception("Reseller(s) exceeded quota limit(s)")
        End If
        ' Deletes any earlier Export36 under the working root and rebuilds the base folders.
        CreateExportFolderStructure()

        If m_exportType = EXPORTTYPE.SERVER Then
            ' Server mode needs the Appliance tree, including Logo and ODBC, before ExportServer
            ' writes into it. Selected-sites mode creates the tree only when an admin site is
            ' chosen.
            CreateApplianceFolderStructure()
            ExportServer()
        Else
            ExportSelectedSites()
        End If
        'Copy Mailuser.txt file 
        If FileManager.IsFilePresent(m_rootFolderForExport + "\Export36\" + "MailUserFile.txt") Then
            FileManager.DeleteFile(m_rootFolderForExport + "\Export36\" + "MailUserFile.txt")
        End If

        ' An empty path skips the copy; the file always ends up under the fixed name
        ' MailUserFile.txt.
        If m_MailUserFile.Length > 0 Then
            FileManager.CopyFile(m_MailUserFile, m_rootFolderForExport + "\Export36\" + "MailUserFile.txt")
        End If

        ' Runs last so the target receives a complete tree, and only when every step above
        ' finished without throwing.
        CopyExportFolderToTarget()

    End Function

#End Region

#Region "Internal Procecures"
    ''------------------------------------------------------------------------------------------
    ''Procedure Namee::        ExportApplianceODBCInfo
    ''Arguments passed::      Void
    ''Return value::          Void
    ''Description::           To Export appliance ODBCsettings
    ''------------------------------------------------------------------------------------------


    Private Sub ExportApplianceODBCInfo()

        m_objExportLog.AddToLog(2786, True, Nothing, Nothing, Nothing)
        ' The helper gets the Export36 root and the application path; the Appliance\ODBC folder
        ' was created earlier by CreateApplianceFolderStructure in server mode.
        Dim objAplianceODBCExportHelper As New ApplianceODBCExportHelper(m_rootFolderForExport & "\Export36", m_ApplicationPath)
        objAplianceODBCExportHelper.ExportApplianceDSNs()
        objAplianceODBCExportHelper = Nothing
        m_objExportLog.AddToLog(2788, True, Nothing, Nothing, Nothing)


    End Sub
    ''Used to check for max users, no of domains, and disk space quota of Resellers
    ''returns False if the check conditions are passed, else an error message is written to the log
    Private Function CheckForResellerQuotasIfExceed() As Boolean

        ' For each reseller, gets its limits and site list, sums DiskQuota and MaxUsers over its
        ' sites with updateHash, and compares each sum with the reseller limit, where -1 means
        ' unlimited. It does not stop at the first problem: every one is logged under error number
        ' 4344, and the function returns True if any was found.
        Dim IsQuotaExceeded As Boolean = False
        Dim i As Integer
        Dim resellername As String
        Dim siteUserlimit As Hashtable
        Dim sitename As String
        Dim strHashKey As String = ""
        Dim strMessage As String
        Dim objReseller As ResellerExportManager

        Dim SiteDirectoryPath As String
        Dim WebHostingDatalist() As DictionaryEntry
        Dim finalQuotaValues As New Hashtable
        Dim objSite As SiteExportManager
        Dim objWebHostingData As WebHostingData
        Dim quotakey As String
        Dim quotas As String
        Dim R_quota As String
        Dim siteArray() As String

        Dim maxuser As Integer

        ' Sites folder in the export tree, handed to the site helpers below.
        SiteDirectoryPath = m_rootFolderForExport & "\Export36\Appliance\Sites"

        If (Me.m_exportType = EXPORTTYPE.SERVER) Then
            ' Server mode checks every reseller known to ResellerExportManager.
            For Each resellername In ResellerExportManager.GetListOfResellers
                objReseller = New ResellerExportManager(resellername, m_rootFolderForExport & "\Export36\Resellers", m_dsSitesResellerDetails)
                ' siteArray is passed to GetResellerquotas, and the loop below reads it afterwards
                ' as this reseller's site list.
                siteUserlimit = objReseller.GetResellerquotas(siteArray)
                ' Copies the MailBoxes limit under the key MaxUsers so that it matches the
                ' MaxUsers totals summed from site hosting data. Example: a MailBoxes limit of 50
                ' against sites with 20 and 40 users gives a total of 60, which counts as
                ' exceeded.
                siteUserlimit.Add("MaxUsers", siteUserlimit("MailBoxes"))
                maxuser = CInt(siteUserlimit("IpBased")) + CInt(siteUserlimit("NameBased"))
                ' A reseller without sites is skipped completely, including the clean-up at the
                ' end of this block.
                If Not (siteArray Is Nothing) Then
                    For Each sitename In siteArray
                        objSite = New SiteExportManager(sitename, GetSiteLoginSuffix(sitename), SiteDirectoryPath, resellername)
                        objWebHostingData = New WebHostingData(sitename, SiteDirectoryPath & sitename)
                        WebHostingDatalist = objWebHostingData.GetWebHostingData()
                        ''size sites are set to 'Unlimited' then all the reseller quotas are set to 'Unlimited' 
                        Call updateHash(finalQuotaValues, WebHostingDatalist)
                        ' Checked after each site is merged, so the message names the site whose
                        ' merge left DiskQuota at -1 (unlimited), which a limited reseller cannot
                        ' hold.
                        If finalQuotaValues("DiskQuota") = -1 Then
                            IsQuotaExceeded = True
                            strMessage = "Disk Space quota to sites. The site " & sitename & " has Disk space quota set to unlimited. Update site quota to make it less than or equal to " & siteUserlimit("DiskQuota")
                            m_objExportLog.AddToLog(4344, False, Nothing, strMessage, resellername)
                        End If
                    Next

                    ' Only keys present both in the totals and in the limits are compared, and a
                    ' limit of -1 is never exceeded. Example: a DiskQuota limit of 1000 against a
                    ' total of 1200 logs a request to raise the quota to at least 1200.
                    For Each quotakey In finalQuotaValues.Keys
                        If siteUserlimit.ContainsKey(quotakey) Then
                            If (CInt(siteUserlimit(quotakey)) <> -1 AndAlso CInt(siteUserlimit(quotakey)) < CInt(finalQuotaValues(quotakey))) Then
                                IsQuotaExceeded = True
                                strHashKey = resellername
                                ' updateHash only stores DiskQuota and MaxUsers, so these two
                                ' labels cover every key that can reach this point.
                                If quotakey = "DiskQuota" Then
                                    R_quota = "Disk Space"
                                End If
                                If quotakey = "MaxUsers" Then
                                    R_quota = "Mailboxes"
                                End If

                                strMessage = R_quota & " quota to sites. " & "Update the quota value to make it greater than or equal to " & finalQuotaValues(quotakey) & " before proceeding with export operation."

                                m_objExportLog.AddToLog(4344, False, Nothing, strMessage, strHashKey)
                            End If


                        End If

                    Next

                    ' Resets the per-reseller state so totals and limits do not carry over to the
                    ' next reseller.
                    siteUserlimit.Clear()
                    Array.Clear(WebHostingDatalist, 0, WebHostingDatalist.Length)
                    finalQuotaValues.Clear()
                End If
            Next

        Else
            ' Selected-sites mode runs one full check for each selected entry not owned by
            ' "@ApplianceAdmin@", so an owner listed in several entries is checked and logged
            ' several times.
            For i = 0 To m_arrSiteOwnerData.Length - 1
                If (Not (Me.m_arrSiteOwnerData(i).ownerName = "@ApplianceAdmin@")) Then
                    objReseller = New ResellerExportManager(Me.m_arrSiteOwnerData(i).ownerName, m_rootFolderForExport & "\Export36\Resellers", m_dsSitesResellerDetails)
                    ' The loop below walks siteArray as returned for this owner, not just the one
                    ' selected site.
                    siteUserlimit = objReseller.GetResellerquotas(siteArray)
                    siteUserlimit.Add("MaxUsers", siteUserlimit("MailBoxes"))
                    maxuser = CInt(siteUserlimit("IpBased")) + CInt(siteUserlimit("NameBased"))

                    For Each sitename In siteArray
                        objSite = New SiteExportManager(sitename, GetSiteLoginSuffix(Me.m_arrSiteOwnerData(i).siteName), SiteDirectoryPath, Me.m_arrSiteOwnerData(i).ownerName)
                        objWebHostingData = New WebHostingData(sitename, SiteDirectoryPath & sitename)
                        WebHostingDatalist = objWebHostingData.GetWebHostingData
                        ''size sites are set to 'Unlimited' then all the reseller quotas are set to 'Unlimited' 
                        Call updateHash(finalQuotaValues, WebHostingDatalist)
                        ' Same unlimited-disk test as in the server branch, logged under this
                        ' entry's owner.
                        If finalQuotaValues("DiskQuota") = -1 Then
                            IsQuotaExceeded = True
                            strHashKey = Me.m_arrSiteOwnerData(i).ownerName
                            strMessage = "Disk Space quota to sites. The site " & sitename & " has Disk space quota set to unlimited. Update site quota to make it less than or equal to " & siteUserlimit("DiskQuota")
                            m_objExportLog.AddToLog(4344, False, Nothing, strMessage, strHashKey)
                        End If
                    Next

                    ' Same comparison as in the server branch: a limit of -1 is skipped, and any
                    ' other limit below the summed total flags the reseller.
                    For Each quotakey In finalQuotaValues.Keys
                        If siteUserlimit.ContainsKey(quotakey) Then
                            If (CInt(siteUserlimit(quotakey)) <> -1 AndAlso CInt(siteUserlimit(quotakey)) < CInt(finalQuotaValues(quotakey))) Then
                                IsQuotaExceeded = True
                                strHashKey = Me.m_arrSiteOwnerData(i).ownerName
                                If quotakey = "DiskQuota" Then
                                    quotas = "Disk Space"
                                End If
                                If quotakey = "MaxUsers" Then
                                    quotas = "Mailboxes"
                                End If

                                strMessage = quotas & " quota to sites. " & "Update the quota value to make it greater than or equal to " & finalQuotaValues(quotakey) & " before proceeding with export operation."
                                m_objExportLog.AddToLog(4344, False, Nothing, strMessage, strHashKey)
                            End If
                        End If
                    Next

                    ' Clears the totals and limits before the next selected entry.
                    siteUserlimit.Clear()
                    Array.Clear(WebHostingDatalist, 0, WebHostingDatalist.Length)
                    finalQuotaValues.Clear()
                End If
            Next
        End If

        Return IsQuotaExceeded
    End Function

    ''' <summary>
    ''' Adds one site's DiskQuota and MaxUsers entries into the running totals and ignores all other
    ''' keys. Example: totals {DiskQuota: 100} plus entries DiskQuota 50 and MaxUsers 5 give
    ''' {DiskQuota: 150, MaxUsers: 5}.
    ''' </summary>
    Private Function updateHash(ByRef quotaadd As Hashtable, ByVal dict() As DictionaryEntry)

        For Each entry As DictionaryEntry In dict
            If (entry.Key = "DiskQuota" Or entry.Key = "MaxUsers") Then
                ' A DiskQuota of -1 stores -1 and stops reading this site's remaining entries,
                ' which lets the caller spot the unlimited site right away.
                If ((entry.Key = "DiskQuota") And (CInt(entry.Value) = -1)) Then
                    quotaadd(entry.Key) = -1
                    Exit For
                End If

                If quotaadd.ContainsKey(entry.Key) Then
                    quotaadd(entry.Key) = CInt(entry.Value) + CInt(quotaadd(entry.Key))
                Else
                    ' The first value for a key is stored as given; later values are converted
                    ' with CInt and added to it.
                    quotaadd.Add(entry.Key, entry.Value)
                End If

            End If
        Next


    End Function

    ''' -----------------------------------------------------------------------------
    ''' Procedure:    ServerExportManager.ExportServer
    ''' Description:  Performs server export
    ''' Parameters:   None
    ''' Returns:      None
    ''' -----------------------------------------------------------------------------
    Private Sub ExportServer()
        ' Logo and ODBC failures are logged with their stack trace and do not stop the export.
        ' Failures in the admin-site or reseller export escape to Export, so the tree is not moved
        ' to the target.
        m_objExportLog.AddToLog(2022, True, Nothing, Nothing, Nothing)
        Try
            ExportApplianceLogo()
            ExportApplianceODBCInfo()
        Catch ex As Exception
            m_objExportLog.AddToLog(4326, False, ex.StackTrace, Nothing, Nothing)
        End Try

        ' Admin sites go to Appliance\Sites first, then every reseller is exported under
        ' Resellers.
        ExportApplianceAdminSites()
        ExportResellers()

        m_objExportLog.AddToLog(2052, True, Nothing, Nothing, Nothing)
    End Sub
    ''''Used for copying the ..\Export36 folder at temp location ..\Export36 folder at target folder
    Private Sub CopyExportFolderToTarget()
        ' Does nothing when the target is empty or does not exist, leaving the tree under the
        ' working root. Otherwise it copies the tree and then deletes the working copy, which
        ' amounts to a move.
        If (m_tagetFolderPath <> "") AndAlso (FolderManager.IsFolderPresent(m_tagetFolderPath)) Then
            m_objExportLog.AddToLog(2058, True, Nothing, Nothing, Nothing)
            ' Creates Export36 under the target before copying into it.
            FolderManager.CreateFolder("Export36", m_tagetFolderPath)
            FolderManager.CopyFilesAndFolders(m_rootFolderForExport & "\Export36", m_tagetFolderPath & "\Export36", Nothing, Nothing)
            FolderManager.DeleteFolder(m_rootFolderForExport & "\Export36")
            m_objExportLog.AddToLog(2060, True, Nothing, Nothing, Nothing)
        End If
    End Sub

#Region "Helper Routiness"
    ''' -----------------------------------------------------------------------------
    ''' Procedure:    ServerExportManager.CreateOwnerHashTable
    ''' Description:  Create sorted structure with list of resellers and respective 
    ''' sites underneath.
    ''' Parameters:   ByRef Array
    ''' Returns:      System.Collections.Hashtable
    ''' -----------------------------------------------------------------------------
    Private Shared Function CreateOwnerHashTable(ByRef objResellerList() As String) As Object
        ' Adds the pseudo-owner "@ApplianceAdmin@" for sites without a reseller, then an empty
        ' list for each reseller. Hashtable.Add throws on a duplicate key, so reseller names must
        ' be unique and must differ from that marker.
        Dim i As Integer
        Dim ownerHT As New Hashtable()
        ownerHT.Add("@ApplianceAdmin@", New ArrayList)

        For i = 0 To objResellerList.Length - 1
            ownerHT.Add(objResellerList(i), New ArrayList)
        Next

        Return ownerHT
    End Function
    ''' -----------------------------------------------------------------------------
    ''' Procedure:    ServerExportManager.AddSiteListToOwnerTable
    ''' Description:  Add site lists to respective resellers in sorted order.
    ''' Parameters:   System.Collections.Hashtable
    ''' Returns:      None
    ''' -----------------------------------------------------------------------------
    Private Shared Sub AddSiteListToOwnerTable(ByRef ownerHT As Hashtable)
        Dim arrAllSites() As String
        Dim keySiteName As String
        Dim arrSiteLists As ArrayList
        Dim keySiteResellerName As String

        Dim objRegistryHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)

        ' Every site subkey in the registry is assigned to its owner's list.
        arrAllSites = objRegistryHelper.GetListOfSubKeyNames(SiteKeyPath)

        For Each keySiteName In arrAllSites
            ' Every site owner must be a key added by CreateOwnerHashTable; otherwise the lookup
            ' returns Nothing and the Add below throws.
            keySiteResellerName = SiteExportManager.GetSiteOwner(keySiteName)
            arrSiteLists = ownerHT(keySiteResellerName)
            arrSiteLists.Add(keySiteName)
        Next
    End Sub
    ''' -----------------------------------------------------------------------------
    ''' Procedure:    ServerExportManager.GetListOfSites
    ''' Description:  Gets sorted list of sites and resellers.
    ''' Parameters:   None
    ''' Returns:      System.Array
    ''' -----------------------------------------------------------------------------
    Public Shared Function GetListOfSites() As Array
        ' Returns admin sites first, in registry order, then each reseller sorted by name with its
        ' own sites sorted. Example: resellers "b" {"z","y"} and "a" {"x"} give a/x, b/y, b/z
        ' after the admin sites.
        Dim listSites As New ArrayList()
        Dim keyOwnerName As String
        Dim siteList As ArrayList
        Dim keySiteName As String
        Dim i, j As Integer
        Dim currentSiteOwnerData As SiteOwnerData

        Dim arrAllResellers() As String = ResellerExportManager.GetListOfResellers()
        Dim ownerHT As Hashtable = CreateOwnerHashTable(arrAllResellers)

        AddSiteListToOwnerTable(ownerHT)
        ' Sorting after the table is built reorders only the array used for output order; the
        ' Hashtable keys are not affected.
        Array.Sort(arrAllResellers)

        ' First do appliance Admin sites
        siteList = ownerHT("@ApplianceAdmin@")

        ' Admin sites are not sorted and keep the order in which the registry listing was added.
        For i = 0 To siteList.Count - 1
            currentSiteOwnerData = New SiteOwnerData(CStr(siteList(i)), "@ApplianceAdmin@")
            listSites.Add(currentSiteOwnerData)
        Next

        'Iterate through each reseller.
        For i = 0 To arrAllResellers.Length - 1
            keyOwnerName = arrAllResellers(i)
            ' Sort the site names.
            siteList = ownerHT(keyOwnerName)
            siteList.Sort()

            For j = 0 To siteList.Count - 1
                keySiteName = siteList(j)
                ' Add in the sorted order.
                currentSiteOwnerData = New SiteOwnerData(keySiteName, arrAllResellers(i))
                listSites.Add(currentSiteOwnerData)
            Next
        Next
        ' The result holds SiteOwnerData values as Object elements, and callers walk them with For
        ' Each.
        Return listSites.ToArray()
    End Function

    ''''' -----------------------------------------------------------------------------
    ''Returns the list of sites from registry 
    '''' -----------------------------------------------------------------------------

    Public Shared Function GetListOfSitesInRegistry() As String()
        ' Returns the raw, unsorted list of site subkeys, the same list that
        ' AddSiteListToOwnerTable reads.
        m_objExportLog.AddToLog(2798, True, Nothing, Nothing, Nothing)

        Dim objRegistryHelper As New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)

        m_objExportLog.AddToLog(2800, True, Nothing, Nothing, Nothing)

        Return objRegistryHelper.GetListOfSubKeyNames(SiteKeyPath)

    End Function
    ''End Shared function GetListOfSitesInRegistry


#End Region

    ''' -----------------------------------------------------------------------------
    ''' Procedure:    ServerExportManager.ExportSelectedSites
    ''' Description:  Export the sites selected by user for export.
    ''' Parameters:   None
    ''' Returns:      System.Object
    ''' -----------------------------------------------------------------------------
    Private Function ExportSelectedSites()
        ' Handles each selected entry on its own: admin sites are exported straight into
        ' Appliance\Sites, and other entries are passed to their reseller's exporter.
        m_objExportLog.AddToLog(2054, True, Nothing, Nothing, Nothing)
        Dim i As Integer
        Dim siteMigrateDirectoryPath As String
        Dim objSite As SiteExportManager
        Dim objReseller As ResellerExportManager

        For i = 0 To m_arrSiteOwnerData.Length - 1
            If (m_arrSiteOwnerData(i).ownerName = "@ApplianceAdmin@") Then
                ' Called for each admin entry, but it builds folders only while Appliance is
                ' missing, and in this mode it adds no Logo or ODBC folders.
                CreateApplianceFolderStructure()
                siteMigrateDirectoryPath = m_rootFolderForExport & "\Export36\Appliance\Sites"
                objSite = New SiteExportManager(m_arrSiteOwnerData(i).siteName, GetSiteLoginSuffix(m_arrSiteOwnerData(i).siteName), siteMigrateDirectoryPath, m_arrSiteOwnerData(i).ownerName)
                objSite.ExportSite()
            Else
                objReseller = New ResellerExportManager(m_arrSiteOwnerData(i).ownerName, m_rootFolderForExport + "\Export36\Resellers", m_dsSitesResellerDetails)
                ' Exports only this site for the reseller, so a reseller with two selected sites
                ' goes through two separate calls.
                objReseller.ExportReseller(m_arrSiteOwnerData(i).siteName)
            End If
        Next
        m_objExportLog.AddToLog(2056, True, Nothing, Nothing, Nothing)
    End Function
    ''' -----------------------------------------------------------------------------
    ''' Procedure:    ServerExportManager.ExportApplianceAdminSites
    ''' Description:  Export Appliance administrator sites.
    ''' Parameters:   None
    ''' Returns:      None
    ''' -----------------------------------------------------------------------------
    Private Sub ExportApplianceAdminSites()
        m_objExportLog.AddToLog(2024, True, Nothing, Nothing, Nothing)
        Dim arrApplicanceAdminSites() As String
        Dim siteMigrateDirectoryPath, siteName As String
        Dim objSite As SiteExportManager

        siteMigrateDirectoryPath = m_rootFolderForExport & "\Export36\Appliance\Sites"

        ' Nothing when no site lacks a reseller, which the check below guards against.
        arrApplicanceAdminSites = GetApplianceAdminSiteList()

        If Not (IsNothing(arrApplicanceAdminSites)) Then
            For Each siteName In arrApplicanceAdminSites
                objSite = New SiteExportManager(siteName, GetSiteLoginSuffix(siteName), siteMigrateDirectoryPath, "@ApplianceAdmin@")
                objSite.ExportSite()
            Next
        End If
        m_objExportLog.AddToLog(2050, True, Nothing, Nothing, Nothing)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' Procedure:    ServerExportManager.GetApplianceAdminSiteList
    ''' Description:  Gets list of appliance administrators.
    ''' Parameters:   None
    ''' Returns:      System.String()
    ''' -----------------------------------------------------------------------------
    Private Function GetApplianceAdminSiteList() As String()
        ' Keeps sites whose registry "reseller" value is blank, in the order given by
        ' GetListOfSites, growing the array by one each time. Example: sites a (no reseller), b
        ' (reseller r1) and c (no reseller) give {"a","c"}; with no matches the result stays
        ' Nothing.
        m_objExportLog.AddToLog(2026, True, Nothing, Nothing, Nothing)
        Dim objRegistryHelper As RegistryHelper
        Dim arrAllSites() As String
        Dim i As Integer
        Dim currentSiteOwnerData As SiteOwnerData

        objRegistryHelper = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)

        For Each currentSiteOwnerData In GetListOfSites()
            ' In VB, = treats Nothing as equal to "", so a missing "reseller" value also counts as
            ' an admin site.
            If (objRegistryHelper.GetKeyValue(SiteKeyPath + "\" + currentSiteOwnerData.siteName, "reseller") = "") Then
                ReDim Preserve arrAllSites(i) 'Preserve the previous content
                arrAllSites(i) = currentSiteOwnerData.siteName
                i = i + 1
            End If
        Next

        m_objExportLog.AddToLog(2036, True, Nothing, Nothing, Nothing)
        Return arrAllSites
    End Function

    ''' -----------------------------------------------------------------------------
    ''' Procedure:    ServerExportManager.ExportResellers
    ''' Description:  Export resellers.
    ''' Parameters:   None
    ''' Returns:      None
    ''' -----------------------------------------------------------------------------
    Private Sub ExportResellers()
        m_objExportLog.AddToLog(2062, True, Nothing, Nothing, Nothing)
        Dim listOfResellerNames() As String
        Dim resellerName As String
        Dim objReseller As ResellerExportManager
        Dim i As Integer

        listOfResellerNames = ResellerExportManager.GetListOfResellers()

        ' Calls ExportReseller without a site name for every known reseller.
        For i = 0 To listOfResellerNames.Length - 1
            resellerName = listOfResellerNames(i)
            objReseller = New ResellerExportManager(resellerName, m_rootFolderForExport + "\Export36\Resellers", m_dsSitesResellerDetails)
            objReseller.ExportReseller()
        Next
        m_objExportLog.AddToLog(2064, True, Nothing, Nothing, Nothing)
    End Sub
#End Region

#Region "Excel import related routiness"

    ''' -----------------------------------------------------------------------------
    ''' Procedure:    ServerExportManager.FillSitesResellersData()
    ''' Description:  Imports sites and resellers data from excel to dataset.
    ''' Parameters:   None
    ''' Returns:      Void
    ''' -----------------------------------------------------------------------------
    Private Function FillSitesResellersData()
        ' Loads the whole spreadsheet at construction time, so later changes to the file are not
        ' seen by this instance.
        m_objExportLog.AddToLog(2802, True, Nothing, Nothing, Nothing)

        Dim objExcelHelper As ExcelHelper

        objExcelHelper = New ExcelHelper(m_excelFilePath)
        m_dsSitesResellerDetails = objExcelHelper.GetExcelData()

        m_objExportLog.AddToLog(2804, True, Nothing, Nothing, Nothing)

    End Function

    ''''get resellerlist information not present in excel
    ''' -----------------------------------------------------------------------------
    ''' Procedure:    ServerExportManager.GetResellerListWithNoDomainName()
    ''' Description:  '' returns the ResellerList which have  either no excel information or no ResellerLogin suffix or no domain name
    ''' Parameters:   Void 
    ''' Returns:      String
    ''' -----------------------------------------------------------------------------
    Private Function GetResellerListWithNoDomainName() As String
        ' Collects the resellers relevant to the mode and returns their spreadsheet problems as
        ' text. When there are no resellers at all, for example when every selected site is an
        ' admin site, it returns Nothing.
        m_objExportLog.AddToLog(2806, True, Nothing, Nothing, Nothing)
        Dim objResellerList() As String

        Dim listOfResellerNames As String
        Dim countReseller As Integer
        Dim i As Integer
        Dim resellerName As String

        If m_exportType = EXPORTTYPE.SERVER Then
            objResellerList = ResellerExportManager.GetListOfResellers()
        ElseIf m_exportType = EXPORTTYPE.SELECTED_SITES Then
            ' Starts at -1 so that the first ReDim Preserve creates a one-element array; an owner
            ' listed twice is added twice.
            countReseller = -1
            For i = 0 To m_arrSiteOwnerData.Length - 1
                resellerName = m_arrSiteOwnerData(i).ownerName
                If (Not (resellerName = "@ApplianceAdmin@")) Then
                    countReseller = countReseller + 1
                    ReDim Preserve objResellerList(countReseller)
                    objResellerList(countReseller) = resellerName
                End If
            Next
        End If

        ' Skipped when no reseller was collected, so the result stays Nothing.
        If (Not (IsNothing(objResellerList))) Then
            listOfResellerNames = GetListOfResellersNotPresentInExcel(objResellerList)
        End If

        m_objExportLog.AddToLog(2808, True, Nothing, Nothing, Nothing)
        Return listOfResellerNames

    End Function

    ''''get resellerlist information not present in excel
    ''' -----------------------------------------------------------------------------
    ''' Procedure:    ServerExportManager.GetListOfResellersNotPresentInExcel
    ''' Description:  Given a list of resellers, this function checks for each reseller whether the excel has its login suffix and domain name. If not an error message is added to the list.
    ''' This list is sent back to the calling page where it is used to either show an error message or take some operations.
    ''' Parameters:   String[]
    ''' Returns:      String
    ''' -----------------------------------------------------------------------------
    Private Function GetListOfResellersNotPresentInExcel(ByVal resellerList() As String) As String
        ' For each reseller, checks the first matching spreadsheet row for a blank LoginSuffix or
        ' DomainName, and records resellers with no row at all. It returns "" when everything is
        ' filled. Example: r1 has a row with a blank LoginSuffix and r3 has no row, which gives
        ' one suffix line and one "does not have an entry" line.
        m_objExportLog.AddToLog(2810, True, Nothing, Nothing, Nothing)

        Dim sbErrorMessage As New System.Text.StringBuilder("")

        Dim listOfResllerWithNoExcelInfo() As String
        Dim loopINdex As Integer
        Dim flagResellerRowFound As Boolean
        Dim listSize As Integer = -1
        Dim rowLoop As Integer
        Dim dtResellerData As DataTable
        Dim indexfound As Integer

        ' Requires the loaded workbook to contain a table named "ResellerData" with ResellerName,
        ' LoginSuffix and DomainName columns.
        dtResellerData = m_dsSitesResellerDetails.Tables("ResellerData")

        For loopINdex = 0 To resellerList.Length - 1
            flagResellerRowFound = False
            For rowLoop = 0 To dtResellerData.Rows.Count - 1
                ' Compares trimmed upper-case names, so " R1" matches "r1"; Exit For means only
                ' the first matching row is checked.
                If ((Trim(dtResellerData.Rows(rowLoop)("ResellerName").ToString.ToUpper())) = (Trim(resellerList(loopINdex).ToUpper()))) Then
                    If (dtResellerData.Rows(rowLoop).Item("LoginSuffix").ToString.Trim = "") Then
                        sbErrorMessage.Append("Reseller login suffix information is not provided in the excel file for resellers :" + resellerList(loopINdex) + vbCrLf)
                    End If
                    If (dtResellerData.Rows(rowLoop).Item("DomainName").ToString.Trim = "") Then
                        sbErrorMessage.Append("Reseller domain names  information is not provided in the excel file for resellers :" + resellerList(loopINdex) + vbCrLf)
                    End If
                    flagResellerRowFound = True
                    Exit For
                End If
            Next
            If Not (flagResellerRowFound) Then
                indexfound = -1
                If Not IsNothing(listOfResllerWithNoExcelInfo) Then
                    ' BinarySearch needs a sorted array, so the collected names are sorted before
                    ' each search. That match is case-sensitive, unlike the row match above, so
                    ' "R1" and "r1" are both recorded.
                    Array.Sort(listOfResllerWithNoExcelInfo)
                    indexfound = Array.BinarySearch(listOfResllerWithNoExcelInfo, resellerList(loopINdex))
                End If
                If (indexfound < 0) Then
                    listSize += 1
                    ReDim Preserve listOfResllerWithNoExcelInfo(listSize)
                    listOfResllerWithNoExcelInfo(listSize) = resellerList(loopINdex)
                End If
            End If
        Next

        If (listSize >= 0) Then
            ' Every reseller without a row is listed on one comma-separated line.
            sbErrorMessage.Append("Excel file does not have an entry for reseller(s) :" + String.Join(",", listOfResllerWithNoExcelInfo) + vbCrLf)
        End If
        m_objExportLog.AddToLog(2812, True, Nothing, Nothing, Nothing)

        Return sbErrorMessage.ToString()

    End Function

    ''''FUNCTION gets LoginSuffix of site from the excel and returns it to calling function
    ''' -----------------------------------------------------------------------------
    ''' Procedure:    ServerExportManager.GetSiteLoginSuffix

    ''' Description:  It returns the LoginSuffix for individual site

    ''' Parameters:   siteName
    ''' Returns:      String
    ''' -----------------------------------------------------------------------------
    Private Function GetSiteLoginSuffix(ByVal siteName As String) As String
        ' Scans the first table in the DataSet for a DomainName equal to the site name and returns
        ' that row's LoginSuffix. With no match it returns Nothing, which is then passed on to
        ' SiteExportManager.
        m_objExportLog.AddToLog(2814, True, Nothing, Nothing, Nothing)
        Dim objRows As DataRow
        Dim siteLoginSuffix As String
        For Each objRows In m_dsSitesResellerDetails.Tables(0).Rows
            If (objRows("DomainName") = siteName) Then
                m_objExportLog.AddToLog(2816, True, Nothing, Nothing, Nothing)
                siteLoginSuffix = objRows("LoginSuffix")
                Exit For
            End If
        Next
        Return siteLoginSuffix
    End Function
#End Region

#Region " Support Routiness "

    Private Function CreateExportFolderStructure()
        ' Always starts from an empty tree. The SSL copy must come after the Command folder
        ' exists, because m_SSLFilePath points inside it.
        m_objExportLog.AddToLog(2002, True, Nothing, Nothing, Nothing)

        'If file already exists from before, delete all old files.

        If (IsExportFolderStructureExists()) Then
            ' Deletes everything left by an earlier run under the working root.
            FolderManager.DeleteFolder(m_rootFolderForExport & "\Export36")
        End If

        ' Export36 folder
        FolderManager.CreateFolder("Export36", m_rootFolderForExport & "\")

        ' Import Log folder inside rootFolderToExportto folder
        FolderManager.CreateFolder("ImportLog", m_rootFolderForExport & "\Export36\")

        ' Command folder inside rootFolderToExportto folder
        FolderManager.CreateFolder("Command", m_rootFolderForExport & "\Export36\")

        'copy ssl properties file to command folder 
        FileManager.CopyFile(m_TemplateFolderPath & "\SSLProperties.xml", m_SSLFilePath)

        ' Resellers folder inside rootFolderToExport folder
        FolderManager.CreateFolder("Resellers", m_rootFolderForExport & "\Export36\")

        ' Password folder inside rootFolderToExport folder
        FolderManager.CreateFolder("Password", m_rootFolderForExport & "\Export36\")

        m_objExportLog.AddToLog(2008, True, Nothing, Nothing, Nothing)
    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : Minonex.Windows.Tools.ServerMigrate
    ''' Class	 : ClassServerExportManager
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Description of the function Method - CreateApplianceFolderStructure
    ''' 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function CreateApplianceFolderStructure()

        ' Builds the Appliance folders only when Appliance is absent. If Appliance already exists,
        ' no subfolder is added, even one that is missing.
        m_objExportLog.AddToLog(2010, True, Nothing, Nothing, Nothing)
        Dim rootPath
        rootPath = m_rootFolderForExport & "\Export36\"

        If Not (IsApplianceFolderStructureExists()) Then
            ' Appliance folder
            FolderManager.CreateFolder("Appliance", rootPath)

            ' Site Migration XML folder inside Appliance folder
            FolderManager.CreateFolder("Site Migration XMLs", rootPath & "Appliance\")

            ' Sites folder inside  folder
            FolderManager.CreateFolder("Sites", rootPath & "Appliance\")

            ' Logo and ODBC folders exist only for server exports, since only ExportServer writes
            ' to them.
            If m_exportType = EXPORTTYPE.SERVER Then
                ' Logo folder inside Appliance  folder
                FolderManager.CreateFolder("Logo", rootPath & "Appliance\")

                ' ODBC folder inside Appliance  folder
                FolderManager.CreateFolder("ODBC", rootPath & "Appliance\")
            End If

        End If
        m_objExportLog.AddToLog(2016, True, Nothing, Nothing, Nothing)

    End Function


    ''' -----------------------------------------------------------------------------
    ''' Project	 : Minonex.Windows.Tools.ServerMigrate
    ''' Class	 : ClassServerExportManager
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Description of the function Method - checks whether folder structure is there are not
    ''' 
    ''' </summary>
    ''' <returns>returns true or false </returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function IsExportFolderStructureExists() As Boolean
        ' True when Export36 exists under the working root; CreateExportFolderStructure then
        ' deletes it.
        m_objExportLog.AddToLog(2004, True, Nothing, Nothing, Nothing)

        Dim exportFolder As String

        exportFolder = m_rootFolderForExport & "\Export36"

        If (FolderManager.IsFolderPresent(exportFolder)) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : Minonex.Windows.Tools.ServerMigrate
    ''' Class	 : ClassServerExportManager
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Description of the function Method - IsApplianceFolderStructureExists
    ''' checks for Appliance folder structure in rootexportfolder
    ''' </summary>
    ''' <returns>True/False</returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function IsApplianceFolderStructureExists() As Boolean
        ' Guards CreateApplianceFolderStructure so that repeated calls in selected-sites mode
        ' create the folders once.
        m_objExportLog.AddToLog(2012, True, Nothing, Nothing, Nothing)

        Dim applianceFolder As String
        applianceFolder = m_rootFolderForExport & "\Export36\Appliance"

        If (FolderManager.IsFolderPresent(applianceFolder)) Then
            Return True
        Else
            Return False 'appliance folder does not exists
        End If
    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : Minonex.Windows.Tools.ServerMigrate
    ''' Class	 : ClassServerExportManager
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Description of the function Method - ExportApplianceLogo
    ''' export appliance logo
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ExportApplianceLogo()
        m_objExportLog.AddToLog(2018, True, Nothing, Nothing, Nothing)

        'Exporting appliance logo from D:\webppliance\conf\custom\appliance to the rootexportfolder Logo folder
        If (FileManager.IsFilePresent(m_ApplianceLogoPath)) Then
            FileManager.CopyFile(m_ApplianceLogoPath, m_rootFolderForExport & "\Export36\Appliance\Logo\Logo.gif")
            m_objExportLog.AddToLog(2020, True, Nothing, Nothing, Nothing)
        End If
    End Sub
#End Region

#Region " Support Types "
    ''' <summary>
    ''' The numbers matter because m_exportType stores them as text and is compared back against
    ''' these members.
    ''' </summary>
    Public Enum EXPORTTYPE
        [SERVER] = 0
        [SELECTED_SITES] = 1
    End Enum
#End Region

    Public Structure SiteOwnerData
        Public siteName As String
        Public ownerName As String

        Public Sub New(ByVal strSiteName As String, ByVal strOwnerName As String)
            siteName = strSiteName
            ownerName = strOwnerName
        End Sub
    End Structure

#End Region
End Class
