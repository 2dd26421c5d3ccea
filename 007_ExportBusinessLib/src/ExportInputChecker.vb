' Checks that the export utility's installed files and the server are ready for an export, and
' validates the user-supplied inputs. The constructor fixes the utility type and the tool folder,
' and every setup check then builds its file paths from that folder.
' ValidateEPW36SetUpBeforeExport runs the version check and then the setup checks in sequence, and
' the first problem ends the run with an exception. ValidateFoldersPathInputsForExport works the
' same way for the temporary and target folders, and writes progress through ServerExportManager's
' shared log. ValidateMailUserFile instead gathers messages into the caller's array and reports
' whether any were found, calling VerifySiteHasMail for each site it recognises.
Option Strict Off
Option Explicit On
Imports WindowsUtilityLib
Public Class ExportInputChecker
    Public Enum EXPORTUTILITYTYPE
        UI
        CLI
    End Enum

    ''' <summary>
    ''' Set once in the constructor; it decides whether the UI-only files, MinonexPath.xml and
    ''' BrowseFolderDialog.dll, are also required.
    ''' </summary>
    Private m_exporttype As EXPORTUTILITYTYPE
    Private m_ToolPath As String
    ''' <summary>
    ''' The tool folder depends on the utility type, and every setup check appends a subpath that
    ''' starts with a backslash to it, so the type chosen here decides where all required files are
    ''' looked for.
    ''' </summary>
    Public Sub New(ByVal exportUtilityType As EXPORTUTILITYTYPE)
        m_exporttype = exportUtilityType
        If m_exporttype = EXPORTUTILITYTYPE.CLI Then
            m_ToolPath = Utility.GetToolPathForCLI
        Else
            m_ToolPath = Utility.GetToolPathForUI()
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the site's winmail value reads exactly "1". A different value, or any
    ''' exception while building the key or reading it, gives False.
    ''' </summary>
    Public Function VerifySiteHasMail(ByVal domain As String) As Boolean
        Dim strKeyMailExistence As String = "SOFTWARE\Minonex\WEBppliance\domains\@domainname\services\winmail"
        Dim objReg As RegistryHelper
        objReg = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
        Try
            ' The key path template and the domain are passed to ReplaceDomainName, and the
            ' winmail value is read from the key it returns.
            Dim mailpresent As String = objReg.GetKeyValue(ServiceInfoBase.ReplaceDomainName(strKeyMailExistence, domain), "winmail")
            If mailpresent = "1" Then
                Return True
            End If
            Return False
        Catch e As Exception
            Return False
        End Try
    End Function


#Region " Validate Input Mail User file "
    ''' <summary>
    ''' Returns True when at least one problem was found, not when the file is valid. Messages are
    ''' written into ErrorsArray from index 0, and the array is resized to exactly the number of
    ''' messages, so anything the caller held beyond the first slot is dropped.
    ''' </summary>
    Public Function ValidateMailUserFile(ByVal FilePath As String, ByRef ErrorsArray() As String, Optional ByVal arrSelectedsites() As ServerExportManager.SiteOwnerData = Nothing) As Boolean
        Dim Data As String
        Dim ErrorsPresent As Boolean = False
        Dim LinesArray As String()
        Dim arrSites As String()
        Dim LineNumber As Integer = 1
        Dim ErrorIndex As Integer = 0
        Try
            LinesArray = FileManager.GetLinesInFile(FilePath)
            Dim i As Integer


            ' With no selection, every site listed in the registry counts as a valid target;
            ' otherwise only the selected site names do.
            If (arrSelectedsites Is Nothing) Then
                arrSites = ServerExportManager.GetListOfSitesInRegistry()
            Else
                ReDim arrSites(arrSelectedsites.Length)
                For i = 0 To arrSelectedsites.Length - 1
                    arrSites(i) = arrSelectedsites(i).siteName
                Next
            End If
            ' BinarySearch below needs a sorted array. Sort and BinarySearch use the same default
            ' comparer, which is case-sensitive, so "Example.com" in the file does not match a
            ' site stored as "example.com".
            Array.Sort(arrSites)

            For Each Data In LinesArray
                Dim mailuserinfo As String()
                ' Only the line's ends are trimmed. A tab inside the line is reported, but the
                ' line is still checked below, so one line can produce several messages.
                Data = Data.Trim
                If (Data.IndexOf(vbTab) <> -1) Then
                    ErrorsPresent = True
                    ReDim Preserve ErrorsArray(ErrorIndex)
                    ErrorsArray(ErrorIndex) = "Tabs not allowed. Error at line : " & CStr(LineNumber)
                    ErrorIndex += 1
                End If
                mailuserinfo = Data.Split(CType(" ", Char))

                If (mailuserinfo.Length >= 1) Then
                    ' A token without "@" is rejected. An empty or blank line gives an empty
                    ' token, which lands here as "Invalid username: " with no name.
                    If (mailuserinfo(0).IndexOf("@") = -1) Then
                        ErrorsPresent = True
                        ReDim Preserve ErrorsArray(ErrorIndex)
                        ErrorsArray(ErrorIndex) = "Invalid username: " & mailuserinfo(0)
                        ErrorIndex += 1
                    Else
                        Dim usersiteinfo As String() = mailuserinfo(0).Split(CType("@", Char))
                        If (Array.BinarySearch(arrSites, usersiteinfo(1)) >= 0) Then
                            ' Mail provisioning is checked only for sites that passed the lookup,
                            ' so each mail check is a registry read for a site that is known to
                            ' exist.
                            Dim IsMailProvisionedForsite As Boolean = VerifySiteHasMail(usersiteinfo(1))
                            If (IsMailProvisionedForsite = False) Then
                                ErrorsPresent = True
                                ReDim Preserve ErrorsArray(ErrorIndex)
                                ErrorsArray(ErrorIndex) = "Invalid user: " & mailuserinfo(0) & ". The site: " _
                                                        & usersiteinfo(1) & " does not have mail provisioned."
                                ErrorIndex += 1
                            End If
                        Else
                            ' The site is neither among the selected sites nor, with no selection,
                            ' in the registry list.
                            ErrorsPresent = True
                            ReDim Preserve ErrorsArray(ErrorIndex)
                            ErrorsArray(ErrorIndex) = "Invalid username: " & mailuserinfo(0) & ". The site with name: " _
                                                & usersiteinfo(1) & " is not selected for export or does not exists."
                            ErrorIndex += 1
                        End If
                    End If

                Else
                    ErrorsPresent = True
                    ReDim Preserve ErrorsArray(ErrorIndex)
                    ErrorsArray(ErrorIndex) = "Invalid line at line : " & CStr(LineNumber)
                    ErrorIndex += 1
                End If
                ' Counts every line, blank lines included, so the numbers in messages match the
                ' lines of the file.
                LineNumber += 1
            Next
            Return ErrorsPresent
        Catch e As Exception
            ErrorsPresent = True
            ReDim Preserve ErrorsArray(ErrorIndex)
            ErrorsArray(ErrorIndex) = "Invalid line at line : " & CStr(LineNumber) & " (" & e.Message & ")"
            ErrorIndex += 1
            Return True
        End Try


    End Function

#End Region

#Region "EPW 36 presence check"
    ''' <summary>
    ''' Throws InvalidMinonexVersionException unless the first line of VERSION starts with "3.6".
    ''' Only a missing registry key is converted here; other exceptions pass to the caller.
    ''' </summary>
    Public Sub CheckIfEPW36VersionPresent()
        Try
            Dim objReg As RegistryHelper
            objReg = New RegistryHelper(RegistryHelper.BaseKeyReference.HKEY_LOCAL_MACHINE)
            ' The registry value and "VERSION" are joined with no separator, so the stored path
            ' must already end in one for the file to be found.
            Dim VersionFile As String = objReg.GetKeyValue("SOFTWARE\Minonex\WEBppliance", "FullVirtualHostingPath") & "VERSION"
            If (FileManager.IsFilePresent(VersionFile)) Then
                Dim VersionContents As String() = FileManager.GetLinesInFile(VersionFile)
                If (VersionContents(0).StartsWith("3.6") = False) Then
                    Throw New InputCheckerExceptions.InvalidMinonexVersionException("Minonex Pro 3.6 for Windows is not installed on this server.")
                End If
            Else
                Throw New InputCheckerExceptions.InvalidMinonexVersionException("Minonex Pro 3.6 for Windows is not installed on this server.")
            End If

        Catch e As RegistryHelperExceptions.RegistryKeyNotFound
            Throw New InputCheckerExceptions.InvalidMinonexVersionException("Minonex Pro 3.6 for Windows is not installed on this server.")
        End Try
    End Sub



#End Region


#Region "Setup before export "
    ''' <summary>
    ''' The checks run in order, and each throws on its first problem, so later checks and the final
    ''' call run only after everything before them has passed.
    ''' </summary>
    Public Sub ValidateEPW36SetUpBeforeExport()
        CheckIfEPW36VersionPresent()
        CheckIfSetupDataBasePresent()
        CheckIfSetupExcelFilePresent()
        CheckIfSetupXMLTemplatesPresent()
        CheckIfSetupLogHistoryFolderPresent()
        CheckIfSetupDLLPresent()
        ' Runs last, after the version, all required files and the log folder have been confirmed.
        AccessDSNData.CreateDataSourceRegistryIfNotPresent()
    End Sub


    Private Sub CheckIfSetupDataBasePresent()
        If (FileManager.IsFilePresent(m_ToolPath + "\Database\MigrationLog.mdb") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has some missing files.Please reinstall the utility.")
        End If
    End Sub
    Private Sub CheckIfSetupExcelFilePresent()
        If (FileManager.IsFilePresent(m_ToolPath + "\ExcelTemplates\Minonex_Data.xls") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has some missing files.Please reinstall the utility.")
        End If
    End Sub
    Private Sub CheckIfSetupXMLTemplatesPresent()
        ' MinonexPath.xml is required only for the UI. The other templates are required for both
        ' utility types.
        If (m_exporttype = EXPORTUTILITYTYPE.UI) Then 'only for UI
            If (FileManager.IsFilePresent(m_ToolPath + "\XMLTemplates\MinonexPath.xml") = False) Then
                Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has MinonexPath.xml file missing.Please reinstall the utility.")
            End If
        End If
        If (FileManager.IsFilePresent(m_ToolPath + "\XMLTemplates\AddResellerTemplate.xml") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has AddResellerTemplate.xml file missing.Please reinstall the utility.")
        End If
        If (FileManager.IsFilePresent(m_ToolPath + "\XMLTemplates\SSLProperties.xml") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has SSLProperties.xml file missing.Please reinstall the utility.")
        End If
        If (FileManager.IsFilePresent(m_ToolPath + "\XMLTemplates\ApplianceODBCDsn.xml") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has ApplianceODBCDsn.xml file missing.Please reinstall the utility.")
        End If
        If (FileManager.IsFilePresent(m_ToolPath + "\XMLTemplates\ImportSiteTemplate.xml") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has ImportSiteTemplate.xml file missing.Please reinstall the utility.")
        End If
        If (FileManager.IsFilePresent(m_ToolPath + "\XMLTemplates\PropertyValueRegistryPath.xml") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has PropertyValueRegistryPath.xml file missing.Please reinstall the utility.")
        End If
        If (FileManager.IsFilePresent(m_ToolPath + "\XMLTemplates\SiteInfoTemplate.xml") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has SiteInfoTemplate.xml file missing.Please reinstall the utility.")
        End If

        If (FileManager.IsFilePresent(m_ToolPath + "\XMLTemplates\UpdateResellerInfoTemplate.xml") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has UpdateResellerInfoTemplate.xml file missing.Please reinstall the utility.")
        End If
        If (FileManager.IsFilePresent(m_ToolPath + "\XMLTemplates\AdjustResellerInfoTemplate.xml") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has AdjustResellerInfoTemplate.xml file missing.Please reinstall the utility.")
        End If
        If (FileManager.IsFilePresent(m_ToolPath + "\XMLTemplates\WebHostingTemplate.xml") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has WebHostingTemplate.xml file missing.Please reinstall the utility.")
        End If

    End Sub
    ''' <summary>
    ''' Unlike the other setup checks, a missing log folder is not an error; it is created inside
    ''' the tool folder.
    ''' </summary>
    Private Sub CheckIfSetupLogHistoryFolderPresent()
        If (FolderManager.IsFolderPresent(m_ToolPath + "\Log History") = False) Then
            FolderManager.CreateFolder("Log History", m_ToolPath)
        End If
    End Sub
    ''' <summary>
    ''' BrowseFolderDialog.dll is required only for the UI. The other five assemblies are required
    ''' for both utility types.
    ''' </summary>
    Private Sub CheckIfSetupDLLPresent()
        If (m_exporttype = EXPORTUTILITYTYPE.UI) Then 'only for UI
            If (FileManager.IsFilePresent(m_ToolPath + "\bin\BrowseFolderDialog.dll") = False) Then
                Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has some missing files.Please reinstall the utility.")
            End If
        End If
        If (FileManager.IsFilePresent(m_ToolPath + "\bin\certobj.dll") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has some missing files.Please reinstall the utility.")
        End If
        If (FileManager.IsFilePresent(m_ToolPath + "\bin\ExportBusinessLib.dll") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has some missing files.Please reinstall the utility.")
        End If
        If (FileManager.IsFilePresent(m_ToolPath + "\bin\Interop.CERTOBJLib.dll") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has some missing files.Please reinstall the utility.")
        End If
        If (FileManager.IsFilePresent(m_ToolPath + "\bin\Interop.Scripting.dll") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has some missing files.Please reinstall the utility.")
        End If
        If (FileManager.IsFilePresent(m_ToolPath + "\bin\WindowsUtilityLib.dll") = False) Then
            Throw New InputCheckerExceptions.SetUpExceptions("Minonex Export Utility setup has some missing files.Please reinstall the utility.")
        End If
    End Sub
    ''' <summary>
    ''' The temporary folder is always checked: it must exist, have free space and not be read-only.
    ''' The target folder gets the same checks, plus a check that it differs from the temporary
    ''' folder. If any check throws, the closing log call is skipped.
    ''' </summary>
    Public Sub ValidateFoldersPathInputsForExport(ByVal tempFolderName As String, ByVal targetFolderName As String)


        ServerExportManager.m_objExportLog.AddToLog(2658, True)
        ValidateExportTempPath(tempFolderName)
        Utility.CheckIfSpaceAvailableOnDrive(tempFolderName)
        FolderManager.CheckIfFolderIsReadOnly(tempFolderName)
        ' An empty target name skips every target check, so the target folder is optional while
        ' the temporary folder is required.
        If (targetFolderName <> "") Then
            ValidateExportTargetPath(targetFolderName)
            CheckIfExportTempPathAndFolderPathAreSame(tempFolderName, targetFolderName)
            Utility.CheckIfSpaceAvailableOnDrive(targetFolderName)
            FolderManager.CheckIfFolderIsReadOnly(targetFolderName)
        End If
        ServerExportManager.m_objExportLog.AddToLog(2660, True)

    End Sub

    Private Sub ValidateExportTempPath(ByVal tempFolderName As String)
        ServerExportManager.m_objExportLog.AddToLog(2662, True)
        ' The empty check comes first, so an empty name gets its own message instead of "not
        ' present".
        If (tempFolderName = "") Then
            Throw New FolderExceptions.InvalidFolderException("Temporary Folder should not be empty")
        Else
            If (FolderManager.IsFolderPresent(tempFolderName) = False) Then
                Throw New FolderExceptions.InvalidFolderException("Temporary Folder " & tempFolderName & " is not present")
            End If
        End If
        ServerExportManager.m_objExportLog.AddToLog(2664, True)
    End Sub

    Private Sub ValidateExportTargetPath(ByVal targetFolderName As String)
        ServerExportManager.m_objExportLog.AddToLog(2666, True)
        If (FolderManager.IsFolderPresent(targetFolderName) = False) Then
            Throw New FolderExceptions.InvalidFolderException("Target Folder " & targetFolderName & " is not present")
        End If
        ServerExportManager.m_objExportLog.AddToLog(2668, True)
    End Sub
    Private Sub CheckIfExportTempPathAndFolderPathAreSame(ByVal tempFolderName As String, ByVal targetFolderName As String)
        ServerExportManager.m_objExportLog.AddToLog(2670, True)
        ' This is an exact string comparison, so "C:\Temp" against "c:\temp" or "C:\Temp\" counts
        ' as different folders even when both point to the same place.
        If (targetFolderName = tempFolderName) Then
            Throw New FolderExceptions.InvalidFolderException("Temporary and Target folder should not be same")
        End If
        ServerExportManager.m_objExportLog.AddToLog(2672, True)

    End Sub
#End Region


End Class
