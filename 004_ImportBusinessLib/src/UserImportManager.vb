' Reads a mail-user file, picks the users of one site, and queues a command-line import for each
' one in batch files, after a single user-template command for the site. Importusers first loads
' the site admin login and the site shortname, then parses the user file. It then writes the
' site's template and command, and for each user writes a user XML and appends an import command.
' Names whose name@shortname is longer than 20 characters are truncated after a
' TruncateUsernameMessage prompt. The prompt's answer is kept in
' ServerImportManager.m_ShowTruncateUserWindowMessage, so YesToAll or NoToAll stops the prompts
' for later users and sites too. m_ListOfUsersForSite and m_Incrementor carry the names already
' taken between truncations.
Option Explicit On 

Imports System.Collections
Imports System.IO
Imports System.Xml
Imports WindowsUtilityLib
Imports Microsoft.VisualBasic


Public Class UserImportManager
    Inherits ImportBase
    'Fields
    Private m_DomainName As String
    Private m_Parent As String
    Private m_toolpath As String
    ''' <summary>
    ''' Keys are the first field of each mail-user line, which GetListOfUsersForSite expects to end
    ''' in "@" and the site name. Values are the passwords.
    ''' </summary>
    Private m_ListOfAllUsers As Hashtable  ' this will have all users mentioned in Mailusers file which are to be migrated.
    ''' <summary>
    ''' Keyed by the name actually migrated, truncated or not. GetTruncatedUserName looks here to
    ''' detect a clash. Users skipped because they already exist are never added.
    ''' </summary>
    Private m_ListOfUsersForSite As Hashtable 'this will have user alias mapped to their pwds for particular transactionfile
    Private m_PathOfMailuserFile As String ' Essentially path of mailUsers file will be send(since, EX2k11import(Reseller) imp. can call User importmanager() one level deeper 
    'and mailuser file will be at pulloutfolder, so to make this V2Vimport/resellers/ex2k11import/pulloutfolder/mailuser.txt
    Private m_PathofXmls As String ' V2Vimports/reellers/IISREseller/
    Private m_Siteadmin As String
    Private m_Shortname As String
    ''' <summary>
    ''' One counter for all clashes in this instance, not one per base name. The first clash gets
    ''' "01" and the next clash, even for a different name, gets "02".
    ''' </summary>
    Private m_Incrementor As Integer
    Private m_SiteadminPassword As String
    Private Const LOGIN_LENGTH As Integer = 19
    Public Shared m_objImportLog As LogManager = Nothing
    ''' <summary>
    ''' Both constants begin with a backslash, so they are appended directly to a folder path with
    ''' no trailing separator.
    ''' </summary>
    Private Const MODIFIEDUSERNAMEFILE As String = "\ModifiedUserNames.txt"
    Private Const USERTEMPLATE As String = "\AddUserTemplate.xml"
    ''' <summary>
    ''' Used only to ask whether user@shortname already exists before a command is queued.
    ''' </summary>
    Private objEPW40Helper As EPW40DataReader

    ''' <summary>
    ''' Starting m_Incrementor at 1 makes the first clash suffix "01".
    ''' </summary>
    Sub New(ByVal parent As String, ByVal RootOfImportFolder As String, ByVal Appliance_UserID As String, ByVal Appliance_Password As String, ByVal Domain As String, ByVal mailUserFilePath As String, ByVal Toolpath As String)
        MyBase.New(RootOfImportFolder, parent, Appliance_UserID, Appliance_Password)
        m_DomainName = Domain
        If (parent = "@ApplianceAdmin@") Then
            m_Parent = "Appliance"
        Else
            m_Parent = parent
        End If

        m_PathOfMailuserFile = mailUserFilePath
        m_ListOfAllUsers = New Hashtable
        m_ListOfUsersForSite = New Hashtable
        m_toolpath = Toolpath
        objEPW40Helper = New EPW40DataReader
        m_Incrementor = 1
    End Sub

    ''' <summary>
    ''' Keys on the first space-separated field and stores the second as the password; any site list
    ''' after them is ignored. A repeated first field keeps its first password. Splitting on a
    ''' single space means "jo  pw" gives an empty second field, so the password is stored as "".
    ''' </summary>
    Private Function GetListofUsersAndTheirPwds()
        Dim readline(), lineFields() As String
        Dim Line As String
        Dim SplitBystring() As Char = {" "c}
        readline = FileManager.GetLinesInFile(m_PathOfMailuserFile)

        For Each Line In readline

            Line = Line.Trim  'Remove spaces from start and end of line.

            ' Blank lines are skipped, but any other line with only one field aborts the parse
            ' below.
            If (Line.Length = 0) Then
                Continue For
            End If


            ' Each line of the mailuser.txt is like :userName(space)pwd(space)Sitename1,sitename2
            lineFields = Line.Split(SplitBystring)

            If lineFields.Length >= 2 Then
                If Not m_ListOfAllUsers.Contains(lineFields(0)) Then
                    m_ListOfAllUsers.Add(lineFields(0), lineFields(1))
                End If

            Else
                ' Importusers calls this outside its Try, so this exception reaches Importusers'
                ' caller. Entries added before the bad line stay in m_ListOfAllUsers.
                Throw New Exception("Mail user file is not valid.")
            End If
        Next
    End Function

    Private Function GetListOfUsersForSite(ByVal SiteName As String) As Hashtable
        Dim CurrentUser As String
        Dim ReturnListOfUsersForSite As New Hashtable()
        For Each CurrentUser In m_ListOfAllUsers.Keys
            If CurrentUser.EndsWith("@" & SiteName) Then
                Dim loc As Integer
                loc = CurrentUser.IndexOf("@")
                Dim User As String
                User = CurrentUser.Substring(0, loc)
                ReturnListOfUsersForSite.Add(User, m_ListOfAllUsers.Item(CurrentUser))
            End If
        Next
        Return ReturnListOfUsersForSite
    End Function

    ''' <summary>
    ''' sitepath must end with a backslash because the file name is appended directly. For example,
    ''' "...\Sites\site.com\" and "jo" give "...\Sites\site.com\jo_User.xml". The template must have
    ''' all three property nodes, or SelectSingleNode returns Nothing and setting InnerText fails.
    ''' </summary>
    Private Function UpdateUsertemplateAndSave(ByVal Uname As String, ByVal Upwd As String, ByVal domainname As String, ByVal Filename As String, ByVal sitepath As String) As String
        Dim doc As New XmlDocument()
        doc.Load(Filename)
        doc.SelectSingleNode("user/property[@name='username']").InnerText = Uname
        doc.SelectSingleNode("user/property[@name='password']").InnerText = Upwd
        doc.SelectSingleNode("user/property[@name='shortname']").InnerText = domainname 'For exchange 2k3 site admin is same as domain.admin basically this is the site shortname not whole domain name

        doc.Save(sitepath & Uname & "_User.xml")
        Return sitepath & Uname & "_User.xml"
    End Function

    ''' <summary>
    ''' Unlike UpdateUsertemplateAndSave, this method adds the backslash itself, so savetoFolder has
    ''' none. Importusers passes the shortname as Domain, so the saved file is named after the
    ''' shortname.
    ''' </summary>
    Private Function UpdateUsertemplatewithDomainName(ByVal Filename As String, ByVal Domain As String, ByVal savetoFolder As String) As String
        Dim doc As New XmlDocument
        doc.Load(Filename)
        doc.SelectSingleNode("template/generalinfo/property[@name='shortname']").InnerText = Domain ' Set shortname for site admin.
        doc.Save(savetoFolder & "\" & Domain & "_UserTemplate.xml")  ' savetofoder will change now at the time of user import
        Return (savetoFolder & "\" & Domain & "_UserTemplate.xml")
    End Function

    ''' <summary>
    ''' Needs info.xml in the site folder with a SiteData/ShortName node under its root element.
    ''' Importusers swallows any failure here.
    ''' </summary>
    Private Function GetSiteLoginsuffix() As String
        Dim doc As New XmlDocument
        If m_Parent <> "Appliance" Then
            doc.Load(m_RootOfImportFolder & "\Resellers\" & m_Parent & "\Sites\" & m_DomainName & "\info.xml")
        Else
            doc.Load(m_RootOfImportFolder & "\" & m_Parent & "\Sites\" & m_DomainName & "\info.xml")
        End If

        Return doc.DocumentElement.SelectSingleNode("SiteData/ShortName").InnerText
    End Function

    ''' <summary>
    ''' The header row is written only when the file does not exist yet, so it appears once. The
    ''' file sits at the import root, so every site appends to the same file.
    ''' </summary>
    Private Sub AddToUserModifiedFile(ByVal OldUserName As String, ByVal NewUserName As String)
        Dim Data As String = ""
        If Not FileManager.IsFilePresent(m_RootOfImportFolder & MODIFIEDUSERNAMEFILE) Then
            Data = "Old Username" & vbTab & "New Username" & vbCrLf
        End If

        Data &= OldUserName & vbTab & NewUserName
        FileManager.AppendToFile(Data, m_RootOfImportFolder & MODIFIEDUSERNAMEFILE)
        ServerImportManager.m_objImportLog.AddToLog(UserImportTaskId.TRUNCATEUSER_TO_MODIFIEDFILE, True, Nothing, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Only the first .txt file found under root\Password is read. The first line containing the
    ''' domain name gives the admin as its last tab field and the password as the field before. For
    ''' example, "x&lt;TAB&gt;pw&lt;TAB&gt;adm" gives admin "adm" and password "pw". If no line
    ''' matches, both fields stay Nothing.
    ''' </summary>
    Private Sub GetSiteadminCredentialsandShortname()
        Dim objFileMgr As New FileManager
        Dim fileList As New System.Collections.ArrayList
        Dim ArrFiles As Array

        Dim length As Integer
        Dim record() As String

        ' A password file that cannot be read stops the site's user import with its own error.
        Try
            FileManager.GetFileListOfGivenExtension("txt", m_RootOfImportFolder & "\Password", fileList)
            ArrFiles = fileList.ToArray()
            record = FileManager.GetLinesInFile(CType(ArrFiles(0), String)) ' This arrFiles should always contain only 1 password file.
            objFileMgr = Nothing ' Set to nothing so the garbage collector can dispose this immideately

        Catch e As Exception
            Throw
        End Try

        For Each eachrecord As String In record
            ' This is a substring test, so domain "site.com" also matches a line for "mysite.com"
            ' if that line comes first.
            If (eachrecord.IndexOf(m_DomainName) >= 0) Then
                ' For a line with no tab, length becomes 0, the whole line becomes the admin, and
                ' the Substring below gets -1 and throws. That exception is outside the Try, so it
                ' goes to the caller.
                length = eachrecord.LastIndexOf(vbTab) + 1
                m_Siteadmin = eachrecord.Substring(length)
                eachrecord = eachrecord.Substring(0, length - 1)

                'Record reduced to username,pwd
                length = eachrecord.LastIndexOf(vbTab) + 1
                m_SiteadminPassword = eachrecord.Substring(length)
                Exit For
            End If
        Next
        Try
            ' If the lookup fails, m_Shortname stays Nothing and m_Siteadmin has no "@shortname",
            ' so later file names and commands are built without it.
            m_Shortname = GetSiteLoginsuffix()
            m_Siteadmin = m_Siteadmin & "@" & m_Shortname
        Catch e As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Credentials and shortname must be loaded first because every command and template below uses
    ''' them. Errors from reading the user file reach the caller. Errors inside the Try end the
    ''' remaining users of this site and are logged.
    ''' </summary>
    Public Function Importusers()
        ' Get Site Adim username and password 
        GetSiteadminCredentialsandShortname()
        GetListofUsersAndTheirPwds()
        Dim userNameToMigrate As String
        Dim CurrentUsertoMigrate, truncateuname, cmd, updatedtemplate As String
        Dim MigrationofTruncatedUsers As Boolean
        ' Computed before the Try, so a duplicate-prefix failure in GetListOfUsersForSite reaches
        ' the caller instead of the log.
        Dim ListofUsersoASite As Hashtable = GetListOfUsersForSite(m_DomainName)
        Try
            If Not ListofUsersoASite Is Nothing Then
                If ListofUsersoASite.Count > 0 Then

                    ' The template file and its command are written once per site, before any user
                    ' command, and only when the site has at least one user.
                    If (m_Parent <> "Appliance") Then
                        updatedtemplate = UpdateUsertemplatewithDomainName(m_toolpath + "\XMLTemplates" + USERTEMPLATE, m_Shortname, m_RootOfImportFolder + "\Resellers\" + m_Parent + "\Sites\" + m_DomainName)
                    Else
                        updatedtemplate = UpdateUsertemplatewithDomainName(m_toolpath + "\XMLTemplates" + USERTEMPLATE, m_Shortname, m_RootOfImportFolder + "\" + m_Parent + "\Sites\" + m_DomainName)
                    End If

                    ServerImportManager.m_objImportLog.AddToLog(UserImportTaskId.S_UPDATESITEADMINTEMPLATE, True, Nothing, m_DomainName, Nothing)

                    cmd = GetCommandForImportUserOrTemplate("usertemplate", updatedtemplate, m_DomainName & "_UserTemplate", m_Siteadmin, m_SiteadminPassword)
                    AppendToUserImportCommandBatchFile(cmd, m_CommandFilePath, m_Shortname, "userTemplate")

                    ' Hashtable order is unspecified, so when two long names truncate to the same
                    ' text, which one gets the numeric suffix depends on this order.
                    For Each CurrentUsertoMigrate In ListofUsersoASite.Keys()
                        MigrationofTruncatedUsers = False
                        truncateuname = CurrentUsertoMigrate & "@" & m_Shortname
                        ' The limit is on name@shortname. With shortname "abc",
                        ' "jonathan.smithers" gives 17+1+3 = 21 characters, so the user takes the
                        ' truncation path.
                        If truncateuname.Length > 20 Then

                            MigrationofTruncatedUsers = True
                            ' The dialog appears only while the last answer was Yes or No. Closing
                            ' the window without a button counts as Yes.
                            If (ServerImportManager.m_ShowTruncateUserWindowMessage = TruncateUsernameMessage.BTNCLICK.Yes Or ServerImportManager.m_ShowTruncateUserWindowMessage = TruncateUsernameMessage.BTNCLICK.No) Then
                                Dim truncatemessageformobj As New TruncateUsernameMessage()
                                truncatemessageformobj.UpdateMsgLabelwithUname(CurrentUsertoMigrate & "@" & m_DomainName)
                                truncatemessageformobj.ShowDialog()
                                ServerImportManager.m_ShowTruncateUserWindowMessage = truncatemessageformobj.UserInput
                            End If
                            If (ServerImportManager.m_ShowTruncateUserWindowMessage = TruncateUsernameMessage.BTNCLICK.Yes Or ServerImportManager.m_ShowTruncateUserWindowMessage = TruncateUsernameMessage.BTNCLICK.YesToAll) Then
                                Try
                                    ' This also writes the ModifiedUserNames.txt row and may
                                    ' advance m_Incrementor before the existence check below. A
                                    ' truncated user later skipped as existing still has that row.
                                    userNameToMigrate = GetTruncatedUserName(CurrentUsertoMigrate, m_Shortname)

                                Catch ex As Exception
                                    ServerImportManager.m_objStatusLog.AddToStatusLog(LogManager.StatusFor.User, CurrentUsertoMigrate & "@" & m_Shortname, "Skipping user " & CurrentUsertoMigrate & " for site " & m_DomainName, 1, "")
                                    Continue For
                                End Try
                                ServerImportManager.m_objImportLog.AddToLog(UserImportTaskId.TRUNCATEDUSERNAME_SUCCESS, True, Nothing, CurrentUsertoMigrate, userNameToMigrate)
                            Else
                                ' On No or NoToAll the full name is kept here only to reach the
                                ' skip message at the end of the loop.
                                userNameToMigrate = CurrentUsertoMigrate
                            End If
                        Else
                            userNameToMigrate = CurrentUsertoMigrate
                        End If
                        If (objEPW40Helper.ifUserExists(userNameToMigrate + "@" + m_Shortname)) Then
                            ServerImportManager.m_objStatusLog.AddToStatusLog(LogManager.StatusFor.User, userNameToMigrate + "@" + m_Shortname, "User " & CurrentUsertoMigrate & " for site " & m_DomainName & " already exists.", 1, "")
                            Continue For
                        End If
                        ' Names are recorded before the truncation decision below, so a declined
                        ' long name is also entered under its full name.
                        If Not m_ListOfUsersForSite.Contains(userNameToMigrate) Then
                            m_ListOfUsersForSite.Add(userNameToMigrate, ListofUsersoASite(CurrentUsertoMigrate))
                        End If

                        If (MigrationofTruncatedUsers = True) Then
                            ' We should migrate the truncated users, only if they are considered to be migrated using the Pop up.
                            If (ServerImportManager.m_ShowTruncateUserWindowMessage = TruncateUsernameMessage.BTNCLICK.Yes Or ServerImportManager.m_ShowTruncateUserWindowMessage = TruncateUsernameMessage.BTNCLICK.YesToAll) Then
                                ' The password is looked up by the original key, since
                                ' userNameToMigrate may be the truncated form.
                                AdduserToImprtCommand(userNameToMigrate, CType(ListofUsersoASite(CurrentUsertoMigrate), String), True)
                            Else
                                ServerImportManager.m_objStatusLog.AddToStatusLog(LogManager.StatusFor.User, userNameToMigrate + "@" + m_Shortname, "Skipping user " & CurrentUsertoMigrate & " for site " & m_DomainName, 1, "")
                            End If
                        Else
                            AdduserToImprtCommand(userNameToMigrate, CType(ListofUsersoASite(CurrentUsertoMigrate), String), False)
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            ' The remaining users of this site are left out; the log says so.
            ServerImportManager.m_objImportLog.AddToLog(4350, False, ex.StackTrace, m_DomainName)
        End Try
    End Function

    Private Sub AdduserToImprtCommand(ByVal UserName As String, ByVal Passwd As String, ByVal Istruncate As Boolean)
        ' Finally updates template.

        Dim updatedtemplateForuser As String
        Dim cmd As String

        ' Logs the same task id as the site template step, this time with the user name as the
        ' last argument.
        ServerImportManager.m_objImportLog.AddToLog(UserImportTaskId.S_UPDATESITEADMINTEMPLATE, True, Nothing, m_DomainName, UserName)

        If (m_Parent <> "Appliance") Then
            updatedtemplateForuser = UpdateUsertemplateAndSave(UserName, Passwd, m_Shortname, m_toolpath + "\XMLTemplates" + "\AddUser.xml", m_RootOfImportFolder + "\Resellers\" + m_Parent + "\Sites\" + m_DomainName + "\")
        Else
            updatedtemplateForuser = UpdateUsertemplateAndSave(UserName, Passwd, m_Shortname, m_toolpath + "\XMLTemplates" + "\AddUser.xml", m_RootOfImportFolder + "\" + m_Parent + "\Sites\" + m_DomainName + "\")
        End If

        ' The command name is shortname_user, for example "a_jo", the output file that the user's
        ' Status row names.
        cmd = GetCommandForImportUserOrTemplate("user", updatedtemplateForuser, m_Shortname & "_" & UserName, m_Siteadmin, m_SiteadminPassword)
        ' Truncated users go to the post-migration command file; all others go to the same file as
        ' the site template command.
        If Istruncate = True Then
            AppendToUserImportCommandBatchFile(cmd, m_CommandFilePathPostMigration, m_Shortname, UserName)
        Else
            AppendToUserImportCommandBatchFile(cmd, m_CommandFilePath, m_Shortname, UserName)
        End If
    End Sub

    ''' <summary>
    ''' AllowedLength keeps name@shortname at exactly 20 characters. Shortname "abc" gives 16, so
    ''' "jonathan.smithers" becomes "jonathan.smither". If that name is already in
    ''' m_ListOfUsersForSite, its last two characters are replaced by the counter, giving
    ''' "jonathan.smith01" and, at counter 10, "jonathan.smith10". A shortname longer than 19 makes
    ''' AllowedLength negative, and Substring throws. Importusers catches that and skips the user.
    ''' </summary>
    Public Function GetTruncatedUserName(ByVal username As String, ByVal SiteShortname As String) As String
        Dim truncatedusername As String
        Dim keyusername As String
        Dim AllowedLength As Integer
        AllowedLength = 20 - (SiteShortname.Length + 1)
        truncatedusername = username.Substring(0, AllowedLength)
        For Each keyusername In m_ListOfUsersForSite.Keys
            If keyusername = truncatedusername Then
                If (AllowedLength > 2) Then
                    If (m_Incrementor < 10) Then
                        truncatedusername = truncatedusername.Substring(0, AllowedLength - 2) + "0" & m_Incrementor.ToString()
                    Else
                        truncatedusername = truncatedusername.Substring(0, AllowedLength - 2) + m_Incrementor.ToString()
                    End If
                    m_Incrementor = m_Incrementor + 1
                    Exit For
                Else
                    ' Reached only on a clash when two characters or fewer are allowed.
                    ' Importusers catches this and skips the user.
                    Throw New Exception("length is too small to truncate username")
                End If
            End If
        Next
        ' These has to be migrated after the exchange 2003 users has been created.
        AddToUserModifiedFile(username & "@" & m_DomainName, truncatedusername & "@" & m_DomainName)
        Return truncatedusername
    End Function
End Class

''' <summary>
''' Task ids of the user import, with their LogMaster rows.
''' </summary>
Public Enum UserImportTaskId
    ''' <summary>
    ''' These values are passed as the task id to AddToLog on ServerImportManager.m_objImportLog.
    ''' </summary>
    S_UPDATESITEADMINTEMPLATE = 3244
    TRUNCATEDUSERNAME_SUCCESS = 3246
    TRUNCATEUSER_TO_MODIFIEDFILE = 3248
End Enum

