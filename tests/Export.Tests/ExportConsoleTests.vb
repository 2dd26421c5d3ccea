Imports System.IO
Imports System.Text
Imports Mono.Data.Sqlite
Imports Xunit

' The console runs share the kit's database and workbook: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The export console (MinonexPro36ExportCLI) run from the kit's bin on the sample 3.6 appliance.
''' </summary>
Public Class ExportConsoleTests

    ''' <summary>
    ''' Every path of the class hangs off the scratch folder this call returns, evaluated once when
    ''' the class is first used; the temporary and target folders, the filled workbook and the
    ''' registry copy all live there.
    ''' </summary>
    Private Shared ReadOnly Scratch As String = Kit.UseAppliance("source36")
    Private Shared ReadOnly TempFolder As String = Path.Combine(Scratch, "temp")
    Private Shared ReadOnly TargetFolder As String = Path.Combine(Scratch, "target")
    Private Shared ReadOnly FilledWorkbook As String = Path.Combine(Scratch, "Minonex_Data.xls")
    ''' <summary>
    ''' The blank template workbook from the repository, with no reseller rows, which the workbook
    ''' test passes in to make the console refuse reseller acme.
    ''' </summary>
    Private Shared ReadOnly EmptyWorkbook As String = Path.Combine(Kit.RepoRoot, "007_ExportBusinessLib", "ExcelTemplates", "Minonex_Data.xls")

    ''' <summary>
    ''' Builds the parameter XML by plain concatenation, so sites must already be Org elements. An
    ''' empty target leaves the export in TempFolder/Export36, which is where the tests without a
    ''' target look for it. MailUserFile is always present but empty.
    ''' </summary>
    Private Shared Function Params(ByVal exportType As String, Optional ByVal sites As String = "", Optional ByVal target As String = "") As String
        Return "<EPW36Export><TemporaryFolderPath>" & TempFolder & "</TemporaryFolderPath><TargetFolderPath>" & target &
            "</TargetFolderPath><ExportType>" & exportType & "</ExportType><MailUserFile></MailUserFile><Sites>" & sites & "</Sites></EPW36Export>"
    End Function

    ''' <summary>
    ''' Deletes each folder with its contents and recreates it empty, so no Export36 from an earlier
    ''' run raises the console's overwrite prompt.
    ''' </summary>
    Private Shared Sub ResetFolders()
        For Each folder As String In {TempFolder, TargetFolder}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
            Directory.CreateDirectory(folder)
        Next
    End Sub

    ' Fresh temporary and target folders, the workbook the user filled in the kit, and the
    ' parameters as a string (-s) or a file (-f).
    Private Shared Function Export(ByVal xml As String, Optional ByVal workbook As String = Nothing, Optional ByVal asFile As Boolean = False) As String
        ResetFolders()
        ' Overwrites the kit's working workbook on every call, defaulting to the filled one, so a
        ' test that passes the blank or no-suffix workbook leaves nothing behind for the next
        ' test.
        File.Copy(If(workbook, FilledWorkbook), Path.Combine(Kit.KitPath, "ExcelTemplates", "Minonex_Data.xls"), True)
        ' The XML holds no double quotes, so it passes as one quoted argument after -s.
        Dim arguments As String = "-s """ & xml & """"
        If asFile Then
            ' With asFile the same XML goes to params.xml in the scratch folder, and -f names that
            ' file instead.
            File.WriteAllText(Path.Combine(Scratch, "params.xml"), xml)
            arguments = "-f """ & Path.Combine(Scratch, "params.xml") & """"
        End If
        ' Only the console's captured output is returned, and the assertions search it for the
        ' console's messages.
        Return Kit.RunConsole("MinonexPro36ExportCLI.exe", arguments).Output
    End Function

    ''' <summary>
    ''' Reads the Task text of every ExportLog row in AutoId order, one per line, so a test can look
    ''' for a task message with Contains.
    ''' </summary>
    Private Shared Function LoggedTasks() As String
        ' The log database keeps an .mdb name but is opened here as a SQLite file.
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(Kit.KitPath, "Database", "MigrationLog.mdb"))
            connection.Open()
            Using command As New SqliteCommand("SELECT Task FROM ExportLog ORDER BY AutoId", connection), reader As SqliteDataReader = command.ExecuteReader()
                Dim tasks As New StringBuilder
                While reader.Read()
                    tasks.AppendLine(reader.GetString(0))
                End While
                Return tasks.ToString()
            End Using
        End Using
    End Function

    Private Shared Function LatestLogHistory() As String
        ' Picks the ExportLog_*.txt in the kit's Log History folder with the latest write time,
        ' that is the one the last run wrote; Last throws if there is none.
        Return File.ReadAllText(New DirectoryInfo(Path.Combine(Kit.KitPath, "Log History")).GetFiles("ExportLog_*.txt").OrderBy(Function(f) f.LastWriteTimeUtc).Last().FullName)
    End Function

    <Fact>
    Public Sub ServerExportMovesTheWholeApplianceToTheTarget()
        ' The only test that passes a target and uses -f, so the finished Export36 is moved out of
        ' the temporary folder.
        Dim output As String = Export(Params("Server", target:=TargetFolder), asFile:=True)

        Assert.Contains("Export36 folder moved to the target folder", output)
        ' After the move nothing of Export36 stays in the temporary folder.
        Assert.False(Directory.Exists(Path.Combine(TempFolder, "Export36")))
        Dim root As String = Path.Combine(TargetFolder, "Export36")
        ' The paths cover both trees: the appliance administrator's sites alpha.com and beta.net,
        ' and reseller acme with its site gamma.org and its three reseller migration XMLs.
        For Each name As String In {"Appliance/Logo/Logo.gif", "Appliance/Site Migration XMLs/alpha.com.xml", "Appliance/Sites/alpha.com/info.xml",
                                    "Appliance/Sites/beta.net/Services/WebHosting_2.0.0/info.xml",
                                    "Appliance/Sites/alpha.com/Services/WebHosting_2.0.0/w3svc_2.0.0/wwwroot/alpha.com.pfx",
                                    "Appliance/Sites/alpha.com/Services/WebHosting_2.0.0/w3svc_2.0.0/wwwroot/CustomErrorFiles/404.htm",
                                    "Appliance/Sites/alpha.com/Services/WebHosting_2.0.0/mysql_1.5.0/mysql_data/alphaadmin_db/db.opt",
                                    "Appliance/Sites/alpha.com/Services/WebHosting_2.0.0/fsdata/db/alpha.mdb",
                                    "Appliance/Sites/alpha.com/Services/WebHosting_2.0.0/msftpsvc_2.0.0/ftproot/home/ftpuser/notes.txt",
                                    "Resellers/Reseller Migration XMLs/acme.xml", "Resellers/Reseller Migration XMLs/Update_acme.xml",
                                    "Resellers/Reseller Migration XMLs/Adjust_acme.xml", "Resellers/acme/Logo/acme.gif",
                                    "Resellers/acme/Site Migration XMLs/gamma.org.xml", "Resellers/acme/Sites/gamma.org/info.xml"}
            ' The name is the assertion message, so a failure says which file is missing.
            Assert.True(File.Exists(Path.Combine(root, name)), name)
        Next
        ' The service folders stay out of the file-system data.
        Assert.False(Directory.Exists(Path.Combine(root, "Appliance/Sites/alpha.com/Services/WebHosting_2.0.0/fsdata/InetPub/wwwroot")))
        ' The appliance-level DSN file must hold appdb and must not carry alphadb.
        Dim odbc As String = File.ReadAllText(Path.Combine(root, "Appliance/ODBC/ApplianceODBCDsn.xml"))
        Assert.Contains("<DataSourceName>appdb</DataSourceName>", odbc)
        Assert.DoesNotContain("alphadb", odbc)
        Assert.Contains("<Name>alpha.com</Name>", File.ReadAllText(Path.Combine(root, "Command/SSLProperties.xml")))
        ' Single demands exactly one password file, whose lines are tab-separated, site first and
        ' then reseller, as gamma.org, acme.
        Dim passwords As String = File.ReadAllText(Directory.GetFiles(Path.Combine(root, "Password"), "Password*.txt").Single())
        Assert.Contains("gamma.org" & vbTab & "acme" & vbTab, passwords)
        ' The run is recorded twice: in the database's ExportLog and in the newest log history
        ' text.
        Assert.Contains("Site gamma.org exported", LoggedTasks())
        Assert.Contains("Site alpha.com exported", LatestLogHistory())
    End Sub

    <Fact>
    Public Sub SiteBySiteExportsOnlyTheNamedSites()
        ' nosuch.com is not on the appliance; the console reports it and goes on with gamma.org
        ' alone.
        Dim output As String = Export(Params("Site-by-Site", "<Org>gamma.org</Org><Org>nosuch.com</Org>"))

        ' The console prints the unknown names and the rest of the message on separate lines.
        Assert.Contains("nosuch.com" & vbCrLf & "mentioned in XML are not present.", output)
        Dim root As String = Path.Combine(TempFolder, "Export36")
        ' gamma.org belongs to acme, so it lands under Resellers, and no Appliance folder is made
        ' when no administrator site is chosen.
        Assert.True(File.Exists(Path.Combine(root, "Resellers/acme/Sites/gamma.org/Services/WebHosting_2.0.0/info.xml")))
        Assert.True(File.Exists(Path.Combine(root, "Resellers/Reseller Migration XMLs/acme.xml")))
        Assert.False(Directory.Exists(Path.Combine(root, "Appliance")))
        Assert.DoesNotContain("Exporting site alpha.com", LoggedTasks())
    End Sub

    <Fact>
    Public Sub EnabledServicesCarryTheirDataInTheWebHostingTemplateAndDisabledOnesAreRemoved()
        ' Both administrator sites, so alpha.com shows the enabled services and beta.net the
        ' removed ones.
        Export(Params("Site-by-Site", "<Org>alpha.com</Org><Org>beta.net</Org>"))

        Dim sites As String = Path.Combine(TempFolder, "Export36", "Appliance", "Sites")
        Dim alpha As New Xml.XmlDocument
        alpha.Load(Path.Combine(sites, "alpha.com/Services/WebHosting_2.0.0/info.xml"))
        For Each service As String In {"msdns", "w3svc", "msftpsvc", "php", "frontpage", "odbc", "mysql"}
            ' Each of the seven components of alpha.com must carry at least one child under config
            ' in the web hosting template.
            Assert.NotNull(alpha.SelectSingleNode("Site/Services/VirtualService/VirtualServiceComponentData[Name='" & service & "']/config/*"))
        Next
        ' FTP is on in the registry, and so in its data.
        Dim ftpStatus As Xml.XmlNode = alpha.SelectSingleNode("//VirtualServiceComponentData[Name='msftpsvc']//item[_key='Status']/_value")
        Assert.Equal("true", ftpStatus.InnerText)
        Dim zones As String = File.ReadAllText(Path.Combine(sites, "alpha.com/Services/WebHosting_2.0.0/msdns_2.0.0/zonelist.xml"))
        ' Zone records are written as name|type|data; here the MX record with its preference 10.
        Assert.Contains("alpha.com.|MX|10 mail.alpha.com.", zones)
        ' The zone file's blank line and TXT record leave the SOA record as it is.
        Assert.Contains(">alpha.com.|SOA|2024010101,3600,600,86400,3600<", zones)
        ' The metabase names the virtual directory's folder in other letter case than the registry.
        Assert.Contains(">\InetPub\wwwroot\docs<", File.ReadAllText(Path.Combine(sites, "alpha.com/Services/WebHosting_2.0.0/w3svc_2.0.0/vdlist.xml")))
        ' The ODBC file keeps the driver path that the appliance's DSN names.
        Assert.Contains(">C:\WINDOWS\system32\odbcjt32.dll<", File.ReadAllText(Path.Combine(sites, "alpha.com/Services/WebHosting_2.0.0/odbc_2.0.0/odbcdsn.xml")))

        Dim beta As New Xml.XmlDocument
        beta.Load(Path.Combine(sites, "beta.net/Services/WebHosting_2.0.0/info.xml"))
        ' Collects the Name of every component left in beta.net's info.xml, in document order.
        Dim components As String() = beta.SelectNodes("Site/Services/VirtualService/VirtualServiceComponentData/Name").Cast(Of Xml.XmlNode).Select(Function(n) n.InnerText).ToArray()
        ' Only w3svc survives.
        Assert.Equal({"w3svc"}, components)
        ' Its file-system data is still copied, down to the FTP root.
        Assert.True(File.Exists(Path.Combine(sites, "beta.net/Services/WebHosting_2.0.0/fsdata/InetPub/ftproot/welcome.txt")))
    End Sub

    <Fact>
    Public Sub ResellerWhoseSitesExceedItsQuotaStopsTheExport()
        ' The test edits the scratch registry copy, so both value files are read first and written
        ' back in Finally.
        Dim resellerValues As String = Path.Combine(Scratch, "registry/LocalMachine/software/minonex/webppliance/reseller manager/resellers/acme/values.xml")
        Dim gammaValues As String = Path.Combine(Scratch, "registry/LocalMachine/software/minonex/webppliance/domains/gamma.org/values.xml")
        Dim reseller As String = File.ReadAllText(resellerValues)
        Dim gamma As String = File.ReadAllText(gammaValues)
        Try
            ' Drops acme's disk quota from 500 to 150, and the console is expected to ask for at
            ' least 200 and stop.
            File.WriteAllText(resellerValues, reseller.Replace(">500<", ">150<"))
            Dim output As String = Export(Params("Server"))
            Assert.Contains("Reseller acme has allotted more than its Disk Space quota to sites. Update the quota value to make it greater than or equal to 200", output)
            Assert.Contains("Export failed", output)
            ' A failed export leaves no Export36 behind.
            Assert.False(Directory.Exists(Path.Combine(TempFolder, "Export36")))

            ' A site without a disk quota is unlimited, more than any reseller quota.
            File.WriteAllText(resellerValues, reseller)
            ' A zero quota on gamma.org stands for unlimited.
            File.WriteAllText(gammaValues, gamma.Replace(">200<", ">0<"))
            ' A Site-by-Site export also checks the quota of the site's reseller.
            output = Export(Params("Site-by-Site", "<Org>gamma.org</Org>"))
            Assert.Contains("The site gamma.org has Disk space quota set to unlimited", output)
            Assert.False(Directory.Exists(Path.Combine(TempFolder, "Export36")))

            ' The five sites the reseller counts are not on the server: 5 SQL DSNs each.
            File.WriteAllText(gammaValues, gamma.Replace(">acme<", "><"))
            Export(Params("Server"))
            ' The Update XML for acme counts 5 SQL DSNs for each of five sites, 25 in all.
            Assert.Contains("""# of SQL DSNs"">25<", File.ReadAllText(Path.Combine(TempFolder, "Export36/Resellers/Reseller Migration XMLs/Update_acme.xml")))
        Finally
            ' Restores both files whatever the asserts did, since the other tests read the same
            ' registry copy.
            File.WriteAllText(resellerValues, reseller)
            File.WriteAllText(gammaValues, gamma)
        End Try
    End Sub

    <Fact>
    Public Sub ResellerInformationMustBeInTheWorkbook()
        ' With the blank workbook reseller acme has no row, so the server export stops before any
        ' folder is made.
        Dim output As String = Export(Params("Server"), EmptyWorkbook)
        Assert.Contains("Excel file does not have an entry for reseller(s) :acme", output)
        Assert.False(Directory.Exists(Path.Combine(TempFolder, "Export36")))

        ' This workbook has acme's row but no login suffix.
        output = Export(Params("Site-by-Site", "<Org>gamma.org</Org>"), Path.Combine(Kit.RepoRoot, "tests", "Export.Tests", "NoLoginSuffix.xls"))
        Assert.Contains("Reseller login suffix information is not provided in the excel file for resellers :acme", output)
        Assert.False(Directory.Exists(Path.Combine(TempFolder, "Export36")))

        ' A site of the appliance administrator needs no reseller information.
        output = Export(Params("Site-by-Site", "<Org>beta.net</Org>"), EmptyWorkbook)
        ' beta.net is an administrator site, so the blank workbook is enough.
        Assert.Contains("Site beta.net exported", output)
    End Sub

    <Fact>
    Public Sub InputErrorsPrintTheirMessage()
        ' Each misuse prints the syntax line first.
        Dim syntax As String = "Invalid CommandLine Parameters." & Environment.NewLine & "The command syntax is > MinonexPro36ExportCLI -f"
        ' No arguments and an unknown switch both fall back to the syntax message.
        Assert.StartsWith(syntax, Kit.RunConsole("MinonexPro36ExportCLI.exe", "").Output)
        Assert.StartsWith(syntax, Kit.RunConsole("MinonexPro36ExportCLI.exe", "-x params.xml").Output)
        ' Started from another folder, the console still finds its kit.
        Assert.StartsWith(syntax, Kit.Run("mono", """" & Path.Combine(Kit.BinPath, "MinonexPro36ExportCLI.exe") & """", Scratch).Output)
        ' A missing -f file prints exactly these two lines and nothing else.
        Dim missing As String = Path.Combine(Scratch, "missing.xml")
        Assert.Equal(missing & " File is not present" & Environment.NewLine & "Error Loading XML. Please check the XML" & Environment.NewLine,
                     Kit.RunConsole("MinonexPro36ExportCLI.exe", "-f """ & missing & """").Output)
        ' The error is still logged in the database, and the log history names LoadXMLParameter.
        Assert.Contains("Export stopped on an error", LoggedTasks())
        Assert.Contains("LoadXMLParameter", LatestLogHistory())

        ' Each of these goes through Export, so folders and workbook are reset before every run.
        Assert.Contains("Root Element of XML should be EPW36Export", Export("<EPW35Export/>"))
        ' Two TemporaryFolderPath tags break the once-only rule, just as a missing MailUserFile
        ' does below.
        Assert.Contains("TemporaryFolderPath tag should be present only once XML.", Export(Params("Server").Replace("<ExportType>", "<TemporaryFolderPath/><ExportType>")))
        Assert.Contains("MailUserFile tag should be present only once XML.", Export(Params("Server").Replace("<MailUserFile></MailUserFile>", "")))
        ' Sites given with a Server export, no sites with Site-by-Site, and only unknown sites
        ' each stop the run.
        Assert.Contains("Sites need not be mentioned for server export.", Export(Params("Server", "<Org>alpha.com</Org>")))
        Assert.Contains("Please Enter site names for export", Export(Params("Site-by-Site")))
        Assert.Contains("No Valid Site Names present for export", Export(Params("Site-by-Site", "<Org>nosuch.com</Org>")))

        ' An Export36 left from an earlier run: the user is asked until the answer is Y or N.
        Directory.CreateDirectory(Path.Combine(TargetFolder, "Export36"))
        ' Standard input answers x, which is neither Y nor N and repeats the prompt, then n, which
        ' ends the export.
        Dim answer As String = Kit.RunConsole("MinonexPro36ExportCLI.exe", "-s """ & Params("Server", target:=TargetFolder) & """", "x" & vbLf & "n" & vbLf).Output
        ' Splitting by the prompt text gives one more piece than prompts, so 2 means the prompt
        ' was shown twice.
        Assert.Equal(2, answer.Split({"Export36 folder is already present in the Target Folder."}, StringSplitOptions.None).Length - 1)
        Assert.Contains("Exiting Export process", answer)
        ' Answering N leaves the existing folder untouched.
        Assert.True(Directory.Exists(Path.Combine(TargetFolder, "Export36")))

        ' Renaming the VERSION file in the scratch webppliance folder makes the console see no 3.6
        ' installation; Finally renames it back.
        Dim version As String = Path.Combine(Scratch, "webppliance", "VERSION")
        File.Move(version, version & ".old")
        Try
            Assert.Contains("Minonex Pro 3.6 for Windows is not installed on this server.", Export(Params("Server")))
        Finally
            File.Move(version & ".old", version)
        End Try

        ' Renaming the kit's web hosting template triggers the check for a complete setup; Finally
        ' restores it.
        Dim template As String = Path.Combine(Kit.KitPath, "XMLTemplates", "WebHostingTemplate.xml")
        File.Move(template, template & ".old")
        Try
            Assert.Contains("setup has WebHostingTemplate.xml file missing.", Export(Params("Server")))
        Finally
            File.Move(template & ".old", template)
        End Try
    End Sub

    <Fact>
    Public Sub CtrlCRemovesThePartialExport()
        ' This run does not go through Export, because the process needs a terminal, so the
        ' folders are reset here.
        ResetFolders()
        ' A leftover Export36 in the temporary folder, where a run without a target writes, raises
        ' the Y/N prompt.
        Directory.CreateDirectory(Path.Combine(TempFolder, "Export36"))
        ' The key reaches the console through a terminal, which script(1) gives it; the
        ' overwrite prompt holds the export until then.
        Dim start As New ProcessStartInfo("script", "-qfec ""mono MinonexPro36ExportCLI.exe -s '" & Params("Server") & "'"" /dev/null") With {
            .WorkingDirectory = Kit.BinPath, .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        ' Output is read one character at a time, since the prompt ends without a newline.
        Dim output As New StringBuilder
        Using proc As Process = Process.Start(start)
            Do
                Dim c As Integer = proc.StandardOutput.Read()
                ' Read returns -1 once the process closes its output.
                If c < 0 Then Exit Do
                output.Append(ChrW(c))
                ' When the text ends with the prompt, character 3 is written, which the terminal
                ' turns into Ctrl+C.
                If output.ToString().EndsWith("(Y/N)") Then proc.StandardInput.Write(ChrW(3)) : proc.StandardInput.Flush()
            Loop
            proc.WaitForExit()
        End Using
        ' The interrupted run reports the abort and removes Export36, including the folder made
        ' before it started.
        Assert.Contains("Export aborted", output.ToString())
        Assert.False(Directory.Exists(Path.Combine(TempFolder, "Export36")))
    End Sub

End Class
