Imports System.IO
Imports System.Xml
Imports Microsoft.Win32
Imports Mono.Data.Sqlite
Imports ImportBusinessLib
Imports WindowsUtilityLib
Imports Xunit

' The console runs and the main form share the kit's database and this process's appliance
' environment: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The import console on the small Export36 of this folder (alpha.com of the appliance administrator
' with two mail users, SSL and FrontPage; gamma.org of reseller acme), run from <kit>/bin.
Public Class ImportTests

    ''' <summary>
    ''' The import target: the registry and metabase assertions read the appliance this call sets
    ''' up, and its registry folder is what the tests restore MONO_REGISTRY_PATH to.
    ''' </summary>
    Private Shared ReadOnly Appliance As String = Kit.UseAppliance("target102")
    Private Const ADMIN As String = "<ApplianceUserId>Administrator</ApplianceUserId>"

    ' A copy of the fixture in a folder of its own; returns the folder that holds Export36.
    Private Shared Function CopyFixture() As String
        ' Each test imports its own copy, since an import rewrites files inside Export36.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "minonex-import-" & Guid.NewGuid().ToString("N"))
        Kit.CopyFolder(Path.Combine(Kit.RepoRoot, "tests", "Import.Tests", "Export36"), Path.Combine(folder, "Export36"))
        Return folder
    End Function

    Private Shared Function Import(ByVal folder As String, Optional ByVal password As String = "Target-102") As String
        ' Always the Administrator user. The password defaults to the one the target appliance
        ' accepts, and the folder goes in as given, so callers can inject tags through it.
        Return Kit.RunConsole("FenvoMex.exe", "-s ""<EPWImport><FolderPath>" & folder & "</FolderPath>" & ADMIN & "<AppliancePassword>" & password & "</AppliancePassword></EPWImport>""").Output
    End Function

    ' The columns of each Status row, by default kind, name and status, as "0 acme.example 2".
    Private Shared Function StatusRows(Optional ByVal columns As String = "ResellerOrSite, ResellerOrSiteName, Status") As String()
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(Kit.KitPath, "Database", "MigrationLog.mdb"))
            connection.Open()
            Dim rows As New List(Of String)
            Using reader As SqliteDataReader = New SqliteCommand("SELECT " & columns & " FROM Status ORDER BY AutoId", connection).ExecuteReader()
                While reader.Read()
                    rows.Add(String.Join(" ", Enumerable.Range(0, reader.FieldCount).Select(Function(i) reader.GetValue(i))))
                End While
            End Using
            Return rows.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' The Task of the newest ImportLog row.
    ''' </summary>
    Private Shared Function LastImportLogTask() As String
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(Kit.KitPath, "Database", "MigrationLog.mdb"))
            connection.Open()
            Return CStr(New SqliteCommand("SELECT Task FROM ImportLog ORDER BY AutoId DESC LIMIT 1", connection).ExecuteScalar())
        End Using
    End Function

    Private Shared Function XmlValue(ByVal file As String, ByVal xpath As String) As String
        Dim doc As New XmlDocument()
        doc.Load(file)
        ' Throws if the XPath matches nothing.
        Return doc.SelectSingleNode(xpath).InnerText
    End Function

    <Fact>
    Public Sub ConsoleRefusesBadInput()
        Dim folder As String = CopyFixture()
        ' With no arguments the console prints its syntax.
        Assert.Contains("The command syntax is > FenvoMex.exe -f", Kit.RunConsole("FenvoMex.exe", "").Output)
        Dim missing As String = Path.Combine(folder, "missing.xml")
        ' EndsWith, since other output may come before the two lines.
        Assert.EndsWith(missing & " File is not present" & Environment.NewLine & "Error Loading XML. Please check the XML" & Environment.NewLine,
                     Kit.RunConsole("FenvoMex.exe", "-f """ & missing & """").Output)
        Assert.Contains("Root Element of XML should be EPWImport", Kit.RunConsole("FenvoMex.exe", "-s ""<Import/>""").Output)
        ' A wrong root is logged as invalid parameter XML.
        Assert.Equal("Invalid parameter XML", LastImportLogTask())
        ' The XML has no AppliancePassword at all.
        Assert.Contains("AppliancePassword tag should be present only once XML.", Kit.RunConsole("FenvoMex.exe", "-s ""<EPWImport><FolderPath>x</FolderPath>" & ADMIN & "</EPWImport>""").Output)
        ' Closing and reopening FolderPath inside the value yields two FolderPath tags.
        Assert.Contains("FolderPath tag should be present only once XML.", Import(folder & "</FolderPath><FolderPath>" & folder))
        ' An empty password counts as missing admin details.
        Assert.Contains("Please Enter Appliance Admin Details in XML", Import(folder, ""))
        ' A wrong password and an unknown user get the same message.
        Assert.Contains("Invalid Appliance Admin User or Password", Import(folder, "wrong"))
        Assert.Contains("Invalid Appliance Admin User or Password", Kit.RunConsole("FenvoMex.exe", "-s ""<EPWImport><FolderPath>" & folder & "</FolderPath><ApplianceUserId>nobody</ApplianceUserId><AppliancePassword>x</AppliancePassword></EPWImport>""").Output)
        ' A folder without Export36 fails the structure check.
        Assert.Contains("Invalid Export Folder Structure.", Import(folder & "/none"))
        ' Removing ImportLog from the copy fails a later step of the same check, which the log
        ' names.
        Directory.Delete(Path.Combine(folder, "Export36", "ImportLog"), True)
        Assert.Contains("'Import Log' Folder is not present in Export Folder Structure.", Import(folder))
        Assert.Equal("Checking the Export36 folder structure", LastImportLogTask())

        ' A machine without the 10.2 appliance: an empty registry.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(folder, "registry"))
        Try
            Assert.Contains("Minonex Pro 10.2.0 for Windows is not installed on this server.", Import(folder))
        Finally
            ' Set back to the appliance's registry folder even when the assert fails.
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Appliance, "registry"))
        End Try
        Assert.Equal("Minonex Pro 10.2 is not installed on this server", LastImportLogTask())
    End Sub

    <Fact>
    Public Sub ImportsTheExportFolderIntoTheAppliance()
        Dim folder As String = CopyFixture()
        Dim output As String = Import(folder)
        Dim export36 As String = Path.Combine(folder, "Export36")
        Assert.Contains("Import completed.", output)
        Assert.DoesNotContain("failed", output)

        ' The appliance DSN appdb is registered with the SQL Server driver.
        Assert.Equal("SQL Server", Registry.LocalMachine.OpenSubKey("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources").GetValue("appdb"))
        Dim alpha As String = Path.Combine(export36, "Appliance", "Sites", "alpha.com", "Services", "WebHosting_2.0.0")
        ' The site's home directory is rewritten to the target appliance's Domains folder.
        Assert.Equal(Appliance & "\Domains\alpha.com\ROOT\Inetpub\wwwroot", XmlValue(Path.Combine(alpha, "info.xml"), "//item[_key='HomeDir']/_value"))
        Assert.Equal("2", XmlValue(Path.Combine(alpha, "info.xml"), "//item[_key='DatabaseTools']/_value"))
        ' The site DSN file now names the SQL Server driver dll.
        Assert.Contains("C:\WINDOWS\system32\SQLSRV32.dll", File.ReadAllText(Path.Combine(alpha, "odbc_2.0.0", "odbcdsn.xml")))
        ' The site migration XML points at the site's folder in this copy, written with the mixed
        ' separators checked here.
        Assert.Equal(folder & "\Export36\Resellers\acme\Sites/gamma.org", XmlValue(Path.Combine(export36, "Resellers", "acme", "Site Migration XMLs", "gamma.org.xml"), "orglist/org/property[@name='ExportImportPath']"))

        ' The reseller command file adds and updates acme with the admin credentials.
        Dim resellerBat As String = File.ReadAllText(Path.Combine(export36, "Command", "Reseller.bat"))
        Assert.Contains("addobj.exe"" -t reseller -f", resellerBat)
        Assert.Contains("updateobj.exe"" -t reseller -f", resellerBat)
        Assert.Contains(" -u ""Administrator"" -p ""Target-102"" > ", resellerBat)
        Dim importBat As String() = File.ReadAllLines(Path.Combine(export36, "Command", "Import.bat"))
        ' Two org lines, one for each site.
        Assert.Equal(2, importBat.Count(Function(line) line.Contains("ImportObj.exe"" -t org")))
        ' Both mail users of alpha.com are added with that site's admin login.
        Assert.Equal(2, importBat.Count(Function(line) line.Contains("AddObj.exe"" -t user -f") AndAlso line.Contains(" -u ""alphaadmin@alpha"" -p ""K7pw-alpha"" > ")))
        ' One FrontPage line, for alpha.com alone.
        Assert.Single(importBat, Function(line) line.Contains("fixfp.vbs"" ""alpha.com"""))
        Assert.Contains("Adjust_acme.xml", File.ReadAllText(Path.Combine(export36, "Command", "AdjustReseller.bat")))
        ' The console prints the Call lines of the command files.
        Assert.Contains("  Call ", output)

        ' SSL settings are written into the appliance metabase, and the certificate lands in its
        ' certstore as w3svc_2.pfx.
        Dim metabase As String = File.ReadAllText(Path.Combine(Appliance, "metabase.xml"))
        Assert.Contains("<Property Name=""AccessSSLFlags"">8</Property>", metabase)
        Assert.Contains("<Property Name=""SecureBindings"">:443:</Property>", metabase)
        Assert.True(File.Exists(Path.Combine(Appliance, "certstore", "w3svc_2.pfx")))

        ' Nothing ran the command files, so nothing is on the appliance yet.
        Assert.Equal({"1 alpha.com 0", "2 sales@alpha 0", "2 info@alpha 0", "0 acme.example 0", "1 gamma.org 0"}.OrderBy(Function(r) r), StatusRows().OrderBy(Function(r) r))
        ' Each user's row names the file that the user's AddObj line writes.
        Dim userOutputs As IEnumerable(Of String) = importBat.Where(Function(line) line.Contains("AddObj.exe"" -t user -f")).Select(Function(line) line.Substring(line.LastIndexOf(" > ") + 3).Trim(""""c))
        ' For each AddObj user line, the text after the last " > " with its quotes trimmed is the
        ' output file; prefixed with 2 it must match the user rows of Status exactly, order aside.
        Assert.Equal(userOutputs.Select(Function(f) "2 " & f).OrderBy(Function(r) r), StatusRows("ResellerOrSite, OutputFileName").Where(Function(r) r.StartsWith("2 ")).OrderBy(Function(r) r))
        ' The newest ImportLog history text.
        Dim logHistory As String = Directory.GetFiles(Path.Combine(Kit.KitPath, "Log History"), "ImportLog_*.txt").OrderBy(Function(f) File.GetLastWriteTime(f)).Last()
        Assert.Contains("Sites of reseller acme prepared", File.ReadAllText(logHistory))
    End Sub

    ' Once the appliance holds the reseller, the sites and a user, a run skips them, and the status
    ' log is reconciled with what the appliance holds.
    <Fact>
    Public Sub SecondRunSkipsWhatTheApplianceHolds()
        Dim folder As String = CopyFixture()
        ' Registry keys that make the appliance look as if it already held acme.example, alpha.com
        ' and info@alpha.
        Dim held As String() = {"Reseller Manager\resellers\acme.example", "domains\alpha.com", "users\info@alpha"}
        For Each key As String In held
            ' Only the key needs to exist, so it is closed at once.
            Registry.LocalMachine.CreateSubKey("SOFTWARE\Minonex\WEBppliance\" & key).Close()
        Next
        Try
            ' The parameter XML may name Export36 itself.
            Dim output As String = Import(Path.Combine(folder, "Export36"))
            Assert.Contains("Import completed.", output)
            ' With acme already held, no reseller command files are written.
            Assert.False(File.Exists(Path.Combine(folder, "Export36", "Command", "Reseller.bat")))
            Assert.False(File.Exists(Path.Combine(folder, "Export36", "Command", "AdjustReseller.bat")))
            ' The held reseller and site end with status 3 and the held user with 1; the rest stay
            ' 0.
            Assert.Equal({"0 acme.example 3", "1 alpha.com 3", "1 gamma.org 0", "2 info@alpha 1", "2 sales@alpha 0"}, StatusRows().OrderBy(Function(r) r))
        Finally
            For Each key As String In held
                ' Removes the keys so later tests see the appliance without them.
                Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Minonex\WEBppliance\" & key)
            Next
        End Try
    End Sub

    ' Two long names of one site (user@shortname over 20 characters) with "Yes to All": both are cut
    ' to fit, the second gets a counter, both go to PostImport.bat and ModifiedUserNames.txt.
    <Fact>
    Public Sub LongUserNamesAreTruncatedWithoutCollisions()
        Dim export36 As String = Path.Combine(CopyFixture(), "Export36")
        ' Each name gives user@shortname 23 characters, as in marketingmanager1@alpha. Cut to 14
        ' letters, marketingmanag@alpha fits in 20, and the second, which would clash, becomes
        ' marketingman01.
        File.WriteAllText(Path.Combine(export36, "MailUserFile.txt"), "marketingmanager1@alpha.com pw1" & vbCrLf & "marketingmanager2@alpha.com pw2" & vbCrLf)
        ' A database of its own for this test, copied from the kit.
        Dim database As String = Path.Combine(export36, "MigrationLog.mdb")
        File.Copy(Path.Combine(Kit.KitPath, "Database", "MigrationLog.mdb"), database)
        ' The user import writes through these shared fields, so the test sets them before calling
        ' it.
        ServerImportManager.m_objImportLog = New ImportLogManager(database)
        ServerImportManager.m_objStatusLog = New StatusLogManager(database)
        ' Yes to All answers the truncation question for every user without showing a window.
        ServerImportManager.m_ShowTruncateUserWindowMessage = TruncateUsernameMessage.BTNCLICK.YesToAll
        Try
            ' With the kit as the tool path, the user template is found.
            Call New UserImportManager("@ApplianceAdmin@", export36, "Administrator", "Target-102", "alpha.com", Path.Combine(export36, "MailUserFile.txt"), Kit.KitPath).Importusers()
            ' Without the user template (no XMLTemplates under this tool path) the site's users are left out, and the log says so.
            Call New UserImportManager("@ApplianceAdmin@", export36, "Administrator", "Target-102", "alpha.com", Path.Combine(export36, "MailUserFile.txt"), export36).Importusers()
            ' The log rows are read while the connection is still open.
            Assert.Contains("Importing the mail users of site alpha.com failed", ServerImportManager.m_objImportLog.GetLog().Tables(0).Rows.Cast(Of DataRow).Select(Function(row) CStr(row("Task"))))
        Finally
            ' Closed in Finally so the database file is released.
            ServerImportManager.m_objImportLog.CloseConnection()
            ServerImportManager.m_objStatusLog.CloseConnection()
        End Try

        Dim postImport As String = File.ReadAllText(Path.Combine(export36, "Command", "PostImport.bat"))
        ' The first name is cut to marketingmanag and the second to marketingman01.
        Assert.Contains("\marketingmanag_User.xml""", postImport)
        Assert.Contains("\marketingman01_User.xml""", postImport)
        ' The user template import goes into Import.bat.
        Assert.Contains("-t usertemplate", File.ReadAllText(Path.Combine(export36, "Command", "Import.bat")))
        Dim modified As String = File.ReadAllText(Path.Combine(export36, "ModifiedUserNames.txt"))
        ' Each line of the file carries the new name after a tab.
        Assert.Contains(vbTab & "marketingmanag@alpha.com", modified)
        Assert.Contains(vbTab & "marketingman01@alpha.com", modified)
        ' The second user's XML carries the counted name.
        Assert.Equal("marketingman01", XmlValue(Path.Combine(export36, "Appliance", "Sites", "alpha.com", "marketingman01_User.xml"), "user/property[@name='username']"))
    End Sub

End Class
